<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCellValues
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

    'Required by the form designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCellValues))
        Me.GroupBoxGrid = New System.Windows.Forms.GroupBox()
        Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkAlwaysOnTop = New System.Windows.Forms.CheckBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.chkUseValue2 = New System.Windows.Forms.CheckBox()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdToSheet = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBoxGrid.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxGrid
        '
        Me.GroupBoxGrid.Controls.Add(Me.Grid)
        Me.GroupBoxGrid.Location = New System.Drawing.Point(12, 8)
        Me.GroupBoxGrid.Name = "GroupBoxGrid"
        Me.GroupBoxGrid.Size = New System.Drawing.Size(573, 422)
        Me.GroupBoxGrid.TabIndex = 0
        Me.GroupBoxGrid.TabStop = False
        '
        'Grid
        '
        Me.Grid.AllowEditing = False
        Me.Grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.Grid.AutoClipboard = True
        Me.Grid.ColumnInfo = "6,1,0,0,0,85,Columns:"
        Me.Grid.Location = New System.Drawing.Point(14, 16)
        Me.Grid.Name = "Grid"
        Me.Grid.Rows.Count = 2
        Me.Grid.Rows.DefaultSize = 17
        Me.Grid.Size = New System.Drawing.Size(548, 392)
        Me.Grid.TabIndex = 0
        Me.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'chkAlwaysOnTop
        '
        Me.chkAlwaysOnTop.AutoSize = True
        Me.chkAlwaysOnTop.Location = New System.Drawing.Point(6, 190)
        Me.chkAlwaysOnTop.Name = "chkAlwaysOnTop"
        Me.chkAlwaysOnTop.Size = New System.Drawing.Size(98, 17)
        Me.chkAlwaysOnTop.TabIndex = 4
        Me.chkAlwaysOnTop.Text = "&Always On Top"
        Me.chkAlwaysOnTop.UseVisualStyleBackColor = True
        Me.chkAlwaysOnTop.Visible = False
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.chkUseValue2)
        Me.GroupBoxButtons.Controls.Add(Me.chkAlwaysOnTop)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCopy)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdToSheet)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 422)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'chkUseValue2
        '
        Me.chkUseValue2.AutoSize = True
        Me.chkUseValue2.Location = New System.Drawing.Point(8, 167)
        Me.chkUseValue2.Name = "chkUseValue2"
        Me.chkUseValue2.Size = New System.Drawing.Size(81, 17)
        Me.chkUseValue2.TabIndex = 5
        Me.chkUseValue2.Text = "Use &Value2"
        Me.chkUseValue2.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Location = New System.Drawing.Point(8, 87)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(96, 28)
        Me.cmdCopy.TabIndex = 2
        Me.cmdCopy.Text = "Co&py"
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 121)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdToSheet
        '
        Me.cmdToSheet.Location = New System.Drawing.Point(8, 53)
        Me.cmdToSheet.Name = "cmdToSheet"
        Me.cmdToSheet.Size = New System.Drawing.Size(96, 28)
        Me.cmdToSheet.TabIndex = 1
        Me.cmdToSheet.Text = "&To Sheet"
        Me.cmdToSheet.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(8, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Close"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'frmCellValues
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(714, 436)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBoxGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCellValues"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Column Properties"
        Me.GroupBoxGrid.ResumeLayout(False)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBoxButtons.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBoxGrid As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdToSheet As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents chkAlwaysOnTop As System.Windows.Forms.CheckBox
    Public WithEvents chkUseValue2 As System.Windows.Forms.CheckBox
End Class
