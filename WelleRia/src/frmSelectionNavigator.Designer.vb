<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectionNavigator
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectionNavigator))
        Me.lblTop = New System.Windows.Forms.Label
        Me.txtTop = New System.Windows.Forms.TextBox
        Me.lblLeft = New System.Windows.Forms.Label
        Me.txtLeft = New System.Windows.Forms.TextBox
        Me.lblRows = New System.Windows.Forms.Label
        Me.txtRows = New System.Windows.Forms.TextBox
        Me.lblCols = New System.Windows.Forms.Label
        Me.txtCols = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblTop
        '
        Me.lblTop.AutoSize = True
        Me.lblTop.Location = New System.Drawing.Point(6, 9)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(29, 13)
        Me.lblTop.TabIndex = 0
        Me.lblTop.Text = "Top:"
        '
        'txtTop
        '
        Me.txtTop.Location = New System.Drawing.Point(38, 6)
        Me.txtTop.Name = "txtTop"
        Me.txtTop.ReadOnly = True
        Me.txtTop.Size = New System.Drawing.Size(55, 20)
        Me.txtTop.TabIndex = 1
        Me.txtTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLeft
        '
        Me.lblLeft.AutoSize = True
        Me.lblLeft.Location = New System.Drawing.Point(101, 9)
        Me.lblLeft.Name = "lblLeft"
        Me.lblLeft.Size = New System.Drawing.Size(28, 13)
        Me.lblLeft.TabIndex = 2
        Me.lblLeft.Text = "Left:"
        '
        'txtLeft
        '
        Me.txtLeft.Location = New System.Drawing.Point(132, 6)
        Me.txtLeft.Name = "txtLeft"
        Me.txtLeft.ReadOnly = True
        Me.txtLeft.Size = New System.Drawing.Size(45, 20)
        Me.txtLeft.TabIndex = 3
        Me.txtLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblRows
        '
        Me.lblRows.AutoSize = True
        Me.lblRows.Location = New System.Drawing.Point(185, 9)
        Me.lblRows.Name = "lblRows"
        Me.lblRows.Size = New System.Drawing.Size(37, 13)
        Me.lblRows.TabIndex = 4
        Me.lblRows.Text = "Rows:"
        '
        'txtRows
        '
        Me.txtRows.Location = New System.Drawing.Point(225, 6)
        Me.txtRows.Name = "txtRows"
        Me.txtRows.ReadOnly = True
        Me.txtRows.Size = New System.Drawing.Size(55, 20)
        Me.txtRows.TabIndex = 5
        Me.txtRows.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblCols
        '
        Me.lblCols.AutoSize = True
        Me.lblCols.Location = New System.Drawing.Point(288, 9)
        Me.lblCols.Name = "lblCols"
        Me.lblCols.Size = New System.Drawing.Size(50, 13)
        Me.lblCols.TabIndex = 6
        Me.lblCols.Text = "Columns:"
        '
        'txtCols
        '
        Me.txtCols.Location = New System.Drawing.Point(341, 6)
        Me.txtCols.Name = "txtCols"
        Me.txtCols.ReadOnly = True
        Me.txtCols.Size = New System.Drawing.Size(45, 20)
        Me.txtCols.TabIndex = 7
        Me.txtCols.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmSelectionNavigator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 33)
        Me.Controls.Add(Me.txtCols)
        Me.Controls.Add(Me.lblCols)
        Me.Controls.Add(Me.txtRows)
        Me.Controls.Add(Me.lblRows)
        Me.Controls.Add(Me.txtLeft)
        Me.Controls.Add(Me.lblLeft)
        Me.Controls.Add(Me.txtTop)
        Me.Controls.Add(Me.lblTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectionNavigator"
        Me.Text = "Selection Navigator"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents txtTop As System.Windows.Forms.TextBox
    Friend WithEvents lblLeft As System.Windows.Forms.Label
    Friend WithEvents txtLeft As System.Windows.Forms.TextBox
    Friend WithEvents lblRows As System.Windows.Forms.Label
    Friend WithEvents txtRows As System.Windows.Forms.TextBox
    Friend WithEvents lblCols As System.Windows.Forms.Label
    Friend WithEvents txtCols As System.Windows.Forms.TextBox
End Class
