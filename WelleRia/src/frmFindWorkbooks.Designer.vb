<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindWorkbooks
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFindWorkbooks))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtReplace = New System.Windows.Forms.TextBox()
        Me.chkReplace = New System.Windows.Forms.CheckBox()
        Me.chkConfirm = New System.Windows.Forms.CheckBox()
        Me.chkMatchCase = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optOpenWorkbooks = New System.Windows.Forms.RadioButton()
        Me.optFolder = New System.Windows.Forms.RadioButton()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.chkIncludeSubFolders = New System.Windows.Forms.CheckBox()
        Me.cmdBrowseForFolder = New System.Windows.Forms.Button()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtFind)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtReplace)
        Me.GroupBox1.Controls.Add(Me.chkReplace)
        Me.GroupBox1.Controls.Add(Me.chkConfirm)
        Me.GroupBox1.Controls.Add(Me.chkMatchCase)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(368, 128)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Find"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Fi&nd What:"
        '
        'txtFind
        '
        Me.txtFind.Location = New System.Drawing.Point(100, 19)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(256, 20)
        Me.txtFind.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Replace &With:"
        '
        'txtReplace
        '
        Me.txtReplace.Location = New System.Drawing.Point(100, 45)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Size = New System.Drawing.Size(256, 20)
        Me.txtReplace.TabIndex = 3
        '
        'chkReplace
        '
        Me.chkReplace.AutoSize = True
        Me.chkReplace.Location = New System.Drawing.Point(15, 75)
        Me.chkReplace.Name = "chkReplace"
        Me.chkReplace.Size = New System.Drawing.Size(66, 17)
        Me.chkReplace.TabIndex = 4
        Me.chkReplace.Text = "&Replace"
        Me.chkReplace.UseVisualStyleBackColor = True
        '
        'chkConfirm
        '
        Me.chkConfirm.AutoSize = True
        Me.chkConfirm.Checked = True
        Me.chkConfirm.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConfirm.Location = New System.Drawing.Point(100, 75)
        Me.chkConfirm.Name = "chkConfirm"
        Me.chkConfirm.Size = New System.Drawing.Size(155, 17)
        Me.chkConfirm.TabIndex = 5
        Me.chkConfirm.Text = "C&onfirm Each Replacement"
        Me.chkConfirm.UseVisualStyleBackColor = True
        '
        'chkMatchCase
        '
        Me.chkMatchCase.AutoSize = True
        Me.chkMatchCase.Location = New System.Drawing.Point(15, 100)
        Me.chkMatchCase.Name = "chkMatchCase"
        Me.chkMatchCase.Size = New System.Drawing.Size(83, 17)
        Me.chkMatchCase.TabIndex = 6
        Me.chkMatchCase.Text = "Match &Case"
        Me.chkMatchCase.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optOpenWorkbooks)
        Me.GroupBox2.Controls.Add(Me.optFolder)
        Me.GroupBox2.Controls.Add(Me.txtPath)
        Me.GroupBox2.Controls.Add(Me.chkIncludeSubFolders)
        Me.GroupBox2.Controls.Add(Me.cmdBrowseForFolder)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 142)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(368, 124)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Look In"
        '
        'optOpenWorkbooks
        '
        Me.optOpenWorkbooks.AutoSize = True
        Me.optOpenWorkbooks.Checked = True
        Me.optOpenWorkbooks.Location = New System.Drawing.Point(15, 20)
        Me.optOpenWorkbooks.Name = "optOpenWorkbooks"
        Me.optOpenWorkbooks.Size = New System.Drawing.Size(106, 17)
        Me.optOpenWorkbooks.TabIndex = 0
        Me.optOpenWorkbooks.TabStop = True
        Me.optOpenWorkbooks.Text = "O&pen Workbooks"
        Me.optOpenWorkbooks.UseVisualStyleBackColor = True
        '
        'optFolder
        '
        Me.optFolder.AutoSize = True
        Me.optFolder.Location = New System.Drawing.Point(15, 43)
        Me.optFolder.Name = "optFolder"
        Me.optFolder.Size = New System.Drawing.Size(127, 17)
        Me.optFolder.TabIndex = 1
        Me.optFolder.Text = "Workbooks In &Folder:"
        Me.optFolder.UseVisualStyleBackColor = True
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(15, 66)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(341, 20)
        Me.txtPath.TabIndex = 2
        '
        'chkIncludeSubFolders
        '
        Me.chkIncludeSubFolders.AutoSize = True
        Me.chkIncludeSubFolders.Location = New System.Drawing.Point(15, 97)
        Me.chkIncludeSubFolders.Name = "chkIncludeSubFolders"
        Me.chkIncludeSubFolders.Size = New System.Drawing.Size(120, 17)
        Me.chkIncludeSubFolders.TabIndex = 3
        Me.chkIncludeSubFolders.Text = "Include S&ub Folders"
        Me.chkIncludeSubFolders.UseVisualStyleBackColor = True
        '
        'cmdBrowseForFolder
        '
        Me.cmdBrowseForFolder.Location = New System.Drawing.Point(260, 90)
        Me.cmdBrowseForFolder.Name = "cmdBrowseForFolder"
        Me.cmdBrowseForFolder.Size = New System.Drawing.Size(96, 28)
        Me.cmdBrowseForFolder.TabIndex = 4
        Me.cmdBrowseForFolder.Text = "&Browse..."
        Me.cmdBrowseForFolder.UseVisualStyleBackColor = True
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(386, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 258)
        Me.GroupBoxButtons.TabIndex = 2
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 219)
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
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(8, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Finished"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'frmFindWorkbooks
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(507, 276)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFindWorkbooks"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Global Find/Replace"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseForFolder As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtFind As System.Windows.Forms.TextBox
    Public WithEvents txtReplace As System.Windows.Forms.TextBox
    Public WithEvents txtPath As System.Windows.Forms.TextBox
    Public WithEvents chkReplace As System.Windows.Forms.CheckBox
    Public WithEvents chkConfirm As System.Windows.Forms.CheckBox
    Public WithEvents chkMatchCase As System.Windows.Forms.CheckBox
    Public WithEvents chkIncludeSubFolders As System.Windows.Forms.CheckBox
    Public WithEvents optOpenWorkbooks As System.Windows.Forms.RadioButton
    Public WithEvents optFolder As System.Windows.Forms.RadioButton
End Class
