<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBenfordStrata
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBenfordStrata))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtB6High = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtB6Low = New System.Windows.Forms.TextBox
        Me.txtB5High = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtB5Low = New System.Windows.Forms.TextBox
        Me.txtB4High = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtB4Low = New System.Windows.Forms.TextBox
        Me.txtB3High = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtB3Low = New System.Windows.Forms.TextBox
        Me.txtB2High = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtB2Low = New System.Windows.Forms.TextBox
        Me.txtB1High = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtB1Low = New System.Windows.Forms.TextBox
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtB6High)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtB6Low)
        Me.GroupBox1.Controls.Add(Me.txtB5High)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtB5Low)
        Me.GroupBox1.Controls.Add(Me.txtB4High)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtB4Low)
        Me.GroupBox1.Controls.Add(Me.txtB3High)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtB3Low)
        Me.GroupBox1.Controls.Add(Me.txtB2High)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtB2Low)
        Me.GroupBox1.Controls.Add(Me.txtB1High)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtB1Low)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(274, 183)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Enter band values in ascending order"
        '
        'txtB6High
        '
        Me.txtB6High.Location = New System.Drawing.Point(151, 149)
        Me.txtB6High.Name = "txtB6High"
        Me.txtB6High.Size = New System.Drawing.Size(114, 20)
        Me.txtB6High.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(126, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(19, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "<="
        '
        'txtB6Low
        '
        Me.txtB6Low.Location = New System.Drawing.Point(6, 149)
        Me.txtB6Low.Name = "txtB6Low"
        Me.txtB6Low.Size = New System.Drawing.Size(114, 20)
        Me.txtB6Low.TabIndex = 15
        '
        'txtB5High
        '
        Me.txtB5High.Location = New System.Drawing.Point(151, 123)
        Me.txtB5High.Name = "txtB5High"
        Me.txtB5High.Size = New System.Drawing.Size(114, 20)
        Me.txtB5High.TabIndex = 14
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(126, 126)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "<="
        '
        'txtB5Low
        '
        Me.txtB5Low.Location = New System.Drawing.Point(6, 123)
        Me.txtB5Low.Name = "txtB5Low"
        Me.txtB5Low.Size = New System.Drawing.Size(114, 20)
        Me.txtB5Low.TabIndex = 12
        '
        'txtB4High
        '
        Me.txtB4High.Location = New System.Drawing.Point(151, 97)
        Me.txtB4High.Name = "txtB4High"
        Me.txtB4High.Size = New System.Drawing.Size(114, 20)
        Me.txtB4High.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(126, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(19, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "<="
        '
        'txtB4Low
        '
        Me.txtB4Low.Location = New System.Drawing.Point(6, 97)
        Me.txtB4Low.Name = "txtB4Low"
        Me.txtB4Low.Size = New System.Drawing.Size(114, 20)
        Me.txtB4Low.TabIndex = 9
        '
        'txtB3High
        '
        Me.txtB3High.Location = New System.Drawing.Point(151, 71)
        Me.txtB3High.Name = "txtB3High"
        Me.txtB3High.Size = New System.Drawing.Size(114, 20)
        Me.txtB3High.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(126, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(19, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "<="
        '
        'txtB3Low
        '
        Me.txtB3Low.Location = New System.Drawing.Point(6, 71)
        Me.txtB3Low.Name = "txtB3Low"
        Me.txtB3Low.Size = New System.Drawing.Size(114, 20)
        Me.txtB3Low.TabIndex = 6
        '
        'txtB2High
        '
        Me.txtB2High.Location = New System.Drawing.Point(151, 45)
        Me.txtB2High.Name = "txtB2High"
        Me.txtB2High.Size = New System.Drawing.Size(114, 20)
        Me.txtB2High.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(126, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(19, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "<="
        '
        'txtB2Low
        '
        Me.txtB2Low.Location = New System.Drawing.Point(6, 45)
        Me.txtB2Low.Name = "txtB2Low"
        Me.txtB2Low.Size = New System.Drawing.Size(114, 20)
        Me.txtB2Low.TabIndex = 3
        '
        'txtB1High
        '
        Me.txtB1High.Location = New System.Drawing.Point(151, 19)
        Me.txtB1High.Name = "txtB1High"
        Me.txtB1High.Size = New System.Drawing.Size(114, 20)
        Me.txtB1High.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(126, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(19, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "<="
        '
        'txtB1Low
        '
        Me.txtB1Low.Location = New System.Drawing.Point(6, 19)
        Me.txtB1Low.Name = "txtB1Low"
        Me.txtB1Low.Size = New System.Drawing.Size(114, 20)
        Me.txtB1Low.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(292, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 183)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(8, 87)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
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
        'frmBenfordStrata
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(416, 202)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBenfordStrata"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Enter Bands (Strata)"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtB6High As System.Windows.Forms.TextBox
    Public WithEvents txtB6Low As System.Windows.Forms.TextBox
    Public WithEvents txtB5High As System.Windows.Forms.TextBox
    Public WithEvents txtB5Low As System.Windows.Forms.TextBox
    Public WithEvents txtB4High As System.Windows.Forms.TextBox
    Public WithEvents txtB4Low As System.Windows.Forms.TextBox
    Public WithEvents txtB3High As System.Windows.Forms.TextBox
    Public WithEvents txtB3Low As System.Windows.Forms.TextBox
    Public WithEvents txtB2High As System.Windows.Forms.TextBox
    Public WithEvents txtB2Low As System.Windows.Forms.TextBox
    Public WithEvents txtB1High As System.Windows.Forms.TextBox
    Public WithEvents txtB1Low As System.Windows.Forms.TextBox
End Class
