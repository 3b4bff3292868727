<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmStatus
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatus))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.pBar = New System.Windows.Forms.ProgressBar
        Me.lblStatus2 = New System.Windows.Forms.Label
        Me.lblStatus1 = New System.Windows.Forms.Label
        Me.lblElapsed = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.pBar)
        Me.GroupBox1.Controls.Add(Me.lblStatus2)
        Me.GroupBox1.Controls.Add(Me.lblStatus1)
        Me.GroupBox1.Controls.Add(Me.lblElapsed)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(612, 127)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'pBar
        '
        Me.pBar.Location = New System.Drawing.Point(17, 66)
        Me.pBar.Name = "pBar"
        Me.pBar.Size = New System.Drawing.Size(579, 28)
        Me.pBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pBar.TabIndex = 2
        Me.pBar.Value = 10
        '
        'lblStatus2
        '
        Me.lblStatus2.AutoEllipsis = True
        Me.lblStatus2.Location = New System.Drawing.Point(14, 43)
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.Size = New System.Drawing.Size(582, 15)
        Me.lblStatus2.TabIndex = 1
        Me.lblStatus2.Text = "lblStatus2"
        Me.lblStatus2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStatus1
        '
        Me.lblStatus1.AutoEllipsis = True
        Me.lblStatus1.Location = New System.Drawing.Point(14, 16)
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.Size = New System.Drawing.Size(582, 15)
        Me.lblStatus1.TabIndex = 0
        Me.lblStatus1.Text = "lblStatus1"
        Me.lblStatus1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblElapsed
        '
        Me.lblElapsed.Location = New System.Drawing.Point(14, 103)
        Me.lblElapsed.Name = "lblElapsed"
        Me.lblElapsed.Size = New System.Drawing.Size(582, 15)
        Me.lblElapsed.TabIndex = 3
        Me.lblElapsed.Text = "lblElapsed"
        Me.lblElapsed.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdCancel)
        Me.GroupBox2.Controls.Add(Me.cmdOK)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 138)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(610, 56)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(155, 17)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        Me.cmdCancel.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(257, 17)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(96, 28)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&Ok"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'frmStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 197)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStatus"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Processing..."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblStatus1 As System.Windows.Forms.Label
    Public WithEvents lblElapsed As System.Windows.Forms.Label
    Public WithEvents pBar As System.Windows.Forms.ProgressBar
    Public WithEvents lblStatus2 As System.Windows.Forms.Label
    Public WithEvents Timer1 As System.Windows.Forms.Timer

End Class
