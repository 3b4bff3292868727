' Fills and sizes the stratification preview grid, and on Done copies each group's block of grid
' rows onto a worksheet with drill-down hyperlinks, bold headings, page breaks, an optional chart
' and a title. cmdDone_Click checks the form state, picks or creates the output sheet, then calls
' SaveStratification once per group. Each call takes a grid-row cursor and a sheet-row cursor as
' ByRef arguments, so every block lands below the previous one. Shared form state links the steps:
' bCancel stops SetGrid once the grid cannot grow, bPage1 suppresses the page break before the
' first block, and bSaved lets Cancel close without asking. Settings are saved when the form
' closes.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports C1.Win.C1FlexGrid

Partial Public Class frmStratify
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes the 15 bold column headings of the preview at grid row rOffset. Column 5 is labelled
    ''' with the selected total column's name and is left unset when nothing is selected
    ''' (SelectedIndex -1). Both "% of Total" columns, 4 and 6, use the same message.
    ''' </summary>
    Private Sub GridHeader(ByVal rOffset As Integer)
        Dim n As Integer = lstTotals1.SelectedIndex
        SetGrid(rOffset + 0, 0, aaMsg(2455, "Strata #", False), True)
        SetGrid(rOffset + 0, 1, ">=", True)
        SetGrid(rOffset + 0, 2, "<", True)
        SetGrid(rOffset + 0, 3, aaMsg(1926, "Count", False), True)
        SetGrid(rOffset + 0, 4, aaMsg(1903, "% of Total", False), True)
        If Not (n < 0) Then
            SetGrid(rOffset + 0, 5, lstTotals1.Items.Item(n).ToString, True)
        End If
        SetGrid(rOffset + 0, 6, aaMsg(1903, "% of Total", False), True)
        SetGrid(rOffset + 0, 7, aaMsg(2456, "Sample Size", False), True)
        SetGrid(rOffset + 0, 8, aaMsg(2440, "Min Value", False), True)
        SetGrid(rOffset + 0, 9, aaMsg(2441, "Max Value", False), True)
        SetGrid(rOffset + 0, 10, aaMsg(2442, "Avg Value", False), True)
        SetGrid(rOffset + 0, 11, aaMsg(2443, "Sample Var", False), True)
        SetGrid(rOffset + 0, 12, aaMsg(2457, "Sample Std Dev", False), True)
        SetGrid(rOffset + 0, 13, aaMsg(2445, "Pop Var", False), True)
        SetGrid(rOffset + 0, 14, aaMsg(2458, "Pop Std Dev", False), True)
    End Sub

    ''' <summary>
    ''' Stores v at (r, c), first growing the grid one row at a time until row r exists. If adding
    ''' rows fails, bCancel is set and a message reports how many rows fit. After that every later
    ''' call returns at once, so an overflowing preview stops filling instead of raising an error
    ''' for each cell.
    ''' </summary>
    Private Sub SetGrid(ByVal r As Integer, ByVal c As Integer, ByVal v As Object, Optional ByVal bold As Boolean = False)
        If bCancel Then Exit Sub
        On Error GoTo IGNOREGRIDEXTENDERROR
        Do Until r < Grid.Rows.Count
            Grid.Rows.Add()
        Loop
        ' Error trapping ends here, so a failure while writing or styling the cell is raised to
        ' the caller rather than reported as too many groups.
        On Error GoTo 0

        Grid(r, c) = v
        If bold Then
            Grid.Row = r
            Grid.Col = c
            Grid.SetCellStyle(r, c, "BoldCell")
        End If
        Exit Sub
IGNOREGRIDEXTENDERROR:
        bCancel = True
        jwMsgBox(aaMsg(2454, "Error: There are too many different groups to process.", False) & vbCrLf & vbCrLf & aaMsg(2988, "There is only enough room to preview ", False) & CStr(Grid.Rows.Count) & " " & aaMsg(2989, "rows", False), True)
    End Sub

    Private Sub ColorCells()
    End Sub

    ''' <summary>
    ''' Sizes the first two columns of sGrid to their contents and hides column 2 by giving it zero
    ''' width, which keeps its values in the grid.
    ''' </summary>
    Private Sub AutoFitSGrid()
        sGrid.AutoSizeCol(0)
        sGrid.AutoSizeCol(1)
        sGrid.Cols.Item(2).Width = 0
    End Sub
    ''' <summary>
    ''' Columns 1 and 2 hold the band bounds and get the width of the dtp control instead of fitting
    ''' their text. Column 7, Sample Size, is fitted only when sampling is checked and otherwise
    ''' keeps its width. All other columns fit their contents.
    ''' </summary>
    Private Sub AutoFitGrid()
        Dim j As Integer
        For j = 0 To Me.Grid.Cols.Count - 1
            If (j = 1 Or j = 2) Then
                Grid.Cols.Item(j).Width = dtp.Width
            Else
                If (j = 7) Then
                    If chkSample.Checked Then
                        Grid.AutoSizeCol(j)
                    End If
                Else
                    Grid.AutoSizeCol(j)
                End If
            End If
        Next j
    End Sub
    ''' <summary>
    ''' Saves the auto-increment text, the auto-fill band settings and the chart checkbox before
    ''' script finalisation and disposal, so they are stored whichever button closed the form.
    ''' </summary>
    Private Sub Handle_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'save settings
        xlaSaveSetting(SettingsType, "AutoIncrement", txtAutoIncr.Text)
        xlaSaveSetting(SettingsType, "AutoFillBands", nStratifyAutoFillBands)
        xlaSaveSetting(SettingsType, "AutoFillBandWidth", StratifyAutoFillBandWidth)
        xlaSaveSettingChecked("Settings", "ChartStrata", chkChart.Checked)

        EmitScriptFinit()
        adFormDispose(Me, True)
    End Sub

    ''' <summary>
    ''' Asks for confirmation only while bSaved is False, and answering No keeps the form open and
    ''' emits nothing. Once results are saved, Cancel closes straight away with DialogResult Cancel.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim CancelDialog As MsgBoxResult
        If Not bSaved Then
            CancelDialog = MsgBox(aaMsg(2428, "You have not saved the results. Are you sure that you want to cancel?", False), MsgBoxStyle.YesNo + MsgBoxStyle.Question)
            If (CancelDialog = MsgBoxResult.No) Then Exit Sub
        End If
        ScriptEmitButtonClick("Cancel")
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Refuses to run until a profile has been computed (bProfileClicked). bPage1 is set first so
    ''' the first SaveStratification call adds no page break.
    ''' </summary>
    Sub cmdDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDone.Click
        Dim bInsert As Boolean
        Dim bChart As Boolean
        Dim ws As Worksheet
        Dim SheetRow As Integer
        Dim GroupNo As Integer
        Dim SheetName As String
        Dim wsSync As Worksheet
        Dim r As String
        Dim TitleText As String
        Dim ek As Integer
        Dim i As Integer

        If Not bProfileClicked Then
            jwMsgBox(aaMsg(2420, "You have not completed the stratification.", False), True)
            Exit Sub
        End If
        bPage1 = True
        If chkChart.Checked Then
            ' With nBands bands the chart has nBands + 2 strata, the two extra rows holding values
            ' below the first band and at or above the last. This rejects more than 16 bands: 16
            ' bands give 18 and pass, while 17 give 19 and are refused.
            If (Strat.nBands + 2 > 18) Then
                jwMsgBox(aaMsg(2421, "Charts are only available where the number of stratum is 16 or less.", False), True)
                Exit Sub
            End If
            ' A -1 in slot 1 means no chart columns are set up yet. All eight slots are cleared,
            ' and slot 1 gets offset 2 when the total column is a real worksheet column, else 0.
            ' Offsets count from the Count column of the saved block, so 2 charts the total column
            ' and 0 charts Count.
            If StratifyChartColumns(1) = -1 Then
                For i = 1 To 8
                    StratifyChartColumns(i) = -1
                Next i
                i = lstTotals1.SelectedIndex
                If i >= 0 AndAlso wksSchema.ColumnNumber(lstTotals1.Items(i).ToString, True) > 0 Then StratifyChartColumns(1) = 2 Else StratifyChartColumns(1) = 0
            Else
                i = lstTotals1.SelectedIndex
                ' When slots are already set, slots 3 to 8 are cleared whenever no valid total
                ' column is selected; slots 1 and 2 keep their offsets.
                If i < 0 OrElse wksSchema.ColumnNumber(lstTotals1.Items(i).ToString, True) <= 0 Then
                    For i = 3 To 8
                        StratifyChartColumns(i) = -1
                    Next i
                End If
            End If
            ' Counts the slots that are not -1. SaveStratification reads slots 1 up to this count,
            ' so the set slots are expected to come first.
            nStratifyChartColumns = 0
            For i = 1 To 8
                If StratifyChartColumns(i) <> -1 Then nStratifyChartColumns = nStratifyChartColumns + 1
            Next i
        End If
        If StratKeys.nGroups >= rppMaxGroups Then
            jwMsgBox(aaMsg(1782, "Your worksheet contains ", False) & StratKeys.nGroups & aaMsg(1783, " groups. Only ", False) & rppMaxGroups & aaMsg(1784, " groups can be analyzed.", False), True)
            Exit Sub
        End If

        'charts cannot be created when the macro recorder is running
        bChart = chkChart.Checked
        ' The chart choice is kept in bChart and the box is unchecked while a macro recorder is
        ' active, so SaveStratification skips ChartStrat. The choice is restored once saving
        ' finishes.
        GetMacroRecorderCodeModule()
        If Not MacroRecorderCodeModule Is Nothing Then
            chkChart.Checked = False
            jwMsgBox(aaMsg(3194, "Because macro recording is enabled, the requested charts will not be generated at this time. Instead, they will be generated when the code in the macro is run.", False), True)
        End If

        EmitScriptDone()

        Me.Hide()
        xlScreenRefresh(False, False, False)
        bInsert = chkAppendOutputToSheet.Checked
        SheetName = wksSchema.SelectSheet(aaMsg(2422, "Stratified", False), bInsert, "", False)
        ' An empty sheet name means sheet selection was abandoned. The form is shown again with
        ' screen updating back on, and nothing is written.
        If (SheetName = "") Then
            Me.Show()
            xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If
        ' xlAddinStatus is 2 while output is being written and 3 once saving completes.
        xlAddinStatus = 2
        xlActivateSelectedSheet("", "")
        wsSync = Nothing
        ' When appending, output is built on a temporary sheet while the chosen sheet is kept in
        ' wsSync. The result is copied onto wsSync after the title is added.
        If bInsert Then
            wsSync = AddinModule.ExcelApp.ActiveSheet
            ws = xlCreateTempSheet()
        Else
            ws = AddinModule.ExcelApp.ActiveSheet
        End If
        r = xlMakeCellRange(1, Strat.Column + 1)
        Strat.bAddStrata = False
        Strat.Sheet = ws
        ' One block is saved per group when grouping is on, otherwise a single block.
        If chkGroup.Checked Then
            GroupNo = StratKeys.nGroups
        Else
            GroupNo = 1
        End If
        ' SheetRow and ek are passed, in that order, to SaveStratification's ByRef r and SheetRow
        ' parameters. Here SheetRow is therefore the preview-grid row cursor starting at 0, and ek
        ' is the worksheet row cursor starting at 1. Each call moves both past the block it wrote.
        SheetRow = 0
        ek = 1
        StatusInit(False)
        UpdateStatusPC(aaMsg(2986, "Saving Stratification...", False), 0, GroupNo, "")
        For i = 1 To GroupNo
            UpdateStatusPC(aaMsg(2987, "Saving Group #", False) & " " & i, i, GroupNo, "")
            SaveStratification(i, SheetRow, ek)
            ' Stops writing further groups when the status dialog is cancelled; blocks already
            ' written stay on the sheet.
            If bStatusCancel() Then Exit For
        Next i

        ' Autofit spans 14 data columns, plus one per key column when group values are written,
        ' from row 1 to the value left in SheetRow by the last call.
        If chkIncludeGroups.Checked Then
            r = xlMakeRange(1, 1, SheetRow, 14 + StratKeys.nKeys)
        Else
            r = xlMakeRange(1, 1, SheetRow, 14)
        End If
        Strat.Sheet.Range(r).Columns.AutoFit()
        ' Right-aligns the Strata number column. It sits after the key columns when groups are
        ' included and is column 1 otherwise.
        If chkIncludeGroups.Checked Then
            r = xlMakeColumnRange(StratKeys.nKeys + 1, 1, SheetRow)
        Else
            r = xlMakeColumnRange(1, 1, SheetRow - 1)
        End If
        Strat.Sheet.Range(r).Columns.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
        ' The title lists the source book and sheet, both column names, and every band as "low -
        ' high", comma separated. The group-by fields are added only when grouping is on.
        TitleText = THISAPP & aaMsg(2423, " Stratification", False) & vbLf
        TitleText = TitleText & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
        TitleText = TitleText & aaMsg(2417, "Column ", False) & lstTotals.Text & vbLf
        TitleText = TitleText & aaMsg(1792, "Total Column: ", False) & lstTotals1.Text & vbLf
        TitleText = TitleText & aaMsg(2418, "Bands ", False) & Strat.nBands & ": "
        For i = 1 To Strat.nBands
            TitleText = TitleText & Strat(i).vLow & " - " & Strat(i).vHigh
            If (i < Strat.nBands) Then TitleText = TitleText & ", "
        Next i
        TitleText = TitleText & vbLf
        If chkGroup.Checked Then
            TitleText = TitleText & aaMsg(1795, "Group By ", False) & StratKeys.FieldList(",", wksSchema, True) & vbLf
        End If
        If chkGroup.Checked Then
            If chkIncludeGroups.Checked Then
                ek = StratKeys.nKeys + 4
            Else
                ek = StratKeys.nKeys + 3
            End If
        Else
            ek = 4
        End If
        Dim ws2 As New clsWorksheetSchema()
        ' ws2 is initialised from empty book and sheet names. When that succeeds, the row count
        ' and "//" are appended to the title before FormatSheet writes it at row 1, column 1.
        If ws2.Init("", "", False, True, False) Then
            TitleText = TitleText & aaMsg(1796, "# Rows: ", False) & ws2.nRows & vbLf
            TitleText = TitleText & "//"
            ws2.FormatSheet(1, 1, False, TitleText, False, False, True, True, False)
        End If
        If bInsert Then Call ws2.CopySheet(wsSync, True, True, True, True, False)
        ' bSaved lets a later Cancel close without a prompt. chkChart gets back the choice saved
        ' before the macro-recorder check.
        bSaved = True
        chkChart.Checked = bChart
        oResources.SetCurrentSheet("")
        xlAddinStatus = 3
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    ''' <summary>
    ''' Copies one group's block of preview rows to the worksheet. r is the grid row of the group's
    ''' first row and SheetRow is the sheet row where the block starts. On return r points at the
    ''' next group's first grid row and SheetRow at the next free sheet row. GroupNo only decides
    ''' whether the block heading is bolded.
    ''' </summary>
    Private Sub SaveStratification(ByVal GroupNo As Integer, ByRef r As Integer, ByRef SheetRow As Integer)
        Dim DrillRange As String
        Dim SaveValues As Object
        Dim KeyValue() As Object
        Dim Field() As Object
        Dim ProfileSheetTitle As String
        Dim TotalTitle As String
        Dim tKeyName As String
        Dim ProfileChartColumn As String
        Dim ProfileChartNames() As String
        Dim GroupTitle As String
        Dim CommandString As String
        Dim ProfileBand As Integer
        Dim GoodSampleSizeRow As Integer
        Dim str2 As String
        Dim ProfileChartColumns() As String
        Dim strBandLowDate As String
        Dim strBandHighDate As String
        Dim bBandIsDate As Boolean
        Dim ProfileSheetDeltaRow As Integer
        Dim DeltaColumn As Integer
        Dim ProfileDataHeaderRow As Integer
        Dim ProfileDataColumn As Integer
        Dim ProfileDataRow As Integer
        Dim k As Integer
        Dim c As Integer
        Dim j As Integer
        Dim n As Integer
        Dim nCol As Integer
        Dim nKeyCols As Integer
        Dim ek As Integer

        nKeyCols = StratKeys.nKeys
        ' Field and KeyValue are indexed from 1 to nKeys, so at most six keys fit.
        ReDim Field(6), KeyValue(6)
        GroupTitle = ""
        For k = 1 To nKeyCols
            ' A key cell holding "Region = East" is split at the first "=": Field(k) becomes
            ' "Region" (trimmed) and KeyValue(k) becomes " East". Without "=", Field(k) stays
            ' empty and KeyValue(k) is the whole cell.
            KeyValue(k) = Grid(r, k - 1)
            n = InStr(1, KeyValue(k), "=")
            If n > 0 Then
                Field(k) = AllTrim(Mid(KeyValue(k), 1, n - 1))
                KeyValue(k) = Mid(KeyValue(k), n + 1)
            End If
        Next k
        ' The output array has nBands + 4 rows: heading, bands, below-range, above-range and
        ' total. It has c columns, which is 14 statistics plus one per key when groups are
        ' included. Otherwise nKeyCols is zeroed so no key columns are written.
        If chkIncludeGroups.Checked Then
            SaveValues = xlCreateRangeArray(Strat.nBands + 4, 14 + StratKeys.nKeys)
            c = 14 + StratKeys.nKeys
        Else
            If chkSample.Checked Then
                SaveValues = xlCreateRangeArray(Strat.nBands + 4, 15)
                c = 15
            Else
                SaveValues = xlCreateRangeArray(Strat.nBands + 4, 14)
                c = 14
            End If
            nKeyCols = 0
        End If

        tKeyName = ""
        ' GroupTitle ("Strata " plus the key cells joined by commas) is passed to ChartStrat, and
        ' tKeyName becomes the group part of the drill-down text.
        If StratKeys.nKeys > 0 Then
            GroupTitle = aaMsg(2459, "Strata", False) & " "
            For j = 1 To StratKeys.nKeys
                GroupTitle = GroupTitle & Grid(r, j - 1)
                tKeyName = tKeyName & Grid(r, j - 1)
                If j < StratKeys.nKeys Then
                    GroupTitle = GroupTitle & ","
                    tKeyName = tKeyName & ","
                End If
            Next j
        End If
        ProfileSheetTitle = Strat.Schema.ColumnName(CurrentProfileColumn, False)
        ProfileChartColumn = ""
        bBandIsDate = (CurrentProfileColumnType = 3)
        ProfileDataHeaderRow = 1
        ' ProfileBand maps to grid row r + ProfileBand. Row 0 is the heading, 1 to nBands are the
        ' bands, nBands + 1 holds values below the first band, nBands + 2 values at or above the
        ' last, and nBands + 3 the totals, skipped unless totals are included. With 3 bands and
        ' totals, grid rows r to r + 6 fill array rows 1 to 7; without totals the last array row
        ' stays empty.
        For ProfileBand = 0 To Strat.nBands + 3
            ProfileSheetDeltaRow = ProfileBand + r
            If (ProfileBand = Strat.nBands + 3 And Not chkIncludeTotals.Checked) Then

            Else
                ' Key columns get the key names on the heading row and this group's key values on
                ' every other row.
                If ProfileBand = 0 Then
                    For DeltaColumn = 1 To nKeyCols
                        SaveValues(ProfileDataHeaderRow, DeltaColumn) = StratKeys.KeyNames(DeltaColumn)
                    Next DeltaColumn
                Else
                    For DeltaColumn = 1 To nKeyCols
                        SaveValues(ProfileDataHeaderRow, DeltaColumn) = KeyValue(DeltaColumn)
                    Next DeltaColumn
                End If


                GoodSampleSizeRow = 0
                DeltaColumn = 0
                ' Walks grid columns 0 to 14 and writes all of them except column 7 (Sample Size),
                ' so the output column GoodSampleSizeRow + nKeyCols runs from 1 to 14 past the
                ' keys. With groups included, the heading of grid column 0 is replaced by
                ' "Strata".
                Do
                    If ProfileBand = 0 And DeltaColumn = 0 And chkIncludeGroups.Checked Then
                        GoodSampleSizeRow = GoodSampleSizeRow + 1
                        SaveValues(ProfileDataHeaderRow, GoodSampleSizeRow + nKeyCols) = aaMsg(2459, "Strata", False)
                    Else
                        If DeltaColumn <> 7 Then
                            GoodSampleSizeRow = GoodSampleSizeRow + 1
                            ' On each band, below and above row, the Strata number cell becomes a
                            ' drill-down hyperlink whose text describes that row's range. The
                            ' heading and totals rows hold plain values.
                            If GoodSampleSizeRow = 1 And (ProfileBand > 0 And ProfileBand <= Strat.nBands + 2) Then
                                ProfileChartColumn = "WelleRia Drill Down: Strata from [" & CStr(Strat.Schema.Sheet.Parent.FullName) & "]'" & wksSchema.Sheet.Name & "' "
                                If (ProfileBand = Strat.nBands + 1) Then
                                    ' Date columns (type 3) format bounds as yyyy/MM/dd and others
                                    ' use CStr. The below row reads "< first low" and the above
                                    ' row ">= last high", each always followed by " Group By " and
                                    ' the key names.
                                    If bBandIsDate Then strBandLowDate = Format(Strat(1).vLow, "yyyy/MM/dd") Else strBandLowDate = CStr(Strat(1).vLow)
                                    ProfileChartColumn = ProfileChartColumn & "(" & ProfileSheetTitle & " < " & strBandLowDate & " Group By " & tKeyName & ")"
                                ElseIf (ProfileBand = Strat.nBands + 2) Then
                                    If bBandIsDate Then strBandLowDate = Format(Strat(Strat.nBands).vHigh, "yyyy/MM/dd") Else strBandLowDate = CStr(Strat(Strat.nBands).vHigh)
                                    ProfileChartColumn = ProfileChartColumn & "(" & ProfileSheetTitle & " >= " & strBandLowDate & " Group By " & tKeyName & ")"
                                Else
                                    If bBandIsDate Then
                                        strBandLowDate = Format(Strat(ProfileBand).vLow, "yyyy/MM/dd")
                                        strBandHighDate = Format(Strat(ProfileBand).vHigh, "yyyy/MM/dd")
                                    Else
                                        strBandLowDate = CStr(Strat(ProfileBand).vLow)
                                        strBandHighDate = CStr(Strat(ProfileBand).vHigh)
                                    End If
                                    ' Ordinary bands read ">= low < high", and the Group By part
                                    ' is added only when there are key names.
                                    ProfileChartColumn = ProfileChartColumn & "(" & ProfileSheetTitle & " >= " & strBandLowDate & " < " & strBandHighDate
                                    If tKeyName <> "" Then
                                        ProfileChartColumn = ProfileChartColumn & " Group By " & tKeyName & ")"
                                    Else
                                        ProfileChartColumn = ProfileChartColumn & ")"
                                    End If
                                End If
                                SaveValues(ProfileDataHeaderRow, GoodSampleSizeRow + nKeyCols) = xlDrillDownHyperLinkCode(xlGetSheet("", ""), ProfileDataHeaderRow, GoodSampleSizeRow + nKeyCols, CStr(Grid(ProfileSheetDeltaRow, DeltaColumn)), ProfileChartColumn)
                            Else
                                SaveValues(ProfileDataHeaderRow, GoodSampleSizeRow + nKeyCols) = Grid(ProfileSheetDeltaRow, DeltaColumn)
                            End If
                        End If
                    End If
                    DeltaColumn = DeltaColumn + 1
                Loop Until DeltaColumn > 14
                ProfileDataHeaderRow = ProfileDataHeaderRow + 1
            End If
        Next ProfileBand
        ' Every block after the first starts with a horizontal page break at its first sheet row;
        ' errors from adding it are ignored.
        If Not bPage1 Then
            On Error Resume Next
            AddinModule.ExcelApp.ActiveWindow.SelectedSheets.HPageBreaks.Add(AddinModule.ExcelApp.Range(xlMakeCellRange(SheetRow, 1)))
            On Error GoTo 0
        End If
        bPage1 = False
        ' The range covers rows SheetRow to SheetRow + nBands + 3 and columns 1 to c, matching the
        ' array's size, so the whole block is written in one assignment.
        DrillRange = xlMakeRange(SheetRow, 1, SheetRow + Strat.nBands + 3, c)
        Strat.Sheet.Range(DrillRange).Value = SaveValues
        ' Bolds the heading row, but only for the first group when groups are included. Without
        ' groups included, the last row (totals) is bolded too.
        If chkIncludeGroups.Checked And GroupNo > 1 Then

        Else
            DrillRange = xlMakeRange(SheetRow, 1, SheetRow, c)
            On Error Resume Next
            Strat.Sheet.Range(DrillRange).Font.Bold = True
            If chkIncludeGroups.Checked = False Then
                DrillRange = xlMakeRange(SheetRow + Strat.nBands + 3, 1, SheetRow + Strat.nBands + 3, c)
                Strat.Sheet.Range(DrillRange).Font.Bold = True
            End If
            On Error GoTo 0
        End If

        ' Moves the grid cursor two rows past the last grid row visited, to r + nBands + 5, where
        ' the next group's key row is expected.
        r = ProfileSheetDeltaRow + 2
        TotalTitle = aaMsg(2460, "Stratified Profile of ", False) & lstTotals1.Text
        If lstTotals.Text <> lstTotals1.Text Then TotalTitle = TotalTitle & aaMsg(1808, " By ", False) & lstTotals.Text
        If chkIncludeGroups.Checked = True Then
            ' ProfileDataColumn and DeltaColumn point at the Count column, output column 4 past
            ' the keys. ProfileDataRow points at the Strata number column.
            ProfileDataColumn = StratKeys.nKeys + 4 ' column
            ProfileDataRow = StratKeys.nKeys + 1
            DeltaColumn = StratKeys.nKeys + 4 ' column
        Else
            ProfileDataColumn = 4
            ProfileDataRow = 1
            DeltaColumn = 4
        End If
        ReDim ProfileChartColumns(8), ProfileChartNames(8)
        ' Each chart series is the column at offset StratifyChartColumns(ek) from Count, over the
        ' nBands + 2 strata rows, named from the heading row. Without groups, offset 2 gives
        ' column 6 (the total column) from SheetRow + 1 to SheetRow + nBands + 2. With groups
        ' included the range starts one row higher, at SheetRow.
        For ek = 1 To nStratifyChartColumns
            If chkIncludeGroups.Checked = True Then
                ProfileChartColumns(ek) = xlMakeColumnRange(StratifyChartColumns(ek) + ProfileDataColumn, SheetRow, SheetRow + Strat.nBands + 1)
            Else
                ProfileChartColumns(ek) = xlMakeColumnRange(StratifyChartColumns(ek) + ProfileDataColumn, SheetRow + 1, SheetRow + Strat.nBands + 2)
            End If
            ProfileChartNames(ek) = SaveValues(1, StratifyChartColumns(ek) + DeltaColumn)
        Next ek

        ' Turns the drill-down codes in the Strata column of the nBands + 2 strata rows into
        ' hyperlinks.
        xlDrillDownCreateHyperLinks(Strat.Sheet, ProfileDataRow, SheetRow + 1, Strat.nBands + 2)

        CommandString = "WelleRia Drill Down: StrataByGroup from [" & CStr(wksSchema.Sheet.Parent.FullName) & "]'" & wksSchema.Sheet.Name & "' "
        ProfileChartColumn = CommandString & "(" & tKeyName & ")"
        ' Each key column of the block's first row gets a hyperlink carrying "Field=value:"
        ' followed by the StrataByGroup command.
        For nCol = 1 To StratKeys.nKeys
            xlDrillDownCreateHyperLink(xlGetSheet("", ""), SheetRow, nCol, Field(nCol) & "=" & KeyValue(nCol) & ":" & ProfileChartColumn)
        Next nCol
        ' str2 is an R1C1 formula referring to the Strata column over the same rows as the chart
        ' series, and it is passed to ChartStrat with them.
        If chkIncludeGroups.Checked Then
            str2 = "='" & Strat.Sheet.Name & "'!R" & CStr(SheetRow) & "C" & CStr(ProfileDataRow) & ":R" & CStr(SheetRow + Strat.nBands + 1) & "C" & CStr(ProfileDataRow)
        Else
            str2 = "='" & Strat.Sheet.Name & "'!R" & CStr(SheetRow + 1) & "C" & CStr(ProfileDataRow) & ":R" & CStr(SheetRow + Strat.nBands + 2) & "C" & CStr(ProfileDataRow)
        End If
        ' Advances the sheet cursor by the rows actually written: nBands + 4 with totals or nBands
        ' + 3 without. For example, 3 bands with totals starting at row 1 give 8. The chart is
        ' placed at the new row, and one more row is reserved for it.
        SheetRow = SheetRow + ProfileDataHeaderRow
        If chkChart.Checked Then
            ChartStrat(Strat.Sheet, TotalTitle, GroupTitle, CStr(nStratifyChartColumns), ProfileChartColumns, ProfileChartNames, str2, SheetRow, 1)
            SheetRow = SheetRow + 1
        End If
    End Sub
End Class
