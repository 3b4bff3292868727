<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportDB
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportDB))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdDataSources = New System.Windows.Forms.Button()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.lstDS = New System.Windows.Forms.ListBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdSelectNone = New System.Windows.Forms.Button()
        Me.cmdSelectColumns = New System.Windows.Forms.Button()
        Me.cmdSelectAll = New System.Windows.Forms.Button()
        Me.lstTables = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkIndex = New System.Windows.Forms.CheckBox()
        Me.chkShowSystemTables = New System.Windows.Forms.CheckBox()
        Me.chkShowViews = New System.Windows.Forms.CheckBox()
        Me.chkShowTables = New System.Windows.Forms.CheckBox()
        Me.chkImportEmptyTables = New System.Windows.Forms.CheckBox()
        Me.chkNewWKB = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtColumnEncapsulatorClose = New System.Windows.Forms.TextBox()
        Me.txtColumnEncapsulatorOpen = New System.Windows.Forms.TextBox()
        Me.txtTableEncapsulatorClose = New System.Windows.Forms.TextBox()
        Me.txtTableEncapsulatorOpen = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.optLike = New System.Windows.Forms.RadioButton()
        Me.optContains = New System.Windows.Forms.RadioButton()
        Me.chkFilter = New System.Windows.Forms.CheckBox()
        Me.lstDS1 = New System.Windows.Forms.ListBox()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdRefresh)
        Me.GroupBox1.Controls.Add(Me.cmdDataSources)
        Me.GroupBox1.Controls.Add(Me.cmdBrowse)
        Me.GroupBox1.Controls.Add(Me.lstDS)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(238, 368)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Data Sources"
        '
        'cmdDataSources
        '
        Me.cmdDataSources.Location = New System.Drawing.Point(6, 301)
        Me.cmdDataSources.Name = "cmdDataSources"
        Me.cmdDataSources.Size = New System.Drawing.Size(96, 28)
        Me.cmdDataSources.TabIndex = 1
        Me.cmdDataSources.Text = "&Data Sources..."
        Me.cmdDataSources.UseVisualStyleBackColor = True
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(132, 301)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(96, 28)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "&Browse..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'lstDS
        '
        Me.lstDS.FormattingEnabled = True
        Me.lstDS.Location = New System.Drawing.Point(9, 18)
        Me.lstDS.Name = "lstDS"
        Me.lstDS.Size = New System.Drawing.Size(219, 277)
        Me.lstDS.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(738, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 368)
        Me.GroupBoxButtons.TabIndex = 4
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(9, 330)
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
        Me.GroupBox2.Controls.Add(Me.cmdSelectNone)
        Me.GroupBox2.Controls.Add(Me.cmdSelectColumns)
        Me.GroupBox2.Controls.Add(Me.cmdSelectAll)
        Me.GroupBox2.Controls.Add(Me.lstTables)
        Me.GroupBox2.Location = New System.Drawing.Point(256, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(260, 369)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Available Tables"
        '
        'cmdSelectNone
        '
        Me.cmdSelectNone.Location = New System.Drawing.Point(155, 333)
        Me.cmdSelectNone.Name = "cmdSelectNone"
        Me.cmdSelectNone.Size = New System.Drawing.Size(96, 28)
        Me.cmdSelectNone.TabIndex = 3
        Me.cmdSelectNone.Text = "C&lear"
        Me.cmdSelectNone.UseVisualStyleBackColor = True
        '
        'cmdSelectColumns
        '
        Me.cmdSelectColumns.Location = New System.Drawing.Point(9, 302)
        Me.cmdSelectColumns.Name = "cmdSelectColumns"
        Me.cmdSelectColumns.Size = New System.Drawing.Size(96, 28)
        Me.cmdSelectColumns.TabIndex = 1
        Me.cmdSelectColumns.Text = "C&olumns..."
        Me.cmdSelectColumns.UseVisualStyleBackColor = True
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Location = New System.Drawing.Point(155, 302)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.Size = New System.Drawing.Size(96, 28)
        Me.cmdSelectAll.TabIndex = 2
        Me.cmdSelectAll.Text = "Select &All"
        Me.cmdSelectAll.UseVisualStyleBackColor = True
        '
        'lstTables
        '
        Me.lstTables.CheckOnClick = True
        Me.lstTables.FormattingEnabled = True
        Me.lstTables.Location = New System.Drawing.Point(9, 19)
        Me.lstTables.Name = "lstTables"
        Me.lstTables.Size = New System.Drawing.Size(242, 274)
        Me.lstTables.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkIndex)
        Me.GroupBox3.Controls.Add(Me.chkShowSystemTables)
        Me.GroupBox3.Controls.Add(Me.chkShowViews)
        Me.GroupBox3.Controls.Add(Me.chkShowTables)
        Me.GroupBox3.Controls.Add(Me.chkImportEmptyTables)
        Me.GroupBox3.Controls.Add(Me.chkNewWKB)
        Me.GroupBox3.Location = New System.Drawing.Point(522, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(210, 203)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Options"
        '
        'chkIndex
        '
        Me.chkIndex.AutoSize = True
        Me.chkIndex.Checked = True
        Me.chkIndex.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIndex.Location = New System.Drawing.Point(16, 175)
        Me.chkIndex.Name = "chkIndex"
        Me.chkIndex.Size = New System.Drawing.Size(117, 17)
        Me.chkIndex.TabIndex = 5
        Me.chkIndex.Text = "Create Sheet Index"
        Me.chkIndex.UseVisualStyleBackColor = True
        '
        'chkShowSystemTables
        '
        Me.chkShowSystemTables.AutoSize = True
        Me.chkShowSystemTables.Location = New System.Drawing.Point(16, 144)
        Me.chkShowSystemTables.Name = "chkShowSystemTables"
        Me.chkShowSystemTables.Size = New System.Drawing.Size(125, 17)
        Me.chkShowSystemTables.TabIndex = 4
        Me.chkShowSystemTables.Text = "Show System Tables"
        Me.chkShowSystemTables.UseVisualStyleBackColor = True
        '
        'chkShowViews
        '
        Me.chkShowViews.AutoSize = True
        Me.chkShowViews.Location = New System.Drawing.Point(16, 113)
        Me.chkShowViews.Name = "chkShowViews"
        Me.chkShowViews.Size = New System.Drawing.Size(131, 17)
        Me.chkShowViews.TabIndex = 3
        Me.chkShowViews.Text = "Show Queries / Views"
        Me.chkShowViews.UseVisualStyleBackColor = True
        '
        'chkShowTables
        '
        Me.chkShowTables.AutoSize = True
        Me.chkShowTables.Checked = True
        Me.chkShowTables.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowTables.Location = New System.Drawing.Point(16, 83)
        Me.chkShowTables.Name = "chkShowTables"
        Me.chkShowTables.Size = New System.Drawing.Size(88, 17)
        Me.chkShowTables.TabIndex = 2
        Me.chkShowTables.Text = "Show Tables"
        Me.chkShowTables.UseVisualStyleBackColor = True
        '
        'chkImportEmptyTables
        '
        Me.chkImportEmptyTables.AutoSize = True
        Me.chkImportEmptyTables.Location = New System.Drawing.Point(16, 52)
        Me.chkImportEmptyTables.Name = "chkImportEmptyTables"
        Me.chkImportEmptyTables.Size = New System.Drawing.Size(122, 17)
        Me.chkImportEmptyTables.TabIndex = 1
        Me.chkImportEmptyTables.Text = "Import Empty Tables"
        Me.chkImportEmptyTables.UseVisualStyleBackColor = True
        '
        'chkNewWKB
        '
        Me.chkNewWKB.AutoSize = True
        Me.chkNewWKB.Checked = True
        Me.chkNewWKB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNewWKB.Location = New System.Drawing.Point(16, 21)
        Me.chkNewWKB.Name = "chkNewWKB"
        Me.chkNewWKB.Size = New System.Drawing.Size(149, 17)
        Me.chkNewWKB.TabIndex = 0
        Me.chkNewWKB.Text = "Import To New Workbook"
        Me.chkNewWKB.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtColumnEncapsulatorClose)
        Me.GroupBox4.Controls.Add(Me.txtColumnEncapsulatorOpen)
        Me.GroupBox4.Controls.Add(Me.txtTableEncapsulatorClose)
        Me.GroupBox4.Controls.Add(Me.txtTableEncapsulatorOpen)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.txtFilter)
        Me.GroupBox4.Controls.Add(Me.optLike)
        Me.GroupBox4.Controls.Add(Me.optContains)
        Me.GroupBox4.Controls.Add(Me.chkFilter)
        Me.GroupBox4.Location = New System.Drawing.Point(522, 217)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(210, 159)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Table Options"
        '
        'txtColumnEncapsulatorClose
        '
        Me.txtColumnEncapsulatorClose.Location = New System.Drawing.Point(176, 126)
        Me.txtColumnEncapsulatorClose.Name = "txtColumnEncapsulatorClose"
        Me.txtColumnEncapsulatorClose.Size = New System.Drawing.Size(25, 20)
        Me.txtColumnEncapsulatorClose.TabIndex = 9
        Me.txtColumnEncapsulatorClose.Text = "]"
        '
        'txtColumnEncapsulatorOpen
        '
        Me.txtColumnEncapsulatorOpen.Location = New System.Drawing.Point(145, 126)
        Me.txtColumnEncapsulatorOpen.Name = "txtColumnEncapsulatorOpen"
        Me.txtColumnEncapsulatorOpen.Size = New System.Drawing.Size(25, 20)
        Me.txtColumnEncapsulatorOpen.TabIndex = 8
        Me.txtColumnEncapsulatorOpen.Text = "["
        '
        'txtTableEncapsulatorClose
        '
        Me.txtTableEncapsulatorClose.Location = New System.Drawing.Point(176, 100)
        Me.txtTableEncapsulatorClose.Name = "txtTableEncapsulatorClose"
        Me.txtTableEncapsulatorClose.Size = New System.Drawing.Size(25, 20)
        Me.txtTableEncapsulatorClose.TabIndex = 6
        Me.txtTableEncapsulatorClose.Text = "]"
        '
        'txtTableEncapsulatorOpen
        '
        Me.txtTableEncapsulatorOpen.Location = New System.Drawing.Point(145, 100)
        Me.txtTableEncapsulatorOpen.Name = "txtTableEncapsulatorOpen"
        Me.txtTableEncapsulatorOpen.Size = New System.Drawing.Size(25, 20)
        Me.txtTableEncapsulatorOpen.TabIndex = 5
        Me.txtTableEncapsulatorOpen.Text = "["
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 129)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Column Encapsulators"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 103)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Table Encapsulators"
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(145, 57)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(56, 20)
        Me.txtFilter.TabIndex = 2
        '
        'optLike
        '
        Me.optLike.AutoSize = True
        Me.optLike.Location = New System.Drawing.Point(29, 68)
        Me.optLike.Name = "optLike"
        Me.optLike.Size = New System.Drawing.Size(81, 17)
        Me.optLike.TabIndex = 3
        Me.optLike.Text = "Names Like"
        Me.optLike.UseVisualStyleBackColor = True
        '
        'optContains
        '
        Me.optContains.AutoSize = True
        Me.optContains.Checked = True
        Me.optContains.Location = New System.Drawing.Point(29, 48)
        Me.optContains.Name = "optContains"
        Me.optContains.Size = New System.Drawing.Size(97, 17)
        Me.optContains.TabIndex = 1
        Me.optContains.TabStop = True
        Me.optContains.Text = "Name Contains"
        Me.optContains.UseVisualStyleBackColor = True
        '
        'chkFilter
        '
        Me.chkFilter.AutoSize = True
        Me.chkFilter.Location = New System.Drawing.Point(17, 25)
        Me.chkFilter.Name = "chkFilter"
        Me.chkFilter.Size = New System.Drawing.Size(114, 17)
        Me.chkFilter.TabIndex = 0
        Me.chkFilter.Text = "Filter Table Names"
        Me.chkFilter.UseVisualStyleBackColor = True
        '
        'lstDS1
        '
        Me.lstDS1.FormattingEnabled = True
        Me.lstDS1.Location = New System.Drawing.Point(21, 394)
        Me.lstDS1.Name = "lstDS1"
        Me.lstDS1.Size = New System.Drawing.Size(134, 17)
        Me.lstDS1.TabIndex = 5
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Location = New System.Drawing.Point(6, 332)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(96, 28)
        Me.cmdRefresh.TabIndex = 3
        Me.cmdRefresh.Text = "Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'frmImportDB
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(860, 382)
        Me.Controls.Add(Me.lstDS1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportDB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Import Database Tables"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdSelectNone As System.Windows.Forms.Button
    Friend WithEvents cmdSelectColumns As System.Windows.Forms.Button
    Friend WithEvents cmdSelectAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lstDS As System.Windows.Forms.ListBox
    Public WithEvents lstTables As System.Windows.Forms.CheckedListBox
    Public WithEvents chkNewWKB As System.Windows.Forms.CheckBox
    Public WithEvents chkIndex As System.Windows.Forms.CheckBox
    Public WithEvents chkShowSystemTables As System.Windows.Forms.CheckBox
    Public WithEvents chkShowViews As System.Windows.Forms.CheckBox
    Public WithEvents chkShowTables As System.Windows.Forms.CheckBox
    Public WithEvents chkImportEmptyTables As System.Windows.Forms.CheckBox
    Public WithEvents txtColumnEncapsulatorClose As System.Windows.Forms.TextBox
    Public WithEvents txtColumnEncapsulatorOpen As System.Windows.Forms.TextBox
    Public WithEvents txtTableEncapsulatorClose As System.Windows.Forms.TextBox
    Public WithEvents txtTableEncapsulatorOpen As System.Windows.Forms.TextBox
    Public WithEvents txtFilter As System.Windows.Forms.TextBox
    Public WithEvents optLike As System.Windows.Forms.RadioButton
    Public WithEvents optContains As System.Windows.Forms.RadioButton
    Public WithEvents chkFilter As System.Windows.Forms.CheckBox
    Friend WithEvents lstDS1 As System.Windows.Forms.ListBox
    Friend WithEvents cmdDataSources As System.Windows.Forms.Button
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button

End Class
