<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWKSNavigator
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWKSNavigator))
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdForward = New System.Windows.Forms.Button
        Me.cmdFirstSheetInWB = New System.Windows.Forms.Button
        Me.cmdPreviousSheetInWB = New System.Windows.Forms.Button
        Me.cmdNextSheetInWB = New System.Windows.Forms.Button
        Me.cmdLastSheetInWB = New System.Windows.Forms.Button
        Me.cmbSheets = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'cmdBack
        '
        Me.cmdBack.Image = CType(resources.GetObject("cmdBack.Image"), System.Drawing.Image)
        Me.cmdBack.Location = New System.Drawing.Point(4, 4)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(24, 24)
        Me.cmdBack.TabIndex = 0
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdForward
        '
        Me.cmdForward.Image = CType(resources.GetObject("cmdForward.Image"), System.Drawing.Image)
        Me.cmdForward.Location = New System.Drawing.Point(28, 4)
        Me.cmdForward.Name = "cmdForward"
        Me.cmdForward.Size = New System.Drawing.Size(24, 24)
        Me.cmdForward.TabIndex = 1
        Me.cmdForward.UseVisualStyleBackColor = True
        '
        'cmdFirstSheetInWB
        '
        Me.cmdFirstSheetInWB.Image = CType(resources.GetObject("cmdFirstSheetInWB.Image"), System.Drawing.Image)
        Me.cmdFirstSheetInWB.Location = New System.Drawing.Point(52, 4)
        Me.cmdFirstSheetInWB.Name = "cmdFirstSheetInWB"
        Me.cmdFirstSheetInWB.Size = New System.Drawing.Size(24, 24)
        Me.cmdFirstSheetInWB.TabIndex = 2
        Me.cmdFirstSheetInWB.UseVisualStyleBackColor = True
        '
        'cmdPreviousSheetInWB
        '
        Me.cmdPreviousSheetInWB.Image = CType(resources.GetObject("cmdPreviousSheetInWB.Image"), System.Drawing.Image)
        Me.cmdPreviousSheetInWB.Location = New System.Drawing.Point(76, 4)
        Me.cmdPreviousSheetInWB.Name = "cmdPreviousSheetInWB"
        Me.cmdPreviousSheetInWB.Size = New System.Drawing.Size(24, 24)
        Me.cmdPreviousSheetInWB.TabIndex = 3
        Me.cmdPreviousSheetInWB.UseVisualStyleBackColor = True
        '
        'cmdNextSheetInWB
        '
        Me.cmdNextSheetInWB.Image = CType(resources.GetObject("cmdNextSheetInWB.Image"), System.Drawing.Image)
        Me.cmdNextSheetInWB.Location = New System.Drawing.Point(100, 4)
        Me.cmdNextSheetInWB.Name = "cmdNextSheetInWB"
        Me.cmdNextSheetInWB.Size = New System.Drawing.Size(24, 24)
        Me.cmdNextSheetInWB.TabIndex = 4
        Me.cmdNextSheetInWB.UseVisualStyleBackColor = True
        '
        'cmdLastSheetInWB
        '
        Me.cmdLastSheetInWB.Image = CType(resources.GetObject("cmdLastSheetInWB.Image"), System.Drawing.Image)
        Me.cmdLastSheetInWB.Location = New System.Drawing.Point(124, 4)
        Me.cmdLastSheetInWB.Name = "cmdLastSheetInWB"
        Me.cmdLastSheetInWB.Size = New System.Drawing.Size(24, 24)
        Me.cmdLastSheetInWB.TabIndex = 5
        Me.cmdLastSheetInWB.UseVisualStyleBackColor = True
        '
        'cmbSheets
        '
        Me.cmbSheets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSheets.FormattingEnabled = True
        Me.cmbSheets.Location = New System.Drawing.Point(154, 5)
        Me.cmbSheets.Name = "cmbSheets"
        Me.cmbSheets.Size = New System.Drawing.Size(337, 21)
        Me.cmbSheets.TabIndex = 6
        '
        'frmWKSNavigator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(495, 33)
        Me.Controls.Add(Me.cmbSheets)
        Me.Controls.Add(Me.cmdLastSheetInWB)
        Me.Controls.Add(Me.cmdNextSheetInWB)
        Me.Controls.Add(Me.cmdPreviousSheetInWB)
        Me.Controls.Add(Me.cmdFirstSheetInWB)
        Me.Controls.Add(Me.cmdForward)
        Me.Controls.Add(Me.cmdBack)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWKSNavigator"
        Me.Text = "Worksheet Navigator"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdForward As System.Windows.Forms.Button
    Friend WithEvents cmdFirstSheetInWB As System.Windows.Forms.Button
    Friend WithEvents cmdPreviousSheetInWB As System.Windows.Forms.Button
    Friend WithEvents cmdNextSheetInWB As System.Windows.Forms.Button
    Friend WithEvents cmdLastSheetInWB As System.Windows.Forms.Button
    Friend WithEvents cmbSheets As System.Windows.Forms.ComboBox
End Class
