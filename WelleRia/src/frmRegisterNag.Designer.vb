<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegisterNag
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegisterNag))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdDone = New System.Windows.Forms.Button
        Me.cmdContact = New System.Windows.Forms.Button
        Me.cmdRegister = New System.Windows.Forms.Button
        Me.cmdLearnMore = New System.Windows.Forms.Button
        Me.cmdBuyNow = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdDone)
        Me.GroupBox2.Controls.Add(Me.cmdContact)
        Me.GroupBox2.Controls.Add(Me.cmdRegister)
        Me.GroupBox2.Controls.Add(Me.cmdLearnMore)
        Me.GroupBox2.Controls.Add(Me.cmdBuyNow)
        Me.GroupBox2.Location = New System.Drawing.Point(515, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(124, 495)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'cmdDone
        '
        Me.cmdDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdDone.Location = New System.Drawing.Point(15, 177)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 4
        Me.cmdDone.Text = "&Continue..."
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'cmdContact
        '
        Me.cmdContact.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdContact.Location = New System.Drawing.Point(15, 124)
        Me.cmdContact.Name = "cmdContact"
        Me.cmdContact.Size = New System.Drawing.Size(96, 28)
        Me.cmdContact.TabIndex = 3
        Me.cmdContact.Text = "Con&tact"
        Me.cmdContact.UseVisualStyleBackColor = True
        '
        'cmdRegister
        '
        Me.cmdRegister.Location = New System.Drawing.Point(15, 90)
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.Size = New System.Drawing.Size(96, 28)
        Me.cmdRegister.TabIndex = 2
        Me.cmdRegister.Text = "&Register"
        Me.cmdRegister.UseVisualStyleBackColor = True
        '
        'cmdLearnMore
        '
        Me.cmdLearnMore.Location = New System.Drawing.Point(15, 56)
        Me.cmdLearnMore.Name = "cmdLearnMore"
        Me.cmdLearnMore.Size = New System.Drawing.Size(96, 28)
        Me.cmdLearnMore.TabIndex = 1
        Me.cmdLearnMore.Text = "&Learn More"
        Me.cmdLearnMore.UseVisualStyleBackColor = True
        '
        'cmdBuyNow
        '
        Me.cmdBuyNow.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBuyNow.Location = New System.Drawing.Point(15, 22)
        Me.cmdBuyNow.Name = "cmdBuyNow"
        Me.cmdBuyNow.Size = New System.Drawing.Size(96, 28)
        Me.cmdBuyNow.TabIndex = 0
        Me.cmdBuyNow.Text = "&Buy Now"
        Me.cmdBuyNow.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Text1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(502, 495)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(13, 18)
        Me.Text1.Multiline = True
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Text1.Size = New System.Drawing.Size(477, 465)
        Me.Text1.TabIndex = 0
        '
        'frmRegisterNag
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdDone
        Me.ClientSize = New System.Drawing.Size(649, 515)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegisterNag"
        Me.Text = "Evaluation Version"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents cmdContact As System.Windows.Forms.Button
    Friend WithEvents cmdRegister As System.Windows.Forms.Button
    Friend WithEvents cmdLearnMore As System.Windows.Forms.Button
    Friend WithEvents cmdBuyNow As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox

End Class
