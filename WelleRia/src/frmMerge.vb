' Provides the dialog that merges a primary worksheet with a second worksheet on shared group
' columns, either as an exact merge or as a fuzzy match, and can also splice the matched
' second-sheet columns back into the primary sheet. Initialize must run first: it picks the second
' sheet (from replayed macro parameters or by prompting) and fills the column lists, sort combos
' and saved options. cmdDone_Click then validates the choices and loads the clsMerge object with
' both schemas, keys, columns and options. It runs the merge, formats or relocates the result, and
' records the run through EmitScript. The checkbox handlers keep insert, append and fuzzy modes
' mutually exclusive.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic

Public Class frmMerge
	
    ''' <summary>
    ''' Key under which this form's script and settings are emitted and looked up, shared by
    ''' EmitScript, EmitSettings and the settings menu.
    ''' </summary>
    Const SettingsType As String = "Merge"
	
    Dim nRequiredFields As Integer
    ''' <summary>
    ''' Names of the checked first-sheet columns, filled 1-based by EmitScript; Initialize sizes it
    ''' to xlaMaxCols so every column can fit.
    ''' </summary>
    Dim RequiredFields() As String
	
    ''' <summary>
    ''' Schema of the primary sheet; wksSchemaJ is bound to the join output after a merge, and Join
    ''' carries the merge setup between cmdDone_Click steps.
    ''' </summary>
    Dim wksSchema As New clsWorksheetSchema
    Dim wksSchemaJ As New clsWorksheetSchema
    Dim Join As New clsMerge

    Dim SensyLower As Integer
    Dim SensyUpper As Integer
    Dim MaxMatches As Integer

    ''' <summary>
    ''' Holds the four output-option checkboxes in slots 0 to 3, read late-bound (Option Strict Off)
    ''' so cmdDone_Click can loop over them by index.
    ''' </summary>
    Dim MergeOptions(4) As Object
    ''' <summary>
    ''' Column of the selection when the form opened; the insert path places the second-sheet
    ''' columns starting here.
    ''' </summary>
    Dim InsertColumn As Integer = 0
	
    Dim Initializing As Boolean = True
	
    Function Initialize() As Boolean
	
        Dim col As Integer

        Initialize = False

        ' Everything after the form setup relies on the primary schema describing the active
        ' sheet; a failure returns False with nothing shown.
        If Not modForms.adFormInitialize(Me, True) Then Exit Function
	
        If Not wksSchema.Init("", "", False, False, True) Then Exit Function
	
        ' From here on, errors are suppressed for the rest of the function, so each step that can
        ' fail checks Err.Number or its own result explicitly.
        On Error Resume Next

        ReDim RequiredFields(modExcelUtils.xlaMaxCols)

        'get the pmt and secondary sheet for the merge
        Dim aReplayParams() As String
        ' On macro replay the parameters hold "workbook full path|sheet name", the same string
        ' EmitScript writes through ScriptEmitFormLoad; index 1 is the path and index 2 the sheet.
        If gMacroFormParameters <> "" Then
            aReplayParams = modStringUtils.ParseString(gMacroFormParameters, "|", 2)
            Dim sWb As Excel.Workbook = Nothing
            Err.Clear()
            ' An already open workbook is reused rather than reopened; if opening fails, control
            ' falls back to the interactive sheet picker.
            If xlIsWorkbookOpen(modFileSystemUtils.FileNameOf(aReplayParams(1)), modFileSystemUtils.PathOf(aReplayParams(1))) Then
                sWb = AddinModule.ExcelApp.Workbooks.Item(modFileSystemUtils.FileNameOf(aReplayParams(1)))
            Else
                sWb = AddinModule.ExcelApp.Workbooks.Open(aReplayParams(1))
                If Err.Number Then GoTo sget
            End If
            If Not sWb Is Nothing Then
                Err.Clear()
                sWb.Worksheets(aReplayParams(2)).Activate()
                ' Activating the recorded sheet without error skips the picker and goes straight
                ' to binding the second schema.
                If Err.Number = 0 Then GoTo sset
            End If
        End If
