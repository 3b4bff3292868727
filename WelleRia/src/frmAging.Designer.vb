<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAging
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAging))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lstDates = New System.Windows.Forms.ComboBox
        Me.lblDateRange = New System.Windows.Forms.Label
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.cmdReset = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdSettings = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.dtAgeDate = New System.Windows.Forms.DateTimePicker
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtInterval6 = New System.Windows.Forms.TextBox
        Me.txtInterval5 = New System.Windows.Forms.TextBox
        Me.txtInterval4 = New System.Windows.Forms.TextBox
        Me.txtInterval3 = New System.Windows.Forms.TextBox
        Me.txtInterval2 = New System.Windows.Forms.TextBox
        Me.txtInterval1 = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.lstTotals = New System.Windows.Forms.ComboBox
        Me.lblTotals = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.lblGroupColumns = New System.Windows.Forms.Label
        Me.cmdChartOptions = New System.Windows.Forms.Button
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox
        Me.chkChart = New System.Windows.Forms.CheckBox
        Me.chkGroup = New System.Windows.Forms.CheckBox
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.optTSortD = New System.Windows.Forms.RadioButton
        Me.optTSortA = New System.Windows.Forms.RadioButton
        Me.cmbTSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.optSSortD = New System.Windows.Forms.RadioButton
        Me.optSSortA = New System.Windows.Forms.RadioButton
        Me.cmbSSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.optPSortD = New System.Windows.Forms.RadioButton
        Me.optPSortA = New System.Windows.Forms.RadioButton
        Me.cmbPSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstDates)
        Me.GroupBox1.Controls.Add(Me.lblDateRange)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(573, 81)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Date Column to Analyze"
        '
        'lstDates
        '
        Me.lstDates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDates.FormattingEnabled = True
        Me.lstDates.Location = New System.Drawing.Point(12, 24)
        Me.lstDates.Name = "lstDates"
        Me.lstDates.Size = New System.Drawing.Size(194, 21)
        Me.lstDates.TabIndex = 0
        '
        'lblDateRange
        '
        Me.lblDateRange.Location = New System.Drawing.Point(227, 27)
        Me.lblDateRange.Name = "lblDateRange"
        Me.lblDateRange.Size = New System.Drawing.Size(331, 38)
        Me.lblDateRange.TabIndex = 1
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdReset)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 12)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 325)
        Me.GroupBoxButtons.TabIndex = 5
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(8, 87)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(96, 28)
        Me.cmdReset.TabIndex = 2
        Me.cmdReset.Text = "&Reset"
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 284)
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
        Me.GroupBox2.Controls.Add(Me.dtAgeDate)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 99)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(219, 68)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Analyze As Of "
        '
        'dtAgeDate
        '
        Me.dtAgeDate.Location = New System.Drawing.Point(12, 28)
        Me.dtAgeDate.Name = "dtAgeDate"
        Me.dtAgeDate.Size = New System.Drawing.Size(194, 20)
        Me.dtAgeDate.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtInterval6)
        Me.GroupBox3.Controls.Add(Me.txtInterval5)
        Me.GroupBox3.Controls.Add(Me.txtInterval4)
        Me.GroupBox3.Controls.Add(Me.txtInterval3)
        Me.GroupBox3.Controls.Add(Me.txtInterval2)
        Me.GroupBox3.Controls.Add(Me.txtInterval1)
        Me.GroupBox3.Location = New System.Drawing.Point(237, 99)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(348, 68)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Aging Intervals (Days)"
        '
        'txtInterval6
        '
        Me.txtInterval6.Location = New System.Drawing.Point(286, 28)
        Me.txtInterval6.Name = "txtInterval6"
        Me.txtInterval6.Size = New System.Drawing.Size(49, 20)
        Me.txtInterval6.TabIndex = 5
        Me.txtInterval6.Text = "180"
        '
        'txtInterval5
        '
        Me.txtInterval5.Location = New System.Drawing.Point(231, 28)
        Me.txtInterval5.Name = "txtInterval5"
        Me.txtInterval5.Size = New System.Drawing.Size(49, 20)
        Me.txtInterval5.TabIndex = 4
        Me.txtInterval5.Text = "150"
        '
        'txtInterval4
        '
        Me.txtInterval4.Location = New System.Drawing.Point(176, 28)
        Me.txtInterval4.Name = "txtInterval4"
        Me.txtInterval4.Size = New System.Drawing.Size(49, 20)
        Me.txtInterval4.TabIndex = 3
        Me.txtInterval4.Text = "120"
        '
        'txtInterval3
        '
        Me.txtInterval3.Location = New System.Drawing.Point(121, 28)
        Me.txtInterval3.Name = "txtInterval3"
        Me.txtInterval3.Size = New System.Drawing.Size(49, 20)
        Me.txtInterval3.TabIndex = 2
        Me.txtInterval3.Text = "90"
        '
        'txtInterval2
        '
        Me.txtInterval2.Location = New System.Drawing.Point(66, 28)
        Me.txtInterval2.Name = "txtInterval2"
        Me.txtInterval2.Size = New System.Drawing.Size(49, 20)
        Me.txtInterval2.TabIndex = 1
        Me.txtInterval2.Text = "60"
        '
        'txtInterval1
        '
        Me.txtInterval1.Location = New System.Drawing.Point(11, 28)
        Me.txtInterval1.Name = "txtInterval1"
        Me.txtInterval1.Size = New System.Drawing.Size(49, 20)
        Me.txtInterval1.TabIndex = 0
        Me.txtInterval1.Text = "30"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lstTotals)
        Me.GroupBox4.Controls.Add(Me.lblTotals)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 173)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(573, 61)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Amount Column to Total"
        '
        'lstTotals
        '
        Me.lstTotals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstTotals.FormattingEnabled = True
        Me.lstTotals.Location = New System.Drawing.Point(12, 24)
        Me.lstTotals.Name = "lstTotals"
        Me.lstTotals.Size = New System.Drawing.Size(194, 21)
        Me.lstTotals.TabIndex = 0
        '
        'lblTotals
        '
        Me.lblTotals.Location = New System.Drawing.Point(227, 27)
        Me.lblTotals.Name = "lblTotals"
        Me.lblTotals.Size = New System.Drawing.Size(331, 22)
        Me.lblTotals.TabIndex = 1
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lblGroupColumns)
        Me.GroupBox5.Controls.Add(Me.cmdChartOptions)
        Me.GroupBox5.Controls.Add(Me.chkAppendOutputToSheet)
        Me.GroupBox5.Controls.Add(Me.chkChart)
        Me.GroupBox5.Controls.Add(Me.chkGroup)
        Me.GroupBox5.Location = New System.Drawing.Point(13, 241)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(571, 96)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Options"
        '
        'lblGroupColumns
        '
        Me.lblGroupColumns.Location = New System.Drawing.Point(226, 30)
        Me.lblGroupColumns.Name = "lblGroupColumns"
        Me.lblGroupColumns.Size = New System.Drawing.Size(331, 21)
        Me.lblGroupColumns.TabIndex = 1
        '
        'cmdChartOptions
        '
        Me.cmdChartOptions.Location = New System.Drawing.Point(158, 55)
        Me.cmdChartOptions.Name = "cmdChartOptions"
        Me.cmdChartOptions.Size = New System.Drawing.Size(96, 28)
        Me.cmdChartOptions.TabIndex = 3
        Me.cmdChartOptions.Text = "Chart &Options"
        Me.cmdChartOptions.UseVisualStyleBackColor = True
        Me.cmdChartOptions.Visible = False
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(345, 66)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(208, 17)
        Me.chkAppendOutputToSheet.TabIndex = 4
        Me.chkAppendOutputToSheet.Text = "Append Output To Existing Worksheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        Me.chkAppendOutputToSheet.Visible = False
        '
        'chkChart
        '
        Me.chkChart.AutoSize = True
        Me.chkChart.Location = New System.Drawing.Point(11, 62)
        Me.chkChart.Name = "chkChart"
        Me.chkChart.Size = New System.Drawing.Size(89, 17)
        Me.chkChart.TabIndex = 2
        Me.chkChart.Text = "Ch&art Results"
        Me.chkChart.UseVisualStyleBackColor = True
        '
        'chkGroup
        '
        Me.chkGroup.AutoSize = True
        Me.chkGroup.Location = New System.Drawing.Point(11, 29)
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.Size = New System.Drawing.Size(91, 17)
        Me.chkGroup.TabIndex = 0
        Me.chkGroup.Text = "Age &by Group"
        Me.chkGroup.UseVisualStyleBackColor = True
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.GroupBox7)
        Me.Frame3.Controls.Add(Me.GroupBox8)
        Me.Frame3.Controls.Add(Me.GroupBox9)
        Me.Frame3.Location = New System.Drawing.Point(13, 388)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(282, 188)
        Me.Frame3.TabIndex = 6
        Me.Frame3.TabStop = False
        Me.Frame3.Visible = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.optTSortD)
        Me.GroupBox7.Controls.Add(Me.optTSortA)
        Me.GroupBox7.Controls.Add(Me.cmbTSortCol)
        Me.GroupBox7.Location = New System.Drawing.Point(12, 123)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Then By"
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
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.optSSortD)
        Me.GroupBox8.Controls.Add(Me.optSSortA)
        Me.GroupBox8.Controls.Add(Me.cmbSSortCol)
        Me.GroupBox8.Location = New System.Drawing.Point(12, 71)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Then By"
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
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.optPSortD)
        Me.GroupBox9.Controls.Add(Me.optPSortA)
        Me.GroupBox9.Controls.Add(Me.cmbPSortCol)
        Me.GroupBox9.Location = New System.Drawing.Point(12, 19)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Group By"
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
        'frmAging
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(712, 346)
        Me.Controls.Add(Me.Frame3)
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
        Me.Name = "frmAging"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Aging"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdChartOptions As System.Windows.Forms.Button
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Public WithEvents lblDateRange As System.Windows.Forms.Label
    Public WithEvents lstDates As System.Windows.Forms.ComboBox
    Public WithEvents dtAgeDate As System.Windows.Forms.DateTimePicker
    Public WithEvents lstTotals As System.Windows.Forms.ComboBox
    Public WithEvents lblTotals As System.Windows.Forms.Label
    Public WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Public WithEvents chkChart As System.Windows.Forms.CheckBox
    Public WithEvents chkGroup As System.Windows.Forms.CheckBox
    Public WithEvents txtInterval6 As System.Windows.Forms.TextBox
    Public WithEvents txtInterval5 As System.Windows.Forms.TextBox
    Public WithEvents txtInterval4 As System.Windows.Forms.TextBox
    Public WithEvents txtInterval3 As System.Windows.Forms.TextBox
    Public WithEvents txtInterval2 As System.Windows.Forms.TextBox
    Public WithEvents txtInterval1 As System.Windows.Forms.TextBox
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents optTSortD As System.Windows.Forms.RadioButton
    Public WithEvents optTSortA As System.Windows.Forms.RadioButton
    Public WithEvents cmbTSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Public WithEvents optSSortD As System.Windows.Forms.RadioButton
    Public WithEvents optSSortA As System.Windows.Forms.RadioButton
    Public WithEvents cmbSSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Public WithEvents optPSortD As System.Windows.Forms.RadioButton
    Public WithEvents optPSortA As System.Windows.Forms.RadioButton
    Public WithEvents cmbPSortCol As System.Windows.Forms.ComboBox
    Public WithEvents lblGroupColumns As System.Windows.Forms.Label

End Class
