<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQBMatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQBMatch))
        Me.lblPSheet = New System.Windows.Forms.Label()
        Me.lblSSheet = New System.Windows.Forms.Label()
        Me.lstSheet1Columns = New System.Windows.Forms.ListBox()
        Me.lstSheet2Columns = New System.Windows.Forms.ListBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.lstPairs = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optExact = New System.Windows.Forms.RadioButton()
        Me.optJW = New System.Windows.Forms.RadioButton()
        Me.optLD = New System.Windows.Forms.RadioButton()
        Me.txtMaxDifference = New System.Windows.Forms.TextBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPSheet
        '
        Me.lblPSheet.AutoSize = True
        Me.lblPSheet.Location = New System.Drawing.Point(12, 12)
        Me.lblPSheet.Name = "lblPSheet"
        Me.lblPSheet.Size = New System.Drawing.Size(44, 13)
        Me.lblPSheet.TabIndex = 0
        Me.lblPSheet.Text = "Sheet1:"
        '
        'lblSSheet
        '
        Me.lblSSheet.AutoSize = True
        Me.lblSSheet.Location = New System.Drawing.Point(200, 12)
        Me.lblSSheet.Name = "lblSSheet"
        Me.lblSSheet.Size = New System.Drawing.Size(44, 13)
        Me.lblSSheet.TabIndex = 1
        Me.lblSSheet.Text = "Sheet2:"
        '
        'lstSheet1Columns
        '
        Me.lstSheet1Columns.FormattingEnabled = True
        Me.lstSheet1Columns.Location = New System.Drawing.Point(12, 30)
        Me.lstSheet1Columns.Name = "lstSheet1Columns"
        Me.lstSheet1Columns.Size = New System.Drawing.Size(180, 160)
        Me.lstSheet1Columns.TabIndex = 2
        '
        'lstSheet2Columns
        '
        Me.lstSheet2Columns.FormattingEnabled = True
        Me.lstSheet2Columns.Location = New System.Drawing.Point(200, 30)
        Me.lstSheet2Columns.Name = "lstSheet2Columns"
        Me.lstSheet2Columns.Size = New System.Drawing.Size(180, 160)
        Me.lstSheet2Columns.TabIndex = 3
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(12, 196)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(96, 28)
        Me.cmdAdd.TabIndex = 4
        Me.cmdAdd.Text = "&Add Pair"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(114, 196)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(96, 28)
        Me.cmdClear.TabIndex = 5
        Me.cmdClear.Text = "C&lear Pairs"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'lstPairs
        '
        Me.lstPairs.FormattingEnabled = True
        Me.lstPairs.Location = New System.Drawing.Point(12, 230)
        Me.lstPairs.Name = "lstPairs"
        Me.lstPairs.Size = New System.Drawing.Size(368, 82)
        Me.lstPairs.TabIndex = 6
        Me.lstPairs.Tag = "vbaPopulate"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optExact)
        Me.GroupBox1.Controls.Add(Me.optJW)
        Me.GroupBox1.Controls.Add(Me.optLD)
        Me.GroupBox1.Controls.Add(Me.txtMaxDifference)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 318)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(368, 96)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Match"
        '
        'optExact
        '
        Me.optExact.AutoSize = True
        Me.optExact.Checked = True
        Me.optExact.Location = New System.Drawing.Point(12, 20)
        Me.optExact.Name = "optExact"
        Me.optExact.Size = New System.Drawing.Size(52, 17)
        Me.optExact.TabIndex = 0
        Me.optExact.TabStop = True
        Me.optExact.Text = "&Exact"
        Me.optExact.UseVisualStyleBackColor = True
        '
        'optJW
        '
        Me.optJW.AutoSize = True
        Me.optJW.Location = New System.Drawing.Point(12, 43)
        Me.optJW.Name = "optJW"
        Me.optJW.Size = New System.Drawing.Size(220, 17)
        Me.optJW.TabIndex = 1
        Me.optJW.Text = "Fuzzy: Same &Beginning (Jaro-Winkler)"
        Me.optJW.UseVisualStyleBackColor = True
        '
        'optLD
        '
        Me.optLD.AutoSize = True
        Me.optLD.Location = New System.Drawing.Point(12, 66)
        Me.optLD.Name = "optLD"
        Me.optLD.Size = New System.Drawing.Size(230, 17)
        Me.optLD.TabIndex = 2
        Me.optLD.Text = "Fuzzy: &Levenshtein, Maximum Difference"
        Me.optLD.UseVisualStyleBackColor = True
        '
        'txtMaxDifference
        '
        Me.txtMaxDifference.Location = New System.Drawing.Point(260, 65)
        Me.txtMaxDifference.Name = "txtMaxDifference"
        Me.txtMaxDifference.Size = New System.Drawing.Size(40, 20)
        Me.txtMaxDifference.TabIndex = 3
        Me.txtMaxDifference.Text = "2"
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(390, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 406)
        Me.GroupBoxButtons.TabIndex = 8
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 367)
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
        'frmQBMatch
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(511, 424)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lstPairs)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.lstSheet2Columns)
        Me.Controls.Add(Me.lstSheet1Columns)
        Me.Controls.Add(Me.lblSSheet)
        Me.Controls.Add(Me.lblPSheet)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmQBMatch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Match Sheets"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents lblPSheet As System.Windows.Forms.Label
    Friend WithEvents lblSSheet As System.Windows.Forms.Label
    Public WithEvents lstSheet1Columns As System.Windows.Forms.ListBox
    Public WithEvents lstSheet2Columns As System.Windows.Forms.ListBox
    Public WithEvents lstPairs As System.Windows.Forms.ListBox
    Public WithEvents optExact As System.Windows.Forms.RadioButton
    Public WithEvents optJW As System.Windows.Forms.RadioButton
    Public WithEvents optLD As System.Windows.Forms.RadioButton
    Public WithEvents txtMaxDifference As System.Windows.Forms.TextBox
End Class
