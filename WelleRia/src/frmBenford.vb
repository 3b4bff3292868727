' Runs a Benford-style digit analysis on one numeric column of the current worksheet and writes
' result tables, optional charts and drill-down hyperlinks to an output sheet. Initialize fills
' the dialog from saved settings and the worksheet schema. cmdDone_Click checks the choices and
' loads the column into an array, sorted by the chosen group columns when grouping is on. It
' passes that array to BenfordInitData, then for each subset runs each selected test routine
' followed at once by its matching ...Output method. The output methods read module-level results
' such as benDigitc, BenfordSummed or BenfordProfile that the preceding test call filled, so a
' test and its output must stay paired and in that order. They all share the Writer, Keys and
' DetailsColumn fields.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic

Public Class frmBenford

    ''' <summary>
    ''' Settings key shared by ShowSettingsMenu, ScriptEmitFormSettings and the script emitter, so
    ''' saved settings and recorded scripts for this dialog are filed under one name.
    ''' </summary>
    Private Const SettingsType As String = "Benford"

    ''' <summary>
    ''' Stays True until Initialize reaches its success branch, so the checkbox CheckedChanged
    ''' handlers ignore the changes Initialize makes while loading saved values.
    ''' </summary>
    Private Initializing As Boolean = True
    ''' <summary>
    ''' One writer serves every run; wksInitEx in cmdDone_Click binds it to BSheet, and its wksRow
    ''' is the current output row that every output method reads and advances.
    ''' </summary>
    Private Writer As New clsExcelWriter
    ''' <summary>
    ''' Holds Range.Value of the loaded cells, a 1-based two-dimensional array of rows by columns:
    ''' the key columns plus the amount when grouping, only the amount column otherwise.
    ''' </summary>
    Private Data As Object
    ''' <summary>
    ''' Count of data rows below the header row, worksheet endRow minus one.
    ''' </summary>
    Private nRows As Integer
    ''' <summary>
    ''' Width of Data: one column per group key plus the amount column.
    ''' </summary>
    Private nCols As Integer
    ''' <summary>
    ''' Group-by columns for the run, recreated in cmdDone_Click. The hyperlink helpers also use its
    ''' KeyValues as scratch space, writing the current subset's values there before each
    ''' KeyFieldValueList call.
    ''' </summary>
    Private Keys As clsSortColumns
    ''' <summary>
    ''' Column list holding only the amount column; SortToSheet receives it alongside the key
    ''' columns.
    ''' </summary>
    Private Cols As New clsColumns

    ''' <summary>
    ''' Positions in chkTests, one per test on the whole column; SetupCheckBoxControlArrays fills
    ''' positions 0 to 5 from the matching checkboxes.
    ''' </summary>
    Private Const benFirstDigitTest As Integer = 0
    Private Const benSecondDigitTest As Integer = 1
    Private Const benFirstTwoDigitsTest As Integer = 2
    Private Const benFirstThreeDigitsTest As Integer = 3
    Private Const benLastTwoDigitsTest As Integer = 4
    Private Const benNumberDuplicationTest As Integer = 5

    ''' <summary>
    ''' Positions in chkSubsetTests; SetupCheckBoxControlArrays sets and counts only positions 0 to
    ''' 3.
    ''' </summary>
    Private Const benSubsetNFFTest As Integer = 0
    Private Const benSubsetNumberDuplicationTest As Integer = 1
    Private Const benSubsetRoundNumbersTest As Integer = 2
    Private Const benSubsetRSFTest As Integer = 3
    Private Const benSubsetSSSTest As Integer = 4
    Private Const benSubsetSSDTest As Integer = 5

    ''' <summary>
    ''' Display names of the group columns, indexed 1 to the key count; GetSubsetDescription reads
    ''' them to build progress text.
    ''' </summary>
    Private KeyNames(6) As String
    ''' <summary>
    ''' Number of ticked tests, excluding stratification, as counted by SetupCheckBoxControlArrays.
    ''' </summary>
    Private nItemsChecked As Integer
    Private chkSubsetTests(6) As Boolean
    Private chkTests(6) As Boolean

    ''' <summary>
    ''' Name of the analysed column as listed in lstColumns; used in table titles, chart titles and
    ''' drill-down descriptions.
    ''' </summary>
    Private AmountFieldName As String

    ''' <summary>
    ''' Sheet receiving all output: a temporary sheet when the user picked a separate target,
    ''' otherwise the active sheet.
    ''' </summary>
    Private BSheet As Excel.Worksheet
    Private chartNo As Integer
    ''' <summary>
    ''' True until the first table that asks for a page break has been written, so no break is
    ''' inserted above the very first table.
    ''' </summary>
    Private bPage1 As Boolean

    ''' <summary>
    ''' First column of the test-specific detail cells, recomputed by every benfordTestOutputHeader
    ''' call and used by the output and hyperlink code that follows it.
    ''' </summary>
    Private DetailsColumn As Integer

    ''' <summary>
    ''' Critical multiplier applied in the upper and lower bound formulas, chosen from the
    ''' confidence level list in cmdDone_Click.
    ''' </summary>
    Private benfordCL As Double

    ''' <summary>
    ''' Returns True only through the success branch at the end; every early gate returns False, and
    ''' when no numeric column exists the function ends without a Return and so yields the default
    ''' False.
    ''' </summary>
    Public Function Initialize() As Boolean
        Dim cl As String
        Dim mult As String

        ' Each gate must pass in turn; a failure returns before any control is filled.
        If Not adFormInitialize(Me, True) Then Return False

        If Not wksSchema.Init("", "", False, False, True) Then Return False

        If Not ServiceLevelCheck(gServiceLevelFull) Then Return False

        ' Resets the page-break flag so the first table of this run gets no page break above it.
        bPage1 = True

        ' Clears the band count so it reflects only what SetBenfordStrataBands reads from the
        ' saved string; cmdDone_Click refuses stratification when fewer than two bands result.
        nBenfordStrataBands = 0

        ' The raw band and multiple strings are editable only under bVBIDE, but their Text is
        ' filled either way below.
        If bVBIDE Then
            txtBands.Visible = True
            txtMultiples.Visible = True
        Else
            txtBands.Visible = False
            txtMultiples.Visible = False
        End If

        ' load previous settings
        cl = xlaGetSetting("Settings", "BenfordStrata", "-9999999999|0|0|100|100|500|500|1000|1000|5000|5000|9999999999", False)
        ' The saved or default pipe-separated band string is parsed into the shared band table and
        ' echoed into txtBands.
        SetBenfordStrataBands(cl)
        txtBands.Text = cl

        mult = xlaGetSetting("Settings", "BenfordMultiples", "5|10|25|50|100", False)
        ' Same pattern for the round-number multiples, whose default list is 5, 10, 25, 50 and
        ' 100.
        SetBenfordMultiples(mult)
        txtMultiples.Text = mult

        ' The order of these six entries is what cmdDone_Click's Select Case maps to critical
        ' multipliers, so adding or reordering entries must be matched there.
        lstCL.Items.Add("70.00")
        lstCL.Items.Add("80.00")
        lstCL.Items.Add("90.00")
        lstCL.Items.Add("95.00")
        lstCL.Items.Add("98.00")
        lstCL.Items.Add("99.00")
        ' Restores the saved confidence index, defaulting to 3, the "95.00" entry.
        lstCL.SelectedIndex = xlaGetSetting("Settings", "BenfordConfidenceLevel", 3, True)

        chkChart.Checked = xlaGetSettingChecked("Settings", "ChartDA", True)
        chkCondensed.Checked = xlaGetSettingChecked("Settings", "DACondense", True)
        chkProfile.Checked = xlaGetSettingChecked("Settings", "DAStratify", True)

        ' Each sort combo starts with the "None" message so index 0 means no grouping;
        ' cmdDone_Click detects grouping by comparing the primary combo's text with the same
        ' message.
        lstColumns.Items.Clear()
        cmbPSortCol.Items.Clear()
        cmbSSortCol.Items.Clear()
        cmbTSortCol.Items.Clear()
        cmbPSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbSSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbTSortCol.Items.Add(aaMsg(1771, "None", False))

        ' Only numeric columns become candidates for analysis, but every column can be a group
        ' key, so combo index i matches schema column i with "None" at 0.
        For i As Integer = 1 To wksSchema.nDataCols
            If wksSchema.iColTypes(i) = CellValueType.xlaNumeric Then
                lstColumns.Items.Add(wksSchema.ColumnName(i, False))
            End If
            cmbPSortCol.Items.Add(wksSchema.ColumnName(i, False))
            cmbSSortCol.Items.Add(wksSchema.ColumnName(i, False))
            cmbTSortCol.Items.Add(wksSchema.ColumnName(i, False))
        Next i

        cmbPSortCol.SelectedIndex = 0
        cmbSSortCol.SelectedIndex = 0
        cmbTSortCol.SelectedIndex = 0

        ' With nothing to analyse, the user is told and Initializing stays True, which leaves the
        ' checkbox handlers inert.
        If lstColumns.Items.Count = 0 Then
            jwMsgBox(aaMsg(2367, "There are no numeric columns in the current worksheet.", False), True)
        Else
            ' Reselects the column used last on this form; EnableControls then syncs the band and
            ' multiples buttons to their checkboxes.
            lstColumns.SelectedIndex = GetMostRecentComboboxIndex(Me, lstColumns)
            EnableControls()
            Initializing = False

            Return True
        End If
    End Function
    ''' <summary>
    ''' Copies the checkbox states into the two flag arrays the run reads, keeping the subset number
    ''' duplication flag always False. It counts ticked items into nItemsChecked; for example first
    ''' digit, NFF and RSF ticked give 3.
    ''' </summary>
    Private Sub SetupCheckBoxControlArrays()

        chkTests(benFirstDigitTest) = chkFirstDigit.Checked
        chkTests(benSecondDigitTest) = chkSecondDigit.Checked
        chkTests(benFirstTwoDigitsTest) = chkFirst2Digits.Checked
        chkTests(benFirstThreeDigitsTest) = chkFirst3Digits.Checked
        chkTests(benLastTwoDigitsTest) = chkLast2Digits.Checked
        chkTests(benNumberDuplicationTest) = chkNumberDuplication.Checked

        chkSubsetTests(benSubsetNFFTest) = chkNFF.Checked
        chkSubsetTests(benSubsetNumberDuplicationTest) = False
        chkSubsetTests(benSubsetRoundNumbersTest) = chkRoundNumbers.Checked
        chkSubsetTests(benSubsetRSFTest) = chkRSF.Checked

        nItemsChecked = 0
        ' Runs i from 1 to 6 and reads i - 1, covering positions 0 to 5; the second loop covers
        ' subset positions 0 to 3.
        For i As Integer = 1 To 6
            If chkTests(i - 1) Then nItemsChecked += 1
        Next i
        For i As Integer = 1 To 4
            If chkSubsetTests(i - 1) Then nItemsChecked += 1
        Next i
    End Sub
    Public Sub EnableControls()
        ' The band and multiples editor buttons are live only while the test that needs them is
        ' ticked.
        cmdStratBands.Enabled = chkProfile.Checked
        cmdMultiples.Enabled = chkRoundNumbers.Checked
    End Sub
    ''' <summary>
    ''' Runs on every close, including Cancel, so column choice and chart, condensed and stratify
    ''' options are saved even when nothing was analysed; the confidence level is saved only after a
    ''' completed run in cmdDone_Click.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        SaveMostRecentComboboxIndex(Me, lstColumns)

        xlaSaveSettingChecked("Settings", "ChartDA", chkChart.Checked)
        xlaSaveSettingChecked("Settings", "DACondense", chkCondensed.Checked)
        xlaSaveSettingChecked("Settings", "DAStratify", chkProfile.Checked)

        ' Disposal comes last, after every control value has been read.
        adFormDispose(Me, True)

    End Sub
    ''' <summary>
    ''' Cancel closes without running; FormClosing still saves the option checkboxes.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds the progress-bar label for one subset. Without keys it is just the row count and
    ''' items text. With keys it joins name=value pairs with "/", e.g. keys Region and Year with
    ''' values East and 2 give "Subset # 3: Region=East/Year=2 (40 items)". It reads benKeys, not
    ''' Keys.nKeys.
    ''' </summary>
    Private Function GetSubsetDescription(ByVal Subset As Integer) As String

        Dim desc As String = ""

        If benKeys = 0 Then
            GetSubsetDescription = benSubset(Subset).nRows & aaMsg(1810, " items", False)
        Else

            For i As Integer = 1 To benKeys
                desc &= KeyNames(i) & "=" & benSubset(Subset).sName(i)
                If i < benKeys Then desc &= "/"
            Next i

            GetSubsetDescription = aaMsg(1900, "Subset # ", False) & Subset & ": " & desc & " (" & benSubset(Subset).nRows & aaMsg(1812, " items)", False)
        End If

    End Function
    ''' <summary>
    ''' Whole run of the dialog: validate, choose output target, load and group the data, run every
    ''' chosen test per subset with progress and cancel checks, then annotate, autofit, optionally
    ''' copy the result back and record a script. Early exits re-show the form and set xlAddinStatus
    ''' to 3.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click

        Dim Subset As Integer
        Dim SheetNo As Integer
        Dim ASheet As Excel.Worksheet
        Dim sSheet As String
        Dim col() As Integer
        Dim AmountCol As Integer
        Dim i As Integer
        Dim sAddress As String
        Dim r As Integer
        Dim nStrata As Integer
        Dim iRow As Integer
        Dim SortSheet As Worksheet
        Dim lRange As Excel.Range
        Dim s As String
        Dim nKeys As Integer
        Dim nUsedCols As Integer
        Dim ColNo As Integer
        Dim Cols2 As clsWorksheet

        ' Checks run in order and each exits with a message: the schema sheet must still be open,
        ' an amount column must be chosen, and at least one test or stratification must be ticked.
        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), vbExclamation)
            Exit Sub
        End If

        If lstColumns.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(1872, "You have not selected a column to analyze", False), vbExclamation)
            Exit Sub
        End If

        ' The flag arrays must be refreshed before nItemsChecked is read just below.
        Call SetupCheckBoxControlArrays()

        ' Here nKeys counts the requested tests plus stratification, not group keys; zero means
        ' there is nothing to run.
        nKeys = nItemsChecked
        If chkProfile.Checked Then nKeys += 1
        If nKeys = 0 Then
            jwMsgBox(aaMsg(1873, "You have not selected any tests to perform.", False), vbExclamation)
            Exit Sub
        End If

        If chkProfile.Checked Then
            ' Stratification needs at least two band entries parsed from the band settings.
            If nBenfordStrataBands < 2 Then
                jwMsgBox(aaMsg(2994, "You have not entered any band values for stratification", False), vbExclamation)
                Exit Sub
            End If
        End If

        ' The round number test needs at least one multiple to test against.
        If chkSubsetTests(benSubsetRoundNumbersTest) = True Then
            If nBenfordMultiples < 1 Then
                jwMsgBox(aaMsg(2995, "You have not entered any multiples for the round number test", False), vbExclamation)
                Exit Sub
            End If
        End If

        ' Grouping is on when the primary sort combo shows anything other than the "None" text
        ' added in Initialize.
        benSubsets = cmbPSortCol.Text <> aaMsg(1771, "None", False)

        ' A fresh Keys each run means nKeys is 0 when not grouping; CheckAndSetGroupFields can
        ' cancel the run by returning False.
        Keys = New clsSortColumns
        If benSubsets Then
            If Not CheckAndSetGroupFields(Me, Keys, wksSchema, False, False) Then Exit Sub
        End If

        ' Stores the display names so GetSubsetDescription can label subsets in progress messages.
        For i = 1 To Keys.nKeys
            KeyNames(i) = wksSchema.ColumnName(Keys.ColumnNo(i), False)
        Next i

        ReDim col(3)

        ' The chosen list text is mapped back to its worksheet column number, which both load
        ' paths below use.
        AmountCol = wksSchema.ColumnNumber(lstColumns.Items(lstColumns.SelectedIndex).ToString, True)
        AmountFieldName = lstColumns.Items(lstColumns.SelectedIndex).ToString

        Cols = New clsColumns
        Cols.Add(AmountCol)

        ' Maps the list position to a critical multiplier; e.g. position 3, "95.00", gives 1.96. A
        ' higher level gives a larger multiplier and so wider upper and lower bounds in every
        ' digit table.
        Select Case lstCL.SelectedIndex
        Case 0
            benfordCL = 1.038
        Case 1
            benfordCL = 1.282
        Case 2
            benfordCL = 1.645
        Case 3
            benfordCL = 1.96
        Case 4
            benfordCL = 2.33
        Case 5
            benfordCL = 2.576
        End Select

        ' The form is hidden and screen updates paused while the sheet is chosen and the tests
        ' run; failure paths below re-show it.
        Me.Hide()

        Call xlScreenRefresh(False, False, False)

        ' Starts False; after SelectSheet its value decides between writing into the active sheet
        ' and writing to a temporary sheet that is copied back at the end.
        Dim bSelectSheet = False

        ' have the user select the source worksheet
        sSheet = wksSchema.SelectSheet(aaMsg(1874, "Digital Analysis For", False), bSelectSheet, "", False)
        ' An empty sheet name means the user backed out, so the form and screen updating are
        ' restored and nothing else happens.
        If sSheet = "" Then
            Me.Show()
            xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If

        ' xlAddinStatus is 2 while the run is in progress; each exit path below sets it to 3.
        xlAddinStatus = 2
        xlActivateSelectedSheet("", "")

        ' From here on, runtime errors in this method are skipped and execution continues with the
        ' next statement, so a failing Excel call does not stop the run.
        On Error Resume Next

        ' With paginated results, the active sheet is switched to landscape to fit the wide
        ' tables.
        If bPaginateResultSheets Then
            With AddinModule.ExcelApp.ActiveSheet.PageSetup
                If .Orientation <> XlPageOrientation.xlLandscape Then .Orientation = XlPageOrientation.xlLandscape
            End With
        End If

        wksSchema.Activate()
        xlActivateSelectedSheet("", "")

        ' sort to the temp sheet for faster access
        If Keys.nKeys > 0 Then
            ' Grouped data is sorted by the key columns into a throwaway sheet and read back in
            ' one block. For 2 keys and endRow 501 that is rows 2 to 501 by columns 1 to 3, a 500
            ' by 3 array, after which the temp sheet is deleted.
            UpdateStatus(aaMsg(1875, "Sorting ", False) & wksSchema.sSheetName, "", 10)
            SortSheet = xlCreateTempSheet()
            SortSheet.Activate()
            wksSchema.SortToSheet(SortSheet, Keys, Cols, False)
            ' copy the data into an array
            sAddress = xlMakeRange(2, 1, wksSchema.endRow, Keys.nKeys + 1)
            Data = SortSheet.Range(sAddress).Value
            xlDeleteSheet(SortSheet)
        Else
            ' load in the source data 
            lRange = wksSchema.Sheet.Range(xlMakeColumnRange(AmountCol, 2, wksSchema.endRow))
            ' Ungrouped data needs no sort, so only the amount cells from row 2 to endRow are
            ' read.
            Data = lRange.Value
        End If

        ' For endRow 501 this gives 500 rows by nKeys + 1 columns, matching the array read above.
        nCols = Keys.nKeys + 1
        nRows = wksSchema.endRow - 1

        ' save a reference to the original sheet
        xlActivateSelectedSheet("", "")
        ' ASheet is kept only when output goes to a temporary sheet, as the destination of the
        ' copy at the end.
        ASheet = Nothing
        If bSelectSheet Then
            ASheet = AddinModule.ExcelApp.ActiveSheet
            ' create a temporary output sheet
            BSheet = xlCreateTempSheet()
            ' Unticking Condensed here also changes what FormClosing saves for DACondense.
            chkCondensed.Checked = False
        Else
            ' use the active sheet for output
            BSheet = AddinModule.ExcelApp.ActiveSheet
        End If

        UpdateStatus(aaMsg(1876, "Analyzing ", False) & wksSchema.sSheetName, "", 20)

        ' BenfordInitData receives the array, its row count and key count; the code below reads
        ' benData and bennSubsets from it.
        BenfordInitData(Data, nRows, Keys.nKeys)

        ' nStrata is reused as a counter of rows whose fourth Values entry is Nothing, which the
        ' warning reports as empty cells in the amount column.
        nStrata = 0
        For iRow = 1 To nRows
            If benData(iRow).Values(4) Is Nothing Then
                nStrata = nStrata + 1
            End If
        Next

        If nStrata > 0 Then
            Call xlScreenRefresh(True, False, False)
            ' Declining the warning undoes the setup: the output sheet is deleted, the Benford
            ' data released and the form shown again.
            If MsgBox(aaMsg(1877, "Warning: There are ", False) & nStrata & aaMsg(1878, " empty/blank cell values in column ", False) & lstColumns.Text & aaMsg(1879, ". Would you like to continue?", False), _
                                       vbQuestion + vbYesNo, Nothing) <> vbYes Then
                On Error Resume Next
                xlDeleteSheet(BSheet)
                wksSchema.Activate()
                StatusDone()
                BenfordFinitData()
                Me.Show()
                xlAddinStatus = 3
                Exit Sub
            End If
            Call xlScreenRefresh(False, False, False)
        End If

        ' More than 1000 subsets aborts the run with the same cleanup, since each subset adds its
        ' own set of tables.
        If bennSubsets > 1000 Then
            On Error Resume Next
            wksSchema.Activate()
            Call xlScreenRefresh(True, False, False)
            Call StatusDone()
            jwMsgBox(aaMsg(1880, "You may only test on up to ", False) & 1000 & aaMsg(1881, " subsets. Your data contains ", False) & bennSubsets & aaMsg(1882, " subsets.", False), True)
            xlDeleteSheet(BSheet)
            BenfordFinitData()
            xlAddinStatus = 3
            Me.Show()
            Exit Sub
        End If

        UpdateStatus(aaMsg(1883, "Performing Tests...", False), "", 30)

        ' The writer is bound to the output sheet before any output method runs.
        Writer.wksInitEx(1, BSheet, 12)

        Dim nTests As Integer

        ' nTests is the number of ticked tests per subset times bennSubsets, the denominator for
        ' progress; e.g. 3 tests over 4 subsets give 12.
        nTests = 0
        For SheetNo = 1 To bennSubsets
            If chkProfile.Checked Then nTests = nTests + 1
            If chkTests(benFirstDigitTest) Then nTests = nTests + 1
            If chkTests(benSecondDigitTest) Then nTests = nTests + 1
            If chkTests(benFirstTwoDigitsTest) Then nTests = nTests + 1
            If chkTests(benFirstThreeDigitsTest) Then nTests = nTests + 1
            If chkTests(benLastTwoDigitsTest) Then nTests = nTests + 1
            If chkTests(benNumberDuplicationTest) Then nTests = nTests + 1
            If chkSubsetTests(benSubsetNFFTest) Then nTests = nTests + 1
            If chkSubsetTests(benSubsetNumberDuplicationTest) Then nTests = nTests + 1
            If chkSubsetTests(benSubsetRoundNumbersTest) Then nTests = nTests + 1
            If chkSubsetTests(benSubsetRSFTest) Then nTests = nTests + 1

        Next SheetNo

        ' Per subset, tests run in a fixed order: stratify, first, second, first two, first three
        ' and last two digits, duplications, NFF, RSF, round numbers. Before each one the run
        ' stops if the user cancelled or if the writer is within 1000 rows of the sheet limit.
        For SheetNo = 1 To bennSubsets

            BSheet.Activate()

            If bStatusCancel() Then Exit For

            ' The 1000-row margin covers the largest single table, first three digits, which needs
            ' about 904 rows including its header, total and spacing.
            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            ' do the stratified test for each subset
            If chkProfile.Checked Then
                ' Subset here counts test runs done so far across all subsets. Progress uses the
                ' 30 to 100 band: with 12 runs, the 5th gives Int(41.67) = 41, times 0.7 = 28.7,
                ' stored as 29, shown as 59.
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1885, "Stratifying. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'Stratifying.
                ' Each test routine fills the shared result tables that its output method reads
                ' immediately afterwards.
                benfordProfileTest(SheetNo, AmountFieldName)
                Call benfordProfileTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkTests(benFirstDigitTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1886, "First Digit. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'First Digit.
                benfordFirstDigitTest(SheetNo)
                Call benfordFirstDigitTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkTests(benSecondDigitTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1887, "Second Digit. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'Second Digit
                benfordSecondDigitTest(SheetNo)
                Call benfordSecondDigitTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkTests(benFirstTwoDigitsTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1888, "First 2 Digits. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'First 2 Digits. 
                benfordFirstTwoDigitsTest(SheetNo)
                Call benfordFirstTwoDigitsTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkTests(benFirstThreeDigitsTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1889, "First Three Digits. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'First Three Digits. 
                benfordFirstThreeDigitsTest(SheetNo)
                Call benfordFirstThreeDigitsTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkTests(benLastTwoDigitsTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1890, "Last 2 Digits. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'Last 2 Digits. 
                benfordLastTwoDigitsTest(SheetNo, False)
                Call benfordLastTwoDigitsTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkTests(benNumberDuplicationTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1891, "Number Duplications. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'Number Duplications. 
                benfordNumberDuplicationTest(SheetNo)
                Call benfordNumberDuplicationTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkSubsetTests(benSubsetNFFTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1892, "Number Frequency Factors. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'Number Frequency Factors. 
                benfordSubsetNFFTest(SheetNo)
                Call benfordSubsetNFFTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkSubsetTests(benSubsetRSFTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1894, "Relative Size Factor. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'Relative Size Factor. 
                benfordSubsetRSFTest(SheetNo)
                Call benfordSubsetRSFTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkSubsetTests(benSubsetRoundNumbersTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1893, "Round Numbers. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'Round Numbers. 
                benfordSubsetRoundNumbersTest(SheetNo)
                Call benfordSubsetRoundNumbersTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

            If chkSubsetTests(benSubsetNumberDuplicationTest) Then
                Subset = Subset + 1
                r = Int(Subset / nTests * 100) * 0.7
                UpdateStatus("", aaMsg(1891, "Number Duplications. ", False) & GetSubsetDescription(SheetNo), 30 + r) 'Number Duplications. 
                benfordSubsetNumberDuplicationTest(SheetNo)
                Call benfordSubsetNumberDuplicationTestOutput(SheetNo)
            End If

            If bStatusCancel() Then Exit For

            If SheetNo < bennSubsets AndAlso Writer.wksRow >= xlaMaxRows() - 1000 Then Exit For

        Next SheetNo

        ' After a normal finish SheetNo is bennSubsets + 1. This message therefore appears only
        ' when the loop stopped before finishing the last subset.
        If Not bStatusCancel() And SheetNo <= bennSubsets Then
            ' SheetNo is the subset that did not fit, so the message reports how far the output
            ' got.
            jwMsgBox(aaMsg(1895, "There is only enough room for ", False) & SheetNo & aaMsg(1896, " groups in the target worksheet", False), vbExclamation)
        End If

        ' Writes the summary once the tests are done; wksFinitEx must run before the comment and
        ' autofit touch the sheet.
        UpdateStatus("", aaMsg(1788, "Formatting", False), 100) 'Formatting
        BSheet.Activate()
        BSheet.Range("A1").Select()
        Writer.wksFinitEx()
        ' Releases the shared Benford data now that every output method has read it.
        BenfordFinitData()

        ' The A1 comment records the source book and sheet, column, grouping and Writer.wksRow - 2
        ' as the row count, ending with the "//" marker.
        s = THISAPP & " Benford" & vbLf
        s = s & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
        s = s & aaMsg(1897, "Column ", False) & lstColumns.Text & vbLf
        If Keys.nKeys > 0 Then s = s & aaMsg(1795, "Group By ", False) & Keys.FieldList(",", wksSchema, True) & vbLf
        s = s & aaMsg(1796, "# Rows: ", False) & (Writer.wksRow - 2) & vbLf

        s = s & "//"
        xlAddComment(BSheet, "A1", s, True)

        ' Progress runs over columns 2 to the last used one; each step autofits every column of
        ' the sheet.
        nUsedCols = BSheet.UsedRange.Columns.Count
        For ColNo = 2 To nUsedCols
            r = Int(ColNo / nUsedCols * 100)
            UpdateStatus("", aaMsg(1788, "Formatting", False), r) ' Formatting
            BSheet.Columns.EntireColumn.AutoFit()
        Next ColNo

        ' The temporary output is copied into the sheet that was active when the run began.
        If bSelectSheet Then
            ' copy data to the original workbook
            Cols2 = New clsWorksheet
            Cols2.Attach(BSheet)
            Cols2.CopySheet(ASheet, True, True, True, True, False)
        End If

        ' The confidence level is persisted only here, after a run has completed.
        xlaSaveSetting("Settings", "BenfordConfidenceLevel", lstCL.SelectedIndex)

        ' Records this run as a script using the current control values.
        EmitScript()

        ' Refreshes the local sheet cache after new sheets or data were written.
        oResources.SetCurrentSheet("") ' synch local cache

        xlAddinStatus = 3
        ' OK tells the caller the analysis ran; FormClosing still performs the usual saves.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ' show the settings
        ShowSettingsMenu(Me, SettingsType)
    End Sub
    ''' <summary>
    ''' Writes this form's settings to the given file under the Benford settings key.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)

        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)

    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub
    ''' <summary>
    ''' Writes one table header row: the title in column 1, then key names and a Count column when
    ''' grouping, then the non-empty detail headers packed left from DetailsColumn. With 2 keys, the
    ''' keys fill columns 2 and 3, Count column 4, and details start at 5; without keys, details
    ''' start at 2.
    ''' </summary>
    Public Sub benfordTestOutputHeader( _
               ByVal bPageBreak As Boolean, _
               ByVal Title As String, _
               Optional ByVal detailsHdr1 As String = "", _
               Optional ByVal detailsHdr2 As String = "", _
               Optional ByVal detailsHdr3 As String = "", _
               Optional ByVal detailsHdr4 As String = "", _
               Optional ByVal detailsHdr5 As String = "", _
               Optional ByVal detailsHdr6 As String = "", _
               Optional ByVal detailsHdr7 As String = "", _
               Optional ByVal detailsHdr8 As String = "" _
                                   )
        Dim i As Integer

        ' Errors are skipped for the rest of this method, including a failed page-break add.
        On Error Resume Next

        ' When paginating, each table that asks for a break gets one above its header row, except
        ' the first one of the run.
        If bPaginateResultSheets Then
            If bPageBreak Then
                If Not bPage1 Then Call AddinModule.ExcelApp.ActiveWindow.SelectedSheets. _
                        HPageBreaks.Add(AddinModule.ExcelApp.Range(xlMakeCellRange(Writer.wksRow, 1)))

                bPage1 = False
            End If
        End If

        ' write the header
        Call Writer.wksWriteCell(1, Title, False)

        ' After the loop, i is nKeys + 1, so Count lands in the column right after the last key
        ' name.
        If Keys.nKeys > 0 Then
            For i = 1 To Keys.nKeys
                Call Writer.wksWriteCell(i + 1, Keys.KeyNames(i), False)
            Next i
            Call Writer.wksWriteCell(i + 1, aaMsg(1926, "Count", False), False) ' Count
            DetailsColumn = Keys.nKeys + 3
        Else
            DetailsColumn = 2
        End If

        ' Empty detail headers are skipped without leaving a gap, so later headers shift left.
        i = DetailsColumn
        If detailsHdr1 <> "" Then
            Call Writer.wksWriteCell(i, detailsHdr1, False)
            i = i + 1
        End If
        If detailsHdr2 <> "" Then
            Call Writer.wksWriteCell(i, detailsHdr2, False)
            i = i + 1
        End If
        If detailsHdr3 <> "" Then
            Call Writer.wksWriteCell(i, detailsHdr3, False)
            i = i + 1
        End If
        If detailsHdr4 <> "" Then
            Call Writer.wksWriteCell(i, detailsHdr4, False)
            i = i + 1
        End If
        If detailsHdr5 <> "" Then
            Call Writer.wksWriteCell(i, detailsHdr5, False)
            i = i + 1
        End If
        If detailsHdr6 <> "" Then
            Call Writer.wksWriteCell(i, detailsHdr6, False)
            i = i + 1
        End If
        If detailsHdr7 <> "" Then
            Call Writer.wksWriteCell(i, detailsHdr7, False)
            i = i + 1
        End If
        If detailsHdr8 <> "" Then
            Call Writer.wksWriteCell(i, detailsHdr8, False)
            i = i + 1
        End If

        ' Bolds columns 1 through the last written header, then moves to the next row, where the
        ' key values header writes.
        Writer.wksFormatRow(Writer.wksRow, 1, i - 1, True, Excel.Constants.xlLeft, "")

        Writer.wksNextRow()

    End Sub
    ''' <summary>
    ''' Fills in the row just below a table header: the key values under the key names and the
    ''' subset's row count under Count. It does not advance the row, so the first detail line of the
    ''' table shares this row.
    ''' </summary>
    Public Sub benfordTestOutputKeyValuesHeader( _
        ByVal Subset As Integer _
        )
        Dim i As Integer

        ' Row 2 is the line after the first header of a fresh output sheet, so only the first
        ' table gets the "Analysis For" label in column 1.
        If Writer.wksRow = 2 Then
            Call Writer.wksWriteCell(1, aaMsg(2996, "Analysis For: ", False) & AmountFieldName, False)
            Call Writer.wksFormatRow(Writer.wksRow, 1, 1, True, Excel.Constants.xlLeft, "")
        End If

        ' write the key values
        If Keys.nKeys > 0 Then
            For i = 1 To Keys.nKeys
                Call Writer.wksWriteCell(i + 1, benSubset(Subset).sName(i), False)
            Next i
            ' write the group size
            Call Writer.wksWriteCell(i + 1, benSubset(Subset).nRows, False)
            Call Writer.wksFormatRow(Writer.wksRow, 2, 2 + Keys.nKeys, False, Excel.Constants.xlLeft, "")

        End If

    End Sub
    ''' <summary>
    ''' Stratification table for one subset: one row per band with count, percent of the subset's
    ''' rows, total value and percent of the grand total, then a Totals row, drill-down links and an
    ''' optional chart. It reads the BenfordProfile tables filled by benfordProfileTest.
    ''' </summary>
    Public Sub benfordProfileTestOutput( _
           ByVal Subset As Integer _
           )

        Dim bytek As Integer
        Dim sdetails As String
        Dim sdetails2 As String
        Dim rSize As Integer
        Dim rDetails As Integer
        Dim sAddress As String
        Dim c As String

        benfordTestOutputHeader(True, aaMsg(1901, "Stratification", False), aaMsg(1902, "Strata", False), aaMsg(1926, "Count", False), aaMsg(2461, "% of Total Count", False), aaMsg(1904, "Total Value", False), aaMsg(2997, "% of Total Value", False))

        benfordTestOutputKeyValuesHeader(Subset)

        ' sAddress covers the band labels and c the counts of the rows about to be written; the
        ' chart uses them later as category labels and values.
        sAddress = xlMakeRCRange(Writer.wksRow, DetailsColumn, Writer.wksRow _
                    + nBenfordStrataBands - 1, DetailsColumn)

        c = xlMakeColumnRange(DetailsColumn + 1, Writer.wksRow, Writer.wksRow + nBenfordStrataBands - 1)

        ' rDetails is taken after both header calls, so it points at the first band row, which
        ' also carries the key values.
        rSize = benSubset(Subset).nRows
        rDetails = Writer.wksRow

        For bytek = 1 To nBenfordStrataBands

            Call Writer.wksWriteCellEx(DetailsColumn, BenfordProfile(bytek).Details, "")
            Call Writer.wksWriteCellEx(DetailsColumn + 1, BenfordProfile(bytek).lCnt, xlLocaleFormat("#,##0"))
            ' Percent of count uses the subset's rows as base; e.g. 25 of 200 rows gives 12.50.
            Call Writer.wksWriteCellEx(DetailsColumn + 2, BenfordProfile(bytek).lCnt / rSize * 100, xlLocaleFormat("#0.00"))
            Call Writer.wksWriteCellEx(DetailsColumn + 3, BenfordProfile(bytek).vAmt, xlLocaleFormat("#,##0.00"))
            ' Percent of value is written only when the grand total is nonzero, which avoids
            ' dividing by zero; otherwise that cell stays empty.
            If BenfordProfileGrandTotal <> 0 Then
                Call Writer.wksWriteCellEx(DetailsColumn + 4, (BenfordProfile(bytek).vAmt / _
                            BenfordProfileGrandTotal) * 100, xlLocaleFormat("#0.00"))
            End If

            Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 4, False, Excel.Constants.xlRight, "")

            Call Writer.wksNextRow()

        Next

        ' The Totals row always writes 100 for both percentage columns.
        Call Writer.wksWriteCellEx(DetailsColumn, aaMsg(1803, "Totals", False), "") ' Totals
        Call Writer.wksWriteCellEx(DetailsColumn + 1, rSize, "")
        Call Writer.wksWriteCellEx(DetailsColumn + 2, 100.0, "")
        Call Writer.wksWriteCellEx(DetailsColumn + 3, BenfordProfileGrandTotal, "")
        Call Writer.wksWriteCellEx(DetailsColumn + 4, 100.0, "")

        Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 4, True, Excel.Constants.xlRight, "")

        Call Writer.wksNextRow()

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

        ' Loads the current subset's key values so KeyFieldValueList below describes this subset.
        For bytek = 1 To Keys.nKeys
            Keys.KeyValues(bytek) = benSubset(Subset).sName(bytek)
        Next bytek

        ' With grouping, the Count cell on the first band row gets a link to drill into the whole
        ' group.
        If Keys.nKeys > 0 Then

            sdetails = "WelleRia Drill Down: " & _
                                    "DigitalAnalysisByGroup " & _
                                    "from [" & wksSchema.Sheet.Parent.FullName & "]'" & _
                                    wksSchema.Sheet.Name & "' (" & Keys.KeyFieldValueList(",") & ")"

            ' The link argument is the row count, a colon, then the drill-down description.
            xlDrillDownCreateHyperLink(xlGetSheet("", ""), rDetails, DetailsColumn - 1, rSize & ":" & sdetails)

        End If

        sdetails = "WelleRia Drill Down: " & _
                                "DigitalAnalysisStrata " & _
                                "from [" & wksSchema.Sheet.Parent.FullName & "]'" & _
                                wksSchema.Sheet.Name & "' ("

        ' Each band label gets its own link, built from the band's ddDetails plus the group filter
        ' when grouping.
        For bytek = 1 To nBenfordStrataBands

            sdetails2 = sdetails & BenfordProfile(bytek).ddDetails

            If Keys.nKeys > 0 Then
                sdetails2 = sdetails2 & " Group By " & Keys.KeyFieldValueList(",")
            End If

            sdetails2 = sdetails2 & ")"
            Call xlDrillDownCreateHyperLink(xlGetSheet("", ""), _
                                 rDetails + bytek - 1, DetailsColumn, _
                                 BenfordProfile(bytek).Details & ":" & sdetails2)
        Next

        ' The chart goes at the current row, below the Totals and blank rows, and one more row is
        ' skipped after it.
        If chkChart.Checked Then
            Call ChartProfile(BSheet, aaMsg(1905, "Stratification for ", False) & AmountFieldName, c, aaMsg(1806, "# of Items", False), sAddress, Writer.wksRow)
            Call Writer.wksNextRow()
        End If

    End Sub

    ''' <summary>
    ''' Adds a clustered column chart of the band counts, labelled by band, at column 1 of row r,
    ''' and makes that row tall enough to hold it.
    ''' </summary>
    Private Sub ChartProfile(ByVal Sheet As Excel.Worksheet, _
                            ByVal Title As String, _
                            ByVal rngActual As String, _
                            ByVal legActual As String, _
                            ByVal rngXLabels As String, _
                            ByVal r As Integer _
                             )

        If chkChart.Checked = False Then Exit Sub

        Dim sXAxisRef As String = "='" & Sheet.Name & "'!" & rngXLabels
        Dim chartObj As Excel.ChartObject
        Dim cht As Excel.Chart

        chartNo = chartNo + 1
        Dim sAddress As String = xlMakeCellRange(r, 1)
        Dim t As Integer = Sheet.Range(sAddress).Top
        ' Left is read from BSheet while Top is read from Sheet; every caller passes BSheet, so
        ' both refer to the same sheet.
        Dim l As Integer = BSheet.Range(sAddress).Left
        Dim h As Integer = 360
        Dim w As Integer = 280

        On Error Resume Next

        ' One row is stretched to the chart height plus 12 points, so the chart sits inside a
        ' single row.
        Sheet.Rows(r).RowHeight = h + 12

        chartObj = Sheet.ChartObjects.Add(l, t, w, h)
        cht = chartObj.Chart
        cht.ChartType = Excel.XlChartType.xlColumnClustered

        ' Counts become the only series; the band labels become its category axis.
        Call cht.SetSourceData(Sheet.Range(rngActual), Excel.XlRowCol.xlColumns)

        cht.SeriesCollection(1).name = "=" & """" & legActual & """"

        cht.SeriesCollection(1).XValues = sXAxisRef

        cht.HasDataTable = False
        cht.DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlZero
        cht.PlotVisibleOnly = False

        cht.HasTitle = True
        cht.ChartTitle.Text = Title
        cht.ChartTitle.Font.Bold = True

        cht.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = False
        cht.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = False

        cht.PlotArea.Fill.TwoColorGradient(MsoGradientStyle.msoGradientHorizontal, 1)
        cht.PlotArea.Fill.Visible = MsoTriState.msoTrue
        cht.PlotArea.Fill.ForeColor.SchemeColor = 2
        cht.PlotArea.Fill.BackColor.SchemeColor = 37

    End Sub
    ''' <summary>
    ''' First-digit table: for digits 1 to 9 it writes count, actual and expected proportion,
    ''' absolute difference, bounds and Z, then a total row with the mean absolute difference,
    ''' drill-down links and an optional chart. It reads benDigitc, benDigitf and benDigitfb filled
    ''' by benfordFirstDigitTest.
    ''' </summary>
    Public Sub benfordFirstDigitTestOutput( _
        ByVal Subset As Integer _
        )
        Dim bytek As Integer
        Dim DifferenceUpperBound As Double
        Dim DifferenceLowerBound As Double
        Dim difference As Double
        Dim MAD As Double
        Dim n As Integer
        Dim rDetails As Integer
        Dim uRng As String
        Dim oRng As String
        Dim sRange As String
        Dim BRng As String
        Dim testLevel As Double

        testLevel = benfordCL

        ' rDetails is the header row, since it is taken before the header is written; the
        ' hyperlink helpers count from it, the first digit row being rDetails + 1.
        rDetails = Writer.wksRow

        benfordTestOutputHeader(True, aaMsg(1906, "First Digit Test", False), _
                            aaMsg(2999, "First Digit", False), _
                            aaMsg(1926, "Count", False), _
                            aaMsg(1908, "Proportion", False), _
                            aaMsg(1909, "Benford Proportion", False), _
                            aaMsg(1910, "Difference", False), _
                            aaMsg(3370, "Upper Bound", False), _
                            aaMsg(3306, "Lower Bound", False), _
                            aaMsg(3371, "Z Statistic", False))

        benfordTestOutputKeyValuesHeader(Subset)

        ' Ranges for the chart: actual proportions, expected proportions, the digit labels, and
        ' the cell on the total row that will hold the mean absolute difference.
        uRng = xlMakeColumnRange(DetailsColumn + 2, Writer.wksRow, Writer.wksRow + 8)

        oRng = xlMakeColumnRange(DetailsColumn + 3, Writer.wksRow, Writer.wksRow + 8)

        sRange = xlMakeRCCellRange(Writer.wksRow + 9, DetailsColumn + 4)

        BRng = xlMakeRCColumnRange(DetailsColumn, Writer.wksRow, Writer.wksRow + 8)

        ' n is the total count over digits 1 to 9, the sample size in the bounds and Z. If it is
        ' 0, the divisions by n give infinite or NaN results rather than an error.
        n = 0
        For bytek = 1 To 9
            n = n + benDigitc(bytek)
        Next bytek
        For bytek = 1 To 9

            Call Writer.wksWriteCellEx(DetailsColumn, bytek, xlGeneralNumberFormat)
            Call Writer.wksWriteCellEx(DetailsColumn + 1, benDigitc(bytek), xlLocaleFormat("#,##0"))
            Call Writer.wksWriteCellEx(DetailsColumn + 2, benDigitf(bytek), xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 3, benDigitfb(bytek), xlLocaleFormat("0.00000"))

            difference = Math.Abs(benDigitf(bytek) - benDigitfb(bytek))

            Call Writer.wksWriteCellEx(DetailsColumn + 4, difference, xlLocaleFormat("0.00000"))
            MAD = MAD + difference

            ' Bounds are expected p plus or minus multiplier times sqrt(p(1-p)/n), widened by
            ' 1/(2n). For p = 0.3, n = 100 and 1.96: sqrt(0.0021) = 0.04583, times 1.96 = 0.08982,
            ' plus 0.005, gives 0.39482 and 0.20518.
            DifferenceUpperBound = benDigitfb(bytek) + (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) + (1 / (2 * n))
            DifferenceLowerBound = benDigitfb(bytek) - (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) - (1 / (2 * n))

            ' Z is the absolute difference less 1/(2n), over the same standard error; with a
            ' difference of 0.05 in the example above, (0.05 - 0.005) / 0.04583 gives 0.982. A
            ' difference below 1/(2n) gives a negative Z.
            Dim Z As Double = (difference - (1 / (2 * n))) / (Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n))

            Call Writer.wksWriteCellEx(DetailsColumn + 5, DifferenceUpperBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 6, DifferenceLowerBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 7, Z, xlLocaleFormat("0.00000"))

            Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 7, False, Excel.Constants.xlRight, "")

            Call Writer.wksNextRow()

        Next

        ' Digit links start on rDetails + 1; key links use rDetails for key names and rDetails + 1
        ' for key values.
        Call SetDigitHyperlinks(Subset, rDetails, 1, 9, "FirstDigit")
        Call SetKeyHyperlinks(Subset, rDetails)

        ' Mean of the nine absolute differences, e.g. a summed difference of 0.045 gives 0.005.
        MAD = MAD / 9

        Call Writer.wksWriteCellEx(DetailsColumn + 0, aaMsg(2165, "Total", False), "") ' total
        Call Writer.wksWriteCellEx(DetailsColumn + 1, n, xlLocaleFormat("#,##0"))
        Call Writer.wksWriteCellEx(DetailsColumn + 3, aaMsg(3373, "Mean Absolute Difference", False), "") ' Mean Absolute Difference
        Call Writer.wksWriteCellEx(DetailsColumn + 4, MAD, xlLocaleFormat("#.0000000"))

        Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn + 3, DetailsColumn + 4, True, Excel.Constants.xlRight, "")

        Call Writer.wksNextRow()

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

        If chkChart.Checked Then
            Call ChartDigit(BSheet, aaMsg(1911, "First Digit Test for ", False) & AmountFieldName, uRng, aaMsg(1908, "Proportion", False), oRng, aaMsg(1909, "Benford Proportion", False), sRange, Writer.wksRow, 1, BRng)
            Call Writer.wksNextRow()
        End If

    End Sub
    ''' <summary>
    ''' Draws actual proportions as columns and expected proportions as a line with markers. Error
    ''' bars of plus and minus the MAD cell sit on the line, over the digit labels, at row r and
    ''' column c.
    ''' </summary>
    Private Sub ChartDigit(ByVal Sheet As Excel.Worksheet, _
                            ByVal Title As String, _
                            ByVal rngActual As String, _
                            ByVal legActual As String, _
                            ByVal rngBenford As String, _
                            ByVal legBenford As String, _
                            ByVal rngMAD As String, _
                            ByVal r As Integer, _
                            ByVal c As Integer, _
                            ByVal rngXLabels As String _
                            )
        Dim sYNegativeRef As String
        Dim sYPositiveRef As String
        Dim sXAxisRef As String
        Dim chartObj As Excel.ChartObject
        Dim cht As Excel.Chart

        If chkChart.Checked = False Then Exit Sub

        ' Both error-bar references point at the single MAD cell, so the bars extend the same
        ' amount above and below each expected point.
        sYNegativeRef = "='" & Sheet.Name & "'!" & rngMAD
        sYPositiveRef = "='" & Sheet.Name & "'!" & rngMAD

        sXAxisRef = "='" & Sheet.Name & "'!" & rngXLabels

        chartNo = chartNo + 1
        Dim sAddress As String = xlMakeCellRange(r, c)
        Dim t As Integer = Sheet.Range(sAddress).Top
        Dim l As Integer = BSheet.Range(sAddress).Left
        Dim w As Integer
        Dim h As Integer
        ' All callers in this form pass c = 1, which selects the 360 by 280 size.
        If c = 1 Then
            h = 360
            w = 280
        Else
            h = 320
            w = 280
        End If

        ' The row is stretched to hold the chart plus 12 points of spacing.
        Sheet.Rows(r).RowHeight = w + 12

        chartObj = Sheet.ChartObjects.Add(l, t, h, w)

        On Error Resume Next

        cht = chartObj.Chart

        cht.ChartType = Excel.XlChartType.xlColumnClustered

        Call cht.SetSourceData(Sheet.Range(rngActual), Excel.XlRowCol.xlColumns)

        cht.SeriesCollection(1).name = "=" & """" & legActual & """"

        cht.SeriesCollection(1).XValues = sXAxisRef
        ' The expected proportions are added as a second series without labels, so they share the
        ' first series' categories.
        Call cht.SeriesCollection().Add(Source:=Sheet.Range(rngBenford), _
                    Rowcol:=Excel.XlRowCol.xlColumns, _
                    SeriesLabels:=False, _
                    CategoryLabels:=False, _
                    Replace:=False)

        ' Turning only series 2 into a line keeps the actual proportions as columns.
        cht.SeriesCollection(2).ChartType = Excel.XlChartType.xlLineMarkers
        cht.SeriesCollection(2).name = "=" & """" & legBenford & """"

        cht.SeriesCollection(2).ErrorBar( _
                    Direction:=Excel.XlErrorBarDirection.xlY, _
                    Include:=Excel.Constants.xlBoth, _
                    Type:=Excel.Constants.xlCustom, _
                    Amount:=sYPositiveRef, _
                    MinusValues:=sYNegativeRef)

        cht.HasDataTable = False
        cht.DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlZero
        cht.PlotVisibleOnly = False

        cht.HasTitle = True
        cht.ChartTitle.Text = Title
        cht.ChartTitle.Font.Bold = True

        cht.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
        cht.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = aaMsg(1907, "Digit", False)

        cht.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
        cht.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = aaMsg(1942, "Proportion", False)

        cht.PlotArea.Fill.TwoColorGradient(MsoGradientStyle.msoGradientHorizontal, 1)
        cht.PlotArea.Fill.Visible = MsoTriState.msoTrue
        cht.PlotArea.Fill.ForeColor.SchemeColor = 2
        cht.PlotArea.Fill.BackColor.SchemeColor = 37

    End Sub
    ''' <summary>
    ''' Adds one drill-down link per digit value from dStart to dFin, on rows tOp + 1 onward in the
    ''' DetailsColumn. Each link's description names the test keyword and that digit value, plus the
    ''' subset's group filter when grouping.
    ''' </summary>
    Public Sub SetDigitHyperlinks(ByVal Subset As Integer, ByVal tOp As Integer, ByVal dStart As Integer, ByVal dFin As Integer, ByVal TestKeyWord As String)
        Dim Subdetails As String
        Dim n As Integer
        Dim cntr As Integer
        Dim total As Integer
        Dim r As Integer
        Dim i As Integer
        Dim j As Integer

        total = dFin - dStart + 1
        n = 0
        cntr = 0
        ' Progress is shown only for long lists, more than 200 values, which among the callers
        ' here is only the 900-value first three digits table.
        If total > 200 Then
            UpdateStatus("", aaMsg(2998, "Adding drill down hyperlinks for ", False) & GetSubsetDescription(Subset), PercentCompleteValue(0, total))
        End If

        ' %%digit is replaced per row with the digit value; e.g. First2Digits and value 37 give
        ' "First2Digits=37" in the description, and the link argument starts with "37:".
        Subdetails = "WelleRia Drill Down: " & _
                                "DigitalAnalysis " & _
                                "from [" & wksSchema.Sheet.Parent.FullName & "]'" & _
                                wksSchema.Sheet.Name & "' (" & AmountFieldName & " " & _
                                TestKeyWord & "=%%digit"

        If Keys.nKeys > 0 Then
            For j = 1 To Keys.nKeys
                Keys.KeyValues(j) = benSubset(Subset).sName(j)
            Next j
            Subdetails = Subdetails & " Group By " & Keys.KeyFieldValueList(",")
        End If

        Subdetails = Subdetails & ")"

        ' Values are written one per row, so row i holds value r, starting just below the header
        ' row.
        i = tOp + 1
        For r = dStart To dFin
            Call xlDrillDownCreateHyperLink(xlGetSheet("", ""), i, DetailsColumn, _
                    r & ":" & Replace(Subdetails, "%%digit", r))
            i = i + 1
            n = n + 1
            cntr = cntr + 1
            ' Every 50 links the progress is refreshed; e.g. after 450 of 900 it reports the
            ' halfway point.
            If n = 50 And total > 200 Then

                UpdateStatus("", aaMsg(2998, "Adding drill down hyperlinks for ", False) & GetSubsetDescription(Subset), PercentCompleteValue(cntr, total))
                n = 0

            End If
        Next
    End Sub
    ''' <summary>
    ''' Links n rows below tOp in column Col to BenfordSummed entries taken from the end of the
    ''' table backwards: row tOp + 1 gets entry nBenfordSummed, the next gets nBenfordSummed - 1,
    ''' and so on. Each description carries that amount and the group filter.
    ''' </summary>
    Public Sub SetDupsHyperlinks(ByVal Subset As Integer, ByVal tOp As Integer, ByVal Col As Integer, ByVal n As Integer)
        Dim Subdetails As String
        Dim r As Integer
        Dim i As Integer
        Dim bytek As Integer

        Subdetails = "WelleRia Drill Down: " & _
                                "DigitalAnalysisDups " & _
                                "from [" & wksSchema.Sheet.Parent.FullName & "]'" & wksSchema.Sheet.Name & "' (" & AmountFieldName & "=%%value"

        ' The comma separating the amount filter from the key filter is added only when there are
        ' keys.
        If Keys.nKeys > 0 Then
            Subdetails = Subdetails & ","
        End If

        For bytek = 1 To Keys.nKeys
            Keys.KeyValues(bytek) = benSubset(Subset).sName(bytek)
        Next bytek
        Subdetails = Subdetails & Keys.KeyFieldValueList(",") & ")"

        i = nBenfordSummed
        For r = tOp + 1 To tOp + n
            Call xlDrillDownCreateHyperLink(xlGetSheet("", ""), r, Col, _
                    BenfordSummed(i).Amount & ":" & _
                    Replace(Subdetails, "%%value", BenfordSummed(i).Amount))
            i = i - 1
        Next
    End Sub
    ''' <summary>
    ''' Links the key name cells on the header row and the key value cells on the row below to a
    ''' drill-down of the whole group. It does nothing without keys.
    ''' </summary>
    Public Sub SetKeyHyperlinks(ByVal Subset As Integer, ByVal tOp As Integer)
        Dim Subdetails As String
        Dim c As Integer
        Dim bytek As Integer

        If Keys.nKeys <= 0 Then
            Exit Sub
        End If

        Subdetails = "WelleRia Drill Down: " & _
                                "DigitalAnalysisByGroup " & _
                                "from [" & wksSchema.Sheet.Parent.FullName & "]'" & _
                                wksSchema.Sheet.Name & "' ("
        ' Keys.KeyValues must hold this subset's values before KeyFieldValueList and the value
        ' links below read them.
        For bytek = 1 To Keys.nKeys
            Keys.KeyValues(bytek) = benSubset(Subset).sName(bytek)
        Next bytek
        Subdetails = Subdetails & Keys.KeyFieldValueList(",") & ")"

        ' Key column c sits at worksheet column c + 1, matching the layout written by the header
        ' and key-values helpers.
        For c = 1 To Keys.nKeys
            Call xlDrillDownCreateHyperLink(xlGetSheet("", ""), tOp, c + 1, _
                    Keys.KeyNames(c) & ":" & Subdetails)
            Call xlDrillDownCreateHyperLink(xlGetSheet("", ""), tOp + 1, c + 1, _
                    Keys.KeyValues(c) & ":" & Subdetails)
        Next
    End Sub
    ''' <summary>
    ''' Same layout and statistics as the first digit table, but over second digits 0 to 9: ten
    ''' rows, and the mean absolute difference divides by 10.
    ''' </summary>
    Public Sub benfordSecondDigitTestOutput( _
        ByVal Subset As Integer _
        )
        Dim bytek As Integer
        Dim DifferenceUpperBound As Double
        Dim DifferenceLowerBound As Double
        Dim difference As Double
        Dim MAD As Double
        Dim n As Integer
        Dim rDetails As Integer
        Dim sRange As String
        Dim uRng As String
        Dim oRng As String
        Dim BRng As String
        Dim testLevel As Double

        rDetails = Writer.wksRow
        testLevel = benfordCL

        benfordTestOutputHeader(True, aaMsg(1912, "Second Digit Test", False), _
                            aaMsg(3001, "Second Digit", False), _
                            aaMsg(1926, "Count", False), _
                            aaMsg(1908, "Proportion", False), _
                            aaMsg(1909, "Benford Proportion", False), _
                            aaMsg(1910, "Difference", False), _
                            aaMsg(3370, "Upper Bound", False), _
                            aaMsg(3306, "Lower Bound", False), _
                            aaMsg(3371, "Z Statistic", False))

        benfordTestOutputKeyValuesHeader(Subset)

        ' Ten detail rows span wksRow to wksRow + 9, so the MAD cell sits on row wksRow + 10.
        uRng = xlMakeColumnRange(DetailsColumn + 2, Writer.wksRow, Writer.wksRow + 9)
        oRng = xlMakeColumnRange(DetailsColumn + 3, Writer.wksRow, Writer.wksRow + 9)

        sRange = xlMakeRCCellRange(Writer.wksRow + 10, DetailsColumn + 4)

        BRng = xlMakeRCColumnRange(DetailsColumn, Writer.wksRow, Writer.wksRow + 9)

        n = 0
        For bytek = 0 To 9
            n = n + benDigitc(bytek)
        Next bytek

        For bytek = 0 To 9

            ' The digit label has no number format, unlike the first digit table.
            Call Writer.wksWriteCellEx(DetailsColumn, bytek, "")
            Call Writer.wksWriteCellEx(DetailsColumn + 1, benDigitc(bytek), xlLocaleFormat("#,##0"))
            Call Writer.wksWriteCellEx(DetailsColumn + 2, benDigitf(bytek), xlLocaleFormat("#.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 3, benDigitfb(bytek), xlLocaleFormat("#.00000"))

            difference = Math.Abs(benDigitf(bytek) - benDigitfb(bytek))

            Call Writer.wksWriteCellEx(DetailsColumn + 4, difference, xlLocaleFormat("#.00000"))
            MAD = MAD + difference

            DifferenceUpperBound = benDigitfb(bytek) + (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) + (1 / (2 * n))
            DifferenceLowerBound = benDigitfb(bytek) - (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) - (1 / (2 * n))

            Dim Z As Double = (difference - (1 / (2 * n))) / (Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n))

            Call Writer.wksWriteCellEx(DetailsColumn + 5, DifferenceUpperBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 6, DifferenceLowerBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 7, Z, xlLocaleFormat("0.00000"))

            Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 7, False, Excel.Constants.xlRight, "")

            Call Writer.wksNextRow()

        Next

        ' Link values 0 to 9 line up with the ten rows written from rDetails + 1.
        Call SetDigitHyperlinks(Subset, rDetails, 0, 9, "SecondDigit")
        Call SetKeyHyperlinks(Subset, rDetails)

        ' Mean over the ten second-digit differences.
        MAD = MAD / 10

        Call Writer.wksWriteCellEx(DetailsColumn + 0, aaMsg(2165, "Total", False), "")
        Call Writer.wksWriteCellEx(DetailsColumn + 1, n, xlLocaleFormat("#,##0"))
        Call Writer.wksWriteCellEx(DetailsColumn + 3, aaMsg(3373, "Mean Absolute Difference", False), "") ' Mean Absolute Difference
        Call Writer.wksWriteCellEx(DetailsColumn + 4, MAD, xlLocaleFormat("#.0000000"))

        Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn + 3, DetailsColumn + 4, True, Excel.Constants.xlRight, "")

        Call Writer.wksNextRow()

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

        If chkChart.Checked Then
            Call ChartDigit(BSheet, aaMsg(1913, "Second Digit Test for ", False) & AmountFieldName, uRng, aaMsg(1908, "Proportion", False), oRng, aaMsg(1909, "Benford Proportion", False), sRange, Writer.wksRow, 1, BRng)
            Call Writer.wksNextRow()
        End If

    End Sub
    ''' <summary>
    ''' First two digits table over values 10 to 99: 90 rows, MAD over 90, and an optional condensed
    ''' view that hides the middle rows.
    ''' </summary>
    Public Sub benfordFirstTwoDigitsTestOutput( _
        ByVal Subset As Integer _
        )
        Dim bytek As Integer
        Dim DifferenceUpperBound As Double
        Dim DifferenceLowerBound As Double
        Dim difference As Double
        Dim MAD As Double
        Dim n As Integer
        Dim rDetails As Integer
        Dim sRange As String
        Dim uRng As String
        Dim oRng As String
        Dim BRng As String

        Dim testLevel As Double

        rDetails = Writer.wksRow
        testLevel = benfordCL

        benfordTestOutputHeader(True, aaMsg(1914, "First Two Digits Test", False), _
                            aaMsg(3002, "First Two Digits", False), _
                            aaMsg(1926, "Count", False), _
                            aaMsg(1908, "Proportion", False), _
                            aaMsg(1909, "Benford Proportion", False), _
                            aaMsg(1910, "Difference", False), _
                            aaMsg(3370, "Upper Bound", False), _
                            aaMsg(3306, "Lower Bound", False), _
                            aaMsg(3371, "Z Statistic", False))

        benfordTestOutputKeyValuesHeader(Subset)

        ' The 90 detail rows span wksRow to wksRow + 89, putting the MAD cell on row wksRow + 90.
        uRng = xlMakeColumnRange(DetailsColumn + 2, Writer.wksRow, Writer.wksRow + 89)
        oRng = xlMakeColumnRange(DetailsColumn + 3, Writer.wksRow, Writer.wksRow + 89)

        sRange = xlMakeRCCellRange(Writer.wksRow + 90, DetailsColumn + 4)

        BRng = xlMakeRCColumnRange(DetailsColumn, Writer.wksRow, Writer.wksRow + 89)

        n = 0
        ' The hidden block is fixed before the loop. The first detail row holds 10, so wksRow + 11
        ' is value 21 and wksRow + 79 is value 89; the rows for 10 to 20 and 90 to 99 stay
        ' visible.
        Dim j As Integer = Writer.wksRow + 11
        Dim r As Integer = Writer.wksRow + 79

        For bytek = 10 To 99
            n = n + benDigitc(bytek)

        Next bytek

        For bytek = 10 To 99

            ' The "[hidden rows]" marker goes in column 1 on the visible rows just before and
            ' after the hidden block, the rows for 20 and 90.
            If chkCondensed.Checked = True And ((bytek = 20) Or (bytek = 90)) Then
                Call Writer.wksWriteCell(1, aaMsg(1916, "[hidden rows]", False), False) ' [hidden rows]
            End If

            Call Writer.wksWriteCellEx(DetailsColumn, bytek, "")
            Call Writer.wksWriteCellEx(DetailsColumn + 1, benDigitc(bytek), xlLocaleFormat("#,##0"))
            Call Writer.wksWriteCellEx(DetailsColumn + 2, benDigitf(bytek), xlLocaleFormat("#.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 3, benDigitfb(bytek), xlLocaleFormat("#.00000"))

            difference = Math.Abs(benDigitf(bytek) - benDigitfb(bytek))

            Call Writer.wksWriteCellEx(DetailsColumn + 4, difference, xlLocaleFormat("#.00000"))

            MAD = MAD + difference


            DifferenceUpperBound = benDigitfb(bytek) + (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) + (1 / (2 * n))
            DifferenceLowerBound = benDigitfb(bytek) - (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) - (1 / (2 * n))

            Dim Z As Double = (difference - (1 / (2 * n))) / (Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n))

            Call Writer.wksWriteCellEx(DetailsColumn + 5, DifferenceUpperBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 6, DifferenceLowerBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 7, Z, xlLocaleFormat("0.00000"))

            Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 7, False, Excel.Constants.xlRight, "")

            Call Writer.wksNextRow()

        Next

        ' Links for values 10 to 99 land on rows rDetails + 1 to rDetails + 90, the rows just
        ' written.
        Call SetDigitHyperlinks(Subset, rDetails, 10, 99, "First2Digits")
        Call SetKeyHyperlinks(Subset, rDetails)

        MAD = MAD / 90

        Call Writer.wksWriteCellEx(DetailsColumn + 0, aaMsg(2165, "Total", False), "") 'Total
        Call Writer.wksWriteCellEx(DetailsColumn + 1, n, xlLocaleFormat("#,##0"))
        Call Writer.wksWriteCellEx(DetailsColumn + 3, aaMsg(3373, "Mean Absolute Difference", False), "") ' Mean Absolute Difference
        Call Writer.wksWriteCellEx(DetailsColumn + 4, MAD, xlLocaleFormat("#.0000000"))

        Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn + 3, DetailsColumn + 4, True, Excel.Constants.xlRight, "")

        Call Writer.wksNextRow()

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

        ' Rows are hidden after flushing, so the written values stay in place and only their
        ' display is collapsed.
        If chkCondensed.Checked = True Then
            BSheet.Range(xlMakeRange(j, 1, r, 1)).EntireRow.Hidden = True
        End If

        If chkChart.Checked Then
            Call ChartDigit(BSheet, aaMsg(1917, "First 2 Digits Test for ", False) & AmountFieldName, uRng, aaMsg(1908, "Proportion", False), oRng, aaMsg(1909, "Benford Proportion", False), sRange, Writer.wksRow, 1, BRng)
            Call Writer.wksNextRow()
        End If

    End Sub
    ''' <summary>
    ''' First three digits table over values 100 to 999: 900 rows, MAD over 900, and the same
    ''' condensed scheme as the first two digits table.
    ''' </summary>
    Public Sub benfordFirstThreeDigitsTestOutput( _
        ByVal Subset As Integer _
        )
        Dim bytek As Integer
        Dim DifferenceUpperBound As Double
        Dim DifferenceLowerBound As Double
        Dim difference As Double
        Dim MAD As Double
        Dim n As Integer
        Dim uRng As String
        Dim oRng As String
        Dim BRng As String
        Dim sRange As String
        Dim rDetails As Integer
        Dim testLevel As Double

        rDetails = Writer.wksRow
        testLevel = benfordCL

        benfordTestOutputHeader(True, aaMsg(1918, "First Three Digits Test", False), _
                            aaMsg(3003, "First Three Digits", False), _
                            aaMsg(1926, "Count", False), _
                            aaMsg(1908, "Proportion", False), _
                            aaMsg(1909, "Benford Proportion", False), _
                            aaMsg(1910, "Difference", False), _
                            aaMsg(3370, "Upper Bound", False), _
                            aaMsg(3306, "Lower Bound", False), _
                            aaMsg(3371, "Z Statistic", False))

        benfordTestOutputKeyValuesHeader(Subset)

        uRng = xlMakeColumnRange(DetailsColumn + 2, Writer.wksRow, Writer.wksRow + 899)
        oRng = xlMakeColumnRange(DetailsColumn + 3, Writer.wksRow, Writer.wksRow + 899)

        sRange = xlMakeRCCellRange(Writer.wksRow + 900, DetailsColumn + 4)

        BRng = xlMakeRCColumnRange(DetailsColumn, Writer.wksRow, Writer.wksRow + 899)

        n = 0
        ' The first detail row holds 100, so wksRow + 11 is 111 and wksRow + 889 is 989; with
        ' markers on 110 and 990, only 100 to 110 and 990 to 999 stay visible.
        Dim j As Integer = Writer.wksRow + 11
        Dim r As Integer = Writer.wksRow + 889
        For bytek = 100 To 999
            n = n + benDigitc(bytek)

        Next bytek

        For bytek = 100 To 999

            If chkCondensed.Checked = True And ((bytek = 110) Or (bytek = 990)) Then
                Call Writer.wksWriteCell(1, aaMsg(1916, "[hidden rows]", False), False) ' [hidden rows]
            End If

            Call Writer.wksWriteCellEx(DetailsColumn, bytek, "")
            Call Writer.wksWriteCellEx(DetailsColumn + 1, benDigitc(bytek), xlLocaleFormat("#,##0"))
            Call Writer.wksWriteCellEx(DetailsColumn + 2, benDigitf(bytek), xlLocaleFormat("#.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 3, benDigitfb(bytek), xlLocaleFormat("#.00000"))

            difference = Math.Abs(benDigitf(bytek) - benDigitfb(bytek))

            Call Writer.wksWriteCellEx(DetailsColumn + 4, difference, xlLocaleFormat("#.00000"))

            MAD = MAD + difference

            DifferenceUpperBound = benDigitfb(bytek) + (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) + (1 / (2 * n))
            DifferenceLowerBound = benDigitfb(bytek) - (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) - (1 / (2 * n))

            Dim Z As Double = (difference - (1 / (2 * n))) / (Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n))

            Call Writer.wksWriteCellEx(DetailsColumn + 5, DifferenceUpperBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 6, DifferenceLowerBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 7, Z, xlLocaleFormat("0.00000"))
            Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 7, False, Excel.Constants.xlRight, "")

            Call Writer.wksNextRow()

        Next

        ' 900 links, so SetDigitHyperlinks shows its own progress here.
        Call SetDigitHyperlinks(Subset, rDetails, 100, 999, "First3Digits")
        Call SetKeyHyperlinks(Subset, rDetails)

        MAD = MAD / 900

        Call Writer.wksWriteCellEx(DetailsColumn + 0, aaMsg(2165, "Total", False), "") ' total
        Call Writer.wksWriteCellEx(DetailsColumn + 1, n, xlLocaleFormat("#,##0"))
        Call Writer.wksWriteCellEx(DetailsColumn + 3, aaMsg(3373, "Mean Absolute Difference", False), "") ' Mean Absolute Difference
        Call Writer.wksWriteCellEx(DetailsColumn + 4, MAD, xlLocaleFormat("#.0000000"))

        Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn + 3, DetailsColumn + 4, True, Excel.Constants.xlRight, "")

        Call Writer.wksNextRow()

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

        If chkCondensed.Checked = True Then
            BSheet.Range(xlMakeRange(j, 1, r, 1)).EntireRow.Hidden = True
        End If

        If chkChart.Checked Then
            Call ChartDigit(BSheet, aaMsg(1920, "First 3 Digits Test for ", False) & AmountFieldName, uRng, aaMsg(1908, "Proportion", False), oRng, aaMsg(1909, "Benford Proportion", False), sRange, Writer.wksRow, 1, BRng)
            Call Writer.wksNextRow()
        End If

    End Sub
    ''' <summary>
    ''' Last two digits table over values 0 to 99: 100 rows, MAD over 100, and a condensed view that
    ''' keeps only the ends visible.
    ''' </summary>
    Public Sub benfordLastTwoDigitsTestOutput( _
        ByVal Subset As Integer _
        )
        Dim bytek As Integer
        Dim DifferenceUpperBound As Double
        Dim DifferenceLowerBound As Double
        Dim difference As Double
        Dim MAD As Double
        Dim n As Integer
        Dim uRng As String
        Dim oRng As String
        Dim BRng As String
        Dim sRange As String
        Dim rDetails As Integer
        Dim testLevel As Double

        rDetails = Writer.wksRow
        testLevel = benfordCL

        benfordTestOutputHeader(True, aaMsg(1921, "Last Two Digits Test", False), _
                            aaMsg(3004, "Last Two Digits", False), _
                            aaMsg(1926, "Count", False), _
                            aaMsg(1908, "Proportion", False), _
                            aaMsg(1909, "Benford Proportion", False), _
                            aaMsg(1910, "Difference", False), _
                            aaMsg(3370, "Upper Bound", False), _
                            aaMsg(3306, "Lower Bound", False), _
                            aaMsg(3371, "Z Statistic", False))

        benfordTestOutputKeyValuesHeader(Subset)

        uRng = xlMakeColumnRange(DetailsColumn + 2, Writer.wksRow, Writer.wksRow + 99)
        oRng = xlMakeColumnRange(DetailsColumn + 3, Writer.wksRow, Writer.wksRow + 99)

        sRange = xlMakeRCCellRange(Writer.wksRow + 100, DetailsColumn + 4)

        BRng = xlMakeRCColumnRange(DetailsColumn, Writer.wksRow, Writer.wksRow + 99)

        n = 0
        ' The first detail row holds 0, so wksRow + 11 is 11 and wksRow + 89 is 89; with markers
        ' on 10 and 90, rows 0 to 10 and 90 to 99 stay visible.
        Dim j As Integer = Writer.wksRow + 11
        Dim r As Integer = Writer.wksRow + 89
        For bytek = 0 To 99
            n = n + benDigitc(bytek)

        Next bytek

        For bytek = 0 To 99

            If chkCondensed.Checked = True And ((bytek = 10) Or (bytek = 90)) Then
                Call Writer.wksWriteCell(1, aaMsg(1916, "[hidden rows]", False), False) ' [hidden rows]
            End If

            Call Writer.wksWriteCellEx(DetailsColumn, bytek, "")
            Call Writer.wksWriteCellEx(DetailsColumn + 1, benDigitc(bytek), xlLocaleFormat("#,##0"))
            Call Writer.wksWriteCellEx(DetailsColumn + 2, benDigitf(bytek), xlLocaleFormat("#.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 3, benDigitfb(bytek), xlLocaleFormat("#.00000"))

            difference = Math.Abs(benDigitf(bytek) - benDigitfb(bytek))

            Call Writer.wksWriteCellEx(DetailsColumn + 4, difference, xlLocaleFormat("#.00000"))

            MAD = MAD + difference

            DifferenceUpperBound = benDigitfb(bytek) + (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) + (1 / (2 * n))
            DifferenceLowerBound = benDigitfb(bytek) - (testLevel * Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n)) - (1 / (2 * n))

            Dim Z As Double = (difference - (1 / (2 * n))) / (Math.Sqrt((benDigitfb(bytek) * (1 - benDigitfb(bytek))) / n))

            Call Writer.wksWriteCellEx(DetailsColumn + 5, DifferenceUpperBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 6, DifferenceLowerBound, xlLocaleFormat("0.00000"))
            Call Writer.wksWriteCellEx(DetailsColumn + 7, Z, xlLocaleFormat("0.00000"))
            Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 7, False, Excel.Constants.xlRight, "")

            Call Writer.wksNextRow()


        Next

        ' Links for 0 to 99 go on rows rDetails + 1 to rDetails + 100.
        Call SetDigitHyperlinks(Subset, rDetails, 0, 99, "Last2Digits")
        Call SetKeyHyperlinks(Subset, rDetails)

        MAD = MAD / 100

        Call Writer.wksWriteCellEx(DetailsColumn + 0, aaMsg(2165, "Total", False), "") ' total
        Call Writer.wksWriteCellEx(DetailsColumn + 1, n, xlLocaleFormat("#,##0"))
        Call Writer.wksWriteCellEx(DetailsColumn + 3, aaMsg(3373, "Mean Absolute Difference", False), "") ' Mean Absolute Difference
        Call Writer.wksWriteCellEx(DetailsColumn + 4, MAD, xlLocaleFormat("#.0000000"))

        Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn + 3, DetailsColumn + 4, True, Excel.Constants.xlRight, "")

        Call Writer.wksNextRow()

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

        If chkCondensed.Checked = True Then
            BSheet.Range(xlMakeRange(j, 1, r, 1)).EntireRow.Hidden = True
        End If

        If chkChart.Checked Then
            Call ChartDigit(BSheet, aaMsg(1922, "Last 2 Digit Test for ", False) & AmountFieldName, uRng, aaMsg(1908, "Proportion", False), oRng, aaMsg(1909, "Benford Proportion", False), sRange, Writer.wksRow, 1, BRng)
            Call Writer.wksNextRow()
        End If

    End Sub
    ''' <summary>
    ''' Lists up to 30 amounts that occur at least twice, scanning BenfordSummed from its last entry
    ''' back to its first. Each row shows count, amount and rank, or "None" when there are no
    ''' duplicates.
    ''' </summary>
    Public Sub benfordNumberDuplicationTestOutput( _
        ByVal Subset As Integer _
        )

        Dim i As Integer
        Dim rDetails As Integer

        rDetails = Writer.wksRow

        benfordTestOutputHeader(True, aaMsg(1923, "Number Duplication Test", False), aaMsg(1926, "Count", False), aaMsg(1925, "Amount", False), aaMsg(1924, "Rank", False))

        benfordTestOutputKeyValuesHeader(Subset)

        Dim c As Integer = 1
        Dim j As Integer = 0
        ' m caps the listing at 30 or the table size, whichever is smaller; c is the next rank and
        ' stops the scan once it passes m.
        Dim m As Integer = 30
        If m > nBenfordSummed Then
            m = nBenfordSummed
        End If
        For i = nBenfordSummed To 1 Step -1
            If BenfordSummed(i).Count >= 2 Then
                j = j + 1
                ' The "Top 30" caption goes in column 1 beside the first listed amount, which is
                ' also the key-values row.
                If j = 1 Then
                    Call Writer.wksWriteCellEx(1, aaMsg(3005, "Top 30 duplicated items", False), "") 'Top 30 duplicated items
                    Call Writer.wksFormatRow(Writer.wksRow, 1, 1, False, Excel.Constants.xlLeft, "")
                End If
                Call Writer.wksWriteCellEx(DetailsColumn, BenfordSummed(i).Count, xlLocaleFormat("#,###"))
                Call Writer.wksWriteCellEx(DetailsColumn + 1, BenfordSummed(i).Amount, xlLocaleFormat("#,###.0000"))
                Call Writer.wksWriteCellEx(DetailsColumn + 2, c, "")
                Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 2, False, Excel.Constants.xlRight, "")
                Call Writer.wksNextRow()
                c = c + 1
                If c > m Then
                    Exit For
                End If
            End If
        Next
        ' With no amount occurring twice, a single "None" row stands in for the list.
        If j = 0 Then
            Call Writer.wksWriteCellEx(DetailsColumn, aaMsg(1932, "None", False), "")  'none
            Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn, False, Excel.Constants.xlRight, "")
            Call Writer.wksNextRow()
        End If

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

        ' j rows were listed, so exactly j amount cells get links, starting one row below the
        ' header.
        Call SetDupsHyperlinks(Subset, rDetails, DetailsColumn + 1, j)
        Call SetKeyHyperlinks(Subset, rDetails)

    End Sub
    ''' <summary>
    ''' One-row table for the subset: the NFF value from BenfordNFF and the duplication count from
    ''' BenfordNFFn, written on the key-values row.
    ''' </summary>
    Public Sub benfordSubsetNFFTestOutput( _
        ByVal Subset As Integer _
        )

        Dim rDetails As Integer

        rDetails = Writer.wksRow

        benfordTestOutputHeader(True, aaMsg(1927, "Number Frequency Factor", False), aaMsg(1928, "NFF", False), aaMsg(1929, "Duplications", False))

        benfordTestOutputKeyValuesHeader(Subset)

        ' Both values sit on the same row as the key values, right of the Count column.
        Call Writer.wksWriteCellEx(DetailsColumn, BenfordNFF, xlLocaleFormat("#0.0000"))
        Call Writer.wksWriteCellEx(DetailsColumn + 1, BenfordNFFn, xlLocaleFormat("#,###"))

        Call SetKeyHyperlinks(Subset, rDetails)

        Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 1, True, Excel.Constants.xlRight, "")

        Call Writer.wksNextRow()

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

    End Sub
    Public Sub benfordSubsetNumberDuplicationTestOutput( _
        ByVal Subset As Integer _
        )

    End Sub
    ''' <summary>
    ''' One-row table showing BenfordRSF. Its header asks for no page break, so it follows the
    ''' previous table on the same page.
    ''' </summary>
    Public Sub benfordSubsetRSFTestOutput( _
        ByVal Subset As Integer _
        )
        Dim rDetails As Integer

        rDetails = Writer.wksRow

        ' Passing False skips the page break even when results are paginated.
        benfordTestOutputHeader(False, aaMsg(1936, "Relative Size Factor", False), aaMsg(1937, "RSF", False))

        benfordTestOutputKeyValuesHeader(Subset)

        Call Writer.wksWriteCellEx(DetailsColumn, BenfordRSF, xlLocaleFormat("#,##0.0000"))

        Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn, True, Excel.Constants.xlRight, "")

        Call SetKeyHyperlinks(Subset, rDetails)

        Call Writer.wksNextRow()

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

    End Sub
    ''' <summary>
    ''' One-row table with the count of rounded amounts and the multiples tested, plus a drill-down
    ''' link on the count. Like the RSF table it asks for no page break.
    ''' </summary>
    Public Sub benfordSubsetRoundNumbersTestOutput( _
        ByVal Subset As Integer _
        )
        Dim bytek As Integer
        Dim rDetails As Integer
        Dim Mults As String
        Dim s As String

        rDetails = Writer.wksRow

        benfordTestOutputHeader(False, aaMsg(1933, "Round Number Test", False), aaMsg(1935, "# Rounded", False), aaMsg(1934, "Multiples", False))

        benfordTestOutputKeyValuesHeader(Subset)

        ' Builds the multiples text shown and used in the drill-down, e.g. "5, 10, 25, 50, 100"
        ' for the default list.
        Mults = ""
        For bytek = 1 To nBenfordMultiples
            Mults = Mults & VB.Format(BenfordMultiples(bytek), "#")
            If bytek < nBenfordMultiples Then Mults = Mults & ", "
        Next bytek

        Call Writer.wksWriteCellEx(DetailsColumn, nBenfordRound, xlLocaleFormat("#,###"))
        Call Writer.wksWriteCellEx(DetailsColumn + 1, Mults, "")

        Call Writer.wksFormatRow(Writer.wksRow, DetailsColumn, DetailsColumn + 1, True, Excel.Constants.xlRight, "")

        Call Writer.wksNextRow()

        Call Writer.wksNextRow()

        Call Writer.wksFlushEx()

        ' SetKeyHyperlinks also sets Keys.KeyValues to the group's, which the count's link names.
        Call SetKeyHyperlinks(Subset, rDetails)

        s = "WelleRia Drill Down: " & _
                                "DigitalAnalysisRounded " & _
                                "from [" & wksSchema.Sheet.Parent.FullName & "]'" & _
                                wksSchema.Sheet.Name & "' (" & AmountFieldName & " Rounded To " & Mults & _
                                IIf(Keys.nKeys > 0, " Group By " & Keys.KeyFieldValueList(","), "") & ")"

        ' rDetails is the header row, so rDetails + 1 is the row holding the rounded count in
        ' DetailsColumn.
        Call xlDrillDownCreateHyperLink(xlGetSheet("", ""), rDetails + 1, DetailsColumn, VB.Format(nBenfordRound, xlLocaleFormat("#,###")) & ":" & s)

    End Sub
    ''' <summary>
    ''' All three sort combos only refresh the dependent buttons; grouping is read from them when
    ''' Done is pressed.
    ''' </summary>
    Private Sub cmbPSortCol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPSortCol.SelectedIndexChanged

        Call EnableControls()

    End Sub
    Private Sub cmbSSortCol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSSortCol.SelectedIndexChanged

        Call EnableControls()

    End Sub
    Private Sub cmbTSortCol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTSortCol.SelectedIndexChanged

        Call EnableControls()

    End Sub
    ''' <summary>
    ''' Opens the multiples editor. If it leaves no multiples, the round number test is unticked;
    ''' otherwise the saved string is reloaded so the shared table and txtMultiples match what the
    ''' editor stored.
    ''' </summary>
    Private Sub cmdMultiples_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMultiples.Click

        Dim mult As String
        Dim f As New frmBenfordMultiples

        ' The dialog is shown only when its Initialize succeeds, but the count check below runs
        ' either way.
        If f.Initialize() Then f.ShowDialog()

        If nBenfordMultiples = 0 Then
            chkRoundNumbers.Checked = False
        Else
            mult = xlaGetSetting("Settings", "BenfordMultiples", "5|10|25|50|100", False)
            SetBenfordMultiples(mult)
            txtMultiples.Text = mult
        End If

        Me.Select()

    End Sub
    ''' <summary>
    ''' Same pattern for strata bands: no bands unticks stratification, otherwise the saved band
    ''' string is reparsed into the shared table and shown in txtBands.
    ''' </summary>
    Private Sub cmdStratBands_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStratBands.Click

        Dim cl As String
        Dim f As New frmBenfordStrata

        If f.Initialize() Then f.ShowDialog()

        If nBenfordStrataBands = 0 Then
            chkProfile.Checked = False
        Else
            cl = xlaGetSetting("Settings", "BenfordStrata", "-9999999999|0|0|100|100|500|500|1000|1000|5000|5000|9999999999", False)
            SetBenfordStrataBands(cl)
            txtBands.Text = cl
        End If

        Me.Select()

    End Sub
    ''' <summary>
    ''' Changes made by Initialize or while loading saved settings are ignored; otherwise the
    ''' multiples button follows this checkbox.
    ''' </summary>
    Private Sub chkRoundNumbers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRoundNumbers.CheckedChanged

        If Initializing Then Exit Sub

        If Not gLoadingSettings Then
            Call EnableControls()
        End If

    End Sub
    ''' <summary>
    ''' Same guard for stratification; the band button follows this checkbox.
    ''' </summary>
    Private Sub chkProfile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProfile.CheckedChanged

        If Initializing Then Exit Sub

        If Not gLoadingSettings Then
            Call EnableControls()
        End If

    End Sub
    ''' <summary>
    ''' Records the run as a script: header, form load, every control's current value, then a Done
    ''' click, with gMacroRecord on only while those parts are written.
    ''' </summary>
    Private Sub EmitScript()

        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)

        ScriptEmitFormLoad(SettingsType, "")

        Dim varNames As String
        varNames = ""

        ScriptEmitFormControls(Me, varNames, False)

        ScriptEmitButtonClick("Done")

        ' gMacroRecord is switched off before ScriptEmitFinit is called.
        gMacroRecord = False

        ScriptEmitFinit("", False)

    End Sub

    ''' <summary>
    ''' Ticks eight tests, leaving Round Numbers and stratification unchanged, since those need
    ''' bands or multiples set up first.
    ''' </summary>
    Private Sub cmdCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckAll.Click
        chkFirstDigit.Checked = True
        chkSecondDigit.Checked = True
        chkFirst2Digits.Checked = True
        chkFirst3Digits.Checked = True
        chkLast2Digits.Checked = True
        chkNumberDuplication.Checked = True
        chkNFF.Checked = True
        chkRSF.Checked = True
    End Sub

    ''' <summary>
    ''' Clears the same eight tests, again leaving Round Numbers and stratification as they are.
    ''' </summary>
    Private Sub cmdCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckNone.Click
        chkFirstDigit.Checked = False
        chkSecondDigit.Checked = False
        chkFirst2Digits.Checked = False
        chkFirst3Digits.Checked = False
        chkLast2Digits.Checked = False
        chkNumberDuplication.Checked = False
        chkNFF.Checked = False
        chkRSF.Checked = False
    End Sub

End Class
