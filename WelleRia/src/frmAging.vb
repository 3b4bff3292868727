' Runs an age analysis on an Excel list: the user picks a date column, an optional amount column,
' up to six ascending day intervals and optional grouping columns. The code then counts rows, and
' sums amounts, debits and credits, into age bands measured back from an "age as of" date.
' Initialize must run first; it fills the column lists and loads saved intervals, and FormClosing
' saves them back. cmdDone_Click checks the input and copies the needed columns to a temporary
' sheet, sorted by the keys when grouping. It splits the sorted rows into runs of equal keys and
' calls AgeByGroup per run, which uses OutputAgeRow and ChartAge. The shared state lives in form
' fields: Intervals, Keys with its copied cells, AgeGroup, Writer and Sheet.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Public Class frmAging
    ''' <summary>
    ''' Key passed to the settings menu, the script emitter and the status text, so these all refer
    ''' to the same saved form state.
    ''' </summary>
    Private Const SettingsType As String = "Aging"
    ''' <summary>
    ''' Band indices into the per-group arrays: 0 holds rows aged zero or fewer days, 1..nIntervals
    ''' hold the intervals, 7 holds rows past the last interval and 8 holds rows whose date cannot
    ''' be read. There are at most six intervals, so interval bands never reach 7 or 8.
    ''' </summary>
    Private Const bandErrors As Integer = 8
    Private Const bandOvers As Integer = 7
    Private Const bandUnders As Integer = 0
    ''' <summary>
    ''' Upper bound of every band array, giving indices 0 through 8.
    ''' </summary>
    Private Const bandMax As Integer = 8
    ''' <summary>
    ''' First output column of the group key headings; drill-down links on keys are placed from
    ''' here.
    ''' </summary>
    Private OutputKeyColumnStart As Integer
    ''' <summary>
    ''' Largest number of groups cmdDone_Click accepts before it refuses the run.
    ''' </summary>
    Private Const xlMaxAgeGroups As Integer = 2500
    ''' <summary>
    ''' Filled for indices 1..nGroups; element 0 is allocated with band arrays but never given rows.
    ''' </summary>
    Private AgeGroup() As xlAgeGroupType
    Private nGroups As Integer
    ''' <summary>
    ''' DateCol and amtCol are column numbers in the source schema; amtCol is 0 when no total column
    ''' is chosen.
    ''' </summary>
    Private DateCol As Integer
    Private amtCol As Integer
    ''' <summary>
    ''' Sheet that receives the report: a temporary sheet when appending to an existing sheet,
    ''' otherwise the sheet that SelectSheet activates.
    ''' </summary>
    Private Sheet As Excel.Worksheet

    ''' <summary>
    ''' True until the first group is written, so only groups after the first get a page break in
    ''' front of them.
    ''' </summary>
    Private bPage1 As Boolean
    ''' <summary>
    ''' On the first date column analysis the age date is moved to the latest date found; afterwards
    ''' the user's choice is kept.
    ''' </summary>
    Private bFirstSelection As Boolean
    ''' <summary>
    ''' Keys.ColumnNo is rewritten to positions in the copied data during cmdDone_Click, so OrigKeys
    ''' keeps the source column numbers for the script and the report heading.
    ''' </summary>
    Private Keys As clsSortColumns
    Private OrigKeys As clsSortColumns
    Private Cols As clsColumns
    ''' <summary>
    ''' Index 0 is fixed at 0 and 1..6 come from the text boxes; OutputAgeRow reads Intervals(Band -
    ''' 1) and Intervals(0) to label the lower edge of a band.
    ''' </summary>
    Private Intervals(7) As Integer
    Private nIntervals As Integer
    Private cells As Object
    Private bTotals As Boolean
    Private Writer As clsExcelWriter
    ''' <summary>
    ''' rpp is the row count estimated per group and rppMaxGroups the number of groups that fit in
    ''' the row limit.
    ''' </summary>
    Private rpp As Integer
    Private rppMaxGroups As Integer
    ''' <summary>
    ''' Guards chkGroup_CheckedChanged, because SelectGroups can uncheck chkGroup and so raise the
    ''' same event again.
    ''' </summary>
    Private bInCheckHandler As Boolean = False
    Private Initializing As Boolean = True

    ''' <summary>
    ''' Per-group accumulators. Counts, Totals, Debits and Credits are indexed by band; gTotal,
    ''' dTotal and cTotal are their sums over all bands, with Debits holding positive amounts and
    ''' Credits the absolute value of negative ones.
    ''' </summary>
    Structure xlAgeGroupType
        Dim startRow As Integer
        Dim nRows As Integer
        Dim Counts() As Integer
        Dim Totals() As Double
        Dim Debits() As Double
        Dim Credits() As Double
        Dim gTotal As Double
        Dim dTotal As Double
        Dim cTotal As Double
        Dim nErrs As Integer
    End Structure

    ''' <summary>
    ''' Returns True only when all setup finishes; an Exit Function leaves the Boolean result at
    ''' False, which is what happens when form setup, schema setup or the service level check fails,
    ''' or when no date column exists.
    ''' </summary>
    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me, True) Then Exit Function
        If Not wksSchema.Init("", "", False, False, True) Then Exit Function
        If Not ServiceLevelCheck(gServiceLevelFull) Then Exit Function

        OutputKeyColumnStart = 1

        bPage1 = True
        bFirstSelection = True

        ' Saved intervals are restored as text; the defaults 30 to 180 apply only when nothing was
        ' saved.
        txtInterval1.Text = xlaGetSetting("Settings", "AgeInterval1", "30", False)
        txtInterval2.Text = xlaGetSetting("Settings", "AgeInterval2", "60", False)
        txtInterval3.Text = xlaGetSetting("Settings", "AgeInterval3", "90", False)
        txtInterval4.Text = xlaGetSetting("Settings", "AgeInterval4", "120", False)
        txtInterval5.Text = xlaGetSetting("Settings", "AgeInterval5", "150", False)
        txtInterval6.Text = xlaGetSetting("Settings", "AgeInterval6", "180", False)

        chkChart.Checked = xlaGetSettingChecked("Settings", "ChartAge", True)

        lstDates.Items.Clear()
        lstTotals.Items.Clear()
        ' "None" goes first so that, in each sort combo box, schema column c ends up at index c.
        cmbPSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbSSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbTSortCol.Items.Add(aaMsg(1771, "None", False))

        Dim bDate As Boolean
        Dim bAmount As Boolean

        ' Columns with type code 3 fill the date list and those with code 2 fill the totals list;
        ' every column is offered as a sort column.
        For c As Integer = 1 To wksSchema.nDataCols
            If wksSchema.iColTypes(c) = 3 Then
                lstDates.Items.Add(wksSchema.ColumnName(c, False))
                bDate = True
            End If
            If wksSchema.iColTypes(c) = 2 Then
                lstTotals.Items.Add(wksSchema.ColumnName(c, False))
                bAmount = True
            End If
            cmbPSortCol.Items.Add(wksSchema.ColumnName(c, False))
            cmbSSortCol.Items.Add(wksSchema.ColumnName(c, False))
            cmbTSortCol.Items.Add(wksSchema.ColumnName(c, False))
        Next

        ' With no date column the form reports it and returns False; Initializing is cleared here
        ' because the normal path to Return True is skipped.
        If Not bDate Then
            jwMsgBox(aaMsg(1772, "The current worksheet does not contain any date columns or\nis not in Excel list (database) format.", False), True)
            Initializing = False
            Exit Function
        Else
            ' Setting the index raises lstDates_SelectedIndexChanged, so AnalyzeDateColumn runs
            ' now and, while bFirstSelection is True, sets the age date.
            lstDates.SelectedIndex = 0
        End If

        ' Make footings have same groups as before (if not too many)
        GetMostRecentGroupComboboxIndices(Me)

        ' Brings the sort combo boxes in line with the restored chkGroup state.
        EnableKeys(chkGroup.Checked)

        Initializing = False

        Return True
    End Function

    Private Sub EnableKeys(ByVal bFlag As Boolean)
        cmbPSortCol.Enabled = bFlag
        cmbSSortCol.Enabled = bFlag
        cmbTSortCol.Enabled = bFlag
    End Sub

    ''' <summary>
    ''' Saves the raw text of the interval boxes, even values cmdDone_Click would reject, so
    ''' Initialize shows them again next time.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '// save state of form
        xlaSaveSetting("Settings", "AgeInterval1", txtInterval1.Text)
        xlaSaveSetting("Settings", "AgeInterval2", txtInterval2.Text)
        xlaSaveSetting("Settings", "AgeInterval3", txtInterval3.Text)
        xlaSaveSetting("Settings", "AgeInterval4", txtInterval4.Text)
        xlaSaveSetting("Settings", "AgeInterval5", txtInterval5.Text)
        xlaSaveSetting("Settings", "AgeInterval6", txtInterval6.Text)

        xlaSaveSettingChecked("Settings", "ChartAge", chkChart.Checked)

        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Finds the earliest and latest dates in a column and shows their ages against dtAgeDate.
    ''' Despite the names, LastDate ends up as the earliest date and FirstDate as the latest.
    ''' </summary>
    Private Sub AnalyzeDateColumn(ByVal Col As Integer)
        Dim rng As String
        Dim v As Object = Nothing
        Dim FirstDate As Date
        Dim LastDate As Date

        ' Reads rows 2 to endRow, skipping the header row; the value array is 1-based, so array
        ' row r is sheet row r + 1.
        rng = xlMakeColumnRange(Col, 2, wksSchema.endRow)
        v = wksSchema.Sheet.Range(rng).Value

        Dim dt As Date
        Dim DaysOldLast As TimeSpan
        Dim DaysOldFirst As TimeSpan
        Dim e As Integer
        Dim r As Integer
        Dim bFirst As Boolean
        ' Runs at most twice: on the first selection it moves dtAgeDate to the latest date and
        ' loops so the ages are computed against that new date; on any later selection it exits
        ' after one pass.
        While True
            bFirst = True

            With wksSchema
                e = 0
                ' A cell that cannot convert to Date raises an error here; the Err.Number check
                ' then skips it, so text cells are ignored rather than stopping the scan. Empty
                ' cells are skipped before any conversion.
                On Error Resume Next
                For r = 1 To .endRow - 1
                    Err.Clear()
                    If v(r, 1) Is Nothing Then
                        e = e + 1
                    Else
                        dt = v(r, 1)
                        If Err.Number = 0 Then
                            If bFirst Then
                                LastDate = dt
                                FirstDate = dt
                                bFirst = False
                            End If
                            If dt < LastDate Then LastDate = dt
                            If dt > FirstDate Then FirstDate = dt
                        End If
                    End If
                Next
            End With

            ' Ages are whole days from dtAgeDate. For example, if the earliest date is 100 days
            ' before the age date, DaysOldFirst.Days is 100; after the first-selection reset the
            ' latest date's age is 0.
            DaysOldFirst = Me.dtAgeDate.Value - LastDate.Date
            DaysOldLast = Me.dtAgeDate.Value - FirstDate.Date

            ' If no cell converted, both dates keep Date's default value and that is what the
            ' label shows.
            If bFirstSelection Then
                Me.dtAgeDate.Value = FirstDate.Date
                bFirstSelection = False
            Else
                Exit While
            End If
        End While

        lblDateRange.Text = aaMsg(1813, "Range: ", False) & LastDate.Date & _
                            " (" & DaysOldFirst.Days & aaMsg(1814, " days old) - ", False) & _
                            FirstDate.Date & " (" & DaysOldLast.Days & aaMsg(1815, " days old)", False)
    End Sub

    ''' <summary>
    ''' Opens the group column picker; on success the label lists the chosen fields from
    ''' gSelectedKeys. On cancel with bClearOnCancel, chkGroup is unchecked, and the nested
    ''' CheckedChanged this raises is ignored through bInCheckHandler.
    ''' </summary>
    Private Sub SelectGroups(Optional ByVal bClearOnCancel As Boolean = True)
        If SelectGroupColumns(Me, wksSchema) Then
            lblGroupColumns.Text = aaMsg(1795, "Group By ", False) & _
                gSelectedKeys.FieldList(",", wksSchema, True)
            lblGroupColumns.Enabled = True
        Else
            If bClearOnCancel Then
                chkGroup.Checked = False
                lblGroupColumns.Text = ""
                lblGroupColumns.Enabled = False
            End If
        End If
        Me.Select()
    End Sub

    ''' <summary>
    ''' Only a column number of 1 or more is analyzed, so a name that ColumnNumber does not resolve
    ''' leaves the label unchanged.
    ''' </summary>
    Private Sub lstTotals_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTotals.SelectedIndexChanged
        Dim I As Integer
        I = wksSchema.ColumnNumber(lstTotals.Text, True)
        If (I >= 1) Then AnalyzeNumberColumn(I)
    End Sub

    ''' <summary>
    ''' Shows the minimum and maximum numeric value of a column. Cells that fail conversion to
    ''' Double are skipped through Err.Number, and a column with no numeric cells shows 0.00 - 0.00.
    ''' </summary>
    Private Sub AnalyzeNumberColumn(ByVal Col As Integer)
        On Error Resume Next
        Dim rng As String
        Dim rv As Object
        Dim nBlanks As Integer
        Dim minV As Double
        Dim maxV As Double
        Dim bFirstSample As Boolean
        Dim v As Double
        Dim r As Integer

        rng = xlMakeColumnRange(Col, 2, wksSchema.endRow)
        rv = wksSchema.Sheet.Range(rng).Value

        maxV = 0
        minV = 0
        nBlanks = 0

        bFirstSample = True
        For r = 1 To wksSchema.endRow - 1
            Err.Clear()
            If rv(r, 1) Is Nothing Then
                nBlanks = nBlanks + 1
            Else
                v = rv(r, 1)
                If Err.Number = 0 Then
                    If bFirstSample Then
                        maxV = v
                        minV = v
                        bFirstSample = False
                    End If
                    If v < minV Then minV = v
                    If v > maxV Then maxV = v
                End If
            End If
        Next

        lblTotals.Text = aaMsg(1813, "Range: ", False) & Format(minV, xlLocaleFormat("#,##0.00")) & " - " & Format(maxV, xlLocaleFormat("#,##0.00"))
    End Sub

    ''' <summary>
    ''' A negative index means nothing is selected, as while the list is being cleared, so there is
    ''' nothing to analyze.
    ''' </summary>
    Private Sub lstDates_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDates.SelectedIndexChanged
        Dim I As Integer
        I = lstDates.SelectedIndex
        Dim Col As Integer
        If I >= 0 Then
            Col = wksSchema.ColumnNumber(lstDates.Items.Item(I).ToString, True)
            If (Col >= 1) Then
                AnalyzeDateColumn(Col)
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Validates the choices, builds the sorted working copy, splits it into groups, writes each
    ''' group's report and finally formats the output sheet. The form hides during the work and is
    ''' shown again on any early exit after that point.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim nGroup As Integer
        Dim rng As String
        Dim bMultiUse As Boolean
        Dim c As Boolean
        Dim Title As String
        Dim rr As Integer
        Dim gg As Integer
        Dim Frr As Integer
        Dim rc As Integer
        Dim i As Integer
        Dim r As Integer
        Dim PC As Integer
        Dim nGrpRows As Integer

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If

        ' Cols lists the source columns copied to the working sheet in order: date first, then
        ' amount. With no amount column the date column is added again, so the copy always has two
        ' data columns after the keys.
        Cols = New clsColumns

        If lstDates.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(1774, "You have not selected a date column to analyze.", False), True)
            Exit Sub
        End If
        Dim z As Integer
        z = lstDates.SelectedIndex
        DateCol = wksSchema.ColumnNumber(lstDates.Items.Item(z).ToString, True)
        Cols.Add(DateCol)

        If lstTotals.SelectedIndex < 0 Then
            bTotals = False
            amtCol = 0
            Cols.Add(DateCol)
        Else
            bTotals = True
            z = lstTotals.SelectedIndex
            amtCol = wksSchema.ColumnNumber(lstTotals.Items.Item(z).ToString, True)
            Cols.Add(amtCol)
        End If

        Keys = New clsSortColumns
        OrigKeys = New clsSortColumns

        ' OrigKeys copies each key before Keys.ColumnNo is renumbered for the working sheet.
        If Me.chkGroup.Checked Then
            If Not CheckAndSetGroupFields(Me, Keys, wksSchema, False, False) Then Exit Sub
            For keyno As Integer = 1 To Keys.nKeys
                OrigKeys.Add(Keys.ColumnNo(keyno), Keys(keyno), "", "")
            Next
        End If

        ' From here to the end of the procedure, runtime errors do not stop execution; each
        ' statement that fails is skipped.
        On Error Resume Next
        Intervals(0) = 0
        Intervals(1) = jwVal(Me.txtInterval1.Text)
        Intervals(2) = jwVal(Me.txtInterval2.Text)
        Intervals(3) = jwVal(Me.txtInterval3.Text)
        Intervals(4) = jwVal(Me.txtInterval4.Text)
        Intervals(5) = jwVal(Me.txtInterval5.Text)
        Intervals(6) = jwVal(Me.txtInterval6.Text)
        Intervals(7) = 0

        If Intervals(1) <= 0 Then
            jwMsgBox(aaMsg(1776, "The first interval must be > 0", False), True)
            Exit Sub
        End If

        ' Counting stops at the first zero, so intervals 30, 60, 0, 120 give nIntervals = 2 and
        ' the 120 is ignored.
        nIntervals = 0
        For rr = 1 To 6
            If Intervals(rr) = 0 Then Exit For
            nIntervals = nIntervals + 1
        Next rr
        If nIntervals = 0 Then
            jwMsgBox(aaMsg(1777, "You must specify at least 1 interval", False), True)
            Exit Sub
        End If
        ' Intervals must strictly increase; 30, 30 is rejected, as is 60, 30.
        If nIntervals > 1 Then
            For idx As Integer = 2 To nIntervals
                If Intervals(idx) <= Intervals(idx - 1) Then
                    jwMsgBox(aaMsg(1778, "Each interval must be greater than the previous interval", False), True)
                    Exit Sub
                End If
            Next idx
        End If


        If Me.chkAppendOutputToSheet.Checked Then bMultiUse = True


        Me.Hide()
        xlScreenRefresh(False, False, False)
        z = AddinModule.ExcelApp.ScreenUpdating


        ' An empty title means the user cancelled sheet selection, so the form comes back and the
        ' screen is refreshed.
        Title = wksSchema.SelectSheet(aaMsg(1779, "Age Of", False), bMultiUse, "", False)
        If Title = "" Then
            Me.Show()
            xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If

        '== Set the status to busy, need for errors of C1Grid components ==============//
        xlAddinStatus = 2
        xlActivateSelectedSheet("", "")

        ' When appending, iSheet keeps the sheet the user chose while the report is built on a
        ' temporary sheet, which is copied into iSheet at the end.
        Dim iSheet As Excel.Worksheet = Nothing
        If bMultiUse Then
            iSheet = AddinModule.ExcelApp.ActiveSheet
            Sheet = xlCreateTempSheet()
        Else
            Sheet = AddinModule.ExcelApp.ActiveSheet
        End If

        Frr = 0

        ' Number of data rows, excluding the header.
        nGrpRows = wksSchema.endRow - 1
        rc = Keys.nKeys + 2
        ' Working sheet holding the copied columns: the key columns first, then the date at nKeys
        ' + 1 and the amount at nKeys + 2, which is the layout AgeByGroup reads.
        Dim rr_Worksheet As Excel.Worksheet = xlCreateTempSheet()
        rr_Worksheet.Activate()

        Dim GroupCounts(3) As Object
        Dim GroupTotals(3) As Object

        StatusInit(False)

        If Keys.nKeys > 0 Then
            UpdateStatusPC(aaMsg(1780, "Sorting", False), -1, -1, "")

            ' After the copy the keys sit in columns 1..nKeys, so ColumnNo is renumbered to match
            ' for CompareRowKeys and LoadKey.
            wksSchema.SortToSheet(rr_Worksheet, Keys, Cols, False)
            For iKey As Integer = 1 To Keys.nKeys
                Keys.ColumnNo(iKey) = iKey
            Next iKey

            UpdateStatusPC(aaMsg(1781, "Analyzing", False), -1, -1, "")
            ' Loads data rows 2..endRow into Keys.cells as a 1-based array, so array row 1 is the
            ' first data row.
            rng = xlMakeRange(2, 1, wksSchema.endRow, Keys.nKeys + 2)
            Keys.cells = rr_Worksheet.Range(rng).Value

            nGroups = Keys.CountKeys(wksSchema.endRow - 1)

            ' Too many groups: the screen, status and temporary sheets are cleaned up first, then
            ' the message is shown and the add-in status set back to 3.
            If nGroups > xlMaxAgeGroups Then
                xlScreenRefresh(True, False, False)
                StatusDone()
                xlDeleteSheet(rr_Worksheet)
                If bMultiUse Then xlDeleteSheet(Sheet)
                Keys.cells = Nothing
                jwMsgBox(aaMsg(1782, "Your worksheet contains ", False) & nGroups & _
                          aaMsg(1783, " groups. Only ", False) & xlMaxAgeGroups & _
                          aaMsg(1784, " groups can be analyzed.", False), True)
                Me.Show()
                xlAddinStatus = 3
                Exit Sub
            End If

            ' Rows per group: one per band (under, over, errors) plus the intervals, with one more
            ' each for totals and keys and two for a chart. With 6 intervals and all options that
            ' is 13, so if xlaMaxRows returned 1300 the limit would be 100 groups; assigning the
            ' "/" result to an Integer rounds it.
            rpp = 3 + nIntervals
            If bTotals Then rpp = rpp + 1
            If Keys.nKeys > 0 Then rpp = rpp + 1
            If chkChart.Checked Then rpp = rpp + 2
            rppMaxGroups = xlaMaxRows() / rpp
            If nGroups >= rppMaxGroups Then
                xlScreenRefresh(True, False, False)
                StatusDone()
                xlDeleteSheet(rr_Worksheet)
                If bMultiUse Then xlDeleteSheet(Sheet)
                Keys.cells = Nothing
                jwMsgBox(aaMsg(1782, "Your worksheet contains ", False) & nGroups & _
                          aaMsg(1783, " groups. Only ", False) & rppMaxGroups & _
                          aaMsg(1784, " groups can be analyzed.", False), True)
                Me.Show()
                xlAddinStatus = 3
                Exit Sub
            End If

            UpdateStatusPC(aaMsg(1785, "Counting", False), -1, -1, "")

            ' Allocates groups 0..nGroups, each with band arrays 0..bandMax.
            ReDim AgeGroup(nGroups)
            For gg = 0 To nGroups
                ReDim AgeGroup(gg).Counts(bandMax)
                ReDim AgeGroup(gg).Totals(bandMax)
                ReDim AgeGroup(gg).Debits(bandMax)
                ReDim AgeGroup(gg).Credits(bandMax)
            Next gg

            nGroup = 1

            AgeGroup(nGroup).startRow = 1

            ' Walks adjacent sorted rows and closes a group wherever the keys differ. For keys A,
            ' A, B: at r = 2 group 1 gets 2 rows and group 2 starts at row 3. The loop leaves r at
            ' nGrpRows, so the last group gets 3 - 3 + 1 = 1 row.
            For r = 1 To nGrpRows - 1
                If Keys.CompareRowKeys(r, r + 1) <> 0 Then
                    AgeGroup(nGroup).nRows = r - AgeGroup(nGroup).startRow + 1
                    nGroup = nGroup + 1
                    AgeGroup(nGroup).startRow = r + 1
                End If
            Next
            AgeGroup(nGroup).nRows = r - AgeGroup(nGroup).startRow + 1
        Else
            ' Without grouping, a single group covers every data row. The copy is still made, with
            ' no key columns, so the date lands in column 1 and the amount in column 2.
            ReDim AgeGroup(1)
            For gg = 0 To 1
                ReDim AgeGroup(gg).Counts(bandMax)
                ReDim AgeGroup(gg).Totals(bandMax)
                ReDim AgeGroup(gg).Debits(bandMax)
                ReDim AgeGroup(gg).Credits(bandMax)
            Next gg
            AgeGroup(1).nRows = wksSchema.endRow - 1
            AgeGroup(1).startRow = 1
            nGroups = 1
            UpdateStatusPC(aaMsg(1780, "Sorting", False), -1, -1, "")
            wksSchema.SortToSheet(rr_Worksheet, Keys, Cols, False)
            rng = xlMakeRange(2, 1, wksSchema.endRow, Keys.nKeys + 2)
            Keys.cells = rr_Worksheet.Range(rng).Value

        End If

        ' The working sheet can go once its values are held in Keys.cells.
        xlDeleteSheet(rr_Worksheet)

        ' Records a replayable script of this run before any output is written.
        EmitScript()

        ' If chart is to be output, and macro recording is enabled, warn that charts will not be 
        ' generated now but instead when the macro is run.
        c = chkChart.Checked
        ' While the macro recorder module is present, charting is switched off for this run and
        ' the saved preference is put back after the group loop.
        GetMacroRecorderCodeModule()
        If MacroRecorderCodeModule IsNot Nothing Then
            chkChart.Checked = False
            jwMsgBox(aaMsg(3194, "Because macro recording is enabled, the requested charts will not be generated at this time. Instead, they will be generated when the code in the macro is run.", False), True)
        End If


        Sheet.Activate()
        ' Output width is the key columns plus 3 count columns, or plus 9 when amount columns are
        ' written.
        Writer = New clsExcelWriter
        If bTotals Then
            Writer.wksInit(1, Sheet, 9 + Keys.nKeys)
        Else
            Writer.wksInit(1, Sheet, 3 + Keys.nKeys)
        End If

        ' Stops early on user cancel or once the writer has reached the sheet's row limit.
        For nGroup = 1 To nGroups
            If bStatusCancel() Then Exit For
            If Writer.wksRow >= xlaMaxRows() Then Exit For

            If nGroups > 1 Then
                ' Percent of groups done; group 3 of 12 gives Int(25) = 25.
                PC = Int(nGroup / nGroups * 100)
                UpdateStatus(aaMsg(1786, SettingsType, False), aaMsg(1787, "Group #", False) & nGroup, PC)
            End If

            ' Accumulators are zeroed here so each group is counted from nothing before AgeByGroup
            ' fills it.
            AgeGroup(nGroup).gTotal = 0.0#
            AgeGroup(nGroup).dTotal = 0.0#
            AgeGroup(nGroup).cTotal = 0.0#

            For i = 0 To bandMax
                AgeGroup(nGroup).Counts(i) = 0
                AgeGroup(nGroup).Totals(i) = 0.0#
                AgeGroup(nGroup).Debits(i) = 0.0#
                AgeGroup(nGroup).Credits(i) = 0.0#
            Next

            AgeByGroup(nGroup)

            If bStatusCancel() Then Exit For
        Next
        chkChart.Checked = c ' Restore chart preference
        UpdateStatus("", aaMsg(1788, "Formatting", False), 100)
        Sheet.Range("A1").Select()
        Writer.wksFinit()

        ' Heading text for FormatSheet, with lines joined by Chr(10) and ending in "//". The
        ' interval line lists all six box values, including any past nIntervals.
        Dim msg As String
        msg = THISAPP + " Aging" & Chr(10)
        msg = msg + aaMsg(1789, "From ", False) + wksSchema.sBookName + "!" + wksSchema.sSheetName + _
                    Chr(10)
        msg = msg + aaMsg(1790, "Date Column: ", False) + lstDates.Text + Chr(10)
        msg = msg + aaMsg(1791, "Age As Of: ", False) + CStr(dtAgeDate.Value) + Chr(10)
        msg = msg + aaMsg(1792, "Total Column: ", False) + lstTotals.Text + Chr(10)
        Dim BandNames As String
        BandNames = ""
        For i = 1 To 6
            BandNames = BandNames & Intervals(i) & " "
        Next i
        BandNames = AllTrim(BandNames) & aaMsg(1793, " days", False)
        msg = msg + aaMsg(1794, "Intervals ", False) + BandNames + Chr(10)

        If chkGroup.Checked Then
            msg = msg + aaMsg(1795, "Group By ", False) + OrigKeys.FieldList(",", wksSchema, True) _
                    + Chr(10)
        End If

        ' A second schema, initialised after the output sheet is active, supplies the row count
        ' for the heading and formats the sheet.
        Dim c_WksSchema As New clsWorksheetSchema
        If c_WksSchema.Init("", "", False, True, False) Then
            msg = msg + aaMsg(1796, "# Rows: ", False) + CStr(c_WksSchema.nRows) + Chr(10)
            msg = msg + "//"
            c_WksSchema.FormatSheet(1, 1, True, msg, False, False, True, True, True)
        End If

        ' In append mode the finished report is copied from the temporary sheet into the sheet
        ' chosen earlier.
        If bMultiUse Then c_WksSchema.CopySheet(iSheet, True, True, True, True, False)

        oResources.SetCurrentSheet("")

        '== Set the status to ready ==================================================//
        xlAddinStatus = 3

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

        Return
    End Sub

    ''' <summary>
    ''' Bins one group's rows into bands and writes its block: a heading row, one row per band, a
    ''' totals row, drill-down links and optional charts. It reads Keys.cells, Intervals and
    ''' dtAgeDate, and updates AgeGroup(Group) in place.
    ''' </summary>
    Private Sub AgeByGroup(ByVal Group As Integer)
        Dim nRows As Integer
        Dim rng As String
        Dim Band As Integer
        Dim DateColL As Integer
        Dim DrillCriteria As String
        Dim Drill As String
        Dim Date1 As Date
        Dim itvl As Integer
        Dim rv As Object
        Dim i As Integer
        Dim Amount As Double
        Dim ValueDate As Integer
        Dim AmtColL As Integer
        Dim FirstR As Integer
        Dim LastR As Integer
        Dim ri As Integer
        Dim rc As Integer
        Dim LastRow As Integer

        ' Positions of the date and amount in the copied layout, right after the key columns.
        AmtColL = Keys.nKeys + 2
        DateColL = Keys.nKeys + 1

        FirstR = AgeGroup(Group).startRow
        LastR = FirstR + AgeGroup(Group).nRows - 1
        ' With a single group, progress is reported every rc rows instead of per group.
        rc = xlaStatusFrequency(LastR)
        If nGroups = 1 Then UpdateStatusPC(aaMsg(1786, SettingsType, False), FirstR, LastR, "")
        rv = Keys.cells
        ' Sentinel date; a row whose date converts to this value goes to the errors band.
        Date1 = jwToDateDefault

        For ri = FirstR To LastR
            If bStatusCancel() Then Exit For

            '== Also Changed here, employing a Function to detect if it is a date value
            Dim o1 As Object = rv(ri, DateColL)
            Dim dt1 As Date = jwToDate(o1)
            ' A date that jwToDate returns as jwToDateDefault counts as unreadable and goes to the
            ' Errors/Blanks band, with its own amount.
            Dim o2 As Object = rv(ri, AmtColL)
            Amount = jwToDouble(o2)
            If dt1.Equals(Date1) Then
                Band = bandErrors
            Else
                Dim dtSpan As TimeSpan
                ' Age in whole days picks the band. With intervals 30, 60 and 90: 45 days is first
                ' within 60, so band 2; exactly 30 is band 1 because the upper edge is inclusive;
                ' zero or negative is band 0; 120 leaves itvl at 4, past nIntervals, so it goes to
                ' bandOvers.
                dtSpan = (Me.dtAgeDate.Value - dt1.Date)
                ValueDate = dtSpan.Days
                If ValueDate <= 0 Then
                    Band = 0
                Else
                    For itvl = 1 To nIntervals
                        If ValueDate <= Intervals(itvl) Then
                            Band = itvl
                            Exit For
                        End If
                    Next
                    If itvl > nIntervals Then Band = bandOvers
                End If
            End If
            On Error GoTo 0

            AgeGroup(Group).Counts(Band) = AgeGroup(Group).Counts(Band) + 1

            ' Split by sign. Amounts 100, -40 and 0 in one band give a Totals of 60, Debits of 100
            ' and Credits of 40; the zero is counted and totalled but is neither debit nor credit.
            If bTotals Then
                AgeGroup(Group).Totals(Band) = AgeGroup(Group).Totals(Band) + Amount
                If Amount < 0.0 Then
                    AgeGroup(Group).Credits(Band) = AgeGroup(Group).Credits(Band) + Math.Abs(Amount)
                ElseIf Amount > 0.0 Then
                    AgeGroup(Group).Debits(Band) = AgeGroup(Group).Debits(Band) + Amount
                End If
            End If
            '== Display progress of analysis ===========================================//
            If nGroups = 1 Then
                If ri Mod rc = 0 Then UpdateStatusPC(aaMsg(1786, SettingsType, False), ri, LastR, "")
                If bStatusCancel() Then Exit For
            End If
        Next

        If nGroups = 1 Then UpdateStatusPC(aaMsg(1786, SettingsType, False), LastR, LastR, "")
        If bStatusCancel() Then Exit Sub

        ' Group totals sum every band, the errors band included.
        If bTotals Then
            For i = 0 To bandMax
                AgeGroup(Group).gTotal = AgeGroup(Group).gTotal + AgeGroup(Group).Totals(i)
                AgeGroup(Group).dTotal = AgeGroup(Group).dTotal + AgeGroup(Group).Debits(i)
                AgeGroup(Group).cTotal = AgeGroup(Group).cTotal + AgeGroup(Group).Credits(i)
            Next i
        End If

        ' Errors are skipped from here until the font block below. A page break goes above every
        ' group's block except the first.
        On Error Resume Next
        If Not bPage1 Then AddinModule.ExcelApp.ActiveWindow.SelectedSheets.HPageBreaks.Add _
                        (AddinModule.ExcelApp.Range(xlMakeCellRange(Writer.wksRow, 1)))

        Dim v(6) As Object

        bPage1 = False

        ' Heading row: the key names, then Interval, # Items and % Total, then the six amount
        ' columns when totals are on. LoadKey fills v with this group's key values from its first
        ' row.
        If Keys.nKeys > 0 Then
            For i = 1 To Keys.nKeys
                Writer.wksWriteCell(i, Keys.KeyNames(i), False)
            Next
            Keys.LoadKey(v, AgeGroup(Group).startRow, 0, False)
        End If

        Writer.wksWriteCell(Keys.nKeys + 1, aaMsg(1798, "Interval", False), False)  'Interval
        Writer.wksWriteCell(Keys.nKeys + 2, aaMsg(1799, "# Items", False), False)  '# Items
        Writer.wksWriteCell(Keys.nKeys + 3, aaMsg(1800, "% Total", False), False)  '%
        Dim colno As Integer = 4

        If bTotals Then
            Writer.wksWriteCell(Keys.nKeys + 4, wksSchema.ColumnName(amtCol, False), False)
            Writer.wksWriteCell(Keys.nKeys + 5, aaMsg(1800, "% Total", False), False)  '%
            Writer.wksWriteCell(Keys.nKeys + 6, aaMsg(1801, "# +ve Items", False), False)  '# of +ve Items
            Writer.wksWriteCell(Keys.nKeys + 7, aaMsg(1800, "% Total", False), False)  '%
            Writer.wksWriteCell(Keys.nKeys + 8, aaMsg(1802, "# -ve Items", False), False)  '# of -ve Items
            Writer.wksWriteCell(Keys.nKeys + 9, aaMsg(1800, "% Total", False), False)  '%
            colno = 10
        End If

        If bTotals Then
            Writer.wksFormatRow(Writer.wksRow, 1, 9 + Keys.nKeys, True, Excel.Constants.xlRight, "")
        Else
            Writer.wksFormatRow(Writer.wksRow, 1, 3 + Keys.nKeys, True, Excel.Constants.xlRight, "")
        End If
        Writer.wksNextRow()

        ' Band rows run from rngTop (under) through the intervals and overs to rngBot (errors),
        ' with the totals row at rngBot + 1. With nIntervals = 3 and rngTop = 2, the bands fill
        ' rows 2 to 7 and the totals row is 8.
        Dim rngTop As Integer = Writer.wksRow
        Dim rngBot As Integer = Writer.wksRow + nIntervals + 2

        Writer.wksFormatCol(Keys.nKeys + 1, rngTop, rngBot + 1, False, Excel.Constants.xlRight, "")
        Writer.wksFormatCol(Keys.nKeys + 2, rngTop, rngBot + 1, False, Excel.Constants.xlRight, xlLocaleFormat("#,##0"))
        Writer.wksFormatCol(Keys.nKeys + 3, rngTop, rngBot + 1, False, Excel.Constants.xlRight, xlLocaleFormat("##0.00"))

        If bTotals Then
            Writer.wksFormatCol(Keys.nKeys + 4, rngTop, rngBot + 1, False, Excel.Constants.xlRight, xlLocaleFormat("#,##0.00"))
            Writer.wksFormatCol(Keys.nKeys + 5, rngTop, rngBot + 1, False, Excel.Constants.xlRight, xlLocaleFormat("##0.00"))
            Writer.wksFormatCol(Keys.nKeys + 6, rngTop, rngBot + 1, False, Excel.Constants.xlRight, xlLocaleFormat("#,##0.00"))
            Writer.wksFormatCol(Keys.nKeys + 7, rngTop, rngBot + 1, False, Excel.Constants.xlRight, xlLocaleFormat("##0.00"))
            Writer.wksFormatCol(Keys.nKeys + 8, rngTop, rngBot + 1, False, Excel.Constants.xlRight, xlLocaleFormat("#,##0.00"))
            Writer.wksFormatCol(Keys.nKeys + 9, rngTop, rngBot + 1, False, Excel.Constants.xlRight, xlLocaleFormat("##0.00"))
        End If

        ' The call order must match the row layout above: under, each interval, overs, errors.
        OutputAgeRow(bandUnders, Group)

        For Band = 1 To nIntervals
            OutputAgeRow(Band, Group)
        Next
        OutputAgeRow(bandOvers, Group)
        OutputAgeRow(bandErrors, Group)

        ' The totals row uses the group's row count and 100 percent; a debit or credit column
        ' whose total is zero shows 0 for both value and percent.
        Writer.wksWriteCell(Keys.nKeys + 1, aaMsg(1803, "Totals", False), False)
        Writer.wksWriteCell(Keys.nKeys + 2, AgeGroup(Group).nRows, False)
        Writer.wksWriteCell(Keys.nKeys + 3, 100, False)
        If bTotals Then
            Writer.wksWriteCell(Keys.nKeys + 4, AgeGroup(Group).gTotal, False)
            Writer.wksWriteCell(Keys.nKeys + 5, 100, False)
            If AgeGroup(Group).dTotal <> 0.0 Then
                Writer.wksWriteCell(Keys.nKeys + 6, AgeGroup(Group).dTotal, False)
                Writer.wksWriteCell(Keys.nKeys + 7, 100, False)
            Else
                Writer.wksWriteCell(Keys.nKeys + 6, 0, False)
                Writer.wksWriteCell(Keys.nKeys + 7, 0, False)
            End If
            If AgeGroup(Group).cTotal <> 0.0 Then
                Writer.wksWriteCell(Keys.nKeys + 8, AgeGroup(Group).cTotal, False)
                Writer.wksWriteCell(Keys.nKeys + 9, "100", False)
            Else
                Writer.wksWriteCell(Keys.nKeys + 8, 0, False)
                Writer.wksWriteCell(Keys.nKeys + 9, 0, False)
            End If
            Writer.wksFormatRow(Writer.wksRow, 1, 9 + Keys.nKeys, True, Excel.Constants.xlRight, "")
        Else
            Writer.wksFormatRow(Writer.wksRow, 1, 3 + Keys.nKeys, True, Excel.Constants.xlRight, "")
        End If
        Writer.wksNextRow()

        ' Cells written so far are flushed to the sheet so the formatting and links below act on
        ' real cells.
        Writer.wksFlush()

        ' LastRow is the overs row, so the font reset covers the band rows up to overs and leaves
        ' the errors and totals rows alone.
        LastRow = rngBot - 1

        If bTotals Then
            rng = xlMakeRange(rngTop, Keys.nKeys + 2, LastRow, 9 + Keys.nKeys)
        Else
            rng = xlMakeRange(rngTop, 2, LastRow, 3 + Keys.nKeys)
        End If

        On Error Resume Next
        ' Sets the numeric cells of those band rows to no underline and the automatic colour.
        With Sheet.Range(rng).Font
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
            .ColorIndex = Excel.XlColorIndex.xlColorIndexAutomatic
        End With
        On Error GoTo 0

        ' Adds drill-down links to the Interval column over the nIntervals + 2 rows starting at
        ' rngTop.
        xlDrillDownCreateHyperLinks(Sheet, Keys.nKeys + 1, rngTop, nIntervals + 2)

        ' Each key column gets a link on its heading row and on its value row; the criteria text
        ' carries all of this group's key values.
        If Keys.nKeys > 0 Then
            Drill = "WelleRia Drill Down: AgeByGroup from [" & wksSchema.Sheet.Parent.FullName & "]'" & wksSchema.Sheet.Name & "' "

            Keys.LoadKey(v, AgeGroup(Group).startRow, 0, False)
            For r As Integer = 1 To Keys.nKeys
                DrillCriteria = Drill & "(" & Keys.KeyFieldValueList(",") & ")"
                Call xlDrillDownCreateHyperLink(modExcelUtils.xlGetSheet("", ""), rngTop - 1, Me.OutputKeyColumnStart + r - 1, Keys.KeyNames(r) & ":" & DrillCriteria)
                Call xlDrillDownCreateHyperLink(modExcelUtils.xlGetSheet("", ""), rngTop, Me.OutputKeyColumnStart + r - 1, Keys.KeyValues(r) & ":" & DrillCriteria)
            Next r
        End If

        Dim dataCols(bandMax) As String
        Dim xLabels(bandMax) As String
        Dim ColsRng As String
        Dim rngXLabels As String
        Dim j As Integer
        ' The chart ranges end at the overs row, so the errors band is never charted.
        nRows = rngBot - 1
        ColsRng = xlMakeColumnRange(2, rngTop, nRows)
        rngXLabels = xlMakeRCColumnRange(Keys.nKeys + 1, rngTop, nRows)

        j = 0

        ' The first chart has one series: the # Items column, named by the value in row 1 of that
        ' column.
        If chkChart.Checked Then
            dataCols(1) = xlMakeColumnRange(2 + Keys.nKeys, rngTop, rngBot - 1)
            xLabels(1) = Sheet.Range(xlMakeCellRange(1, 2 + Keys.nKeys)).Value
            j = 1
        End If

        Keys.LoadKey(v, AgeGroup(Group).startRow, 0, False)

        ' Charts go below a spacer row. Screen updating is on while the charts are built and
        ' turned off again afterwards.
        If chkChart.Checked Then
            Writer.wksNextRow()
            xlScreenRefresh(True, False, False)
            ChartAge(Sheet, aaMsg(1804, "Age Analysis: # of Items By ", False) & wksSchema.ColumnName(DateCol, False), aaMsg(1805, "Age", False) + " " + Keys.KeyFieldValueList(","), aaMsg(1806, "# of Items", False), _
                        j, dataCols, xLabels, rngXLabels, Writer.wksRow, 1)

            Writer.wksNextRow()

            ' The second chart reuses the series slot for the amount column at nKeys + 4.
            If bTotals Then
                dataCols(1) = xlMakeColumnRange(4 + Keys.nKeys, rngTop, rngBot - 1)
                xLabels(1) = Sheet.Range(xlMakeCellRange(1, 4 + Keys.nKeys)).Value
                ChartAge(Sheet, aaMsg(1807, "Age Analysis: ", False) & wksSchema.ColumnName(amtCol, False) + aaMsg(1808, " By ", False) + wksSchema.ColumnName(DateCol, False), _
                aaMsg(1805, "Age", False) & " " & Keys.KeyFieldValueList(","), _
                                wksSchema.ColumnName(amtCol, False), j, dataCols, xLabels, rngXLabels, Writer.wksRow, 1)
                Writer.wksNextRow()

            End If

            xlScreenRefresh(False, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Writes one band row: an interval label, as hyperlink code carrying criteria for the band's
    ''' day range, the group key values and the age date, then the count, the percent of group rows
    ''' and, with totals on, amount, debit and credit each with its percent. With intervals 30 and
    ''' 60, band 2 is labelled "&lt;= 60" with criteria "&gt; 30 &lt;= 60", and overs is labelled
    ''' "60+".
    ''' </summary>
    Private Sub OutputAgeRow(ByVal Band As Integer, ByVal Group As Integer)
        Dim thisDrill As String
        Dim itvl1 As Integer
        Dim Amount As String
        Dim Count As String
        Dim Date2 As Date
        Dim Days As String

        thisDrill = "WelleRia Drill Down: Age from [" & wksSchema.Sheet.Parent.FullName & "]'" & wksSchema.Sheet.Name & "' "

        Date2 = dtAgeDate.Value

        Count = wksSchema.ColumnName(DateCol, False)
        Amount = wksSchema.ColumnName(amtCol, False)

        ' Band 0 uses Intervals(0), which is 0, so its label reads "<= 0".
        If Band = 0 Then
            itvl1 = Intervals(Band)
            Days = thisDrill & "(" & Count & " <= " & itvl1 & " days from " & Format(Date2, "yyyy/MM/dd")
            If chkGroup.Checked Then Days = Days & " Group By " & Keys.KeyFieldValueList(",")
            Days = Days & ")"
            Writer.wksWriteCell(Keys.nKeys + 1, xlDrillDownHyperLinkCode(modExcelUtils.xlGetSheet("", ""), Band + 1, 1, "<= " & Intervals(Band), Days), False)
        ElseIf Band = bandOvers Then
            itvl1 = Intervals(nIntervals)
            Days = thisDrill & "(" & Count & " > " & itvl1 & " days from " & Format(Date2, "yyyy/MM/dd")
            If chkGroup.Checked Then Days = Days & " Group By " & Keys.KeyFieldValueList(",")
            Days = Days & ")"
            Writer.wksWriteCell(Keys.nKeys + 1, xlDrillDownHyperLinkCode(modExcelUtils.xlGetSheet("", ""), Band + 1, 1, Intervals(nIntervals) & "+", Days), False)
        ElseIf Band = bandErrors Then
            Writer.wksWriteCell(Keys.nKeys + 1, aaMsg(1809, "Errors/Blanks", False), False)      'Errors
        Else
            Dim itvl0 As Integer = Intervals(Band - 1)
            itvl1 = Intervals(Band)
            Days = thisDrill & "(" & Count & " > " & itvl0 & " <= " & itvl1 & " days from " & Format(Date2, "yyyy/MM/dd")
            If chkGroup.Checked Then Days = Days & " Group By " & Keys.KeyFieldValueList(",")
            Days = Days & ")"
            Writer.wksWriteCell(Keys.nKeys + 1, xlDrillDownHyperLinkCode(modExcelUtils.xlGetSheet("", ""), Band + 1, 1, "<= " & Intervals(Band), Days), False)
        End If

        Writer.wksWriteCell(Keys.nKeys + 2, AgeGroup(Group).Counts(Band), False)
        ' Percent of the group's rows; 5 of 20 rows gives 25.
        Writer.wksWriteCell(Keys.nKeys + 3, AgeGroup(Group).Counts(Band) / AgeGroup(Group).nRows * 100, False)

        Dim colCount As Integer = 4
        If Me.bTotals Then
            Writer.wksWriteCell(Keys.nKeys + 4, AgeGroup(Group).Totals(Band), False)
            ' When the group total is zero the amount percent cell is left unwritten, while the
            ' debit and credit percents are written as 0.
            If AgeGroup(Group).gTotal <> 0.0 Then
                Writer.wksWriteCell(Keys.nKeys + 5, AgeGroup(Group).Totals(Band) / AgeGroup(Group).gTotal * 100, False)
            End If
            Writer.wksWriteCell(Keys.nKeys + 6, AgeGroup(Group).Debits(Band), False)
            If AgeGroup(Group).dTotal <> 0.0 Then
                Writer.wksWriteCell(Keys.nKeys + 7, AgeGroup(Group).Debits(Band) / AgeGroup(Group).dTotal * 100, False)
            Else
                Writer.wksWriteCell(Keys.nKeys + 7, 0, False)
            End If

            Writer.wksWriteCell(Keys.nKeys + 8, AgeGroup(Group).Credits(Band), False)
            If AgeGroup(Group).cTotal <> 0.0 Then
                Writer.wksWriteCell(Keys.nKeys + 9, AgeGroup(Group).Credits(Band) / AgeGroup(Group).cTotal * 100, False)
            Else
                Writer.wksWriteCell(Keys.nKeys + 9, 0, False)
            End If
            colCount = 10
        End If

        Writer.wksNextRow()
    End Sub


    ''' <summary>
    ''' Adds a clustered column chart at row r, 520 by 360 points, moved 300 points right when c is
    ''' 2. The row is made 12 points taller than the chart so the chart sits inside that one row.
    ''' Series 1 comes from rngData(1), and series 2..nRngData are added after it; c is reused as
    ''' that loop's counter once the position is fixed.
    ''' </summary>
    Private Sub ChartAge(ByVal Sheet As Excel.Worksheet, ByVal Title As String, ByVal xtitle As String, _
                ByVal yTitle As String, _
                ByVal nRngData As Integer, ByVal rngData() As String, _
                ByVal legData() As String, ByVal rngXLabels As String, _
                ByVal r As Integer, ByVal c As Integer)
        Dim Left As Integer
        Dim Top As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim sXAxisRef As String
        Dim [cObj] As Excel.ChartObject
        Dim PanePositionString As String

        If Not chkChart.Checked Then Exit Sub

        ' A formula reference such as ='Sheet'!range, so the category labels stay linked to the
        ' sheet cells.
        sXAxisRef = "='" & Sheet.Name & "'!" & rngXLabels
        PanePositionString = xlMakeCellRange(r, 1)

        Top = Sheet.Range(PanePositionString).Top
        Left = Sheet.Range(PanePositionString).Left
        Width = 520
        Height = 360

        If (c = 2) Then Left = Left + 300

        Sheet.Rows(r).RowHeight = Height + 12

        [cObj] = Sheet.ChartObjects.Add(Left, Top, Width, Height)

        ' Chart formatting runs with errors skipped, so a failing property does not stop the
        ' remaining settings.
        On Error Resume Next
        With [cObj].Chart
            .ChartType = Excel.XlChartType.xlColumnClustered

            .SetSourceData(Sheet.Range(rngData(1)), Excel.XlRowCol.xlColumns)

            .SeriesCollection(1).name = legData(1)
            .SeriesCollection(1).XValues = sXAxisRef

            For c = 2 To nRngData
                .SeriesCollection().Add(Source:=Sheet.Range(rngData(c)), Rowcol:=Excel.XlRowCol.xlColumns, _
                                        SeriesLabels:=False, CategoryLabels:=False, _
                                        Replace:=False)
                .SeriesCollection(c).name = legData(c)
            Next

            .HasDataTable = False
            .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlZero
            .PlotVisibleOnly = False
            .HasTitle = True
            .ChartTitle.Text = Title
            .ChartTitle.Font.Bold = True

            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = xtitle

            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
            .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = yTitle

            .PlotArea.Fill.TwoColorGradient(MsoGradientStyle.msoGradientHorizontal, 1)
            .PlotArea.Fill.Visible = MsoTriState.msoTrue
            .PlotArea.Fill.ForeColor.SchemeColor = 2
            .PlotArea.Fill.BackColor.SchemeColor = 37

        End With
        ' When result sheets are paginated, the active sheet is switched to landscape to fit the
        ' charts.
        If bPaginateResultSheets = True Then
            With AddinModule.ExcelApp.ActiveSheet.PageSetup
                .Orientation = Excel.XlPageOrientation.xlLandscape
            End With
        End If
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    ''' <summary>
    ''' Writes this form's current settings to the file fil under the Aging settings key.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

    ''' <summary>
    ''' Records the run as a script: the required field names (date, then total if one is chosen,
    ''' after an empty slot 0), the source columns of the first three group keys from OrigKeys, then
    ''' the form controls and a Done click. gMacroRecord is True only while the field, form and
    ''' control entries are emitted.
    ''' </summary>
    Private Sub EmitScript()
        Dim RequiredFields() As String
        Dim RequiredColumns() As Integer

        gMacroRecord = True
        ScriptEmitInit(SettingsType, False)

        If lstTotals.Text <> "" Then
            ReDim RequiredFields(2)
            RequiredFields(0) = ""
            RequiredFields(1) = Me.lstDates.Text
            RequiredFields(2) = Me.lstTotals.Text
        Else
            ReDim RequiredFields(1)
            RequiredFields(0) = ""
            RequiredFields(1) = Me.lstDates.Text
        End If

        ReDim RequiredColumns(3)
        RequiredColumns(0) = 0
        RequiredColumns(1) = OrigKeys.ColumnNo(1)
        RequiredColumns(2) = OrigKeys.ColumnNo(2)
        RequiredColumns(3) = OrigKeys.ColumnNo(3)

        ScriptEmitRequiredFieldsEX(UBound(RequiredFields), RequiredFields, _
                        Keys.nKeys, RequiredColumns, wksSchema, False)
        ScriptEmitFormLoad(SettingsType, "")
        ScriptEmitFormControls(Me, "", False)
        ScriptEmitButtonClick("Done")
        gMacroRecord = False
        ScriptEmitFinit("", False)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub

    ''' <summary>
    ''' Restores the default intervals in the boxes only; they are saved when the form closes.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        txtInterval1.Text = 30
        txtInterval2.Text = 60
        txtInterval3.Text = 90
        txtInterval4.Text = 120
        txtInterval5.Text = 150
        txtInterval6.Text = 180
    End Sub

    ''' <summary>
    ''' Checking opens the group picker at once; unchecking only disables the key controls and
    ''' leaves the chosen keys in place.
    ''' </summary>
    Private Sub chkGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroup.CheckedChanged
        If bInCheckHandler Then Exit Sub

        bInCheckHandler = True

        If chkGroup.Checked Then
            EnableKeys(True)
            SelectGroups()
        Else
            EnableKeys(False)
            lblGroupColumns.Enabled = False
        End If

        bInCheckHandler = False
    End Sub

    ''' <summary>
    ''' Lets the user pick groups again; passing False keeps the earlier choice if this selection is
    ''' cancelled.
    ''' </summary>
    Private Sub lblGroupColumns_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGroupColumns.DoubleClick
        If Not lblGroupColumns.Enabled Then Return
        SelectGroups(False)
    End Sub

    ''' <summary>
    ''' Chart options apply to a total column, so nothing opens until one is selected; the options
    ''' form is shown modally only if its Initialize succeeds.
    ''' </summary>
    Private Sub cmdChartOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChartOptions.Click
        Dim c As Integer
        Dim cc As Integer

        c = lstTotals.SelectedIndex
        If c < 0 Then Return
        cc = wksSchema.ColumnNumber(lstTotals.Items.Item(c).ToString, True)

        Dim o_chartOptions As New frmStratifyChartOptions


        PositionForm(o_chartOptions, 0)

        If o_chartOptions.Initialize(cc, lstTotals.Items.Item(c).ToString, Me) Then
            o_chartOptions.ShowDialog()
        Else
            o_chartOptions = Nothing
        End If
        Return
    End Sub

    ''' <summary>
    ''' Chart options are only reachable while charting is turned on.
    ''' </summary>
    Private Sub chkChart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkChart.CheckedChanged
        cmdChartOptions.Enabled = chkChart.Checked
    End Sub


End Class
