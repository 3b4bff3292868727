' Finds gaps in a numeric or date worksheet column and lets the user write them to a sheet.
' Initialize must run first: it sizes the per-column caches, loads the eligible columns and
' restores saved options. Choosing a column fills the caches through GetColumnRange and shows that
' column's low and high values. Preview checks the inputs, then Generate2 matches the column's
' sorted values against the expected sequence from clsGaps and writes matched and missing values
' into the grid. Done copies the grid to a chosen sheet, adds a summary and records a script.
' GridClear disables Done again, so each output needs a fresh preview.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports System.Math
Public Class frmGaps
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Key under which ShowSettingsMenu, the emitted settings and the recorded script file this
    ''' dialog's options.
    ''' </summary>
    Const SettingsType As String = "Gaps"
    ''' <summary>
    ''' Starts each Done as False before it is passed to SelectSheet.
    ''' </summary>
    Dim bAppendSheet As Boolean

    Dim bGenerateSheet As Boolean
    Dim bGenerateError As Boolean
    ''' <summary>
    ''' Sheet chosen in cmdDone_Click; the grid contents are written to it.
    ''' </summary>
    Dim destSheet As Excel.Worksheet
    ''' <summary>
    ''' Stays True until Initialize finishes, so the list's SelectedIndexChanged and the Preview
    ''' handler ignore events raised during setup.
    ''' </summary>
    Dim Initializing As Boolean = True
    ''' <summary>
    ''' Worksheet column number chosen at Preview time; Generate2 reads it and GridClear uses it for
    ''' the header.
    ''' </summary>
    Dim nGapColumn As Integer
    Dim totCellsToProcess As Integer
    Dim totCellsProcessed As Integer
    ''' <summary>
    ''' Scratch arrays shared by GetColumnRange and Generate2: the raw column values and the copy
    ''' that gets sorted.
    ''' </summary>
    Dim vCellArray As Object
    Dim vSortedCellArray As Object
    'For each column get the low and high values
    Dim CurrentFrame As Integer
    ''' <summary>
    ''' Set on each valid column selection.
    ''' </summary>
    Dim CurrentColumn As Integer
    ''' <summary>
    ''' sMasks and the arrays below are indexed by worksheet column number, not by list position.
    ''' They are sized in Initialize, so index 0 is unused and columns go up to xlaMaxCols().
    ''' </summary>
    Dim sMasks As Object
    Dim ColumnRangeLow As Object
    Dim ColumnRangeHigh As Object
    Dim ColumnRangeIsNumeric As Object
    ''' <summary>
    ''' Set True only when GetColumnRange ran without a trapped error, so a failed column is scanned
    ''' again when it is next selected.
    ''' </summary>
    Dim GotColumnRange As Object
    ''' <summary>
    ''' Grid rows at or beyond this index are dropped by SetGapOutputCell, and Generate2 stops when
    ''' it reaches it.
    ''' </summary>
    Dim maxOutputRows As Integer
    ''' <summary>
    ''' Set when writing a grid cell throws; it ends the Generate2 loop and is reset by GridClear.
    ''' </summary>
    Dim bGridError As Boolean

    ''' <summary>
    ''' Type of the selected column; it decides date handling in Generate2, in cvtGapAmt and in the
    ''' control list EmitScript records.
    ''' </summary>
    Dim GapColType As Object

    ''' <summary>
    ''' Returns False, and so shows nothing, if form setup, the schema, the service level check
    ''' fails, or if the sheet has no decimal or date column.
    ''' </summary>
    Function Initialize() As Boolean

        ' Sized before anything else so later lookups by column number are in range.
        sMasks = New Object(xlaMaxCols()) {}
        ColumnRangeLow = New Object(xlaMaxCols()) {}
        ColumnRangeHigh = New Object(xlaMaxCols()) {}
        GotColumnRange = New Object(xlaMaxCols()) {}
        ColumnRangeIsNumeric = New Object(xlaMaxCols()) {}
        maxOutputRows = xlaMaxRows()
        If adFormInitialize(Me, True) = False Then
            Return False
        End If

        If wksSchema.Init("", "", False, False, True) = False Then
            Return False
        End If
        If ServiceLevelCheck(gServiceLevelFull) = False Then
            Return False
        End If
        bGenerateSheet = False
        'Load the column selection combo box
        lstColumns.Items.Clear()
        lstColumns.Items.Add(aaMsg(1771, "None", False))
        Dim c As Integer
        ' List entries are column names; the selection handler maps a name back to a column number
        ' through ColumnNumber.
        For c = 1 To wksSchema.nDataCols()
            If wksSchema.iColTypes(c) = eColType.Decimal Or wksSchema.iColTypes(c) = eColType.DateTimeLocal Then

                lstColumns.Items.Add(wksSchema.ColumnName(c, False))
                If wksSchema.iColTypes(c) = eColType.Decimal Then
                    ' A decimal column gets a mask built from its decimal places, with a leading
                    ' "$" when its number format contains a dollar sign.
                    sMasks(c) = GapFormatFromDecs(wksSchema.iColDecs(c))
                    If InStr(1, wksSchema.sNumberFormat(c), "$", CompareMethod.Text) Then
                        sMasks(c) = "$" & sMasks(c)
                    End If
                ElseIf wksSchema.iColTypes(c) = eColType.CharFixed Then
                    sMasks(c) = "A"
                ElseIf wksSchema.iColTypes(c) = eColType.DateTimeLocal Then
                    sMasks(c) = "@"
                Else
                    sMasks(c) = ""
                End If
            End If
        Next c
        ' Entry 0 is "None", so fewer than two entries means no column qualifies.
        If lstColumns.Items.Count < 2 Then
            jwMsgBox(aaMsg(2049, "Worksheet has no numeric or date columns.", False), True)
            Return False
        End If
        Dim w As Integer
        'Grid

        w = (Grid.Width - Grid.Cols(0).Width - 360) / 2
        For c = 0 To 1
            Grid.Cols(c).Width = w
        Next c
        GridClear()
        CurrentFrame = 1

        ' Done while Initializing is still True, so the selection handler does not run for this
        ' change.
        lstColumns.SelectedIndex = 0
        chkMissingOnly.Checked = xlaGetSettingChecked("Settings", "chkGapMissingOnly", False)
        chkAddMissingItems.Checked = xlaGetSettingChecked("Settings", "chkGapAddMissingItems", False)
        txtIncrement.Text = xlaGetSetting("Settings", "txtIncrement", "1", False)

        Initializing = False
        Return True

    End Function
    ''' <summary>
    ''' Builds a digit mask from a decimal count, e.g. 2 gives "#.00" and 0 gives "#". Mid caps the
    ''' zeros at the 25 in the literal.
    ''' </summary>
    Private Function GapFormatFromDecs(ByVal iDecs As Integer) As String
        If iDecs = 0 Then
            GapFormatFromDecs = "#"
        Else
            GapFormatFromDecs = "#." & Mid("0000000000000000000000000", 1, iDecs)
        End If
    End Function
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        adFormDispose(Me, True)
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub
    Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub
    ''' <summary>
    ''' gMacroRecord stays True only while the form load, control values and the Preview and Done
    ''' clicks are emitted.
    ''' </summary>
    Private Sub EmitScript()
        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")
        Dim l As String
        l = "txtMask,"
        If GapColType = eColType.Decimal Then
            l = l & "dtpStart,dtpEnd"
        Else
            l = l & "txtStart,txtEnd,txtIncrement"
        End If
        ScriptEmitFormControls(Me, l, False)
        ScriptEmitButtonClick("Preview")
        ScriptEmitButtonClick("Done")
        gMacroRecord = False
        ScriptEmitFinit("", False)
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub
    ''' <summary>
    ''' Index 0 is "None" and is ignored. For any other column, the column's low and high values are
    ''' loaded into either the date pickers or the text boxes, and the mask is set.
    ''' </summary>
    Private Sub lstColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstColumns.SelectedIndexChanged
        If Initializing Then Exit Sub
        If lstColumns.SelectedIndex <= 0 Then Exit Sub  'None selected
        'Column selected sets values in all the frames 
        On Error Resume Next 'Don't like this
        Dim c As Integer
        c = wksSchema.ColumnNumber(lstColumns.Text, True)
        If c <= 0 Then Exit Sub
        CurrentColumn = c
        GapColType = wksSchema.iColTypes(c)
        ' The range scan sorts the whole column, so it runs once per column and is then cached.
        ' With On Error Resume Next, Err.Number tells whether it finished.
        If Not GotColumnRange(c) Then
            Cursor = Cursors.WaitCursor
            Err.Clear()
            GetColumnRange(c)
            GotColumnRange(c) = (Err.Number = 0)
            Cursor = Cursors.Default
        End If
        Dim d As Object
        dtpStart.Visible = False
        dtpEnd.Visible = False
        txtStart.Visible = False
        txtEnd.Visible = False

        If (GapColType = eColType.DateTimeLocal) Then
            dtpStart.Left = txtStart.Left
            dtpEnd.Left = txtEnd.Left
            dtpStart.Top = txtStart.Top
            dtpEnd.Top = txtEnd.Top
            dtpStart.Visible = True
            dtpEnd.Visible = True
            ' Dates come from Value2 as OLE Automation serial numbers, so they are converted back
            ' to DateTime before going into the pickers.
            d = DateTime.FromOADate(ColumnRangeLow(c))
            dtpStart.Value = d
            d = DateTime.FromOADate(ColumnRangeHigh(c))
            dtpEnd.Value = d
        Else
            txtStart.Visible = True
            txtEnd.Visible = True
            txtStart.Text = ColumnRangeLow(c)
            txtEnd.Text = ColumnRangeHigh(c)
        End If

        ' A new column makes any earlier preview invalid.
        GridClear()
        txtMask.Text = sMasks(c)
    End Sub
    ''' <summary>
    ''' Fills the low, high and numeric-only caches for one column, using the sorted copy in
    ''' vSortedCellArray.
    ''' </summary>
    Private Sub GetColumnRange(ByVal Col As Integer)
        'Finds the low and high values in the given column
        Dim c, r As Integer
        Dim ColRange As Excel.Range
        Dim ColAddr As String

        ' r is nRows - 1, and the range runs from FirstDataRow over r cells.
        r = wksSchema.nRows - 1
        ColAddr = xlMakeColumnRange(Col, wksSchema.FirstDataRow, wksSchema.FirstDataRow + r - 1)

        ColRange = wksSchema.Sheet.Range(ColAddr)
        ' Value2 returns dates as plain doubles, so date columns sort numerically.
        vCellArray = ColRange.Value2
        UpdateStatusPC(aaMsg(2081, "Generating Column Stats", False), -1, -1, "")
        ColumnRangeIsNumeric(Col) = True
        vSortedCellArray = xlCreateRangeArray(r, 1)
        For c = 1 To r
            vSortedCellArray(c, 1) = vCellArray(c, 1)
            ' A single string cell marks the column as mixed, and Preview then refuses it.
            If TypeName(vSortedCellArray(c, 1)) = "String" Then
                ColumnRangeIsNumeric(Col) = False
            End If
        Next c
        Dim so As New clsSortColumns
        so.Add(1, 1, "", "")
        xlSortArray(vSortedCellArray, r, 1, so)
        ' After the ascending sort, the first entry is the low value. The high value is the last
        ' entry that is not Nothing, found by scanning up from the bottom. If every entry is
        ' Nothing, c would reach 0, so it is put back to 1.
        ColumnRangeLow(Col) = vSortedCellArray(1, 1)
        c = r
        Do While c > 0 AndAlso vSortedCellArray(c, 1) Is Nothing
            c = c - 1
        Loop
        If c = 0 Then
            c = c + 1
        End If
        ColumnRangeHigh(Col) = vSortedCellArray(c, 1)
        ' The raw array is released; only the cached low, high and numeric values remain.
        vCellArray = Nothing
        UpdateStatusPC("", -1, -1, "")

    End Sub
    ''' <summary>
    ''' Shows progress as "processed of total increments" with a percentage, ignoring any status
    ''' errors.
    ''' </summary>
    Private Sub UpdatePC(ByVal totCellsProcessed As Integer, ByVal totCellsToProcess As Integer)
        On Error Resume Next
        Dim pc As Integer
        pc = PercentCompleteValue(totCellsProcessed, totCellsToProcess)
        UpdateStatus(aaMsg(2078, "Identifying Gaps", False), CStr(totCellsProcessed) & aaMsg(2079, " of ", False) & CStr(totCellsToProcess) & aaMsg(2080, " increments processed.", False), _
          pc)
    End Sub
    ''' <summary>
    ''' The two options exclude each other: checking one clears and disables the other, and
    ''' unchecking it enables the other again.
    ''' </summary>
    Private Sub chkMissingOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMissingOnly.CheckedChanged
        If chkMissingOnly.Checked Then
            chkAddMissingItems.Checked = False
            chkAddMissingItems.Enabled = False
        Else
            chkAddMissingItems.Enabled = True
        End If
    End Sub

    Private Sub chkAddMissingItems_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddMissingItems.CheckedChanged
        If chkAddMissingItems.Checked Then
            chkMissingOnly.Checked = False
            chkMissingOnly.Enabled = False
        Else
            chkMissingOnly.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rows are appended one at a time when r reaches the row count, so callers must write rows in
    ''' increasing order without skipping. Any exception is reported and sets bGridError instead of
    ''' being raised.
    ''' </summary>
    Private Sub SetGapOutputCell(ByVal r As Integer, ByVal c As Integer, ByVal val As Object, Optional ByVal bkcolor As Integer = 0)
        If r >= maxOutputRows Then Exit Sub 'Row limit for gaps
        Try
            If r >= Grid.Rows.Count Then
                Grid.Rows.Add()
            End If
            Grid(r, c) = val
            If bkcolor <> 0 Then
                Grid.Row = r
                Grid.Col = c
            End If
        Catch e As Exception
            MsgBoxDebugPrint(e.Message, MsgBoxStyle.ApplicationModal Or MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Nothing)
            bGridError = True
        End Try
    End Sub
    'Convert double value of Date to Date
    Private Function cvtGapAmt(ByVal v As Object) As Object
        If GapColType = eColType.DateTimeLocal Then
            On Error Resume Next
            cvtGapAmt = CDate(v)
            On Error GoTo 0
            Return cvtGapAmt
        End If
        cvtGapAmt = v
    End Function
    ''' <summary>
    ''' Checks, in order: the sheet is open, a real column is chosen, its values are all numeric,
    ''' and the increment is positive. It then builds the grid and saves the options. Done is
    ''' enabled only after a preview.
    ''' </summary>
    Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        If Initializing Then Exit Sub
        'Clean up to see what is selected
        If wksSchema.IsSheetOpen() = False Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If


        If lstColumns.SelectedIndex <= 0 Then
            'Message if user has not selected a column
            jwMsgBox(aaMsg(2052, "You didn't select a field to inspect", False), True)
            Exit Sub
        End If
        'get the list values
        nGapColumn = wksSchema.ColumnNumber(lstColumns.Text, True)
        If nGapColumn <= 0 Then
            jwMsgBox(aaMsg(2052, "You didn't select a field to inspect", False), True)
            Exit Sub
        End If
        ' Relies on the flag cached when the column was selected in the list.
        If Not (ColumnRangeIsNumeric(nGapColumn)) Then
            jwMsgBox(aaMsg(2981, "Column contains both numeric and alphanumeric/text data", False), True)
            Exit Sub
        End If

        Dim increment As Double
        increment = jwVal(AllTrim(txtIncrement.Text))
        If increment <= 0 Then
            jwMsgBox(aaMsg(2053, "Invalid increment specified.", False), True)
            Exit Sub
        End If

        bGenerateError = False

        ' BeginUpdate and EndUpdate stop the grid from redrawing while Generate2 adds rows.
        Grid.BeginUpdate()
        Generate2()
        xlaSaveSettingChecked("Settings", "chkGapMissingOnly", chkMissingOnly.Checked)
        xlaSaveSettingChecked("Settings", "chkGapAddMissingItems", chkAddMissingItems.Checked)
        xlaSaveSetting("Settings", "txtIncrement", txtIncrement.Text)
        cmdDone.Enabled = True
        Grid.Row = 0
        Grid.Col = 0
        Grid.EndUpdate()

    End Sub

    ''' <summary>
    ''' Walks two cursors together: r2 over the sorted distinct data and c2 over the increments of
    ''' the expected sequence. r is the next grid row. A positive Compare is handled as a missing
    ''' expected value, so only c2 moves on. A negative result skips a data value. A match moves
    ''' both cursors on.
    ''' </summary>
    Sub Generate2()
        On Error Resume Next
        Dim r As Integer
        Dim c2, r2 As Integer
        Dim cll As Object
        Dim increment As Double
        increment = jwVal(AllTrim(txtIncrement.Text))


        Cursor = Cursors.WaitCursor
        adDoEvents(-1)

        UpdateStatusPC(aaMsg(2054, "Sorting...", False), -1, -1, "")
        ' ColumnValues supplies rows 1 to endRow of the gap column.
        vCellArray = wksSchema.ColumnValues(nGapColumn, 0, 0)
        vSortedCellArray = xlCreateRangeArray(wksSchema.endRow, 1)
        Dim r3 As Integer
        r3 = 1

        cll = Nothing
        For r2 = 1 To wksSchema.endRow
            ' Only a run of adjacent equal raw values is collapsed here, before sorting. Date
            ' values are truncated to whole days with Int after the comparison, so several times
            ' on one day can still leave repeated day entries; at a match they are dropped by the
            ' negative Compare branch.
            If r2 = 1 Or vCellArray(r2, 1) <> cll Then
                If GapColType = eColType.DateTimeLocal Then
                    vSortedCellArray(r3, 1) = Int(vCellArray(r2, 1))
                Else
                    vSortedCellArray(r3, 1) = vCellArray(r2, 1)
                End If
                r3 = r3 + 1
            End If
            cll = vCellArray(r2, 1)
        Next r2

        Dim totalrows As Integer

        ' r3 always points one past the last stored value, so this gives the count of stored
        ' values.
        totalrows = r3 - 1

        Dim so As New clsSortColumns
        so.Add(1, 1, "", "")
        xlSortArray(vSortedCellArray, totalrows, 1, so)
        r2 = 1
        GridClear()

        Dim missingcount, mmissingcnt As Integer
        Dim gapbegin, gapend As String

        mmissingcnt = 0
        missingcount = 0
        gapbegin = ""
        gapend = ""
        r = 1

        Dim missingBkColor As Integer
        missingBkColor = RGB(255, 255, 153)
        Dim p As New clsGaps
        p.increment = increment
        p.ty = GapColType
        ' The expected sequence starts at the smallest sorted value and ends at the entry at
        ' totalrows - 1, which is also the last index the loop below reaches.
        If GapColType = eColType.DateTimeLocal Then
            p.baseDate = DateTime.FromOADate(vSortedCellArray(1, 1))
            p.endDate = DateTime.FromOADate(vSortedCellArray(totalrows - 1, 1))
        Else
            p.baseValue = vSortedCellArray(1, 1)
            p.endValue = vSortedCellArray(totalrows - 1, 1)
        End If

        Dim rws As Integer
        ' The increment count sets the progress total; progress is updated every
        ' xlaStatusFrequency(rws) increments.
        rws = p.nIncrements()

        c2 = 1
        Dim e As Object
        Dim i As Object  'ExpectedValue
        Dim cmp As Integer
        StatusInit(False)
        UpdateStatusPC(aaMsg(1781, "Analyzing", False), 0, rws, "")
        ' The loop also stops at the output row limit, on a grid write error, or when the user
        ' cancels the status display.
        While r2 < totalrows And r < maxOutputRows And Not bGridError And Not bStatusCancel()
            If (c2 Mod xlaStatusFrequency(rws)) = 0 Then
                UpdateStatusPC(aaMsg(1781, "Analyzing", False), c2, rws, "")
            End If
            If GapColType = eColType.DateTimeLocal Then
                e = DateTime.FromOADate(vSortedCellArray(r2, 1))
            Else
                e = vSortedCellArray(r2, 1)
            End If
            i = p.ExpectedValue(c2)
            cmp = p.Compare(vSortedCellArray(r2, 1), c2)
            ' Example with expected values 1,2,3,4,5 and data 1,2,5: 1 and 2 match and are listed.
            ' 3 and 4 compare positive against 5 and become one pending run. When 5 matches, the
            ' row "2 items missing / Items: 3 - 4" is written first, then 5 is listed.
            If cmp = 0 Then
                If mmissingcnt > 0 Then
                    missingcount = missingcount + mmissingcnt
                    If mmissingcnt = 1 Then
                        SetGapOutputCell(r, 0, mmissingcnt & aaMsg(2057, " item missing", False), missingBkColor)
                        SetGapOutputCell(r, 1, aaMsg(2058, "Item: ", False) & cvtGapAmt(gapbegin), missingBkColor)
                    Else
                        SetGapOutputCell(r, 0, mmissingcnt & aaMsg(2059, " items missing", False), missingBkColor)
                        SetGapOutputCell(r, 1, aaMsg(2060, "Items: ", False) & cvtGapAmt(gapbegin) & " - " & cvtGapAmt(gapend), missingBkColor)
                    End If
                    r = r + 1
                End If
                mmissingcnt = 0
                ' With the missing-only option, matched values take no grid row.
                If Not chkMissingOnly.Checked Then
                    SetGapOutputCell(r, 1, p.DisplayValue(vSortedCellArray(r2, 1)))
                    r = r + 1
                End If
                r2 = r2 + 1
                c2 = c2 + 1
            ElseIf cmp > 0 Then

                ' With the add-missing option, each missing value gets its own row. Otherwise
                ' consecutive missing values are gathered into one run, from gapbegin to gapend.
                If chkAddMissingItems.Checked = True Then
                    missingcount = missingcount + 1
                    SetGapOutputCell(r, 0, aaMsg(3197, "Item missing", False), missingBkColor)
                    SetGapOutputCell(r, 1, cvtGapAmt(p.ExpectedValue(c2)), missingBkColor)
                    r = r + 1
                Else
                    mmissingcnt = mmissingcnt + 1
                    If mmissingcnt = 1 Then gapbegin = p.ExpectedValue(c2)
                    gapend = p.ExpectedValue(c2)
                End If

                c2 = c2 + 1
            Else
                r2 = r2 + 1

            End If
        End While
        UpdateStatusPC(aaMsg(1781, "Analyzing", False), rws, rws, "")
        ' A run still pending when the loop ends has no later match to flush it, so it is written
        ' here.
        If mmissingcnt > 0 Then
            If (mmissingcnt = 1) Then
                SetGapOutputCell(r, 0, mmissingcnt & aaMsg(2057, " item missing", False), missingBkColor)
                SetGapOutputCell(r, 1, aaMsg(2058, "Item: ", False) & cvtGapAmt(gapbegin), missingBkColor)
            Else
                SetGapOutputCell(r, 0, mmissingcnt & aaMsg(2059, " items missing", False), missingBkColor)
                SetGapOutputCell(r, 1, aaMsg(2060, "Items: ", False) & cvtGapAmt(gapbegin) & " - " & cvtGapAmt(gapend), missingBkColor)
            End If
            r = r + 1
        End If
        StatusDone()
        ' Reaching the limit means later gaps were not checked, so the user is warned.
        If r >= maxOutputRows Then
            MsgBoxDebugPrint(aaMsg(3377, "Warning: Output row limit reached: ", False) & xlaMaxRows(), MsgBoxStyle.Exclamation, Nothing)
        End If
        lblResults.Text = CStr(missingcount) & " " & aaMsg(3199, "missing items found", False)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Errors are skipped under On Error Resume Next. An empty sheet choice or no active sheet
    ''' cancels the copy and turns screen updating back on.
    ''' </summary>
    Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        xlScreenRefresh(False, False, False)
        On Error Resume Next
        Dim c, r As Integer
        Dim rangeStart As Object
        'set worksheet to put the table on
        bAppendSheet = False
        Dim sOrigin As String
        sOrigin = wksSchema.SelectSheet(aaMsg(2051, "Gaps From", False), bAppendSheet, "", False)
        If sOrigin = "" Then
            xlScreenRefresh(True, False, False)
            Exit Sub
        End If
        destSheet = AddinModule.ExcelApp.ActiveSheet
        If destSheet Is Nothing Then
            xlScreenRefresh(True, False, False)
            Exit Sub
        End If
        ' Grid row 0 holds the headers, so grid (r, c) goes to array (r + 1, c + 1), and the whole
        ' table is written in one Range assignment starting at A1.
        rangeStart = xlCreateRangeArray(Grid.Rows.Count, Grid.Cols.Count)
        For r = 0 To Grid.Rows.Count - 1
            For c = 0 To Grid.Cols.Count - 1
                rangeStart(r + 1, c + 1) = Grid(r, c)
            Next c
        Next r
        destSheet.Range(xlMakeRange(1, 1, Grid.Rows.Count, Grid.Cols.Count)).Value = rangeStart
        destSheet.Range(xlMakeRange(1, 1, 1, Grid.Cols.Count)).Font.Bold = True
        destSheet.Range(xlMakeRange(1, 1, Grid.Rows.Count, Grid.Cols.Count)).Columns.AutoFit()
        Dim sSummary As String
        'Put descriptions of key fields and options

        sSummary = ""
        ' Summary lines are joined with Chr(10) and the text ends with "//" before it is passed to
        ' FormatSheet for the new sheet.
        sSummary = THISAPP & " Gaps" & VB.Chr(10)
        sSummary = sSummary & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & VB.Chr(10)
        sSummary = sSummary & aaMsg(2068, "GapColumn ", False) & lstColumns.Text & VB.Chr(10)
        If chkMissingOnly.Checked Then
            sSummary = sSummary & aaMsg(1987, "Option ", False) & chkMissingOnly.Text & VB.Chr(10)
        End If
        If chkAddMissingItems.Checked Then
            sSummary = sSummary & aaMsg(1987, "Option ", False) & chkAddMissingItems.Text & VB.Chr(10)
        End If

        Dim wks As New clsWorksheetSchema
        If wks.Init("", "", False, True, False) Then
            sSummary = sSummary & aaMsg(1796, "# Rows: ", False) & wks.nRows & VB.Chr(10)
            sSummary = sSummary & "//"
            wks.FormatSheet(1, 1, True, sSummary, True, True, True, True, False)
        End If
        ' The script is recorded only after the output has been written.
        EmitScript()
        xlScreenRefresh(True, False, False)
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Removes every row except the header and writes the header labels. It also clears the grid
    ''' error flag and disables Done until the next preview fills the grid.
    ''' </summary>
    Private Sub GridClear()
        Grid.Clear()
        Do While Grid.Rows.Count > 1
            Grid.RemoveItem(1)
        Loop
        Grid.Row = 0
        Grid.Col = 0
        Grid(0, 0) = aaMsg(3200, "Gaps Detected", False)
        Grid(0, 1) = wksSchema.ColumnName(nGapColumn, False)
        bGridError = False
        cmdDone.Enabled = False
    End Sub
End Class
