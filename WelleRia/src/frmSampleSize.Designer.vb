<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSampleSize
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSampleSize))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbRisks = New System.Windows.Forms.ComboBox
        Me.txtTDR = New System.Windows.Forms.TextBox
        Me.txtEER = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.cmdToSheet = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.txtMaxDeviations = New System.Windows.Forms.TextBox
        Me.txtSampleSize = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbRisks)
        Me.GroupBox1.Controls.Add(Me.txtTDR)
        Me.GroupBox1.Controls.Add(Me.txtEER)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(436, 129)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Calculate Sample Size"
        '
        'cmbRisks
        '
        Me.cmbRisks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRisks.FormattingEnabled = True
        Me.cmbRisks.Location = New System.Drawing.Point(247, 88)
        Me.cmbRisks.Name = "cmbRisks"
        Me.cmbRisks.Size = New System.Drawing.Size(169, 21)
        Me.cmbRisks.TabIndex = 5
        '
        'txtTDR
        '
        Me.txtTDR.Location = New System.Drawing.Point(247, 56)
        Me.txtTDR.Name = "txtTDR"
        Me.txtTDR.Size = New System.Drawing.Size(169, 20)
        Me.txtTDR.TabIndex = 3
        '
        'txtEER
        '
        Me.txtEER.Location = New System.Drawing.Point(247, 25)
        Me.txtEER.Name = "txtEER"
        Me.txtEER.Size = New System.Drawing.Size(169, 20)
        Me.txtEER.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 91)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(199, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Risk Of Incorrect Acceptance (Beta) (%):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Tolerable Error Rate (%):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Expected Error Rate (%):"
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdToSheet)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(454, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 422)
        Me.GroupBoxButtons.TabIndex = 2
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdToSheet
        '
        Me.cmdToSheet.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdToSheet.Enabled = False
        Me.cmdToSheet.Location = New System.Drawing.Point(8, 53)
        Me.cmdToSheet.Name = "cmdToSheet"
        Me.cmdToSheet.Size = New System.Drawing.Size(96, 28)
        Me.cmdToSheet.TabIndex = 1
        Me.cmdToSheet.Text = "&To Sheet"
        Me.cmdToSheet.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(8, 87)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Finished"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(8, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Calculate"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Grid)
        Me.GroupBox2.Controls.Add(Me.txtMaxDeviations)
        Me.GroupBox2.Controls.Add(Me.txtSampleSize)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 146)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(435, 284)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Sample Size"
        '
        'Grid
        '
        Me.Grid.AllowEditing = False
        Me.Grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.Grid.AutoClipboard = True
        Me.Grid.ColumnInfo = "3,0,0,0,0,95,Columns:"
        Me.Grid.Location = New System.Drawing.Point(20, 86)
        Me.Grid.Name = "Grid"
        Me.Grid.Rows.Count = 2
        Me.Grid.Rows.DefaultSize = 19
        Me.Grid.Size = New System.Drawing.Size(395, 184)
        Me.Grid.TabIndex = 4
        Me.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'txtMaxDeviations
        '
        Me.txtMaxDeviations.Location = New System.Drawing.Point(246, 51)
        Me.txtMaxDeviations.Name = "txtMaxDeviations"
        Me.txtMaxDeviations.ReadOnly = True
        Me.txtMaxDeviations.Size = New System.Drawing.Size(169, 20)
        Me.txtMaxDeviations.TabIndex = 3
        '
        'txtSampleSize
        '
        Me.txtSampleSize.Location = New System.Drawing.Point(246, 25)
        Me.txtSampleSize.Name = "txtSampleSize"
        Me.txtSampleSize.ReadOnly = True
        Me.txtSampleSize.Size = New System.Drawing.Size(169, 20)
        Me.txtSampleSize.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(107, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Expected # of Errors:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Resulting Sample Size:"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'frmSampleSize
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(577, 440)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSampleSize"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Calculate Sample Size"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdToSheet As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Public WithEvents cmbRisks As System.Windows.Forms.ComboBox
    Public WithEvents txtTDR As System.Windows.Forms.TextBox
    Public WithEvents txtEER As System.Windows.Forms.TextBox
    Public WithEvents txtMaxDeviations As System.Windows.Forms.TextBox
    Public WithEvents txtSampleSize As System.Windows.Forms.TextBox
End Class
