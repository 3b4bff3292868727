<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplitSheetByDate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplitSheetByDate))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstColumns = New System.Windows.Forms.ListBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optWeek = New System.Windows.Forms.RadioButton()
        Me.optDOW = New System.Windows.Forms.RadioButton()
        Me.optDay = New System.Windows.Forms.RadioButton()
        Me.optMonth = New System.Windows.Forms.RadioButton()
        Me.optYear = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstColumns)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(290, 164)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Date Columns"
        '
        'lstColumns
        '
        Me.lstColumns.FormattingEnabled = True
        Me.lstColumns.Location = New System.Drawing.Point(16, 19)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(260, 134)
        Me.lstColumns.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(308, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 265)
        Me.GroupBoxButtons.TabIndex = 2
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 224)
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
        Me.GroupBox2.Controls.Add(Me.optWeek)
        Me.GroupBox2.Controls.Add(Me.optDOW)
        Me.GroupBox2.Controls.Add(Me.optDay)
        Me.GroupBox2.Controls.Add(Me.optMonth)
        Me.GroupBox2.Controls.Add(Me.optYear)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 178)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(290, 95)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Split By Date Options"
        '
        'optWeek
        '
        Me.optWeek.AutoSize = True
        Me.optWeek.Location = New System.Drawing.Point(160, 42)
        Me.optWeek.Name = "optWeek"
        Me.optWeek.Size = New System.Drawing.Size(69, 17)
        Me.optWeek.TabIndex = 3
        Me.optWeek.TabStop = True
        Me.optWeek.Text = "By Week"
        Me.optWeek.UseVisualStyleBackColor = True
        '
        'optDOW
        '
        Me.optDOW.AutoSize = True
        Me.optDOW.Location = New System.Drawing.Point(160, 19)
        Me.optDOW.Name = "optDOW"
        Me.optDOW.Size = New System.Drawing.Size(88, 17)
        Me.optDOW.TabIndex = 1
        Me.optDOW.TabStop = True
        Me.optDOW.Text = "Day of Week"
        Me.optDOW.UseVisualStyleBackColor = True
        '
        'optDay
        '
        Me.optDay.AutoSize = True
        Me.optDay.Location = New System.Drawing.Point(17, 65)
        Me.optDay.Name = "optDay"
        Me.optDay.Size = New System.Drawing.Size(59, 17)
        Me.optDay.TabIndex = 4
        Me.optDay.TabStop = True
        Me.optDay.Text = "By Day"
        Me.optDay.UseVisualStyleBackColor = True
        '
        'optMonth
        '
        Me.optMonth.AutoSize = True
        Me.optMonth.Location = New System.Drawing.Point(17, 42)
        Me.optMonth.Name = "optMonth"
        Me.optMonth.Size = New System.Drawing.Size(70, 17)
        Me.optMonth.TabIndex = 2
        Me.optMonth.TabStop = True
        Me.optMonth.Text = "By Month"
        Me.optMonth.UseVisualStyleBackColor = True
        '
        'optYear
        '
        Me.optYear.AutoSize = True
        Me.optYear.Location = New System.Drawing.Point(17, 19)
        Me.optYear.Name = "optYear"
        Me.optYear.Size = New System.Drawing.Size(62, 17)
        Me.optYear.TabIndex = 0
        Me.optYear.TabStop = True
        Me.optYear.Text = "By Year"
        Me.optYear.UseVisualStyleBackColor = True
        '
        'frmSplitSheetByDate
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(430, 284)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplitSheetByDate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Split Sheet By Date"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents lstColumns As System.Windows.Forms.ListBox
    Public WithEvents optWeek As System.Windows.Forms.RadioButton
    Public WithEvents optDOW As System.Windows.Forms.RadioButton
    Public WithEvents optDay As System.Windows.Forms.RadioButton
    Public WithEvents optMonth As System.Windows.Forms.RadioButton
    Public WithEvents optYear As System.Windows.Forms.RadioButton
End Class
