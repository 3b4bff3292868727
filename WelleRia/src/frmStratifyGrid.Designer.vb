<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStratifyGrid
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStratifyGrid))
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.GroupBox1.SuspendLayout()
		CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.Grid)
		Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(714, 440)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		'
		'Grid
		'
		Me.Grid.AllowEditing = False
		Me.Grid.AutoClipboard = True
		Me.Grid.ColumnInfo = "15,1,0,0,0,95,Columns:"
		Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Grid.Location = New System.Drawing.Point(3, 16)
		Me.Grid.Name = "Grid"
		Me.Grid.Rows.Count = 1
		Me.Grid.Rows.DefaultSize = 19
		Me.Grid.Rows.Fixed = 0
		Me.Grid.Size = New System.Drawing.Size(708, 421)
		Me.Grid.TabIndex = 0
		Me.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
		'
		'frmStratifyGrid
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(714, 440)
		Me.Controls.Add(Me.GroupBox1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "frmStratifyGrid"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Stratification Results"
		Me.GroupBox1.ResumeLayout(False)
		CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
