<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmArrangeColumns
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmArrangeColumns))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdSplit = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdAutoFit = New System.Windows.Forms.Button()
        Me.cmdInsertColumn = New System.Windows.Forms.Button()
        Me.cmdRename = New System.Windows.Forms.Button()
        Me.cmdFormat = New System.Windows.Forms.Button()
        Me.lstColumns = New System.Windows.Forms.ListBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdAddColumn = New System.Windows.Forms.Button()
        Me.cmdHide = New System.Windows.Forms.Button()
        Me.cmdMoveTo = New System.Windows.Forms.Button()
        Me.cmdMoveDown = New System.Windows.Forms.Button()
        Me.cmdMoveUp = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdSplit)
        Me.GroupBox1.Controls.Add(Me.cmdDelete)
        Me.GroupBox1.Controls.Add(Me.cmdAutoFit)
        Me.GroupBox1.Controls.Add(Me.cmdInsertColumn)
        Me.GroupBox1.Controls.Add(Me.cmdRename)
        Me.GroupBox1.Controls.Add(Me.cmdFormat)
        Me.GroupBox1.Controls.Add(Me.lstColumns)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(322, 306)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cmdSplit
        '
        Me.cmdSplit.Location = New System.Drawing.Point(213, 268)
        Me.cmdSplit.Name = "cmdSplit"
        Me.cmdSplit.Size = New System.Drawing.Size(96, 28)
        Me.cmdSplit.TabIndex = 6
        Me.cmdSplit.Text = "&Split"
        Me.cmdSplit.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(111, 268)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(96, 28)
        Me.cmdDelete.TabIndex = 5
        Me.cmdDelete.Text = "De&lete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdAutoFit
        '
        Me.cmdAutoFit.Location = New System.Drawing.Point(9, 268)
        Me.cmdAutoFit.Name = "cmdAutoFit"
        Me.cmdAutoFit.Size = New System.Drawing.Size(96, 28)
        Me.cmdAutoFit.TabIndex = 4
        Me.cmdAutoFit.Text = "&AutoFit"
        Me.cmdAutoFit.UseVisualStyleBackColor = True
        '
        'cmdInsertColumn
        '
        Me.cmdInsertColumn.Location = New System.Drawing.Point(213, 234)
        Me.cmdInsertColumn.Name = "cmdInsertColumn"
        Me.cmdInsertColumn.Size = New System.Drawing.Size(96, 28)
        Me.cmdInsertColumn.TabIndex = 3
        Me.cmdInsertColumn.Text = "&Insert"
        Me.cmdInsertColumn.UseVisualStyleBackColor = True
        '
        'cmdRename
        '
        Me.cmdRename.Location = New System.Drawing.Point(111, 234)
        Me.cmdRename.Name = "cmdRename"
        Me.cmdRename.Size = New System.Drawing.Size(96, 28)
        Me.cmdRename.TabIndex = 2
        Me.cmdRename.Text = "&Rename"
        Me.cmdRename.UseVisualStyleBackColor = True
        '
        'cmdFormat
        '
        Me.cmdFormat.Location = New System.Drawing.Point(9, 234)
        Me.cmdFormat.Name = "cmdFormat"
        Me.cmdFormat.Size = New System.Drawing.Size(96, 28)
        Me.cmdFormat.TabIndex = 1
        Me.cmdFormat.Text = "For&mat"
        Me.cmdFormat.UseVisualStyleBackColor = True
        '
        'lstColumns
        '
        Me.lstColumns.FormattingEnabled = True
        Me.lstColumns.Location = New System.Drawing.Point(9, 16)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(300, 212)
        Me.lstColumns.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdAddColumn)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHide)
        Me.GroupBoxButtons.Controls.Add(Me.cmdMoveTo)
        Me.GroupBoxButtons.Controls.Add(Me.cmdMoveDown)
        Me.GroupBoxButtons.Controls.Add(Me.cmdMoveUp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(340, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 306)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdAddColumn
        '
        Me.cmdAddColumn.Location = New System.Drawing.Point(8, 234)
        Me.cmdAddColumn.Name = "cmdAddColumn"
        Me.cmdAddColumn.Size = New System.Drawing.Size(96, 28)
        Me.cmdAddColumn.TabIndex = 5
        Me.cmdAddColumn.Text = "A&dd"
        Me.cmdAddColumn.UseVisualStyleBackColor = True
        '
        'cmdHide
        '
        Me.cmdHide.Location = New System.Drawing.Point(8, 155)
        Me.cmdHide.Name = "cmdHide"
        Me.cmdHide.Size = New System.Drawing.Size(96, 28)
        Me.cmdHide.TabIndex = 4
        Me.cmdHide.Text = "Hid&e/Unhide"
        Me.cmdHide.UseVisualStyleBackColor = True
        '
        'cmdMoveTo
        '
        Me.cmdMoveTo.Enabled = False
        Me.cmdMoveTo.Location = New System.Drawing.Point(8, 121)
        Me.cmdMoveTo.Name = "cmdMoveTo"
        Me.cmdMoveTo.Size = New System.Drawing.Size(96, 28)
        Me.cmdMoveTo.TabIndex = 3
        Me.cmdMoveTo.Text = "Move &To..."
        Me.cmdMoveTo.UseVisualStyleBackColor = True
        '
        'cmdMoveDown
        '
        Me.cmdMoveDown.Enabled = False
        Me.cmdMoveDown.Location = New System.Drawing.Point(8, 87)
        Me.cmdMoveDown.Name = "cmdMoveDown"
        Me.cmdMoveDown.Size = New System.Drawing.Size(96, 28)
        Me.cmdMoveDown.TabIndex = 2
        Me.cmdMoveDown.Text = "Move Do&wn"
        Me.cmdMoveDown.UseVisualStyleBackColor = True
        '
        'cmdMoveUp
        '
        Me.cmdMoveUp.Enabled = False
        Me.cmdMoveUp.Location = New System.Drawing.Point(8, 53)
        Me.cmdMoveUp.Name = "cmdMoveUp"
        Me.cmdMoveUp.Size = New System.Drawing.Size(96, 28)
        Me.cmdMoveUp.TabIndex = 1
        Me.cmdMoveUp.Text = "Move &Up"
        Me.cmdMoveUp.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 268)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdDone.Location = New System.Drawing.Point(8, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Finished"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'frmArrangeColumns
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdDone
        Me.ClientSize = New System.Drawing.Size(462, 325)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmArrangeColumns"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Arrange Columns"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents lstColumns As System.Windows.Forms.ListBox
    Friend WithEvents cmdSplit As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdAutoFit As System.Windows.Forms.Button
    Friend WithEvents cmdInsertColumn As System.Windows.Forms.Button
    Friend WithEvents cmdRename As System.Windows.Forms.Button
    Friend WithEvents cmdFormat As System.Windows.Forms.Button
    Friend WithEvents cmdAddColumn As System.Windows.Forms.Button
    Friend WithEvents cmdHide As System.Windows.Forms.Button
    Friend WithEvents cmdMoveTo As System.Windows.Forms.Button
    Friend WithEvents cmdMoveDown As System.Windows.Forms.Button
    Friend WithEvents cmdMoveUp As System.Windows.Forms.Button
End Class
