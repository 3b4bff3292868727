<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConvertCells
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConvertCells))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lstConversion = New System.Windows.Forms.ListBox
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.lblSelection = New System.Windows.Forms.Label
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdSettings = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(573, 422)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Grid)
        Me.GroupBox3.Location = New System.Drawing.Point(280, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(287, 129)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Preview"
        '
        'Grid
        '
        Me.Grid.AllowEditing = False
        Me.Grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.Grid.AutoClipboard = True
        Me.Grid.AutoResize = True
        Me.Grid.ColumnInfo = "2,0,0,0,0,85,Columns:"
        Me.Grid.Location = New System.Drawing.Point(6, 19)
        Me.Grid.Name = "Grid"
        Me.Grid.Rows.Count = 2
        Me.Grid.Rows.DefaultSize = 17
        Me.Grid.Size = New System.Drawing.Size(273, 95)
        Me.Grid.TabIndex = 1
        Me.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lstConversion)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(268, 129)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Conversion"
        '
        'lstConversion
        '
        Me.lstConversion.FormattingEnabled = True
        Me.lstConversion.Location = New System.Drawing.Point(6, 19)
        Me.lstConversion.Name = "lstConversion"
        Me.lstConversion.Size = New System.Drawing.Size(256, 95)
        Me.lstConversion.TabIndex = 1
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.lblSelection)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 422)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'lblSelection
        '
        Me.lblSelection.Location = New System.Drawing.Point(6, 201)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(99, 21)
        Me.lblSelection.TabIndex = 4
        Me.lblSelection.Text = "0R x 0C"
        Me.lblSelection.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 380)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdSettings
        '
        Me.cmdSettings.Location = New System.Drawing.Point(8, 87)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(96, 28)
        Me.cmdSettings.TabIndex = 2
        Me.cmdSettings.Text = "Settin&gs"
        Me.cmdSettings.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(8, 53)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Finished"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(8, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Convert"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'frmConvertCells
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(714, 442)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConvertCells"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Convert Cells"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents lblSelection As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lstConversion As System.Windows.Forms.ListBox
    Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
