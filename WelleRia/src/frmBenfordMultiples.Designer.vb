<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBenfordMultiples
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
	Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBenfordMultiples))
	Me.GroupBox1 = New System.Windows.Forms.GroupBox
	Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
	Me.cmdHelp = New System.Windows.Forms.Button
	Me.cmdCancel = New System.Windows.Forms.Button
	Me.cmdDone = New System.Windows.Forms.Button
	Me.txtN12 = New System.Windows.Forms.TextBox
	Me.txtN11 = New System.Windows.Forms.TextBox
	Me.txtN10 = New System.Windows.Forms.TextBox
	Me.txtN9 = New System.Windows.Forms.TextBox
	Me.txtN8 = New System.Windows.Forms.TextBox
	Me.txtN7 = New System.Windows.Forms.TextBox
	Me.txtN6 = New System.Windows.Forms.TextBox
	Me.TxtN5 = New System.Windows.Forms.TextBox
	Me.TxtN4 = New System.Windows.Forms.TextBox
	Me.TxtN3 = New System.Windows.Forms.TextBox
	Me.TxtN2 = New System.Windows.Forms.TextBox
	Me.TxtN1 = New System.Windows.Forms.TextBox
	Me.GroupBox1.SuspendLayout()
	Me.GroupBoxButtons.SuspendLayout()
	Me.SuspendLayout()
	'
	'GroupBox1
	'
	Me.GroupBox1.Controls.Add(Me.txtN12)
	Me.GroupBox1.Controls.Add(Me.txtN11)
	Me.GroupBox1.Controls.Add(Me.txtN10)
	Me.GroupBox1.Controls.Add(Me.txtN9)
	Me.GroupBox1.Controls.Add(Me.txtN8)
	Me.GroupBox1.Controls.Add(Me.txtN7)
	Me.GroupBox1.Controls.Add(Me.txtN6)
	Me.GroupBox1.Controls.Add(Me.TxtN5)
	Me.GroupBox1.Controls.Add(Me.TxtN4)
	Me.GroupBox1.Controls.Add(Me.TxtN3)
	Me.GroupBox1.Controls.Add(Me.TxtN2)
	Me.GroupBox1.Controls.Add(Me.TxtN1)
	Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
	Me.GroupBox1.Name = "GroupBox1"
	Me.GroupBox1.Size = New System.Drawing.Size(371, 126)
	Me.GroupBox1.TabIndex = 0
	Me.GroupBox1.TabStop = False
	Me.GroupBox1.Text = "Search for Numbers That Are Multiples Of The Following Numbers:"
	'
	'GroupBoxButtons
	'
	Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
	Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
	Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
	Me.GroupBoxButtons.Location = New System.Drawing.Point(389, 8)
	Me.GroupBoxButtons.Name = "GroupBoxButtons"
	Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 126)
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
	'txtN12
	'
	Me.txtN12.Location = New System.Drawing.Point(254, 84)
	Me.txtN12.Name = "txtN12"
	Me.txtN12.Size = New System.Drawing.Size(40, 20)
	Me.txtN12.TabIndex = 11
	'
	'txtN11
	'
	Me.txtN11.Location = New System.Drawing.Point(192, 84)
	Me.txtN11.Name = "txtN11"
	Me.txtN11.Size = New System.Drawing.Size(40, 20)
	Me.txtN11.TabIndex = 10
	'
	'txtN10
	'
	Me.txtN10.Location = New System.Drawing.Point(131, 84)
	Me.txtN10.Name = "txtN10"
	Me.txtN10.Size = New System.Drawing.Size(40, 20)
	Me.txtN10.TabIndex = 9
	'
	'txtN9
	'
	Me.txtN9.Location = New System.Drawing.Point(69, 84)
	Me.txtN9.Name = "txtN9"
	Me.txtN9.Size = New System.Drawing.Size(40, 20)
	Me.txtN9.TabIndex = 8
	'
	'txtN8
	'
	Me.txtN8.Location = New System.Drawing.Point(254, 58)
	Me.txtN8.Name = "txtN8"
	Me.txtN8.Size = New System.Drawing.Size(40, 20)
	Me.txtN8.TabIndex = 7
	'
	'txtN7
	'
	Me.txtN7.Location = New System.Drawing.Point(192, 58)
	Me.txtN7.Name = "txtN7"
	Me.txtN7.Size = New System.Drawing.Size(40, 20)
	Me.txtN7.TabIndex = 6
	'
	'txtN6
	'
	Me.txtN6.Location = New System.Drawing.Point(131, 58)
	Me.txtN6.Name = "txtN6"
	Me.txtN6.Size = New System.Drawing.Size(40, 20)
	Me.txtN6.TabIndex = 5
	'
	'TxtN5
	'
	Me.TxtN5.Location = New System.Drawing.Point(69, 58)
	Me.TxtN5.Name = "TxtN5"
	Me.TxtN5.Size = New System.Drawing.Size(40, 20)
	Me.TxtN5.TabIndex = 4
	'
	'TxtN4
	'
	Me.TxtN4.Location = New System.Drawing.Point(254, 32)
	Me.TxtN4.Name = "TxtN4"
	Me.TxtN4.Size = New System.Drawing.Size(40, 20)
	Me.TxtN4.TabIndex = 3
	'
	'TxtN3
	'
	Me.TxtN3.Location = New System.Drawing.Point(192, 32)
	Me.TxtN3.Name = "TxtN3"
	Me.TxtN3.Size = New System.Drawing.Size(40, 20)
	Me.TxtN3.TabIndex = 2
	'
	'TxtN2
	'
	Me.TxtN2.Location = New System.Drawing.Point(131, 32)
	Me.TxtN2.Name = "TxtN2"
	Me.TxtN2.Size = New System.Drawing.Size(40, 20)
	Me.TxtN2.TabIndex = 1
	'
	'TxtN1
	'
	Me.TxtN1.Location = New System.Drawing.Point(69, 32)
	Me.TxtN1.Name = "TxtN1"
	Me.TxtN1.Size = New System.Drawing.Size(40, 20)
	Me.TxtN1.TabIndex = 0
	'
	'frmBenfordMultiples
	'
	Me.AcceptButton = Me.cmdDone
	Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
	Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
	Me.CancelButton = Me.cmdCancel
	Me.ClientSize = New System.Drawing.Size(512, 143)
	Me.Controls.Add(Me.GroupBoxButtons)
	Me.Controls.Add(Me.GroupBox1)
	Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
	Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
	Me.MaximizeBox = False
	Me.MinimizeBox = False
	Me.Name = "frmBenfordMultiples"
	Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
	Me.Text = "Enter Multiples For Round Number Test"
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
Friend WithEvents txtN12 As System.Windows.Forms.TextBox
Friend WithEvents txtN11 As System.Windows.Forms.TextBox
Friend WithEvents txtN10 As System.Windows.Forms.TextBox
Friend WithEvents txtN9 As System.Windows.Forms.TextBox
Friend WithEvents txtN8 As System.Windows.Forms.TextBox
Friend WithEvents txtN7 As System.Windows.Forms.TextBox
Friend WithEvents txtN6 As System.Windows.Forms.TextBox
Friend WithEvents TxtN5 As System.Windows.Forms.TextBox
Friend WithEvents TxtN4 As System.Windows.Forms.TextBox
Friend WithEvents TxtN3 As System.Windows.Forms.TextBox
Friend WithEvents TxtN2 As System.Windows.Forms.TextBox
Friend WithEvents TxtN1 As System.Windows.Forms.TextBox
End Class
