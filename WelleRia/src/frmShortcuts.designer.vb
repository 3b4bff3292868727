<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShortcuts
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
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShortcuts))
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.TreeView1 = New System.Windows.Forms.TreeView()
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.chkAutoShrink = New System.Windows.Forms.CheckBox()
    Me.chkAlwaysOnTop = New System.Windows.Forms.CheckBox()
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.TreeView1)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 4)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(329, 332)
    Me.GroupBox1.TabIndex = 0
    Me.GroupBox1.TabStop = False
    '
    'TreeView1
    '
    Me.TreeView1.LineColor = System.Drawing.Color.Maroon
    Me.TreeView1.Location = New System.Drawing.Point(10, 16)
    Me.TreeView1.Name = "TreeView1"
    Me.TreeView1.Size = New System.Drawing.Size(308, 306)
    Me.TreeView1.TabIndex = 0
    '
    'ImageList1
    '
    Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
    Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.chkAutoShrink)
    Me.GroupBox2.Controls.Add(Me.chkAlwaysOnTop)
    Me.GroupBox2.Location = New System.Drawing.Point(12, 344)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(328, 70)
    Me.GroupBox2.TabIndex = 1
    Me.GroupBox2.TabStop = False
    '
    'chkAutoShrink
    '
    Me.chkAutoShrink.AutoSize = True
    Me.chkAutoShrink.Location = New System.Drawing.Point(10, 19)
    Me.chkAutoShrink.Name = "chkAutoShrink"
    Me.chkAutoShrink.Size = New System.Drawing.Size(105, 17)
    Me.chkAutoShrink.TabIndex = 1
    Me.chkAutoShrink.Text = "Minimize On Use"
    Me.chkAutoShrink.UseVisualStyleBackColor = True
    '
    'chkAlwaysOnTop
    '
    Me.chkAlwaysOnTop.AutoSize = True
    Me.chkAlwaysOnTop.Location = New System.Drawing.Point(10, 42)
    Me.chkAlwaysOnTop.Name = "chkAlwaysOnTop"
    Me.chkAlwaysOnTop.Size = New System.Drawing.Size(98, 17)
    Me.chkAlwaysOnTop.TabIndex = 0
    Me.chkAlwaysOnTop.Text = "&Always On Top"
    Me.chkAlwaysOnTop.UseVisualStyleBackColor = True
    '
    'frmShortcuts
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(351, 421)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmShortcuts"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Shortcuts"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.ResumeLayout(False)

End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutoShrink As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlwaysOnTop As System.Windows.Forms.CheckBox
End Class
