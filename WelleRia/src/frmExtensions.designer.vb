<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExtensions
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
    Friend WithEvents frameTree As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExtensions))
        Me.frameTree = New System.Windows.Forms.GroupBox()
        Me.TV = New System.Windows.Forms.TreeView()
        Me.frameButtons = New System.Windows.Forms.GroupBox()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.mnuOptions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ManageExtensionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditExtension = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenameExtension = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMoveExtension = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDuplicateExtension = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDownloadExtensions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportExtensions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportExtensions = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuNewExtension = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteExtension = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManageFoldersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenameFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBrowseFolders = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRefreshExtensions = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdOptions = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.frameOptions = New System.Windows.Forms.GroupBox()
        Me.chkAlwaysOnTop = New System.Windows.Forms.CheckBox()
        Me.chkCloseOnRun = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.frameTree.SuspendLayout()
        Me.frameButtons.SuspendLayout()
        Me.mnuOptions.SuspendLayout()
        Me.frameOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'frameTree
        '
        Me.frameTree.Controls.Add(Me.TV)
        Me.frameTree.Location = New System.Drawing.Point(12, 8)
        Me.frameTree.Name = "frameTree"
        Me.frameTree.Size = New System.Drawing.Size(340, 274)
        Me.frameTree.TabIndex = 0
        Me.frameTree.TabStop = False
        '
        'TV
        '
        Me.TV.ContextMenuStrip = Me.mnuOptions
        Me.TV.Location = New System.Drawing.Point(13, 16)
        Me.TV.Name = "TV"
        Me.TV.Size = New System.Drawing.Size(316, 247)
        Me.TV.TabIndex = 1
        '
        'frameButtons
        '
        Me.frameButtons.Controls.Add(Me.cmdStop)
        Me.frameButtons.Controls.Add(Me.cmdOptions)
        Me.frameButtons.Controls.Add(Me.cmdCancel)
        Me.frameButtons.Controls.Add(Me.cmdDone)
        Me.frameButtons.Location = New System.Drawing.Point(358, 8)
        Me.frameButtons.Name = "frameButtons"
        Me.frameButtons.Size = New System.Drawing.Size(111, 325)
        Me.frameButtons.TabIndex = 2
        Me.frameButtons.TabStop = False
        '
        'cmdStop
        '
        Me.cmdStop.ContextMenuStrip = Me.mnuOptions
        Me.cmdStop.Enabled = False
        Me.cmdStop.Location = New System.Drawing.Point(8, 53)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(96, 28)
        Me.cmdStop.TabIndex = 3
        Me.cmdStop.Text = "&Stop"
        Me.cmdStop.UseVisualStyleBackColor = True
        '
        'mnuOptions
        '
        Me.mnuOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.ManageExtensionsToolStripMenuItem, Me.ManageFoldersToolStripMenuItem, Me.ToolStripMenuItem6, Me.mnuRefreshExtensions})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(207, 82)
        Me.mnuOptions.Text = "Options"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(203, 6)
        '
        'ManageExtensionsToolStripMenuItem
        '
        Me.ManageExtensionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditExtension, Me.mnuRenameExtension, Me.mnuMoveExtension, Me.mnuDuplicateExtension, Me.ToolStripMenuItem1, Me.mnuDownloadExtensions, Me.mnuImportExtensions, Me.mnuExportExtensions, Me.ToolStripMenuItem4, Me.mnuNewExtension, Me.mnuDeleteExtension})
        Me.ManageExtensionsToolStripMenuItem.Name = "ManageExtensionsToolStripMenuItem"
        Me.ManageExtensionsToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.ManageExtensionsToolStripMenuItem.Text = "&Manage Extensions"
        '
        'mnuEditExtension
        '
        Me.mnuEditExtension.Name = "mnuEditExtension"
        Me.mnuEditExtension.Size = New System.Drawing.Size(219, 22)
        Me.mnuEditExtension.Text = "&Edit Extension"
        '
        'mnuRenameExtension
        '
        Me.mnuRenameExtension.Name = "mnuRenameExtension"
        Me.mnuRenameExtension.Size = New System.Drawing.Size(219, 22)
        Me.mnuRenameExtension.Text = "&Rename Extension..."
        '
        'mnuMoveExtension
        '
        Me.mnuMoveExtension.Name = "mnuMoveExtension"
        Me.mnuMoveExtension.Size = New System.Drawing.Size(219, 22)
        Me.mnuMoveExtension.Text = "&Move Extension To Folder..."
        '
        'mnuDuplicateExtension
        '
        Me.mnuDuplicateExtension.Name = "mnuDuplicateExtension"
        Me.mnuDuplicateExtension.Size = New System.Drawing.Size(219, 22)
        Me.mnuDuplicateExtension.Text = "Du&plicate Extension..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(216, 6)
        '
        'mnuDownloadExtensions
        '
        Me.mnuDownloadExtensions.Name = "mnuDownloadExtensions"
        Me.mnuDownloadExtensions.Size = New System.Drawing.Size(219, 22)
        Me.mnuDownloadExtensions.Text = "&Download Extensions..."
        Me.mnuDownloadExtensions.Visible = False
        '
        'mnuImportExtensions
        '
        Me.mnuImportExtensions.Name = "mnuImportExtensions"
        Me.mnuImportExtensions.Size = New System.Drawing.Size(219, 22)
        Me.mnuImportExtensions.Text = "&Import Extensions..."
        '
        'mnuExportExtensions
        '
        Me.mnuExportExtensions.Name = "mnuExportExtensions"
        Me.mnuExportExtensions.Size = New System.Drawing.Size(219, 22)
        Me.mnuExportExtensions.Text = "&Export Extensions..."
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(216, 6)
        '
        'mnuNewExtension
        '
        Me.mnuNewExtension.Name = "mnuNewExtension"
        Me.mnuNewExtension.Size = New System.Drawing.Size(219, 22)
        Me.mnuNewExtension.Text = "&New Extension..."
        '
        'mnuDeleteExtension
        '
        Me.mnuDeleteExtension.Name = "mnuDeleteExtension"
        Me.mnuDeleteExtension.Size = New System.Drawing.Size(219, 22)
        Me.mnuDeleteExtension.Text = "De&lete Extension..."
        '
        'ManageFoldersToolStripMenuItem
        '
        Me.ManageFoldersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewFolder, Me.mnuRenameFolder, Me.ToolStripMenuItem5, Me.mnuBrowseFolders})
        Me.ManageFoldersToolStripMenuItem.Name = "ManageFoldersToolStripMenuItem"
        Me.ManageFoldersToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.ManageFoldersToolStripMenuItem.Text = "Manage &Folders"
        '
        'mnuNewFolder
        '
        Me.mnuNewFolder.Name = "mnuNewFolder"
        Me.mnuNewFolder.Size = New System.Drawing.Size(275, 22)
        Me.mnuNewFolder.Text = "&New Folder..."
        '
        'mnuRenameFolder
        '
        Me.mnuRenameFolder.Name = "mnuRenameFolder"
        Me.mnuRenameFolder.Size = New System.Drawing.Size(275, 22)
        Me.mnuRenameFolder.Text = "&Rename Folder..."
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(272, 6)
        '
        'mnuBrowseFolders
        '
        Me.mnuBrowseFolders.Name = "mnuBrowseFolders"
        Me.mnuBrowseFolders.Size = New System.Drawing.Size(275, 22)
        Me.mnuBrowseFolders.Text = "&Browse, Organize and Remove Folders"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(203, 6)
        '
        'mnuRefreshExtensions
        '
        Me.mnuRefreshExtensions.Name = "mnuRefreshExtensions"
        Me.mnuRefreshExtensions.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mnuRefreshExtensions.Size = New System.Drawing.Size(206, 22)
        Me.mnuRefreshExtensions.Text = "&Refresh Extension List"
        '
        'cmdOptions
        '
        Me.cmdOptions.ContextMenuStrip = Me.mnuOptions
        Me.cmdOptions.Location = New System.Drawing.Point(8, 87)
        Me.cmdOptions.Name = "cmdOptions"
        Me.cmdOptions.Size = New System.Drawing.Size(96, 28)
        Me.cmdOptions.TabIndex = 1
        Me.cmdOptions.Text = "O&ptions"
        Me.cmdOptions.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(8, 121)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(8, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Run"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'frameOptions
        '
        Me.frameOptions.Controls.Add(Me.chkAlwaysOnTop)
        Me.frameOptions.Controls.Add(Me.chkCloseOnRun)
        Me.frameOptions.Location = New System.Drawing.Point(11, 288)
        Me.frameOptions.Name = "frameOptions"
        Me.frameOptions.Size = New System.Drawing.Size(341, 45)
        Me.frameOptions.TabIndex = 1
        Me.frameOptions.TabStop = False
        '
        'chkAlwaysOnTop
        '
        Me.chkAlwaysOnTop.AutoSize = True
        Me.chkAlwaysOnTop.Location = New System.Drawing.Point(14, 19)
        Me.chkAlwaysOnTop.Name = "chkAlwaysOnTop"
        Me.chkAlwaysOnTop.Size = New System.Drawing.Size(98, 17)
        Me.chkAlwaysOnTop.TabIndex = 1
        Me.chkAlwaysOnTop.Text = "&Always On Top"
        Me.chkAlwaysOnTop.UseVisualStyleBackColor = True
        '
        'chkCloseOnRun
        '
        Me.chkCloseOnRun.AutoSize = True
        Me.chkCloseOnRun.Location = New System.Drawing.Point(206, 19)
        Me.chkCloseOnRun.Name = "chkCloseOnRun"
        Me.chkCloseOnRun.Size = New System.Drawing.Size(90, 17)
        Me.chkCloseOnRun.TabIndex = 0
        Me.chkCloseOnRun.Text = "C&lose on Run"
        Me.chkCloseOnRun.UseVisualStyleBackColor = True
        Me.chkCloseOnRun.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'SaveFileDialog1
        '
        '
        'frmExtensions
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(477, 338)
        Me.Controls.Add(Me.frameOptions)
        Me.Controls.Add(Me.frameButtons)
        Me.Controls.Add(Me.frameTree)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmExtensions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Extensions"
        Me.frameTree.ResumeLayout(False)
        Me.frameButtons.ResumeLayout(False)
        Me.mnuOptions.ResumeLayout(False)
        Me.frameOptions.ResumeLayout(False)
        Me.frameOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents frameButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOptions As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents TV As System.Windows.Forms.TreeView
    Friend WithEvents frameOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkAlwaysOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents chkCloseOnRun As System.Windows.Forms.CheckBox
    Friend WithEvents mnuOptions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ManageExtensionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRenameExtension As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMoveExtension As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDuplicateExtension As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDownloadExtensions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportExtensions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportExtensions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuNewExtension As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteExtension As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManageFoldersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRenameFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBrowseFolders As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRefreshExtensions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents mnuEditExtension As System.Windows.Forms.ToolStripMenuItem
End Class
