<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBrowseDB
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBrowseDB))
        Me.GroupBoxOptions = New System.Windows.Forms.GroupBox()
        Me.chkShowSystemTables = New System.Windows.Forms.CheckBox()
        Me.chkShowViews = New System.Windows.Forms.CheckBox()
        Me.chkShowTables = New System.Windows.Forms.CheckBox()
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
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdSchema = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBoxTables = New System.Windows.Forms.GroupBox()
        Me.lstTables = New System.Windows.Forms.ListBox()
        Me.GroupBoxRows = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.ContextMenuStripRows = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveGridToExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseTableToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripCols = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyColsGridToClipBoardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveColsGridToExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBoxOptions.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBoxTables.SuspendLayout()
        Me.GroupBoxRows.SuspendLayout()
        Me.ContextMenuStripRows.SuspendLayout()
        Me.ContextMenuStripCols.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxOptions
        '
        Me.GroupBoxOptions.Controls.Add(Me.chkShowSystemTables)
        Me.GroupBoxOptions.Controls.Add(Me.chkShowViews)
        Me.GroupBoxOptions.Controls.Add(Me.chkShowTables)
        Me.GroupBoxOptions.Controls.Add(Me.txtColumnEncapsulatorClose)
        Me.GroupBoxOptions.Controls.Add(Me.txtColumnEncapsulatorOpen)
        Me.GroupBoxOptions.Controls.Add(Me.txtTableEncapsulatorClose)
        Me.GroupBoxOptions.Controls.Add(Me.txtTableEncapsulatorOpen)
        Me.GroupBoxOptions.Controls.Add(Me.Label2)
        Me.GroupBoxOptions.Controls.Add(Me.Label1)
        Me.GroupBoxOptions.Controls.Add(Me.txtFilter)
        Me.GroupBoxOptions.Controls.Add(Me.optLike)
        Me.GroupBoxOptions.Controls.Add(Me.optContains)
        Me.GroupBoxOptions.Controls.Add(Me.chkFilter)
        Me.GroupBoxOptions.Location = New System.Drawing.Point(6, 211)
        Me.GroupBoxOptions.Name = "GroupBoxOptions"
        Me.GroupBoxOptions.Size = New System.Drawing.Size(222, 211)
        Me.GroupBoxOptions.TabIndex = 7
        Me.GroupBoxOptions.TabStop = False
        Me.GroupBoxOptions.Text = "Table Options"
        '
        'chkShowSystemTables
        '
        Me.chkShowSystemTables.AutoSize = True
        Me.chkShowSystemTables.Location = New System.Drawing.Point(14, 65)
        Me.chkShowSystemTables.Name = "chkShowSystemTables"
        Me.chkShowSystemTables.Size = New System.Drawing.Size(125, 17)
        Me.chkShowSystemTables.TabIndex = 2
        Me.chkShowSystemTables.Text = "Show System Tables"
        Me.chkShowSystemTables.UseVisualStyleBackColor = True
        '
        'chkShowViews
        '
        Me.chkShowViews.AutoSize = True
        Me.chkShowViews.Location = New System.Drawing.Point(14, 42)
        Me.chkShowViews.Name = "chkShowViews"
        Me.chkShowViews.Size = New System.Drawing.Size(131, 17)
        Me.chkShowViews.TabIndex = 1
        Me.chkShowViews.Text = "Show Queries / Views"
        Me.chkShowViews.UseVisualStyleBackColor = True
        '
        'chkShowTables
        '
        Me.chkShowTables.AutoSize = True
        Me.chkShowTables.Checked = True
        Me.chkShowTables.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowTables.Location = New System.Drawing.Point(14, 19)
        Me.chkShowTables.Name = "chkShowTables"
        Me.chkShowTables.Size = New System.Drawing.Size(88, 17)
        Me.chkShowTables.TabIndex = 0
        Me.chkShowTables.Text = "Show Tables"
        Me.chkShowTables.UseVisualStyleBackColor = True
        '
        'txtColumnEncapsulatorClose
        '
        Me.txtColumnEncapsulatorClose.Location = New System.Drawing.Point(185, 179)
        Me.txtColumnEncapsulatorClose.Name = "txtColumnEncapsulatorClose"
        Me.txtColumnEncapsulatorClose.Size = New System.Drawing.Size(25, 20)
        Me.txtColumnEncapsulatorClose.TabIndex = 12
        Me.txtColumnEncapsulatorClose.Text = "]"
        '
        'txtColumnEncapsulatorOpen
        '
        Me.txtColumnEncapsulatorOpen.Location = New System.Drawing.Point(154, 179)
        Me.txtColumnEncapsulatorOpen.Name = "txtColumnEncapsulatorOpen"
        Me.txtColumnEncapsulatorOpen.Size = New System.Drawing.Size(25, 20)
        Me.txtColumnEncapsulatorOpen.TabIndex = 11
        Me.txtColumnEncapsulatorOpen.Text = "["
        '
        'txtTableEncapsulatorClose
        '
        Me.txtTableEncapsulatorClose.Location = New System.Drawing.Point(185, 153)
        Me.txtTableEncapsulatorClose.Name = "txtTableEncapsulatorClose"
        Me.txtTableEncapsulatorClose.Size = New System.Drawing.Size(25, 20)
        Me.txtTableEncapsulatorClose.TabIndex = 9
        Me.txtTableEncapsulatorClose.Text = "]"
        '
        'txtTableEncapsulatorOpen
        '
        Me.txtTableEncapsulatorOpen.Location = New System.Drawing.Point(154, 153)
        Me.txtTableEncapsulatorOpen.Name = "txtTableEncapsulatorOpen"
        Me.txtTableEncapsulatorOpen.Size = New System.Drawing.Size(25, 20)
        Me.txtTableEncapsulatorOpen.TabIndex = 8
        Me.txtTableEncapsulatorOpen.Text = "["
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 181)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Column Encapsulators"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 155)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Table Encapsulators"
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(154, 121)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(56, 20)
        Me.txtFilter.TabIndex = 5
        '
        'optLike
        '
        Me.optLike.AutoSize = True
        Me.optLike.Location = New System.Drawing.Point(26, 131)
        Me.optLike.Name = "optLike"
        Me.optLike.Size = New System.Drawing.Size(81, 17)
        Me.optLike.TabIndex = 6
        Me.optLike.Text = "Names Like"
        Me.optLike.UseVisualStyleBackColor = True
        '
        'optContains
        '
        Me.optContains.AutoSize = True
        Me.optContains.Checked = True
        Me.optContains.Location = New System.Drawing.Point(26, 111)
        Me.optContains.Name = "optContains"
        Me.optContains.Size = New System.Drawing.Size(97, 17)
        Me.optContains.TabIndex = 4
        Me.optContains.TabStop = True
        Me.optContains.Text = "Name Contains"
        Me.optContains.UseVisualStyleBackColor = True
        '
        'chkFilter
        '
        Me.chkFilter.AutoSize = True
        Me.chkFilter.Location = New System.Drawing.Point(14, 88)
        Me.chkFilter.Name = "chkFilter"
        Me.chkFilter.Size = New System.Drawing.Size(114, 17)
        Me.chkFilter.TabIndex = 3
        Me.chkFilter.Text = "Filter Table Names"
        Me.chkFilter.UseVisualStyleBackColor = True
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdSchema)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(6, 428)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(222, 60)
        Me.GroupBoxButtons.TabIndex = 8
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdSchema
        '
        Me.cmdSchema.Location = New System.Drawing.Point(6, 19)
        Me.cmdSchema.Name = "cmdSchema"
        Me.cmdSchema.Size = New System.Drawing.Size(96, 28)
        Me.cmdSchema.TabIndex = 0
        Me.cmdSchema.Text = "&Schema"
        Me.cmdSchema.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdDone.Location = New System.Drawing.Point(116, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 1
        Me.cmdDone.Text = "&Close"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'GroupBoxTables
        '
        Me.GroupBoxTables.Controls.Add(Me.lstTables)
        Me.GroupBoxTables.Location = New System.Drawing.Point(6, 12)
        Me.GroupBoxTables.Name = "GroupBoxTables"
        Me.GroupBoxTables.Size = New System.Drawing.Size(222, 193)
        Me.GroupBoxTables.TabIndex = 5
        Me.GroupBoxTables.TabStop = False
        Me.GroupBoxTables.Text = "Tables"
        '
        'lstTables
        '
        Me.lstTables.FormattingEnabled = True
        Me.lstTables.Location = New System.Drawing.Point(6, 19)
        Me.lstTables.Name = "lstTables"
        Me.lstTables.Size = New System.Drawing.Size(209, 160)
        Me.lstTables.TabIndex = 0
        '
        'GroupBoxRows
        '
        Me.GroupBoxRows.Controls.Add(Me.TabControl1)
        Me.GroupBoxRows.Location = New System.Drawing.Point(234, 12)
        Me.GroupBoxRows.Name = "GroupBoxRows"
        Me.GroupBoxRows.Size = New System.Drawing.Size(573, 476)
        Me.GroupBoxRows.TabIndex = 6
        Me.GroupBoxRows.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Location = New System.Drawing.Point(9, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(558, 454)
        Me.TabControl1.TabIndex = 0
        '
        'ContextMenuStripRows
        '
        Me.ContextMenuStripRows.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToClipboardToolStripMenuItem, Me.SaveGridToExcelToolStripMenuItem, Me.ToolStripMenuItem2, Me.CloseTableToolStripMenuItem1})
        Me.ContextMenuStripRows.Name = "ContextMenuStrip1"
        Me.ContextMenuStripRows.Size = New System.Drawing.Size(175, 76)
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy To Clipboard"
        '
        'SaveGridToExcelToolStripMenuItem
        '
        Me.SaveGridToExcelToolStripMenuItem.Name = "SaveGridToExcelToolStripMenuItem"
        Me.SaveGridToExcelToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.SaveGridToExcelToolStripMenuItem.Text = "Save Grid To Excel"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(171, 6)
        '
        'CloseTableToolStripMenuItem1
        '
        Me.CloseTableToolStripMenuItem1.Name = "CloseTableToolStripMenuItem1"
        Me.CloseTableToolStripMenuItem1.Size = New System.Drawing.Size(174, 22)
        Me.CloseTableToolStripMenuItem1.Text = "Close Table"
        '
        'ContextMenuStripCols
        '
        Me.ContextMenuStripCols.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyColsGridToClipBoardToolStripMenuItem, Me.SaveColsGridToExcelToolStripMenuItem, Me.ToolStripMenuItem1, Me.CloseTableToolStripMenuItem})
        Me.ContextMenuStripCols.Name = "ContextMenuStrip1"
        Me.ContextMenuStripCols.Size = New System.Drawing.Size(175, 76)
        '
        'CopyColsGridToClipBoardToolStripMenuItem
        '
        Me.CopyColsGridToClipBoardToolStripMenuItem.Name = "CopyColsGridToClipBoardToolStripMenuItem"
        Me.CopyColsGridToClipBoardToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.CopyColsGridToClipBoardToolStripMenuItem.Text = "Copy To Clipboard"
        '
        'SaveColsGridToExcelToolStripMenuItem
        '
        Me.SaveColsGridToExcelToolStripMenuItem.Name = "SaveColsGridToExcelToolStripMenuItem"
        Me.SaveColsGridToExcelToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.SaveColsGridToExcelToolStripMenuItem.Text = "Save Grid To Excel"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(171, 6)
        '
        'CloseTableToolStripMenuItem
        '
        Me.CloseTableToolStripMenuItem.Name = "CloseTableToolStripMenuItem"
        Me.CloseTableToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.CloseTableToolStripMenuItem.Text = "Close Table"
        '
        'frmBrowseDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(815, 495)
        Me.Controls.Add(Me.GroupBoxOptions)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBoxTables)
        Me.Controls.Add(Me.GroupBoxRows)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBrowseDB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Browse Database"
        Me.GroupBoxOptions.ResumeLayout(False)
        Me.GroupBoxOptions.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBoxTables.ResumeLayout(False)
        Me.GroupBoxRows.ResumeLayout(False)
        Me.ContextMenuStripRows.ResumeLayout(False)
        Me.ContextMenuStripCols.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxOptions As System.Windows.Forms.GroupBox
    Public WithEvents chkShowSystemTables As System.Windows.Forms.CheckBox
    Public WithEvents chkShowViews As System.Windows.Forms.CheckBox
    Public WithEvents chkShowTables As System.Windows.Forms.CheckBox
    Public WithEvents txtColumnEncapsulatorClose As System.Windows.Forms.TextBox
    Public WithEvents txtColumnEncapsulatorOpen As System.Windows.Forms.TextBox
    Public WithEvents txtTableEncapsulatorClose As System.Windows.Forms.TextBox
    Public WithEvents txtTableEncapsulatorOpen As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtFilter As System.Windows.Forms.TextBox
    Public WithEvents optLike As System.Windows.Forms.RadioButton
    Public WithEvents optContains As System.Windows.Forms.RadioButton
    Public WithEvents chkFilter As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSchema As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents GroupBoxTables As System.Windows.Forms.GroupBox
    Friend WithEvents lstTables As System.Windows.Forms.ListBox
    Friend WithEvents GroupBoxRows As System.Windows.Forms.GroupBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents ContextMenuStripRows As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveGridToExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripCols As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyColsGridToClipBoardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveColsGridToExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseTableToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
