' Rewrites the current Excel selection in place: formulas become values, values become dates,
' numbers or apostrophe-prefixed text, and text can be trimmed, re-cased or stripped of unwanted
' characters, or the range stripped of hyperlinks. Most commands run the same sequence:
' ConfirmCantUndo, a clsWksFilterSave created before the sheet is touched, the selection's Value
' read into one Object array, a row-by-column walk that rewrites only cells of the expected type,
' one write of the array back, a number format, then RestoreFilters and StatusDone. Once the
' clsWksFilterSave exists, every return path calls RestoreFilters. Every command Sub runs under On
' Error Resume Next and tests Err.Number itself. A single-cell selection yields a scalar instead
' of an array, so indexing it fails and each loop falls back to treating v as the one value; the
' public Functions do the per-string work.
Option Explicit On
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports xl = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.Type

Module ExcelCellConversion
    ''' <summary>
    ''' Assigning the range's Value to itself replaces each formula with its current result in one
    ''' Excel call, with no per-cell loop or status updates.
    ''' </summary>
    Public Sub xlFormulasToValues()
        '------------------------------------------------------------------
        'converts the formulas in a cell range to values
        '------------------------------------------------------------------


        If Not ConfirmCantUndo() Then Return
        'updates worksheet without filtering
        Dim ws As New clsWksFilterSave

        'get selected range
        Dim rSelected As Excel.Range
        rSelected = ExcelApp.Selection

        ' From here on, errors from Excel calls do not throw; a failed self-assignment is reported
        ' with the range address, and the filters are restored before the early return, so no
        ' format change is applied.
        On Error Resume Next
        'copy formulas to variable
        rSelected.Value = rSelected.Value
        If Err.Number Then
            jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & rSelected.Address & vbLf & vbLf & Err.Description, True)
            ws.RestoreFilters()
            Return
        End If

        ' The general format is applied only after a successful conversion, so cells formatted as
        ' text do not keep showing their results as text.
        rSelected.NumberFormatLocal = xlGeneralNumberFormat
        ws.RestoreFilters()
    End Sub

    ''' <summary>
    ''' String cells go through jwToDate and are replaced only when the result differs from
    ''' jwToDateDefault, Double cells are read as OLE Automation serial dates, Date cells lose their
    ''' time of day, and all other types are written back unchanged.
    ''' </summary>
    Public Sub xlValuesToDate()
        '------------------------------------------------------------------
        'converts the values in a cell range to dates
        '------------------------------------------------------------------
        Dim v As Object
        Dim rSelected As Excel.Range
        Dim nCols As Integer
        Dim nRows As Integer

        If Not ConfirmCantUndo() Then Return
        'updates worksheet without filtering
        Dim ws As New clsWksFilterSave

        'get selected range
        rSelected = ExcelApp.Selection

        On Error Resume Next
        'copy formulas to variable
        v = rSelected.Value
        If Err.Number Then
            jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & rSelected.Address & vbLf & vbLf & Err.Description, True)
            ws.RestoreFilters()
            Return
        End If

        '  get row and col count
        nRows = rSelected.Rows.Count
        ' The loop is capped at the used range's last row and column so a whole-column selection
        ' is not walked to the last row of the sheet; cells past the cap are written back
        ' unchanged.
        If nRows > ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row Then nRows = ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row

        nCols = rSelected.Columns.Count
        ' Worked example: if the used range starts in column 2 and spans 4 columns, its last
        ' column is 5; for a selection starting at column 3 the cap is 2 + 4 - 3 = 3, so columns
        ' 3, 4 and 5 are walked.
        If nCols > ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column Then nCols = ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column

        Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
        Err.Clear()
        For row As Integer = 1 To nRows
            For col As Integer = 1 To nCols
                Err.Clear()
                ' With one cell selected, v is a scalar, so this indexing fails; x then takes v
                ' itself, and each indexed write below fails the same way, which is why every case
                ' falls back to assigning v directly.
                Dim x = v(row, col)
                If Err.Number Then
                    x = v
                    Err.Clear()
                End If
                Select Case VB.TypeName(x)
                    Case "String"                           'Field is a string
                        Dim dteValue As Date
                        dteValue = jwToDate(x)
                        ' Text that jwToDate returns as jwToDateDefault is left as the original
                        ' string rather than being written as that default date.
                        If dteValue <> jwToDateDefault Then
                            v(row, col) = dteValue
                            If Err.Number Then
                                v = dteValue
                            End If
                        End If
                    Case "Double"                           'Field is a double
                        ' The whole part of the Double counts days and the fraction gives the time
                        ' of day, so a cell holding a serial number becomes the matching Date.
                        v(row, col) = Date.FromOADate(x)
                        If Err.Number Then
                            v = Date.FromOADate(x)
                        End If
                    Case "Date"                             'Field is a date
                        Dim dateVal As Date
                        dateVal = x
                        ' Keeping only .Date sets the time to midnight, so a date-time cell shows
                        ' just its day under the date format applied below.
                        v(row, col) = dateVal.Date
                        If Err.Number Then
                            v = dateVal.Date
                        End If
                End Select
            Next
            '******************************************************************
            'Check to see if the user has selected Cancel to stop conversion
            If row Mod xlaStatusFrequency(CInt(wksSchema.endRow)) = 0 Then Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
            ' Cancelling exits the row loop, but the array is still written back below, so rows
            ' already converted keep their new values and later rows keep their old ones.
            If bStatusCancel() Then Exit For
            '******************************************************************
        Next
        'stick data into the new area
        rSelected.Value = v
        ' The date format is applied to the whole selection, including cells past the used-range
        ' cap and cells that could not be converted.
        rSelected.NumberFormat = xlaDateFormat
        v = Nothing
        ws.RestoreFilters()
        Call StatusDone()
    End Sub

    ''' <summary>
    ''' Text cells are parsed with Date.ParseExact against patterns built from gSelectedDateType and
    ''' the current culture's date separator. Cells that fail to parse keep their text, and Double
    ''' or Date cells are skipped. A selection that starts right of the used range's last column
    ''' takes the TextToColumns branch instead.
    ''' </summary>
    Public Sub xlTextValuesToDate()
        '------------------------------------------------------------------
        'converts the text values in a cell range to dates
        '------------------------------------------------------------------
        Dim aFieldInfo() As Object
        Dim strToDate As String
        Dim rngCell As String
        Dim v As Object
        Dim rSelected As Excel.Range
        Dim nCols As Integer
        Dim nRows As Integer

        '  get row and col count
        rSelected = ExcelApp.Selection

        nRows = rSelected.Rows.Count
        If nRows > ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row Then nRows = ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row

        nCols = rSelected.Columns.Count
        If nCols > ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column Then nCols = ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column

        '  copy to data into the cell array
        v = xlCreateRangeArray(2, 0)
        ' v is used here only as a small holder for the chosen type before it is reloaded with
        ' cell data further down.
        v(1) = 1                             'ignore this column
        v(2) = 4
        v(2) = xlGetDateType(aaMsg(2604, "Select date format", False))
        ' A return of -1 from xlGetDateType ends the command before the undo prompt and before any
        ' clsWksFilterSave exists, so no filters need restoring.
        If v(2) = -1 Then Return

        ' Unlike the other commands, the undo confirmation comes after the date-type choice, so
        ' the user can abandon at the format prompt without being asked first.
        If Not ConfirmCantUndo() Then Return
        'updates worksheet without filtering
        Dim ws As New clsWksFilterSave

        '  fill the FieldInfo array
        ReDim aFieldInfo(0 To 1)
        aFieldInfo(0) = 1                                    '1 is xlGeneralFormat
        ' The date type from the prompt is the second element of the pair handed to TextToColumns
        ' as FieldInfo.
        aFieldInfo(1) = v(2)

        'update status
        Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")

        On Error Resume Next
        'get address of selection
        rngCell = xlMakeCellRange(rSelected.Row, rSelected.Column)
        ' nCols comes from the used-range cap and is 0 or negative when the selection starts right
        ' of the last used column. Example: used range in columns 1 to 3 and a selection starting
        ' at column 5 gives 1 + 3 - 5 = -1, so the TextToColumns branch runs.
        If nCols > 0 Then           'perform the conversions
            v = rSelected.Value
            ' nCells sets how often the status bar is refreshed in this loop, where the other
            ' commands use the schema's end row.
            Dim nCells = nRows * nCols
            If Err.Number Then
                jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & rSelected.Address & vbLf & vbLf & Err.Description, True)
                ws.RestoreFilters()
                Return
            End If

            Err.Clear()
            Dim aFormats() As String                'convert it using date time parsing in dotnet
            ReDim aFormats(1)
            Dim dt As System.Globalization.DateTimeFormatInfo
            ' Only the date separator is taken from the current culture; the order of day, month
            ' and year comes solely from gSelectedDateType.
            dt = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            Dim dSep As String
            dSep = dt.DateSeparator
            ' Each case fixes one field order as two patterns, digits run together and digits
            ' split by the culture separator; any value outside 3 to 8 falls back to month, day,
            ' year.
            Select Case gSelectedDateType
                Case 3
                    aFormats(0) = "Mdy"
                    aFormats(1) = "M" & dSep & "d" & dSep & "y"
                Case 4
                    aFormats(0) = "dMy"
                    aFormats(1) = "d" & dSep & "M" & dSep & "y"
                Case 5
                    aFormats(0) = "yMd"
                    aFormats(1) = "y" & dSep & "M" & dSep & "d"
                Case 6
                    aFormats(0) = "Myd"
                    aFormats(1) = "M" & dSep & "y" & dSep & "d"
                Case 7
                    aFormats(0) = "dyM"
                    aFormats(1) = "d" & dSep & "y" & dSep & "M"
                Case 8
                    aFormats(0) = "ydM"
                    aFormats(1) = "y" & dSep & "d" & dSep & "M"
                Case Else
                    aFormats(0) = "Mdy"
                    aFormats(1) = "M" & dSep & "d" & dSep & "y"
            End Select
            ' ReDim Preserve keeps the two patterns and adds four-digit-year copies. Example for
            ' case 5: "yMd" and "y/M/d" (with "/" as separator) gain "yyyyMd" and "yyyy/M/d", so
            ' both short and full years are accepted.
            ReDim Preserve aFormats(3)
            aFormats(2) = aFormats(0).Replace("y", "yyyy")
            aFormats(3) = aFormats(1).Replace("y", "yyyy")

            For row As Integer = 1 To nRows
                For col As Integer = 1 To nCols
                    Dim v2 = v(row, col)
                    If Err.Number Then
                        v2 = v
                        Err.Clear()
                    End If
                    Select Case VB.TypeName(v2)
                        Case "String"                           'Field is a string
                            Dim dteValue As Date
                            ' ParseExact with a Nothing provider uses the current culture. A
                            ' string that matches none of the four patterns raises an error that
                            ' is caught here, so the cell keeps its text.
                            dteValue = Date.ParseExact(v2, aFormats, Nothing, Globalization.DateTimeStyles.None)
                            If Err.Number Then
                                strToDate = Err.Description
                                Err.Clear()
                            Else
                                v(row, col) = dteValue
                            End If
                        ' Numeric and date cells match a Case so they are passed over without any
                        ' parse attempt.
                        Case "Double"                           'Field is a double
                        Case "Date"                             'Field is a date
                    End Select

                Next
                '******************************************************************
                'Check to see if the user has selected Cancel to stop conversion
                If row Mod xlaStatusFrequency(nCells) = 0 Then Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
                If bStatusCancel() Then Exit For
                '******************************************************************
            Next
            'stuff new values back into the worksheet
            rSelected.Value = v
        Else                        'do columns
            '  do text to column using the field info array
            ExcelApp.Selection.TextToColumns(Destination:=ExcelApp.Range(rngCell), DataType:=XlTextParsingType.xlDelimited, FieldInfo:=aFieldInfo)       '1 is general return the values to a date
        End If
        ' The date format is set in both branches, including on cells whose text failed to parse.
        rSelected.NumberFormat = xlaDateFormat
        ws.RestoreFilters()
        Call StatusDone()
    End Sub

    ''' <summary>
    ''' Each cell in the capped area is forced to Double. Text that cannot be read and blank cells
    ''' keep their value, and the general format is applied at the end.
    ''' </summary>
    Public Sub xlValuesToNumbers()
        '------------------------------------------------------------------
        'converts the values in a cell range to numbers
        '------------------------------------------------------------------

        If Not ConfirmCantUndo() Then Return
        Dim v As Object
        Dim d As Double
        Dim ws As New clsWksFilterSave
        Dim nRows As Integer
        Dim nCols As Integer
        Dim rSelected As Excel.Range

        On Error Resume Next

        'get range
        rSelected = ExcelApp.Selection

        'get data
        v = rSelected.Value
        If Err.Number Then
            jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & rSelected.Address & vbLf & vbLf & Err.Description, True)
            ws.RestoreFilters()
            Return
        End If

        '  get col and row count
        nRows = rSelected.Rows.Count

        nRows = rSelected.Rows.Count
        If nRows > ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row Then nRows = ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row

        nCols = rSelected.Columns.Count
        If nCols > ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column Then nCols = ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column

        Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
        'convert data in cell array
        On Error Resume Next
        Err.Clear()

        For row As Integer = 1 To nRows
            For col As Integer = 1 To nCols
                ' Assigning to a Double forces the conversion; text that cannot be read raises an
                ' error and the cell keeps its value. An empty cell reads as Nothing, which
                ' converts to 0, so blank cells are left as they are.
                d = v(row, col)
                If Err.Number = 0 Then
                    If v(row, col) IsNot Nothing Then v(row, col) = d
                Else
                    ' With one cell selected, the indexing error above lands here rather than
                    ' signalling unreadable text, so the scalar itself is converted, again only
                    ' when it converts and is not Nothing.
                    If nRows = 1 And nCols = 1 Then
                        Err.Clear()
                        d = v
                        If Err.Number = 0 AndAlso v IsNot Nothing Then v = d
                    End If
                    ' For multi-cell selections the error from an unreadable cell is cleared here,
                    ' so the next cell's test starts clean.
                    Err.Clear()
                End If
            Next
            '******************************************************************
            'Check to see if the user has selected Cancel to stop conversion
            If row Mod xlaStatusFrequency(CInt(wksSchema.endRow)) = 0 Then Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
            If bStatusCancel() Then Exit For
            '******************************************************************
        Next

        'stick data into the new area
        rSelected.Value = v
        rSelected.NumberFormatLocal = xlGeneralNumberFormat
        v = Nothing
        ws.RestoreFilters()
        Call StatusDone()
    End Sub

    ''' <summary>
    ''' Each value becomes a string prefixed with an apostrophe so Excel stores it as text. When
    ''' lzLen is above 0, the value is also left-trimmed and padded with leading zeros to lzLen
    ''' characters.
    ''' </summary>
    Public Sub xlValuesToText(Optional ByVal lzLen As Integer = 0)
        '------------------------------------------------------------------
        'converts the values in a cell range to text
        '------------------------------------------------------------------

        If Not ConfirmCantUndo() Then Return
        Dim v As Object, nCols As Integer, nRows As Integer, cLen As Integer, dif As Integer
        Dim ws As New clsWksFilterSave

        Dim rSelected As Excel.Range
        Dim str As String

        'change the numbers to strings
        rSelected = ExcelApp.Selection

        On Error Resume Next
        v = rSelected.Value
        If Err.Number Then
            jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & rSelected.Address & vbLf & vbLf & Err.Description, True)
            ws.RestoreFilters()
            Return
        End If
        '  get col and row count
        nRows = rSelected.Rows.Count
        If nRows > ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row Then nRows = ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row

        nCols = rSelected.Columns.Count
        If nCols > ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column Then nCols = ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column

        'update status bar
        Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
        Err.Clear()
        For row As Integer = 1 To nRows
            For col As Integer = 1 To nCols
                ' An empty cell reads as Nothing, which concatenates as an empty string, so it is
                ' written back as the lone apostrophe.
                Dim d = v(row, col)
                If Err.Number = 0 Then
                    If lzLen = 0 Then
                        v(row, col) = "'" & d
                    Else
                        str = LTrim(d)                                  'ltrim and pad with zeros
                        cLen = Len(str)
                        ' Example: lzLen 6 and value 123 give str "123", dif 3 and "'000123". A
                        ' value already longer than lzLen gets dif clamped to 0 and is never
                        ' truncated.
                        dif = lzLen - cLen
                        If dif < 0 Then dif = 0
                        ' The zero source holds 16 characters, so padding never exceeds 16 zeros:
                        ' lzLen 20 with "5" asks for 19 but yields 16 zeros before the 5.
                        v(row, col) = "'" & Mid("0000000000000000", 1, dif) & str
                    End If
                Else
                    ' A single selected cell arrives as a scalar, so the padding rule is applied
                    ' to v itself instead of an array element.
                    If nRows = 1 And nCols = 1 Then                         'one cell selected
                        d = v
                        v = "'" & d
                        If lzLen = 0 Then
                            v = "'" & d
                        Else
                            str = LTrim(d)                                  'ltrim and pad with zeros
                            cLen = Len(str)
                            dif = lzLen - cLen
                            If dif < 0 Then dif = 0
                            v = "'" & Mid("0000000000000000", 1, dif) & str
                        End If
                    End If
                    Err.Clear()
                End If

            Next
            '******************************************************************
            'Check to see if the user has selected Cancel to stop conversion
            If row Mod xlaStatusFrequency(CInt(wksSchema.endRow)) = 0 Then Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
            If bStatusCancel() Then Exit For
            '******************************************************************
        Next

        rSelected.Value = v
        rSelected.NumberFormatLocal = xlGeneralNumberFormat
        v = Nothing
        ws.RestoreFilters()
        Call StatusDone()
    End Sub

    ''' <summary>
    ''' String cells are passed through AdjustTrim with nType and other types are left alone. Unlike
    ''' most commands here, the loop runs over the full selection size rather than the used-range
    ''' cap.
    ''' </summary>
    Public Sub xlValuesToTrim(ByVal nType As Integer)
        '------------------------------------------------------------------
        'removes all leading or trailing spaces from a cell range
        '------------------------------------------------------------------

        If Not ConfirmCantUndo() Then Return
        Dim v As Object
        Dim ws As New clsWksFilterSave
        Dim cell As Object
        Dim rSelected As Excel.Range

        'trim the data
        rSelected = ExcelApp.Selection
        On Error Resume Next
        v = rSelected.Value
        If Err.Number Then
            jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & rSelected.Address & vbLf & vbLf & Err.Description, True)
            ws.RestoreFilters()
            Return
        End If

        Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
        'trim data in cell array
        Err.Clear()

        ' The bounds are read from rSelected on each pass, so with one cell selected the loop runs
        ' once and the scalar fallback below handles it.
        For row As Integer = 1 To rSelected.Rows.Count
            For col As Integer = 1 To rSelected.Columns.Count
                cell = v(row, col)
                If Err.Number = 0 Then
                    If VB.TypeName(cell) = "String" Then

                        v(row, col) = AdjustTrim(cell, nType)
                    End If
                Else
                    cell = v
                    If VB.TypeName(cell) = "String" Then
                        v = AdjustTrim(cell, nType)
                    End If
                    Err.Clear()
                End If
            Next
            '******************************************************************
            'Check to see if the user has selected Cancel to stop conversion
            If row Mod xlaStatusFrequency(CInt(wksSchema.endRow)) = 0 Then Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
            If bStatusCancel() Then Exit For
            '******************************************************************
        Next

        rSelected.Value = v
        rSelected.NumberFormatLocal = xlGeneralNumberFormat
        v = Nothing
        ws.RestoreFilters()
        Call StatusDone()
    End Sub

    ''' <summary>
    ''' nType selects 0 left trim, 1 right trim, 2 both ends, 3 remove every space, 4 collapse runs
    ''' of spaces. Any other value returns txt unchanged, without even the non-breaking-space
    ''' replacement.
    ''' </summary>
    Public Function AdjustTrim(ByVal txt As String, ByVal nType As Integer) As String
        Dim txt2 As String
        AdjustTrim = txt
        txt2 = txt
        ' The non-breaking-space swap happens only when LanguageCode is "EN"; in other languages
        ' character 160 is neither trimmed nor collapsed.
        If LanguageCode = "EN" Then txt2 = Replace(txt2, Chr(160), " ")           '  in english convert non-breaking spaces to spaces

        Select Case nType
            Case 0
                AdjustTrim = LTrim(txt2)                                'do left trim
            Case 1
                AdjustTrim = RTrim(txt2)                                'do right trim
            Case 2
                ' LTrim after Trim changes nothing, so this trims both ends.
                AdjustTrim = LTrim(Trim(txt2))                          'reverse
            Case 3
                ' Only the plain space is removed; tabs and other whitespace stay.
                AdjustTrim = Replace(txt2, " ", "")                     'all spaces
            Case 4
                ' Each pass halves runs of spaces: four spaces become two, then one, and the loop
                ' stops when no double space is left. Leading and trailing runs are collapsed to
                ' one space, not removed.
                Do While InStr(1, txt2, "  ", CompareMethod.Text) > 0   'internal spaces
                    txt2 = Replace(txt2, "  ", " ")
                Loop
                AdjustTrim = txt2                                       'new internal spaces
        End Select
    End Function

    ''' <summary>
    ''' String cells in the capped area go through AdjustCase with nType. A selection starting past
    ''' the used range is left alone, and the result is written to the range at the selection's
    ''' address on the active sheet.
    ''' </summary>
    Public Sub xlValuesToCase(ByVal nType As Integer)
        '------------------------------------------------------------------
        'changes characters in a cell range to be all the same case
        '------------------------------------------------------------------
        If Not ConfirmCantUndo() Then Return
        Dim sel As Excel.Range
        Dim v As Object
        Dim nCols As Integer
        Dim nRows As Integer
        Dim rSelected As Excel.Range
        Dim ws As New clsWksFilterSave

        sel = ExcelApp.Selection
        ' A selection that starts beyond the used range's last row or column is left untouched,
        ' with no message.
        If sel.Row > ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - 1 _
        Or sel.Column > ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - 1 Then ws.RestoreFilters() : Return

        On Error Resume Next
        'copy formulas to variable
        v = sel.Value
        If Err.Number Then
            jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & sel.Address & vbLf & vbLf & Err.Description, True)
            ws.RestoreFilters()
            Return
        End If

        '  get col and row count
        nRows = sel.Rows.Count
        If nRows > ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - sel.Row Then nRows = ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - sel.Row

        nCols = sel.Columns.Count
        If nCols > ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - sel.Column Then nCols = ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - sel.Column

        Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")

        Dim cell As Object
        Dim row As Integer
        Dim col As Integer
        'change case of data in cell array
        For row = 1 To nRows
            For col = 1 To nCols
                cell = v(row, col)
                If Err.Number = 0 Then
                    If VB.TypeName(cell) = "String" Then
                        v(row, col) = AdjustCase(cell, nType)
                    End If
                Else
                    cell = v
                    If VB.TypeName(cell) = "String" Then v = AdjustCase(cell, nType)
                    Err.Clear()
                End If
            Next
            '******************************************************************
            'Check to see if the user has selected Cancel to stop conversion
            If row Mod xlaStatusFrequency(CInt(wksSchema.endRow)) = 0 Then Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
            If bStatusCancel() Then Exit For
            '******************************************************************
        Next
        Dim txtAddress As String
        txtAddress = sel.Address
        ' The write target is rebuilt from the selection's address on the active sheet rather than
        ' reusing sel.
        rSelected = ExcelApp.ActiveSheet.range(txtAddress)
        rSelected.Value = v
        rSelected.NumberFormatLocal = xlGeneralNumberFormat
        v = Nothing
        ws.RestoreFilters()
        Call StatusDone()
    End Sub

    ''' <summary>
    ''' caseType 0 gives lower case, 1 upper, 2 title case per space-separated word, and any other
    ''' value returns the text unchanged.
    ''' </summary>
    Public Function AdjustCase(ByVal txt As String, ByVal caseType As Integer) As String
        Select Case caseType
            Case 0
                AdjustCase = LCase(txt)
            Case 1
                AdjustCase = UCase(txt)
            Case 2
                Dim strRet As String = ""
                Dim nWords As Integer
                Dim iWords() As String
                Dim i As Integer
                ' Split on single spaces keeps empty items for repeated spaces. Example: "hELLO
                ' wORLD" splits into "hELLO", "" and "wORLD", rejoins as "Hello  World " and trims
                ' to "Hello  World", so inner double spaces survive while outer spaces are
                ' dropped.
                iWords = Split(txt)
                nWords = UBound(iWords)
                For i = 0 To nWords
                    strRet &= PCase(iWords(i)) & " "
                Next i
                AdjustCase = Trim(strRet)
            Case Else
                AdjustCase = txt
        End Select
    End Function

    Public Function PCase(ByVal txt As String) As String
        ' Only the first character is raised; the rest is lowered, so "wORD" becomes "Word", and
        ' an empty string returns empty.
        PCase = UCase(Mid(txt, 1, 1)) & LCase(Mid(txt, 2))
    End Function

    ''' <summary>
    ''' String cells in the capped area are passed through RemoveCrap; numbers, dates and blanks are
    ''' written back as they were.
    ''' </summary>
    Public Sub xlRemoveNonPrintingChars()
        '------------------------------------------------------------------
        'removes all non-printing characters from a cell range
        '------------------------------------------------------------------

        If Not ConfirmCantUndo() Then Return
        Dim v As Object
        Dim ws As New clsWksFilterSave
        Dim cell As Object
        Dim nCols As Integer
        Dim nRows As Integer
        Dim sel As Excel.Range

        'get the data
        sel = ExcelApp.Selection
        On Error Resume Next
        v = sel.Value
        If Err.Number Then
            jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & sel.Address & vbLf & vbLf & Err.Description, True)
            ws.RestoreFilters()
            Return
        End If
        '  get col and row count
        nRows = sel.Rows.Count
        If nRows > ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - sel.Row Then nRows = ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - sel.Row

        nCols = sel.Columns.Count
        If nCols > ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - sel.Column Then nCols = ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - sel.Column

        Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
        'clean data in cell array
        Err.Clear()
        For row As Integer = 1 To nRows
            For col As Integer = 1 To nCols
                cell = v(row, col)
                If Err.Number = 0 Then
                    If VB.TypeName(cell) = "String" Then
                        v(row, col) = RemoveCrap(cell)
                    End If
                Else
                    cell = v
                    If VB.TypeName(cell) = "String" Then v = RemoveCrap(cell)
                    Err.Clear()
                End If
            Next
            '******************************************************************
            'Check to see if the user has selected Cancel to stop conversion
            If row Mod xlaStatusFrequency(CInt(wksSchema.endRow)) = 0 Then Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
            If bStatusCancel() Then Exit For
            '******************************************************************
        Next

        'stick data into the new area
        sel.Value = v
        sel.NumberFormatLocal = xlGeneralNumberFormat
        v = Nothing
        ws.RestoreFilters()
        Call StatusDone()
    End Sub

    ''' <summary>
    ''' Only the hyperlinks are deleted; the cell values are not read or rewritten, and no status
    ''' bar or number format change is involved.
    ''' </summary>
    Public Sub xlRemoveHyperlinks()
        '------------------------------------------------------------------
        'removes all hyperlinks from a cell range
        '------------------------------------------------------------------

        If Not ConfirmCantUndo() Then Return
        Dim ws As New clsWksFilterSave
        Dim rSelected As Excel.Range

        'get the data
        rSelected = ExcelApp.Selection
        On Error Resume Next
        rSelected.Hyperlinks.Delete()
        If Err.Number Then
            jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & rSelected.Address & vbLf & vbLf & Err.Description, True)
            ws.RestoreFilters()
            Return
        End If

        ws.RestoreFilters()
    End Sub

    ''' <summary>
    ''' ty is passed straight to RemoveCrapEX: 1 keeps letters, 2 digits, 3 both. With any other ty,
    ''' every string cell in the area becomes an empty string.
    ''' </summary>
    Public Sub xlRemoveAlphaNumeric(ByVal ty As Integer)
        '------------------------------------------------------------------
        'removes all but numeric/alpha/alphanumeric characters from a cell range
        '------------------------------------------------------------------

        If Not ConfirmCantUndo() Then Return
        Dim v As Object
        Dim ws As New clsWksFilterSave
        Dim cell As Object
        Dim nCols As Integer
        Dim nRows As Integer
        Dim rSelected As Excel.Range

        'get data
        rSelected = ExcelApp.Selection
        On Error Resume Next
        v = rSelected.Value
        If Err.Number Then
            jwMsgBox(aaMsg(2601, "An error occurred while trying to access data in range ", False) & rSelected.Address & vbLf & vbLf & Err.Description, True)
            ws.RestoreFilters()
            Return
        End If
        '  get col and row count
        nRows = rSelected.Rows.Count
        If nRows > ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row Then nRows = ExcelApp.ActiveSheet.UsedRange.Row + ExcelApp.ActiveSheet.UsedRange.Rows.Count - rSelected.Row

        nCols = rSelected.Columns.Count
        If nCols > ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column Then nCols = ExcelApp.ActiveSheet.UsedRange.Column + ExcelApp.ActiveSheet.UsedRange.Columns.Count - rSelected.Column

        Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
        'clean data in cell array
        Err.Clear()
        For row As Integer = 1 To nRows
            For col As Integer = 1 To nCols
                cell = v(row, col)
                If Err.Number = 0 Then
                    If VB.TypeName(cell) = "String" Then
                        v(row, col) = RemoveCrapEX(cell, ty)
                    End If
                Else
                    cell = v
                    If VB.TypeName(cell) = "String" Then v = RemoveCrapEX(cell, ty)
                    Err.Clear()
                End If
            Next
            '******************************************************************
            'Check to see if the user has selected Cancel to stop conversion
            If row Mod xlaStatusFrequency(CInt(wksSchema.endRow)) = 0 Then Call UpdateStatusPC(aaMsg(2602, "Converting...", False), -1, -1, "")
            If bStatusCancel() Then Exit For
            '******************************************************************
        Next

        'stick data into the new area
        rSelected.Value = v
        rSelected.NumberFormatLocal = xlGeneralNumberFormat
        v = Nothing
        ws.RestoreFilters()
        Call StatusDone()
    End Sub
    ''' <summary>
    ''' The string is rebuilt one character at a time, keeping only characters that pass the test
    ''' chosen by ty; with no matching Case, the result is empty.
    ''' </summary>
    Private Function RemoveCrapEX(ByVal txt As String, ByVal ty As Integer) As String
        Dim s As Integer
        Dim cl As String
        Dim i As Integer, strTemp As String

        s = Len(txt)
        strTemp = ""
        For i = 1 To s
            cl = Mid(txt, i, 1)
            Select Case ty
                Case 1              'alpha only
                    If IsAlphabeticCharacter(cl) Then strTemp = strTemp & cl
                Case 2              'numeric only
                    If IsNumericCharacter(cl) Then strTemp = strTemp & cl
                Case 3              'alpha numeric
                    If IsAlphaNumericCharacter(cl) Then strTemp = strTemp & cl
            End Select
        Next
        RemoveCrapEX = strTemp

    End Function
    ''' <summary>
    ''' Under an English culture only characters whose Asc code is 32 to 126 survive, so tabs (9),
    ''' line feeds (10) and anything above 126 are dropped. Otherwise only codes below 32 are
    ''' dropped, which keeps accented and other Unicode characters.
    ''' </summary>
    Private Function RemoveCrap(ByVal txt As String) As String
        Dim s As Integer
        Dim i As Integer, j As Integer, k As String
        s = Len(txt)
        k = ""
        If IsEnglishCulture() Then
            For i = 1 To s
                j = Asc(Mid(txt, i, 1))
                If j >= 32 And j <= 126 Then k = k & Chr(j)
            Next
        Else
            For i = 1 To s
                j = AscW(Mid(txt, i, 1))
                If j >= 32 Then k = k & ChrW(j)
            Next
        End If

        RemoveCrap = k
    End Function
End Module
