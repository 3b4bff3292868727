<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabGeneral = New System.Windows.Forms.TabPage()
        Me.txtMaxWorksheetShortcuts = New System.Windows.Forms.TextBox()
        Me.Label6a = New System.Windows.Forms.Label()
        Me.chkShowExtensionsInRibbon = New System.Windows.Forms.CheckBox()
        Me.chkDDSeparateSheets = New System.Windows.Forms.CheckBox()
        Me.cmdNewLanguage = New System.Windows.Forms.Button()
        Me.txtMaxRowsForQuickStats = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkDisableAccelerator = New System.Windows.Forms.CheckBox()
        Me.chkExtendedMenus = New System.Windows.Forms.CheckBox()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.txtMaxWKBHistory = New System.Windows.Forms.TextBox()
        Me.txtAutoUpdateFreq = New System.Windows.Forms.TextBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkWarnOnRevert = New System.Windows.Forms.CheckBox()
        Me.chkIndexExtra = New System.Windows.Forms.CheckBox()
        Me.chkAutoUpdate = New System.Windows.Forms.CheckBox()
        Me.chkDblClickTags = New System.Windows.Forms.CheckBox()
        Me.chkDblClickSortsConfirm = New System.Windows.Forms.CheckBox()
        Me.chkDblClickSorts = New System.Windows.Forms.CheckBox()
        Me.TabTags = New System.Windows.Forms.TabPage()
        Me.chkTagEntireRow = New System.Windows.Forms.CheckBox()
        Me.chkTagBold = New System.Windows.Forms.CheckBox()
        Me.txtTagCharacter = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdFormatTagCharacter = New System.Windows.Forms.Button()
        Me.cmdSelectBackColor = New System.Windows.Forms.Button()
        Me.cmdSelectForeColor = New System.Windows.Forms.Button()
        Me.lblTagColor = New System.Windows.Forms.Label()
        Me.TabTroubleshooting = New System.Windows.Forms.TabPage()
        Me.lblRemoteSession = New System.Windows.Forms.Label()
        Me.chkMachineWide = New System.Windows.Forms.CheckBox()
        Me.cmdWhiteLabel = New System.Windows.Forms.Button()
        Me.lblWhiteLabel = New System.Windows.Forms.Label()
        Me.txtWhiteLabel = New System.Windows.Forms.TextBox()
        Me.cmdResetWindows = New System.Windows.Forms.Button()
        Me.cmdEnableAutomation = New System.Windows.Forms.Button()
        Me.txtExcelCulture = New System.Windows.Forms.TextBox()
        Me.lblInstalledExcelCulture = New System.Windows.Forms.Label()
        Me.cmdResetMenus = New System.Windows.Forms.Button()
        Me.lblExcelCalcStatus = New System.Windows.Forms.Label()
        Me.cmdDiag = New System.Windows.Forms.Button()
        Me.txtRID = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdResetLog = New System.Windows.Forms.Button()
        Me.cmdViewLog = New System.Windows.Forms.Button()
        Me.chkLogging = New System.Windows.Forms.CheckBox()
        Me.cmdDefaultDateFormat = New System.Windows.Forms.Button()
        Me.cmdDateFormat = New System.Windows.Forms.Button()
        Me.lblDateFormat = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkCommentLogging = New System.Windows.Forms.CheckBox()
        Me.GroupBoxButtons = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDone = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabGeneral.SuspendLayout()
        Me.TabTags.SuspendLayout()
        Me.TabTroubleshooting.SuspendLayout()
        Me.GroupBoxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TabControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(399, 444)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabGeneral)
        Me.TabControl1.Controls.Add(Me.TabTags)
        Me.TabControl1.Controls.Add(Me.TabTroubleshooting)
        Me.TabControl1.Location = New System.Drawing.Point(11, 19)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(377, 419)
        Me.TabControl1.TabIndex = 0
        '
        'TabGeneral
        '
        Me.TabGeneral.BackColor = System.Drawing.SystemColors.Control
        Me.TabGeneral.Controls.Add(Me.txtMaxWorksheetShortcuts)
        Me.TabGeneral.Controls.Add(Me.Label6a)
        Me.TabGeneral.Controls.Add(Me.chkShowExtensionsInRibbon)
        Me.TabGeneral.Controls.Add(Me.chkDDSeparateSheets)
        Me.TabGeneral.Controls.Add(Me.cmdNewLanguage)
        Me.TabGeneral.Controls.Add(Me.txtMaxRowsForQuickStats)
        Me.TabGeneral.Controls.Add(Me.Label3)
        Me.TabGeneral.Controls.Add(Me.chkDisableAccelerator)
        Me.TabGeneral.Controls.Add(Me.chkExtendedMenus)
        Me.TabGeneral.Controls.Add(Me.cmbLanguage)
        Me.TabGeneral.Controls.Add(Me.txtMaxWKBHistory)
        Me.TabGeneral.Controls.Add(Me.txtAutoUpdateFreq)
        Me.TabGeneral.Controls.Add(Me.lblLanguage)
        Me.TabGeneral.Controls.Add(Me.Label1)
        Me.TabGeneral.Controls.Add(Me.chkWarnOnRevert)
        Me.TabGeneral.Controls.Add(Me.chkIndexExtra)
        Me.TabGeneral.Controls.Add(Me.chkAutoUpdate)
        Me.TabGeneral.Controls.Add(Me.chkDblClickTags)
        Me.TabGeneral.Controls.Add(Me.chkDblClickSortsConfirm)
        Me.TabGeneral.Controls.Add(Me.chkDblClickSorts)
        Me.TabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGeneral.Size = New System.Drawing.Size(369, 393)
        Me.TabGeneral.TabIndex = 0
        Me.TabGeneral.Text = "General"
        '
        'txtMaxWorksheetShortcuts
        '
        Me.txtMaxWorksheetShortcuts.Location = New System.Drawing.Point(318, 267)
        Me.txtMaxWorksheetShortcuts.Name = "txtMaxWorksheetShortcuts"
        Me.txtMaxWorksheetShortcuts.Size = New System.Drawing.Size(33, 20)
        Me.txtMaxWorksheetShortcuts.TabIndex = 14
        '
        'Label6a
        '
        Me.Label6a.AutoSize = True
        Me.Label6a.Location = New System.Drawing.Point(6, 270)
        Me.Label6a.Name = "Label6a"
        Me.Label6a.Size = New System.Drawing.Size(202, 13)
        Me.Label6a.TabIndex = 13
        Me.Label6a.Text = "Maximum number of worksheet shortcuts:"
        '
        'chkShowExtensionsInRibbon
        '
        Me.chkShowExtensionsInRibbon.AutoSize = True
        Me.chkShowExtensionsInRibbon.Location = New System.Drawing.Point(9, 219)
        Me.chkShowExtensionsInRibbon.Name = "chkShowExtensionsInRibbon"
        Me.chkShowExtensionsInRibbon.Size = New System.Drawing.Size(190, 17)
        Me.chkShowExtensionsInRibbon.TabIndex = 10
        Me.chkShowExtensionsInRibbon.Text = "Show Extensions Button In Ribbon"
        Me.chkShowExtensionsInRibbon.UseVisualStyleBackColor = True
        '
        'chkDDSeparateSheets
        '
        Me.chkDDSeparateSheets.AutoSize = True
        Me.chkDDSeparateSheets.Location = New System.Drawing.Point(8, 127)
        Me.chkDDSeparateSheets.Name = "chkDDSeparateSheets"
        Me.chkDDSeparateSheets.Size = New System.Drawing.Size(206, 17)
        Me.chkDDSeparateSheets.TabIndex = 6
        Me.chkDDSeparateSheets.Text = "Create separate sheets for Drill Downs"
        Me.chkDDSeparateSheets.UseVisualStyleBackColor = True
        '
        'cmdNewLanguage
        '
        Me.cmdNewLanguage.Location = New System.Drawing.Point(216, 363)
        Me.cmdNewLanguage.Name = "cmdNewLanguage"
        Me.cmdNewLanguage.Size = New System.Drawing.Size(134, 24)
        Me.cmdNewLanguage.TabIndex = 19
        Me.cmdNewLanguage.Text = "New Language"
        Me.cmdNewLanguage.UseVisualStyleBackColor = True
        '
        'txtMaxRowsForQuickStats
        '
        Me.txtMaxRowsForQuickStats.Location = New System.Drawing.Point(317, 292)
        Me.txtMaxRowsForQuickStats.Name = "txtMaxRowsForQuickStats"
        Me.txtMaxRowsForQuickStats.Size = New System.Drawing.Size(33, 20)
        Me.txtMaxRowsForQuickStats.TabIndex = 16
        Me.txtMaxRowsForQuickStats.Text = "1000"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 295)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(269, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Don't calculate Quick Stats when # rows highlighted > :"
        '
        'chkDisableAccelerator
        '
        Me.chkDisableAccelerator.AutoSize = True
        Me.chkDisableAccelerator.Location = New System.Drawing.Point(9, 196)
        Me.chkDisableAccelerator.Name = "chkDisableAccelerator"
        Me.chkDisableAccelerator.Size = New System.Drawing.Size(146, 17)
        Me.chkDisableAccelerator.TabIndex = 9
        Me.chkDisableAccelerator.Text = "Disable Alt+A Accelerator"
        Me.chkDisableAccelerator.UseVisualStyleBackColor = True
        '
        'chkExtendedMenus
        '
        Me.chkExtendedMenus.AutoSize = True
        Me.chkExtendedMenus.Location = New System.Drawing.Point(8, 150)
        Me.chkExtendedMenus.Name = "chkExtendedMenus"
        Me.chkExtendedMenus.Size = New System.Drawing.Size(112, 17)
        Me.chkExtendedMenus.TabIndex = 7
        Me.chkExtendedMenus.Text = "Right-Click Menus"
        Me.chkExtendedMenus.UseVisualStyleBackColor = True
        '
        'cmbLanguage
        '
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Location = New System.Drawing.Point(216, 334)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(134, 21)
        Me.cmbLanguage.TabIndex = 18
        '
        'txtMaxWKBHistory
        '
        Me.txtMaxWKBHistory.Location = New System.Drawing.Point(318, 241)
        Me.txtMaxWKBHistory.Name = "txtMaxWKBHistory"
        Me.txtMaxWKBHistory.Size = New System.Drawing.Size(33, 20)
        Me.txtMaxWKBHistory.TabIndex = 12
        '
        'txtAutoUpdateFreq
        '
        Me.txtAutoUpdateFreq.Location = New System.Drawing.Point(317, 79)
        Me.txtAutoUpdateFreq.Name = "txtAutoUpdateFreq"
        Me.txtAutoUpdateFreq.Size = New System.Drawing.Size(34, 20)
        Me.txtAutoUpdateFreq.TabIndex = 4
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Location = New System.Drawing.Point(6, 337)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(58, 13)
        Me.lblLanguage.TabIndex = 17
        Me.lblLanguage.Text = "Language:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 244)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(229, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Maximum number of items for workbook history:"
        '
        'chkWarnOnRevert
        '
        Me.chkWarnOnRevert.AutoSize = True
        Me.chkWarnOnRevert.Location = New System.Drawing.Point(8, 173)
        Me.chkWarnOnRevert.Name = "chkWarnOnRevert"
        Me.chkWarnOnRevert.Size = New System.Drawing.Size(102, 17)
        Me.chkWarnOnRevert.TabIndex = 8
        Me.chkWarnOnRevert.Text = "Warn on Revert"
        Me.chkWarnOnRevert.UseVisualStyleBackColor = True
        '
        'chkIndexExtra
        '
        Me.chkIndexExtra.AutoSize = True
        Me.chkIndexExtra.Location = New System.Drawing.Point(8, 104)
        Me.chkIndexExtra.Name = "chkIndexExtra"
        Me.chkIndexExtra.Size = New System.Drawing.Size(217, 17)
        Me.chkIndexExtra.TabIndex = 5
        Me.chkIndexExtra.Text = "Include extra information in sheet indices"
        Me.chkIndexExtra.UseVisualStyleBackColor = True
        '
        'chkAutoUpdate
        '
        Me.chkAutoUpdate.AutoSize = True
        Me.chkAutoUpdate.Location = New System.Drawing.Point(8, 81)
        Me.chkAutoUpdate.Name = "chkAutoUpdate"
        Me.chkAutoUpdate.Size = New System.Drawing.Size(251, 17)
        Me.chkAutoUpdate.TabIndex = 3
        Me.chkAutoUpdate.Text = "Automatic Updates. # of days between checks:"
        Me.chkAutoUpdate.UseVisualStyleBackColor = True
        '
        'chkDblClickTags
        '
        Me.chkDblClickTags.AutoSize = True
        Me.chkDblClickTags.Location = New System.Drawing.Point(8, 58)
        Me.chkDblClickTags.Name = "chkDblClickTags"
        Me.chkDblClickTags.Size = New System.Drawing.Size(163, 17)
        Me.chkDblClickTags.TabIndex = 2
        Me.chkDblClickTags.Text = "Double-Click on cell tags row"
        Me.chkDblClickTags.UseVisualStyleBackColor = True
        '
        'chkDblClickSortsConfirm
        '
        Me.chkDblClickSortsConfirm.AutoSize = True
        Me.chkDblClickSortsConfirm.Location = New System.Drawing.Point(8, 35)
        Me.chkDblClickSortsConfirm.Name = "chkDblClickSortsConfirm"
        Me.chkDblClickSortsConfirm.Size = New System.Drawing.Size(225, 17)
        Me.chkDblClickSortsConfirm.TabIndex = 1
        Me.chkDblClickSortsConfirm.Text = "Confirm Double-Click sort on column name"
        Me.chkDblClickSortsConfirm.UseVisualStyleBackColor = True
        '
        'chkDblClickSorts
        '
        Me.chkDblClickSorts.AutoSize = True
        Me.chkDblClickSorts.Location = New System.Drawing.Point(8, 12)
        Me.chkDblClickSorts.Name = "chkDblClickSorts"
        Me.chkDblClickSorts.Size = New System.Drawing.Size(221, 17)
        Me.chkDblClickSorts.TabIndex = 0
        Me.chkDblClickSorts.Text = "Double-Click on column name sorts sheet"
        Me.chkDblClickSorts.UseVisualStyleBackColor = True
        '
        'TabTags
        '
        Me.TabTags.BackColor = System.Drawing.SystemColors.Control
        Me.TabTags.Controls.Add(Me.chkTagEntireRow)
        Me.TabTags.Controls.Add(Me.chkTagBold)
        Me.TabTags.Controls.Add(Me.txtTagCharacter)
        Me.TabTags.Controls.Add(Me.Label4)
        Me.TabTags.Controls.Add(Me.cmdFormatTagCharacter)
        Me.TabTags.Controls.Add(Me.cmdSelectBackColor)
        Me.TabTags.Controls.Add(Me.cmdSelectForeColor)
        Me.TabTags.Controls.Add(Me.lblTagColor)
        Me.TabTags.Location = New System.Drawing.Point(4, 22)
        Me.TabTags.Name = "TabTags"
        Me.TabTags.Size = New System.Drawing.Size(369, 393)
        Me.TabTags.TabIndex = 1
        Me.TabTags.Text = "Tags"
        '
        'chkTagEntireRow
        '
        Me.chkTagEntireRow.AutoSize = True
        Me.chkTagEntireRow.Location = New System.Drawing.Point(21, 191)
        Me.chkTagEntireRow.Name = "chkTagEntireRow"
        Me.chkTagEntireRow.Size = New System.Drawing.Size(116, 17)
        Me.chkTagEntireRow.TabIndex = 7
        Me.chkTagEntireRow.Text = "Highlight entire row"
        Me.chkTagEntireRow.UseVisualStyleBackColor = True
        '
        'chkTagBold
        '
        Me.chkTagBold.AutoSize = True
        Me.chkTagBold.Location = New System.Drawing.Point(142, 152)
        Me.chkTagBold.Name = "chkTagBold"
        Me.chkTagBold.Size = New System.Drawing.Size(47, 17)
        Me.chkTagBold.TabIndex = 6
        Me.chkTagBold.Text = "&Bold"
        Me.chkTagBold.UseVisualStyleBackColor = True
        Me.chkTagBold.Visible = False
        '
        'txtTagCharacter
        '
        Me.txtTagCharacter.Location = New System.Drawing.Point(142, 126)
        Me.txtTagCharacter.Name = "txtTagCharacter"
        Me.txtTagCharacter.Size = New System.Drawing.Size(39, 20)
        Me.txtTagCharacter.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 129)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Tag Character(s):"
        '
        'cmdFormatTagCharacter
        '
        Me.cmdFormatTagCharacter.Location = New System.Drawing.Point(251, 121)
        Me.cmdFormatTagCharacter.Name = "cmdFormatTagCharacter"
        Me.cmdFormatTagCharacter.Size = New System.Drawing.Size(96, 28)
        Me.cmdFormatTagCharacter.TabIndex = 5
        Me.cmdFormatTagCharacter.Text = "Font..."
        Me.cmdFormatTagCharacter.UseVisualStyleBackColor = True
        Me.cmdFormatTagCharacter.Visible = False
        '
        'cmdSelectBackColor
        '
        Me.cmdSelectBackColor.Location = New System.Drawing.Point(187, 66)
        Me.cmdSelectBackColor.Name = "cmdSelectBackColor"
        Me.cmdSelectBackColor.Size = New System.Drawing.Size(160, 28)
        Me.cmdSelectBackColor.TabIndex = 2
        Me.cmdSelectBackColor.Text = "SetBackground Color..."
        Me.cmdSelectBackColor.UseVisualStyleBackColor = True
        '
        'cmdSelectForeColor
        '
        Me.cmdSelectForeColor.Location = New System.Drawing.Point(21, 66)
        Me.cmdSelectForeColor.Name = "cmdSelectForeColor"
        Me.cmdSelectForeColor.Size = New System.Drawing.Size(160, 28)
        Me.cmdSelectForeColor.TabIndex = 1
        Me.cmdSelectForeColor.Text = "Set Foreground Color..."
        Me.cmdSelectForeColor.UseVisualStyleBackColor = True
        '
        'lblTagColor
        '
        Me.lblTagColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagColor.Location = New System.Drawing.Point(21, 23)
        Me.lblTagColor.Name = "lblTagColor"
        Me.lblTagColor.Size = New System.Drawing.Size(326, 30)
        Me.lblTagColor.TabIndex = 0
        Me.lblTagColor.Text = "Sample"
        Me.lblTagColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabTroubleshooting
        '
        Me.TabTroubleshooting.BackColor = System.Drawing.SystemColors.Control
        Me.TabTroubleshooting.Controls.Add(Me.lblRemoteSession)
        Me.TabTroubleshooting.Controls.Add(Me.chkMachineWide)
        Me.TabTroubleshooting.Controls.Add(Me.cmdWhiteLabel)
        Me.TabTroubleshooting.Controls.Add(Me.lblWhiteLabel)
        Me.TabTroubleshooting.Controls.Add(Me.txtWhiteLabel)
        Me.TabTroubleshooting.Controls.Add(Me.cmdResetWindows)
        Me.TabTroubleshooting.Controls.Add(Me.cmdEnableAutomation)
        Me.TabTroubleshooting.Controls.Add(Me.txtExcelCulture)
        Me.TabTroubleshooting.Controls.Add(Me.lblInstalledExcelCulture)
        Me.TabTroubleshooting.Controls.Add(Me.cmdResetMenus)
        Me.TabTroubleshooting.Controls.Add(Me.lblExcelCalcStatus)
        Me.TabTroubleshooting.Controls.Add(Me.cmdDiag)
        Me.TabTroubleshooting.Controls.Add(Me.txtRID)
        Me.TabTroubleshooting.Controls.Add(Me.Label5)
        Me.TabTroubleshooting.Controls.Add(Me.cmdResetLog)
        Me.TabTroubleshooting.Controls.Add(Me.cmdViewLog)
        Me.TabTroubleshooting.Controls.Add(Me.chkLogging)
        Me.TabTroubleshooting.Location = New System.Drawing.Point(4, 22)
        Me.TabTroubleshooting.Name = "TabTroubleshooting"
        Me.TabTroubleshooting.Size = New System.Drawing.Size(369, 393)
        Me.TabTroubleshooting.TabIndex = 2
        Me.TabTroubleshooting.Text = "Troubleshooting"
        '
        'lblRemoteSession
        '
        Me.lblRemoteSession.AutoSize = True
        Me.lblRemoteSession.Location = New System.Drawing.Point(243, 248)
        Me.lblRemoteSession.Name = "lblRemoteSession"
        Me.lblRemoteSession.Size = New System.Drawing.Size(91, 13)
        Me.lblRemoteSession.TabIndex = 11
        Me.lblRemoteSession.Text = "lblRemoteSession"
        '
        'chkMachineWide
        '
        Me.chkMachineWide.AutoSize = True
        Me.chkMachineWide.Location = New System.Drawing.Point(113, 77)
        Me.chkMachineWide.Name = "chkMachineWide"
        Me.chkMachineWide.Size = New System.Drawing.Size(95, 17)
        Me.chkMachineWide.TabIndex = 5
        Me.chkMachineWide.Text = "Machine Wide"
        Me.chkMachineWide.UseVisualStyleBackColor = True
        '
        'cmdWhiteLabel
        '
        Me.cmdWhiteLabel.Location = New System.Drawing.Point(308, 306)
        Me.cmdWhiteLabel.Name = "cmdWhiteLabel"
        Me.cmdWhiteLabel.Size = New System.Drawing.Size(49, 28)
        Me.cmdWhiteLabel.TabIndex = 16
        Me.cmdWhiteLabel.Text = "Set"
        Me.cmdWhiteLabel.UseVisualStyleBackColor = True
        Me.cmdWhiteLabel.Visible = False
        '
        'lblWhiteLabel
        '
        Me.lblWhiteLabel.AutoSize = True
        Me.lblWhiteLabel.Location = New System.Drawing.Point(6, 314)
        Me.lblWhiteLabel.Name = "lblWhiteLabel"
        Me.lblWhiteLabel.Size = New System.Drawing.Size(149, 13)
        Me.lblWhiteLabel.TabIndex = 14
        Me.lblWhiteLabel.Text = "White Label (GALVATOR, MELRILIX etc):"
        Me.lblWhiteLabel.Visible = False
        '
        'txtWhiteLabel
        '
        Me.txtWhiteLabel.Location = New System.Drawing.Point(246, 311)
        Me.txtWhiteLabel.Name = "txtWhiteLabel"
        Me.txtWhiteLabel.Size = New System.Drawing.Size(47, 20)
        Me.txtWhiteLabel.TabIndex = 15
        Me.txtWhiteLabel.Visible = False
        '
        'cmdResetWindows
        '
        Me.cmdResetWindows.Location = New System.Drawing.Point(157, 128)
        Me.cmdResetWindows.Name = "cmdResetWindows"
        Me.cmdResetWindows.Size = New System.Drawing.Size(200, 28)
        Me.cmdResetWindows.TabIndex = 7
        Me.cmdResetWindows.Text = "Reset Window Locations"
        Me.cmdResetWindows.UseVisualStyleBackColor = True
        '
        'cmdEnableAutomation
        '
        Me.cmdEnableAutomation.Location = New System.Drawing.Point(158, 196)
        Me.cmdEnableAutomation.Name = "cmdEnableAutomation"
        Me.cmdEnableAutomation.Size = New System.Drawing.Size(200, 28)
        Me.cmdEnableAutomation.TabIndex = 9
        Me.cmdEnableAutomation.Text = "Re-enable Automation Functions"
        Me.cmdEnableAutomation.UseVisualStyleBackColor = True
        '
        'txtExcelCulture
        '
        Me.txtExcelCulture.Location = New System.Drawing.Point(246, 279)
        Me.txtExcelCulture.Name = "txtExcelCulture"
        Me.txtExcelCulture.Size = New System.Drawing.Size(111, 20)
        Me.txtExcelCulture.TabIndex = 13
        '
        'lblInstalledExcelCulture
        '
        Me.lblInstalledExcelCulture.AutoSize = True
        Me.lblInstalledExcelCulture.Location = New System.Drawing.Point(5, 282)
        Me.lblInstalledExcelCulture.Name = "lblInstalledExcelCulture"
        Me.lblInstalledExcelCulture.Size = New System.Drawing.Size(196, 13)
        Me.lblInstalledExcelCulture.TabIndex = 12
        Me.lblInstalledExcelCulture.Text = "Installed Excel Culture (Example: en-US)"
        '
        'cmdResetMenus
        '
        Me.cmdResetMenus.Location = New System.Drawing.Point(157, 162)
        Me.cmdResetMenus.Name = "cmdResetMenus"
        Me.cmdResetMenus.Size = New System.Drawing.Size(200, 28)
        Me.cmdResetMenus.TabIndex = 8
        Me.cmdResetMenus.Text = "Reset Menus"
        Me.cmdResetMenus.UseVisualStyleBackColor = True
        '
        'lblExcelCalcStatus
        '
        Me.lblExcelCalcStatus.AutoSize = True
        Me.lblExcelCalcStatus.Location = New System.Drawing.Point(6, 248)
        Me.lblExcelCalcStatus.Name = "lblExcelCalcStatus"
        Me.lblExcelCalcStatus.Size = New System.Drawing.Size(94, 13)
        Me.lblExcelCalcStatus.TabIndex = 10
        Me.lblExcelCalcStatus.Text = "lblExcelCalcStatus"
        '
        'cmdDiag
        '
        Me.cmdDiag.Location = New System.Drawing.Point(308, 77)
        Me.cmdDiag.Name = "cmdDiag"
        Me.cmdDiag.Size = New System.Drawing.Size(49, 28)
        Me.cmdDiag.TabIndex = 6
        Me.cmdDiag.Text = "Go"
        Me.cmdDiag.UseVisualStyleBackColor = True
        '
        'txtRID
        '
        Me.txtRID.Location = New System.Drawing.Point(113, 51)
        Me.txtRID.Name = "txtRID"
        Me.txtRID.Size = New System.Drawing.Size(244, 20)
        Me.txtRID.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Diagnostic Code"
        '
        'cmdResetLog
        '
        Me.cmdResetLog.Location = New System.Drawing.Point(276, 12)
        Me.cmdResetLog.Name = "cmdResetLog"
        Me.cmdResetLog.Size = New System.Drawing.Size(81, 28)
        Me.cmdResetLog.TabIndex = 2
        Me.cmdResetLog.Text = "Reset Log"
        Me.cmdResetLog.UseVisualStyleBackColor = True
        '
        'cmdViewLog
        '
        Me.cmdViewLog.Location = New System.Drawing.Point(189, 12)
        Me.cmdViewLog.Name = "cmdViewLog"
        Me.cmdViewLog.Size = New System.Drawing.Size(81, 28)
        Me.cmdViewLog.TabIndex = 1
        Me.cmdViewLog.Text = "View Log..."
        Me.cmdViewLog.UseVisualStyleBackColor = True
        '
        'chkLogging
        '
        Me.chkLogging.AutoSize = True
        Me.chkLogging.Location = New System.Drawing.Point(8, 19)
        Me.chkLogging.Name = "chkLogging"
        Me.chkLogging.Size = New System.Drawing.Size(144, 17)
        Me.chkLogging.TabIndex = 0
        Me.chkLogging.Text = "Log to WelleRiaLog.txt"
        Me.chkLogging.UseVisualStyleBackColor = True
        '
        'cmdDefaultDateFormat
        '
        Me.cmdDefaultDateFormat.Location = New System.Drawing.Point(313, 521)
        Me.cmdDefaultDateFormat.Name = "cmdDefaultDateFormat"
        Me.cmdDefaultDateFormat.Size = New System.Drawing.Size(64, 24)
        Me.cmdDefaultDateFormat.TabIndex = 6
        Me.cmdDefaultDateFormat.Text = "Default"
        Me.cmdDefaultDateFormat.UseVisualStyleBackColor = True
        '
        'cmdDateFormat
        '
        Me.cmdDateFormat.Location = New System.Drawing.Point(243, 521)
        Me.cmdDateFormat.Name = "cmdDateFormat"
        Me.cmdDateFormat.Size = New System.Drawing.Size(64, 24)
        Me.cmdDateFormat.TabIndex = 5
        Me.cmdDateFormat.Text = "Select..."
        Me.cmdDateFormat.UseVisualStyleBackColor = True
        '
        'lblDateFormat
        '
        Me.lblDateFormat.AutoSize = True
        Me.lblDateFormat.Location = New System.Drawing.Point(104, 529)
        Me.lblDateFormat.Name = "lblDateFormat"
        Me.lblDateFormat.Size = New System.Drawing.Size(65, 13)
        Me.lblDateFormat.TabIndex = 4
        Me.lblDateFormat.Text = "yyyy/mm/dd"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 529)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Date format:"
        '
        'chkCommentLogging
        '
        Me.chkCommentLogging.AutoSize = True
        Me.chkCommentLogging.Location = New System.Drawing.Point(30, 498)
        Me.chkCommentLogging.Name = "chkCommentLogging"
        Me.chkCommentLogging.Size = New System.Drawing.Size(226, 17)
        Me.chkCommentLogging.TabIndex = 2
        Me.chkCommentLogging.Text = "Add comments to workbook comment logs"
        Me.chkCommentLogging.UseVisualStyleBackColor = True
        Me.chkCommentLogging.Visible = False
        '
        'GroupBoxButtons
        '
        Me.GroupBoxButtons.Controls.Add(Me.cmdCancel)
        Me.GroupBoxButtons.Controls.Add(Me.cmdDone)
        Me.GroupBoxButtons.Location = New System.Drawing.Point(417, 8)
        Me.GroupBoxButtons.Name = "GroupBoxButtons"
        Me.GroupBoxButtons.Size = New System.Drawing.Size(111, 442)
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
        'frmOptions
        '
        Me.AcceptButton = Me.cmdDone
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(541, 458)
        Me.Controls.Add(Me.GroupBoxButtons)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkCommentLogging)
        Me.Controls.Add(Me.cmdDateFormat)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblDateFormat)
        Me.Controls.Add(Me.cmdDefaultDateFormat)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabGeneral.ResumeLayout(False)
        Me.TabGeneral.PerformLayout()
        Me.TabTags.ResumeLayout(False)
        Me.TabTags.PerformLayout()
        Me.TabTroubleshooting.ResumeLayout(False)
        Me.TabTroubleshooting.PerformLayout()
        Me.GroupBoxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents TabTags As System.Windows.Forms.TabPage
    Friend WithEvents TabTroubleshooting As System.Windows.Forms.TabPage
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkWarnOnRevert As System.Windows.Forms.CheckBox
    Friend WithEvents chkIndexExtra As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents chkDblClickTags As System.Windows.Forms.CheckBox
    Friend WithEvents chkDblClickSortsConfirm As System.Windows.Forms.CheckBox
    Friend WithEvents chkDblClickSorts As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents cmdDefaultDateFormat As System.Windows.Forms.Button
    Friend WithEvents cmdDateFormat As System.Windows.Forms.Button
    Friend WithEvents lblDateFormat As System.Windows.Forms.Label
    Friend WithEvents txtMaxWKBHistory As System.Windows.Forms.TextBox
    Friend WithEvents txtAutoUpdateFreq As System.Windows.Forms.TextBox
    Friend WithEvents chkDisableAccelerator As System.Windows.Forms.CheckBox
    Friend WithEvents chkExtendedMenus As System.Windows.Forms.CheckBox
    Friend WithEvents cmdFormatTagCharacter As System.Windows.Forms.Button
    Friend WithEvents cmdSelectBackColor As System.Windows.Forms.Button
    Friend WithEvents cmdSelectForeColor As System.Windows.Forms.Button
    Friend WithEvents lblTagColor As System.Windows.Forms.Label
    Friend WithEvents chkTagEntireRow As System.Windows.Forms.CheckBox
    Friend WithEvents chkTagBold As System.Windows.Forms.CheckBox
    Friend WithEvents txtTagCharacter As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdDiag As System.Windows.Forms.Button
    Friend WithEvents txtRID As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdResetLog As System.Windows.Forms.Button
    Friend WithEvents cmdViewLog As System.Windows.Forms.Button
    Friend WithEvents chkLogging As System.Windows.Forms.CheckBox
    Friend WithEvents chkCommentLogging As System.Windows.Forms.CheckBox
    Friend WithEvents lblExcelCalcStatus As System.Windows.Forms.Label
    Friend WithEvents txtMaxRowsForQuickStats As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdResetMenus As System.Windows.Forms.Button
    Friend WithEvents cmdNewLanguage As System.Windows.Forms.Button
    Friend WithEvents txtExcelCulture As System.Windows.Forms.TextBox
    Friend WithEvents lblInstalledExcelCulture As System.Windows.Forms.Label
    Friend WithEvents cmdEnableAutomation As System.Windows.Forms.Button
    Friend WithEvents cmdResetWindows As System.Windows.Forms.Button
    Friend WithEvents cmdWhiteLabel As System.Windows.Forms.Button
    Friend WithEvents lblWhiteLabel As System.Windows.Forms.Label
    Friend WithEvents txtWhiteLabel As System.Windows.Forms.TextBox
    Friend WithEvents chkMachineWide As System.Windows.Forms.CheckBox
    Friend WithEvents chkDDSeparateSheets As System.Windows.Forms.CheckBox
    Friend WithEvents lblRemoteSession As System.Windows.Forms.Label
    Friend WithEvents chkShowExtensionsInRibbon As System.Windows.Forms.CheckBox
    Friend WithEvents txtMaxWorksheetShortcuts As System.Windows.Forms.TextBox
    Friend WithEvents Label6a As System.Windows.Forms.Label
End Class
