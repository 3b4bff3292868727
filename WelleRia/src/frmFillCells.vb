' A dialog that fills the Excel cells currently selected. The cells can get a fixed text, number
' or date; a copy-down of the last non-empty value; blanks in place of repeated values;
' incremental numbers or dates; random numbers or dates; or random picks from up to three
' single-column lists. cmdDone_Click re-reads the selection into the shared fields r, c, nR, nC,
' Sheet and origCells before it dispatches on the selected tab. Each fill routine builds a 1-based
' nR x nC array and passes it through FillCells to apply the Replace, Prefix or Append option. It
' then writes the whole block back in one assignment and sets the number format. Initialize must
' run before use. Closing the form saves the settings and ends script emission.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports Microsoft.Office.Interop

Public Class frmFillCells

    ''' <summary>
    ''' Settings key and script section name. The same value is shared by SaveFormSettings,
    ''' LoadFormSettings, the settings menu and every ScriptEmit call, so changing it orphans
    ''' previously stored settings.
    ''' </summary>
    Private Const SettingsType = "FillCells"

    Private n As Integer
    ''' <summary>
    ''' Snapshot of the selection's values taken in cmdDone_Click, always shaped as a 1-based 2-D
    ''' array. Every fill routine reads it, and DoFillIncrementalNumbers may overwrite entries in
    ''' place with formatted text before FillCells combines them.
    ''' </summary>
    Private origCells As Object
    Private Sheet As Excel.Worksheet

    Private Const optSerialColumn As Integer = 0
    Private Const optRandomValueColumn As Integer = 1
    Private Const optRandomItemColumn As Integer = 2
    Private Const optRandomValueItemColumn As Integer = 3
    Private Const optSerialDateColumn As Integer = 4
    Private Const optRandomDateColumn As Integer = 5

    ''' <summary>
    ''' Type codes for FillFixed that select the copy-down mode (xlaBlanks) and the
    ''' blank-out-duplicates mode (xlaBlankDuplicates), instead of writing the single value v into
    ''' every cell.
    ''' </summary>
    Private Const xlaBlanks As Integer = -2
    Private Const xlaBlankDuplicates As Integer = -3

    ''' <summary>
    ''' Target range and its geometry: top-left row r, top-left column c, and the row and column
    ''' counts nR and nC. The fill routines use all of them to size their arrays and to rebuild the
    ''' same address with xlMakeRange when they write back.
    ''' </summary>
    Private Range As Excel.Range
    Private r As Integer, c As Integer, nR As Integer, nC As Integer
    Public ParentWindow As Integer

    ''' <summary>
    ''' Caches the geometry of the given range and shows it as, for example, "5R x 3C" for a 5-row,
    ''' 3-column selection. cmdDone_Click recomputes the same fields from the live selection, so
    ''' this is mainly for the label.
    ''' </summary>
    Public Sub UpdateSelectedRange(ByVal oRange As Excel.Range)
        Range = oRange
        r = Range.Row
        c = Range.Column
        nR = Range.Rows.Count
        nC = Range.Columns.Count

        lblSelection.Text = CStr(nR) & "R x " & CStr(nC) & "C"
    End Sub
    Private Initializing As Boolean = True

    ''' <summary>
    ''' Prepares the form and returns False if the common form setup fails. The tab captions set
    ''' here must match the ones cmdDone_Click compares against, because dispatch is done by caption
    ''' text. The emission calls are bracketed by gMacroRecord True/False so that only the init and
    ''' load lines are recorded at this point.
    ''' </summary>
    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me) Then Return False

        TabControl1.TabPages(0).Text = aaMsg(3165, "Fixed Values")
        TabControl1.TabPages(1).Text = aaMsg(3166, "Incremental Values")
        TabControl1.TabPages(2).Text = aaMsg(3167, "Random Values")
        TabControl1.TabPages(3).Text = aaMsg(3168, "Random Items")

        UpdateSelectedRange(ExcelApp.Selection)

        LoadFormSettings()

        AlwaysOnTop(Me)

        gMacroRecord = True
        ScriptEmitInit(SettingsType)
        ScriptEmitFormLoad(SettingsType)
        gMacroRecord = False

        Initializing = False

        Return True
    End Function
    ''' <summary>
    ''' Closing ends recording and finishes the script, then persists the control states before the
    ''' shared form disposal.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyClass.FormClosing
        gMacroRecord = False
        ScriptEmitFinit()

        SaveFormSettings()
        adFormDispose(Me)
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Unless bVBIDE is set, the user must confirm that the fill cannot be undone. The selection is
    ''' always re-read here rather than trusting the cached fields, so the fill targets whatever is
    ''' selected at the moment of the click.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDone.Click

        If Not bVBIDE Then
            If Not ConfirmCantUndo() Then Exit Sub
        End If

        Range = ExcelApp.Selection
        r = Range.Row
        c = Range.Column
        nR = Range.Rows.Count
        nC = Range.Columns.Count

        Sheet = ExcelApp.ActiveSheet

        ' Reads the whole block's values in one call. For a multi-cell block Excel returns a
        ' 1-based 2-D array indexed (row, column).
        origCells = Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).Value

        Dim cols As Integer
        Dim x As Object

        ' A single-cell range returns a bare value rather than an array, so it is wrapped in a 1x1
        ' array so that every routine can index origCells(j, i) the same way.
        If nR = 1 And nC = 1 Then ' Weird VBA  t handles single cell ranges
            x = origCells
            origCells = xlCreateRangeArray(1, 1)
            origCells(1, 1) = x
        End If

        ' Dispatch matches the localized captions assigned in Initialize; a tab whose caption
        ' matches none of them does nothing. Each routine returns False after showing its
        ' validation message, and in that case no button click is recorded.
        Select Case TabControl1.SelectedTab.Text
            Case aaMsg(3165, "Fixed Values")
                If Not DoFixed() Then Exit Sub

            Case aaMsg(3166, "Incremental Values")
                If Not DoIncremental() Then Exit Sub

            Case aaMsg(3167, "Random Values")
                If Not DoRandom() Then Exit Sub

            Case aaMsg(3168, "Random Items")
                If Not DoRandomItems() Then Exit Sub
        End Select

        ScriptEmitButtonClick("Fill")
    End Sub
    ''' <summary>
    ''' Validates the inputs for the chosen fixed-fill option, runs FillFixed and records the
    ''' controls that option uses. Returns False only when validation fails.
    ''' </summary>
    Private Function DoFixed() As Boolean
        Dim j As Integer

        DoFixed = False

        If FillFixedText.Checked Then
            If AllTrim(txtFixedText.Text) = "" Then
                jwMsgBox(aaMsg(1991, "You didn't specify a value"), True)
                Exit Function
            End If

            FillFixed(xlaFillCells.String, txtFixedText.Text)
            ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "FillFixedOption,txtFixedText,OutputOption"))

        ElseIf FillFixedNumber.Checked Then
            If AllTrim(txtFixedNumber.Text) = "" Then
                jwMsgBox(aaMsg(1991, "You didn't specify a value"), True)
                Exit Function
            End If

            ' The limit counts every character of the trimmed entry, including any sign or decimal
            ' separator; for example, "-1234567890.123" is 15 characters and is rejected.
            If Len(AllTrim(txtFixedNumber.Text)) > 14 Then
                jwMsgBox(aaMsg(3011, "Value is too large to avoid rounding."), True)
                Exit Function
            End If

            On Error Resume Next

            FillFixed(xlaFillCells.Number, jwVal(txtFixedNumber.Text))
            ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "FillFixedOption,txtFixedNumber,OutputOption"))

        ElseIf FillFixedDate.Checked Then
            ' Date fills require Replace, because Prefix and Append turn each cell into
            ' apostrophe-prefixed text, which the date number format applied afterwards would not
            ' affect.
            If Not OutputOptionReplace.Checked Then
                jwMsgBox(aaMsg(3012, "You can only use the Replace option for date cells."), True)
                Exit Function
            End If

            On Error Resume Next

            FillFixed(xlaFillCells.DateTime, dtpFixedDate.Value.ToOADate)
            ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "FillFixedOption,dtpFixedDate,OutputOption"))

        ElseIf FillFixedNonBlank.Checked Then

            On Error Resume Next

            ' For the copy-down and duplicate modes, v is ignored, so 0 is passed.
            FillFixed(xlaBlanks, 0)
            ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "FillFixedOption,OutputOption"))

        ElseIf FillFixedBlankDuplicates.Checked Then

            On Error Resume Next

            FillFixed(xlaBlankDuplicates, 0)
            ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "FillFixedOption,OutputOption"))
        End If

        DoFixed = True
    End Function

    ''' <summary>
    ''' Late-bound equality under Option Strict Off. A comparison that throws, such as one between
    ''' incompatible types, is reported as "not equal", so that cell keeps its value.
    ''' </summary>
    Private Function CellCompare(ByVal cell1 As Object, ByVal cell2 As Object) As Boolean
        CellCompare = False

        Try
            CellCompare = (cell1 = cell2)
        Catch ex As Exception
            ' continue processing past invalid type mismatch operations
        End Try
    End Function
    ''' <summary>
    ''' Builds the output array row by row according to nType, applies the output option, writes the
    ''' block and sets the format. Dates get xlaDateFormat; every other type is reset to the general
    ''' format.
    ''' </summary>
    Private Sub FillFixed(ByVal nType As Integer, ByVal v As Object)
        Dim FillingCells As Object
        Dim j As Integer, i As Integer
        Dim cols As Object, rows As Object
        Dim Omitting As Object

        ' Omitting holds, per column i, the last non-empty value seen so far in that column, for
        ' the copy-down mode.
        Omitting = xlCreateRangeArray(nC, 0)
        FillingCells = xlCreateRangeArray(nR, nC)

        StatusInit()
        UpdateStatusPC(aaMsg(2003, "Filling Cells"), 0, nR)

        For j = 1 To nR
            For i = 1 To nC

                Select Case nType
                    Case xlaBlanks
                        ' Empty cells come back from Excel as Nothing. Such a cell takes the
                        ' column's last remembered value; for example, a column of 5, empty,
                        ' empty, 7 becomes 5, 5, 5, 7.
                        If origCells(j, i) Is Nothing Then
                            FillingCells(j, i) = Omitting(i)
                        Else
                            Omitting(i) = origCells(j, i)
                            FillingCells(j, i) = Omitting(i)
                        End If

                    Case xlaBlankDuplicates
                        ' Each cell is compared with the original cell above it, not with the
                        ' output, so a column A, A, A, B becomes A, blank, blank, B. The first row
                        ' is always kept.
                        If j > 1 Then
                            If CellCompare(origCells(j, i), origCells(j - 1, i)) Then
                                ' Leave the duplicate cell blank
                            Else
                                FillingCells(j, i) = origCells(j, i)
                            End If
                        Else
                            FillingCells(j, i) = origCells(j, i)
                        End If

                    Case Else
                        FillingCells(j, i) = v
                End Select

            Next i

            ' Progress is reported only every xlaStatusFrequency(nR) rows. Cancelling stops
            ' building rows, but the write below still runs with the array as filled so far.
            If j Mod xlaStatusFrequency(nR) = 0 Then
                UpdateStatusPC(aaMsg(2003, "Filling Cells"), j, nR)
            End If

            If bStatusCancel() Then Exit For
        Next

        ' FillCells changes FillingCells in place (ByRef) when Prefix or Append is chosen, and
        ' leaves it alone for Replace.
        FillCells(origCells, FillingCells, nR, nC)

        On Error Resume Next

        ' Errors are suppressed from here on so that a failed write or format still reaches
        ' StatusDone.
        Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).Value = FillingCells

        Select Case nType
            Case xlaFillCells.DateTime
                Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).NumberFormat = xlaDateFormat

            Case Else
                Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).NumberFormatLocal = xlGeneralNumberFormat
        End Select

        StatusDone()
    End Sub
    ''' <summary>
    ''' Combines new and original values for the Prefix and Append options. With Prefix each cell
    ''' becomes new &amp; Separ &amp; original; with the other option it becomes original &amp;
    ''' Separ &amp; new. A leading apostrophe makes Excel store the result as text. For example, new
    ''' "5", original "A" and Separ "-" give "'5-A" with Prefix and "'A-5" otherwise. Only the
    ''' random-items fill passes a separator; the other fills join the parts directly.
    ''' </summary>
    Private Sub FillCells(ByVal origCells As Object, ByRef cells As Object, ByVal nR As Integer, ByVal nC As Integer, Optional ByVal Separ As String = "")
        Dim j As Integer, i As Integer

        If OutputOptionReplace.Checked Then Exit Sub

        On Error Resume Next

        For j = 1 To nR
            For i = 1 To nC
                If OutputOptionPrefix.Checked Then
                    cells(j, i) = "'" & cells(j, i) & Separ & origCells(j, i)
                Else
                    cells(j, i) = "'" & origCells(j, i) & Separ & cells(j, i)
                End If
            Next i
        Next
    End Sub
    ''' <summary>
    ''' Validates the incremental inputs and runs the number or date fill. Returns False only when a
    ''' check fails.
    ''' </summary>
    Private Function DoIncremental() As Boolean
        Dim Decs As Integer
        Dim Inc As Double, Strt As Double

        DoIncremental = False

        If FillIncrementalNumbers.Checked Then

            If AllTrim(txtIncStart.Text) = "" Then
                jwMsgBox(aaMsg(1992, "You didn't specify a start value"), True)
                Exit Function
            End If

            If AllTrim(txtIncInc.Text) = "" Then
                jwMsgBox(aaMsg(1993, "You didn't specify an increment"), True)
                Exit Function
            End If

            If AllTrim(txtIncDecs.Text) = "" Then
                jwMsgBox(aaMsg(1994, "You didn't specify any decimals"), True)
                Exit Function
            End If

            Strt = jwVal(txtIncStart.Text)
            Inc = jwVal(txtIncInc.Text)
            Decs = jwVal(txtIncDecs.Text)

            ' An increment below 1 with 0 decimals is rejected, because the "#0" display would
            ' round a step such as 0.5 into repeated or skipped whole numbers. The check also
            ' catches any negative increment when decimals are 0.
            If Inc = 0 Then
                jwMsgBox(aaMsg(1995, "Your increment may not be 0"), True)
                Exit Function
            ElseIf Decs < 0 Or Decs > 4 Then
                jwMsgBox(aaMsg(3013, "The number of decimals should be between 0 and 4"), True)
                Exit Function
            ElseIf Inc < 1 And Decs = 0 Then
                jwMsgBox(aaMsg(3014, "Your increment is less than one and requires that you specify more than zero decimal places"), True)
                Exit Function
            End If

            On Error Resume Next

            DoFillIncrementalNumbers(Strt, Inc, Decs)

            ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "FillIncrementalOption,txtIncStart,txtIncInc,txtIncDecs,OutputOption"))

        ElseIf FillIncrementalDates.Checked Then
            If Not OutputOptionReplace.Checked Then
                jwMsgBox(aaMsg(3012, "You can only use the Replace option for date cells."), True)
                Exit Function
            End If

            If AllTrim(txtIncDays.Text) = "" Then
                jwMsgBox(aaMsg(1993, "You didn't specify an increment"), True)
                Exit Function
            End If

            Inc = jwVal(txtIncDays.Text)

            If Inc = 0 Then
                jwMsgBox(aaMsg(1995, "Your increment may not be 0"), True)
                Exit Function
            End If

            On Error Resume Next

            DoFillIncrementalDates(dtpIncStart.Value, Inc)

            ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "FillIncrementalOption,dtpIncStart,txtIncDays,OutputOption"))
        End If

        DoIncremental = True

    End Function
    ''' <summary>
    ''' Fills the values in row-major order: x advances by Inc after every cell and continues from
    ''' the end of one row into the next. For example, start 1, increment 0.5, 1 decimal on a 2x2
    ''' block gives "1.0", "1.5" / "2.0", "2.5". Values are stored as formatted strings, and the
    ''' matching number format is applied afterwards.
    ''' </summary>
    Private Sub DoFillIncrementalNumbers(ByVal strt As Double, ByVal Inc As Double, ByVal Decs As Integer)
        Dim rows As Object, cols As Object
        Dim x As Double, xFmt As String
        Dim FillingCells As Object
        Dim j As Integer, i As Integer, Incre As Object
        Dim bNumeric As Boolean

        FillingCells = xlCreateRangeArray(nR, nC)

        x = strt
        xFmt = ""

        StatusInit()
        UpdateStatusPC(aaMsg(2003, "Filling Cells"), 0, nR)

        ' Only the first original cell's type decides this. When it is not a string, every
        ' original cell is reformatted to the same number of decimals, so that Prefix and Append
        ' join text that matches the new values.
        If VarType(origCells(1, 1)) = VariantType.String Then bNumeric = False Else bNumeric = True

        For j = 1 To nR
            For i = 1 To nC

                ' Decs has already been checked to be 0 to 4, so one of these cases always runs
                ' and sets xFmt for the column format applied after the write.
                Select Case Decs
                    Case 0
                        FillingCells(j, i) = Format(x, "#0")
                        If bNumeric Then origCells(j, i) = Format(origCells(j, i), "#0")
                        xFmt = "0"
                    Case 1
                        FillingCells(j, i) = Format(x, "#0.0")
                        If bNumeric Then origCells(j, i) = Format(origCells(j, i), "#0.0")
                        xFmt = "0.0"
                    Case 2
                        FillingCells(j, i) = Format(x, "#0.00")
                        If bNumeric Then origCells(j, i) = Format(origCells(j, i), "#0.00")
                        xFmt = "0.00"
                    Case 3
                        FillingCells(j, i) = Format(x, "#0.000")
                        If bNumeric Then origCells(j, i) = Format(origCells(j, i), "#0.000")
                        xFmt = "0.000"
                    Case 4
                        FillingCells(j, i) = Format(x, "#0.0000")
                        If bNumeric Then origCells(j, i) = Format(origCells(j, i), "#0.0000")
                        xFmt = "0.0000"
                End Select

                x = x + Inc
            Next i

            If j Mod xlaStatusFrequency(nR) = 0 Then
                UpdateStatusPC(aaMsg(2003, "Filling Cells"), j, nR)
            End If

            If bStatusCancel() Then Exit For
        Next

        FillCells(origCells, FillingCells, nR, nC)

        On Error Resume Next

        Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).Value = FillingCells
        Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).NumberFormat = xlLocaleFormat(xFmt)

        StatusDone()
    End Sub
    ''' <summary>
    ''' Each cell gets the previous date plus Inc days, in row-major order. Inc may be fractional or
    ''' negative, so a start of 1 Jan with Inc -7 steps back one week per cell.
    ''' </summary>
    Private Sub DoFillIncrementalDates(ByVal StrtDate As Date, ByVal Inc As Double)
        Dim rows As Object, cols As Object
        Dim x As Date
        Dim FillingCells As Object, Incre As Object
        Dim j As Integer, i As Integer

        FillingCells = xlCreateRangeArray(nR, nC)
        x = StrtDate
        StatusInit()
        UpdateStatusPC(aaMsg(2003, "Filling Cells"), 0, nR)

        For j = 1 To nR
            For i = 1 To nC
                FillingCells(j, i) = x
                x = x.AddDays(Inc)
            Next i
            If j Mod xlaStatusFrequency(nR) = 0 Then
                UpdateStatusPC(aaMsg(2003, "Filling Cells"), j, nR)
            End If

            If bStatusCancel() Then Exit For
        Next

        FillCells(origCells, FillingCells, nR, nC)

        On Error Resume Next

        Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).Value = FillingCells
        Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).NumberFormat = xlaDateFormat

        StatusDone()
    End Sub
    ''' <summary>
    ''' Validates the random-number or random-date inputs and runs the matching fill. Returns False
    ''' only when a check fails.
    ''' </summary>
    Private Function DoRandom() As Boolean
        DoRandom = False

        If FillRandomNumbers.Checked Then
            Dim Decs As Integer
            Dim Strt As Double, EndValue As Double

            If AllTrim(txtRandomStart.Text) = "" Then
                jwMsgBox(aaMsg(1992, "You didn't specify a start value"), True)
                Exit Function
            End If

            If AllTrim(txtRandomEnd.Text) = "" Then
                jwMsgBox(aaMsg(1996, "You didn't specify an end value"), True)
                Exit Function
            End If

            ' The end value must be strictly greater than the start value, so a zero-width range
            ' is rejected before Rnd is scaled by it.
            If jwVal(txtRandomEnd.Text) <= jwVal(txtRandomStart.Text) Then
                jwMsgBox(aaMsg(1997, "The start must be less than the end value"), True)
                Exit Function
            End If

            If AllTrim(txtRandomDecs.Text) = "" Then
                jwMsgBox(aaMsg(1994, "You didn't specify any decimals"), True)
                Exit Function
            End If

            If jwVal(txtRandomDecs.Text) < 0 Or jwVal(txtRandomDecs.Text) > 4 Then
                jwMsgBox(aaMsg(3013, "The number of decimals should be between 0 and 4"), True)
                Exit Function
            End If

            DoFillRandomNumbers(jwVal(txtRandomStart.Text), jwVal(txtRandomEnd.Text), jwVal(txtRandomDecs.Text))
            ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "FillRandomOption,txtRandomStart,txtRandomEnd,txtRandomDecs,OutputOption"))

        ElseIf FillRandomDates.Checked Then
            If Not OutputOptionReplace.Checked Then
                jwMsgBox(aaMsg(3012, "You can only use the Replace option for date cells."), True)
                Exit Function
            End If

            If dtpRandomStart.Value >= dtpRandomEnd.Value Then
                jwMsgBox(aaMsg(1998, "The start date must be greater than the end date"), True)
                Exit Function
            End If

            On Error Resume Next

            DoFillRandomDates(dtpRandomStart.Value, dtpRandomEnd.Value)
            ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "FillRandomOption,dtpRandomStart,dtpRandomEnd,OutputOption"))
        End If

        DoRandom = True

    End Function
    ''' <summary>
    ''' Each value is start + (end - start) * Rnd(), which lies from start up to, but not including,
    ''' end, and is then rounded by Format to the chosen decimals. For example, start 10, end 20,
    ''' Rnd 0.47 gives 14.7, which shows as "15" with 0 decimals; rounding can therefore reach the
    ''' end value itself.
    ''' </summary>
    Private Sub DoFillRandomNumbers(ByVal rStart As Double, ByVal rEnd As Double, ByVal rDecs As Integer)
        Dim rows As Object, cols As Object
        Dim xFmt As String
        Dim j As Integer, i As Integer
        Dim FillingCells As Object
        Dim x As Double, xReal As Double

        FillingCells = xlCreateRangeArray(nR, nC)

        xFmt = ""
        StatusInit()
        UpdateStatusPC(aaMsg(2003, "Filling Cells"), 0, nR)

        For j = 1 To nR
            For i = 1 To nC
                ' Rnd is not reseeded here, so the sequence continues from whatever state the
                ' shared generator is in.
                xReal = (rEnd - rStart) * Rnd() + rStart

                Select Case rDecs
                    Case 0
                        FillingCells(j, i) = Format(xReal, "#0")
                        xFmt = "0"
                    Case 1
                        FillingCells(j, i) = Format(xReal, "#0.0")
                        xFmt = "0.0"
                    Case 2
                        FillingCells(j, i) = Format(xReal, "#0.00")
                        xFmt = "0.00"
                    Case 3
                        FillingCells(j, i) = Format(xReal, "#0.000")
                        xFmt = "0.000"
                    Case 4
                        FillingCells(j, i) = Format(xReal, "#0.0000")
                        xFmt = "0.0000"
                    Case Else
                        ' oops
                End Select

            Next i
            If j Mod xlaStatusFrequency(nR) = 0 Then
                UpdateStatusPC(aaMsg(2003, "Filling Cells"), j, nR)
            End If

            If bStatusCancel() Then Exit For
        Next

        FillCells(origCells, FillingCells, nR, nC)

        On Error Resume Next

        Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).Value = FillingCells
        Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).NumberFormat = xlLocaleFormat(xFmt)

        StatusDone()
    End Sub
    ''' <summary>
    ''' Picks a random offset of up to (whole days between the dates + 1) days from the start date,
    ''' including fractions of a day, and stores it as an OLE Automation date number. For example,
    ''' from 1 Jan to 11 Jan the span is 10 days, and the offsets range from 0 up to, but not
    ''' including, 11 days.
    ''' </summary>
    Private Sub DoFillRandomDates(ByVal rStartDate As Date, ByVal rEndDate As Date)
        Dim rows As Object, cols As Object
        Dim j As Integer, i As Integer
        Dim xReal As Date, diffDate As TimeSpan, xdifference As Integer
        Dim FillingCells As Object

        FillingCells = xlCreateRangeArray(nR, nC)

        StatusInit()
        UpdateStatusPC(aaMsg(2003, "Filling Cells"), 0, nR)

        diffDate = rEndDate - rStartDate
        xdifference = diffDate.Days
        For j = 1 To nR
            For i = 1 To nC
                xReal = rStartDate.AddDays((xdifference + 1) * Rnd())
                FillingCells(j, i) = xReal.ToOADate
            Next i
            If j Mod xlaStatusFrequency(nR) = 0 Then
                UpdateStatusPC(aaMsg(2003, "Filling Cells"), j, nR)
            End If

            If bStatusCancel() Then Exit For
        Next

        FillCells(origCells, FillingCells, nR, nC)

        On Error Resume Next
        Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).Value = FillingCells
        Sheet.Range(xlMakeRange(r, c, r + nR - 1, c + nC - 1)).NumberFormat = xlaDateFormat

        StatusDone()
    End Sub
    ''' <summary>
    ''' The item ranges must be filled in order: 2 needs 1, and 3 needs 2. The highest filled box
    ''' sets how many lists FillRandomItems draws from.
    ''' </summary>
    Private Function DoRandomItems() As Boolean
        DoRandomItems = False

        If txtRandomItemRange1.Text = "" And (txtRandomItemRange2.Text <> "" Or txtRandomItemRange3.Text <> "") Then
            jwMsgBox(aaMsg(1999, "Ranges are out of order"), True)
            Exit Function
        End If

        If txtRandomItemRange2.Text = "" And txtRandomItemRange3.Text <> "" Then
            jwMsgBox(aaMsg(1999, "Ranges are out of order"), True)
            Exit Function
        End If

        If txtRandomItemRange1.Text = "" And txtRandomItemRange2.Text = "" And txtRandomItemRange3.Text = "" Then
            jwMsgBox(aaMsg(2000, "You didn't specify any ranges"), True)
            Exit Function
        End If

        On Error Resume Next

        If txtRandomItemRange3.Text <> "" Then
            FillRandomItems(3, txtRandomItemSeparator.Text)
        ElseIf txtRandomItemRange2.Text <> "" Then
            FillRandomItems(2, txtRandomItemSeparator.Text)
        Else
            FillRandomItems(1, txtRandomItemSeparator.Text)
        End If

        ScriptEmitFormControls(Me, ScriptOmitListAllExcept(Me, "txtRandomItemRange,txtRandomItemRange"))

        DoRandomItems = True
    End Function
    ''' <summary>
    ''' For every cell, draws one random entry from each of the first n lists and joins the picks
    ''' with the separator; for example, lists of colours and sizes with "-" give "Red-Large". Each
    ''' list is read from the first column of its range's value array, and Length(k) is that array's
    ''' upper row bound.
    ''' </summary>
    Private Sub FillRandomItems(ByVal n As Integer, ByVal ItemSeparator As String)
        Dim rows As Object, cols As Object
        Dim v(3) As Object
        Dim j As Integer, i As Integer, Length(3), xR As Integer, xC As Integer
        Dim FillingCells As Object
        Dim Items As Object, Item1, Item2, Item3 As Object
        Dim xReal As Double, xRange As String

        FillingCells = xlCreateRangeArray(nR, nC)

        If txtRandomItemRange1.Text <> "" Then
            Items = ExcelApp.Range(txtRandomItemRange1.Text).Value
            v(1) = Items
            Length(1) = UBound(Items)
        End If

        If txtRandomItemRange2.Text <> "" Then
            Item2 = ExcelApp.Range(txtRandomItemRange2.Text).Value
            v(2) = Item2
            Length(2) = UBound(Item2)
        End If

        If txtRandomItemRange3.Text <> "" Then
            Item3 = ExcelApp.Range(txtRandomItemRange3.Text).Value
            v(3) = Item3
            Length(3) = UBound(Item3)
        End If

        xRange = xlMakeRange(r, c, r + nR - 1, c + nC - 1)

        StatusInit()
        UpdateStatusPC(aaMsg(2003, "Filling Cells"), 0, nR)

        ' Any failure while picking, such as an index outside a list, jumps to NotGood, which
        ' closes the status display and reports the target range, the last random number and the
        ' error text.
        On Error GoTo NotGood

        For j = 1 To nR
            For i = 1 To nC
                For xC = 1 To n
                    Dim sPass As Integer = 1
                    ' With sPass = 1, this gives 1 + Length * Rnd(), and Int maps it onto row 1
                    ' through Length. For example, with 5 items, Rnd 0.99 gives 5.95, so row 5 is
                    ' chosen.
                    xReal = (Length(xC) - sPass + 1) * Rnd() + sPass

                    If xC = 1 Then
                        FillingCells(j, i) = v(xC)(Int(xReal), 1)
                    Else
                        FillingCells(j, i) = FillingCells(j, i) & txtRandomItemSeparator.Text & v(xC)(Int(xReal), 1)
                    End If
                Next xC
            Next i
            If j Mod xlaStatusFrequency(nR) = 0 Then
                UpdateStatusPC(aaMsg(2003, "Filling Cells"), j, nR)
            End If

            If bStatusCancel() Then Exit For
        Next

        ' Here the item separator is also placed between the random item text and the original
        ' value for Prefix and Append.
        FillCells(origCells, FillingCells, nR, nC, txtRandomItemSeparator.Text)

        On Error Resume Next

        Sheet.Range(xRange).Value = FillingCells
        Sheet.Range(xRange).NumberFormatLocal = xlGeneralNumberFormat

        StatusDone()
        Exit Sub
