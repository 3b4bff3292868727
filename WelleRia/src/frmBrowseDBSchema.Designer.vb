<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBrowseDBSchema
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBrowseDBSchema))
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdToExcel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.tabSchema = New System.Windows.Forms.TabControl()
        Me.GroupBoxSchema = New System.Windows.Forms.GroupBox()
        Me.cmdCopyToClipboard = New System.Windows.Forms.Button()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBoxSchema.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdCopyToClipboard)
        Me.GroupBoxButtons.Controls.Add(Me.cmdToExcel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 422)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdToExcel
        '
        Me.cmdToExcel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdToExcel.Location = New System.Drawing.Point(8, 53)
        Me.cmdToExcel.Name = "cmdToExcel"
        Me.cmdToExcel.Size = New System.Drawing.Size(96, 28)
        Me.cmdToExcel.TabIndex = 1
        Me.cmdToExcel.Text = "&To Excel"
        Me.cmdToExcel.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdDone.Location = New System.Drawing.Point(8, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Close"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'tabSchema
        '
        Me.tabSchema.HotTrack = True
        Me.tabSchema.Location = New System.Drawing.Point(6, 19)
        Me.tabSchema.Name = "tabSchema"
        Me.tabSchema.SelectedIndex = 0
        Me.tabSchema.Size = New System.Drawing.Size(563, 397)
        Me.tabSchema.TabIndex = 0
        '
        'GroupBoxSchema
        '
        Me.GroupBoxSchema.Controls.Add(Me.tabSchema)
        Me.GroupBoxSchema.Location = New System.Drawing.Point(10, 8)
        Me.GroupBoxSchema.Name = "GroupBoxSchema"
        Me.GroupBoxSchema.Size = New System.Drawing.Size(575, 422)
        Me.GroupBoxSchema.TabIndex = 0
        Me.GroupBoxSchema.TabStop = False
        '
        'cmdCopyToClipboard
        '
        Me.cmdCopyToClipboard.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCopyToClipboard.Location = New System.Drawing.Point(8, 87)
        Me.cmdCopyToClipboard.Name = "cmdCopyToClipboard"
        Me.cmdCopyToClipboard.Size = New System.Drawing.Size(96, 28)
        Me.cmdCopyToClipboard.TabIndex = 2
        Me.cmdCopyToClipboard.Text = "To C&lipboard"
        Me.cmdCopyToClipboard.UseVisualStyleBackColor = True
        '
        'frmBrowseDBSchema
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdDone
        Me.ClientSize = New System.Drawing.Size(711, 436)
        Me.Controls.Add(Me.GroupBoxSchema)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBrowseDBSchema"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Database Schema"
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBoxSchema.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdToExcel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents tabSchema As System.Windows.Forms.TabControl
    Friend WithEvents GroupBoxSchema As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCopyToClipboard As System.Windows.Forms.Button

End Class
