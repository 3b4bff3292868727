' Builds a three-tab dialog that samples the worksheet described by the shared wksSchema: a random
' row sample, a monetary unit sample on one numeric column, and an evaluation of a monetary unit
' sample from book value and audited value columns. Initialize must run before the form is shown,
' since it fills the column lists and restores saved inputs. cmdDone_Click dispatches on the
' selected tab: tab 1 goes to DoMUS, tab 2 to DoMUSEval, and tab 0 runs the random sample inline.
' Each successful path emits a script of the form's controls through EmitScript and closes with
' OK. FormClosing saves settings under the "MUS" and "RS" keys that Initialize reads back.
Imports Microsoft.Office.Interop

Public Class frmSampling

    ''' <summary>
    ''' Name passed to the settings menu and to every script emitter, so saved and replayed settings
    ''' for this form share one key.
    ''' </summary>
    Private Const SettingsType As String = "Sampling"

    ''' <summary>
    ''' Output worksheet, assigned from the active sheet after the user picks an output sheet in
    ''' DoMUS or cmdDone_Click.
    ''' </summary>
    Private Sheet As Excel.Worksheet

    ''' <summary>
    ''' Percentage passed to EvaluateSample; only cmbRisks_SelectedIndexChanged assigns it.
    ''' </summary>
    Private Risk As Integer    'risk percentage selected in cmbRisks


    Private Initializing As Boolean = True

    ''' <summary>
    ''' Returns False if form setup, the service level check or the schema load fails, and the
    ''' caller should then not show the form.
    ''' </summary>
    Public Function Initialize() As Boolean

        If Not adFormInitialize(Me, True) Then Return False

        If Not ServiceLevelCheck(gServiceLevelFull) Then Return False

        Dim bFoundBookValue As Boolean = False
        Dim bFoundAuditedValue As Boolean = False

        TabControl1.TabPages(0).Text = aaMsg(2725, "Random Sample", False) '"Random Sample"
        TabControl1.TabPages(1).Text = aaMsg(2726, "Monetary Unit (PPS) Sample", False) '"Monetary Unit (PPS) Sample"
        TabControl1.TabPages(2).Text = aaMsg(3159, "Monetary Unit Sample Evaluation", False) '"Monetary Unit Sample Evaluation"

        ' The column lists below come from wksSchema, so its initialization must succeed first.
        If Not wksSchema.Init("", "", False, False, True) Then Return False

        'add each continuous column to listbox
        Dim i As Integer
        For i = 1 To wksSchema.nDataCols()
            ' Only columns with type code 2 are offered, and the same columns go into all three
            ' combo boxes in the same order.
            If wksSchema.iColTypes(i) = 2 Then
                cmbColumns.Items.Add(wksSchema.ColumnName(i, False))
                cmbBVCol.Items.Add(wksSchema.ColumnName(i, False))
                cmbAVCol.Items.Add(wksSchema.ColumnName(i, False))
                ' Case-insensitive substring match, so "BookValue_2" also matches. If several
                ' columns match, the last one listed stays selected.
                If InStr(1, wksSchema.ColumnName(i, False), "bookvalue", CompareMethod.Text) > 0 Then
                    cmbBVCol.SelectedIndex = cmbBVCol.Items.Count - 1
                    bFoundBookValue = True
                End If
                ' Either spelling counts as an audited value column.
                If InStr(1, wksSchema.ColumnName(i, False), "auditedvalue", CompareMethod.Text) > 0 Or
                   InStr(1, wksSchema.ColumnName(i, False), "auditvalue", CompareMethod.Text) > 0 Then
                    cmbAVCol.SelectedIndex = cmbAVCol.Items.Count - 1
                    bFoundAuditedValue = True
                End If
            End If
        Next i

        'prepopulate controls
        Me.txtLow.Text = "2"
        ' The random sample range defaults to row 2 through the schema's last row. cmdDone_Click
        ' rejects any start row at or below 1.
        Me.txtHigh.Text = wksSchema.endRow

        ' Int(Timer) is whole seconds since midnight, so each run gets a different default seed.
        ' In the first second after midnight it is 0, which the seed checks reject.
        Me.txtSeed.Text = Int(Timer)
        Me.txtMUSSeed.Text = Int(Timer)
        Me.txtEvalSI.Text = xlaGetSetting("MUS", "EvalSamplingInterval", "", False)

        Me.txtSI.Text = xlaGetSetting("MUS", "SamplingInterval", "", False)
        Me.txtNoItems.Text = xlaGetSetting("RS", "SampleSize", "", False)

        ' Lets a stale or out-of-range saved index leave the column unselected instead of stopping
        ' initialization.
        On Error Resume Next
        cmbColumns.SelectedIndex = GetMostRecentComboboxIndex(Me, Me.cmbColumns)
        On Error GoTo 0

        'select book value and audited value tabpage if names recognized
        If bFoundBookValue And bFoundAuditedValue Then
            TabControl1.SelectTab(2)
        Else
            Dim iTab As Integer = CInt(xlaGetSetting("MUS", "SamplingIndex", 0, True))
            If iTab >= TabControl1.TabPages.Count Then iTab = 0
            TabControl1.SelectTab(iTab)
        End If

        ' The item order must match the Select Case in cmbRisks_SelectedIndexChanged: index 0 is
        ' 1%, up to index 4, which is 20%.
        cmbRisks.Items.Add("1%")
        cmbRisks.Items.Add("5%")
        cmbRisks.Items.Add("10%")
        cmbRisks.Items.Add("15%")
        cmbRisks.Items.Add("20%")

        ' Setting SelectedIndex raises SelectedIndexChanged, and that is what first sets Risk. The
        ' default index 1 gives 5.
        cmbRisks.SelectedIndex = CInt(xlaGetSetting("MUS", "PPS_Risk", 1, True))

        Initializing = False

        Return True

    End Function

    ''' <summary>
    ''' Validates the inputs, then has clsMUS pick hit rows from the sampling column. It writes a
    ''' header row plus one output row per hit, with ten mus columns moved to the front.
    ''' </summary>
    Public Sub DoMUS()

        ' If a parse below throws, the variable keeps its default of 0 and is then rejected by the
        ' positivity checks.
        On Error Resume Next

        Dim SamplingColumn As String = Me.cmbColumns.Text

        Dim iSamplingCol As Integer = wksSchema.ColumnNumber(SamplingColumn, True)
        If iSamplingCol <= 0 Then
            jwMsgBox(aaMsg(3378, "The sampling column was not specified.", False), True) '"The sampling column was not specified."
            Exit Sub
        End If
        Dim SamplingIntervalDbl As Double = jwCDbl(Me.txtSI.Text)
        Dim SeedDbl As Double = jwCDbl(Me.txtMUSSeed.Text)

        On Error GoTo 0
        If SeedDbl <= 0 Then
            jwMsgBox(aaMsg(2270, "The seed must be positive.", False), True) '"The seed must be positive."
            Exit Sub
        End If
        If SamplingIntervalDbl <= 0 Then
            jwMsgBox(aaMsg(2271, "The sampling interval must be positive.", False), True) '"The sampling interval must be positive."
            Exit Sub
        End If

        ' The column choice is remembered only once validation has passed.
        SaveMostRecentComboboxIndex(Me, Me.cmbColumns)

        Me.Hide()
        xlScreenRefresh(False, False, False)
        Dim bAppendOutputToSheet As Boolean = Me.chkAppendOutputToSheet.Checked

        'generate output sheet to be used whether or not append output check mark is set. If
        'a sheet is already selected ask user if sheet should be overwritten
        Dim RS_As_String As String = wksSchema.SelectSheet(aaMsg(2287, "Sample Of", False), bAppendOutputToSheet, "", False) '"Sample Of", bAppendOutputToSheet
        ' An empty result means no output sheet was chosen, so the dialog comes back with screen
        ' updating restored.
        If RS_As_String = "" Then
            Me.Show()
            xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If

        ' Set to 2 while the work runs. Both later exits, the failed sample and normal completion,
        ' set it back to 3.
        xlAddinStatus = 2
        xlActivateSelectedSheet("", "")
        Dim SourceSheet As Excel.Worksheet = Nothing
        If bAppendOutputToSheet Then
            SourceSheet = AddinModule.ExcelApp.ActiveSheet
            Sheet = xlCreateTempSheet() 'use temp sheet for output instead of selected sheet
        Else
            Sheet = AddinModule.ExcelApp.ActiveSheet
        End If
        Sheet = AddinModule.ExcelApp.ActiveSheet

        UpdateStatusPC(aaMsg(2273, "Sampling...", False), -1, -1, "") '"Sampling..."

        Dim mus As New clsMUS
        ' Values start at sheet row 2, so a hit's Row is 1-based within the data. Hit row 1 is
        ' sheet row 2, which is why the writes below use mush.Row + 1.
        Dim v As Object = wksSchema.ColumnRange(iSamplingCol, 2, -1).Value
        ' The fixed-interval option selects the method that the status text calls Fixed Interval;
        ' otherwise Cell Selection is used. On failure the screen and form are restored and
        ' nothing is written.
        If Not mus.Sample(v, SamplingIntervalDbl, SeedDbl, Me.optMUSTyFixed.Checked) Then
            mus = Nothing
            xlScreenRefresh(True, False, False)
            xlAddinStatus = 3

            StatusDone()
            Me.Show()

            Exit Sub

        End If

        ' The range reads the whole sheet plus ten spare columns, so the mus fields can be filled
        ' into the same array as the source row before writing.
        Dim Src As String = xlMakeRange(1, 1, wksSchema.endRow, wksSchema.endCol + 10)

        v = wksSchema.Sheet.Range(Src).Value

        Dim ew As New clsExcelWriter
        ew.Init(1000, wksSchema.endCol + 10, Sheet, 1, 1)

        ' The headers go after the last data column. For example, with endCol 5 they fill columns
        ' 6 to 15.
        v(1, wksSchema.endCol + 1) = "musBookValue"
        v(1, wksSchema.endCol + 2) = "musAuditedValue"
        v(1, wksSchema.endCol + 3) = "musTargetValue"
        v(1, wksSchema.endCol + 4) = "musAccumulatedValue"
        v(1, wksSchema.endCol + 5) = "musValue"
        v(1, wksSchema.endCol + 6) = "musHitPoint"
        v(1, wksSchema.endCol + 7) = "musExcessValue"
        v(1, wksSchema.endCol + 8) = "OriginalRow"
        v(1, wksSchema.endCol + 9) = "musCellLowerBoundValue"
        v(1, wksSchema.endCol + 10) = "musCellUpperBoundValue"
        ew.WriteRowFromCells(1, 1, v, wksSchema.endCol + 10)

        UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), 0, mus.SampleSize, "")

        Dim i As Integer
        Dim mush As clsMUSHit
        For i = 1 To mus.SampleSize

            mush = mus.HitPoints(i)
            ' Book value, audited value and value all start as the row's value. OriginalRow holds
            ' the sheet row, the same Row + 1 offset used to index v.
            v(mush.Row + 1, wksSchema.endCol + 1) = Math.Round(mush.RowValue, 2)
            v(mush.Row + 1, wksSchema.endCol + 2) = Math.Round(mush.RowValue, 2)
            v(mush.Row + 1, wksSchema.endCol + 3) = Math.Round(mush.TargetValue, 2)
            v(mush.Row + 1, wksSchema.endCol + 4) = Math.Round(mush.AccumulatedValue, 2)
            v(mush.Row + 1, wksSchema.endCol + 5) = Math.Round(mush.RowValue, 2)
            v(mush.Row + 1, wksSchema.endCol + 6) = Math.Round(mush.HitPoint, 2)
            v(mush.Row + 1, wksSchema.endCol + 7) = Math.Round(mush.Excess, 2)
            v(mush.Row + 1, wksSchema.endCol + 8) = mush.Row + 1
            v(mush.Row + 1, wksSchema.endCol + 9) = Math.Round(mush.CellLow, 2)
            v(mush.Row + 1, wksSchema.endCol + 10) = Math.Round(mush.CellHigh, 2)

            ' Output row i + 1 takes the hit's source row, so the output lists hits in hit order
            ' with no gaps.
            ew.WriteRowFromCells(i + 1, mush.Row + 1, v, wksSchema.endCol + 10)

            UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), i, mus.SampleSize, "")
            ' Cancelling stops writing rows, but the finish, formatting and script steps below
            ' still run.
            If bStatusCancel() Then Exit For

        Next i
        UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), 100, 100, "")

        ew.Finish()

        ' The ten mus columns of rows 1 to SampleSize + 1 are cut and inserted at A1, shifting the
        ' copied source columns right. The mus fields become columns 1 to 10.
        Src = xlMakeRange(1, wksSchema.endCol + 1, mus.SampleSize + 1, wksSchema.endCol + 10)
        Sheet.Range(Src).Select()
        AddinModule.ExcelApp.Selection.Cut()

        Sheet.Range("A1").Select()
        AddinModule.ExcelApp.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)

        Dim StatusText As String = ""
        StatusText = THISAPP & aaMsg(2277, " Monetary Unit Sample", False) & vbLf  '" Monetary Unit Sample"
        StatusText = StatusText & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf '"From "
        StatusText = StatusText & "On " & SamplingColumn & vbLf
        StatusText = StatusText & aaMsg(2278, "Items ", False) & mus.SampleSize & vbLf '"Items "
        StatusText = StatusText & aaMsg(2279, "Sampling Interval ", False) & SamplingIntervalDbl & vbLf '"Sampling Interval "
        StatusText = StatusText & aaMsg(2280, "Seed ", False) & SeedDbl & vbLf  '"Seed "
        If Me.optMUSTyFixed.Checked Then
            StatusText = StatusText & aaMsg(2281, "Selection Method Fixed Interval", False) & vbLf '"Selection Method Fixed Interval"
        Else
            StatusText = StatusText & aaMsg(2282, "Selection Method Cell Selection", False) & vbLf '"Selection Method Cell Selection"
        End If
        Dim wksSchemaOutput As New clsWorksheetSchema
        ' A second schema describes the output sheet, and the formatting and comments run only if
        ' it initializes.
        If wksSchemaOutput.Init("", "", False, True, True) Then

            StatusText = StatusText & aaMsg(1796, "# Rows: ", False) & wksSchemaOutput.nRows & vbLf '"# Rows: "
            StatusText = StatusText & "//"

            wksSchemaOutput.FormatSheet(1, 1, True, StatusText, True, True, True, True, False)

            ' Columns 1 to 10 are now the mus fields, shown with two decimals. Column 8 is
            ' OriginalRow and gets a whole-number format.
            Src = xlMakeRange(2, 1, mus.SampleSize + 1, 10)
            Sheet.Range(Src).NumberFormat = xlLocaleFormat("#,##0.00")

            Src = xlMakeRange(2, 8, mus.SampleSize + 1, 8)
            Sheet.Range(Src).NumberFormat = xlLocaleFormat("#,##0")

            wksSchemaOutput.AddOriginalRowComment(wksSchemaOutput.ColumnNumber(aaMsg(2289, "OriginalRow", False), False), wksSchema.Sheet)

            Src = xlMakeCellRange(2, 1)
            Sheet.Range(Src).Select()

        End If

        ' In append mode, the output schema's CopySheet is called with SourceSheet, the sheet that
        ' was active right after selection.
        If bAppendOutputToSheet Then wksSchemaOutput.CopySheet(SourceSheet, True, True, True, True, False)

        oResources.SetCurrentSheet("")
        ' The script is emitted only after a completed run.
        EmitScript()

        xlAddinStatus = 3

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Checks that both columns are picked and the interval is positive, then passes the column
    ''' names, interval and Risk to clsMUS.EvaluateSample. This method writes no output itself.
    ''' </summary>
    Public Sub DoMUSEval()

        ' Both conditions are evaluated, because Or does not short-circuit. Either one alone
        ' blocks the run.
        If cmbBVCol.SelectedIndex = -1 Or cmbBVCol.Text = "" Then
            jwMsgBox(aaMsg(3008, "You didn't select a column to use for book value.", False), True) ' "You didn't select a column to use for book value."
            Exit Sub
        End If
        If cmbAVCol.SelectedIndex = -1 Or cmbAVCol.Text = "" Then
            jwMsgBox(aaMsg(3009, "You didn't select a column to use for audited value.", False), True) ' "You didn't select a column to use for audited value."
            Exit Sub
        End If

        ' Non-numeric interval text leaves 0, which the check below rejects.
        On Error Resume Next


        Dim SamplingIntervalDbl As Double = jwCDbl(Me.txtEvalSI.Text)

        On Error GoTo 0

        If SamplingIntervalDbl <= 0 Then
            jwMsgBox(aaMsg(2271, "The sampling interval must be positive.", False), True) '"The sampling interval must be positive."
            Exit Sub
        End If

        Me.Hide()
        xlScreenRefresh(False, False, False)

        xlAddinStatus = 2

        Dim mus As New clsMUS

        ' Risk is a whole percentage from 1 to 20, set from cmbRisks.
        If Not mus.EvaluateSample(wksSchema, cmbBVCol.Text, cmbAVCol.Text,
                                        SamplingIntervalDbl, Me.Risk) Then
            xlAddinStatus = 3
            xlScreenRefresh(True, False, False)
            StatusDone()
            Me.Show()
            Exit Sub
        End If

        xlAddinStatus = 3

        oResources.SetCurrentSheet("")
        EmitScript()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs on every close, Cancel included, so the last typed intervals, tab, risk index and
    ''' sample size are saved even when nothing ran.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        xlaSaveSetting("MUS", "SamplingIndex", Me.TabControl1.SelectedIndex)
        xlaSaveSetting("MUS", "SamplingInterval", Me.txtSI.Text)
        xlaSaveSetting("MUS", "EvalSamplingInterval", Me.txtEvalSI.Text)
        xlaSaveSetting("MUS", "PPS_Risk", Me.cmbRisks.SelectedIndex)
        xlaSaveSetting("RS", "SampleSize", Me.txtNoItems.Text)
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates that the source sheet is still open before any tab's work, because every path
    ''' reads from wksSchema.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click

        ' make sure the sheet we're working with hasn't been closed
        If Not wksSchema.IsSheetOpen() Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True) ' "A required worksheet has been closed"
            Exit Sub
        End If

        ' Any other tab, which is tab 0, falls through to the random sample below.
        If Me.TabControl1.SelectedIndex = 1 Then
            DoMUS()
            Exit Sub
        ElseIf Me.TabControl1.SelectedIndex = 2 Then
            DoMUSEval()
            Exit Sub
        End If

        ' A value that fails to convert stays 0 and is caught below. RowsToSample is the inclusive
        ' count; for example, rows 2 to 101 give 100.
        On Error Resume Next
        Dim NoItems As Integer = jwCDbl(Me.txtNoItems.Text)
        Dim StartRow As Integer = jwCDbl(Me.txtLow.Text)
        Dim EndRow As Integer = jwCDbl(Me.txtHigh.Text)
        Dim RowsToSample As Integer = EndRow - StartRow + 1
        Dim Seed As Integer = jwCDbl(Me.txtSeed.Text)

        On Error GoTo 0

        ' The rules are: items from 1 to endRow, start from 2 to endRow - 1, end no later than
        ' endRow and after start, and items no more than RowsToSample. For example, with endRow
        ' 101 and rows 2 to 101, 101 items passes the first check but fails the last.
        If (NoItems <= 0) Or (NoItems > wksSchema.endRow) Then
            jwMsgBox(aaMsg(2283, "The # of sample items must be between 1 and ", False) & wksSchema.endRow, True) '"The # of sample items must be between 1 and "
            Exit Sub
        End If
        If Seed <= 0 Then
            jwMsgBox(aaMsg(2270, "The seed must be positive.", False), True) '"The seed must be positive."
            Exit Sub
        End If
        If (StartRow <= 1) Or (StartRow >= wksSchema.endRow) Then
            jwMsgBox(aaMsg(2284, "You must sample between rows 2 and ", False) & wksSchema.endRow, True) '"You must sample between rows 2 and "
            Exit Sub
        End If
        If (EndRow <= 0) Or (EndRow > wksSchema.endRow) Then
            jwMsgBox(aaMsg(2284, "You must sample between rows 2 and ", False) & wksSchema.endRow, True) '"You must sample between rows 2 and "
            Exit Sub
        End If
        If EndRow <= StartRow Then
            jwMsgBox(aaMsg(2285, "The sample end row must be greater than the start row", False), True) '"The sample end row must be greater than the start row"
            Exit Sub
        End If

        If NoItems > RowsToSample Then
            jwMsgBox(aaMsg(2286, "There are not enough rows in your sampling range to produce a sample of ", False) & NoItems & aaMsg(1810, " items", False), True) '"There are not enough rows in your sampling range to produce a sample of ", " items"
            Exit Sub
        End If

        Me.Hide()
        xlScreenRefresh(False, False, False)

        Dim bAppendOutputToSheet As Boolean = Me.chkAppendOutputToSheet.Checked

        'generate output sheet to be used whether or not append output check mark is set. If
        'a sheet is already selected ask user if sheet should be overwritten
        Dim RS_As_String As String = wksSchema.SelectSheet(aaMsg(2287, "Sample Of", False), bAppendOutputToSheet, "", False) '"Sample Of", bAppendOutputToSheet
        If RS_As_String = "" Then
            Me.Show()
            xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If

        xlAddinStatus = 2
        xlActivateSelectedSheet("", "")

        Dim SourceSheet As Excel.Worksheet = Nothing

        ' Both branches output to the active sheet. Append mode also keeps that sheet as
        ' SourceSheet.
        If bAppendOutputToSheet Then
            SourceSheet = AddinModule.ExcelApp.ActiveSheet
            Sheet = AddinModule.ExcelApp.ActiveSheet
        Else
            Sheet = AddinModule.ExcelApp.ActiveSheet
        End If

        ' writes scripting command to status sheet and emits it to VBA window or log file if in test mode
        Dim StatusText As String = THISAPP & aaMsg(2290, " Random Sample", False) & vbLf  '" Random Sample" VBLF
        StatusText = StatusText & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf '"From "
        StatusText = StatusText & aaMsg(2278, "Items ", False) & Me.txtNoItems.Text & vbLf '"Items "
        StatusText = StatusText & aaMsg(2291, "StartRow ", False) & Me.txtLow.Text & vbLf '"StartRow "
        StatusText = StatusText & aaMsg(2292, "EndRow ", False) & Me.txtHigh.Text & vbLf '"EndRow "
        StatusText = StatusText & aaMsg(2280, "Seed ", False) & Seed & vbLf '"Seed "
        ' The row count includes the header, so it is NoItems + 1.
        StatusText = StatusText & aaMsg(1796, "# Rows: ", False) & NoItems + 1 & vbLf  '"# Rows: "
        StatusText = StatusText & "//"  'always put this at end of StatusText

        ' Holds the sampled row numbers in draw order. The duplicate check scans this array.
        Dim OutputRange As Object = xlCreateRangeArray(NoItems, 0)

        'output range contains row index into sampling range
        Dim NoRowsInOutputRange As Integer = 0
        Call StatusInit(False)

        UpdateStatusPC(aaMsg(2288, "Generating Random Items", False), -1, -1, "")

        ' Calling Rnd with a negative argument before Randomize makes the same seed reproduce the
        ' same draw sequence.
        Dim r As Double = Rnd(-1)
        Call Randomize(Seed)
        Dim TempSelection As Integer
        Dim bAlreadySampled As Boolean
        Dim iIndex2 As Integer
        ' InputRange tags which rows to copy: row 1 gets the column-name tag, and each drawn row
        ' gets the indicator. SelectionRange holds each row's draw position, with 0 meaning not
        ' drawn.
        Dim InputRange As Object = xlCreateRangeArray(wksSchema.nRows, 1)

        'create input range array
        InputRange(1, 1) = xlaTagColumnName()
        Dim SelectionRange As Object = xlCreateRangeArray(wksSchema.nRows, 1)
        Dim RowNumberArray As Object = xlCreateRangeArray(wksSchema.nRows, 1)
        Dim i As Integer
        For i = 1 To wksSchema.nRows
            RowNumberArray(i, 1) = i
            SelectionRange(i, 1) = 0
        Next i

        'for each random item inserted into output array mark sampling range array
        Do While NoRowsInOutputRange < NoItems

            'select random item
            r = (EndRow - StartRow + 1) * Rnd() + StartRow
            ' Int truncates r in [StartRow, EndRow + 1), so each row from StartRow to EndRow is
            ' equally likely.
            TempSelection = Int(r)

            ' Draws repeat until NoItems distinct rows are found. This always ends, because
            ' NoItems was checked to be no more than RowsToSample.
            If TempSelection > 0 And TempSelection <= EndRow Then

                bAlreadySampled = False
                For iIndex2 = 1 To NoRowsInOutputRange + 1
                    ' A linear scan of the draws so far, so the work grows with the square of
                    ' NoItems.
                    If OutputRange(iIndex2) = TempSelection Then
                        bAlreadySampled = True
                        Exit For
                    End If
                Next iIndex2

                If Not bAlreadySampled Then
                    NoRowsInOutputRange = NoRowsInOutputRange + 1
                    OutputRange(NoRowsInOutputRange) = TempSelection
                    ' The sheet row number is used directly as the index. If row 57 is the third
                    ' draw, InputRange(57,1) is tagged and SelectionRange(57,1) becomes 3.
                    InputRange(TempSelection, 1) = xlaTagColumnIndicator()
                    SelectionRange(TempSelection, 1) = NoRowsInOutputRange
                End If
            End If
        Loop

        UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), 0, NoItems, "")

        'prepare output schema which will be column 2 (2nd column)
        Call wksSchema.Activate()
        ' SampleSequence is added to the source temporarily, so each copied row carries its draw
        ' position. It is deleted from the source right after copying.
        wksSchema.CreateColumn(aaMsg(2869, "SampleSequence", False), -1, "", SelectionRange, xlLocaleFormat("#,###"))

        wksSchema.CopyTaggedRows(Sheet, True, InputRange, True)

        wksSchema.Activate()
        wksSchema.DeleteColumn(aaMsg(2869, "SampleSequence", False))

        Sheet.Activate()

        ' An existing A1 comment is cleared only when the sheet is not being appended to. The
        ' run's status text is then attached to A1.
        If Not bAppendOutputToSheet Then xlDeleteComment(Sheet, "A1")
        xlAddComment(Sheet, "A1", StatusText, True)
        AddinModule.ExcelApp.Goto(Reference:="R1C1", Scroll:=True)

        Sheet.Range("A2").Select()
        ' Freezing at A2 keeps the header row visible while scrolling.
        AddinModule.ExcelApp.ActiveWindow.FreezePanes = True

        Dim wksSchemaSample As New clsWorksheetSchema
        Call wksSchemaSample.Init("", "", False, True, True)

        ' Sorting the output by SampleSequence puts the copied rows back in draw order.
        wksSchemaSample.SortByColumn(aaMsg(2869, "SampleSequence", False), "", "", False)

        wksSchemaSample.AddOriginalRowComment(wksSchemaSample.ColumnNumber(aaMsg(2289, "OriginalRow", False), True), wksSchema.Sheet)

        Sheet.Range("A2").Select()

        oResources.SetCurrentSheet("")
        EmitScript()

        xlAddinStatus = 3

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    ''' <summary>
    ''' Writes this form's control settings under SettingsType to the given file name.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub

    ''' <summary>
    ''' Any index outside 0 to 4, such as -1 when nothing is selected, leaves Risk unchanged.
    ''' </summary>
    Private Sub cmbRisks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRisks.SelectedIndexChanged
        Select Case cmbRisks.SelectedIndex
            Case 0
                Risk = 1
            Case 1
                Risk = 5
            Case 2
                Risk = 10
            Case 3
                Risk = 15
            Case 4
                Risk = 20
        End Select
    End Sub

    ''' <summary>
    ''' Emits a replayable script in this order: init, form load, control values, a click on Done,
    ''' finish. gMacroRecord is True only while the controls and the click are emitted.
    ''' </summary>
    Private Sub EmitScript()

        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")
        Dim cmdname As String = ""
        ScriptEmitFormControls(Me, cmdname, False)
        ScriptEmitButtonClick("Done")
        gMacroRecord = False

        ScriptEmitFinit("", False)

    End Sub

    ''' <summary>
    ''' Opens the sample size helper modally, and only if it initializes. It receives this form as
    ''' its argument.
    ''' </summary>
    Private Sub cmdCalculateRS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalculateRS.Click
        Dim f As New frmSampleSize
        If f.Initialize(Me) Then
            PositionForm(f, 0)
            f.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Passes the currently chosen sampling column to the interval helper, which opens modally if
    ''' it initializes.
    ''' </summary>
    Private Sub cmdCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalculate.Click
        Dim f As New frmSamplingInterval
        If f.Initialize(cmbColumns.Text, Me) Then
            PositionForm(f, 0)
            f.ShowDialog()
        End If
    End Sub
End Class
