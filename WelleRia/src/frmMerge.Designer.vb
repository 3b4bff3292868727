<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMerge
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMerge))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkInsertMergedData = New System.Windows.Forms.CheckBox()
        Me.txtMaxMatches = New System.Windows.Forms.TextBox()
        Me.cmbSensyUpper = New System.Windows.Forms.ComboBox()
        Me.cmbSensyLower = New System.Windows.Forms.ComboBox()
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkFuzzy = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkSheet2NoMatch = New System.Windows.Forms.CheckBox()
        Me.chkSheet2Match = New System.Windows.Forms.CheckBox()
        Me.chkSheet1NoMatch = New System.Windows.Forms.CheckBox()
        Me.chkSheet1Match = New System.Windows.Forms.CheckBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cmdSCheckNone = New System.Windows.Forms.Button()
        Me.cmdSCheckAll = New System.Windows.Forms.Button()
        Me.lstSheet2Columns = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.lblSSheet = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.lblPSheet = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbTSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbSSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.cmbPSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.cmdPCheckNone = New System.Windows.Forms.Button()
        Me.cmdPCheckAll = New System.Windows.Forms.Button()
        Me.lstSheet1Columns = New System.Windows.Forms.CheckedListBox()
        Me.optPSortD = New System.Windows.Forms.RadioButton()
        Me.optPSortA = New System.Windows.Forms.RadioButton()
        Me.optSSortD = New System.Windows.Forms.RadioButton()
        Me.optSSortA = New System.Windows.Forms.RadioButton()
        Me.optTSortD = New System.Windows.Forms.RadioButton()
        Me.optTSortA = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkInsertMergedData)
        Me.GroupBox1.Controls.Add(Me.txtMaxMatches)
        Me.GroupBox1.Controls.Add(Me.cmbSensyUpper)
        Me.GroupBox1.Controls.Add(Me.cmbSensyLower)
        Me.GroupBox1.Controls.Add(Me.chkAppendOutputToSheet)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.chkFuzzy)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.chkSheet2NoMatch)
        Me.GroupBox1.Controls.Add(Me.chkSheet2Match)
        Me.GroupBox1.Controls.Add(Me.chkSheet1NoMatch)
        Me.GroupBox1.Controls.Add(Me.chkSheet1Match)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 295)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(651, 197)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Merge Options: Output Rows With The Following Type(s) Of Matches"
        '
        'chkInsertMergedData
        '
        Me.chkInsertMergedData.AutoSize = True
        Me.chkInsertMergedData.Location = New System.Drawing.Point(393, 28)
        Me.chkInsertMergedData.Name = "chkInsertMergedData"
        Me.chkInsertMergedData.Size = New System.Drawing.Size(206, 17)
        Me.chkInsertMergedData.TabIndex = 1
        Me.chkInsertMergedData.Text = "Insert Merged Data Into Current Sheet"
        Me.chkInsertMergedData.UseVisualStyleBackColor = True
        Me.chkInsertMergedData.Visible = False
        '
        'txtMaxMatches
        '
        Me.txtMaxMatches.Enabled = False
        Me.txtMaxMatches.Location = New System.Drawing.Point(532, 134)
        Me.txtMaxMatches.Name = "txtMaxMatches"
        Me.txtMaxMatches.Size = New System.Drawing.Size(78, 20)
        Me.txtMaxMatches.TabIndex = 11
        Me.txtMaxMatches.Text = "10"
        '
        'cmbSensyUpper
        '
        Me.cmbSensyUpper.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSensyUpper.Enabled = False
        Me.cmbSensyUpper.FormattingEnabled = True
        Me.cmbSensyUpper.Location = New System.Drawing.Point(532, 108)
        Me.cmbSensyUpper.Name = "cmbSensyUpper"
        Me.cmbSensyUpper.Size = New System.Drawing.Size(78, 21)
        Me.cmbSensyUpper.TabIndex = 8
        '
        'cmbSensyLower
        '
        Me.cmbSensyLower.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSensyLower.Enabled = False
        Me.cmbSensyLower.FormattingEnabled = True
        Me.cmbSensyLower.Location = New System.Drawing.Point(532, 82)
        Me.cmbSensyLower.Name = "cmbSensyLower"
        Me.cmbSensyLower.Size = New System.Drawing.Size(78, 21)
        Me.cmbSensyLower.TabIndex = 6
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(393, 172)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(208, 17)
        Me.chkAppendOutputToSheet.TabIndex = 14
        Me.chkAppendOutputToSheet.Text = "Append Output To Existing Worksheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(411, 136)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Maximum Matches"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(411, 111)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Maximum Difference"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(411, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Minimum Difference:"
        '
        'chkFuzzy
        '
        Me.chkFuzzy.AutoSize = True
        Me.chkFuzzy.Location = New System.Drawing.Point(393, 59)
        Me.chkFuzzy.Name = "chkFuzzy"
        Me.chkFuzzy.Size = New System.Drawing.Size(231, 17)
        Me.chkFuzzy.TabIndex = 3
        Me.chkFuzzy.Text = "Use Levenshtein Distance Fuzzy Matching."
        Me.chkFuzzy.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 165)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(223, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "(Columns combined from Sheet1 will be blank)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(223, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "(Columns combined from Sheet2 will be blank)"
        '
        'chkSheet2NoMatch
        '
        Me.chkSheet2NoMatch.AutoSize = True
        Me.chkSheet2NoMatch.Location = New System.Drawing.Point(14, 145)
        Me.chkSheet2NoMatch.Name = "chkSheet2NoMatch"
        Me.chkSheet2NoMatch.Size = New System.Drawing.Size(257, 17)
        Me.chkSheet2NoMatch.TabIndex = 12
        Me.chkSheet2NoMatch.Text = "Rows in Sheet2 that don't match a row in Sheet1"
        Me.chkSheet2NoMatch.UseVisualStyleBackColor = True
        '
        'chkSheet2Match
        '
        Me.chkSheet2Match.AutoSize = True
        Me.chkSheet2Match.Location = New System.Drawing.Point(14, 114)
        Me.chkSheet2Match.Name = "chkSheet2Match"
        Me.chkSheet2Match.Size = New System.Drawing.Size(231, 17)
        Me.chkSheet2Match.TabIndex = 9
        Me.chkSheet2Match.Text = "Rows in Sheet2 that match a row in Sheet1"
        Me.chkSheet2Match.UseVisualStyleBackColor = True
        '
        'chkSheet1NoMatch
        '
        Me.chkSheet1NoMatch.AutoSize = True
        Me.chkSheet1NoMatch.Location = New System.Drawing.Point(14, 59)
        Me.chkSheet1NoMatch.Name = "chkSheet1NoMatch"
        Me.chkSheet1NoMatch.Size = New System.Drawing.Size(257, 17)
        Me.chkSheet1NoMatch.TabIndex = 2
        Me.chkSheet1NoMatch.Text = "Rows in Sheet1 that don't match a row in Sheet2"
        Me.chkSheet1NoMatch.UseVisualStyleBackColor = True
        '
        'chkSheet1Match
        '
        Me.chkSheet1Match.AutoSize = True
        Me.chkSheet1Match.Location = New System.Drawing.Point(14, 28)
        Me.chkSheet1Match.Name = "chkSheet1Match"
        Me.chkSheet1Match.Size = New System.Drawing.Size(231, 17)
        Me.chkSheet1Match.TabIndex = 0
        Me.chkSheet1Match.Text = "Rows in Sheet1 that match a row in Sheet2"
        Me.chkSheet1Match.UseVisualStyleBackColor = True
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(661, 4)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 488)
        Me.GroupBoxButtons.TabIndex = 5
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 443)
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmdSCheckNone)
        Me.GroupBox5.Controls.Add(Me.cmdSCheckAll)
        Me.GroupBox5.Controls.Add(Me.lstSheet2Columns)
        Me.GroupBox5.Location = New System.Drawing.Point(445, 85)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(210, 204)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "With These From Sheet2"
        '
        'cmdSCheckNone
        '
        Me.cmdSCheckNone.Location = New System.Drawing.Point(106, 165)
        Me.cmdSCheckNone.Name = "cmdSCheckNone"
        Me.cmdSCheckNone.Size = New System.Drawing.Size(96, 28)
        Me.cmdSCheckNone.TabIndex = 2
        Me.cmdSCheckNone.Text = "Clear"
        Me.cmdSCheckNone.UseVisualStyleBackColor = True
        '
        'cmdSCheckAll
        '
        Me.cmdSCheckAll.Location = New System.Drawing.Point(8, 165)
        Me.cmdSCheckAll.Name = "cmdSCheckAll"
        Me.cmdSCheckAll.Size = New System.Drawing.Size(96, 28)
        Me.cmdSCheckAll.TabIndex = 1
        Me.cmdSCheckAll.Text = "Check All"
        Me.cmdSCheckAll.UseVisualStyleBackColor = True
        '
        'lstSheet2Columns
        '
        Me.lstSheet2Columns.CheckOnClick = True
        Me.lstSheet2Columns.FormattingEnabled = True
        Me.lstSheet2Columns.Location = New System.Drawing.Point(8, 19)
        Me.lstSheet2Columns.Name = "lstSheet2Columns"
        Me.lstSheet2Columns.Size = New System.Drawing.Size(194, 139)
        Me.lstSheet2Columns.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox8)
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(651, 73)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Sheets To Merge"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.lblSSheet)
        Me.GroupBox8.Location = New System.Drawing.Point(326, 19)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(315, 41)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        '
        'lblSSheet
        '
        Me.lblSSheet.AutoSize = True
        Me.lblSSheet.Location = New System.Drawing.Point(6, 16)
        Me.lblSSheet.Name = "lblSSheet"
        Me.lblSSheet.Size = New System.Drawing.Size(39, 13)
        Me.lblSSheet.TabIndex = 0
        Me.lblSSheet.Text = "Label2"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.lblPSheet)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 19)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(309, 41)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        '
        'lblPSheet
        '
        Me.lblPSheet.AutoSize = True
        Me.lblPSheet.Location = New System.Drawing.Point(6, 16)
        Me.lblPSheet.Name = "lblPSheet"
        Me.lblPSheet.Size = New System.Drawing.Size(39, 13)
        Me.lblPSheet.TabIndex = 0
        Me.lblPSheet.Text = "Label1"
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.GroupBox3)
        Me.Frame3.Controls.Add(Me.GroupBox2)
        Me.Frame3.Controls.Add(Me.GroupBox7)
        Me.Frame3.Location = New System.Drawing.Point(4, 85)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(218, 204)
        Me.Frame3.TabIndex = 1
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Merge Rows Based On These Groups"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbTSortCol)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 141)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(198, 51)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Then By"
        '
        'cmbTSortCol
        '
        Me.cmbTSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTSortCol.FormattingEnabled = True
        Me.cmbTSortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmbTSortCol.Name = "cmbTSortCol"
        Me.cmbTSortCol.Size = New System.Drawing.Size(179, 21)
        Me.cmbTSortCol.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbSSortCol)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 80)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(198, 51)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Then By"
        '
        'cmbSSortCol
        '
        Me.cmbSSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSSortCol.FormattingEnabled = True
        Me.cmbSSortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmbSSortCol.Name = "cmbSSortCol"
        Me.cmbSSortCol.Size = New System.Drawing.Size(179, 21)
        Me.cmbSSortCol.TabIndex = 0
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.cmbPSortCol)
        Me.GroupBox7.Location = New System.Drawing.Point(12, 19)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(198, 51)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Group By"
        '
        'cmbPSortCol
        '
        Me.cmbPSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPSortCol.FormattingEnabled = True
        Me.cmbPSortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmbPSortCol.Name = "cmbPSortCol"
        Me.cmbPSortCol.Size = New System.Drawing.Size(179, 21)
        Me.cmbPSortCol.TabIndex = 0
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.cmdPCheckNone)
        Me.GroupBox9.Controls.Add(Me.cmdPCheckAll)
        Me.GroupBox9.Controls.Add(Me.lstSheet1Columns)
        Me.GroupBox9.Location = New System.Drawing.Point(228, 85)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(210, 204)
        Me.GroupBox9.TabIndex = 2
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Merge These Columns"
        '
        'cmdPCheckNone
        '
        Me.cmdPCheckNone.Location = New System.Drawing.Point(106, 164)
        Me.cmdPCheckNone.Name = "cmdPCheckNone"
        Me.cmdPCheckNone.Size = New System.Drawing.Size(96, 28)
        Me.cmdPCheckNone.TabIndex = 2
        Me.cmdPCheckNone.Text = "Clear"
        Me.cmdPCheckNone.UseVisualStyleBackColor = True
        '
        'cmdPCheckAll
        '
        Me.cmdPCheckAll.Location = New System.Drawing.Point(8, 164)
        Me.cmdPCheckAll.Name = "cmdPCheckAll"
        Me.cmdPCheckAll.Size = New System.Drawing.Size(96, 28)
        Me.cmdPCheckAll.TabIndex = 1
        Me.cmdPCheckAll.Text = "Check All"
        Me.cmdPCheckAll.UseVisualStyleBackColor = True
        '
        'lstSheet1Columns
        '
        Me.lstSheet1Columns.CheckOnClick = True
        Me.lstSheet1Columns.FormattingEnabled = True
        Me.lstSheet1Columns.Location = New System.Drawing.Point(8, 19)
        Me.lstSheet1Columns.Name = "lstSheet1Columns"
        Me.lstSheet1Columns.Size = New System.Drawing.Size(194, 139)
        Me.lstSheet1Columns.TabIndex = 0
        '
        'optPSortD
        '
        Me.optPSortD.AutoSize = True
        Me.optPSortD.Location = New System.Drawing.Point(27, 547)
        Me.optPSortD.Name = "optPSortD"
        Me.optPSortD.Size = New System.Drawing.Size(82, 17)
        Me.optPSortD.TabIndex = 7
        Me.optPSortD.Text = "Descending"
        Me.optPSortD.UseVisualStyleBackColor = True
        '
        'optPSortA
        '
        Me.optPSortA.AutoSize = True
        Me.optPSortA.Checked = True
        Me.optPSortA.Location = New System.Drawing.Point(27, 529)
        Me.optPSortA.Name = "optPSortA"
        Me.optPSortA.Size = New System.Drawing.Size(75, 17)
        Me.optPSortA.TabIndex = 6
        Me.optPSortA.TabStop = True
        Me.optPSortA.Text = "Ascending"
        Me.optPSortA.UseVisualStyleBackColor = True
        '
        'optSSortD
        '
        Me.optSSortD.AutoSize = True
        Me.optSSortD.Location = New System.Drawing.Point(27, 588)
        Me.optSSortD.Name = "optSSortD"
        Me.optSSortD.Size = New System.Drawing.Size(82, 17)
        Me.optSSortD.TabIndex = 9
        Me.optSSortD.Text = "Descending"
        Me.optSSortD.UseVisualStyleBackColor = True
        '
        'optSSortA
        '
        Me.optSSortA.AutoSize = True
        Me.optSSortA.Checked = True
        Me.optSSortA.Location = New System.Drawing.Point(27, 570)
        Me.optSSortA.Name = "optSSortA"
        Me.optSSortA.Size = New System.Drawing.Size(75, 17)
        Me.optSSortA.TabIndex = 8
        Me.optSSortA.TabStop = True
        Me.optSSortA.Text = "Ascending"
        Me.optSSortA.UseVisualStyleBackColor = True
        '
        'optTSortD
        '
        Me.optTSortD.AutoSize = True
        Me.optTSortD.Location = New System.Drawing.Point(27, 629)
        Me.optTSortD.Name = "optTSortD"
        Me.optTSortD.Size = New System.Drawing.Size(82, 17)
        Me.optTSortD.TabIndex = 11
        Me.optTSortD.Text = "Descending"
        Me.optTSortD.UseVisualStyleBackColor = True
        '
        'optTSortA
        '
        Me.optTSortA.AutoSize = True
        Me.optTSortA.Checked = True
        Me.optTSortA.Location = New System.Drawing.Point(27, 611)
        Me.optTSortA.Name = "optTSortA"
        Me.optTSortA.Size = New System.Drawing.Size(75, 17)
        Me.optTSortA.TabIndex = 10
        Me.optTSortA.TabStop = True
        Me.optTSortA.Text = "Ascending"
        Me.optTSortA.UseVisualStyleBackColor = True
        '
        'frmMerge
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(776, 497)
        Me.GroupBox3.Controls.Add(Me.optTSortD)
        Me.GroupBox3.Controls.Add(Me.optTSortA)
        Me.GroupBox2.Controls.Add(Me.optSSortD)
        Me.GroupBox2.Controls.Add(Me.optSSortA)
        Me.Controls.Add(Me.optPSortD)
        Me.Controls.Add(Me.optPSortA)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMerge"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Merge Sheets"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSCheckNone As System.Windows.Forms.Button
    Friend WithEvents cmdSCheckAll As System.Windows.Forms.Button
    Public WithEvents lstSheet2Columns As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents lblPSheet As System.Windows.Forms.Label
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents cmbTSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents cmbSSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents cmbPSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPCheckNone As System.Windows.Forms.Button
    Friend WithEvents cmdPCheckAll As System.Windows.Forms.Button
    Public WithEvents lstSheet1Columns As System.Windows.Forms.CheckedListBox
    Public WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSSheet As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtMaxMatches As System.Windows.Forms.TextBox
    Public WithEvents cmbSensyUpper As System.Windows.Forms.ComboBox
    Public WithEvents cmbSensyLower As System.Windows.Forms.ComboBox
    Public WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Public WithEvents chkFuzzy As System.Windows.Forms.CheckBox
    Public WithEvents chkSheet2NoMatch As System.Windows.Forms.CheckBox
    Public WithEvents chkSheet2Match As System.Windows.Forms.CheckBox
    Public WithEvents chkSheet1NoMatch As System.Windows.Forms.CheckBox
    Public WithEvents chkSheet1Match As System.Windows.Forms.CheckBox
    Public WithEvents chkInsertMergedData As System.Windows.Forms.CheckBox
    Public WithEvents optPSortD As System.Windows.Forms.RadioButton
    Public WithEvents optPSortA As System.Windows.Forms.RadioButton
    Public WithEvents optSSortD As System.Windows.Forms.RadioButton
    Public WithEvents optSSortA As System.Windows.Forms.RadioButton
    Public WithEvents optTSortD As System.Windows.Forms.RadioButton
    Public WithEvents optTSortA As System.Windows.Forms.RadioButton
End Class
