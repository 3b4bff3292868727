<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStats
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStats))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtOutliers = New System.Windows.Forms.TextBox()
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox()
        Me.chkAddOutliers = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkOutliers = New System.Windows.Forms.CheckBox()
        Me.chkColumnwise = New System.Windows.Forms.CheckBox()
        Me.cmdCheckNone = New System.Windows.Forms.Button()
        Me.cmdCheckAll = New System.Windows.Forms.Button()
        Me.lstColumns = New System.Windows.Forms.CheckedListBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdStatsFields = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtOutliers)
        Me.GroupBox1.Controls.Add(Me.chkAppendOutputToSheet)
        Me.GroupBox1.Controls.Add(Me.chkAddOutliers)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.chkOutliers)
        Me.GroupBox1.Controls.Add(Me.chkColumnwise)
        Me.GroupBox1.Controls.Add(Me.cmdCheckNone)
        Me.GroupBox1.Controls.Add(Me.cmdCheckAll)
        Me.GroupBox1.Controls.Add(Me.lstColumns)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(357, 382)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Column(s) To Analyze"
        '
        'txtOutliers
        '
        Me.txtOutliers.Enabled = False
        Me.txtOutliers.Location = New System.Drawing.Point(244, 306)
        Me.txtOutliers.Name = "txtOutliers"
        Me.txtOutliers.Size = New System.Drawing.Size(69, 20)
        Me.txtOutliers.TabIndex = 6
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(14, 353)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(208, 17)
        Me.chkAppendOutputToSheet.TabIndex = 8
        Me.chkAppendOutputToSheet.Text = "Append Output To Existing Worksheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        '
        'chkAddOutliers
        '
        Me.chkAddOutliers.AutoSize = True
        Me.chkAddOutliers.Location = New System.Drawing.Point(14, 330)
        Me.chkAddOutliers.Name = "chkAddOutliers"
        Me.chkAddOutliers.Size = New System.Drawing.Size(227, 17)
        Me.chkAddOutliers.TabIndex = 7
        Me.chkAddOutliers.Text = "Add Outlier Column (# std devs from mean)"
        Me.chkAddOutliers.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(38, 309)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(173, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "# of standard deviations from mean"
        '
        'chkOutliers
        '
        Me.chkOutliers.AutoSize = True
        Me.chkOutliers.Location = New System.Drawing.Point(14, 289)
        Me.chkOutliers.Name = "chkOutliers"
        Me.chkOutliers.Size = New System.Drawing.Size(83, 17)
        Me.chkOutliers.TabIndex = 4
        Me.chkOutliers.Text = "Tag Outliers"
        Me.chkOutliers.UseVisualStyleBackColor = True
        '
        'chkColumnwise
        '
        Me.chkColumnwise.AutoSize = True
        Me.chkColumnwise.Checked = True
        Me.chkColumnwise.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkColumnwise.Location = New System.Drawing.Point(14, 266)
        Me.chkColumnwise.Name = "chkColumnwise"
        Me.chkColumnwise.Size = New System.Drawing.Size(164, 17)
        Me.chkColumnwise.TabIndex = 3
        Me.chkColumnwise.Text = "Display Statistics Columnwise"
        Me.chkColumnwise.UseVisualStyleBackColor = True
        '
        'cmdCheckNone
        '
        Me.cmdCheckNone.Location = New System.Drawing.Point(244, 228)
        Me.cmdCheckNone.Name = "cmdCheckNone"
        Me.cmdCheckNone.Size = New System.Drawing.Size(96, 28)
        Me.cmdCheckNone.TabIndex = 2
        Me.cmdCheckNone.Text = "C&lear"
        Me.cmdCheckNone.UseVisualStyleBackColor = True
        '
        'cmdCheckAll
        '
        Me.cmdCheckAll.Location = New System.Drawing.Point(14, 228)
        Me.cmdCheckAll.Name = "cmdCheckAll"
        Me.cmdCheckAll.Size = New System.Drawing.Size(96, 28)
        Me.cmdCheckAll.TabIndex = 1
        Me.cmdCheckAll.Text = "Check &All"
        Me.cmdCheckAll.UseVisualStyleBackColor = True
        '
        'lstColumns
        '
        Me.lstColumns.CheckOnClick = True
        Me.lstColumns.FormattingEnabled = True
        Me.lstColumns.Location = New System.Drawing.Point(14, 19)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(326, 199)
        Me.lstColumns.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdStatsFields)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(375, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 382)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdStatsFields
        '
        Me.cmdStatsFields.Location = New System.Drawing.Point(8, 53)
        Me.cmdStatsFields.Name = "cmdStatsFields"
        Me.cmdStatsFields.Size = New System.Drawing.Size(96, 28)
        Me.cmdStatsFields.TabIndex = 1
        Me.cmdStatsFields.Text = "&Select Fields"
        Me.cmdStatsFields.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 344)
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
        'frmStats
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(497, 400)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStats"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Column Statistics"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents cmdCheckNone As System.Windows.Forms.Button
    Friend WithEvents cmdCheckAll As System.Windows.Forms.Button
    Friend WithEvents cmdStatsFields As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lstColumns As System.Windows.Forms.CheckedListBox
    Public WithEvents chkOutliers As System.Windows.Forms.CheckBox
    Public WithEvents chkColumnwise As System.Windows.Forms.CheckBox
    Public WithEvents txtOutliers As System.Windows.Forms.TextBox
    Public WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Public WithEvents chkAddOutliers As System.Windows.Forms.CheckBox
End Class
