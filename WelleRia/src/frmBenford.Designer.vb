<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBenford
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBenford))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstCL = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtBands = New System.Windows.Forms.TextBox()
        Me.chkCondensed = New System.Windows.Forms.CheckBox()
        Me.cmdStratBands = New System.Windows.Forms.Button()
        Me.chkChart = New System.Windows.Forms.CheckBox()
        Me.chkProfile = New System.Windows.Forms.CheckBox()
        Me.lstColumns = New System.Windows.Forms.ComboBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdCheckNone = New System.Windows.Forms.Button()
        Me.cmdCheckAll = New System.Windows.Forms.Button()
        Me.chkLast2Digits = New System.Windows.Forms.CheckBox()
        Me.chkFirst3Digits = New System.Windows.Forms.CheckBox()
        Me.chkFirst2Digits = New System.Windows.Forms.CheckBox()
        Me.chkSecondDigit = New System.Windows.Forms.CheckBox()
        Me.chkFirstDigit = New System.Windows.Forms.CheckBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.optTSortD = New System.Windows.Forms.RadioButton()
        Me.optTSortA = New System.Windows.Forms.RadioButton()
        Me.cmbTSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.optSSortD = New System.Windows.Forms.RadioButton()
        Me.optSSortA = New System.Windows.Forms.RadioButton()
        Me.cmbSSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.optPSortD = New System.Windows.Forms.RadioButton()
        Me.optPSortA = New System.Windows.Forms.RadioButton()
        Me.cmbPSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtMultiples = New System.Windows.Forms.TextBox()
        Me.cmdMultiples = New System.Windows.Forms.Button()
        Me.chkRoundNumbers = New System.Windows.Forms.CheckBox()
        Me.chkRSF = New System.Windows.Forms.CheckBox()
        Me.chkNFF = New System.Windows.Forms.CheckBox()
        Me.chkNumberDuplication = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstCL)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtBands)
        Me.GroupBox1.Controls.Add(Me.chkCondensed)
        Me.GroupBox1.Controls.Add(Me.cmdStratBands)
        Me.GroupBox1.Controls.Add(Me.chkChart)
        Me.GroupBox1.Controls.Add(Me.chkProfile)
        Me.GroupBox1.Controls.Add(Me.lstColumns)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(282, 163)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Column To Analyze"
        '
        'lstCL
        '
        Me.lstCL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstCL.FormattingEnabled = True
        Me.lstCL.Location = New System.Drawing.Point(158, 134)
        Me.lstCL.Name = "lstCL"
        Me.lstCL.Size = New System.Drawing.Size(96, 21)
        Me.lstCL.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 138)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Confidence Level:"
        '
        'txtBands
        '
        Me.txtBands.Location = New System.Drawing.Point(158, 79)
        Me.txtBands.Name = "txtBands"
        Me.txtBands.Size = New System.Drawing.Size(96, 20)
        Me.txtBands.TabIndex = 3
        '
        'chkCondensed
        '
        Me.chkCondensed.AutoSize = True
        Me.chkCondensed.Location = New System.Drawing.Point(158, 109)
        Me.chkCondensed.Name = "chkCondensed"
        Me.chkCondensed.Size = New System.Drawing.Size(109, 17)
        Me.chkCondensed.TabIndex = 5
        Me.chkCondensed.Text = "Condense Output"
        Me.chkCondensed.UseVisualStyleBackColor = True
        '
        'cmdStratBands
        '
        Me.cmdStratBands.Location = New System.Drawing.Point(42, 76)
        Me.cmdStratBands.Name = "cmdStratBands"
        Me.cmdStratBands.Size = New System.Drawing.Size(96, 24)
        Me.cmdStratBands.TabIndex = 2
        Me.cmdStratBands.Text = "&Bands..."
        Me.cmdStratBands.UseVisualStyleBackColor = True
        '
        'chkChart
        '
        Me.chkChart.AutoSize = True
        Me.chkChart.Location = New System.Drawing.Point(20, 109)
        Me.chkChart.Name = "chkChart"
        Me.chkChart.Size = New System.Drawing.Size(89, 17)
        Me.chkChart.TabIndex = 4
        Me.chkChart.Text = "Chart Results"
        Me.chkChart.UseVisualStyleBackColor = True
        '
        'chkProfile
        '
        Me.chkProfile.AutoSize = True
        Me.chkProfile.Location = New System.Drawing.Point(20, 51)
        Me.chkProfile.Name = "chkProfile"
        Me.chkProfile.Size = New System.Drawing.Size(146, 17)
        Me.chkProfile.TabIndex = 1
        Me.chkProfile.Text = "Include Stratified Analysis"
        Me.chkProfile.UseVisualStyleBackColor = True
        '
        'lstColumns
        '
        Me.lstColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstColumns.FormattingEnabled = True
        Me.lstColumns.Location = New System.Drawing.Point(10, 19)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(259, 21)
        Me.lstColumns.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 361)
        Me.GroupBoxButtons.TabIndex = 4
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 319)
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
        Me.GroupBox2.Controls.Add(Me.cmdCheckNone)
        Me.GroupBox2.Controls.Add(Me.cmdCheckAll)
        Me.GroupBox2.Controls.Add(Me.chkLast2Digits)
        Me.GroupBox2.Controls.Add(Me.chkFirst3Digits)
        Me.GroupBox2.Controls.Add(Me.chkFirst2Digits)
        Me.GroupBox2.Controls.Add(Me.chkSecondDigit)
        Me.GroupBox2.Controls.Add(Me.chkFirstDigit)
        Me.GroupBox2.Location = New System.Drawing.Point(300, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(282, 163)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Digital Tests"
        '
        'cmdCheckNone
        '
        Me.cmdCheckNone.Location = New System.Drawing.Point(241, 46)
        Me.cmdCheckNone.Name = "cmdCheckNone"
        Me.cmdCheckNone.Size = New System.Drawing.Size(35, 24)
        Me.cmdCheckNone.TabIndex = 3
        Me.cmdCheckNone.Text = "-"
        Me.cmdCheckNone.UseVisualStyleBackColor = True
        '
        'cmdCheckAll
        '
        Me.cmdCheckAll.Location = New System.Drawing.Point(241, 15)
        Me.cmdCheckAll.Name = "cmdCheckAll"
        Me.cmdCheckAll.Size = New System.Drawing.Size(35, 24)
        Me.cmdCheckAll.TabIndex = 0
        Me.cmdCheckAll.Text = "+"
        Me.cmdCheckAll.UseVisualStyleBackColor = True
        '
        'chkLast2Digits
        '
        Me.chkLast2Digits.AutoSize = True
        Me.chkLast2Digits.Location = New System.Drawing.Point(16, 138)
        Me.chkLast2Digits.Name = "chkLast2Digits"
        Me.chkLast2Digits.Size = New System.Drawing.Size(108, 17)
        Me.chkLast2Digits.TabIndex = 6
        Me.chkLast2Digits.Text = "Last 2 Digits Test"
        Me.chkLast2Digits.UseVisualStyleBackColor = True
        '
        'chkFirst3Digits
        '
        Me.chkFirst3Digits.AutoSize = True
        Me.chkFirst3Digits.Location = New System.Drawing.Point(16, 109)
        Me.chkFirst3Digits.Name = "chkFirst3Digits"
        Me.chkFirst3Digits.Size = New System.Drawing.Size(107, 17)
        Me.chkFirst3Digits.TabIndex = 5
        Me.chkFirst3Digits.Text = "First 3 Digits Test"
        Me.chkFirst3Digits.UseVisualStyleBackColor = True
        '
        'chkFirst2Digits
        '
        Me.chkFirst2Digits.AutoSize = True
        Me.chkFirst2Digits.Location = New System.Drawing.Point(16, 80)
        Me.chkFirst2Digits.Name = "chkFirst2Digits"
        Me.chkFirst2Digits.Size = New System.Drawing.Size(107, 17)
        Me.chkFirst2Digits.TabIndex = 4
        Me.chkFirst2Digits.Text = "First 2 Digits Test"
        Me.chkFirst2Digits.UseVisualStyleBackColor = True
        '
        'chkSecondDigit
        '
        Me.chkSecondDigit.AutoSize = True
        Me.chkSecondDigit.Location = New System.Drawing.Point(16, 51)
        Me.chkSecondDigit.Name = "chkSecondDigit"
        Me.chkSecondDigit.Size = New System.Drawing.Size(111, 17)
        Me.chkSecondDigit.TabIndex = 2
        Me.chkSecondDigit.Text = "Second Digit Test"
        Me.chkSecondDigit.UseVisualStyleBackColor = True
        '
        'chkFirstDigit
        '
        Me.chkFirstDigit.AutoSize = True
        Me.chkFirstDigit.Location = New System.Drawing.Point(16, 23)
        Me.chkFirstDigit.Name = "chkFirstDigit"
        Me.chkFirstDigit.Size = New System.Drawing.Size(93, 17)
        Me.chkFirstDigit.TabIndex = 1
        Me.chkFirstDigit.Text = "First Digit Test"
        Me.chkFirstDigit.UseVisualStyleBackColor = True
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.GroupBox4)
        Me.Frame3.Controls.Add(Me.GroupBox5)
        Me.Frame3.Controls.Add(Me.GroupBox7)
        Me.Frame3.Location = New System.Drawing.Point(12, 181)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(282, 188)
        Me.Frame3.TabIndex = 2
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Groups"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optTSortD)
        Me.GroupBox4.Controls.Add(Me.optTSortA)
        Me.GroupBox4.Controls.Add(Me.cmbTSortCol)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 123)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Then By"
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.optSSortD)
        Me.GroupBox5.Controls.Add(Me.optSSortA)
        Me.GroupBox5.Controls.Add(Me.cmbSSortCol)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 71)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Then By"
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
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtMultiples)
        Me.GroupBox3.Controls.Add(Me.cmdMultiples)
        Me.GroupBox3.Controls.Add(Me.chkRoundNumbers)
        Me.GroupBox3.Controls.Add(Me.chkRSF)
        Me.GroupBox3.Controls.Add(Me.chkNFF)
        Me.GroupBox3.Controls.Add(Me.chkNumberDuplication)
        Me.GroupBox3.Location = New System.Drawing.Point(307, 181)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(274, 188)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        '
        'txtMultiples
        '
        Me.txtMultiples.Location = New System.Drawing.Point(158, 117)
        Me.txtMultiples.Name = "txtMultiples"
        Me.txtMultiples.Size = New System.Drawing.Size(96, 20)
        Me.txtMultiples.TabIndex = 5
        '
        'cmdMultiples
        '
        Me.cmdMultiples.Location = New System.Drawing.Point(40, 117)
        Me.cmdMultiples.Name = "cmdMultiples"
        Me.cmdMultiples.Size = New System.Drawing.Size(96, 24)
        Me.cmdMultiples.TabIndex = 4
        Me.cmdMultiples.Text = "&Multiples..."
        Me.cmdMultiples.UseVisualStyleBackColor = True
        '
        'chkRoundNumbers
        '
        Me.chkRoundNumbers.AutoSize = True
        Me.chkRoundNumbers.Location = New System.Drawing.Point(9, 94)
        Me.chkRoundNumbers.Name = "chkRoundNumbers"
        Me.chkRoundNumbers.Size = New System.Drawing.Size(127, 17)
        Me.chkRoundNumbers.TabIndex = 3
        Me.chkRoundNumbers.Text = "Round Numbers Test"
        Me.chkRoundNumbers.UseVisualStyleBackColor = True
        '
        'chkRSF
        '
        Me.chkRSF.AutoSize = True
        Me.chkRSF.Location = New System.Drawing.Point(9, 71)
        Me.chkRSF.Name = "chkRSF"
        Me.chkRSF.Size = New System.Drawing.Size(175, 17)
        Me.chkRSF.TabIndex = 2
        Me.chkRSF.Text = "Relative Size Factor (RSF) Test"
        Me.chkRSF.UseVisualStyleBackColor = True
        '
        'chkNFF
        '
        Me.chkNFF.AutoSize = True
        Me.chkNFF.Location = New System.Drawing.Point(9, 48)
        Me.chkNFF.Name = "chkNFF"
        Me.chkNFF.Size = New System.Drawing.Size(202, 17)
        Me.chkNFF.TabIndex = 1
        Me.chkNFF.Text = "Number Frequency Factor (NFF) Test"
        Me.chkNFF.UseVisualStyleBackColor = True
        '
        'chkNumberDuplication
        '
        Me.chkNumberDuplication.AutoSize = True
        Me.chkNumberDuplication.Location = New System.Drawing.Point(9, 25)
        Me.chkNumberDuplication.Name = "chkNumberDuplication"
        Me.chkNumberDuplication.Size = New System.Drawing.Size(143, 17)
        Me.chkNumberDuplication.TabIndex = 0
        Me.chkNumberDuplication.Text = "Number Duplication Test"
        Me.chkNumberDuplication.UseVisualStyleBackColor = True
        '
        'frmBenford
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(718, 373)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBenford"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Digital Analysis Using Benford's Law"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents cmdStratBands As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents cmbTSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents cmbSSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents cmbPSortCol As System.Windows.Forms.ComboBox
    Public WithEvents optTSortD As System.Windows.Forms.RadioButton
    Public WithEvents optTSortA As System.Windows.Forms.RadioButton
    Public WithEvents optSSortD As System.Windows.Forms.RadioButton
    Public WithEvents optSSortA As System.Windows.Forms.RadioButton
    Public WithEvents optPSortD As System.Windows.Forms.RadioButton
    Public WithEvents optPSortA As System.Windows.Forms.RadioButton
    Public WithEvents chkCondensed As System.Windows.Forms.CheckBox
    Public WithEvents chkChart As System.Windows.Forms.CheckBox
    Public WithEvents chkProfile As System.Windows.Forms.CheckBox
    Public WithEvents lstColumns As System.Windows.Forms.ComboBox
    Public WithEvents chkLast2Digits As System.Windows.Forms.CheckBox
    Public WithEvents chkFirst3Digits As System.Windows.Forms.CheckBox
    Public WithEvents chkFirst2Digits As System.Windows.Forms.CheckBox
    Public WithEvents chkSecondDigit As System.Windows.Forms.CheckBox
    Public WithEvents chkFirstDigit As System.Windows.Forms.CheckBox
    Public WithEvents txtBands As System.Windows.Forms.TextBox
    Friend WithEvents cmdCheckNone As System.Windows.Forms.Button
    Friend WithEvents cmdCheckAll As System.Windows.Forms.Button
    Public WithEvents lstCL As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents txtMultiples As System.Windows.Forms.TextBox
    Friend WithEvents cmdMultiples As System.Windows.Forms.Button
    Public WithEvents chkRoundNumbers As System.Windows.Forms.CheckBox
    Public WithEvents chkRSF As System.Windows.Forms.CheckBox
    Public WithEvents chkNFF As System.Windows.Forms.CheckBox
    Public WithEvents chkNumberDuplication As System.Windows.Forms.CheckBox
End Class
