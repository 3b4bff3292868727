<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSortSheet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSortSheet))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.optTSortD = New System.Windows.Forms.RadioButton()
        Me.optTSortA = New System.Windows.Forms.RadioButton()
        Me.cmbTSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optSSortD = New System.Windows.Forms.RadioButton()
        Me.optSSortA = New System.Windows.Forms.RadioButton()
        Me.cmbSSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.optPSortD = New System.Windows.Forms.RadioButton()
        Me.optPSortA = New System.Windows.Forms.RadioButton()
        Me.cmbPSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.opt4SortD = New System.Windows.Forms.RadioButton()
        Me.opt4SortA = New System.Windows.Forms.RadioButton()
        Me.cmb4SortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.opt5SortD = New System.Windows.Forms.RadioButton()
        Me.opt5SortA = New System.Windows.Forms.RadioButton()
        Me.cmb5SortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.opt6SortD = New System.Windows.Forms.RadioButton()
        Me.opt6SortA = New System.Windows.Forms.RadioButton()
        Me.cmb6SortCol = New System.Windows.Forms.ComboBox()
        Me.lstColumns = New System.Windows.Forms.CheckedListBox()
        Me.cmdCheckAll = New System.Windows.Forms.Button()
        Me.cmdCheckNone = New System.Windows.Forms.Button()
        Me.chkIncludeOriginalRowNumbers = New System.Windows.Forms.CheckBox()
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkAppendOutputToSheet)
        Me.GroupBox1.Controls.Add(Me.chkIncludeOriginalRowNumbers)
        Me.GroupBox1.Controls.Add(Me.cmdCheckNone)
        Me.GroupBox1.Controls.Add(Me.cmdCheckAll)
        Me.GroupBox1.Controls.Add(Me.lstColumns)
        Me.GroupBox1.Location = New System.Drawing.Point(300, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(285, 357)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Columns To Carry Over"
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
        Me.GroupBoxButtons.TabIndex = 2
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 323)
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
        Me.Frame3.Controls.Add(Me.GroupBox6)
        Me.Frame3.Controls.Add(Me.GroupBox5)
        Me.Frame3.Controls.Add(Me.GroupBox4)
        Me.Frame3.Controls.Add(Me.GroupBox3)
        Me.Frame3.Controls.Add(Me.GroupBox2)
        Me.Frame3.Controls.Add(Me.GroupBox7)
        Me.Frame3.Location = New System.Drawing.Point(12, 12)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(282, 357)
        Me.Frame3.TabIndex = 0
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Sort Columns"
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
        Me.GroupBox4.Controls.Add(Me.opt4SortD)
        Me.GroupBox4.Controls.Add(Me.opt4SortA)
        Me.GroupBox4.Controls.Add(Me.cmb4SortCol)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 180)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Then By"
        '
        'opt4SortD
        '
        Me.opt4SortD.AutoSize = True
        Me.opt4SortD.Location = New System.Drawing.Point(167, 30)
        Me.opt4SortD.Name = "opt4SortD"
        Me.opt4SortD.Size = New System.Drawing.Size(82, 17)
        Me.opt4SortD.TabIndex = 2
        Me.opt4SortD.Text = "Descending"
        Me.opt4SortD.UseVisualStyleBackColor = True
        '
        'opt4SortA
        '
        Me.opt4SortA.AutoSize = True
        Me.opt4SortA.Checked = True
        Me.opt4SortA.Location = New System.Drawing.Point(167, 12)
        Me.opt4SortA.Name = "opt4SortA"
        Me.opt4SortA.Size = New System.Drawing.Size(75, 17)
        Me.opt4SortA.TabIndex = 0
        Me.opt4SortA.TabStop = True
        Me.opt4SortA.Text = "Ascending"
        Me.opt4SortA.UseVisualStyleBackColor = True
        '
        'cmb4SortCol
        '
        Me.cmb4SortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb4SortCol.FormattingEnabled = True
        Me.cmb4SortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmb4SortCol.Name = "cmb4SortCol"
        Me.cmb4SortCol.Size = New System.Drawing.Size(149, 21)
        Me.cmb4SortCol.TabIndex = 1
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.opt5SortD)
        Me.GroupBox5.Controls.Add(Me.opt5SortA)
        Me.GroupBox5.Controls.Add(Me.cmb5SortCol)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 237)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Then By"
        '
        'opt5SortD
        '
        Me.opt5SortD.AutoSize = True
        Me.opt5SortD.Location = New System.Drawing.Point(167, 30)
        Me.opt5SortD.Name = "opt5SortD"
        Me.opt5SortD.Size = New System.Drawing.Size(82, 17)
        Me.opt5SortD.TabIndex = 2
        Me.opt5SortD.Text = "Descending"
        Me.opt5SortD.UseVisualStyleBackColor = True
        '
        'opt5SortA
        '
        Me.opt5SortA.AutoSize = True
        Me.opt5SortA.Checked = True
        Me.opt5SortA.Location = New System.Drawing.Point(167, 12)
        Me.opt5SortA.Name = "opt5SortA"
        Me.opt5SortA.Size = New System.Drawing.Size(75, 17)
        Me.opt5SortA.TabIndex = 0
        Me.opt5SortA.TabStop = True
        Me.opt5SortA.Text = "Ascending"
        Me.opt5SortA.UseVisualStyleBackColor = True
        '
        'cmb5SortCol
        '
        Me.cmb5SortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb5SortCol.FormattingEnabled = True
        Me.cmb5SortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmb5SortCol.Name = "cmb5SortCol"
        Me.cmb5SortCol.Size = New System.Drawing.Size(149, 21)
        Me.cmb5SortCol.TabIndex = 1
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.opt6SortD)
        Me.GroupBox6.Controls.Add(Me.opt6SortA)
        Me.GroupBox6.Controls.Add(Me.cmb6SortCol)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 294)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox6.TabIndex = 5
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Then By"
        '
        'opt6SortD
        '
        Me.opt6SortD.AutoSize = True
        Me.opt6SortD.Location = New System.Drawing.Point(167, 30)
        Me.opt6SortD.Name = "opt6SortD"
        Me.opt6SortD.Size = New System.Drawing.Size(82, 17)
        Me.opt6SortD.TabIndex = 2
        Me.opt6SortD.Text = "Descending"
        Me.opt6SortD.UseVisualStyleBackColor = True
        '
        'opt6SortA
        '
        Me.opt6SortA.AutoSize = True
        Me.opt6SortA.Checked = True
        Me.opt6SortA.Location = New System.Drawing.Point(167, 12)
        Me.opt6SortA.Name = "opt6SortA"
        Me.opt6SortA.Size = New System.Drawing.Size(75, 17)
        Me.opt6SortA.TabIndex = 0
        Me.opt6SortA.TabStop = True
        Me.opt6SortA.Text = "Ascending"
        Me.opt6SortA.UseVisualStyleBackColor = True
        '
        'cmb6SortCol
        '
        Me.cmb6SortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb6SortCol.FormattingEnabled = True
        Me.cmb6SortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmb6SortCol.Name = "cmb6SortCol"
        Me.cmb6SortCol.Size = New System.Drawing.Size(149, 21)
        Me.cmb6SortCol.TabIndex = 1
        '
        'lstColumns
        '
        Me.lstColumns.CheckOnClick = True
        Me.lstColumns.FormattingEnabled = True
        Me.lstColumns.Location = New System.Drawing.Point(17, 21)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(251, 229)
        Me.lstColumns.TabIndex = 0
        '
        'cmdCheckAll
        '
        Me.cmdCheckAll.Location = New System.Drawing.Point(17, 256)
        Me.cmdCheckAll.Name = "cmdCheckAll"
        Me.cmdCheckAll.Size = New System.Drawing.Size(96, 28)
        Me.cmdCheckAll.TabIndex = 1
        Me.cmdCheckAll.Text = "Check &All"
        Me.cmdCheckAll.UseVisualStyleBackColor = True
        '
        'cmdCheckNone
        '
        Me.cmdCheckNone.Location = New System.Drawing.Point(172, 256)
        Me.cmdCheckNone.Name = "cmdCheckNone"
        Me.cmdCheckNone.Size = New System.Drawing.Size(96, 28)
        Me.cmdCheckNone.TabIndex = 2
        Me.cmdCheckNone.Text = "C&lear"
        Me.cmdCheckNone.UseVisualStyleBackColor = True
        '
        'chkIncludeOriginalRowNumbers
        '
        Me.chkIncludeOriginalRowNumbers.AutoSize = True
        Me.chkIncludeOriginalRowNumbers.Location = New System.Drawing.Point(17, 297)
        Me.chkIncludeOriginalRowNumbers.Name = "chkIncludeOriginalRowNumbers"
        Me.chkIncludeOriginalRowNumbers.Size = New System.Drawing.Size(191, 17)
        Me.chkIncludeOriginalRowNumbers.TabIndex = 3
        Me.chkIncludeOriginalRowNumbers.Text = "Include Original Row #'s In Output "
        Me.chkIncludeOriginalRowNumbers.UseVisualStyleBackColor = True
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(17, 326)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(208, 17)
        Me.chkAppendOutputToSheet.TabIndex = 4
        Me.chkAppendOutputToSheet.Text = "Append Output To Existing Worksheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        '
        'frmSortSheet
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(714, 381)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSortSheet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sort To New Sheet"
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
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Public WithEvents opt6SortD As System.Windows.Forms.RadioButton
    Public WithEvents opt6SortA As System.Windows.Forms.RadioButton
    Public WithEvents cmb6SortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Public WithEvents opt5SortD As System.Windows.Forms.RadioButton
    Public WithEvents opt5SortA As System.Windows.Forms.RadioButton
    Public WithEvents cmb5SortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Public WithEvents opt4SortD As System.Windows.Forms.RadioButton
    Public WithEvents opt4SortA As System.Windows.Forms.RadioButton
    Public WithEvents cmb4SortCol As System.Windows.Forms.ComboBox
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
    Friend WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeOriginalRowNumbers As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCheckNone As System.Windows.Forms.Button
    Friend WithEvents cmdCheckAll As System.Windows.Forms.Button
    Friend WithEvents lstColumns As System.Windows.Forms.CheckedListBox
End Class