' Reached only through the error handler; the block has not been written at this point.
NotGood:
        StatusDone()
        jwMsgBox(aaMsg(3376, "Fill Random Items Range: ") & xRange & " Random #: " & xReal & " " & Err.Description, True)
    End Sub
    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    ''' <summary>
    ''' Writes this form's current settings into the given script file under the FillCells section.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil)
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub
    ''' <summary>
    ''' Each key here must match a key read in LoadFormSettings. Dates and check states are stored
    ''' as values, and the text boxes as their raw strings.
    ''' </summary>
    Private Sub SaveFormSettings()
        xlaSaveSetting(SettingsType, "TabPage", TabControl1.SelectedIndex)
        xlaSaveSetting(SettingsType, "OutputOptionReplace", OutputOptionReplace.Checked)
        xlaSaveSetting(SettingsType, "OutputOptionPrefix", OutputOptionPrefix.Checked)
        xlaSaveSetting(SettingsType, "OutputOptionAppend", OutputOptionAppend.Checked)

        xlaSaveSetting(SettingsType, "FillFixedText", FillFixedText.Checked)
        xlaSaveSetting(SettingsType, "FillFixedNumber", FillFixedNumber.Checked)
        xlaSaveSetting(SettingsType, "FillFixedDate", FillFixedDate.Checked)
        xlaSaveSetting(SettingsType, "FillFixedNonBlank", FillFixedNonBlank.Checked)
        xlaSaveSetting(SettingsType, "FillFixedBlankDuplicates", FillFixedBlankDuplicates.Checked)

        xlaSaveSetting(SettingsType, "txtFixedText", txtFixedText.Text)
        xlaSaveSetting(SettingsType, "txtFixedNumber", txtFixedNumber.Text)
        xlaSaveSetting(SettingsType, "dtpFixedDate", dtpFixedDate.Value)

        xlaSaveSetting(SettingsType, "FillIncrementalNumbers", FillIncrementalNumbers.Checked)
        xlaSaveSetting(SettingsType, "FillIncrementalDates", FillIncrementalDates.Checked)
        xlaSaveSetting(SettingsType, "txtIncStart", txtIncStart.Text)
        xlaSaveSetting(SettingsType, "txtIncInc", txtIncInc.Text)
        xlaSaveSetting(SettingsType, "txtIncDecs", txtIncDecs.Text)
        xlaSaveSetting(SettingsType, "dtpIncStart", dtpIncStart.Value)
        xlaSaveSetting(SettingsType, "txtIncDays", txtIncDays.Text)

        xlaSaveSetting(SettingsType, "FillRandomNumbers", FillRandomNumbers.Checked)
        xlaSaveSetting(SettingsType, "FillRandomDates", FillRandomDates.Checked)
        xlaSaveSetting(SettingsType, "txtRandomStart", txtRandomStart.Text)
        xlaSaveSetting(SettingsType, "txtRandomEnd", txtRandomEnd.Text)
        xlaSaveSetting(SettingsType, "txtRandomDecs", txtRandomDecs.Text)
        xlaSaveSetting(SettingsType, "dtpRandomStart", dtpRandomStart.Value)
        xlaSaveSetting(SettingsType, "dtpRandomEnd", dtpRandomEnd.Value)

        xlaSaveSetting(SettingsType, "txtRandomItemRange1", txtRandomItemRange1.Text)
        xlaSaveSetting(SettingsType, "txtRandomItemRange2", txtRandomItemRange2.Text)
        xlaSaveSetting(SettingsType, "txtRandomItemRange3", txtRandomItemRange3.Text)
    End Sub
    ''' <summary>
    ''' The defaults apply when a key has never been saved: Replace, fixed text, incremental numbers
    ''' and random numbers are checked, the text boxes are empty, and the dates are now. Setting the
    ''' Checked properties raises the CheckedChanged handler, which updates the enabled inputs as
    ''' the settings load.
    ''' </summary>
    Private Sub LoadFormSettings()
        TabControl1.SelectedIndex = xlaGetSetting(SettingsType, "TabPage", 0)

        OutputOptionReplace.Checked = xlaGetSetting(SettingsType, "OutputOptionReplace", True)
        OutputOptionPrefix.Checked = xlaGetSetting(SettingsType, "OutputOptionPrefix", False)
        OutputOptionAppend.Checked = xlaGetSetting(SettingsType, "OutputOptionAppend", False)

        FillFixedText.Checked = xlaGetSetting(SettingsType, "FillFixedText", True)
        FillFixedNumber.Checked = xlaGetSetting(SettingsType, "FillFixedNumber", False)
        FillFixedDate.Checked = xlaGetSetting(SettingsType, "FillFixedDate", False)
        FillFixedNonBlank.Checked = xlaGetSetting(SettingsType, "FillFixedNonBlank", False)
        FillFixedBlankDuplicates.Checked = xlaGetSetting(SettingsType, "FillFixedBlankDuplicates", False)

        txtFixedText.Text = xlaGetSetting(SettingsType, "txtFixedText", "")
        txtFixedNumber.Text = xlaGetSetting(SettingsType, "txtFixedNumber", "")
        dtpFixedDate.Value = xlaGetSetting(SettingsType, "dtpFixedDate", Now)

        FillIncrementalNumbers.Checked = xlaGetSetting(SettingsType, "FillIncrementalNumbers", True)
        FillIncrementalDates.Checked = xlaGetSetting(SettingsType, "FillIncrementalDates", False)
        txtIncStart.Text = xlaGetSetting(SettingsType, "txtIncStart", "")
        txtIncInc.Text = xlaGetSetting(SettingsType, "txtIncInc", "")
        txtIncDecs.Text = xlaGetSetting(SettingsType, "txtIncDecs", "")
        dtpIncStart.Value = xlaGetSetting(SettingsType, "dtpIncStart", Now)
        txtIncDays.Text = xlaGetSetting(SettingsType, "txtIncDays", "")

        FillRandomNumbers.Checked = xlaGetSetting(SettingsType, "FillRandomNumbers", True)
        FillRandomDates.Checked = xlaGetSetting(SettingsType, "FillRandomDates", False)
        txtRandomStart.Text = xlaGetSetting(SettingsType, "txtRandomStart", "")
        txtRandomEnd.Text = xlaGetSetting(SettingsType, "txtRandomEnd", "")
        txtRandomDecs.Text = xlaGetSetting(SettingsType, "txtRandomDecs", "")
        dtpRandomStart.Value = xlaGetSetting(SettingsType, "dtpRandomStart", Now)
        dtpRandomEnd.Value = xlaGetSetting(SettingsType, "dtpRandomEnd", Now)

        txtRandomItemRange1.Text = xlaGetSetting(SettingsType, "txtRandomItemRange1", "")
        txtRandomItemRange2.Text = xlaGetSetting(SettingsType, "txtRandomItemRange2", "")
        txtRandomItemRange3.Text = xlaGetSetting(SettingsType, "txtRandomItemRange3", "")
    End Sub

    ''' <summary>
    ''' Lets the user pick a column range and stores it as an external reference of the form
    ''' '[Book]Sheet'!$A$1:$A$10. This lets ExcelApp.Range resolve it later even if another workbook
    ''' is active. If no range comes back, the property accesses fail under Resume Next and the box
    ''' keeps its previous text.
    ''' </summary>
    Private Sub cmdRandomRange1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRandomRange1.Click
        Dim ColRange As Excel.Range
        Dim wbName As String

        On Error Resume Next

        ColRange = xlGetUserColumnRange(1, 1, aaMsg(2001, "Select Column Range"), aaMsg(2002, "Select Column"), 0, False, ExcelApp.ActiveSheet, txtRandomItemRange1.Text)
        wbName = ColRange.Worksheet.Parent.name
        txtRandomItemRange1.Text = "'[" & wbName & "]" & ColRange.Worksheet.Name & "'!" & ColRange.Address(, , Excel.XlReferenceStyle.xlA1)
        txtRandomItemRange1.Select()
        Me.Select()
    End Sub

    ''' <summary>
    ''' Same as the first picker, for the second item list.
    ''' </summary>
    Private Sub cmdRandomRange2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRandomRange2.Click
        Dim ColRange As Excel.Range
        Dim wbName As String

        On Error Resume Next

        ColRange = xlGetUserColumnRange(1, 1, aaMsg(2001, "Select Column Range"), aaMsg(2002, "Select Column"), 0, False, ExcelApp.ActiveSheet, txtRandomItemRange2.Text)
        wbName = ColRange.Worksheet.Parent.name
        txtRandomItemRange2.Text = "'[" & wbName & "]" & ColRange.Worksheet.Name & "'!" & ColRange.Address(, , Excel.XlReferenceStyle.xlA1)
        txtRandomItemRange2.Select()
        Me.Select()
    End Sub
    ''' <summary>
    ''' Same as the first picker, for the third item list.
    ''' </summary>
    Private Sub cmdRandomRange3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRandomRange3.Click
        Dim ColRange As Excel.Range
        Dim wbName As String

        On Error Resume Next

        ColRange = xlGetUserColumnRange(1, 1, aaMsg(2001, "Select Column Range"), aaMsg(2002, "Select Column"), 0, False, ExcelApp.ActiveSheet, txtRandomItemRange3.Text)
        wbName = ColRange.Worksheet.Parent.name
        txtRandomItemRange3.Text = "'[" & wbName & "]" & ColRange.Worksheet.Name & "'!" & ColRange.Address(, , Excel.XlReferenceStyle.xlA1)
        txtRandomItemRange3.Select()
        Me.Select()
    End Sub
    ''' <summary>
    ''' Enables only the inputs used by the checked option on each tab and focuses the first of
    ''' them. Errors are ignored because Select can fail on a control that is not visible. The
    ''' copy-down and duplicate options match no branch, so the fixed-value inputs keep their
    ''' previous state.
    ''' </summary>
    Private Sub EnableButtons()
        On Error Resume Next
        If FillFixedText.Checked Then
            txtFixedText.Enabled = True
            txtFixedText.Select()
            txtFixedNumber.Enabled = False
            dtpFixedDate.Enabled = False
        ElseIf FillFixedNumber.Checked Then
            txtFixedText.Enabled = False
            txtFixedNumber.Enabled = True
            txtFixedNumber.Select()
            dtpFixedDate.Enabled = False
        ElseIf FillFixedDate.Checked Then
            txtFixedText.Enabled = False
            txtFixedNumber.Enabled = False
            dtpFixedDate.Enabled = True
            dtpFixedDate.Select()
        End If

        If FillIncrementalNumbers.Checked Then
            txtIncStart.Enabled = True
            txtIncStart.Select()
            txtIncInc.Enabled = True
            txtIncDecs.Enabled = True
            dtpIncStart.Enabled = False
            txtIncDays.Enabled = False
        ElseIf FillIncrementalDates.Checked Then
            txtIncStart.Enabled = False
            txtIncInc.Enabled = False
            txtIncDecs.Enabled = False
            dtpIncStart.Enabled = True
            dtpIncStart.Select()
            txtIncDays.Enabled = True
        End If

        If FillRandomNumbers.Checked Then
            txtRandomStart.Enabled = True
            txtRandomEnd.Enabled = True
            txtRandomDecs.Enabled = True
            dtpRandomStart.Enabled = False
            dtpRandomEnd.Enabled = False
            txtRandomStart.Select()
        ElseIf FillRandomDates.Checked Then
            txtRandomStart.Enabled = False
            txtRandomEnd.Enabled = False
            txtRandomDecs.Enabled = False
            dtpRandomStart.Enabled = True
            dtpRandomEnd.Enabled = True
            dtpRandomStart.Select()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves every option button on the fixed, incremental and random tabs, so any
    ''' change in option refreshes all three groups of inputs.
    ''' </summary>
    Private Sub FillFixedText_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FillFixedText.CheckedChanged, FillFixedNumber.CheckedChanged, _
    FillFixedDate.CheckedChanged, FillFixedNonBlank.CheckedChanged, FillFixedBlankDuplicates.CheckedChanged, FillRandomNumbers.CheckedChanged, _
    FillRandomDates.CheckedChanged, FillIncrementalNumbers.CheckedChanged, FillIncrementalDates.CheckedChanged
        EnableButtons()

    End Sub
End Class
