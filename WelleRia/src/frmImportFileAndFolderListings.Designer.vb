<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportFileAndFolderListings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportFileAndFolderListings))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdBrowseForFolder = New System.Windows.Forms.Button()
        Me.txtMask = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbSpecial = New System.Windows.Forms.ComboBox()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox()
        Me.chkTabular = New System.Windows.Forms.CheckBox()
        Me.chkIncludeSubFolders = New System.Windows.Forms.CheckBox()
        Me.chkFoldersOnly = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdBrowseForFolder)
        Me.GroupBox1.Controls.Add(Me.txtMask)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmbSpecial)
        Me.GroupBox1.Controls.Add(Me.txtPath)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(381, 126)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Path"
        '
        'cmdBrowseForFolder
        '
        Me.cmdBrowseForFolder.Location = New System.Drawing.Point(276, 53)
        Me.cmdBrowseForFolder.Name = "cmdBrowseForFolder"
        Me.cmdBrowseForFolder.Size = New System.Drawing.Size(96, 28)
        Me.cmdBrowseForFolder.TabIndex = 2
        Me.cmdBrowseForFolder.Text = "&Browse..."
        Me.cmdBrowseForFolder.UseVisualStyleBackColor = True
        '
        'txtMask
        '
        Me.txtMask.Location = New System.Drawing.Point(276, 92)
        Me.txtMask.Name = "txtMask"
        Me.txtMask.Size = New System.Drawing.Size(96, 20)
        Me.txtMask.TabIndex = 4
        Me.txtMask.Text = "*.*"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(182, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Wildcard (eg. *.xls or *.doc, *.wks, ...)"
        '
        'cmbSpecial
        '
        Me.cmbSpecial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpecial.FormattingEnabled = True
        Me.cmbSpecial.Location = New System.Drawing.Point(6, 53)
        Me.cmbSpecial.Name = "cmbSpecial"
        Me.cmbSpecial.Size = New System.Drawing.Size(217, 21)
        Me.cmbSpecial.TabIndex = 1
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(6, 24)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(366, 20)
        Me.txtPath.TabIndex = 0
        Me.txtPath.Text = "C:\"
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(399, 12)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 259)
        Me.GroupBoxButtons.TabIndex = 2
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 216)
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
        Me.cmdDone.Text = "&Import"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkAppendOutputToSheet)
        Me.GroupBox2.Controls.Add(Me.chkTabular)
        Me.GroupBox2.Controls.Add(Me.chkIncludeSubFolders)
        Me.GroupBox2.Controls.Add(Me.chkFoldersOnly)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 147)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(380, 124)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Options"
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(15, 88)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(149, 17)
        Me.chkAppendOutputToSheet.TabIndex = 3
        Me.chkAppendOutputToSheet.Text = "&Append To Existing Sheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        '
        'chkTabular
        '
        Me.chkTabular.AutoSize = True
        Me.chkTabular.Location = New System.Drawing.Point(14, 65)
        Me.chkTabular.Name = "chkTabular"
        Me.chkTabular.Size = New System.Drawing.Size(97, 17)
        Me.chkTabular.TabIndex = 2
        Me.chkTabular.Text = "&Tabular Format"
        Me.chkTabular.UseVisualStyleBackColor = True
        '
        'chkIncludeSubFolders
        '
        Me.chkIncludeSubFolders.AutoSize = True
        Me.chkIncludeSubFolders.Location = New System.Drawing.Point(14, 42)
        Me.chkIncludeSubFolders.Name = "chkIncludeSubFolders"
        Me.chkIncludeSubFolders.Size = New System.Drawing.Size(120, 17)
        Me.chkIncludeSubFolders.TabIndex = 1
        Me.chkIncludeSubFolders.Text = "Include S&ub Folders"
        Me.chkIncludeSubFolders.UseVisualStyleBackColor = True
        '
        'chkFoldersOnly
        '
        Me.chkFoldersOnly.AutoSize = True
        Me.chkFoldersOnly.Location = New System.Drawing.Point(15, 19)
        Me.chkFoldersOnly.Name = "chkFoldersOnly"
        Me.chkFoldersOnly.Size = New System.Drawing.Size(115, 17)
        Me.chkFoldersOnly.TabIndex = 0
        Me.chkFoldersOnly.Text = "Folder &Names Only"
        Me.chkFoldersOnly.UseVisualStyleBackColor = True
        '
        'frmImportFileAndFolderListings
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(521, 282)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportFileAndFolderListings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Import File And Folder Listings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseForFolder As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents txtMask As System.Windows.Forms.TextBox
    Public WithEvents cmbSpecial As System.Windows.Forms.ComboBox
    Public WithEvents txtPath As System.Windows.Forms.TextBox
    Public WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Public WithEvents chkTabular As System.Windows.Forms.CheckBox
    Public WithEvents chkIncludeSubFolders As System.Windows.Forms.CheckBox
    Public WithEvents chkFoldersOnly As System.Windows.Forms.CheckBox
End Class