sget:
        'get the pmt and secondary sheet for the merge
        If Not xlSelectWorksheet(aaMsg(2212, "Select A Sheet To Merge With ", False) & wksSchema.sSheetName, wksSchema, "", False, True, False, True, "", "") Then
            gModalFormDone = True
            Exit Function
        End If
	
sset:
        ' Binds the second schema to whichever sheet is now active; if that fails, or the same
        ' book and sheet as the primary was chosen, the user is sent back to the picker.
        If Not wksSchemaS.Init("", "", False, False, True) Then GoTo sget
        If wksSchemaS.sBookName = wksSchema.sBookName And _
            wksSchemaS.sSheetName = wksSchema.sSheetName Then
            Call jwMsgBox(aaMsg(2213, "You must select a different worksheet.", False), True)
            GoTo sget
        End If
        ' Switches back to the primary sheet after the second sheet was activated for selection.
        wksSchema.Activate()
        Initializing = True

        'get the pmt and secondary headings
        lblPSheet.Text = aaMsg(1970, "Sheet1: ", False) & wksSchema.sSheetName
        lblSSheet.Text = aaMsg(1971, "Sheet2: ", False) & wksSchemaS.sSheetName
	
        cmbPSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbSSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbTSortCol.Items.Add(aaMsg(1771, "None", False))
	
        ' List position i-1 corresponds to primary column i; cmdDone_Click relies on this mapping
        ' when it turns checked items into column numbers. All three group combos start with
        ' "None" at index 0 followed by the primary's columns.
        For col = 1 To wksSchema.nDataCols()
            cmbPSortCol.Items.Add(wksSchema.ColumnName(col, False))
            cmbSSortCol.Items.Add(wksSchema.ColumnName(col, False))
            cmbTSortCol.Items.Add(wksSchema.ColumnName(col, False))
            lstSheet1Columns.Items.Add(wksSchema.ColumnName(col, False))
        Next col
        ' The lower combo holds 0 to 10 and the upper combo 1 to 10, so a saved lower index equals
        ' its value while an upper index n shows n+1; the default upper index 5 displays 6.
        For col = 0 To 10
            cmbSensyLower.Items.Add(col)
            If col > 0 Then cmbSensyUpper.Items.Add(col)
        Next col
        cmbSensyLower.SelectedIndex = xlaGetSetting("Settings", "FuzzyLower", 1, True)
        cmbSensyUpper.SelectedIndex = xlaGetSetting("Settings", "FuzzyUpper", 5, True)
        txtMaxMatches.Text = xlaGetSetting("Settings", "FuzzyMaxMatched", 5, True)
        chkSheet1Match.Checked = xlaGetSettingChecked("Settings", "MergeOptions0", True)
        chkSheet1NoMatch.Checked = xlaGetSettingChecked("Settings", "MergeOptions1", True)
        chkSheet2Match.Checked = xlaGetSettingChecked("Settings", "MergeOptions2", False)
        chkSheet2NoMatch.Checked = xlaGetSettingChecked("Settings", "MergeOptions3", False)
        chkInsertMergedData.Checked = xlaGetSettingChecked("Settings", "InsertMergedData", False)

        ' The order here fixes the option numbers: slot k is passed to Join.SetOption as option
        ' k+1.
        MergeOptions(0) = chkSheet1Match
        MergeOptions(1) = chkSheet1NoMatch
        MergeOptions(2) = chkSheet2Match
        MergeOptions(3) = chkSheet2NoMatch

        'default is to check all fields for data
        Call cmdPCheckAll_Click(Nothing, Nothing)

        ' The second sheet's list likewise maps position i-1 to second-sheet column i; its items
        ' start unchecked.
        For col = 1 To wksSchemaS.nDataCols()
            lstSheet2Columns.Items.Add(wksSchemaS.ColumnName(col, False))
        Next col

        'preset groupby to none
        cmbPSortCol.SelectedIndex = 0
        cmbSSortCol.SelectedIndex = 0
        cmbTSortCol.SelectedIndex = 0

        ' Recent group choices are restored in cascade: the second group combo is restored only if
        ' the first is not "None", and the third only if the second is not "None".
        Dim mrc As Integer
        mrc = GetMostRecentComboboxIndex(Me, cmbPSortCol)
        cmbPSortCol.SelectedIndex = mrc
        If cmbPSortCol.SelectedIndex > 0 Then
            mrc = GetMostRecentComboboxIndex(Me, cmbSSortCol)
            cmbSSortCol.SelectedIndex = mrc
            If cmbSSortCol.SelectedIndex > 0 Then
                mrc = GetMostRecentComboboxIndex(Me, cmbTSortCol)
                cmbTSortCol.SelectedIndex = mrc
            End If
        End If
        chkInsertMergedData.Visible = True
        InsertColumn = AddinModule.ExcelApp.Selection.Column

        Initializing = False

        Initialize = True
	
    End Function
	
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        adFormDispose(Me, True)
    End Sub
	
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the dialog, configures Join, runs an exact or fuzzy merge into a new, chosen or
    ''' temporary sheet, then post-processes the result and records the run. Any failed check shows
    ''' a message and returns with the form still open.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click

        Dim ix As Integer

        Dim nCombinedCols As Integer
        Dim ocsheet As Excel.Worksheet

        Dim Append As Boolean
        Dim OutRange As String
        Dim summary As String

        Dim i As Integer

        ' Both sheets may have been closed while the dialog was open, so each is checked before
        ' use.
        If Not wksSchema.IsSheetOpen Then
            Call jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If
        If Not wksSchemaS.IsSheetOpen Then
            Call jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If

        ' Insert mode is forced to the same fixed options the checkbox handler sets, so the insert
        ' path always runs as a non-appending exact merge that keeps all primary rows.
        If chkInsertMergedData.Checked Then
            chkAppendOutputToSheet.Checked = False
            chkFuzzy.Checked = False
            chkSheet1Match.Checked = True
            chkSheet1NoMatch.Checked = True
            chkSheet2Match.Checked = False
            chkSheet2NoMatch.Checked = False
        End If

        ' If no option box is checked the loop runs to completion and leaves ix at 5, which the
        ' next test catches.
        For ix = 1 To 4
            If MergeOptions(ix - 1).Checked Then Exit For
        Next ix
        If ix > 4 Then
            Call jwMsgBox(aaMsg(2214, "You must select at least one of the output option checkboxes", False), True)
            Exit Sub
        End If

        'verify fields are checked on each sheet
        If lstSheet1Columns.CheckedItems.Count = 0 Then
            Call jwMsgBox(aaMsg(2215, "You must select at least one column from the first sheet", False), True)
            Exit Sub
        End If

        If lstSheet2Columns.CheckedItems.Count = 0 Then
            Call jwMsgBox(aaMsg(2216, "You must select at least one column from the second sheet", False), True)
            Exit Sub
        End If
	
        'setup the merge
        Join.pSchema = wksSchema
        Join.sSchema = wksSchemaS
        Join.pKeys.Clear()
        Join.sKeys.Clear()

        ' Every option is set explicitly, true or false, so choices from an earlier run on the
        ' same Join object do not carry over.
        For ix = 1 To 4
            If MergeOptions(ix - 1).Checked Then
                Join.SetOption(ix, True)
            Else
                Join.SetOption(ix, False)
            End If
        Next ix

        'check the group fields
        If Not modUtils.CheckAndSetGroupFields(Me, Join.pKeys, wksSchema, False, False) Then Exit Sub
        If Not modUtils.CheckAndSetGroupFields(Me, Join.sKeys, wksSchemaS, False, False) Then Exit Sub

        If chkFuzzy.Checked Then
            ' With errors suppressed, a value that fails to convert leaves the field at whatever
            ' it held before, from an earlier run or zero.
            On Error Resume Next
            SensyLower = jwVal(cmbSensyLower.Text)
            SensyUpper = jwVal(cmbSensyUpper.Text)
            MaxMatches = jwVal(txtMaxMatches.Text)
            On Error GoTo 0
            ' The minimum difference must lie between 0 and the maximum; for example lower 3 with
            ' upper 2 is rejected.
            If SensyLower < 0 Or SensyLower > SensyUpper Then
                Call jwMsgBox(aaMsg(2831, "Minimum difference for a fuzzy match must be between 0 and the maximum specified difference", False), True)
                Exit Sub
            End If
            If MaxMatches < 0 Then
                Call jwMsgBox(aaMsg(2832, "Maximum number of matches must be set to a value greater than or equal to 0.", False), True)
                Exit Sub
            End If
        End If

        ' A zero column number means a secondary key was not found on the second sheet; the user
        ' gets one chance to pick replacement group columns, then the next loop rechecks and
        ' aborts if any are still missing.
        For i = 1 To Join.sKeys.nKeys
            If Join.sKeys.ColumnNo(i) = 0 Then
                Call jwMsgBox( _
                    aaMsg(2217, "Sheet ", False) & _
                    wksSchemaS.sSheetName & _
                    aaMsg(1976, " does not contain all of the group columns you specified for ", False) & _
                    wksSchema.sSheetName & _
                    vbLf & vbLf & _
                    aaMsg(2868, "Please select the group fields to use from the secondary worksheet", False), _
                    True)
                If Not SelectGroupColumnsEX(wksSchemaS, Join.sKeys) Then Exit Sub
                Exit For
            End If
        Next i
        For i = 1 To Join.sKeys.nKeys
            If Join.sKeys.ColumnNo(i) = 0 Then
                Call jwMsgBox( _
                    aaMsg(2217, "Sheet ", False) & _
                    wksSchemaS.sSheetName & _
                    aaMsg(1976, " does not contain all of the group columns you specified for ", False) & _
                    wksSchema.sSheetName, _
                    True)
                Exit Sub
            End If
        Next i

        Join.pCols.Clear()
        ' Checked columns become payload columns except the tag column and the key columns; for
        ' example, with tag column 1 and key column 2, checking columns 1, 2 and 3 adds only
        ' column 3.
        For i = 1 To lstSheet1Columns.Items.Count
            If lstSheet1Columns.GetItemChecked(i - 1) Then
                If i <> wksSchema.nTagColumn And i <> Join.pKeys.ColumnNo(1) And i <> Join.pKeys.ColumnNo(2) And i <> Join.pKeys.ColumnNo(3) Then
                    Join.pCols.Add(i)
                End If
            End If
        Next i

        Join.sCols.Clear()
        For i = 1 To lstSheet2Columns.Items.Count
            If lstSheet2Columns.GetItemChecked(i - 1) Then
                If i <> wksSchemaS.nTagColumn And i <> Join.sKeys.ColumnNo(1) And i <> Join.sKeys.ColumnNo(2) And i <> Join.sKeys.ColumnNo(3) Then
                    Join.sCols.Add(i)
                End If
            End If
        Next i
        ' The merge needs at least one non-key second-sheet column to bring across, even if key
        ' columns were checked.
        If Join.sCols.nColumns = 0 Then
            Call jwMsgBox(aaMsg(2218, "You must select at least one non-group column from the second sheet", False), True)
            Exit Sub
        End If
	
        'check to see if the output will fit (or make sure we don't goover and truncate join fields)
        nCombinedCols = Join.pKeys.nKeys + Join.pCols.nColumns + Join.sCols.nColumns
        If nCombinedCols > xlaMaxCols() Then
            Call jwMsgBox(aaMsg(2219, "You can have a maximum of ", False) & xlaMaxCols() & aaMsg(2220, " columns in a worksheet. ", False) & aaMsg(2221, "Your combined column total is ", False) & nCombinedCols, True)
            Exit Sub
        End If

        Append = False
        If chkAppendOutputToSheet.Checked Then Append = True

        Call xlScreenRefresh(False, False, False)

        If chkFuzzy.Checked Then
            ' An empty result means no output sheet was chosen; the dialog is shown again with
            ' screen updating restored.
            OutRange = wksSchema.SelectSheet(aaMsg(2841, "FuzzyMatched", False), Append, "", False)
        Else
            OutRange = wksSchema.SelectSheet(aaMsg(2222, "Merged", False), Append, "", False)
        End If
        If OutRange = "" Then
            Me.Show()
            Call xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If

        ' Settings are saved only after an output sheet is chosen, so cancelling at that prompt
        ' keeps the previous settings.
        SaveMostRecentComboboxIndex(Me, cmbPSortCol)
        SaveMostRecentComboboxIndex(Me, cmbSSortCol)
        SaveMostRecentComboboxIndex(Me, cmbTSortCol)

        xlaSaveSetting("Settings", "FuzzyLower", cmbSensyLower.SelectedIndex)
        xlaSaveSetting("Settings", "FuzzyUpper", cmbSensyUpper.SelectedIndex)
        xlaSaveSetting("Settings", "FuzzyMaxMatched", txtMaxMatches.Text)

        xlaSaveSetting("Settings", "MergeOptions0", MergeOptions(0).Checked)
        xlaSaveSetting("Settings", "MergeOptions1", MergeOptions(1).Checked)
        xlaSaveSetting("Settings", "MergeOptions2", MergeOptions(2).Checked)
        xlaSaveSetting("Settings", "MergeOptions3", MergeOptions(3).Checked)

        xlaSaveSettingChecked("Settings", "InsertMergedData", chkInsertMergedData.Checked)

        xlAddinStatus = 2

        xlActivateSelectedSheet("", "")

        ocsheet = Nothing

        ' When appending, the merge writes to a temporary sheet and the remembered active sheet
        ' later receives a copy of the result.
        If Append Then
            ocsheet = AddinModule.ExcelApp.ActiveSheet
            Join.OutputSheet = xlCreateTempSheet
        Else
            Join.OutputSheet = AddinModule.ExcelApp.ActiveSheet
        End If

        summary = ""
        If chkFuzzy.Checked Then
            summary = THISAPP & aaMsg(2842, " Fuzzy Match", False) & vbLf
            summary = summary & lblPSheet.Text & vbLf
            summary = summary & lblSSheet.Text & vbLf
            summary = summary & aaMsg(2843, "Match Columns:", False) & " " & Join.pKeys.FieldList(",", wksSchema, False) & vbLf
            summary = summary & aaMsg(2844, "Minimum Difference:", False) & " " & SensyLower & vbLf
            summary = summary & aaMsg(2845, "Maximum Difference:", False) & " " & SensyUpper & vbLf
            summary = summary & aaMsg(2846, "Maximum Matches:", False) & " " & MaxMatches & vbLf
            ix = Join.FuzzyMatch(SensyLower, SensyUpper, MaxMatches, True)
        Else
            summary = THISAPP & aaMsg(2223, " Merge Sheets", False) & vbLf
            summary = summary & lblPSheet.Text & vbLf
            summary = summary & lblSSheet.Text & vbLf
            summary = summary & aaMsg(2224, "GroupBy ", False) & Join.pKeys.FieldList(",", wksSchema, True) & vbLf
            ' The specialised MergeEX runs only for "all primary rows, matched or not, and no
            ' second-sheet-only rows", the combination insert mode forces; every other combination
            ' uses Merge.
            If MergeOptions(0).Checked And MergeOptions(1).Checked And Not MergeOptions(2).Checked And Not MergeOptions(3).Checked Then
                ix = Join.MergeEX(True)
            Else
                ix = Join.Merge(True)
            End If
        End If

        ' The merge or fuzzy-match result is held in ix; a zero result skips formatting and
        ' post-processing, but the run is still recorded and the dialog closes.
        If ix Then

            ' wksSchemaJ is bound to the join output, which the following code treats as the
            ' active sheet after the merge.
            If wksSchemaJ.Init("", "", False, True, True) Then
                summary = summary & aaMsg(1796, "# Rows: ", False) & wksSchemaJ.nRows & vbLf
                With wksSchemaJ
                    summary = summary & "//"
                    .FormatSheet(1, 1, True, summary, True, True, True, True, False)
                    .ConditionalFormat(False)
                    If Not chkFuzzy.Checked And chkInsertMergedData.Checked Then
                        'Insert the new data into the existing sheet.  The join sheet is sorted as follows:  
                        '   The first "PKeys.nKeys" columns are the join fields
                        '   After the PKeys there are the original columns in wksSchema
                        '   Then finally there are wksSchemaS.nCols() - (PKeys.nKeys + SkeysnKeys()) columns of data from sheet2 that were appended to the join sheet.
                        '   We sort the data with the PKeys to put the matched data side by side.
                        Dim FromCol As Integer
                        Dim ToRange As String
                        Dim FromRange As String
                        wksSchema.Sort(Join.pKeys, True, Nothing, False)  'Resort the input sheet with the pKeys so we should match the same sorting as the output file
                        ' Example: 1 key and 3 primary payload columns put the first second-sheet
                        ' column at join column 5, and the copied block spans the second-sheet
                        ' columns from there.
                        FromCol = Join.pKeys.nKeys + Join.pCols.nColumns + 1
                        'the data to copy comes from the joined sheet which is wksSchemaJ.sheet
                        FromRange = xlMakeRange(1, FromCol, wksSchema.nRows, FromCol + Join.sCols.nColumns - 1)
                        ' The target block starts at the column captured from the selection in
                        ' Initialize and has the same width as the copied block.
                        ToRange = xlMakeRange(1, InsertColumn, wksSchema.nRows, InsertColumn + Join.sCols.nColumns - 1)
                        ' Blank columns are inserted first so existing primary columns shift right
                        ' instead of being overwritten; column widths are then copied one by one
                        ' from the join sheet.
                        If wksSchema.InsertBlankColumns(InsertColumn, Join.sCols.nColumns) Then
                            wksSchemaJ.Range(FromRange).Copy(wksSchema.Range(ToRange))
                            For i = 1 To Join.sCols.nColumns
                                wksSchema.Range(xlMakeCellRange(1, InsertColumn + i - 1)).ColumnWidth = _
                                            wksSchemaJ.Range(xlMakeCellRange(1, FromCol + i - 1)).ColumnWidth
                            Next
                        End If
                        wksSchema.Activate()
                        'Delete the column titled OriginalRow
                        wksSchema.Init("", "", False, True, True)
                        wksSchema.SortByColumn(aaMsg(2289, "OriginalRow", False), "", "", False)
                        wksSchema.DeleteColumn(aaMsg(2289, "OriginalRow", False))
                        ' The join sheet is removed because its data now lives in the primary
                        ' sheet.
                        xlDeleteSheet(wksSchemaJ.Sheet)
                    Else
                        If Append Then
                            wksSchemaJ.CopySheet(ocsheet, _
                                             True, _
                                             True, _
                                             True, _
                                             True, _
                                             False)
                        End If
                    End If
                End With
            End If
        End If
        EmitScript()

        'enable sheet processing
        oResources.SetCurrentSheet("")

        xlAddinStatus = 3
	
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Records this run as a replayable script: the checked primary columns and key columns as
    ''' requirements, the second sheet's location, the control states and a Done click. gMacroRecord
    ''' is set only while the script is written.
    ''' </summary>
    Private Sub EmitScript()
		Dim i As Integer
		Dim ReuseCheckboxList As String
		Dim PKeys() As Integer

        gMacroRecord = True

		Call ScriptEmitInit(SettingsType, False)
		
		nRequiredFields = 0
		' Checked items are stored from index 1 upward; the array must already be sized, which
		' Initialize does.
		For i = 0 To lstSheet1Columns.Items.Count - 1
			If lstSheet1Columns.GetItemChecked(i) Then
				nRequiredFields = nRequiredFields + 1
				RequiredFields(nRequiredFields) = lstSheet1Columns.Items.Item(i).ToString
			End If
		Next i
        ' All three key slots are passed even when fewer keys are in use; the count nKeys goes
        ' alongside them.
        PKeys = { _
         Join.pKeys.ColumnNo(1), _
         Join.pKeys.ColumnNo(2), _
         Join.pKeys.ColumnNo(3)}
		ScriptEmitRequiredFieldsEX(nRequiredFields, RequiredFields, Join.pKeys.nKeys, PKeys, wksSchema, False)
		
		' Writes "full path|sheet name", the format Initialize splits when gMacroFormParameters is
		' set on replay.
		ScriptEmitFormLoad(SettingsType, wksSchemaS.Sheet.Parent.FullName & "|" & wksSchemaS.sSheetName)
		
		ReuseCheckboxList = ""
		' The fuzzy controls are named in this list only when fuzzy matching is off for this run.
		If Not chkFuzzy.Checked Then
			ReuseCheckboxList = "chkFuzzy,cmbSensyLower,cmbSensyUpper,txtMaxMatches"
		End If
		Call ScriptEmitFormControls(Me, ReuseCheckboxList, False)
		ScriptEmitButtonClick("Done")
		
        gMacroRecord = False
		Call ScriptEmitFinit("", False)
	
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        Call ShowSettingsMenu(Me, SettingsType)
    End Sub

    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call DisplayHelpTopic("")
    End Sub

    ''' <summary>
    ''' Checks every first-sheet column; Initialize calls this directly so all primary columns start
    ''' selected.
    ''' </summary>
    Private Sub cmdPCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPCheckAll.Click
        Dim ix As Integer
	
        For ix = 1 To lstSheet1Columns.Items.Count
            lstSheet1Columns.SetItemChecked(ix - 1, True)
        Next ix
        lstSheet1Columns.SelectedIndex = 0
    End Sub

    Private Sub cmdPCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPCheckNone.Click
        Dim ix As Integer
	
        For ix = 1 To lstSheet1Columns.Items.Count
            lstSheet1Columns.SetItemChecked(ix - 1, False)
        Next ix
        lstSheet1Columns.SelectedIndex = 0
	
    End Sub

    Private Sub cmdSCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSCheckAll.Click
        Dim ix As Integer
	
        For ix = 1 To lstSheet2Columns.Items.Count
            lstSheet2Columns.SetItemChecked(ix - 1, True)
        Next ix
        lstSheet2Columns.SelectedIndex = 0
	
    End Sub

    Private Sub cmdSCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSCheckNone.Click
        Dim ix As Integer
	
        For ix = 1 To lstSheet2Columns.Items.Count
            lstSheet2Columns.SetItemChecked(ix - 1, False)
        Next ix
        lstSheet2Columns.SelectedIndex = 0
	
    End Sub

    ''' <summary>
    ''' Fuzzy mode turns insert mode off and enables its difference and match-count inputs; turning
    ''' it off only disables those inputs.
    ''' </summary>
    Private Sub chkFuzzy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFuzzy.CheckedChanged
        If chkFuzzy.Checked Then
            chkInsertMergedData.Checked = False
            cmbSensyLower.Enabled = True
            cmbSensyUpper.Enabled = True
            txtMaxMatches.Enabled = True
        Else
            cmbSensyLower.Enabled = False
            cmbSensyUpper.Enabled = False
            txtMaxMatches.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Insert mode turns off append and fuzzy and forces the option set that routes cmdDone_Click
    ''' to MergeEX: keep matched and unmatched primary rows, drop second-sheet rows.
    ''' </summary>
    Private Sub chkInsertMergedData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInsertMergedData.CheckedChanged
        If chkInsertMergedData.Checked Then
            chkAppendOutputToSheet.Checked = False
            chkFuzzy.Checked = False
            chkSheet1Match.Checked = True
            chkSheet1NoMatch.Checked = True
            chkSheet2Match.Checked = False
            chkSheet2NoMatch.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Appending output to a sheet and inserting into the primary sheet are exclusive, so checking
    ''' append clears insert.
    ''' </summary>
    Private Sub chkAppendOutputToSheet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAppendOutputToSheet.CheckedChanged
        If chkAppendOutputToSheet.Checked Then
            chkInsertMergedData.Checked = False
        End If
    End Sub
End Class
