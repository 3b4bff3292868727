<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWKBNavigator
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWKBNavigator))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lstWB = New System.Windows.Forms.ListBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.chkAlwaysOnTop = New System.Windows.Forms.CheckBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdShrink = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkPrintPreview = New System.Windows.Forms.CheckBox
        Me.cmdWksProtect = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdCombine = New System.Windows.Forms.Button
        Me.cmdRename = New System.Windows.Forms.Button
        Me.cmdCopySheet = New System.Windows.Forms.Button
        Me.cmdHide = New System.Windows.Forms.Button
        Me.cmdNewSheet = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmdProperties = New System.Windows.Forms.Button
        Me.cmdHistory = New System.Windows.Forms.Button
        Me.cmdWkbProtect = New System.Windows.Forms.Button
        Me.cmdSaveBookAs = New System.Windows.Forms.Button
        Me.cmdSaveBook = New System.Windows.Forms.Button
        Me.cmdCloseAll = New System.Windows.Forms.Button
        Me.cmdNewBook = New System.Windows.Forms.Button
        Me.cmdCloseBook = New System.Windows.Forms.Button
        Me.cmdOpenBook = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstWB)
        Me.GroupBox1.Controls.Add(Me.lblStatus)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(310, 487)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'lstWB
        '
        Me.lstWB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstWB.FormattingEnabled = True
        Me.lstWB.Location = New System.Drawing.Point(9, 19)
        Me.lstWB.Name = "lstWB"
        Me.lstWB.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstWB.Size = New System.Drawing.Size(290, 379)
        Me.lstWB.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(6, 415)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(296, 55)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Grid
        '
        Me.Grid.AllowEditing = False
        Me.Grid.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.Grid.Location = New System.Drawing.Point(555, 15)
        Me.Grid.Name = "Grid"
        Me.Grid.Rows.DefaultSize = 17
        Me.Grid.Size = New System.Drawing.Size(305, 476)
        Me.Grid.TabIndex = 3
        Me.Grid.Tree.Column = 1
        Me.Grid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf
        Me.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.GroupBoxButtons.Controls.Add(Me.chkAlwaysOnTop)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdShrink)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(328, 404)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(213, 91)
        Me.GroupBoxButtons.TabIndex = 4
        Me.GroupBoxButtons.TabStop = False
        '
        'chkAlwaysOnTop
        '
        Me.chkAlwaysOnTop.AutoSize = True
        Me.chkAlwaysOnTop.Location = New System.Drawing.Point(108, 57)
        Me.chkAlwaysOnTop.Name = "chkAlwaysOnTop"
        Me.chkAlwaysOnTop.Size = New System.Drawing.Size(98, 17)
        Me.chkAlwaysOnTop.TabIndex = 3
        Me.chkAlwaysOnTop.Text = "Always On Top"
        Me.chkAlwaysOnTop.UseVisualStyleBackColor = True
        Me.chkAlwaysOnTop.Visible = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(6, 53)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(108, 20)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdShrink
        '
        Me.cmdShrink.Location = New System.Drawing.Point(6, 19)
        Me.cmdShrink.Name = "cmdShrink"
        Me.cmdShrink.Size = New System.Drawing.Size(96, 28)
        Me.cmdShrink.TabIndex = 0
        Me.cmdShrink.Text = "Shrin&k"
        Me.cmdShrink.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkPrintPreview)
        Me.GroupBox2.Controls.Add(Me.cmdWksProtect)
        Me.GroupBox2.Controls.Add(Me.cmdPrint)
        Me.GroupBox2.Controls.Add(Me.cmdDelete)
        Me.GroupBox2.Controls.Add(Me.cmdCombine)
        Me.GroupBox2.Controls.Add(Me.cmdRename)
        Me.GroupBox2.Controls.Add(Me.cmdCopySheet)
        Me.GroupBox2.Controls.Add(Me.cmdHide)
        Me.GroupBox2.Controls.Add(Me.cmdNewSheet)
        Me.GroupBox2.Location = New System.Drawing.Point(328, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(213, 192)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Worksheet Commands"
        '
        'chkPrintPreview
        '
        Me.chkPrintPreview.AutoSize = True
        Me.chkPrintPreview.Checked = True
        Me.chkPrintPreview.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrintPreview.Location = New System.Drawing.Point(113, 127)
        Me.chkPrintPreview.Name = "chkPrintPreview"
        Me.chkPrintPreview.Size = New System.Drawing.Size(88, 17)
        Me.chkPrintPreview.TabIndex = 7
        Me.chkPrintPreview.Text = "Pr&int Preview"
        Me.chkPrintPreview.UseVisualStyleBackColor = True
        '
        'cmdWksProtect
        '
        Me.cmdWksProtect.Location = New System.Drawing.Point(6, 155)
        Me.cmdWksProtect.Name = "cmdWksProtect"
        Me.cmdWksProtect.Size = New System.Drawing.Size(198, 28)
        Me.cmdWksProtect.TabIndex = 8
        Me.cmdWksProtect.Text = "Protect / &Unprotect"
        Me.cmdWksProtect.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(6, 121)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(96, 28)
        Me.cmdPrint.TabIndex = 6
        Me.cmdPrint.Text = "&Print"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(108, 87)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(96, 28)
        Me.cmdDelete.TabIndex = 5
        Me.cmdDelete.Text = "&Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdCombine
        '
        Me.cmdCombine.Location = New System.Drawing.Point(6, 87)
        Me.cmdCombine.Name = "cmdCombine"
        Me.cmdCombine.Size = New System.Drawing.Size(96, 28)
        Me.cmdCombine.TabIndex = 4
        Me.cmdCombine.Text = "Com&bine"
        Me.cmdCombine.UseVisualStyleBackColor = True
        '
        'cmdRename
        '
        Me.cmdRename.Location = New System.Drawing.Point(108, 53)
        Me.cmdRename.Name = "cmdRename"
        Me.cmdRename.Size = New System.Drawing.Size(96, 28)
        Me.cmdRename.TabIndex = 3
        Me.cmdRename.Text = "&Rename"
        Me.cmdRename.UseVisualStyleBackColor = True
        '
        'cmdCopySheet
        '
        Me.cmdCopySheet.Location = New System.Drawing.Point(6, 53)
        Me.cmdCopySheet.Name = "cmdCopySheet"
        Me.cmdCopySheet.Size = New System.Drawing.Size(96, 28)
        Me.cmdCopySheet.TabIndex = 2
        Me.cmdCopySheet.Text = "&Copy"
        Me.cmdCopySheet.UseVisualStyleBackColor = True
        '
        'cmdHide
        '
        Me.cmdHide.Location = New System.Drawing.Point(108, 19)
        Me.cmdHide.Name = "cmdHide"
        Me.cmdHide.Size = New System.Drawing.Size(96, 28)
        Me.cmdHide.TabIndex = 1
        Me.cmdHide.Text = "&Hide / Unhide"
        Me.cmdHide.UseVisualStyleBackColor = True
        '
        'cmdNewSheet
        '
        Me.cmdNewSheet.Location = New System.Drawing.Point(6, 19)
        Me.cmdNewSheet.Name = "cmdNewSheet"
        Me.cmdNewSheet.Size = New System.Drawing.Size(96, 28)
        Me.cmdNewSheet.TabIndex = 0
        Me.cmdNewSheet.Text = "&New"
        Me.cmdNewSheet.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdProperties)
        Me.GroupBox3.Controls.Add(Me.cmdHistory)
        Me.GroupBox3.Controls.Add(Me.cmdWkbProtect)
        Me.GroupBox3.Controls.Add(Me.cmdSaveBookAs)
        Me.GroupBox3.Controls.Add(Me.cmdSaveBook)
        Me.GroupBox3.Controls.Add(Me.cmdCloseAll)
        Me.GroupBox3.Controls.Add(Me.cmdNewBook)
        Me.GroupBox3.Controls.Add(Me.cmdCloseBook)
        Me.GroupBox3.Controls.Add(Me.cmdOpenBook)
        Me.GroupBox3.Location = New System.Drawing.Point(328, 206)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(213, 192)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Workbook Commands"
        '
        'cmdProperties
        '
        Me.cmdProperties.Location = New System.Drawing.Point(108, 155)
        Me.cmdProperties.Name = "cmdProperties"
        Me.cmdProperties.Size = New System.Drawing.Size(96, 28)
        Me.cmdProperties.TabIndex = 8
        Me.cmdProperties.Text = "Properties"
        Me.cmdProperties.UseVisualStyleBackColor = True
        '
        'cmdHistory
        '
        Me.cmdHistory.Location = New System.Drawing.Point(6, 155)
        Me.cmdHistory.Name = "cmdHistory"
        Me.cmdHistory.Size = New System.Drawing.Size(96, 28)
        Me.cmdHistory.TabIndex = 7
        Me.cmdHistory.Text = "Histor&y"
        Me.cmdHistory.UseVisualStyleBackColor = True
        '
        'cmdWkbProtect
        '
        Me.cmdWkbProtect.Location = New System.Drawing.Point(6, 121)
        Me.cmdWkbProtect.Name = "cmdWkbProtect"
        Me.cmdWkbProtect.Size = New System.Drawing.Size(198, 28)
        Me.cmdWkbProtect.TabIndex = 6
        Me.cmdWkbProtect.Text = "Pro&tect / Unprotect"
        Me.cmdWkbProtect.UseVisualStyleBackColor = True
        '
        'cmdSaveBookAs
        '
        Me.cmdSaveBookAs.Location = New System.Drawing.Point(108, 87)
        Me.cmdSaveBookAs.Name = "cmdSaveBookAs"
        Me.cmdSaveBookAs.Size = New System.Drawing.Size(96, 28)
        Me.cmdSaveBookAs.TabIndex = 5
        Me.cmdSaveBookAs.Text = "Save &As..."
        Me.cmdSaveBookAs.UseVisualStyleBackColor = True
        '
        'cmdSaveBook
        '
        Me.cmdSaveBook.Location = New System.Drawing.Point(6, 87)
        Me.cmdSaveBook.Name = "cmdSaveBook"
        Me.cmdSaveBook.Size = New System.Drawing.Size(96, 28)
        Me.cmdSaveBook.TabIndex = 4
        Me.cmdSaveBook.Text = "Sa&ve"
        Me.cmdSaveBook.UseVisualStyleBackColor = True
        '
        'cmdCloseAll
        '
        Me.cmdCloseAll.Location = New System.Drawing.Point(108, 53)
        Me.cmdCloseAll.Name = "cmdCloseAll"
        Me.cmdCloseAll.Size = New System.Drawing.Size(96, 28)
        Me.cmdCloseAll.TabIndex = 3
        Me.cmdCloseAll.Text = "Close A&ll"
        Me.cmdCloseAll.UseVisualStyleBackColor = True
        '
        'cmdNewBook
        '
        Me.cmdNewBook.Location = New System.Drawing.Point(6, 53)
        Me.cmdNewBook.Name = "cmdNewBook"
        Me.cmdNewBook.Size = New System.Drawing.Size(96, 28)
        Me.cmdNewBook.TabIndex = 2
        Me.cmdNewBook.Text = "Ne&w"
        Me.cmdNewBook.UseVisualStyleBackColor = True
        '
        'cmdCloseBook
        '
        Me.cmdCloseBook.Location = New System.Drawing.Point(108, 19)
        Me.cmdCloseBook.Name = "cmdCloseBook"
        Me.cmdCloseBook.Size = New System.Drawing.Size(96, 28)
        Me.cmdCloseBook.TabIndex = 1
        Me.cmdCloseBook.Text = "Clos&e"
        Me.cmdCloseBook.UseVisualStyleBackColor = True
        '
        'cmdOpenBook
        '
        Me.cmdOpenBook.Location = New System.Drawing.Point(6, 19)
        Me.cmdOpenBook.Name = "cmdOpenBook"
        Me.cmdOpenBook.Size = New System.Drawing.Size(96, 28)
        Me.cmdOpenBook.TabIndex = 0
        Me.cmdOpenBook.Text = "&Open"
        Me.cmdOpenBook.UseVisualStyleBackColor = True
        '
        'frmWKBNavigator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(548, 503)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWKBNavigator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Workbook Navigator"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBoxButtons.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdShrink As System.Windows.Forms.Button
    Friend WithEvents lstWB As System.Windows.Forms.ListBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents chkAlwaysOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdWksProtect As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdCombine As System.Windows.Forms.Button
    Friend WithEvents cmdRename As System.Windows.Forms.Button
    Friend WithEvents cmdCopySheet As System.Windows.Forms.Button
    Friend WithEvents cmdHide As System.Windows.Forms.Button
    Friend WithEvents cmdNewSheet As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdProperties As System.Windows.Forms.Button
    Friend WithEvents cmdHistory As System.Windows.Forms.Button
    Friend WithEvents cmdWkbProtect As System.Windows.Forms.Button
    Friend WithEvents cmdSaveBookAs As System.Windows.Forms.Button
    Friend WithEvents cmdSaveBook As System.Windows.Forms.Button
    Friend WithEvents cmdCloseAll As System.Windows.Forms.Button
    Friend WithEvents cmdNewBook As System.Windows.Forms.Button
    Friend WithEvents cmdCloseBook As System.Windows.Forms.Button
    Friend WithEvents cmdOpenBook As System.Windows.Forms.Button
    Friend WithEvents chkPrintPreview As System.Windows.Forms.CheckBox
    Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
