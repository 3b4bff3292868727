<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFillCells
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFillCells))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.OutputOptionAppend = New System.Windows.Forms.RadioButton
        Me.OutputOptionPrefix = New System.Windows.Forms.RadioButton
        Me.OutputOptionReplace = New System.Windows.Forms.RadioButton
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.dtpFixedDate = New System.Windows.Forms.DateTimePicker
        Me.txtFixedNumber = New System.Windows.Forms.TextBox
        Me.txtFixedText = New System.Windows.Forms.TextBox
        Me.FillFixedBlankDuplicates = New System.Windows.Forms.RadioButton
        Me.FillFixedNonBlank = New System.Windows.Forms.RadioButton
        Me.FillFixedDate = New System.Windows.Forms.RadioButton
        Me.FillFixedNumber = New System.Windows.Forms.RadioButton
        Me.FillFixedText = New System.Windows.Forms.RadioButton
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtIncDays = New System.Windows.Forms.TextBox
        Me.dtpIncStart = New System.Windows.Forms.DateTimePicker
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtIncDecs = New System.Windows.Forms.TextBox
        Me.txtIncInc = New System.Windows.Forms.TextBox
        Me.txtIncStart = New System.Windows.Forms.TextBox
        Me.FillIncrementalDates = New System.Windows.Forms.RadioButton
        Me.FillIncrementalNumbers = New System.Windows.Forms.RadioButton
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.dtpRandomEnd = New System.Windows.Forms.DateTimePicker
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.dtpRandomStart = New System.Windows.Forms.DateTimePicker
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtRandomDecs = New System.Windows.Forms.TextBox
        Me.txtRandomEnd = New System.Windows.Forms.TextBox
        Me.txtRandomStart = New System.Windows.Forms.TextBox
        Me.FillRandomDates = New System.Windows.Forms.RadioButton
        Me.FillRandomNumbers = New System.Windows.Forms.RadioButton
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.cmdRandomRange3 = New System.Windows.Forms.Button
        Me.cmdRandomRange2 = New System.Windows.Forms.Button
        Me.cmdRandomRange1 = New System.Windows.Forms.Button
        Me.txtRandomItemSeparator = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtRandomItemRange3 = New System.Windows.Forms.TextBox
        Me.txtRandomItemRange2 = New System.Windows.Forms.TextBox
        Me.txtRandomItemRange1 = New System.Windows.Forms.TextBox
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.lblSelection = New System.Windows.Forms.Label
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdSettings = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.OutputOptionAppend)
        Me.GroupBox1.Controls.Add(Me.OutputOptionPrefix)
        Me.GroupBox1.Controls.Add(Me.OutputOptionReplace)
        Me.GroupBox1.Controls.Add(Me.TabControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(468, 328)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'OutputOptionAppend
        '
        Me.OutputOptionAppend.AutoSize = True
        Me.OutputOptionAppend.Location = New System.Drawing.Point(347, 297)
        Me.OutputOptionAppend.Name = "OutputOptionAppend"
        Me.OutputOptionAppend.Size = New System.Drawing.Size(103, 17)
        Me.OutputOptionAppend.TabIndex = 3
        Me.OutputOptionAppend.Text = "&Append To Cells"
        Me.OutputOptionAppend.UseVisualStyleBackColor = True
        '
        'OutputOptionPrefix
        '
        Me.OutputOptionPrefix.AutoSize = True
        Me.OutputOptionPrefix.Location = New System.Drawing.Point(185, 297)
        Me.OutputOptionPrefix.Name = "OutputOptionPrefix"
        Me.OutputOptionPrefix.Size = New System.Drawing.Size(76, 17)
        Me.OutputOptionPrefix.TabIndex = 2
        Me.OutputOptionPrefix.Text = "&Prefix Cells"
        Me.OutputOptionPrefix.UseVisualStyleBackColor = True
        '
        'OutputOptionReplace
        '
        Me.OutputOptionReplace.AutoSize = True
        Me.OutputOptionReplace.Checked = True
        Me.OutputOptionReplace.Location = New System.Drawing.Point(20, 297)
        Me.OutputOptionReplace.Name = "OutputOptionReplace"
        Me.OutputOptionReplace.Size = New System.Drawing.Size(90, 17)
        Me.OutputOptionReplace.TabIndex = 1
        Me.OutputOptionReplace.TabStop = True
        Me.OutputOptionReplace.Text = "&Replace Cells"
        Me.OutputOptionReplace.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(16, 17)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(438, 274)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(430, 248)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Fixed Values"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dtpFixedDate)
        Me.GroupBox2.Controls.Add(Me.txtFixedNumber)
        Me.GroupBox2.Controls.Add(Me.txtFixedText)
        Me.GroupBox2.Controls.Add(Me.FillFixedBlankDuplicates)
        Me.GroupBox2.Controls.Add(Me.FillFixedNonBlank)
        Me.GroupBox2.Controls.Add(Me.FillFixedDate)
        Me.GroupBox2.Controls.Add(Me.FillFixedNumber)
        Me.GroupBox2.Controls.Add(Me.FillFixedText)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(400, 220)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Fill Cells With Fixed Values"
        '
        'dtpFixedDate
        '
        Me.dtpFixedDate.Location = New System.Drawing.Point(170, 81)
        Me.dtpFixedDate.Name = "dtpFixedDate"
        Me.dtpFixedDate.Size = New System.Drawing.Size(219, 20)
        Me.dtpFixedDate.TabIndex = 5
        '
        'txtFixedNumber
        '
        Me.txtFixedNumber.Location = New System.Drawing.Point(170, 52)
        Me.txtFixedNumber.Name = "txtFixedNumber"
        Me.txtFixedNumber.Size = New System.Drawing.Size(219, 20)
        Me.txtFixedNumber.TabIndex = 3
        '
        'txtFixedText
        '
        Me.txtFixedText.Location = New System.Drawing.Point(170, 23)
        Me.txtFixedText.Name = "txtFixedText"
        Me.txtFixedText.Size = New System.Drawing.Size(219, 20)
        Me.txtFixedText.TabIndex = 1
        '
        'FillFixedBlankDuplicates
        '
        Me.FillFixedBlankDuplicates.AutoSize = True
        Me.FillFixedBlankDuplicates.Location = New System.Drawing.Point(17, 144)
        Me.FillFixedBlankDuplicates.Name = "FillFixedBlankDuplicates"
        Me.FillFixedBlankDuplicates.Size = New System.Drawing.Size(125, 17)
        Me.FillFixedBlankDuplicates.TabIndex = 7
        Me.FillFixedBlankDuplicates.Text = "Blank Du&plicate Cells"
        Me.FillFixedBlankDuplicates.UseVisualStyleBackColor = True
        '
        'FillFixedNonBlank
        '
        Me.FillFixedNonBlank.AutoSize = True
        Me.FillFixedNonBlank.Location = New System.Drawing.Point(17, 114)
        Me.FillFixedNonBlank.Name = "FillFixedNonBlank"
        Me.FillFixedNonBlank.Size = New System.Drawing.Size(212, 17)
        Me.FillFixedNonBlank.TabIndex = 6
        Me.FillFixedNonBlank.Text = "Fill &Blank Cells With Last Non-blank Cell"
        Me.FillFixedNonBlank.UseVisualStyleBackColor = True
        '
        'FillFixedDate
        '
        Me.FillFixedDate.AutoSize = True
        Me.FillFixedDate.Location = New System.Drawing.Point(17, 84)
        Me.FillFixedDate.Name = "FillFixedDate"
        Me.FillFixedDate.Size = New System.Drawing.Size(88, 17)
        Me.FillFixedDate.TabIndex = 4
        Me.FillFixedDate.Text = "Fill With &Date"
        Me.FillFixedDate.UseVisualStyleBackColor = True
        '
        'FillFixedNumber
        '
        Me.FillFixedNumber.AutoSize = True
        Me.FillFixedNumber.Location = New System.Drawing.Point(17, 54)
        Me.FillFixedNumber.Name = "FillFixedNumber"
        Me.FillFixedNumber.Size = New System.Drawing.Size(102, 17)
        Me.FillFixedNumber.TabIndex = 2
        Me.FillFixedNumber.Text = "Fill With &Number"
        Me.FillFixedNumber.UseVisualStyleBackColor = True
        '
        'FillFixedText
        '
        Me.FillFixedText.AutoSize = True
        Me.FillFixedText.Checked = True
        Me.FillFixedText.Location = New System.Drawing.Point(17, 24)
        Me.FillFixedText.Name = "FillFixedText"
        Me.FillFixedText.Size = New System.Drawing.Size(86, 17)
        Me.FillFixedText.TabIndex = 0
        Me.FillFixedText.TabStop = True
        Me.FillFixedText.Text = "Fill With &Text"
        Me.FillFixedText.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(430, 248)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Incremental Values"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.txtIncDays)
        Me.GroupBox3.Controls.Add(Me.dtpIncStart)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.txtIncDecs)
        Me.GroupBox3.Controls.Add(Me.txtIncInc)
        Me.GroupBox3.Controls.Add(Me.txtIncStart)
        Me.GroupBox3.Controls.Add(Me.FillIncrementalDates)
        Me.GroupBox3.Controls.Add(Me.FillIncrementalNumbers)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 220)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Fill Cells With Incremental Values"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(50, 183)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Increment (Days):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(50, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Start Date:"
        '
        'txtIncDays
        '
        Me.txtIncDays.Location = New System.Drawing.Point(170, 180)
        Me.txtIncDays.Name = "txtIncDays"
        Me.txtIncDays.Size = New System.Drawing.Size(219, 20)
        Me.txtIncDays.TabIndex = 11
        '
        'dtpIncStart
        '
        Me.dtpIncStart.Location = New System.Drawing.Point(170, 154)
        Me.dtpIncStart.Name = "dtpIncStart"
        Me.dtpIncStart.Size = New System.Drawing.Size(219, 20)
        Me.dtpIncStart.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(50, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "# of decimals:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(50, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Increment:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(50, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Start Value:"
        '
        'txtIncDecs
        '
        Me.txtIncDecs.Location = New System.Drawing.Point(170, 95)
        Me.txtIncDecs.Name = "txtIncDecs"
        Me.txtIncDecs.Size = New System.Drawing.Size(219, 20)
        Me.txtIncDecs.TabIndex = 6
        '
        'txtIncInc
        '
        Me.txtIncInc.Location = New System.Drawing.Point(170, 69)
        Me.txtIncInc.Name = "txtIncInc"
        Me.txtIncInc.Size = New System.Drawing.Size(219, 20)
        Me.txtIncInc.TabIndex = 4
        '
        'txtIncStart
        '
        Me.txtIncStart.Location = New System.Drawing.Point(170, 43)
        Me.txtIncStart.Name = "txtIncStart"
        Me.txtIncStart.Size = New System.Drawing.Size(219, 20)
        Me.txtIncStart.TabIndex = 2
        '
        'FillIncrementalDates
        '
        Me.FillIncrementalDates.AutoSize = True
        Me.FillIncrementalDates.Location = New System.Drawing.Point(17, 128)
        Me.FillIncrementalDates.Name = "FillIncrementalDates"
        Me.FillIncrementalDates.Size = New System.Drawing.Size(88, 17)
        Me.FillIncrementalDates.TabIndex = 7
        Me.FillIncrementalDates.Text = "Fill With &Date"
        Me.FillIncrementalDates.UseVisualStyleBackColor = True
        '
        'FillIncrementalNumbers
        '
        Me.FillIncrementalNumbers.AutoSize = True
        Me.FillIncrementalNumbers.Checked = True
        Me.FillIncrementalNumbers.Location = New System.Drawing.Point(17, 24)
        Me.FillIncrementalNumbers.Name = "FillIncrementalNumbers"
        Me.FillIncrementalNumbers.Size = New System.Drawing.Size(67, 17)
        Me.FillIncrementalNumbers.TabIndex = 0
        Me.FillIncrementalNumbers.TabStop = True
        Me.FillIncrementalNumbers.Text = "&Numbers"
        Me.FillIncrementalNumbers.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(430, 248)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Random Values"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.dtpRandomEnd)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.dtpRandomStart)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.txtRandomDecs)
        Me.GroupBox4.Controls.Add(Me.txtRandomEnd)
        Me.GroupBox4.Controls.Add(Me.txtRandomStart)
        Me.GroupBox4.Controls.Add(Me.FillRandomDates)
        Me.GroupBox4.Controls.Add(Me.FillRandomNumbers)
        Me.GroupBox4.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(400, 220)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Fill Cells With Random Values"
        '
        'dtpRandomEnd
        '
        Me.dtpRandomEnd.Location = New System.Drawing.Point(170, 180)
        Me.dtpRandomEnd.Name = "dtpRandomEnd"
        Me.dtpRandomEnd.Size = New System.Drawing.Size(219, 20)
        Me.dtpRandomEnd.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(50, 183)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "And:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(50, 160)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Between:"
        '
        'dtpRandomStart
        '
        Me.dtpRandomStart.Location = New System.Drawing.Point(170, 154)
        Me.dtpRandomStart.Name = "dtpRandomStart"
        Me.dtpRandomStart.Size = New System.Drawing.Size(219, 20)
        Me.dtpRandomStart.TabIndex = 9
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(50, 98)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "# of decimals:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(50, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "End Value:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(50, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(62, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Start Value:"
        '
        'txtRandomDecs
        '
        Me.txtRandomDecs.Location = New System.Drawing.Point(170, 95)
        Me.txtRandomDecs.Name = "txtRandomDecs"
        Me.txtRandomDecs.Size = New System.Drawing.Size(219, 20)
        Me.txtRandomDecs.TabIndex = 6
        '
        'txtRandomEnd
        '
        Me.txtRandomEnd.Location = New System.Drawing.Point(170, 69)
        Me.txtRandomEnd.Name = "txtRandomEnd"
        Me.txtRandomEnd.Size = New System.Drawing.Size(219, 20)
        Me.txtRandomEnd.TabIndex = 4
        '
        'txtRandomStart
        '
        Me.txtRandomStart.Location = New System.Drawing.Point(170, 43)
        Me.txtRandomStart.Name = "txtRandomStart"
        Me.txtRandomStart.Size = New System.Drawing.Size(219, 20)
        Me.txtRandomStart.TabIndex = 2
        '
        'FillRandomDates
        '
        Me.FillRandomDates.AutoSize = True
        Me.FillRandomDates.Location = New System.Drawing.Point(17, 128)
        Me.FillRandomDates.Name = "FillRandomDates"
        Me.FillRandomDates.Size = New System.Drawing.Size(136, 17)
        Me.FillRandomDates.TabIndex = 7
        Me.FillRandomDates.Text = "Fill With Random &Dates"
        Me.FillRandomDates.UseVisualStyleBackColor = True
        '
        'FillRandomNumbers
        '
        Me.FillRandomNumbers.AutoSize = True
        Me.FillRandomNumbers.Checked = True
        Me.FillRandomNumbers.Location = New System.Drawing.Point(17, 24)
        Me.FillRandomNumbers.Name = "FillRandomNumbers"
        Me.FillRandomNumbers.Size = New System.Drawing.Size(110, 17)
        Me.FillRandomNumbers.TabIndex = 0
        Me.FillRandomNumbers.TabStop = True
        Me.FillRandomNumbers.Text = "Random &Numbers"
        Me.FillRandomNumbers.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.GroupBox5)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(430, 248)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Random Items"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmdRandomRange3)
        Me.GroupBox5.Controls.Add(Me.cmdRandomRange2)
        Me.GroupBox5.Controls.Add(Me.cmdRandomRange1)
        Me.GroupBox5.Controls.Add(Me.txtRandomItemSeparator)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.txtRandomItemRange3)
        Me.GroupBox5.Controls.Add(Me.txtRandomItemRange2)
        Me.GroupBox5.Controls.Add(Me.txtRandomItemRange1)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(400, 220)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Fill Cells With Random Items From Worksheet Range(s)"
        '
        'cmdRandomRange3
        '
        Me.cmdRandomRange3.Location = New System.Drawing.Point(348, 133)
        Me.cmdRandomRange3.Name = "cmdRandomRange3"
        Me.cmdRandomRange3.Size = New System.Drawing.Size(40, 28)
        Me.cmdRandomRange3.TabIndex = 9
        Me.cmdRandomRange3.Text = "..."
        Me.cmdRandomRange3.UseVisualStyleBackColor = True
        '
        'cmdRandomRange2
        '
        Me.cmdRandomRange2.Location = New System.Drawing.Point(348, 98)
        Me.cmdRandomRange2.Name = "cmdRandomRange2"
        Me.cmdRandomRange2.Size = New System.Drawing.Size(40, 28)
        Me.cmdRandomRange2.TabIndex = 6
        Me.cmdRandomRange2.Text = "..."
        Me.cmdRandomRange2.UseVisualStyleBackColor = True
        '
        'cmdRandomRange1
        '
        Me.cmdRandomRange1.Location = New System.Drawing.Point(348, 64)
        Me.cmdRandomRange1.Name = "cmdRandomRange1"
        Me.cmdRandomRange1.Size = New System.Drawing.Size(40, 28)
        Me.cmdRandomRange1.TabIndex = 3
        Me.cmdRandomRange1.Text = "..."
        Me.cmdRandomRange1.UseVisualStyleBackColor = True
        '
        'txtRandomItemSeparator
        '
        Me.txtRandomItemSeparator.Location = New System.Drawing.Point(250, 174)
        Me.txtRandomItemSeparator.Name = "txtRandomItemSeparator"
        Me.txtRandomItemSeparator.Size = New System.Drawing.Size(92, 20)
        Me.txtRandomItemSeparator.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(6, 20)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(383, 44)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Select Up To 3 Worksheet Ranges From Which To Choose Items At Random. They will b" & _
            "e combined in the resulting cells."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(120, 177)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(106, 13)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Separate Items With:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(27, 141)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 13)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "Range &3"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(27, 106)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(48, 13)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "Range &2"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(27, 70)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(48, 13)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Range &1"
        '
        'txtRandomItemRange3
        '
        Me.txtRandomItemRange3.Location = New System.Drawing.Point(123, 138)
        Me.txtRandomItemRange3.Name = "txtRandomItemRange3"
        Me.txtRandomItemRange3.Size = New System.Drawing.Size(219, 20)
        Me.txtRandomItemRange3.TabIndex = 8
        '
        'txtRandomItemRange2
        '
        Me.txtRandomItemRange2.Location = New System.Drawing.Point(123, 103)
        Me.txtRandomItemRange2.Name = "txtRandomItemRange2"
        Me.txtRandomItemRange2.Size = New System.Drawing.Size(219, 20)
        Me.txtRandomItemRange2.TabIndex = 5
        '
        'txtRandomItemRange1
        '
        Me.txtRandomItemRange1.Location = New System.Drawing.Point(123, 67)
        Me.txtRandomItemRange1.Name = "txtRandomItemRange1"
        Me.txtRandomItemRange1.Size = New System.Drawing.Size(219, 20)
        Me.txtRandomItemRange1.TabIndex = 2
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.lblSelection)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(486, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 328)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'lblSelection
        '
        Me.lblSelection.Location = New System.Drawing.Point(5, 149)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(99, 21)
        Me.lblSelection.TabIndex = 3
        Me.lblSelection.Text = "0R x 0C"
        Me.lblSelection.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 286)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 4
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
        Me.cmdCancel.Text = "&Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(8, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "F&ill"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'frmFillCells
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(611, 347)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFillCells"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Fill Cells"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmdRandomRange3 As System.Windows.Forms.Button
    Friend WithEvents cmdRandomRange2 As System.Windows.Forms.Button
    Friend WithEvents cmdRandomRange1 As System.Windows.Forms.Button
    Friend WithEvents lblSelection As System.Windows.Forms.Label
    Public WithEvents OutputOptionAppend As System.Windows.Forms.RadioButton
    Public WithEvents OutputOptionPrefix As System.Windows.Forms.RadioButton
    Public WithEvents OutputOptionReplace As System.Windows.Forms.RadioButton
    Public WithEvents dtpFixedDate As System.Windows.Forms.DateTimePicker
    Public WithEvents txtFixedNumber As System.Windows.Forms.TextBox
    Public WithEvents txtFixedText As System.Windows.Forms.TextBox
    Public WithEvents FillFixedBlankDuplicates As System.Windows.Forms.RadioButton
    Public WithEvents FillFixedNonBlank As System.Windows.Forms.RadioButton
    Public WithEvents FillFixedDate As System.Windows.Forms.RadioButton
    Public WithEvents FillFixedNumber As System.Windows.Forms.RadioButton
    Public WithEvents FillFixedText As System.Windows.Forms.RadioButton
    Public WithEvents dtpIncStart As System.Windows.Forms.DateTimePicker
    Public WithEvents txtIncDecs As System.Windows.Forms.TextBox
    Public WithEvents txtIncInc As System.Windows.Forms.TextBox
    Public WithEvents txtIncStart As System.Windows.Forms.TextBox
    Public WithEvents FillIncrementalDates As System.Windows.Forms.RadioButton
    Public WithEvents FillIncrementalNumbers As System.Windows.Forms.RadioButton
    Public WithEvents txtIncDays As System.Windows.Forms.TextBox
    Public WithEvents dtpRandomStart As System.Windows.Forms.DateTimePicker
    Public WithEvents txtRandomDecs As System.Windows.Forms.TextBox
    Public WithEvents txtRandomEnd As System.Windows.Forms.TextBox
    Public WithEvents txtRandomStart As System.Windows.Forms.TextBox
    Public WithEvents FillRandomDates As System.Windows.Forms.RadioButton
    Public WithEvents FillRandomNumbers As System.Windows.Forms.RadioButton
    Public WithEvents dtpRandomEnd As System.Windows.Forms.DateTimePicker
    Public WithEvents txtRandomItemRange3 As System.Windows.Forms.TextBox
    Public WithEvents txtRandomItemRange2 As System.Windows.Forms.TextBox
    Public WithEvents txtRandomItemRange1 As System.Windows.Forms.TextBox
    Public WithEvents txtRandomItemSeparator As System.Windows.Forms.TextBox
    Public WithEvents TabControl1 As System.Windows.Forms.TabControl
End Class
