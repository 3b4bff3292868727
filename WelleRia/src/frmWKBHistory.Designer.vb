<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWKBHistory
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWKBHistory))
        Me.GroupBoxGrid = New System.Windows.Forms.GroupBox
        Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox
        Me.chkAutoShrink = New System.Windows.Forms.CheckBox
        Me.chkAlwaysOnTop = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSaveAsSheet = New System.Windows.Forms.Button
        Me.cmdRefresh = New System.Windows.Forms.Button
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.cmdDone = New System.Windows.Forms.Button
        Me.GroupBoxOptions = New System.Windows.Forms.GroupBox
        Me.cmbShow = New System.Windows.Forms.ComboBox
        Me.GroupBoxGrid.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBoxOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxGrid
        '
        Me.GroupBoxGrid.Controls.Add(Me.Grid)
        Me.GroupBoxGrid.Location = New System.Drawing.Point(12, 8)
        Me.GroupBoxGrid.Name = "GroupBoxGrid"
        Me.GroupBoxGrid.Size = New System.Drawing.Size(573, 360)
        Me.GroupBoxGrid.TabIndex = 0
        Me.GroupBoxGrid.TabStop = False
        '
        'Grid
        '
        Me.Grid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Columns
        Me.Grid.ColumnInfo = "7,1,1,0,0,85,Columns:"
        Me.Grid.Location = New System.Drawing.Point(10, 16)
        Me.Grid.Name = "Grid"
        Me.Grid.Rows.DefaultSize = 17
        Me.Grid.Size = New System.Drawing.Size(553, 332)
        Me.Grid.TabIndex = 0
        Me.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.chkAutoShrink)
        Me.GroupBoxButtons.Controls.Add(Me.chkAlwaysOnTop)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSaveAsSheet)
        Me.GroupBoxButtons.Controls.Add(Me.cmdRefresh)
        Me.GroupBoxButtons.Controls.Add(Me.cmdBrowse)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(591, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(120, 420)
        Me.GroupBoxButtons.TabIndex = 1
        Me.GroupBoxButtons.TabStop = False
        '
        'chkAutoShrink
        '
        Me.chkAutoShrink.AutoSize = True
        Me.chkAutoShrink.Location = New System.Drawing.Point(11, 204)
        Me.chkAutoShrink.Name = "chkAutoShrink"
        Me.chkAutoShrink.Size = New System.Drawing.Size(105, 17)
        Me.chkAutoShrink.TabIndex = 6
        Me.chkAutoShrink.Text = "Minimize On Use"
        Me.chkAutoShrink.UseVisualStyleBackColor = True
        '
        'chkAlwaysOnTop
        '
        Me.chkAlwaysOnTop.AutoSize = True
        Me.chkAlwaysOnTop.Location = New System.Drawing.Point(11, 227)
        Me.chkAlwaysOnTop.Name = "chkAlwaysOnTop"
        Me.chkAlwaysOnTop.Size = New System.Drawing.Size(98, 17)
        Me.chkAlwaysOnTop.TabIndex = 5
        Me.chkAlwaysOnTop.Text = "&Always On Top"
        Me.chkAlwaysOnTop.UseVisualStyleBackColor = True
        Me.chkAlwaysOnTop.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(11, 155)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Close"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSaveAsSheet
        '
        Me.cmdSaveAsSheet.Location = New System.Drawing.Point(11, 121)
        Me.cmdSaveAsSheet.Name = "cmdSaveAsSheet"
        Me.cmdSaveAsSheet.Size = New System.Drawing.Size(96, 28)
        Me.cmdSaveAsSheet.TabIndex = 3
        Me.cmdSaveAsSheet.Text = "Save &As Sheet"
        Me.cmdSaveAsSheet.UseVisualStyleBackColor = True
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Location = New System.Drawing.Point(11, 87)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(96, 28)
        Me.cmdRefresh.TabIndex = 2
        Me.cmdRefresh.Text = "&Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(11, 53)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(96, 28)
        Me.cmdBrowse.TabIndex = 1
        Me.cmdBrowse.Text = "&Browse Folder"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(11, 19)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 0
        Me.cmdDone.Text = "&Open"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'GroupBoxOptions
        '
        Me.GroupBoxOptions.Controls.Add(Me.cmbShow)
        Me.GroupBoxOptions.Location = New System.Drawing.Point(12, 374)
        Me.GroupBoxOptions.Name = "GroupBoxOptions"
        Me.GroupBoxOptions.Size = New System.Drawing.Size(573, 54)
        Me.GroupBoxOptions.TabIndex = 2
        Me.GroupBoxOptions.TabStop = False
        '
        'cmbShow
        '
        Me.cmbShow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShow.FormattingEnabled = True
        Me.cmbShow.Location = New System.Drawing.Point(12, 20)
        Me.cmbShow.Name = "cmbShow"
        Me.cmbShow.Size = New System.Drawing.Size(550, 21)
        Me.cmbShow.TabIndex = 0
        '
        'frmWKBHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 440)
        Me.Controls.Add(Me.GroupBoxOptions)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBoxGrid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmWKBHistory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Workbook History"
        Me.GroupBoxGrid.ResumeLayout(False)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBoxButtons.PerformLayout()
        Me.GroupBoxOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxGrid As System.Windows.Forms.GroupBox
    Friend WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSaveAsSheet As System.Windows.Forms.Button
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents chkAutoShrink As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlwaysOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cmbShow As System.Windows.Forms.ComboBox
End Class
