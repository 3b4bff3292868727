<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRowView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRowView))
        Me.GroupBoxGrid = New System.Windows.Forms.GroupBox()
        Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkAlwaysOnTop = New System.Windows.Forms.CheckBox()
        Me.GroupBoxOptions = New System.Windows.Forms.GroupBox()
        Me.chkColumnNames = New System.Windows.Forms.CheckBox()
        Me.chkShowFormats = New System.Windows.Forms.CheckBox()
        Me.chkShowFormulas = New System.Windows.Forms.CheckBox()
        Me.nudColumnNameRow = New System.Windows.Forms.NumericUpDown()
        Me.GroupBoxGrid.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxOptions.SuspendLayout()
        CType(Me.nudColumnNameRow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBoxGrid
        '
        Me.GroupBoxGrid.Controls.Add(Me.Grid)
        Me.GroupBoxGrid.Location = New System.Drawing.Point(12, 8)
        Me.GroupBoxGrid.Name = "GroupBoxGrid"
        Me.GroupBoxGrid.Size = New System.Drawing.Size(573, 522)
        Me.GroupBoxGrid.TabIndex = 0
        Me.GroupBoxGrid.TabStop = False
        '
        'Grid
        '
        Me.Grid.AllowEditing = False
        Me.Grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.Grid.AutoClipboard = True
        Me.Grid.ColumnInfo = "5,1,0,0,0,85,Columns:"
        Me.Grid.Location = New System.Drawing.Point(10, 16)
        Me.Grid.Name = "Grid"
        Me.Grid.Rows.Count = 1
        Me.Grid.Rows.DefaultSize = 17
        Me.Grid.Size = New System.Drawing.Size(552, 497)
        Me.Grid.TabIndex = 0
        Me.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'chkAlwaysOnTop
        '
        Me.chkAlwaysOnTop.AutoSize = True
        Me.chkAlwaysOnTop.Location = New System.Drawing.Point(464, 19)
        Me.chkAlwaysOnTop.Name = "chkAlwaysOnTop"
        Me.chkAlwaysOnTop.Size = New System.Drawing.Size(98, 17)
        Me.chkAlwaysOnTop.TabIndex = 4
        Me.chkAlwaysOnTop.Text = "&Always On Top"
        Me.chkAlwaysOnTop.UseVisualStyleBackColor = True
        Me.chkAlwaysOnTop.Visible = False
        '
        'GroupBoxOptions
        '
        Me.GroupBoxOptions.Controls.Add(Me.nudColumnNameRow)
        Me.GroupBoxOptions.Controls.Add(Me.chkColumnNames)
        Me.GroupBoxOptions.Controls.Add(Me.chkAlwaysOnTop)
        Me.GroupBoxOptions.Controls.Add(Me.chkShowFormats)
        Me.GroupBoxOptions.Controls.Add(Me.chkShowFormulas)
        Me.GroupBoxOptions.Location = New System.Drawing.Point(12, 536)
        Me.GroupBoxOptions.Name = "GroupBoxOptions"
        Me.GroupBoxOptions.Size = New System.Drawing.Size(573, 48)
        Me.GroupBoxOptions.TabIndex = 1
        Me.GroupBoxOptions.TabStop = False
        '
        'chkColumnNames
        '
        Me.chkColumnNames.AutoSize = True
        Me.chkColumnNames.Location = New System.Drawing.Point(235, 19)
        Me.chkColumnNames.Name = "chkColumnNames"
        Me.chkColumnNames.Size = New System.Drawing.Size(134, 17)
        Me.chkColumnNames.TabIndex = 2
        Me.chkColumnNames.Text = "Column Names In Row"
        Me.chkColumnNames.UseVisualStyleBackColor = True
        '
        'chkShowFormats
        '
        Me.chkShowFormats.AutoSize = True
        Me.chkShowFormats.Location = New System.Drawing.Point(122, 19)
        Me.chkShowFormats.Name = "chkShowFormats"
        Me.chkShowFormats.Size = New System.Drawing.Size(93, 17)
        Me.chkShowFormats.TabIndex = 1
        Me.chkShowFormats.Text = "Show F&ormats"
        Me.chkShowFormats.UseVisualStyleBackColor = True
        '
        'chkShowFormulas
        '
        Me.chkShowFormulas.AutoSize = True
        Me.chkShowFormulas.Location = New System.Drawing.Point(6, 19)
        Me.chkShowFormulas.Name = "chkShowFormulas"
        Me.chkShowFormulas.Size = New System.Drawing.Size(98, 17)
        Me.chkShowFormulas.TabIndex = 0
        Me.chkShowFormulas.Text = "Show &Formulas"
        Me.chkShowFormulas.UseVisualStyleBackColor = True
        '
        'nudColumnNameRow
        '
        Me.nudColumnNameRow.Location = New System.Drawing.Point(375, 18)
        Me.nudColumnNameRow.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudColumnNameRow.Name = "nudColumnNameRow"
        Me.nudColumnNameRow.Size = New System.Drawing.Size(37, 20)
        Me.nudColumnNameRow.TabIndex = 3
        Me.nudColumnNameRow.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'frmRowView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(595, 588)
        Me.Controls.Add(Me.GroupBoxOptions)
        Me.Controls.Add(Me.GroupBoxGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRowView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Row View"
        Me.GroupBoxGrid.ResumeLayout(False)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxOptions.ResumeLayout(False)
        Me.GroupBoxOptions.PerformLayout()
        CType(Me.nudColumnNameRow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxGrid As System.Windows.Forms.GroupBox
    Friend WithEvents chkAlwaysOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxOptions As System.Windows.Forms.GroupBox
    Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chkShowFormats As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowFormulas As System.Windows.Forms.CheckBox
    Friend WithEvents chkColumnNames As System.Windows.Forms.CheckBox
    Friend WithEvents nudColumnNameRow As System.Windows.Forms.NumericUpDown
End Class
