Partial Class frmQBE
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQBE))
        Me.frameColumns = New System.Windows.Forms.GroupBox()
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox()
        Me.chkNot = New System.Windows.Forms.CheckBox()
        Me.chkFieldAnd = New System.Windows.Forms.CheckBox()
        Me.lstColumns = New System.Windows.Forms.CheckedListBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdPreview = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.frameCriteria = New System.Windows.Forms.GroupBox()
        Me.txtCriteria = New System.Windows.Forms.TextBox()
        Me.frameCommon = New System.Windows.Forms.GroupBox()
        Me.cmbItemsLE = New System.Windows.Forms.TextBox()
        Me.cmbItemsGE = New System.Windows.Forms.TextBox()
        Me.cmdRangeEQ = New System.Windows.Forms.Button()
        Me.cmbItemsEQ = New System.Windows.Forms.TextBox()
        Me.cmdRangeContaining = New System.Windows.Forms.Button()
        Me.cmbItemsContaining = New System.Windows.Forms.TextBox()
        Me.chkItemsLE = New System.Windows.Forms.CheckBox()
        Me.chkItemsGE = New System.Windows.Forms.CheckBox()
        Me.chkItemsEQ = New System.Windows.Forms.CheckBox()
        Me.chkItemsContaining = New System.Windows.Forms.CheckBox()
        Me.frameText = New System.Windows.Forms.GroupBox()
        Me.chkTextAnd = New System.Windows.Forms.CheckBox()
        Me.chkPunctuation = New System.Windows.Forms.CheckBox()
        Me.chkUpperCase = New System.Windows.Forms.CheckBox()
        Me.chkLowerCase = New System.Windows.Forms.CheckBox()
        Me.chkMixedCase = New System.Windows.Forms.CheckBox()
        Me.chkBlankItems = New System.Windows.Forms.CheckBox()
        Me.frameDates = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtItemsOlderThanDays = New System.Windows.Forms.TextBox()
        Me.txtDOWEquals = New System.Windows.Forms.TextBox()
        Me.txtDayEquals = New System.Windows.Forms.TextBox()
        Me.txtMonthEquals = New System.Windows.Forms.TextBox()
        Me.txtYearEquals = New System.Windows.Forms.TextBox()
        Me.dtDatesBetween2 = New System.Windows.Forms.DateTimePicker()
        Me.dtDatesBetween1 = New System.Windows.Forms.DateTimePicker()
        Me.dtItemsOlderThanDaysDate = New System.Windows.Forms.DateTimePicker()
        Me.dtItemsYoungerThan = New System.Windows.Forms.DateTimePicker()
        Me.dtItemsOlderThan = New System.Windows.Forms.DateTimePicker()
        Me.chkDateAnd = New System.Windows.Forms.CheckBox()
        Me.chkBlankDates = New System.Windows.Forms.CheckBox()
        Me.chkItemsOlderThanDays = New System.Windows.Forms.CheckBox()
        Me.chkDOWEquals = New System.Windows.Forms.CheckBox()
        Me.chkDatesBetween = New System.Windows.Forms.CheckBox()
        Me.chkDayEquals = New System.Windows.Forms.CheckBox()
        Me.chkMonthEquals = New System.Windows.Forms.CheckBox()
        Me.chkYearEquals = New System.Windows.Forms.CheckBox()
        Me.chkItemsYoungerThan = New System.Windows.Forms.CheckBox()
        Me.chkItemsOlderThan = New System.Windows.Forms.CheckBox()
        Me.frameNumbers = New System.Windows.Forms.GroupBox()
        Me.cmbItems0Trailing = New System.Windows.Forms.TextBox()
        Me.chkNumberAnd = New System.Windows.Forms.CheckBox()
        Me.chkNegativeItems = New System.Windows.Forms.CheckBox()
        Me.chkPositiveItems = New System.Windows.Forms.CheckBox()
        Me.chkItems0Trailing = New System.Windows.Forms.CheckBox()
        Me.chkItems0 = New System.Windows.Forms.CheckBox()
        Me.chkCopyRows = New System.Windows.Forms.CheckBox()
        Me.chkHighlightRows = New System.Windows.Forms.CheckBox()
        Me.frameColumns.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.frameCriteria.SuspendLayout()
        Me.frameCommon.SuspendLayout()
        Me.frameText.SuspendLayout()
        Me.frameDates.SuspendLayout()
        Me.frameNumbers.SuspendLayout()
        Me.SuspendLayout()
        '
        'frameColumns
        '
        Me.frameColumns.Controls.Add(Me.chkAppendOutputToSheet)
        Me.frameColumns.Controls.Add(Me.chkNot)
        Me.frameColumns.Controls.Add(Me.chkFieldAnd)
        Me.frameColumns.Controls.Add(Me.lstColumns)
        Me.frameColumns.Location = New System.Drawing.Point(12, 8)
        Me.frameColumns.Name = "frameColumns"
        Me.frameColumns.Size = New System.Drawing.Size(227, 395)
        Me.frameColumns.TabIndex = 0
        Me.frameColumns.TabStop = False
        Me.frameColumns.Text = "Column(s) To Query"
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(6, 365)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(208, 17)
        Me.chkAppendOutputToSheet.TabIndex = 3
        Me.chkAppendOutputToSheet.Text = "Append Output To Existing Worksheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        '
        'chkNot
        '
        Me.chkNot.AutoSize = True
        Me.chkNot.Location = New System.Drawing.Point(6, 333)
        Me.chkNot.Name = "chkNot"
        Me.chkNot.Size = New System.Drawing.Size(149, 17)
        Me.chkNot.TabIndex = 2
        Me.chkNot.Text = "Reverse conditions (NOT)"
        Me.chkNot.UseVisualStyleBackColor = True
        '
        'chkFieldAnd
        '
        Me.chkFieldAnd.Checked = True
        Me.chkFieldAnd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFieldAnd.Location = New System.Drawing.Point(6, 284)
        Me.chkFieldAnd.Name = "chkFieldAnd"
        Me.chkFieldAnd.Size = New System.Drawing.Size(207, 43)
        Me.chkFieldAnd.TabIndex = 1
        Me.chkFieldAnd.Text = "All selected columns must meet at least one condition (AND)"
        Me.chkFieldAnd.UseVisualStyleBackColor = True
        '
        'lstColumns
        '
        Me.lstColumns.FormattingEnabled = True
        Me.lstColumns.Location = New System.Drawing.Point(10, 19)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(207, 259)
        Me.lstColumns.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdPreview)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 395)
        Me.GroupBoxButtons.TabIndex = 3
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdPreview
        '
        Me.cmdPreview.Location = New System.Drawing.Point(8, 53)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(96, 28)
        Me.cmdPreview.TabIndex = 1
        Me.cmdPreview.Text = "&Preview"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 354)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdSettings
        '
        Me.cmdSettings.Location = New System.Drawing.Point(8, 121)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(96, 28)
        Me.cmdSettings.TabIndex = 3
        Me.cmdSettings.Text = "Settin&gs"
        Me.cmdSettings.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(8, 87)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 2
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
        'frameCriteria
        '
        Me.frameCriteria.Controls.Add(Me.txtCriteria)
        Me.frameCriteria.Location = New System.Drawing.Point(12, 409)
        Me.frameCriteria.Name = "frameCriteria"
        Me.frameCriteria.Size = New System.Drawing.Size(688, 128)
        Me.frameCriteria.TabIndex = 5
        Me.frameCriteria.TabStop = False
        Me.frameCriteria.Text = "Criteria"
        '
        'txtCriteria
        '
        Me.txtCriteria.Location = New System.Drawing.Point(14, 19)
        Me.txtCriteria.Multiline = True
        Me.txtCriteria.Name = "txtCriteria"
        Me.txtCriteria.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtCriteria.Size = New System.Drawing.Size(661, 98)
        Me.txtCriteria.TabIndex = 0
        '
        'frameCommon
        '
        Me.frameCommon.Controls.Add(Me.cmbItemsLE)
        Me.frameCommon.Controls.Add(Me.cmbItemsGE)
        Me.frameCommon.Controls.Add(Me.cmdRangeEQ)
        Me.frameCommon.Controls.Add(Me.cmbItemsEQ)
        Me.frameCommon.Controls.Add(Me.cmdRangeContaining)
        Me.frameCommon.Controls.Add(Me.cmbItemsContaining)
        Me.frameCommon.Controls.Add(Me.chkItemsLE)
        Me.frameCommon.Controls.Add(Me.chkItemsGE)
        Me.frameCommon.Controls.Add(Me.chkItemsEQ)
        Me.frameCommon.Controls.Add(Me.chkItemsContaining)
        Me.frameCommon.Location = New System.Drawing.Point(249, 8)
        Me.frameCommon.Name = "frameCommon"
        Me.frameCommon.Size = New System.Drawing.Size(336, 233)
        Me.frameCommon.TabIndex = 1
        Me.frameCommon.TabStop = False
        Me.frameCommon.Text = "Select Rows Where"
        '
        'cmbItemsLE
        '
        Me.cmbItemsLE.Location = New System.Drawing.Point(25, 193)
        Me.cmbItemsLE.Name = "cmbItemsLE"
        Me.cmbItemsLE.Size = New System.Drawing.Size(225, 20)
        Me.cmbItemsLE.TabIndex = 9
        '
        'cmbItemsGE
        '
        Me.cmbItemsGE.Location = New System.Drawing.Point(25, 144)
        Me.cmbItemsGE.Name = "cmbItemsGE"
        Me.cmbItemsGE.Size = New System.Drawing.Size(225, 20)
        Me.cmbItemsGE.TabIndex = 7
        '
        'cmdRangeEQ
        '
        Me.cmdRangeEQ.Location = New System.Drawing.Point(256, 87)
        Me.cmdRangeEQ.Name = "cmdRangeEQ"
        Me.cmdRangeEQ.Size = New System.Drawing.Size(74, 24)
        Me.cmdRangeEQ.TabIndex = 5
        Me.cmdRangeEQ.Text = "Range"
        Me.cmdRangeEQ.UseVisualStyleBackColor = True
        '
        'cmbItemsEQ
        '
        Me.cmbItemsEQ.Location = New System.Drawing.Point(25, 90)
        Me.cmbItemsEQ.Name = "cmbItemsEQ"
        Me.cmbItemsEQ.Size = New System.Drawing.Size(225, 20)
        Me.cmbItemsEQ.TabIndex = 4
        '
        'cmdRangeContaining
        '
        Me.cmdRangeContaining.Location = New System.Drawing.Point(256, 38)
        Me.cmdRangeContaining.Name = "cmdRangeContaining"
        Me.cmdRangeContaining.Size = New System.Drawing.Size(74, 24)
        Me.cmdRangeContaining.TabIndex = 2
        Me.cmdRangeContaining.Text = "Range"
        Me.cmdRangeContaining.UseVisualStyleBackColor = True
        '
        'cmbItemsContaining
        '
        Me.cmbItemsContaining.Location = New System.Drawing.Point(25, 41)
        Me.cmbItemsContaining.Name = "cmbItemsContaining"
        Me.cmbItemsContaining.Size = New System.Drawing.Size(225, 20)
        Me.cmbItemsContaining.TabIndex = 1
        '
        'chkItemsLE
        '
        Me.chkItemsLE.AutoSize = True
        Me.chkItemsLE.Location = New System.Drawing.Point(16, 170)
        Me.chkItemsLE.Name = "chkItemsLE"
        Me.chkItemsLE.Size = New System.Drawing.Size(76, 17)
        Me.chkItemsLE.TabIndex = 8
        Me.chkItemsLE.Text = "Column <="
        Me.chkItemsLE.UseVisualStyleBackColor = True
        '
        'chkItemsGE
        '
        Me.chkItemsGE.AutoSize = True
        Me.chkItemsGE.Location = New System.Drawing.Point(16, 121)
        Me.chkItemsGE.Name = "chkItemsGE"
        Me.chkItemsGE.Size = New System.Drawing.Size(76, 17)
        Me.chkItemsGE.TabIndex = 6
        Me.chkItemsGE.Text = "Column >="
        Me.chkItemsGE.UseVisualStyleBackColor = True
        '
        'chkItemsEQ
        '
        Me.chkItemsEQ.AutoSize = True
        Me.chkItemsEQ.Location = New System.Drawing.Point(16, 67)
        Me.chkItemsEQ.Name = "chkItemsEQ"
        Me.chkItemsEQ.Size = New System.Drawing.Size(99, 17)
        Me.chkItemsEQ.TabIndex = 3
        Me.chkItemsEQ.Text = "Column Equals:"
        Me.chkItemsEQ.UseVisualStyleBackColor = True
        '
        'chkItemsContaining
        '
        Me.chkItemsContaining.AutoSize = True
        Me.chkItemsContaining.Location = New System.Drawing.Point(16, 19)
        Me.chkItemsContaining.Name = "chkItemsContaining"
        Me.chkItemsContaining.Size = New System.Drawing.Size(108, 17)
        Me.chkItemsContaining.TabIndex = 0
        Me.chkItemsContaining.Text = "Column Contains:"
        Me.chkItemsContaining.UseVisualStyleBackColor = True
        '
        'frameText
        '
        Me.frameText.Controls.Add(Me.chkTextAnd)
        Me.frameText.Controls.Add(Me.chkPunctuation)
        Me.frameText.Controls.Add(Me.chkUpperCase)
        Me.frameText.Controls.Add(Me.chkLowerCase)
        Me.frameText.Controls.Add(Me.chkMixedCase)
        Me.frameText.Controls.Add(Me.chkBlankItems)
        Me.frameText.Location = New System.Drawing.Point(249, 247)
        Me.frameText.Name = "frameText"
        Me.frameText.Size = New System.Drawing.Size(336, 156)
        Me.frameText.TabIndex = 2
        Me.frameText.TabStop = False
        '
        'chkTextAnd
        '
        Me.chkTextAnd.AutoSize = True
        Me.chkTextAnd.Checked = True
        Me.chkTextAnd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTextAnd.Location = New System.Drawing.Point(16, 131)
        Me.chkTextAnd.Name = "chkTextAnd"
        Me.chkTextAnd.Size = New System.Drawing.Size(156, 17)
        Me.chkTextAnd.TabIndex = 5
        Me.chkTextAnd.Text = "All Conditions Must Be True"
        Me.chkTextAnd.UseVisualStyleBackColor = True
        '
        'chkPunctuation
        '
        Me.chkPunctuation.AutoSize = True
        Me.chkPunctuation.Location = New System.Drawing.Point(16, 100)
        Me.chkPunctuation.Name = "chkPunctuation"
        Me.chkPunctuation.Size = New System.Drawing.Size(164, 17)
        Me.chkPunctuation.TabIndex = 4
        Me.chkPunctuation.Text = "Items Containing Punctuation"
        Me.chkPunctuation.UseVisualStyleBackColor = True
        '
        'chkUpperCase
        '
        Me.chkUpperCase.AutoSize = True
        Me.chkUpperCase.Location = New System.Drawing.Point(16, 79)
        Me.chkUpperCase.Name = "chkUpperCase"
        Me.chkUpperCase.Size = New System.Drawing.Size(110, 17)
        Me.chkUpperCase.TabIndex = 3
        Me.chkUpperCase.Text = "Upper Case Items"
        Me.chkUpperCase.UseVisualStyleBackColor = True
        '
        'chkLowerCase
        '
        Me.chkLowerCase.AutoSize = True
        Me.chkLowerCase.Location = New System.Drawing.Point(16, 58)
        Me.chkLowerCase.Name = "chkLowerCase"
        Me.chkLowerCase.Size = New System.Drawing.Size(110, 17)
        Me.chkLowerCase.TabIndex = 2
        Me.chkLowerCase.Text = "Lower Case Items"
        Me.chkLowerCase.UseVisualStyleBackColor = True
        '
        'chkMixedCase
        '
        Me.chkMixedCase.AutoSize = True
        Me.chkMixedCase.Location = New System.Drawing.Point(16, 36)
        Me.chkMixedCase.Name = "chkMixedCase"
        Me.chkMixedCase.Size = New System.Drawing.Size(109, 17)
        Me.chkMixedCase.TabIndex = 1
        Me.chkMixedCase.Text = "Mixed Case Items"
        Me.chkMixedCase.UseVisualStyleBackColor = True
        '
        'chkBlankItems
        '
        Me.chkBlankItems.AutoSize = True
        Me.chkBlankItems.Location = New System.Drawing.Point(16, 15)
        Me.chkBlankItems.Name = "chkBlankItems"
        Me.chkBlankItems.Size = New System.Drawing.Size(81, 17)
        Me.chkBlankItems.TabIndex = 0
        Me.chkBlankItems.Text = "Blank Items"
        Me.chkBlankItems.UseVisualStyleBackColor = True
        '
        'frameDates
        '
        Me.frameDates.Controls.Add(Me.Label1)
        Me.frameDates.Controls.Add(Me.txtItemsOlderThanDays)
        Me.frameDates.Controls.Add(Me.txtDOWEquals)
        Me.frameDates.Controls.Add(Me.txtDayEquals)
        Me.frameDates.Controls.Add(Me.txtMonthEquals)
        Me.frameDates.Controls.Add(Me.txtYearEquals)
        Me.frameDates.Controls.Add(Me.dtDatesBetween2)
        Me.frameDates.Controls.Add(Me.dtDatesBetween1)
        Me.frameDates.Controls.Add(Me.dtItemsOlderThanDaysDate)
        Me.frameDates.Controls.Add(Me.dtItemsYoungerThan)
        Me.frameDates.Controls.Add(Me.dtItemsOlderThan)
        Me.frameDates.Controls.Add(Me.chkDateAnd)
        Me.frameDates.Controls.Add(Me.chkBlankDates)
        Me.frameDates.Controls.Add(Me.chkItemsOlderThanDays)
        Me.frameDates.Controls.Add(Me.chkDOWEquals)
        Me.frameDates.Controls.Add(Me.chkDatesBetween)
        Me.frameDates.Controls.Add(Me.chkDayEquals)
        Me.frameDates.Controls.Add(Me.chkMonthEquals)
        Me.frameDates.Controls.Add(Me.chkYearEquals)
        Me.frameDates.Controls.Add(Me.chkItemsYoungerThan)
        Me.frameDates.Controls.Add(Me.chkItemsOlderThan)
        Me.frameDates.Location = New System.Drawing.Point(792, 8)
        Me.frameDates.Name = "frameDates"
        Me.frameDates.Size = New System.Drawing.Size(336, 395)
        Me.frameDates.TabIndex = 4
        Me.frameDates.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(245, 286)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Days From"
        '
        'txtItemsOlderThanDays
        '
        Me.txtItemsOlderThanDays.Location = New System.Drawing.Point(180, 283)
        Me.txtItemsOlderThanDays.Name = "txtItemsOlderThanDays"
        Me.txtItemsOlderThanDays.Size = New System.Drawing.Size(59, 20)
        Me.txtItemsOlderThanDays.TabIndex = 16
        '
        'txtDOWEquals
        '
        Me.txtDOWEquals.Location = New System.Drawing.Point(180, 184)
        Me.txtDOWEquals.Name = "txtDOWEquals"
        Me.txtDOWEquals.Size = New System.Drawing.Size(139, 20)
        Me.txtDOWEquals.TabIndex = 11
        '
        'txtDayEquals
        '
        Me.txtDayEquals.Location = New System.Drawing.Point(180, 151)
        Me.txtDayEquals.Name = "txtDayEquals"
        Me.txtDayEquals.Size = New System.Drawing.Size(139, 20)
        Me.txtDayEquals.TabIndex = 9
        '
        'txtMonthEquals
        '
        Me.txtMonthEquals.Location = New System.Drawing.Point(180, 118)
        Me.txtMonthEquals.Name = "txtMonthEquals"
        Me.txtMonthEquals.Size = New System.Drawing.Size(139, 20)
        Me.txtMonthEquals.TabIndex = 7
        '
        'txtYearEquals
        '
        Me.txtYearEquals.Location = New System.Drawing.Point(180, 85)
        Me.txtYearEquals.Name = "txtYearEquals"
        Me.txtYearEquals.Size = New System.Drawing.Size(139, 20)
        Me.txtYearEquals.TabIndex = 5
        '
        'dtDatesBetween2
        '
        Me.dtDatesBetween2.Location = New System.Drawing.Point(180, 250)
        Me.dtDatesBetween2.Name = "dtDatesBetween2"
        Me.dtDatesBetween2.Size = New System.Drawing.Size(139, 20)
        Me.dtDatesBetween2.TabIndex = 14
        '
        'dtDatesBetween1
        '
        Me.dtDatesBetween1.Location = New System.Drawing.Point(180, 215)
        Me.dtDatesBetween1.Name = "dtDatesBetween1"
        Me.dtDatesBetween1.Size = New System.Drawing.Size(139, 20)
        Me.dtDatesBetween1.TabIndex = 13
        '
        'dtItemsOlderThanDaysDate
        '
        Me.dtItemsOlderThanDaysDate.Location = New System.Drawing.Point(180, 316)
        Me.dtItemsOlderThanDaysDate.Name = "dtItemsOlderThanDaysDate"
        Me.dtItemsOlderThanDaysDate.Size = New System.Drawing.Size(139, 20)
        Me.dtItemsOlderThanDaysDate.TabIndex = 18
        '
        'dtItemsYoungerThan
        '
        Me.dtItemsYoungerThan.Location = New System.Drawing.Point(180, 52)
        Me.dtItemsYoungerThan.Name = "dtItemsYoungerThan"
        Me.dtItemsYoungerThan.Size = New System.Drawing.Size(139, 20)
        Me.dtItemsYoungerThan.TabIndex = 2
        '
        'dtItemsOlderThan
        '
        Me.dtItemsOlderThan.Location = New System.Drawing.Point(180, 19)
        Me.dtItemsOlderThan.Name = "dtItemsOlderThan"
        Me.dtItemsOlderThan.Size = New System.Drawing.Size(139, 20)
        Me.dtItemsOlderThan.TabIndex = 0
        '
        'chkDateAnd
        '
        Me.chkDateAnd.AutoSize = True
        Me.chkDateAnd.Checked = True
        Me.chkDateAnd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDateAnd.Location = New System.Drawing.Point(16, 372)
        Me.chkDateAnd.Name = "chkDateAnd"
        Me.chkDateAnd.Size = New System.Drawing.Size(156, 17)
        Me.chkDateAnd.TabIndex = 20
        Me.chkDateAnd.Text = "All Conditions Must Be True"
        Me.chkDateAnd.UseVisualStyleBackColor = True
        '
        'chkBlankDates
        '
        Me.chkBlankDates.AutoSize = True
        Me.chkBlankDates.Location = New System.Drawing.Point(16, 333)
        Me.chkBlankDates.Name = "chkBlankDates"
        Me.chkBlankDates.Size = New System.Drawing.Size(90, 17)
        Me.chkBlankDates.TabIndex = 19
        Me.chkBlankDates.Text = "Date Is Blank"
        Me.chkBlankDates.UseVisualStyleBackColor = True
        '
        'chkItemsOlderThanDays
        '
        Me.chkItemsOlderThanDays.AutoSize = True
        Me.chkItemsOlderThanDays.Location = New System.Drawing.Point(16, 285)
        Me.chkItemsOlderThanDays.Name = "chkItemsOlderThanDays"
        Me.chkItemsOlderThanDays.Size = New System.Drawing.Size(119, 17)
        Me.chkItemsOlderThanDays.TabIndex = 15
        Me.chkItemsOlderThanDays.Text = "Date Is Older Than:"
        Me.chkItemsOlderThanDays.UseVisualStyleBackColor = True
        '
        'chkDOWEquals
        '
        Me.chkDOWEquals.AutoSize = True
        Me.chkDOWEquals.Location = New System.Drawing.Point(16, 186)
        Me.chkDOWEquals.Name = "chkDOWEquals"
        Me.chkDOWEquals.Size = New System.Drawing.Size(129, 17)
        Me.chkDOWEquals.TabIndex = 10
        Me.chkDOWEquals.Text = "Day Of Week Equals:"
        Me.chkDOWEquals.UseVisualStyleBackColor = True
        '
        'chkDatesBetween
        '
        Me.chkDatesBetween.AutoSize = True
        Me.chkDatesBetween.Location = New System.Drawing.Point(16, 218)
        Me.chkDatesBetween.Name = "chkDatesBetween"
        Me.chkDatesBetween.Size = New System.Drawing.Size(111, 17)
        Me.chkDatesBetween.TabIndex = 12
        Me.chkDatesBetween.Text = "Date Is  Between:"
        Me.chkDatesBetween.UseVisualStyleBackColor = True
        '
        'chkDayEquals
        '
        Me.chkDayEquals.AutoSize = True
        Me.chkDayEquals.Location = New System.Drawing.Point(16, 153)
        Me.chkDayEquals.Name = "chkDayEquals"
        Me.chkDayEquals.Size = New System.Drawing.Size(83, 17)
        Me.chkDayEquals.TabIndex = 8
        Me.chkDayEquals.Text = "Day Equals:"
        Me.chkDayEquals.UseVisualStyleBackColor = True
        '
        'chkMonthEquals
        '
        Me.chkMonthEquals.AutoSize = True
        Me.chkMonthEquals.Location = New System.Drawing.Point(16, 120)
        Me.chkMonthEquals.Name = "chkMonthEquals"
        Me.chkMonthEquals.Size = New System.Drawing.Size(94, 17)
        Me.chkMonthEquals.TabIndex = 6
        Me.chkMonthEquals.Text = "Month Equals:"
        Me.chkMonthEquals.UseVisualStyleBackColor = True
        '
        'chkYearEquals
        '
        Me.chkYearEquals.AutoSize = True
        Me.chkYearEquals.Location = New System.Drawing.Point(16, 87)
        Me.chkYearEquals.Name = "chkYearEquals"
        Me.chkYearEquals.Size = New System.Drawing.Size(86, 17)
        Me.chkYearEquals.TabIndex = 4
        Me.chkYearEquals.Text = "Year Equals:"
        Me.chkYearEquals.UseVisualStyleBackColor = True
        '
        'chkItemsYoungerThan
        '
        Me.chkItemsYoungerThan.AutoSize = True
        Me.chkItemsYoungerThan.Location = New System.Drawing.Point(16, 57)
        Me.chkItemsYoungerThan.Name = "chkItemsYoungerThan"
        Me.chkItemsYoungerThan.Size = New System.Drawing.Size(131, 17)
        Me.chkItemsYoungerThan.TabIndex = 3
        Me.chkItemsYoungerThan.Text = "Date Is Younger Than"
        Me.chkItemsYoungerThan.UseVisualStyleBackColor = True
        '
        'chkItemsOlderThan
        '
        Me.chkItemsOlderThan.AutoSize = True
        Me.chkItemsOlderThan.Location = New System.Drawing.Point(16, 24)
        Me.chkItemsOlderThan.Name = "chkItemsOlderThan"
        Me.chkItemsOlderThan.Size = New System.Drawing.Size(116, 17)
        Me.chkItemsOlderThan.TabIndex = 1
        Me.chkItemsOlderThan.Text = "Date Is Older Than"
        Me.chkItemsOlderThan.UseVisualStyleBackColor = True
        '
        'frameNumbers
        '
        Me.frameNumbers.Controls.Add(Me.cmbItems0Trailing)
        Me.frameNumbers.Controls.Add(Me.chkNumberAnd)
        Me.frameNumbers.Controls.Add(Me.chkNegativeItems)
        Me.frameNumbers.Controls.Add(Me.chkPositiveItems)
        Me.frameNumbers.Controls.Add(Me.chkItems0Trailing)
        Me.frameNumbers.Controls.Add(Me.chkItems0)
        Me.frameNumbers.Location = New System.Drawing.Point(792, 409)
        Me.frameNumbers.Name = "frameNumbers"
        Me.frameNumbers.Size = New System.Drawing.Size(336, 148)
        Me.frameNumbers.TabIndex = 6
        Me.frameNumbers.TabStop = False
        '
        'cmbItems0Trailing
        '
        Me.cmbItems0Trailing.Location = New System.Drawing.Point(248, 39)
        Me.cmbItems0Trailing.Name = "cmbItems0Trailing"
        Me.cmbItems0Trailing.Size = New System.Drawing.Size(71, 20)
        Me.cmbItems0Trailing.TabIndex = 2
        '
        'chkNumberAnd
        '
        Me.chkNumberAnd.AutoSize = True
        Me.chkNumberAnd.Checked = True
        Me.chkNumberAnd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNumberAnd.Location = New System.Drawing.Point(12, 125)
        Me.chkNumberAnd.Name = "chkNumberAnd"
        Me.chkNumberAnd.Size = New System.Drawing.Size(156, 17)
        Me.chkNumberAnd.TabIndex = 5
        Me.chkNumberAnd.Text = "All Conditions Must Be True"
        Me.chkNumberAnd.UseVisualStyleBackColor = True
        '
        'chkNegativeItems
        '
        Me.chkNegativeItems.AutoSize = True
        Me.chkNegativeItems.Location = New System.Drawing.Point(12, 88)
        Me.chkNegativeItems.Name = "chkNegativeItems"
        Me.chkNegativeItems.Size = New System.Drawing.Size(133, 17)
        Me.chkNegativeItems.TabIndex = 4
        Me.chkNegativeItems.Text = "Negative (Credit) Items"
        Me.chkNegativeItems.UseVisualStyleBackColor = True
        '
        'chkPositiveItems
        '
        Me.chkPositiveItems.AutoSize = True
        Me.chkPositiveItems.Location = New System.Drawing.Point(12, 65)
        Me.chkPositiveItems.Name = "chkPositiveItems"
        Me.chkPositiveItems.Size = New System.Drawing.Size(125, 17)
        Me.chkPositiveItems.TabIndex = 3
        Me.chkPositiveItems.Text = "Positive (Debit) Items"
        Me.chkPositiveItems.UseVisualStyleBackColor = True
        '
        'chkItems0Trailing
        '
        Me.chkItems0Trailing.AutoSize = True
        Me.chkItems0Trailing.Location = New System.Drawing.Point(12, 42)
        Me.chkItems0Trailing.Name = "chkItems0Trailing"
        Me.chkItems0Trailing.Size = New System.Drawing.Size(167, 17)
        Me.chkItems0Trailing.TabIndex = 1
        Me.chkItems0Trailing.Text = "With This Many Trailing Zeros"
        Me.chkItems0Trailing.UseVisualStyleBackColor = True
        '
        'chkItems0
        '
        Me.chkItems0.AutoSize = True
        Me.chkItems0.Location = New System.Drawing.Point(12, 19)
        Me.chkItems0.Name = "chkItems0"
        Me.chkItems0.Size = New System.Drawing.Size(106, 17)
        Me.chkItems0.TabIndex = 0
        Me.chkItems0.Text = "Zero Value Items"
        Me.chkItems0.UseVisualStyleBackColor = True
        '
        'chkCopyRows
        '
        Me.chkCopyRows.AutoSize = True
        Me.chkCopyRows.Location = New System.Drawing.Point(24, 610)
        Me.chkCopyRows.Name = "chkCopyRows"
        Me.chkCopyRows.Size = New System.Drawing.Size(176, 17)
        Me.chkCopyRows.TabIndex = 7
        Me.chkCopyRows.Text = "Copy Rows To New Worksheet"
        Me.chkCopyRows.UseVisualStyleBackColor = True
        '
        'chkHighlightRows
        '
        Me.chkHighlightRows.AutoSize = True
        Me.chkHighlightRows.Location = New System.Drawing.Point(26, 635)
        Me.chkHighlightRows.Name = "chkHighlightRows"
        Me.chkHighlightRows.Size = New System.Drawing.Size(175, 17)
        Me.chkHighlightRows.TabIndex = 8
        Me.chkHighlightRows.Text = "Tag Cells In Original Worksheet"
        Me.chkHighlightRows.UseVisualStyleBackColor = True
        '
        'frmQBE
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(713, 545)
        Me.Controls.Add(Me.chkHighlightRows)
        Me.Controls.Add(Me.chkCopyRows)
        Me.Controls.Add(Me.frameNumbers)
        Me.Controls.Add(Me.frameDates)
        Me.Controls.Add(Me.frameText)
        Me.Controls.Add(Me.frameCommon)
        Me.Controls.Add(Me.frameCriteria)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.frameColumns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmQBE"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Query By Example"
        Me.frameColumns.ResumeLayout(False)
        Me.frameColumns.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.frameCriteria.ResumeLayout(False)
        Me.frameCriteria.PerformLayout()
        Me.frameCommon.ResumeLayout(False)
        Me.frameCommon.PerformLayout()
        Me.frameText.ResumeLayout(False)
        Me.frameText.PerformLayout()
        Me.frameDates.ResumeLayout(False)
        Me.frameDates.PerformLayout()
        Me.frameNumbers.ResumeLayout(False)
        Me.frameNumbers.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
