<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSummarize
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSummarize))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbCrosstabCalculation = New System.Windows.Forms.ComboBox
        Me.cmbDateFuncs = New System.Windows.Forms.ComboBox
        Me.cmbPivot = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdStatsFields = New System.Windows.Forms.Button
        Me.chkColumnwise = New System.Windows.Forms.CheckBox
        Me.chkTotals = New System.Windows.Forms.CheckBox
        Me.chkStats = New System.Windows.Forms.CheckBox
        Me.chkPivot = New System.Windows.Forms.CheckBox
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cmdPCheckNone = New System.Windows.Forms.Button
        Me.cmdPCheckAll = New System.Windows.Forms.Button
        Me.lstTotals = New System.Windows.Forms.CheckedListBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbCrosstabCalculation)
        Me.GroupBox1.Controls.Add(Me.cmbDateFuncs)
        Me.GroupBox1.Controls.Add(Me.cmbPivot)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmdStatsFields)
        Me.GroupBox1.Controls.Add(Me.chkColumnwise)
        Me.GroupBox1.Controls.Add(Me.chkTotals)
        Me.GroupBox1.Controls.Add(Me.chkStats)
        Me.GroupBox1.Controls.Add(Me.chkPivot)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 226)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(573, 179)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'cmbCrosstabCalculation
        '
        Me.cmbCrosstabCalculation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCrosstabCalculation.FormattingEnabled = True
        Me.cmbCrosstabCalculation.Location = New System.Drawing.Point(179, 63)
        Me.cmbCrosstabCalculation.Name = "cmbCrosstabCalculation"
        Me.cmbCrosstabCalculation.Size = New System.Drawing.Size(189, 21)
        Me.cmbCrosstabCalculation.TabIndex = 5
        '
        'cmbDateFuncs
        '
        Me.cmbDateFuncs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDateFuncs.FormattingEnabled = True
        Me.cmbDateFuncs.Location = New System.Drawing.Point(374, 36)
        Me.cmbDateFuncs.Name = "cmbDateFuncs"
        Me.cmbDateFuncs.Size = New System.Drawing.Size(189, 21)
        Me.cmbDateFuncs.TabIndex = 3
        '
        'cmbPivot
        '
        Me.cmbPivot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPivot.FormattingEnabled = True
        Me.cmbPivot.Location = New System.Drawing.Point(179, 36)
        Me.cmbPivot.Name = "cmbPivot"
        Me.cmbPivot.Size = New System.Drawing.Size(189, 21)
        Me.cmbPivot.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(40, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Crosstab Calculation:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(40, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Pivot Column:"
        '
        'cmdStatsFields
        '
        Me.cmdStatsFields.Location = New System.Drawing.Point(179, 90)
        Me.cmdStatsFields.Name = "cmdStatsFields"
        Me.cmdStatsFields.Size = New System.Drawing.Size(96, 28)
        Me.cmdStatsFields.TabIndex = 7
        Me.cmdStatsFields.Text = "Select Fields..."
        Me.cmdStatsFields.UseVisualStyleBackColor = True
        '
        'chkColumnwise
        '
        Me.chkColumnwise.AutoSize = True
        Me.chkColumnwise.Location = New System.Drawing.Point(20, 157)
        Me.chkColumnwise.Name = "chkColumnwise"
        Me.chkColumnwise.Size = New System.Drawing.Size(117, 17)
        Me.chkColumnwise.TabIndex = 9
        Me.chkColumnwise.Text = "Columnwise Output"
        Me.chkColumnwise.UseVisualStyleBackColor = True
        '
        'chkTotals
        '
        Me.chkTotals.AutoSize = True
        Me.chkTotals.Location = New System.Drawing.Point(20, 127)
        Me.chkTotals.Name = "chkTotals"
        Me.chkTotals.Size = New System.Drawing.Size(125, 17)
        Me.chkTotals.TabIndex = 8
        Me.chkTotals.Text = "Include Grand Totals"
        Me.chkTotals.UseVisualStyleBackColor = True
        '
        'chkStats
        '
        Me.chkStats.AutoSize = True
        Me.chkStats.Location = New System.Drawing.Point(20, 97)
        Me.chkStats.Name = "chkStats"
        Me.chkStats.Size = New System.Drawing.Size(106, 17)
        Me.chkStats.TabIndex = 6
        Me.chkStats.Text = "Include Statistics"
        Me.chkStats.UseVisualStyleBackColor = True
        '
        'chkPivot
        '
        Me.chkPivot.AutoSize = True
        Me.chkPivot.Location = New System.Drawing.Point(20, 19)
        Me.chkPivot.Name = "chkPivot"
        Me.chkPivot.Size = New System.Drawing.Size(114, 17)
        Me.chkPivot.TabIndex = 0
        Me.chkPivot.Text = "Create Pivot Table"
        Me.chkPivot.UseVisualStyleBackColor = True
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 397)
        Me.GroupBoxButtons.TabIndex = 3
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 363)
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
        Me.Frame3.Location = New System.Drawing.Point(12, 8)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(282, 212)
        Me.Frame3.TabIndex = 0
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Columns To Analyze"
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
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdPCheckNone)
        Me.GroupBox4.Controls.Add(Me.cmdPCheckAll)
        Me.GroupBox4.Controls.Add(Me.lstTotals)
        Me.GroupBox4.Location = New System.Drawing.Point(303, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(282, 212)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Columns To Summarize"
        '
        'cmdPCheckNone
        '
        Me.cmdPCheckNone.Location = New System.Drawing.Point(176, 179)
        Me.cmdPCheckNone.Name = "cmdPCheckNone"
        Me.cmdPCheckNone.Size = New System.Drawing.Size(96, 28)
        Me.cmdPCheckNone.TabIndex = 2
        Me.cmdPCheckNone.Text = "Clear"
        Me.cmdPCheckNone.UseVisualStyleBackColor = True
        '
        'cmdPCheckAll
        '
        Me.cmdPCheckAll.Location = New System.Drawing.Point(11, 179)
        Me.cmdPCheckAll.Name = "cmdPCheckAll"
        Me.cmdPCheckAll.Size = New System.Drawing.Size(96, 28)
        Me.cmdPCheckAll.TabIndex = 1
        Me.cmdPCheckAll.Text = "Check All"
        Me.cmdPCheckAll.UseVisualStyleBackColor = True
        '
        'lstTotals
        '
        Me.lstTotals.CheckOnClick = True
        Me.lstTotals.FormattingEnabled = True
        Me.lstTotals.Location = New System.Drawing.Point(11, 19)
        Me.lstTotals.Name = "lstTotals"
        Me.lstTotals.Size = New System.Drawing.Size(261, 154)
        Me.lstTotals.TabIndex = 0
        '
        'frmSummarize
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(713, 416)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSummarize"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Summarize / Pivot"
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
        Me.GroupBox4.ResumeLayout(False)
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
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPCheckNone As System.Windows.Forms.Button
    Friend WithEvents cmdPCheckAll As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdStatsFields As System.Windows.Forms.Button
    Public WithEvents lstTotals As System.Windows.Forms.CheckedListBox
    Public WithEvents optSSortA As System.Windows.Forms.RadioButton
    Public WithEvents optPSortD As System.Windows.Forms.RadioButton
    Public WithEvents optPSortA As System.Windows.Forms.RadioButton
    Public WithEvents optTSortD As System.Windows.Forms.RadioButton
    Public WithEvents optTSortA As System.Windows.Forms.RadioButton
    Public WithEvents optSSortD As System.Windows.Forms.RadioButton
    Public WithEvents chkStats As System.Windows.Forms.CheckBox
    Public WithEvents chkPivot As System.Windows.Forms.CheckBox
    Public WithEvents chkColumnwise As System.Windows.Forms.CheckBox
    Public WithEvents chkTotals As System.Windows.Forms.CheckBox
    Public WithEvents cmbCrosstabCalculation As System.Windows.Forms.ComboBox
    Public WithEvents cmbDateFuncs As System.Windows.Forms.ComboBox
    Public WithEvents cmbPivot As System.Windows.Forms.ComboBox
End Class
