' Options dialog for the add-in: Initialize copies saved settings and the current Excel state into
' the controls, and cmdDone_Click writes the controls back to settings storage and to the matching
' global variables. Callers must run Initialize before showing the form; it raises the shared
' bFrmOptionsOpen flag, which its failure paths and FormClosing clear. The language, extended-menu
' and accelerator handlers set bReloadMenu so that Done resets the add-in menus after hiding the
' dialog. Debug printing is off while the dialog is open, and the logging choice is held in
' bDelayedDebugPrint until the form closes. The palette read into xlColors during Initialize backs
' the two colour-conversion helpers.
Imports Microsoft.Office.Interop
Friend Class frmOptions
    Private Const SettingsType As String = "frmOptions"
    ''' <summary>
    ''' Set by the language, extended-menu and accelerator change handlers; when it is still True at
    ''' Done, xlAddinReset rebuilds the menus.
    ''' </summary>
    Private bReloadMenu As Boolean = False
    ''' <summary>
    ''' Slots 1 to 54 hold the active workbook's palette colours as read in Initialize, and slot 0
    ''' is never filled; if the palette cannot be read every slot stays 0.
    ''' </summary>
    Private xlColors(54) As Integer
    Dim Initializing As Boolean = True          'to suppress ItemChecked events during initialization
    ''' <summary>
    ''' Holds the logging choice made at Done and is copied into bDebugPrint on close, so cancelling
    ''' leaves debug printing off after the dialog.
    ''' </summary>
    Dim bDelayedDebugPrint As Boolean = False

    ''' <summary>
    ''' Returns True once every control is filled; returns False and clears bFrmOptionsOpen when
    ''' adFormInitialize fails or any step throws.
    ''' </summary>
    Public Function Initialize() As Boolean
        modForms.bFrmOptionsOpen = True
        Try
            ' Debug printing stays off while the dialog is open; Handle_FormClosing restores it
            ' from bDelayedDebugPrint.
            modGlobals.bDebugPrint = False
            If Not adFormInitialize(Me) Then
                bFrmOptionsOpen = False
                Return False
            End If
            ' The titles are set while all three pages exist, so indexes 0 to 2 match; removing
            ' index 1 then drops the Tags page and Troubleshooting moves to index 1.
            TabControl1.TabPages(0).Text = aaMsg(2721, "General", False)                'First tab is General Options
            TabControl1.TabPages(1).Text = aaMsg(2723, "Tags", False)                   'Second tab is Tags Options
            TabControl1.TabPages(2).Text = aaMsg(2724, "Troubleshooting", False)        'Third tab is Troubleshooting Options
            TabControl1.TabPages.RemoveAt(1)

            ' Languages is read from index 1 while the combo is 0-based, hence lvl - 1: a match on
            ' the second entry selects combo index 1, and with no match the first entry stays
            ' selected.
            Dim lvlCount As Integer = oLanguage.Languages.Count                     'load languages
            Dim ActiveLC As String = xlaGetSettingEX("Settings", "Language", "EN", False)
            Dim selLanguage As Integer = 0
            For lvl As Integer = 1 To lvlCount
                Dim sVal As String = oLanguage.Languages(lvl)   'EN=English, FR=Francais
                Dim ln As String = ""
                Dim lc As String = ""
                ' Each entry is added to the combo whole, and only its ln part is compared with
                ' the saved Language setting (default "EN").
                SplitNVP(sVal, "=", ln, lc)
                cmbLanguage.Items.Add(sVal)                     'Create the menu item
                If ln = ActiveLC Then
                    selLanguage = lvl - 1
                End If
            Next lvl
            ' Assigning SelectedIndex raises SelectedIndexChanged, which sets bReloadMenu; it is
            ' cleared again at the end of Initialize.
            cmbLanguage.SelectedIndex = selLanguage

            ' With the white-label form loaded the language picker is hidden and the new-language
            ' button depends on bLanguageFilesExist and bVBIDE; otherwise the picker appears only
            ' when more than one language exists.
            If modWhiteLabel.frmWhiteLabel IsNot Nothing Then  'frmWhiteLabel is loaded
                cmdNewLanguage.Visible = (bLanguageFilesExist And bVBIDE)
                cmbLanguage.Enabled = False
                cmbLanguage.Visible = False
                lblLanguage.Visible = False
            Else
                cmdNewLanguage.Visible = False
                cmbLanguage.Enabled = (lvlCount > 1)
                cmbLanguage.Visible = (lvlCount > 1)
                lblLanguage.Visible = (lvlCount > 1)
            End If

            lblWhiteLabel.Visible = bVBIDE
            txtWhiteLabel.Visible = bVBIDE
            txtWhiteLabel.Text = WhiteLabelProductCode
            cmdWhiteLabel.Visible = bVBIDE

            lblInstalledExcelCulture.Visible = bVBIDE
            txtExcelCulture.Visible = bVBIDE
            ' Reading the palette and the calculation mode needs an active workbook; any failure
            ' is swallowed so the dialog still opens, leaving xlColors at 0 and the calculation
            ' label unchanged.
            Try
                For lColor As Integer = 1 To 54
                    xlColors(lColor) = CInt(CType(AddinModule.ExcelApp.ActiveWorkbook, Excel._Workbook).Colors(lColor))
                Next lColor
                With AddinModule.ExcelApp
                    Dim i As Excel.XlCalculation = .Calculation
                    'Calculation mode
                    Select Case i
                        Case Excel.XlCalculation.xlCalculationAutomatic
                            lblExcelCalcStatus.Text = aaMsg(3267, "Calculation Mode: Automatic", False)
                        Case Excel.XlCalculation.xlCalculationManual
                            lblExcelCalcStatus.Text = aaMsg(3268, "Calculation Mode: Manual", False)
                        Case Excel.XlCalculation.xlCalculationSemiautomatic
                            lblExcelCalcStatus.Text = aaMsg(3269, "Calculation Mode: Semi-Automatic", False)
                    End Select
                End With
            Catch exPal As Exception
            End Try

            ' IIf evaluates both branches, so aaMsg runs even when bTerminalServer is False.
            lblRemoteSession.Text = IIf(bTerminalServer, aaMsg(3404, "Remote Session", False), "")

            txtTagCharacter.Text = xlaTagColumnIndicator()
            chkDDSeparateSheets.Checked = xlaGetSettingChecked("Settings", "DDSeparateSheets", False)
            chkTagEntireRow.Checked = xlaGetSettingChecked("Settings", "TagEntireRow", False)
            chkTagBold.Checked = xlaGetSettingChecked("Settings", "TaggedFontWeight", False)

            txtMaxRowsForQuickStats.Text = xlaGetSetting("Settings", "MaxRowsForQuickStats", 1000, True)

            Dim lDays As Integer
            ' 0 means automatic updates are off; a stored 7 gives a ticked box, an enabled text
            ' box and the text "7".
            lDays = xlaGetSetting("Settings", "AutoUpdate", 0, True)
            If lDays = 0 Then
                chkAutoUpdate.Checked = False
                txtAutoUpdateFreq.Enabled = False
            Else
                chkAutoUpdate.Checked = True
                txtAutoUpdateFreq.Enabled = True
            End If
            txtAutoUpdateFreq.Text = CStr(lDays)

            chkLogging.Checked = xlaGetSettingChecked("Settings", "Logging", False)
            chkIndexExtra.Checked = xlaGetSettingChecked("Settings", "IndexExtra", True)
            chkExtendedMenus.Checked = xlaGetSettingChecked("Settings", "ExtendedMenus", True)
            chkDblClickSorts.Checked = xlaGetSettingChecked("Settings", "DoubleClickSorts", True)
            chkDblClickSortsConfirm.Checked = xlaGetSettingChecked("Settings", "DoubleClickSortsConfirm", True)
            chkDblClickTags.Checked = xlaGetSettingChecked("Settings", "DoubleClickTags", True)
            chkCommentLogging.Checked = xlaGetSettingChecked("Settings", "CommentLogging", False)
            chkDisableAccelerator.Checked = xlaGetSettingChecked("Settings", "DisableAccelerator", True)
            chkWarnOnRevert.Checked = xlaGetSettingChecked("Settings", "WarnOnRevert", True)

            chkShowExtensionsInRibbon.Checked = xlaGetSettingChecked("Settings", "ShowExtensionsInRibbon", False)
            ' The extensions-in-ribbon box is shown only for one specific ProductCode, but its
            ' value is still loaded and saved for every product.
            chkShowExtensionsInRibbon.Visible = (ProductCode = "GALVATOR")

            txtMaxWKBHistory.Text = xlaGetSetting("WorkbookHistory", "max", 25, True)

            txtMaxWorksheetShortcuts.Text = xlaGetSetting("Settings", "MaxWorksheetShortcuts", 50, True)

            txtExcelCulture.Text = xlaGetSetting("Settings", "ExcelCulture", "", False)

            ' The accelerator option is shown only when xlVersion is below 12.
            chkDisableAccelerator.Visible = (xlVersion < 12)
            ' Setting SelectedIndex and the Checked values above can raise change handlers that
            ' set bReloadMenu, so it is cleared here, after loading and before any user change.
            bReloadMenu = False
            Initializing = False

            Return True

        Catch ex As Exception
            bFrmOptionsOpen = False
            DebugPrint("Exception in frmOptions.Initialize: " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs for both Done and Cancel, so the dialog-open flag is always cleared and debug printing
    ''' is restored from bDelayedDebugPrint.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        adFormDispose(Me)
        bFrmOptionsOpen = False
        bDebugPrint = bDelayedDebugPrint
    End Sub

    ''' <summary>
    ''' Nothing is saved on Cancel; settings and globals keep their previous values.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each setting is both persisted and copied into its global where one exists, so most changes
    ''' take effect without restarting Excel.
    ''' </summary>
    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        'save settings
        Dim selVal As String = cmbLanguage.Text
        Dim ln As String = ""
        Dim lc As String = ""
        ' Only the ln part of the combo text is saved and applied, the same part Initialize
        ' compares when choosing the selected entry.
        SplitNVP(selVal, "=", ln, lc)
        xlaSaveSetting("Settings", "Language", ln)
        oLanguage.SetLanguage(ln)
        ' The help file path depends on the language, so it is recomputed right after SetLanguage.
        HELPFILE = oLanguage.FindLanguageCHM(ProductCode, LanguageCode, LanguagePrefix)

        xlaSaveSetting("Settings", "TagColumnIndicator", txtTagCharacter.Text)
        gTagColumnIndicator = txtTagCharacter.Text

        ' Val gives 0 for empty or non-numeric text, so "abc", "" or "-5" all fall back to 1000
        ' before saving.
        gMaxRowsForQuickStats = CInt(Val(txtMaxRowsForQuickStats.Text))
        If gMaxRowsForQuickStats <= 0 Then gMaxRowsForQuickStats = 1000
        xlaSaveSetting("Settings", "MaxRowsForQuickStats", gMaxRowsForQuickStats)

        xlaSaveSettingChecked("Settings", "DDSeparateSheets", chkDDSeparateSheets.Checked)

        xlaSaveSettingChecked("Settings", "ExtendedMenus", chkExtendedMenus.Checked)
        xlaSaveSettingChecked("Settings", "DoubleClickSorts", chkDblClickSorts.Checked)
        xlaSaveSettingChecked("Settings", "DoubleClickSortsConfirm", chkDblClickSortsConfirm.Checked)
        xlaSaveSettingChecked("Settings", "DoubleClickTags", chkDblClickTags.Checked)

        ' The text is saved as typed, then the workbook history menu is refreshed to use the new
        ' maximum.
        xlaSaveSetting("WorkbookHistory", "max", txtMaxWKBHistory.Text)
        'now update the actual menu
        oResources.WorkbookHistory.Refresh()

        xlaSaveSetting("Settings", "MaxWorksheetShortcuts", txtMaxWorksheetShortcuts.Text)
        ' The setting is stored as raw text while the global gets the value parsed by jwIntVal.
        MaxWorksheetShortcuts = jwIntVal(txtMaxWorksheetShortcuts.Text)

        xlaSaveSettingChecked("Settings", "Logging", chkLogging.Checked)
        xlaSaveSettingChecked("Settings", "CommentLogging", chkCommentLogging.Checked)
        xlaSaveSettingChecked("Settings", "DisableAccelerator", chkDisableAccelerator.Checked)
        xlaSaveSettingChecked("Settings", "IndexExtra", chkIndexExtra.Checked)

        xlaSaveSettingChecked("Settings", "ShowExtensionsInRibbon", chkShowExtensionsInRibbon.Checked)

        ' Logging is not applied here, because Handle_FormClosing overwrites bDebugPrint from
        ' bDelayedDebugPrint.
        If chkLogging.Checked Then
            bDelayedDebugPrint = True
        Else
            bDelayedDebugPrint = False
        End If
        bCommentLogging = chkCommentLogging.Checked
        bTagEntireRow = chkTagEntireRow.Checked
        bWarnOnRevert = chkWarnOnRevert.Checked

        xlaSaveSettingChecked("Settings", "TaggedFontWeight", chkTagBold.Checked)

        'No longer in use.  Removed the checkbox for using tag colors and the button for change the tag color
        xlaSaveSetting("Settings", "UnTaggedInteriorColorIndex", PalVB2XL(RGB(255, 255, 255)))
        ' PalVB2XL maps white and black to palette indexes; if Initialize could not read the
        ' palette no slot matches and 15 is stored.
        xlaSaveSetting("Settings", "UnTaggedFontColorIndex", PalVB2XL(RGB(0, 0, 0)))
        xlaSaveSetting("Settings", "UnTaggedFontWeight", 0)

        xlaSaveSettingChecked("Settings", "TagEntireRow", chkTagEntireRow.Checked)
        xlaSaveSettingChecked("Settings", "WarnOnRevert", chkWarnOnRevert.Checked)

        ' Unticked saves 0, the value Initialize reads as off; ticked saves the frequency text as
        ' typed.
        If chkAutoUpdate.Checked Then
            xlaSaveSetting("Settings", "AutoUpdate", txtAutoUpdateFreq.Text)
        Else
            xlaSaveSetting("Settings", "AutoUpdate", 0)
        End If

        xlaSaveSetting("Settings", "ExcelCulture", txtExcelCulture.Text)
        ExcelCulture = txtExcelCulture.Text

        ' The form is hidden before any menu reset so it is not on screen while xlAddinReset runs;
        ' DialogResult is set afterwards.
        Me.Hide()
        xlScreenRefresh(True)
        If bReloadMenu Then
            DebugPrint("Reloading menus")
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            adDoEvents()
            xlHourglass(True)
            xlAddinReset()
            xlHourglass(False)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Linear search of the cached palette: returns the first index from 1 to 54 whose colour
    ''' equals rgb, or 15 when none does.
    ''' </summary>
    Private Function PalVB2XL(ByVal rgb As Integer) As Integer

        For lColor As Integer = 1 To 54
            If xlColors(lColor) = rgb Then
                PalVB2XL = lColor
                Exit Function
            End If
        Next lColor
        PalVB2XL = 15
    End Function
    ''' <summary>
    ''' Inverse lookup: an index from 1 to 54 returns the cached colour, and any other value returns
    ''' black.
    ''' </summary>
    Private Function PalXL2VB(ByVal xlc As Integer) As Integer

        If xlc >= 1 And xlc <= 54 Then
            PalXL2VB = xlColors(xlc)
        Else
            PalXL2VB = RGB(0, 0, 0)
        End If
    End Function

    ''' <summary>
    ''' Any change to this box requests a menu reload at Done.
    ''' </summary>
    Private Sub chkDisableAccelerator_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisableAccelerator.CheckedChanged
        bReloadMenu = True
    End Sub

    Private Sub chkExtendedMenus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExtendedMenus.CheckedChanged
        bReloadMenu = True
    End Sub

    Private Sub cmbLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLanguage.SelectedIndexChanged
        bReloadMenu = True
    End Sub

    ''' <summary>
    ''' Uses Excel's own number-format dialog on a temporary sheet so the user picks a format
    ''' against a live date value.
    ''' </summary>
    Private Sub cmdDateFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDateFormat.Click
        'user can select the windows short date format, or enter the short date format manually into a cell.  We create the temporary sheet, pick a cell then enter the current date value
        '... and apply the pre-set format to the cell before using it.
        Dim LVBDate As Date

        'excel has a function to select a date format... we need to create a temp wksheet.. add the current date to it
        'then select it and format it.  Then copy the Excel format string and cleanup.

        Dim oWks As Excel.Worksheet
        ' A workbook is created only when none is active; keeping it in oWkbk ensures only that
        ' workbook is closed afterwards.
        Dim oWkbk As Excel.Workbook = Nothing
        If AddinModule.ExcelApp.ActiveWorkbook Is Nothing Then
            oWkbk = AddinModule.ExcelApp.Workbooks.Add()
        End If
        oWks = xlCreateTempSheet()
        oWks.Range("A1").Select()

        'Set the sample date
        LVBDate = Now()

        Dim OldFormat As String
        OldFormat = lblDateFormat.Text
        oWks.Range("A1").Value = aaMsg(2226, "Sample Date Value", False)
        oWks.Range("A2").Value = LVBDate
        ' The current label format is applied first so Excel's dialog opens with it preselected.
        oWks.Range("A2").NumberFormat = OldFormat
        oWks.Range("A1:A2").Columns.AutoFit()
        oWks.Range("A2").Select()
        ' The options form is hidden so Excel's modal dialog can be used, then shown and
        ' reselected once it returns.
        Me.Hide()
        ' Show returns True only when the user confirms, so the label keeps its old format on
        ' cancel.
        If AddinModule.ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFormatNumber).Show() Then
            lblDateFormat.Text = oWks.Range("A2").NumberFormat
        End If
        Me.Show()
        Me.Select()
        ' The temporary sheet is deleted whether or not a format was chosen.
        xlDeleteSheet(oWks)
        If oWkbk IsNot Nothing Then
            AddinModule.ExcelApp.DisplayAlerts = False
            ' Only the temporary workbook is closed. Alerts are off, so it is discarded without a
            ' save prompt.
            CType(oWkbk, Excel._Workbook).Close(False)
            AddinModule.ExcelApp.DisplayAlerts = True
        End If
    End Sub

    Private Sub cmdDefaultDateFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefaultDateFormat.Click
        ' The default comes from LocaleShortDate, the system short date format.
        lblDateFormat.Text = LocaleShortDate    'set the dateformat to the windows default
    End Sub

    ''' <summary>
    ''' Accepts only keys starting with "IA-"; the rest is split at its first "-" and both parts are
    ''' checked against values computed from today's date. On success AlwaysOnTop is saved,
    ''' optionally machine-wide with registration, and the dialog closes with OK.
    ''' </summary>
    Private Sub cmdDiag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDiag.Click
        If txtRID.Text.StartsWith("xxx") Then    'xxx is used to test expired trial
            Exit Sub
        Else
            If txtRID.Text.StartsWith("IA-") Then
                Dim newRID As String = Mid(txtRID.Text, 4)            'remove the IA-
                Dim loc As Integer = InStr(1, newRID, "-")
                ' loc below 2 means no dash or an empty first part, and the key is rejected.
                If loc < 2 Then
                    jwMsgBox(aaMsg(2227, "Invalid key", False), True)
                Else
                    Dim mm As Integer
                    Dim dm As String = jwVal(Mid(newRID, loc + 1))
                    Dim mny As String = jwVal(Mid(newRID, 1, loc - 1))
                    Dim yy As Integer : yy = Year(Now)
                    Dim dd As Integer
                    mm = Month(Now)
                    dd = Microsoft.VisualBasic.DateAndTime.Day(Now)
                    ' The accepted window covers today and the two previous day numbers of the
                    ' current month.
                    If (dm - 108650 = yy) And (mny = yy * mm * dd Or mny = yy * mm * (dd - 1) Or mny = yy * mm * (dd - 2)) Then
                        xlaSaveSetting("Settings", "AlwaysOnTop", "1")
                        If chkMachineWide.Checked Then
                            xlaSaveSettingEX("Settings", "AlwaysOnTop", "1")
                            RunRegisterAddinMachineWide(Mid(txtRID.Text, 4))
                        End If
                        jwMsgBox(aaMsg(2228, "Please restart Excel", False), True)
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    Else
                        jwMsgBox(aaMsg(2227, "Invalid key", False), True)
                    End If
                End If
            Else
                jwMsgBox(aaMsg(2227, "Invalid key", False), True)
            End If
        End If
    End Sub

    Private Sub cmdResetLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetLog.Click
        ' Errors are ignored so a missing log file does not raise, and the confirmation is shown
        ' either way.
        On Error Resume Next
        Kill(DebugLogFile)
        On Error GoTo 0
        jwMsgBox(aaMsg(3270, "Log file deleted", False), True)
    End Sub

    Private Sub cmdViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewLog.Click
        If Not isFile(DebugLogFile) Then
            jwMsgBox(aaMsg(3271, "Log file does not exist", False), True)
        Else
            ' Opens the log with its associated program; 1 is the normal-window show flag.
            Call ShellExecute(0, "open", DebugLogFile, "", "", 1)
        End If
    End Sub

    Private Sub chkAutoUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoUpdate.CheckedChanged
        txtAutoUpdateFreq.Enabled = chkAutoUpdate.Checked
    End Sub

    Private Sub cmdResetMenus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetMenus.Click
        ' Menus are removed now and only come back on the next Excel start, as the message says.
        oResources.UnloadAllMenus()
        jwMsgBox(THISAPPFULL & " " & aaMsg(3272, "menus removed. They will be reloaded the next time you start Excel.", False), True)
    End Sub

    Private Sub cmdNewLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewLanguage.Click
        'prompt for a new code
        Dim NewPrefix As String = ""
        Dim strDir As String
        ' Repeats until the code is unused; an empty answer, including Cancel, exits without
        ' creating anything. Only the Messages file is checked for an existing set.
        Do
            NewPrefix = InputBox("Enter a two character language code for the new language files", "New Language Files", "", -1, -1)
            If NewPrefix = "" Then Exit Sub
            strDir = PathAppend(UserFolder, THISAPP & ".Messages." & NewPrefix.ToUpper & ".txt")
            If isFile(strDir) Then
                MsgBoxDebugPrint("Files with the specified language code already exist", MsgBoxStyle.Exclamation)
            Else
                Exit Do
            End If
        Loop
        ' Uppercased here to match the file name checked in the loop and the entry added to the
        ' language list.
        NewPrefix = NewPrefix.ToUpper

        Dim NewName As String
        NewName = InputBox("Enter the name of the new language (example: French)", "New Language Files", "", -1, -1)
        ' Cancelling the name prompt exits before any file is copied.
        If NewName = "" Then Exit Sub

        CopyLangFileToMyDocs("Messages", NewPrefix)     'copy each of the new language files into the user's folder.
        CopyLangFileToMyDocs("Dialogs", NewPrefix)
        CopyLangFileToMyDocs("CommonDialogs", NewPrefix)
        CopyLangFileToMyDocs("Evaluation", NewPrefix)
        CopyLangFileToMyDocs("Expiration", NewPrefix)
        CopyLangFileToMyDocs("Menus", NewPrefix)
        CopyLangFileToMyDocs("Ribbon", NewPrefix)
        CopyLangFileToMyDocs("ExcelFunctions", NewPrefix)
        ' The master list lives in ProductPath and the user's editable copy in UserFolder.
        Dim vbListFile As String = PathAppend(ProductPath, THISAPP & ".languages.txt")
        Dim xlListFile As String = PathAppend(UserFolder, THISAPP & ".languages.txt")
        ' The user list is seeded from the master list once; the new "code=name" line is then
        ' appended.
        If Not isFile(xlListFile) Then
            jwFileCopy(vbListFile, xlListFile)  'if the file doesn't exist, copy the master list to the user folder.
        End If
        SaveTextFile(xlListFile, NewPrefix & "=" & NewName & vbNewLine, True)
        MsgBoxDebugPrint("A new set of language files has been copied to " & UserFolder, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' Always copies from the English master: ("Menus", "FR") copies THISAPP.Menus.EN.txt from
    ''' ProductPath to THISAPP.Menus.FR.txt in UserFolder.
    ''' </summary>
    Private Sub CopyLangFileToMyDocs(ByVal lngFile As String, ByVal newLC As String)
        Dim mstrFile As String 'master file
        Dim newFile As String 'language file
        mstrFile = PathAppend(ProductPath, THISAPP & "." & lngFile & ".EN.txt")
        newFile = PathAppend(UserFolder, THISAPP & "." & lngFile & "." & newLC & ".txt")
        Call jwFileCopy(mstrFile, newFile)
    End Sub

    Private Sub cmdEnableAutomation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnableAutomation.Click
        ' Registers the add-in's automation entry for Excel; the change is read only when Excel
        ' restarts.
        Dim setting As New clsRegisterOfficeCOMAddin("Excel", "WelleRia.AddinModule", False)
        setting.EnableAutomationAddin()
        MsgBoxDebugPrint("HKCU\Software\Microsoft\Office\Excel\...\Options updated. Restart Excel for change to take effect.", MsgBoxStyle.Exclamation)
    End Sub

    Private Sub cmdResetWindows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetWindows.Click
        On Error Resume Next
        ' &H80000001 is HKEY_CURRENT_USER; errors are ignored so a missing section still ends with
        ' the confirmation.
        DeleteRegistrySettingSection("WindowPositions", &H80000001)
        On Error GoTo 0
        jwMsgBox(aaMsg(3326, "Window positions reset", False), True)
    End Sub

    Private Sub cmdWhiteLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWhiteLabel.Click
        ' An empty code is ignored; after SetWhiteLabel the form's resources are reloaded and the
        ' help gallery ribbon control is invalidated so both show the new label.
        If txtWhiteLabel.Text = "" Then Exit Sub
        SetWhiteLabel(txtWhiteLabel.Text)
        LoadFormResources(Me)
        oAddin.InvalidateRibbonControl("adHelpGallery")
    End Sub


End Class
