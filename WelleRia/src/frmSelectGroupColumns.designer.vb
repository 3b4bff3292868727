<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectGroupColumns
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectGroupColumns))
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.optPSortD = New System.Windows.Forms.RadioButton
        Me.optPSortA = New System.Windows.Forms.RadioButton
        Me.cmbPSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optSSortD = New System.Windows.Forms.RadioButton
        Me.optSSortA = New System.Windows.Forms.RadioButton
        Me.cmbSSortCol = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.optTSortD = New System.Windows.Forms.RadioButton
        Me.optTSortA = New System.Windows.Forms.RadioButton
        Me.cmbTSortCol = New System.Windows.Forms.ComboBox
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(300, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 188)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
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
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.optPSortD)
        Me.GroupBox7.Controls.Add(Me.optPSortA)
        Me.GroupBox7.Controls.Add(Me.cmbPSortCol)
        Me.GroupBox7.Location = New System.Drawing.Point(12, 19)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Group By"
        '
        'optPSortD
        '
        Me.optPSortD.AutoSize = True
        Me.optPSortD.Location = New System.Drawing.Point(167, 28)
        Me.optPSortD.Name = "optPSortD"
        Me.optPSortD.Size = New System.Drawing.Size(82, 17)
        Me.optPSortD.TabIndex = 2
        Me.optPSortD.Text = "Descending"
        Me.optPSortD.UseVisualStyleBackColor = True
        '
        'optPSortA
        '
        Me.optPSortA.AutoSize = True
        Me.optPSortA.Checked = True
        Me.optPSortA.Location = New System.Drawing.Point(167, 10)
        Me.optPSortA.Name = "optPSortA"
        Me.optPSortA.Size = New System.Drawing.Size(75, 17)
        Me.optPSortA.TabIndex = 0
        Me.optPSortA.TabStop = True
        Me.optPSortA.Text = "Ascending"
        Me.optPSortA.UseVisualStyleBackColor = True
        '
        'cmbPSortCol
        '
        Me.cmbPSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPSortCol.FormattingEnabled = True
        Me.cmbPSortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmbPSortCol.Name = "cmbPSortCol"
        Me.cmbPSortCol.Size = New System.Drawing.Size(149, 21)
        Me.cmbPSortCol.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optSSortD)
        Me.GroupBox2.Controls.Add(Me.optSSortA)
        Me.GroupBox2.Controls.Add(Me.cmbSSortCol)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 71)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Then By"
        '
        'optSSortD
        '
        Me.optSSortD.AutoSize = True
        Me.optSSortD.Location = New System.Drawing.Point(167, 29)
        Me.optSSortD.Name = "optSSortD"
        Me.optSSortD.Size = New System.Drawing.Size(82, 17)
        Me.optSSortD.TabIndex = 2
        Me.optSSortD.Text = "Descending"
        Me.optSSortD.UseVisualStyleBackColor = True
        '
        'optSSortA
        '
        Me.optSSortA.AutoSize = True
        Me.optSSortA.Checked = True
        Me.optSSortA.Location = New System.Drawing.Point(167, 11)
        Me.optSSortA.Name = "optSSortA"
        Me.optSSortA.Size = New System.Drawing.Size(75, 17)
        Me.optSSortA.TabIndex = 0
        Me.optSSortA.TabStop = True
        Me.optSSortA.Text = "Ascending"
        Me.optSSortA.UseVisualStyleBackColor = True
        '
        'cmbSSortCol
        '
        Me.cmbSSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSSortCol.FormattingEnabled = True
        Me.cmbSSortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmbSSortCol.Name = "cmbSSortCol"
        Me.cmbSSortCol.Size = New System.Drawing.Size(149, 21)
        Me.cmbSSortCol.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optTSortD)
        Me.GroupBox3.Controls.Add(Me.optTSortA)
        Me.GroupBox3.Controls.Add(Me.cmbTSortCol)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 123)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Then By"
        '
        'optTSortD
        '
        Me.optTSortD.AutoSize = True
        Me.optTSortD.Location = New System.Drawing.Point(167, 30)
        Me.optTSortD.Name = "optTSortD"
        Me.optTSortD.Size = New System.Drawing.Size(82, 17)
        Me.optTSortD.TabIndex = 2
        Me.optTSortD.Text = "Descending"
        Me.optTSortD.UseVisualStyleBackColor = True
        '
        'optTSortA
        '
        Me.optTSortA.AutoSize = True
        Me.optTSortA.Checked = True
        Me.optTSortA.Location = New System.Drawing.Point(167, 12)
        Me.optTSortA.Name = "optTSortA"
        Me.optTSortA.Size = New System.Drawing.Size(75, 17)
        Me.optTSortA.TabIndex = 0
        Me.optTSortA.TabStop = True
        Me.optTSortA.Text = "Ascending"
        Me.optTSortA.UseVisualStyleBackColor = True
        '
        'cmbTSortCol
        '
        Me.cmbTSortCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTSortCol.FormattingEnabled = True
        Me.cmbTSortCol.Location = New System.Drawing.Point(8, 19)
        Me.cmbTSortCol.Name = "cmbTSortCol"
        Me.cmbTSortCol.Size = New System.Drawing.Size(149, 21)
        Me.cmbTSortCol.TabIndex = 1
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.GroupBox3)
        Me.Frame3.Controls.Add(Me.GroupBox2)
        Me.Frame3.Controls.Add(Me.GroupBox7)
        Me.Frame3.Location = New System.Drawing.Point(12, 8)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(282, 188)
        Me.Frame3.TabIndex = 0
        Me.Frame3.TabStop = False
        '
        'frmSelectGroupColumns
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(422, 205)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectGroupColumns"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Select Group Columns"
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Public WithEvents cmbPSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents cmbSSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents cmbTSortCol As System.Windows.Forms.ComboBox
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents optPSortD As System.Windows.Forms.RadioButton
    Public WithEvents optPSortA As System.Windows.Forms.RadioButton
    Public WithEvents optSSortD As System.Windows.Forms.RadioButton
    Public WithEvents optSSortA As System.Windows.Forms.RadioButton
    Public WithEvents optTSortD As System.Windows.Forms.RadioButton
    Public WithEvents optTSortA As System.Windows.Forms.RadioButton
End Class
