<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSampling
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSampling))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox()
        Me.cmdCalculateRS = New System.Windows.Forms.Button()
        Me.txtSeed = New System.Windows.Forms.TextBox()
        Me.txtHigh = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtLow = New System.Windows.Forms.TextBox()
        Me.txtNoItems = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbColumns = New System.Windows.Forms.ComboBox()
        Me.optMUSTyCell = New System.Windows.Forms.RadioButton()
        Me.optMUSTyFixed = New System.Windows.Forms.RadioButton()
        Me.cmdCalculate = New System.Windows.Forms.Button()
        Me.txtMUSSeed = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSI = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmbRisks = New System.Windows.Forms.ComboBox()
        Me.cmbAVCol = New System.Windows.Forms.ComboBox()
        Me.cmbBVCol = New System.Windows.Forms.ComboBox()
        Me.txtEvalSI = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TabControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(463, 283)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(16, 23)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(436, 248)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(428, 222)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Random Sample"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkAppendOutputToSheet)
        Me.GroupBox2.Controls.Add(Me.cmdCalculateRS)
        Me.GroupBox2.Controls.Add(Me.txtSeed)
        Me.GroupBox2.Controls.Add(Me.txtHigh)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtLow)
        Me.GroupBox2.Controls.Add(Me.txtNoItems)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(400, 196)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Random Sample"
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(170, 164)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(208, 17)
        Me.chkAppendOutputToSheet.TabIndex = 9
        Me.chkAppendOutputToSheet.Text = "Append Output To Existing Worksheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        '
        'cmdCalculateRS
        '
        Me.cmdCalculateRS.Location = New System.Drawing.Point(287, 19)
        Me.cmdCalculateRS.Name = "cmdCalculateRS"
        Me.cmdCalculateRS.Size = New System.Drawing.Size(96, 28)
        Me.cmdCalculateRS.TabIndex = 2
        Me.cmdCalculateRS.Text = "&Calculate"
        Me.cmdCalculateRS.UseVisualStyleBackColor = True
        '
        'txtSeed
        '
        Me.txtSeed.Location = New System.Drawing.Point(170, 126)
        Me.txtSeed.Name = "txtSeed"
        Me.txtSeed.Size = New System.Drawing.Size(111, 20)
        Me.txtSeed.TabIndex = 8
        '
        'txtHigh
        '
        Me.txtHigh.Location = New System.Drawing.Point(170, 92)
        Me.txtHigh.Name = "txtHigh"
        Me.txtHigh.Size = New System.Drawing.Size(111, 20)
        Me.txtHigh.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 129)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "&Random # Seed:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 95)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "&And:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Sample &Between Rows:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "# of Sample &Items:"
        '
        'txtLow
        '
        Me.txtLow.Location = New System.Drawing.Point(170, 58)
        Me.txtLow.Name = "txtLow"
        Me.txtLow.Size = New System.Drawing.Size(111, 20)
        Me.txtLow.TabIndex = 4
        '
        'txtNoItems
        '
        Me.txtNoItems.Location = New System.Drawing.Point(170, 23)
        Me.txtNoItems.Name = "txtNoItems"
        Me.txtNoItems.Size = New System.Drawing.Size(111, 20)
        Me.txtNoItems.TabIndex = 1
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(428, 222)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Monetary Unit (PPS) Sample"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbColumns)
        Me.GroupBox3.Controls.Add(Me.optMUSTyCell)
        Me.GroupBox3.Controls.Add(Me.optMUSTyFixed)
        Me.GroupBox3.Controls.Add(Me.cmdCalculate)
        Me.GroupBox3.Controls.Add(Me.txtMUSSeed)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.txtSI)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 196)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Monetary Unit Sample"
        '
        'cmbColumns
        '
        Me.cmbColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColumns.FormattingEnabled = True
        Me.cmbColumns.Location = New System.Drawing.Point(170, 23)
        Me.cmbColumns.Name = "cmbColumns"
        Me.cmbColumns.Size = New System.Drawing.Size(212, 21)
        Me.cmbColumns.TabIndex = 1
        '
        'optMUSTyCell
        '
        Me.optMUSTyCell.AutoSize = True
        Me.optMUSTyCell.Location = New System.Drawing.Point(170, 152)
        Me.optMUSTyCell.Name = "optMUSTyCell"
        Me.optMUSTyCell.Size = New System.Drawing.Size(89, 17)
        Me.optMUSTyCell.TabIndex = 9
        Me.optMUSTyCell.Text = "Cell Selection"
        Me.optMUSTyCell.UseVisualStyleBackColor = True
        '
        'optMUSTyFixed
        '
        Me.optMUSTyFixed.AutoSize = True
        Me.optMUSTyFixed.Checked = True
        Me.optMUSTyFixed.Location = New System.Drawing.Point(170, 129)
        Me.optMUSTyFixed.Name = "optMUSTyFixed"
        Me.optMUSTyFixed.Size = New System.Drawing.Size(88, 17)
        Me.optMUSTyFixed.TabIndex = 8
        Me.optMUSTyFixed.TabStop = True
        Me.optMUSTyFixed.Text = "Fixed Interval"
        Me.optMUSTyFixed.UseVisualStyleBackColor = True
        '
        'cmdCalculate
        '
        Me.cmdCalculate.Location = New System.Drawing.Point(287, 53)
        Me.cmdCalculate.Name = "cmdCalculate"
        Me.cmdCalculate.Size = New System.Drawing.Size(96, 28)
        Me.cmdCalculate.TabIndex = 4
        Me.cmdCalculate.Text = "&Calculate"
        Me.cmdCalculate.UseVisualStyleBackColor = True
        '
        'txtMUSSeed
        '
        Me.txtMUSSeed.Location = New System.Drawing.Point(170, 92)
        Me.txtMUSSeed.Name = "txtMUSSeed"
        Me.txtMUSSeed.Size = New System.Drawing.Size(111, 20)
        Me.txtMUSSeed.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 129)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Selection Method:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 95)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "&Random # Seed:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(91, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Sampling Interval:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(18, 27)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(99, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Column To Sample:"
        '
        'txtSI
        '
        Me.txtSI.Location = New System.Drawing.Point(170, 58)
        Me.txtSI.Name = "txtSI"
        Me.txtSI.Size = New System.Drawing.Size(111, 20)
        Me.txtSI.TabIndex = 3
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(428, 222)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Monetary Unit Sample Evaluation"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmbRisks)
        Me.GroupBox4.Controls.Add(Me.cmbAVCol)
        Me.GroupBox4.Controls.Add(Me.cmbBVCol)
        Me.GroupBox4.Controls.Add(Me.txtEvalSI)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(400, 196)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Monetary Unit Sample Evaluation"
        '
        'cmbRisks
        '
        Me.cmbRisks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRisks.FormattingEnabled = True
        Me.cmbRisks.Location = New System.Drawing.Point(170, 121)
        Me.cmbRisks.Name = "cmbRisks"
        Me.cmbRisks.Size = New System.Drawing.Size(102, 21)
        Me.cmbRisks.TabIndex = 7
        '
        'cmbAVCol
        '
        Me.cmbAVCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAVCol.FormattingEnabled = True
        Me.cmbAVCol.Location = New System.Drawing.Point(170, 58)
        Me.cmbAVCol.Name = "cmbAVCol"
        Me.cmbAVCol.Size = New System.Drawing.Size(212, 21)
        Me.cmbAVCol.TabIndex = 3
        '
        'cmbBVCol
        '
        Me.cmbBVCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBVCol.FormattingEnabled = True
        Me.cmbBVCol.Location = New System.Drawing.Point(170, 23)
        Me.cmbBVCol.Name = "cmbBVCol"
        Me.cmbBVCol.Size = New System.Drawing.Size(212, 21)
        Me.cmbBVCol.TabIndex = 1
        '
        'txtEvalSI
        '
        Me.txtEvalSI.Location = New System.Drawing.Point(170, 92)
        Me.txtEvalSI.Name = "txtEvalSI"
        Me.txtEvalSI.Size = New System.Drawing.Size(212, 20)
        Me.txtEvalSI.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 129)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(31, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Risk:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(18, 95)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(91, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Sampling Interval:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(18, 61)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(114, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Audited Value Column:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(18, 27)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(103, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Book Value Column:"
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(481, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 283)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 239)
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
        'frmSampling
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(605, 303)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSampling"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sampling"
        Me.GroupBox1.ResumeLayout(False)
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
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents txtLow As System.Windows.Forms.TextBox
    Public WithEvents txtNoItems As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCalculateRS As System.Windows.Forms.Button
    Public WithEvents txtSeed As System.Windows.Forms.TextBox
    Public WithEvents txtHigh As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCalculate As System.Windows.Forms.Button
    Public WithEvents txtMUSSeed As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents txtSI As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents txtEvalSI As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Public WithEvents cmbColumns As System.Windows.Forms.ComboBox
    Public WithEvents optMUSTyCell As System.Windows.Forms.RadioButton
    Public WithEvents optMUSTyFixed As System.Windows.Forms.RadioButton
    Public WithEvents TabControl1 As System.Windows.Forms.TabControl
    Public WithEvents cmbRisks As System.Windows.Forms.ComboBox
    Public WithEvents cmbBVCol As System.Windows.Forms.ComboBox
    Public WithEvents cmbAVCol As System.Windows.Forms.ComboBox
End Class
