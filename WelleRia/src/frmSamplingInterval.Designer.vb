<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSamplingInterval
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSamplingInterval))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbRisks = New System.Windows.Forms.ComboBox()
        Me.txtBP = New System.Windows.Forms.TextBox()
        Me.txtSampleSize = New System.Windows.Forms.TextBox()
        Me.txtSamplingInterval = New System.Windows.Forms.TextBox()
        Me.txtReliability = New System.Windows.Forms.TextBox()
        Me.txtExpansion = New System.Windows.Forms.TextBox()
        Me.txtExpected = New System.Windows.Forms.TextBox()
        Me.txtMateriality = New System.Windows.Forms.TextBox()
        Me.txtPopulation = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdToSheet = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbRisks)
        Me.GroupBox1.Controls.Add(Me.txtBP)
        Me.GroupBox1.Controls.Add(Me.txtSampleSize)
        Me.GroupBox1.Controls.Add(Me.txtSamplingInterval)
        Me.GroupBox1.Controls.Add(Me.txtReliability)
        Me.GroupBox1.Controls.Add(Me.txtExpansion)
        Me.GroupBox1.Controls.Add(Me.txtExpected)
        Me.GroupBox1.Controls.Add(Me.txtMateriality)
        Me.GroupBox1.Controls.Add(Me.txtPopulation)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(480, 267)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cmbRisks
        '
        Me.cmbRisks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRisks.FormattingEnabled = True
        Me.cmbRisks.Location = New System.Drawing.Point(317, 97)
        Me.cmbRisks.Name = "cmbRisks"
        Me.cmbRisks.Size = New System.Drawing.Size(145, 21)
        Me.cmbRisks.TabIndex = 7
        '
        'txtBP
        '
        Me.txtBP.Location = New System.Drawing.Point(317, 228)
        Me.txtBP.Name = "txtBP"
        Me.txtBP.Size = New System.Drawing.Size(145, 20)
        Me.txtBP.TabIndex = 17
        '
        'txtSampleSize
        '
        Me.txtSampleSize.Location = New System.Drawing.Point(317, 202)
        Me.txtSampleSize.Name = "txtSampleSize"
        Me.txtSampleSize.Size = New System.Drawing.Size(145, 20)
        Me.txtSampleSize.TabIndex = 15
        '
        'txtSamplingInterval
        '
        Me.txtSamplingInterval.Location = New System.Drawing.Point(317, 176)
        Me.txtSamplingInterval.Name = "txtSamplingInterval"
        Me.txtSamplingInterval.Size = New System.Drawing.Size(145, 20)
        Me.txtSamplingInterval.TabIndex = 13
        '
        'txtReliability
        '
        Me.txtReliability.Location = New System.Drawing.Point(317, 150)
        Me.txtReliability.Name = "txtReliability"
        Me.txtReliability.Size = New System.Drawing.Size(145, 20)
        Me.txtReliability.TabIndex = 11
        '
        'txtExpansion
        '
        Me.txtExpansion.Location = New System.Drawing.Point(317, 124)
        Me.txtExpansion.Name = "txtExpansion"
        Me.txtExpansion.Size = New System.Drawing.Size(145, 20)
        Me.txtExpansion.TabIndex = 9
        '
        'txtExpected
        '
        Me.txtExpected.Location = New System.Drawing.Point(317, 72)
        Me.txtExpected.Name = "txtExpected"
        Me.txtExpected.Size = New System.Drawing.Size(145, 20)
        Me.txtExpected.TabIndex = 5
        '
        'txtMateriality
        '
        Me.txtMateriality.Location = New System.Drawing.Point(317, 46)
        Me.txtMateriality.Name = "txtMateriality"
        Me.txtMateriality.Size = New System.Drawing.Size(145, 20)
        Me.txtMateriality.TabIndex = 3
        '
        'txtPopulation
        '
        Me.txtPopulation.Location = New System.Drawing.Point(317, 20)
        Me.txtPopulation.Name = "txtPopulation"
        Me.txtPopulation.Size = New System.Drawing.Size(145, 20)
        Me.txtPopulation.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 231)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(82, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Basic Precision:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(18, 205)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(129, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Approximate Sample Size:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 179)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(138, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Resulting Sampling Interval:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 153)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Reliability Factor:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 127)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Expansion Factor:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(206, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Risk Of Incorrect Acceptance (Beta Risk):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Expected Misstatement:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(175, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Tolerable Misstatement (Materiality):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Population Value:"
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdToSheet)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(498, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 267)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdToSheet
        '
        Me.cmdToSheet.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdToSheet.Enabled = False
        Me.cmdToSheet.Location = New System.Drawing.Point(9, 53)
        Me.cmdToSheet.Name = "cmdToSheet"
        Me.cmdToSheet.Size = New System.Drawing.Size(96, 28)
        Me.cmdToSheet.TabIndex = 1
        Me.cmdToSheet.Text = "&To Sheet"
        Me.cmdToSheet.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(9, 87)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Finished"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(9, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Calculate"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'frmSamplingInterval
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(622, 285)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSamplingInterval"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Calculate Sampling Interval"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdToSheet As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Public WithEvents cmbRisks As System.Windows.Forms.ComboBox
    Public WithEvents txtBP As System.Windows.Forms.TextBox
    Public WithEvents txtSampleSize As System.Windows.Forms.TextBox
    Public WithEvents txtSamplingInterval As System.Windows.Forms.TextBox
    Public WithEvents txtReliability As System.Windows.Forms.TextBox
    Public WithEvents txtExpansion As System.Windows.Forms.TextBox
    Public WithEvents txtExpected As System.Windows.Forms.TextBox
    Public WithEvents txtMateriality As System.Windows.Forms.TextBox
    Public WithEvents txtPopulation As System.Windows.Forms.TextBox
End Class
