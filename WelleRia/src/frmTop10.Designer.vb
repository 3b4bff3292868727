<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTop10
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTop10))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox
        Me.txtTop10 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.optBottom = New System.Windows.Forms.RadioButton
        Me.optTop = New System.Windows.Forms.RadioButton
        Me.cmbTSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdSettings = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optSSortD = New System.Windows.Forms.RadioButton
        Me.optSSortA = New System.Windows.Forms.RadioButton
        Me.cmbSSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.optPSortD = New System.Windows.Forms.RadioButton
        Me.optPSortA = New System.Windows.Forms.RadioButton
        Me.cmbPSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkAppendOutputToSheet)
        Me.GroupBox1.Controls.Add(Me.txtTop10)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.optBottom)
        Me.GroupBox1.Controls.Add(Me.optTop)
        Me.GroupBox1.Controls.Add(Me.cmbTSortCol)
        Me.GroupBox1.Location = New System.Drawing.Point(300, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(285, 162)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Item"
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(16, 132)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(208, 17)
        Me.chkAppendOutputToSheet.TabIndex = 5
        Me.chkAppendOutputToSheet.Text = "Append Output To Existing Worksheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        '
        'txtTop10
        '
        Me.txtTop10.Location = New System.Drawing.Point(241, 24)
        Me.txtTop10.Name = "txtTop10"
        Me.txtTop10.Size = New System.Drawing.Size(34, 20)
        Me.txtTop10.TabIndex = 2
        Me.txtTop10.Text = "10"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(178, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "# of Items:"
        '
        'optBottom
        '
        Me.optBottom.AutoSize = True
        Me.optBottom.Location = New System.Drawing.Point(16, 87)
        Me.optBottom.Name = "optBottom"
        Me.optBottom.Size = New System.Drawing.Size(86, 17)
        Me.optBottom.TabIndex = 4
        Me.optBottom.Text = "&Bottom Items"
        Me.optBottom.UseVisualStyleBackColor = True
        '
        'optTop
        '
        Me.optTop.AutoSize = True
        Me.optTop.Checked = True
        Me.optTop.Location = New System.Drawing.Point(16, 59)
        Me.optTop.Name = "optTop"
        Me.optTop.Size = New System.Drawing.Size(72, 17)
        Me.optTop.TabIndex = 3
        Me.optTop.TabStop = True
        Me.optTop.Text = "&Top Items"
        Me.optTop.UseVisualStyleBackColor = True
        '
        'cmbTSortCol
        '
        Me.cmbTSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTSortCol.FormattingEnabled = True
        Me.cmbTSortCol.Location = New System.Drawing.Point(16, 23)
        Me.cmbTSortCol.Name = "cmbTSortCol"
        Me.cmbTSortCol.Size = New System.Drawing.Size(146, 21)
        Me.cmbTSortCol.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 12)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 162)
        Me.GroupBoxButtons.TabIndex = 2
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(9, 121)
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
        Me.Frame3.Controls.Add(Me.GroupBox2)
        Me.Frame3.Controls.Add(Me.GroupBox7)
        Me.Frame3.Location = New System.Drawing.Point(12, 12)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(282, 162)
        Me.Frame3.TabIndex = 0
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Groups"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optSSortD)
        Me.GroupBox2.Controls.Add(Me.optSSortA)
        Me.GroupBox2.Controls.Add(Me.cmbSSortCol)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 87)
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
        'frmTop10
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(713, 186)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTop10"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Top/Bottom Items By Group"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Public WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Public WithEvents txtTop10 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents optBottom As System.Windows.Forms.RadioButton
    Public WithEvents optTop As System.Windows.Forms.RadioButton
    Public WithEvents cmbTSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents optSSortD As System.Windows.Forms.RadioButton
    Public WithEvents optSSortA As System.Windows.Forms.RadioButton
    Public WithEvents cmbSSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents optPSortD As System.Windows.Forms.RadioButton
    Public WithEvents optPSortA As System.Windows.Forms.RadioButton
    Public WithEvents cmbPSortCol As System.Windows.Forms.ComboBox
End Class
