Imports C1.Win.C1FlexGrid
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGaps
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGaps))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstColumns = New System.Windows.Forms.ComboBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdPreview = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtMask = New System.Windows.Forms.TextBox()
        Me.txtIncrement = New System.Windows.Forms.TextBox()
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker()
        Me.txtEnd = New System.Windows.Forms.TextBox()
        Me.dtpStart = New System.Windows.Forms.DateTimePicker()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.lblIncrement = New System.Windows.Forms.Label()
        Me.lblEnd = New System.Windows.Forms.Label()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblResults = New System.Windows.Forms.Label()
        Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.chkAddMissingItems = New System.Windows.Forms.CheckBox()
        Me.chkMissingOnly = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstColumns)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(209, 53)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Column To Analyze"
        '
        'lstColumns
        '
        Me.lstColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstColumns.FormattingEnabled = True
        Me.lstColumns.Location = New System.Drawing.Point(7, 22)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(196, 21)
        Me.lstColumns.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdPreview)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 420)
        Me.GroupBoxButtons.TabIndex = 4
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdDone
        '
        Me.cmdDone.Enabled = False
        Me.cmdDone.Location = New System.Drawing.Point(6, 48)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 1
        Me.cmdDone.Text = "&Finished"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(6, 383)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdPreview
        '
        Me.cmdPreview.Location = New System.Drawing.Point(6, 14)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(96, 28)
        Me.cmdPreview.TabIndex = 0
        Me.cmdPreview.Text = "&Preview"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'cmdSettings
        '
        Me.cmdSettings.Location = New System.Drawing.Point(6, 118)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(96, 28)
        Me.cmdSettings.TabIndex = 3
        Me.cmdSettings.Text = "Settin&gs"
        Me.cmdSettings.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(7, 82)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtMask)
        Me.GroupBox2.Controls.Add(Me.txtIncrement)
        Me.GroupBox2.Controls.Add(Me.dtpEnd)
        Me.GroupBox2.Controls.Add(Me.txtEnd)
        Me.GroupBox2.Controls.Add(Me.dtpStart)
        Me.GroupBox2.Controls.Add(Me.txtStart)
        Me.GroupBox2.Controls.Add(Me.lblIncrement)
        Me.GroupBox2.Controls.Add(Me.lblEnd)
        Me.GroupBox2.Controls.Add(Me.lblStart)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 67)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(209, 146)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'txtMask
        '
        Me.txtMask.Location = New System.Drawing.Point(17, 119)
        Me.txtMask.Name = "txtMask"
        Me.txtMask.Size = New System.Drawing.Size(35, 20)
        Me.txtMask.TabIndex = 7
        Me.txtMask.Visible = False
        '
        'txtIncrement
        '
        Me.txtIncrement.Location = New System.Drawing.Point(94, 67)
        Me.txtIncrement.Name = "txtIncrement"
        Me.txtIncrement.Size = New System.Drawing.Size(109, 20)
        Me.txtIncrement.TabIndex = 5
        Me.txtIncrement.Text = "1"
        '
        'dtpEnd
        '
        Me.dtpEnd.Location = New System.Drawing.Point(94, 119)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(109, 20)
        Me.dtpEnd.TabIndex = 8
        Me.dtpEnd.Visible = False
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(94, 41)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New System.Drawing.Size(109, 20)
        Me.txtEnd.TabIndex = 3
        '
        'dtpStart
        '
        Me.dtpStart.Location = New System.Drawing.Point(94, 93)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(109, 20)
        Me.dtpStart.TabIndex = 6
        Me.dtpStart.Visible = False
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(94, 15)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(109, 20)
        Me.txtStart.TabIndex = 1
        '
        'lblIncrement
        '
        Me.lblIncrement.AutoSize = True
        Me.lblIncrement.Location = New System.Drawing.Point(14, 70)
        Me.lblIncrement.Name = "lblIncrement"
        Me.lblIncrement.Size = New System.Drawing.Size(57, 13)
        Me.lblIncrement.TabIndex = 4
        Me.lblIncrement.Text = "Increment:"
        '
        'lblEnd
        '
        Me.lblEnd.AutoSize = True
        Me.lblEnd.Location = New System.Drawing.Point(14, 44)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.Size = New System.Drawing.Size(59, 13)
        Me.lblEnd.TabIndex = 2
        Me.lblEnd.Text = "End Value:"
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(14, 18)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(62, 13)
        Me.lblStart.TabIndex = 0
        Me.lblStart.Text = "Start Value:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblResults)
        Me.GroupBox3.Controls.Add(Me.Grid)
        Me.GroupBox3.Location = New System.Drawing.Point(227, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(358, 420)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Preview"
        '
        'lblResults
        '
        Me.lblResults.AutoSize = True
        Me.lblResults.Location = New System.Drawing.Point(8, 398)
        Me.lblResults.Name = "lblResults"
        Me.lblResults.Size = New System.Drawing.Size(16, 13)
        Me.lblResults.TabIndex = 1
        Me.lblResults.Text = "..."
        '
        'Grid
        '
        Me.Grid.AllowEditing = False
        Me.Grid.AutoClipboard = True
        Me.Grid.ColumnInfo = "2,0,0,0,0,95,Columns:0{Width:153;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:124;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.Grid.ExtendLastCol = True
        Me.Grid.Location = New System.Drawing.Point(11, 19)
        Me.Grid.Name = "Grid"
        Me.Grid.Rows.Count = 100
        Me.Grid.Rows.DefaultSize = 19
        Me.Grid.Size = New System.Drawing.Size(337, 368)
        Me.Grid.TabIndex = 0
        Me.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.chkAddMissingItems)
        Me.Frame1.Controls.Add(Me.chkMissingOnly)
        Me.Frame1.Location = New System.Drawing.Point(12, 219)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(209, 209)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Options"
        '
        'chkAddMissingItems
        '
        Me.chkAddMissingItems.AutoSize = True
        Me.chkAddMissingItems.Location = New System.Drawing.Point(17, 65)
        Me.chkAddMissingItems.Name = "chkAddMissingItems"
        Me.chkAddMissingItems.Size = New System.Drawing.Size(164, 17)
        Me.chkAddMissingItems.TabIndex = 1
        Me.chkAddMissingItems.Text = "Show individual missing items"
        Me.chkAddMissingItems.UseVisualStyleBackColor = True
        '
        'chkMissingOnly
        '
        Me.chkMissingOnly.AutoSize = True
        Me.chkMissingOnly.Location = New System.Drawing.Point(17, 31)
        Me.chkMissingOnly.Name = "chkMissingOnly"
        Me.chkMissingOnly.Size = New System.Drawing.Size(139, 17)
        Me.chkMissingOnly.TabIndex = 0
        Me.chkMissingOnly.Text = "Show missing items only"
        Me.chkMissingOnly.UseVisualStyleBackColor = True
        '
        'frmGaps
        '
        Me.AcceptButton = Me.cmdPreview
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(714, 440)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGaps"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Gap Analysis"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Grid As C1FlexGrid
    Public WithEvents lstColumns As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents lblIncrement As System.Windows.Forms.Label
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Public WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Public WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Public WithEvents txtIncrement As System.Windows.Forms.TextBox
    Public WithEvents txtEnd As System.Windows.Forms.TextBox
    Public WithEvents txtStart As System.Windows.Forms.TextBox
    Public WithEvents chkAddMissingItems As System.Windows.Forms.CheckBox
    Public WithEvents chkMissingOnly As System.Windows.Forms.CheckBox
    Public WithEvents txtMask As System.Windows.Forms.TextBox
    Friend WithEvents lblResults As System.Windows.Forms.Label
    Friend WithEvents cmdDone As System.Windows.Forms.Button
End Class
