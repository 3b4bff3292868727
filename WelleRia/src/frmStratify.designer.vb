Partial Class frmStratify
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStratify))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstTotals = New System.Windows.Forms.ComboBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdStratify = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lstTotals1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.sGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cmdFloatGrid = New System.Windows.Forms.Button()
        Me.cmdReset = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdInsert = New System.Windows.Forms.Button()
        Me.Grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtAutoIncr = New System.Windows.Forms.TextBox()
        Me.cmdAutoFill = New System.Windows.Forms.Button()
        Me.cmdFixedBands = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optAutoFillN = New System.Windows.Forms.RadioButton()
        Me.optAutoFillFixed = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtSeed = New System.Windows.Forms.TextBox()
        Me.lblSeed = New System.Windows.Forms.Label()
        Me.cmdSample = New System.Windows.Forms.Button()
        Me.cmdChartOptions = New System.Windows.Forms.Button()
        Me.lblGroupColumns = New System.Windows.Forms.Label()
        Me.chkAppendOutputToSheet = New System.Windows.Forms.CheckBox()
        Me.chkIncludeTotals = New System.Windows.Forms.CheckBox()
        Me.chkIncludeGroups = New System.Windows.Forms.CheckBox()
        Me.chkSample = New System.Windows.Forms.CheckBox()
        Me.chkChart = New System.Windows.Forms.CheckBox()
        Me.chkGroup = New System.Windows.Forms.CheckBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.optTSortD = New System.Windows.Forms.RadioButton()
        Me.optTSortA = New System.Windows.Forms.RadioButton()
        Me.cmbTSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.optSSortD = New System.Windows.Forms.RadioButton()
        Me.optSSortA = New System.Windows.Forms.RadioButton()
        Me.cmbSSortCol = New System.Windows.Forms.ComboBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.optPSortD = New System.Windows.Forms.RadioButton()
        Me.optPSortA = New System.Windows.Forms.RadioButton()
        Me.cmbPSortCol = New System.Windows.Forms.ComboBox()
        Me.dtp = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.sGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstTotals)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(202, 53)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Column To Stratify"
        '
        'lstTotals
        '
        Me.lstTotals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstTotals.FormattingEnabled = True
        Me.lstTotals.Location = New System.Drawing.Point(15, 19)
        Me.lstTotals.Name = "lstTotals"
        Me.lstTotals.Size = New System.Drawing.Size(174, 21)
        Me.lstTotals.TabIndex = 0
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdStratify)
        Me.GroupBoxButtons.Controls.Add(Me.cmdHelp)
        Me.GroupBoxButtons.Controls.Add(Me.cmdSettings)
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(749, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 589)
        Me.GroupBoxButtons.TabIndex = 4
        Me.GroupBoxButtons.TabStop = False
        '
        'cmdStratify
        '
        Me.cmdStratify.Location = New System.Drawing.Point(9, 19)
        Me.cmdStratify.Name = "cmdStratify"
        Me.cmdStratify.Size = New System.Drawing.Size(96, 28)
        Me.cmdStratify.TabIndex = 0
        Me.cmdStratify.Text = "&Stratify"
        Me.cmdStratify.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(9, 552)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(96, 28)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdSettings
        '
        Me.cmdSettings.Location = New System.Drawing.Point(9, 121)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(96, 28)
        Me.cmdSettings.TabIndex = 3
        Me.cmdSettings.Text = "Settin&gs"
        Me.cmdSettings.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(9, 87)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 28)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdDone
        '
        Me.cmdDone.Enabled = False
        Me.cmdDone.Location = New System.Drawing.Point(9, 53)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(96, 28)
        Me.cmdDone.TabIndex = 1
        Me.cmdDone.Text = "&Finished"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lstTotals1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 70)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(202, 53)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Column To Total"
        '
        'lstTotals1
        '
        Me.lstTotals1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstTotals1.FormattingEnabled = True
        Me.lstTotals1.Location = New System.Drawing.Point(15, 19)
        Me.lstTotals1.Name = "lstTotals1"
        Me.lstTotals1.Size = New System.Drawing.Size(174, 21)
        Me.lstTotals1.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.sGrid)
        Me.GroupBox3.Location = New System.Drawing.Point(13, 133)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 464)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Column Stats"
        '
        'sGrid
        '
        Me.sGrid.AllowEditing = False
        Me.sGrid.AutoClipboard = True
        Me.sGrid.ColumnInfo = "3,0,0,0,0,95,Columns:"
        Me.sGrid.Location = New System.Drawing.Point(6, 19)
        Me.sGrid.Name = "sGrid"
        Me.sGrid.Rows.Count = 19
        Me.sGrid.Rows.DefaultSize = 19
        Me.sGrid.Size = New System.Drawing.Size(188, 436)
        Me.sGrid.TabIndex = 0
        Me.sGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmdFloatGrid)
        Me.GroupBox5.Controls.Add(Me.cmdReset)
        Me.GroupBox5.Controls.Add(Me.cmdClear)
        Me.GroupBox5.Controls.Add(Me.cmdDelete)
        Me.GroupBox5.Controls.Add(Me.cmdInsert)
        Me.GroupBox5.Controls.Add(Me.Grid)
        Me.GroupBox5.Location = New System.Drawing.Point(220, 8)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(523, 284)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Bands (Strata)"
        '
        'cmdFloatGrid
        '
        Me.cmdFloatGrid.Location = New System.Drawing.Point(418, 244)
        Me.cmdFloatGrid.Name = "cmdFloatGrid"
        Me.cmdFloatGrid.Size = New System.Drawing.Size(96, 28)
        Me.cmdFloatGrid.TabIndex = 5
        Me.cmdFloatGrid.Text = "F&ull Window"
        Me.cmdFloatGrid.UseVisualStyleBackColor = True
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(316, 244)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(96, 28)
        Me.cmdReset.TabIndex = 4
        Me.cmdReset.Text = "&Reset"
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(214, 244)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(96, 28)
        Me.cmdClear.TabIndex = 3
        Me.cmdClear.Text = "C&lear Selected"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(112, 244)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(96, 28)
        Me.cmdDelete.TabIndex = 2
        Me.cmdDelete.Text = "&Delete Rows"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdInsert
        '
        Me.cmdInsert.Location = New System.Drawing.Point(10, 244)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(96, 28)
        Me.cmdInsert.TabIndex = 1
        Me.cmdInsert.Text = "&Insert Row"
        Me.cmdInsert.UseVisualStyleBackColor = True
        '
        'Grid
        '
        Me.Grid.AllowDelete = True
        Me.Grid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Both
        Me.Grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.Grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.Grid.AutoClipboard = True
        Me.Grid.ColumnInfo = "15,1,0,0,0,95,Columns:"
        Me.Grid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.Grid.Location = New System.Drawing.Point(10, 17)
        Me.Grid.Name = "Grid"
        Me.Grid.Rows.Count = 65
        Me.Grid.Rows.DefaultSize = 19
        Me.Grid.Rows.Fixed = 0
        Me.Grid.Size = New System.Drawing.Size(504, 218)
        Me.Grid.StyleInfo = resources.GetString("Grid.StyleInfo")
        Me.Grid.TabIndex = 0
        Me.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtAutoIncr)
        Me.GroupBox6.Controls.Add(Me.cmdAutoFill)
        Me.GroupBox6.Controls.Add(Me.cmdFixedBands)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Controls.Add(Me.optAutoFillN)
        Me.GroupBox6.Controls.Add(Me.optAutoFillFixed)
        Me.GroupBox6.Location = New System.Drawing.Point(221, 295)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(522, 119)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Data Entry Options"
        '
        'txtAutoIncr
        '
        Me.txtAutoIncr.Location = New System.Drawing.Point(417, 87)
        Me.txtAutoIncr.Name = "txtAutoIncr"
        Me.txtAutoIncr.Size = New System.Drawing.Size(96, 20)
        Me.txtAutoIncr.TabIndex = 5
        Me.txtAutoIncr.Text = "1000"
        '
        'cmdAutoFill
        '
        Me.cmdAutoFill.Location = New System.Drawing.Point(417, 49)
        Me.cmdAutoFill.Name = "cmdAutoFill"
        Me.cmdAutoFill.Size = New System.Drawing.Size(96, 28)
        Me.cmdAutoFill.TabIndex = 3
        Me.cmdAutoFill.Text = "Create N Bands"
        Me.cmdAutoFill.UseVisualStyleBackColor = True
        '
        'cmdFixedBands
        '
        Me.cmdFixedBands.Location = New System.Drawing.Point(417, 15)
        Me.cmdFixedBands.Name = "cmdFixedBands"
        Me.cmdFixedBands.Size = New System.Drawing.Size(96, 28)
        Me.cmdFixedBands.TabIndex = 1
        Me.cmdFixedBands.Text = "Create Bands"
        Me.cmdFixedBands.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(285, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Auto Increment when entering band data via the keyboard:"
        '
        'optAutoFillN
        '
        Me.optAutoFillN.AutoSize = True
        Me.optAutoFillN.Checked = True
        Me.optAutoFillN.Location = New System.Drawing.Point(14, 55)
        Me.optAutoFillN.Name = "optAutoFillN"
        Me.optAutoFillN.Size = New System.Drawing.Size(288, 17)
        Me.optAutoFillN.TabIndex = 2
        Me.optAutoFillN.TabStop = True
        Me.optAutoFillN.Text = "Create N equal sized bands based on actual data range"
        Me.optAutoFillN.UseVisualStyleBackColor = True
        '
        'optAutoFillFixed
        '
        Me.optAutoFillFixed.AutoSize = True
        Me.optAutoFillFixed.Location = New System.Drawing.Point(14, 21)
        Me.optAutoFillFixed.Name = "optAutoFillFixed"
        Me.optAutoFillFixed.Size = New System.Drawing.Size(300, 17)
        Me.optAutoFillFixed.TabIndex = 0
        Me.optAutoFillFixed.Text = "Use a fixed band size and create the necessary # of strata"
        Me.optAutoFillFixed.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtSeed)
        Me.GroupBox4.Controls.Add(Me.lblSeed)
        Me.GroupBox4.Controls.Add(Me.cmdSample)
        Me.GroupBox4.Controls.Add(Me.cmdChartOptions)
        Me.GroupBox4.Controls.Add(Me.lblGroupColumns)
        Me.GroupBox4.Controls.Add(Me.chkAppendOutputToSheet)
        Me.GroupBox4.Controls.Add(Me.chkIncludeTotals)
        Me.GroupBox4.Controls.Add(Me.chkIncludeGroups)
        Me.GroupBox4.Controls.Add(Me.chkSample)
        Me.GroupBox4.Controls.Add(Me.chkChart)
        Me.GroupBox4.Controls.Add(Me.chkGroup)
        Me.GroupBox4.Location = New System.Drawing.Point(221, 420)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(522, 177)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Options"
        '
        'txtSeed
        '
        Me.txtSeed.Location = New System.Drawing.Point(399, 119)
        Me.txtSeed.Name = "txtSeed"
        Me.txtSeed.Size = New System.Drawing.Size(96, 20)
        Me.txtSeed.TabIndex = 8
        '
        'lblSeed
        '
        Me.lblSeed.AutoSize = True
        Me.lblSeed.Enabled = False
        Me.lblSeed.Location = New System.Drawing.Point(300, 122)
        Me.lblSeed.Name = "lblSeed"
        Me.lblSeed.Size = New System.Drawing.Size(88, 13)
        Me.lblSeed.TabIndex = 7
        Me.lblSeed.Text = "&Random # Seed:"
        '
        'cmdSample
        '
        Me.cmdSample.Enabled = False
        Me.cmdSample.Location = New System.Drawing.Point(399, 144)
        Me.cmdSample.Name = "cmdSample"
        Me.cmdSample.Size = New System.Drawing.Size(96, 24)
        Me.cmdSample.TabIndex = 10
        Me.cmdSample.Text = "Sa&mple"
        Me.cmdSample.UseVisualStyleBackColor = True
        '
        'cmdChartOptions
        '
        Me.cmdChartOptions.Enabled = False
        Me.cmdChartOptions.Location = New System.Drawing.Point(38, 116)
        Me.cmdChartOptions.Name = "cmdChartOptions"
        Me.cmdChartOptions.Size = New System.Drawing.Size(96, 24)
        Me.cmdChartOptions.TabIndex = 6
        Me.cmdChartOptions.Text = "Chart &Options"
        Me.cmdChartOptions.UseVisualStyleBackColor = True
        '
        'lblGroupColumns
        '
        Me.lblGroupColumns.AutoSize = True
        Me.lblGroupColumns.Location = New System.Drawing.Point(148, 19)
        Me.lblGroupColumns.Name = "lblGroupColumns"
        Me.lblGroupColumns.Size = New System.Drawing.Size(102, 13)
        Me.lblGroupColumns.TabIndex = 1
        Me.lblGroupColumns.Text = "Group Columns: n/a"
        '
        'chkAppendOutputToSheet
        '
        Me.chkAppendOutputToSheet.AutoSize = True
        Me.chkAppendOutputToSheet.Location = New System.Drawing.Point(18, 147)
        Me.chkAppendOutputToSheet.Name = "chkAppendOutputToSheet"
        Me.chkAppendOutputToSheet.Size = New System.Drawing.Size(208, 17)
        Me.chkAppendOutputToSheet.TabIndex = 9
        Me.chkAppendOutputToSheet.Text = "Append Output To Existing Worksheet"
        Me.chkAppendOutputToSheet.UseVisualStyleBackColor = True
        Me.chkAppendOutputToSheet.Visible = False
        '
        'chkIncludeTotals
        '
        Me.chkIncludeTotals.AutoSize = True
        Me.chkIncludeTotals.Checked = True
        Me.chkIncludeTotals.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeTotals.Location = New System.Drawing.Point(18, 65)
        Me.chkIncludeTotals.Name = "chkIncludeTotals"
        Me.chkIncludeTotals.Size = New System.Drawing.Size(219, 17)
        Me.chkIncludeTotals.TabIndex = 3
        Me.chkIncludeTotals.Text = "Include Total Rows In Saved Worksheet"
        Me.chkIncludeTotals.UseVisualStyleBackColor = True
        '
        'chkIncludeGroups
        '
        Me.chkIncludeGroups.AutoSize = True
        Me.chkIncludeGroups.Location = New System.Drawing.Point(38, 42)
        Me.chkIncludeGroups.Name = "chkIncludeGroups"
        Me.chkIncludeGroups.Size = New System.Drawing.Size(237, 17)
        Me.chkIncludeGroups.TabIndex = 2
        Me.chkIncludeGroups.Text = "Include Group Columns In Saved Worksheet"
        Me.chkIncludeGroups.UseVisualStyleBackColor = True
        '
        'chkSample
        '
        Me.chkSample.AutoSize = True
        Me.chkSample.Enabled = False
        Me.chkSample.Location = New System.Drawing.Point(282, 93)
        Me.chkSample.Name = "chkSample"
        Me.chkSample.Size = New System.Drawing.Size(129, 17)
        Me.chkSample.TabIndex = 5
        Me.chkSample.Text = "Show Sample Column"
        Me.chkSample.UseVisualStyleBackColor = True
        '
        'chkChart
        '
        Me.chkChart.AutoSize = True
        Me.chkChart.Location = New System.Drawing.Point(18, 93)
        Me.chkChart.Name = "chkChart"
        Me.chkChart.Size = New System.Drawing.Size(89, 17)
        Me.chkChart.TabIndex = 4
        Me.chkChart.Text = "Chart Results"
        Me.chkChart.UseVisualStyleBackColor = True
        '
        'chkGroup
        '
        Me.chkGroup.AutoSize = True
        Me.chkGroup.Location = New System.Drawing.Point(18, 19)
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.Size = New System.Drawing.Size(104, 17)
        Me.chkGroup.TabIndex = 0
        Me.chkGroup.Text = "Stratify &by Group"
        Me.chkGroup.UseVisualStyleBackColor = True
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.GroupBox7)
        Me.Frame3.Controls.Add(Me.GroupBox8)
        Me.Frame3.Controls.Add(Me.GroupBox9)
        Me.Frame3.Location = New System.Drawing.Point(905, 195)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(282, 188)
        Me.Frame3.TabIndex = 6
        Me.Frame3.TabStop = False
        Me.Frame3.Visible = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.optTSortD)
        Me.GroupBox7.Controls.Add(Me.optTSortA)
        Me.GroupBox7.Controls.Add(Me.cmbTSortCol)
        Me.GroupBox7.Location = New System.Drawing.Point(12, 123)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Then By"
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
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.optSSortD)
        Me.GroupBox8.Controls.Add(Me.optSSortA)
        Me.GroupBox8.Controls.Add(Me.cmbSSortCol)
        Me.GroupBox8.Location = New System.Drawing.Point(12, 71)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Then By"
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
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.optPSortD)
        Me.GroupBox9.Controls.Add(Me.optPSortA)
        Me.GroupBox9.Controls.Add(Me.cmbPSortCol)
        Me.GroupBox9.Location = New System.Drawing.Point(12, 19)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(257, 51)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Group By"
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
        'dtp
        '
        Me.dtp.Location = New System.Drawing.Point(905, 169)
        Me.dtp.Name = "dtp"
        Me.dtp.Size = New System.Drawing.Size(114, 20)
        Me.dtp.TabIndex = 5
        '
        'frmStratify
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(875, 607)
        Me.Controls.Add(Me.dtp)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStratify"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = SettingsType
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.sGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
