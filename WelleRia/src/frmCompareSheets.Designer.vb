<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareSheets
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompareSheets))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdPCheckNone = New System.Windows.Forms.Button
        Me.cmdPCheckAll = New System.Windows.Forms.Button
        Me.lstTotalsSheet1 = New System.Windows.Forms.CheckedListBox
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdSettings = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.lblSSheet = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.lblPSheet = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.cmdSCheckNone = New System.Windows.Forms.Button
        Me.cmdSCheckAll = New System.Windows.Forms.Button
        Me.lstTotalsSheet2 = New System.Windows.Forms.CheckedListBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdPCheckNone)
        Me.GroupBox1.Controls.Add(Me.cmdPCheckAll)
        Me.GroupBox1.Controls.Add(Me.lstTotalsSheet1)
        Me.GroupBox1.Location = New System.Drawing.Point(300, 91)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(210, 269)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sheet1 Totals"
        '
        'cmdPCheckNone
        '
        Me.cmdPCheckNone.Location = New System.Drawing.Point(106, 224)
        Me.cmdPCheckNone.Name = "cmdPCheckNone"
        Me.cmdPCheckNone.Size = New System.Drawing.Size(96, 28)
        Me.cmdPCheckNone.TabIndex = 2
        Me.cmdPCheckNone.Text = "Clear"
        Me.cmdPCheckNone.UseVisualStyleBackColor = True
        '
        'cmdPCheckAll
        '
        Me.cmdPCheckAll.Location = New System.Drawing.Point(8, 224)
        Me.cmdPCheckAll.Name = "cmdPCheckAll"
        Me.cmdPCheckAll.Size = New System.Drawing.Size(96, 28)
        Me.cmdPCheckAll.TabIndex = 1
        Me.cmdPCheckAll.Text = "Check All"
        Me.cmdPCheckAll.UseVisualStyleBackColor = True
        '
        'lstTotalsSheet1
        '
        Me.lstTotalsSheet1.CheckOnClick = True
        Me.lstTotalsSheet1.FormattingEnabled = True
        Me.lstTotalsSheet1.Location = New System.Drawing.Point(8, 19)
        Me.lstTotalsSheet1.Name = "lstTotalsSheet1"
        Me.lstTotalsSheet1.Size = New System.Drawing.Size(194, 199)
        Me.lstTotalsSheet1.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(732, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 352)
        Me.GroupBoxButtons.TabIndex = 4
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 307)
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
        Me.Frame3.Controls.Add(Me.chkAppendOutputToSheet)
        Me.Frame3.Controls.Add(Me.GroupBox3)
        Me.Frame3.Controls.Add(Me.GroupBox2)
        Me.Frame3.Controls.Add(Me.GroupBox7)
        Me.Frame3.Location = New System.Drawing.Point(12, 91)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(282, 269)
        Me.Frame3.TabIndex = 1
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Compare Columns"
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(20, 231)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(208, 17)
        Me.chkAppendOutputToSheet.TabIndex = 3
        Me.chkAppendOutputToSheet.Text = "Append Output To Existing Worksheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        Me.chkAppendOutputToSheet.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optTSortD)
        Me.GroupBox3.Controls.Add(Me.optTSortA)
        Me.GroupBox3.Controls.Add(Me.cmbTSortCol)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 141)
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
        Me.GroupBox2.Location = New System.Drawing.Point(12, 80)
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
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox8)
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(714, 73)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Sheets To Compare"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.lblSSheet)
        Me.GroupBox8.Location = New System.Drawing.Point(360, 17)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(346, 41)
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
        Me.GroupBox6.Location = New System.Drawing.Point(6, 17)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(346, 41)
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmdSCheckNone)
        Me.GroupBox5.Controls.Add(Me.cmdSCheckAll)
        Me.GroupBox5.Controls.Add(Me.lstTotalsSheet2)
        Me.GroupBox5.Location = New System.Drawing.Point(516, 91)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(210, 269)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Sheet2 Totals"
        '
        'cmdSCheckNone
        '
        Me.cmdSCheckNone.Location = New System.Drawing.Point(106, 224)
        Me.cmdSCheckNone.Name = "cmdSCheckNone"
        Me.cmdSCheckNone.Size = New System.Drawing.Size(96, 28)
        Me.cmdSCheckNone.TabIndex = 2
        Me.cmdSCheckNone.Text = "Clear"
        Me.cmdSCheckNone.UseVisualStyleBackColor = True
        '
        'cmdSCheckAll
        '
        Me.cmdSCheckAll.Location = New System.Drawing.Point(8, 224)
        Me.cmdSCheckAll.Name = "cmdSCheckAll"
        Me.cmdSCheckAll.Size = New System.Drawing.Size(96, 28)
        Me.cmdSCheckAll.TabIndex = 1
        Me.cmdSCheckAll.Text = "Check All"
        Me.cmdSCheckAll.UseVisualStyleBackColor = True
        '
        'lstTotalsSheet2
        '
        Me.lstTotalsSheet2.CheckOnClick = True
        Me.lstTotalsSheet2.FormattingEnabled = True
        Me.lstTotalsSheet2.Location = New System.Drawing.Point(8, 19)
        Me.lstTotalsSheet2.Name = "lstTotalsSheet2"
        Me.lstTotalsSheet2.Size = New System.Drawing.Size(194, 199)
        Me.lstTotalsSheet2.TabIndex = 0
        '
        'frmCompareSheets
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(853, 369)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompareSheets"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Compare Sheets"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents cmbTSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents cmbSSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents cmbPSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPCheckNone As System.Windows.Forms.Button
    Friend WithEvents cmdPCheckAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSCheckNone As System.Windows.Forms.Button
    Friend WithEvents cmdSCheckAll As System.Windows.Forms.Button
    Friend WithEvents lblSSheet As System.Windows.Forms.Label
    Public WithEvents optTSortD As System.Windows.Forms.RadioButton
    Public WithEvents optTSortA As System.Windows.Forms.RadioButton
    Public WithEvents optSSortD As System.Windows.Forms.RadioButton
    Public WithEvents optSSortA As System.Windows.Forms.RadioButton
    Public WithEvents optPSortD As System.Windows.Forms.RadioButton
    Public WithEvents optPSortA As System.Windows.Forms.RadioButton
    Public WithEvents lstTotalsSheet1 As System.Windows.Forms.CheckedListBox
    Public WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Public WithEvents lstTotalsSheet2 As System.Windows.Forms.CheckedListBox
    Public WithEvents lblPSheet As System.Windows.Forms.Label
End Class
