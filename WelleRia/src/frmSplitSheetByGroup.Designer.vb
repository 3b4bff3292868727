<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplitSheetByGroup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplitSheetByGroup))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblRowsPerGroup = New System.Windows.Forms.Label
        Me.lblSeparatorRows = New System.Windows.Forms.Label
        Me.txtRowsPerGroup = New System.Windows.Forms.TextBox
        Me.txtBlankRows = New System.Windows.Forms.TextBox
        Me.chkIncludeRowNumbers = New System.Windows.Forms.CheckBox
        Me.chkNameSheets = New System.Windows.Forms.CheckBox
        Me.chkIncludePageBreaks = New System.Windows.Forms.CheckBox
        Me.chkInsertBefore = New System.Windows.Forms.CheckBox
        Me.optPadSheets = New System.Windows.Forms.RadioButton
        Me.optSeparateGroups = New System.Windows.Forms.RadioButton
        Me.optSeparateSheets = New System.Windows.Forms.RadioButton
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdSettings = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.optTSortD = New System.Windows.Forms.RadioButton
        Me.optTSortA = New System.Windows.Forms.RadioButton
        Me.cmbTSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optSSortD = New System.Windows.Forms.RadioButton
        Me.optSSortA = New System.Windows.Forms.RadioButton
        Me.cmbSSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.optPSortD = New System.Windows.Forms.RadioButton
        Me.optPSortA = New System.Windows.Forms.RadioButton
        Me.cmbPSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblRowsPerGroup)
        Me.GroupBox1.Controls.Add(Me.lblSeparatorRows)
        Me.GroupBox1.Controls.Add(Me.txtRowsPerGroup)
        Me.GroupBox1.Controls.Add(Me.txtBlankRows)
        Me.GroupBox1.Controls.Add(Me.chkIncludeRowNumbers)
        Me.GroupBox1.Controls.Add(Me.chkNameSheets)
        Me.GroupBox1.Controls.Add(Me.chkIncludePageBreaks)
        Me.GroupBox1.Controls.Add(Me.chkInsertBefore)
        Me.GroupBox1.Controls.Add(Me.optPadSheets)
        Me.GroupBox1.Controls.Add(Me.optSeparateGroups)
        Me.GroupBox1.Controls.Add(Me.optSeparateSheets)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 206)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(282, 264)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'lblRowsPerGroup
        '
        Me.lblRowsPerGroup.AutoSize = True
        Me.lblRowsPerGroup.Location = New System.Drawing.Point(40, 127)
        Me.lblRowsPerGroup.Name = "lblRowsPerGroup"
        Me.lblRowsPerGroup.Size = New System.Drawing.Size(102, 13)
        Me.lblRowsPerGroup.TabIndex = 5
        Me.lblRowsPerGroup.Text = "# of rows per group:"
        '
        'lblSeparatorRows
        '
        Me.lblSeparatorRows.AutoSize = True
        Me.lblSeparatorRows.Enabled = False
        Me.lblSeparatorRows.Location = New System.Drawing.Point(41, 77)
        Me.lblSeparatorRows.Name = "lblSeparatorRows"
        Me.lblSeparatorRows.Size = New System.Drawing.Size(101, 13)
        Me.lblSeparatorRows.TabIndex = 2
        Me.lblSeparatorRows.Text = "# of separator rows:"
        '
        'txtRowsPerGroup
        '
        Me.txtRowsPerGroup.Enabled = False
        Me.txtRowsPerGroup.Location = New System.Drawing.Point(179, 124)
        Me.txtRowsPerGroup.Name = "txtRowsPerGroup"
        Me.txtRowsPerGroup.Size = New System.Drawing.Size(32, 20)
        Me.txtRowsPerGroup.TabIndex = 6
        Me.txtRowsPerGroup.Text = "50"
        '
        'txtBlankRows
        '
        Me.txtBlankRows.Enabled = False
        Me.txtBlankRows.Location = New System.Drawing.Point(179, 74)
        Me.txtBlankRows.Name = "txtBlankRows"
        Me.txtBlankRows.Size = New System.Drawing.Size(32, 20)
        Me.txtBlankRows.TabIndex = 3
        Me.txtBlankRows.Text = "1"
        '
        'chkIncludeRowNumbers
        '
        Me.chkIncludeRowNumbers.AutoSize = True
        Me.chkIncludeRowNumbers.Location = New System.Drawing.Point(20, 237)
        Me.chkIncludeRowNumbers.Name = "chkIncludeRowNumbers"
        Me.chkIncludeRowNumbers.Size = New System.Drawing.Size(160, 17)
        Me.chkIncludeRowNumbers.TabIndex = 10
        Me.chkIncludeRowNumbers.Text = "Include original row numbers"
        Me.chkIncludeRowNumbers.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.chkIncludeRowNumbers.UseVisualStyleBackColor = True
        '
        'chkNameSheets
        '
        Me.chkNameSheets.AutoSize = True
        Me.chkNameSheets.Location = New System.Drawing.Point(20, 214)
        Me.chkNameSheets.Name = "chkNameSheets"
        Me.chkNameSheets.Size = New System.Drawing.Size(198, 17)
        Me.chkNameSheets.TabIndex = 9
        Me.chkNameSheets.Text = "Name output sheets based on group"
        Me.chkNameSheets.UseVisualStyleBackColor = True
        '
        'chkIncludePageBreaks
        '
        Me.chkIncludePageBreaks.AutoSize = True
        Me.chkIncludePageBreaks.Enabled = False
        Me.chkIncludePageBreaks.Location = New System.Drawing.Point(20, 191)
        Me.chkIncludePageBreaks.Name = "chkIncludePageBreaks"
        Me.chkIncludePageBreaks.Size = New System.Drawing.Size(168, 17)
        Me.chkIncludePageBreaks.TabIndex = 8
        Me.chkIncludePageBreaks.Text = "Include page breaks and titles"
        Me.chkIncludePageBreaks.UseVisualStyleBackColor = True
        '
        'chkInsertBefore
        '
        Me.chkInsertBefore.AutoSize = True
        Me.chkInsertBefore.Enabled = False
        Me.chkInsertBefore.Location = New System.Drawing.Point(20, 168)
        Me.chkInsertBefore.Name = "chkInsertBefore"
        Me.chkInsertBefore.Size = New System.Drawing.Size(196, 17)
        Me.chkInsertBefore.TabIndex = 7
        Me.chkInsertBefore.Text = "Insert blank rows before each group"
        Me.chkInsertBefore.UseVisualStyleBackColor = True
        '
        'optPadSheets
        '
        Me.optPadSheets.AutoSize = True
        Me.optPadSheets.Location = New System.Drawing.Point(20, 103)
        Me.optPadSheets.Name = "optPadSheets"
        Me.optPadSheets.Size = New System.Drawing.Size(155, 17)
        Me.optPadSheets.TabIndex = 4
        Me.optPadSheets.TabStop = True
        Me.optPadSheets.Text = "Pad groups with blank rows"
        Me.optPadSheets.UseVisualStyleBackColor = True
        '
        'optSeparateGroups
        '
        Me.optSeparateGroups.AutoSize = True
        Me.optSeparateGroups.Location = New System.Drawing.Point(20, 53)
        Me.optSeparateGroups.Name = "optSeparateGroups"
        Me.optSeparateGroups.Size = New System.Drawing.Size(179, 17)
        Me.optSeparateGroups.TabIndex = 1
        Me.optSeparateGroups.TabStop = True
        Me.optSeparateGroups.Text = "Separate groups with blank rows"
        Me.optSeparateGroups.UseVisualStyleBackColor = True
        '
        'optSeparateSheets
        '
        Me.optSeparateSheets.AutoSize = True
        Me.optSeparateSheets.Location = New System.Drawing.Point(20, 19)
        Me.optSeparateSheets.Name = "optSeparateSheets"
        Me.optSeparateSheets.Size = New System.Drawing.Size(200, 17)
        Me.optSeparateSheets.TabIndex = 0
        Me.optSeparateSheets.TabStop = True
        Me.optSeparateSheets.Text = "Copy each group to a separate sheet"
        Me.optSeparateSheets.UseVisualStyleBackColor = True
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(300, 12)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 458)
        Me.GroupBoxButtons.TabIndex = 2
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 420)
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
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.GroupBox3)
        Me.Frame3.Controls.Add(Me.GroupBox2)
        Me.Frame3.Controls.Add(Me.GroupBox7)
        Me.Frame3.Location = New System.Drawing.Point(12, 12)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(282, 188)
        Me.Frame3.TabIndex = 0
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Select Group"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optTSortD)
        Me.GroupBox3.Controls.Add(Me.optTSortA)
        Me.GroupBox3.Controls.Add(Me.cmbTSortCol)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 123)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Then By"
        '
        'optTSortD
        '
        Me.optTSortD.AutoSize = True
        Me.optTSortD.Location = New System.Drawing.Point(167, 30)
        Me.optTSortD.Name = "optTSortD"
        Me.optTSortD.Size = New System.Drawing.Size(82, 17)
        Me.optTSortD.TabIndex = 2
        Me.optTSortD.Text = "Descending"
        Me.optTSortD.UseVisualStyleBackColor = True
        '
        'optTSortA
        '
        Me.optTSortA.AutoSize = True
        Me.optTSortA.Checked = True
        Me.optTSortA.Location = New System.Drawing.Point(167, 12)
        Me.optTSortA.Name = "optTSortA"
        Me.optTSortA.Size = New System.Drawing.Size(75, 17)
        Me.optTSortA.TabIndex = 0
        Me.optTSortA.TabStop = True
        Me.optTSortA.Text = "Ascending"
        Me.optTSortA.UseVisualStyleBackColor = True
        '
        'cmbTSortCol
        '
        Me.cmbTSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTSortCol.FormattingEnabled = True
        Me.cmbTSortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmbTSortCol.Name = "cmbTSortCol"
        Me.cmbTSortCol.Size = New System.Drawing.Size(149, 21)
        Me.cmbTSortCol.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optSSortD)
        Me.GroupBox2.Controls.Add(Me.optSSortA)
        Me.GroupBox2.Controls.Add(Me.cmbSSortCol)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 71)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Then By"
        '
        'optSSortD
        '
        Me.optSSortD.AutoSize = True
        Me.optSSortD.Location = New System.Drawing.Point(167, 29)
        Me.optSSortD.Name = "optSSortD"
        Me.optSSortD.Size = New System.Drawing.Size(82, 17)
        Me.optSSortD.TabIndex = 2
        Me.optSSortD.Text = "Descending"
        Me.optSSortD.UseVisualStyleBackColor = True
        '
        'optSSortA
        '
        Me.optSSortA.AutoSize = True
        Me.optSSortA.Checked = True
        Me.optSSortA.Location = New System.Drawing.Point(167, 11)
        Me.optSSortA.Name = "optSSortA"
        Me.optSSortA.Size = New System.Drawing.Size(75, 17)
        Me.optSSortA.TabIndex = 0
        Me.optSSortA.TabStop = True
        Me.optSSortA.Text = "Ascending"
        Me.optSSortA.UseVisualStyleBackColor = True
        '
        'cmbSSortCol
        '
        Me.cmbSSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSSortCol.FormattingEnabled = True
        Me.cmbSSortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmbSSortCol.Name = "cmbSSortCol"
        Me.cmbSSortCol.Size = New System.Drawing.Size(149, 21)
        Me.cmbSSortCol.TabIndex = 1
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.optPSortD)
        Me.GroupBox7.Controls.Add(Me.optPSortA)
        Me.GroupBox7.Controls.Add(Me.cmbPSortCol)
        Me.GroupBox7.Location = New System.Drawing.Point(12, 19)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Group By"
        '
        'optPSortD
        '
        Me.optPSortD.AutoSize = True
        Me.optPSortD.Location = New System.Drawing.Point(167, 28)
        Me.optPSortD.Name = "optPSortD"
        Me.optPSortD.Size = New System.Drawing.Size(82, 17)
        Me.optPSortD.TabIndex = 2
        Me.optPSortD.Text = "Descending"
        Me.optPSortD.UseVisualStyleBackColor = True
        '
        'optPSortA
        '
        Me.optPSortA.AutoSize = True
        Me.optPSortA.Checked = True
        Me.optPSortA.Location = New System.Drawing.Point(167, 10)
        Me.optPSortA.Name = "optPSortA"
        Me.optPSortA.Size = New System.Drawing.Size(75, 17)
        Me.optPSortA.TabIndex = 0
        Me.optPSortA.TabStop = True
        Me.optPSortA.Text = "Ascending"
        Me.optPSortA.UseVisualStyleBackColor = True
        '
        'cmbPSortCol
        '
        Me.cmbPSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPSortCol.FormattingEnabled = True
        Me.cmbPSortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmbPSortCol.Name = "cmbPSortCol"
        Me.cmbPSortCol.Size = New System.Drawing.Size(149, 21)
        Me.cmbPSortCol.TabIndex = 1
        '
        'frmSplitSheetByGroup
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(421, 481)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplitSheetByGroup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Split Sheet By Group"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents lblRowsPerGroup As System.Windows.Forms.Label
    Friend WithEvents lblSeparatorRows As System.Windows.Forms.Label
    Public WithEvents txtRowsPerGroup As System.Windows.Forms.TextBox
    Public WithEvents txtBlankRows As System.Windows.Forms.TextBox
    Public WithEvents chkIncludeRowNumbers As System.Windows.Forms.CheckBox
    Public WithEvents chkNameSheets As System.Windows.Forms.CheckBox
    Public WithEvents chkIncludePageBreaks As System.Windows.Forms.CheckBox
    Public WithEvents chkInsertBefore As System.Windows.Forms.CheckBox
    Public WithEvents optPadSheets As System.Windows.Forms.RadioButton
    Public WithEvents optSeparateGroups As System.Windows.Forms.RadioButton
    Public WithEvents optSeparateSheets As System.Windows.Forms.RadioButton
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents optTSortD As System.Windows.Forms.RadioButton
    Public WithEvents optTSortA As System.Windows.Forms.RadioButton
    Public WithEvents cmbTSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents optSSortD As System.Windows.Forms.RadioButton
    Public WithEvents optSSortA As System.Windows.Forms.RadioButton
    Public WithEvents cmbSSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents optPSortD As System.Windows.Forms.RadioButton
    Public WithEvents optPSortA As System.Windows.Forms.RadioButton
    Public WithEvents cmbPSortCol As System.Windows.Forms.ComboBox
End Class
