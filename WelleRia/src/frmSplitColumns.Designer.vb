<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplitColumns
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplitColumns))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lstColumns = New System.Windows.Forms.CheckedListBox
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdSettings = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkMid = New System.Windows.Forms.CheckBox
        Me.chkRightRemainder = New System.Windows.Forms.CheckBox
        Me.chkRight = New System.Windows.Forms.CheckBox
        Me.chkLeftRemainder = New System.Windows.Forms.CheckBox
        Me.chkLeft = New System.Windows.Forms.CheckBox
        Me.txtMidN = New System.Windows.Forms.TextBox
        Me.txtMidStart = New System.Windows.Forms.TextBox
        Me.txtMid = New System.Windows.Forms.TextBox
        Me.txtRightN = New System.Windows.Forms.TextBox
        Me.txtRight = New System.Windows.Forms.TextBox
        Me.txtLeftN = New System.Windows.Forms.TextBox
        Me.txtLeft = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkWords = New System.Windows.Forms.CheckBox
        Me.cmbWordDelimAlt = New System.Windows.Forms.ComboBox
        Me.cmbWordDelim = New System.Windows.Forms.ComboBox
        Me.txtWord = New System.Windows.Forms.TextBox
        Me.txtWordMax = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.chkDow = New System.Windows.Forms.CheckBox
        Me.chkDay = New System.Windows.Forms.CheckBox
        Me.chkMonth = New System.Windows.Forms.CheckBox
        Me.chkYear = New System.Windows.Forms.CheckBox
        Me.txtDow = New System.Windows.Forms.TextBox
        Me.txtDay = New System.Windows.Forms.TextBox
        Me.txtMonth = New System.Windows.Forms.TextBox
        Me.txtYear = New System.Windows.Forms.TextBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.chkDebits = New System.Windows.Forms.CheckBox
        Me.txtCredit = New System.Windows.Forms.TextBox
        Me.txtDebit = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstColumns)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(196, 422)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Column(s) To Split"
        '
        'lstColumns
        '
        Me.lstColumns.CheckOnClick = True
        Me.lstColumns.FormattingEnabled = True
        Me.lstColumns.Location = New System.Drawing.Point(12, 22)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(172, 379)
        Me.lstColumns.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(669, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 422)
        Me.GroupBoxButtons.TabIndex = 5
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 380)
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
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.chkMid)
        Me.GroupBox2.Controls.Add(Me.chkRightRemainder)
        Me.GroupBox2.Controls.Add(Me.chkRight)
        Me.GroupBox2.Controls.Add(Me.chkLeftRemainder)
        Me.GroupBox2.Controls.Add(Me.chkLeft)
        Me.GroupBox2.Controls.Add(Me.txtMidN)
        Me.GroupBox2.Controls.Add(Me.txtMidStart)
        Me.GroupBox2.Controls.Add(Me.txtMid)
        Me.GroupBox2.Controls.Add(Me.txtRightN)
        Me.GroupBox2.Controls.Add(Me.txtRight)
        Me.GroupBox2.Controls.Add(Me.txtLeftN)
        Me.GroupBox2.Controls.Add(Me.txtLeft)
        Me.GroupBox2.Location = New System.Drawing.Point(214, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(228, 308)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Text and Number Columns"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(30, 278)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(115, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Number Of Characters:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(30, 256)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Start At Character #:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(30, 234)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "New Column Name:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 155)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Number Of Characters:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 132)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "New Column Name:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(30, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Number Of Characters:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "New Column Name:"
        '
        'chkMid
        '
        Me.chkMid.AutoSize = True
        Me.chkMid.Location = New System.Drawing.Point(13, 208)
        Me.chkMid.Name = "chkMid"
        Me.chkMid.Size = New System.Drawing.Size(169, 17)
        Me.chkMid.TabIndex = 12
        Me.chkMid.Text = "Split From Middle (leftmost = 1)"
        Me.chkMid.UseVisualStyleBackColor = True
        '
        'chkRightRemainder
        '
        Me.chkRightRemainder.AutoSize = True
        Me.chkRightRemainder.Location = New System.Drawing.Point(34, 178)
        Me.chkRightRemainder.Name = "chkRightRemainder"
        Me.chkRightRemainder.Size = New System.Drawing.Size(149, 17)
        Me.chkRightRemainder.TabIndex = 11
        Me.chkRightRemainder.Text = "Create Remainder Column"
        Me.chkRightRemainder.UseVisualStyleBackColor = True
        '
        'chkRight
        '
        Me.chkRight.AutoSize = True
        Me.chkRight.Location = New System.Drawing.Point(13, 110)
        Me.chkRight.Name = "chkRight"
        Me.chkRight.Size = New System.Drawing.Size(153, 17)
        Me.chkRight.TabIndex = 6
        Me.chkRight.Text = "Split From Right Hand Side"
        Me.chkRight.UseVisualStyleBackColor = True
        '
        'chkLeftRemainder
        '
        Me.chkLeftRemainder.AutoSize = True
        Me.chkLeftRemainder.Location = New System.Drawing.Point(34, 85)
        Me.chkLeftRemainder.Name = "chkLeftRemainder"
        Me.chkLeftRemainder.Size = New System.Drawing.Size(149, 17)
        Me.chkLeftRemainder.TabIndex = 5
        Me.chkLeftRemainder.Text = "Create Remainder Column"
        Me.chkLeftRemainder.UseVisualStyleBackColor = True
        '
        'chkLeft
        '
        Me.chkLeft.AutoSize = True
        Me.chkLeft.Location = New System.Drawing.Point(13, 19)
        Me.chkLeft.Name = "chkLeft"
        Me.chkLeft.Size = New System.Drawing.Size(146, 17)
        Me.chkLeft.TabIndex = 0
        Me.chkLeft.Text = "Split From Left Hand Side"
        Me.chkLeft.UseVisualStyleBackColor = True
        '
        'txtMidN
        '
        Me.txtMidN.Location = New System.Drawing.Point(151, 275)
        Me.txtMidN.Name = "txtMidN"
        Me.txtMidN.Size = New System.Drawing.Size(68, 20)
        Me.txtMidN.TabIndex = 18
        '
        'txtMidStart
        '
        Me.txtMidStart.Location = New System.Drawing.Point(151, 253)
        Me.txtMidStart.Name = "txtMidStart"
        Me.txtMidStart.Size = New System.Drawing.Size(68, 20)
        Me.txtMidStart.TabIndex = 16
        '
        'txtMid
        '
        Me.txtMid.Location = New System.Drawing.Point(151, 231)
        Me.txtMid.Name = "txtMid"
        Me.txtMid.Size = New System.Drawing.Size(68, 20)
        Me.txtMid.TabIndex = 14
        Me.txtMid.Text = "Middle"
        '
        'txtRightN
        '
        Me.txtRightN.Location = New System.Drawing.Point(154, 152)
        Me.txtRightN.Name = "txtRightN"
        Me.txtRightN.Size = New System.Drawing.Size(68, 20)
        Me.txtRightN.TabIndex = 10
        '
        'txtRight
        '
        Me.txtRight.Location = New System.Drawing.Point(154, 129)
        Me.txtRight.Name = "txtRight"
        Me.txtRight.Size = New System.Drawing.Size(68, 20)
        Me.txtRight.TabIndex = 8
        Me.txtRight.Text = "Right"
        '
        'txtLeftN
        '
        Me.txtLeftN.Location = New System.Drawing.Point(154, 59)
        Me.txtLeftN.Name = "txtLeftN"
        Me.txtLeftN.Size = New System.Drawing.Size(68, 20)
        Me.txtLeftN.TabIndex = 4
        '
        'txtLeft
        '
        Me.txtLeft.Location = New System.Drawing.Point(154, 37)
        Me.txtLeft.Name = "txtLeft"
        Me.txtLeft.Size = New System.Drawing.Size(68, 20)
        Me.txtLeft.TabIndex = 2
        Me.txtLeft.Text = "Left"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.chkWords)
        Me.GroupBox3.Controls.Add(Me.cmbWordDelimAlt)
        Me.GroupBox3.Controls.Add(Me.cmbWordDelim)
        Me.GroupBox3.Controls.Add(Me.txtWord)
        Me.GroupBox3.Controls.Add(Me.txtWordMax)
        Me.GroupBox3.Location = New System.Drawing.Point(448, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(215, 183)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Text Columns"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(27, 137)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(101, 13)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "New Column Name:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(27, 107)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(110, 13)
        Me.Label12.TabIndex = 5
        Me.Label12.Text = "Maximum # of Words:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(27, 74)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(95, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "Alternate Delimiter:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(27, 44)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(99, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Delimiter Character:"
        '
        'chkWords
        '
        Me.chkWords.AutoSize = True
        Me.chkWords.Location = New System.Drawing.Point(17, 19)
        Me.chkWords.Name = "chkWords"
        Me.chkWords.Size = New System.Drawing.Size(139, 17)
        Me.chkWords.TabIndex = 0
        Me.chkWords.Text = "Split Column Into Words"
        Me.chkWords.UseVisualStyleBackColor = True
        '
        'cmbWordDelimAlt
        '
        Me.cmbWordDelimAlt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWordDelimAlt.FormattingEnabled = True
        Me.cmbWordDelimAlt.Location = New System.Drawing.Point(141, 71)
        Me.cmbWordDelimAlt.Name = "cmbWordDelimAlt"
        Me.cmbWordDelimAlt.Size = New System.Drawing.Size(68, 21)
        Me.cmbWordDelimAlt.TabIndex = 4
        '
        'cmbWordDelim
        '
        Me.cmbWordDelim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWordDelim.FormattingEnabled = True
        Me.cmbWordDelim.Location = New System.Drawing.Point(141, 41)
        Me.cmbWordDelim.Name = "cmbWordDelim"
        Me.cmbWordDelim.Size = New System.Drawing.Size(68, 21)
        Me.cmbWordDelim.TabIndex = 2
        '
        'txtWord
        '
        Me.txtWord.Location = New System.Drawing.Point(141, 134)
        Me.txtWord.Name = "txtWord"
        Me.txtWord.Size = New System.Drawing.Size(68, 20)
        Me.txtWord.TabIndex = 8
        Me.txtWord.Text = "Word"
        '
        'txtWordMax
        '
        Me.txtWordMax.Location = New System.Drawing.Point(141, 104)
        Me.txtWordMax.Name = "txtWordMax"
        Me.txtWordMax.Size = New System.Drawing.Size(68, 20)
        Me.txtWordMax.TabIndex = 6
        Me.txtWordMax.Text = "5"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.chkDow)
        Me.GroupBox4.Controls.Add(Me.chkDay)
        Me.GroupBox4.Controls.Add(Me.chkMonth)
        Me.GroupBox4.Controls.Add(Me.chkYear)
        Me.GroupBox4.Controls.Add(Me.txtDow)
        Me.GroupBox4.Controls.Add(Me.txtDay)
        Me.GroupBox4.Controls.Add(Me.txtMonth)
        Me.GroupBox4.Controls.Add(Me.txtYear)
        Me.GroupBox4.Location = New System.Drawing.Point(448, 197)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(215, 231)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Date Columns"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(27, 199)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(101, 13)
        Me.Label17.TabIndex = 10
        Me.Label17.Text = "New Column Name:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(27, 150)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(101, 13)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "New Column Name:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(27, 96)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(101, 13)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "New Column Name:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(27, 45)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(101, 13)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "New Column Name:"
        '
        'chkDow
        '
        Me.chkDow.AutoSize = True
        Me.chkDow.Location = New System.Drawing.Point(17, 173)
        Me.chkDow.Name = "chkDow"
        Me.chkDow.Size = New System.Drawing.Size(201, 17)
        Me.chkDow.TabIndex = 9
        Me.chkDow.Text = "Split Day Of Week  Into New Column"
        Me.chkDow.UseVisualStyleBackColor = True
        '
        'chkDay
        '
        Me.chkDay.AutoSize = True
        Me.chkDay.Location = New System.Drawing.Point(17, 124)
        Me.chkDay.Name = "chkDay"
        Me.chkDay.Size = New System.Drawing.Size(152, 17)
        Me.chkDay.TabIndex = 6
        Me.chkDay.Text = "Split Day Into New Column"
        Me.chkDay.UseVisualStyleBackColor = True
        '
        'chkMonth
        '
        Me.chkMonth.AutoSize = True
        Me.chkMonth.Location = New System.Drawing.Point(17, 70)
        Me.chkMonth.Name = "chkMonth"
        Me.chkMonth.Size = New System.Drawing.Size(163, 17)
        Me.chkMonth.TabIndex = 3
        Me.chkMonth.Text = "Split Month Into New Column"
        Me.chkMonth.UseVisualStyleBackColor = True
        '
        'chkYear
        '
        Me.chkYear.AutoSize = True
        Me.chkYear.Location = New System.Drawing.Point(17, 19)
        Me.chkYear.Name = "chkYear"
        Me.chkYear.Size = New System.Drawing.Size(155, 17)
        Me.chkYear.TabIndex = 0
        Me.chkYear.Text = "Split Year Into New Column"
        Me.chkYear.UseVisualStyleBackColor = True
        '
        'txtDow
        '
        Me.txtDow.Location = New System.Drawing.Point(141, 196)
        Me.txtDow.Name = "txtDow"
        Me.txtDow.Size = New System.Drawing.Size(68, 20)
        Me.txtDow.TabIndex = 11
        Me.txtDow.Text = "DoW"
        '
        'txtDay
        '
        Me.txtDay.Location = New System.Drawing.Point(141, 147)
        Me.txtDay.Name = "txtDay"
        Me.txtDay.Size = New System.Drawing.Size(68, 20)
        Me.txtDay.TabIndex = 8
        Me.txtDay.Text = "Day"
        '
        'txtMonth
        '
        Me.txtMonth.Location = New System.Drawing.Point(141, 93)
        Me.txtMonth.Name = "txtMonth"
        Me.txtMonth.Size = New System.Drawing.Size(68, 20)
        Me.txtMonth.TabIndex = 5
        Me.txtMonth.Text = "Month"
        '
        'txtYear
        '
        Me.txtYear.Location = New System.Drawing.Point(141, 42)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Size = New System.Drawing.Size(68, 20)
        Me.txtYear.TabIndex = 2
        Me.txtYear.Text = "Year"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.Label8)
        Me.GroupBox5.Controls.Add(Me.chkDebits)
        Me.GroupBox5.Controls.Add(Me.txtCredit)
        Me.GroupBox5.Controls.Add(Me.txtDebit)
        Me.GroupBox5.Location = New System.Drawing.Point(214, 322)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(225, 108)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Number Columns"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(31, 65)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(106, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Credit Column Name:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(31, 43)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Debit Column Name:"
        '
        'chkDebits
        '
        Me.chkDebits.AutoSize = True
        Me.chkDebits.Location = New System.Drawing.Point(13, 19)
        Me.chkDebits.Name = "chkDebits"
        Me.chkDebits.Size = New System.Drawing.Size(160, 17)
        Me.chkDebits.TabIndex = 0
        Me.chkDebits.Text = "Split Debit and Credit Values"
        Me.chkDebits.UseVisualStyleBackColor = True
        '
        'txtCredit
        '
        Me.txtCredit.Location = New System.Drawing.Point(151, 62)
        Me.txtCredit.Name = "txtCredit"
        Me.txtCredit.Size = New System.Drawing.Size(68, 20)
        Me.txtCredit.TabIndex = 4
        Me.txtCredit.Text = "Credits"
        '
        'txtDebit
        '
        Me.txtDebit.Location = New System.Drawing.Point(151, 40)
        Me.txtDebit.Name = "txtDebit"
        Me.txtDebit.Size = New System.Drawing.Size(68, 20)
        Me.txtDebit.TabIndex = 2
        Me.txtDebit.Text = "Debits"
        '
        'frmSplitColumns
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(792, 440)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplitColumns"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Split Columns"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lstColumns As System.Windows.Forms.CheckedListBox
    Public WithEvents chkMid As System.Windows.Forms.CheckBox
    Public WithEvents chkRightRemainder As System.Windows.Forms.CheckBox
    Public WithEvents chkRight As System.Windows.Forms.CheckBox
    Public WithEvents chkLeftRemainder As System.Windows.Forms.CheckBox
    Public WithEvents chkLeft As System.Windows.Forms.CheckBox
    Public WithEvents txtMidN As System.Windows.Forms.TextBox
    Public WithEvents txtMidStart As System.Windows.Forms.TextBox
    Public WithEvents txtMid As System.Windows.Forms.TextBox
    Public WithEvents txtRightN As System.Windows.Forms.TextBox
    Public WithEvents txtRight As System.Windows.Forms.TextBox
    Public WithEvents txtLeftN As System.Windows.Forms.TextBox
    Public WithEvents txtLeft As System.Windows.Forms.TextBox
    Public WithEvents chkWords As System.Windows.Forms.CheckBox
    Public WithEvents cmbWordDelimAlt As System.Windows.Forms.ComboBox
    Public WithEvents cmbWordDelim As System.Windows.Forms.ComboBox
    Public WithEvents txtWord As System.Windows.Forms.TextBox
    Public WithEvents txtWordMax As System.Windows.Forms.TextBox
    Public WithEvents chkDow As System.Windows.Forms.CheckBox
    Public WithEvents chkDay As System.Windows.Forms.CheckBox
    Public WithEvents chkMonth As System.Windows.Forms.CheckBox
    Public WithEvents chkYear As System.Windows.Forms.CheckBox
    Public WithEvents txtDow As System.Windows.Forms.TextBox
    Public WithEvents txtDay As System.Windows.Forms.TextBox
    Public WithEvents txtMonth As System.Windows.Forms.TextBox
    Public WithEvents txtYear As System.Windows.Forms.TextBox
    Public WithEvents chkDebits As System.Windows.Forms.CheckBox
    Public WithEvents txtCredit As System.Windows.Forms.TextBox
    Public WithEvents txtDebit As System.Windows.Forms.TextBox
End Class
