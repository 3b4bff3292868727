' Wraps one Excel worksheet: it attaches to a sheet, copies the used range's values and formulas
' into two parallel 2-D arrays, and searches those arrays cell by cell. The search methods share
' findRow/findCol and the cached sizes nr/nC. Call Attach, then GetCells, then FindFirstCell.
' After each hit, call FindNextIncrement before FindNextCell, or the same cell is found again. A
' LookAt code from 0 to 4 sets which cells are eligible (Ok2LookAt) and how they are compared
' (FindCompare). Other members read the header row, copy the sheet and pull out values with dates
' formatted.
Imports excel = Microsoft.Office.Interop.Excel

Class clsWorksheet

    Public Sheet As excel.Worksheet
    ''' <summary>
    ''' Values of row 1 across the used columns. This is a plain scalar when there is one column and
    ''' a 1-based 2-D array otherwise, so ContainsColumn and ContainsColumnHeaders branch on the
    ''' column count.
    ''' </summary>
    Public HeaderCells
    ''' <summary>
    ''' Cells holds the used range's values and Formulas holds its formula text. Both are 1-based
    ''' and share the same indices.
    ''' </summary>
    Public Cells(,) As Object
    Public Formulas(,) As Object
    ''' <summary>
    ''' These give the position of the current match and also serve as the search loop variables.
    ''' After a failed search they point past the last row.
    ''' </summary>
    Public findRow As Integer
    Public findCol As Integer
    Public bFindMatchCase As Boolean
    Public bFindMatchEntireCell As Boolean
    ''' <summary>
    ''' Row and column counts cached by FindFirstCell. FindNextCell and FindNextIncrement use them
    ''' without refreshing.
    ''' </summary>
    Private nr, nC As Integer


    Sub GetCells()
        On Error Resume Next
        Cells = Range.Value
        Formulas = Range.Formula
        ' If the used range's Value cannot be stored as a 2-D array, the error is swallowed.
        ' UBound then fails, and both arrays are replaced by small empty arrays that can still be
        ' indexed at (1,1).
        If Cells Is Nothing Then
            ReDim Cells(1, 1)
            ReDim Formulas(1, 1)
        Else
            nr = UBound(Cells, 1)
            If Err.Number <> 0 Then
                ReDim Cells(1, 1)
                ReDim Formulas(1, 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides from the type of the cell's value whether the cell takes part in a search. Empty
    ''' cells never do. Mode 1 takes strings, mode 2 takes anything but strings and dates, mode 3
    ''' takes dates, mode 4 takes formulas, and any other mode takes every non-empty cell.
    ''' </summary>
    Private Function Ok2LookAt(ByVal r As Integer, ByVal c As Integer, ByVal LookAt As Integer) As Boolean
        On Error Resume Next
        Dim TheType As String
        Dim fVal
        Dim Val
        Dim ok As Boolean

        ok = False
        TheType = TypeName(Cells(r, c))
        fVal = Formulas(r, c)
        Val = Cells(r, c)
        If Val Is Nothing Then
            Ok2LookAt = ok
            Exit Function
        End If
        Select Case LookAt
            Case 1 'xlPart
                If TheType = "String" Then ok = True
                Ok2LookAt = ok
                Exit Function
            Case 2 'xlWhole
                If TheType <> "String" And TheType <> "Date" Then ok = True
                Ok2LookAt = ok
                Exit Function
            Case 3 'date
                If TheType = "Date" Then ok = True
                Ok2LookAt = ok
                Exit Function
            Case 4 'Formula's 'must look at formula, not cell's value!!!!  changed 8/2/11
                If Mid$(fVal, 1, 1) = "=" Then
                    ' Text typed with a leading '=' has both its value and its formula starting
                    ' with '=', so it is treated as text rather than a formula.
                    If TheType = "String" And Mid$(Val, 1, 1) = "=" Then
                        Ok2LookAt = ok
                        Exit Function 'text string starting with '='
                    End If
                    ok = True
                End If
                Ok2LookAt = ok
                Exit Function
            Case Else
                ok = True
                Ok2LookAt = ok
                Exit Function
        End Select 'LookAt
    End Function

    Function xxxIsAFormula(ByVal Cell, ByVal Formula) As Boolean
        Dim ok As Boolean
        ok = False
        Return ok
    End Function

    ''' <summary>
    ''' Tests one eligible cell against sFind. Modes 0 to 3 compare the cell's value and never match
    ''' a formula cell. Mode 4 compares the formula text instead.
    ''' </summary>
    Function FindCompare(ByVal r As Integer, ByVal c As Integer, ByVal sFind As Object, Optional ByVal LookAt As Integer = 0) As Boolean
        On Error Resume Next
        Dim ok As Boolean
        Dim Val
        Dim vCase As Integer
        Dim IsFmla As Boolean
        Dim dv, derror As Date
        Dim lindex As Integer

        ok = False
        Val = Cells(r, c)
        Dim Fmla As Object = Formulas(r, c)
        IsFmla = (Mid(Fmla, 1, 1) = "=")
        If IsFmla Then
            If TypeName(Val) = "String" Then
                If Mid(Val, 1, 1) = "=" Then IsFmla = False
            End If
        End If


        Select Case LookAt

            Case 0

                If IsFmla Then Return ok

                If bFindMatchCase Then
                    ' The compare mode for InStr follows bFindMatchCase. For example, finding
                    ' "abc" in "xABCx" with case ignored gives 2, which is a match.
                    vCase = vbBinaryCompare
                Else
                    vCase = vbTextCompare
                End If

                If bFindMatchEntireCell Then
                    If bFindMatchCase Then
                        If CStr(Val) = CStr(sFind) Then ok = True
                        Return ok
                    Else
                        If LCase(Val) = LCase(sFind) Then ok = True
                        Return ok
                    End If
                Else
                    ' Clearing the error first means only an InStr failure, such as a value that
                    ' cannot be read as text, turns the result into no match.
                    Err.Clear()
                    lindex = InStr(1, Val, sFind, vCase)
                    If Err.Number = 0 Then
                        If lindex > 0 Then ok = True
                    End If
                End If

                Return ok

            ' Mode 1 always matches a substring and ignores bFindMatchEntireCell.
            Case 1

                If IsFmla Then Return ok

                If bFindMatchCase Then
                    vCase = vbBinaryCompare
                Else
                    vCase = vbTextCompare
                End If
                Err.Clear()
                lindex = InStr(1, Val, sFind, vCase)
                If Err.Number = 0 And lindex > 0 Then
                    ok = True
                End If
                Return ok

            Case 2 'all numerics
                If IsFmla Then Return ok
                Err.Clear()
                ' Compares the value with jwVal of sFind. If the comparison raises an error, the
                ' result is no match.
                ok = (Val = jwVal(sFind))
                If Err.Number <> 0 Then ok = False
                Return ok

            Case 3 'date
                If IsFmla Then Return ok
                Err.Clear()
                dv = Val
                derror = sFind
                ' Only year, month and day are compared, so the time of day is ignored.
                If Year(dv) = Year(derror) And Month(dv) = Month(derror) And Day(dv) = Day(derror) Then ok = True
                If Err.Number <> 0 Then ok = False
                Return ok


            Case 4 'formulas
                Err.Clear()

                ' When the entire cell must match, the whole formula text must equal sFind, either
                ' exactly or after lower-casing both.
                If bFindMatchEntireCell Then 'ignore lookin
                    On Error Resume Next
                    If bFindMatchCase Then
                        ok = (Fmla = sFind)
                    Else
                        ok = (LCase(Fmla) = LCase(sFind))
                    End If
                Else

                    If bFindMatchCase Then
                        vCase = vbBinaryCompare
                    Else
                        vCase = vbTextCompare
                    End If
                    lindex = InStr(1, Fmla, sFind, vCase)
                    If Err.Number = 0 And lindex > 0 Then ok = True
                End If

                Return ok

            Case Else
                Return ok

        End Select


    End Function

    ''' <summary>
    ''' Refreshes nr/nC from the used range and scans row by row from (1,1). On a hit,
    ''' findRow/findCol are left pointing at the matching cell.
    ''' </summary>
    Function FindFirstCell(ByVal sFind As Object, Optional ByVal LookAt As Integer = 0) As Boolean

        Dim ok As Boolean
        ok = False
        nr = nRows()
        nC = nCols()
        On Error Resume Next
        For findRow = 1 To nr
            For findCol = 1 To nC
                If (Ok2LookAt(findRow, findCol, LookAt)) Then
                    If (FindCompare(findRow, findCol, sFind, LookAt)) Then
                        ok = True
                        Return ok
                    End If

                End If
            Next findCol
        Next findRow

        Return ok

    End Function

    ''' <summary>
    ''' Resumes at the current findRow/findCol, and that cell is included. There is no wrap-around,
    ''' so the search returns False once past row nr.
    ''' </summary>
    Function FindNextCell(ByVal sFind As Object, Optional ByVal LookAt As Integer = 0) As Boolean

        Dim ok As Boolean
        ok = False
        For findRow = findRow To nr
            For findCol = findCol To nC

                If (Ok2LookAt(findRow, findCol, LookAt)) Then
                    If (FindCompare(findRow, findCol, sFind, LookAt)) Then
                        ok = True
                        Return ok
                    End If
                End If

            Next findCol
            ' Later rows start again from column 1 rather than from the column the search resumed
            ' at.
            findCol = 1
        Next findRow

        Return ok
    End Function

    ''' <summary>
    ''' Moves one cell forward in row order. For example, with nC = 5, (3,5) becomes (4,1). Stepping
    ''' past the last cell leaves findRow at nr+1, so FindNextCell then returns False at once.
    ''' </summary>
    Sub FindNextIncrement()
        If findCol < nC Then
            findCol = findCol + 1
        Else
            findCol = 1
            findRow = findRow + 1
        End If
    End Sub

    ''' <summary>
    ''' With no argument, the active sheet is used. The header row is read only when the used range
    ''' has columns.
    ''' </summary>
    Sub Attach(Optional ByVal aSheet As excel.Worksheet = Nothing)
        On Error Resume Next
        If aSheet Is Nothing Then
            Sheet = AddinModule.ExcelApp.ActiveSheet
        Else
            Sheet = aSheet
        End If
        If nCols() > 0 Then
            HeaderCells = Sheet.Range(xlMakeRange(1, 1, 1, Sheet.UsedRange.Columns.Count)).Value
        End If

    End Sub

    ''' <summary>
    ''' Both values come from the application's current selection, not from Sheet.
    ''' </summary>
    Function Row() As Integer
        Return AddinModule.ExcelApp.Selection.Row
    End Function
    Function Column() As Integer
        Return AddinModule.ExcelApp.Selection.Column
    End Function

    ''' <summary>
    ''' With no address, the range starts at row 1, column 1 and spans as many rows and columns as
    ''' the used range has.
    ''' </summary>
    Function Range(Optional ByVal Rng As String = "") As excel.Range
        Dim msg As String
        If Rng = "" Then
            msg = xlMakeRange(1, 1, Sheet.UsedRange.Rows.Count, Sheet.UsedRange.Columns.Count)
            Range = Sheet.Range(msg)
        Else
            Range = Sheet.Range(Rng)
        End If
    End Function

    Function nRows() As Integer
        nRows = Sheet.UsedRange.Rows.Count
    End Function

    Function nCols() As Integer
        ' Returns 0 when the used range cannot be read, for example when Sheet is Nothing.
        On Error Resume Next
        nCols = Sheet.UsedRange.Columns.Count
        If Err.Number <> 0 Then nCols = 0
    End Function

    ''' <summary>
    ''' Returns the column index of the header equal to fnd, or 0. The search runs right to left, so
    ''' with headers "A","B","A" a search for "A" returns 3.
    ''' </summary>
    Function ContainsColumn(ByVal fnd As String) As Integer
        On Error Resume Next

        ContainsColumn = 0
        If nCols() < 2 Then
            If nCols() = 1 Then
                If HeaderCells = fnd Then ContainsColumn = 1
            End If
            Exit Function
        End If

        For i As Integer = nCols() To 1 Step -1
            If HeaderCells(1, i) = fnd Then
                ContainsColumn = i
                Exit Function
            End If

        Next

        Return ContainsColumn
    End Function

    ''' <summary>
    ''' Returns True only if every header passes xlIsValidColumnName. With no columns the loop does
    ''' not run and the result is True.
    ''' </summary>
    Function ContainsColumnHeaders() As Boolean
        Dim ok As Boolean = True
        If nCols() = 1 Then
            If Not xlIsValidColumnName(HeaderCells) Then
                ok = False
            End If
        Else
            For i As Integer = 1 To nCols()
                If Not xlIsValidColumnName(HeaderCells(1, i)) Then
                    ok = False
                    Exit For
                End If
            Next i
        End If

        Return ok
    End Function

    Sub CopySheet(ByVal destSheet As excel.Worksheet, Optional ByVal bAppend As Boolean = False, Optional ByVal bActivate As Boolean = False, Optional ByVal bDeleteSource As Boolean = False, Optional ByVal bAutoFitDestColumns As Boolean = False, Optional ByVal bFreeze As Boolean = False)
        Dim startCol As Integer
        Dim startRow As Integer
        Dim dRange As String

        If bAppend Then
            ' When appending, the copy starts two rows below the destination's used rows, leaving
            ' one blank row. A destination with 10 used rows gets the copy at row 12.
            startRow = destSheet.UsedRange.Rows.Count + 2
        Else
            startRow = 1
        End If
        startCol = 1
        dRange = xlMakeCellRange(startRow, startCol)
        Me.Range("").Copy(destSheet.Range(dRange))
        ' Going to the new block, deleting the source, auto-fitting and freezing happen only when
        ' bActivate is True.
        If bActivate Then
            destSheet.Activate()
            If bAppend Then
                AddinModule.ExcelApp.Goto(xlRC(startRow, startCol), True)
            End If
            If bDeleteSource Then
                xlDeleteSheet(Sheet)
                ' After the source is deleted, Sheet is Nothing, so members that read Sheet no
                ' longer work on this object.
                Sheet = Nothing
            End If
            If bAutoFitDestColumns Then
                ' A temporary wrapper lets Range cover the destination's used range rather than
                ' this sheet's.
                Dim datasheet As New clsWorksheet
                datasheet.Attach(destSheet)
                datasheet.Range.Columns.AutoFit()
                datasheet = Nothing
            End If
            xlFreezeColumnNames(bFreeze)

        End If
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of this sheet among the active workbook's worksheets, matched
    ''' by name. It returns 0 when no worksheet has that name.
    ''' </summary>
    Function SheetNumber() As Integer
        Dim wks As excel.Worksheet
        Dim aSheetNumber As Integer = 0
        For Each wks In AddinModule.ExcelApp.ActiveWorkbook.Worksheets
            aSheetNumber = aSheetNumber + 1
            If wks.Name = Me.Sheet.Name Then
                Return aSheetNumber
            End If
        Next wks
        Return 0
    End Function

    ''' <summary>
    ''' Arguments left at 0 mean the first row or column, or the used-range count. The block is
    ''' copied into CC with 1-based indices, so with r1 = 2 and c1 = 3 the sheet cell (2,3) lands in
    ''' CC(1,1).
    ''' </summary>
    Function Values(Optional ByVal r1 As Integer = 0, Optional ByVal c1 As Integer = 0, Optional ByVal r2 As Integer = 0, Optional ByVal c2 As Integer = 0)
        Dim c, R As Integer
        Dim sR1, sR2, sC1, sC2 As Integer
        Dim sCells
        Dim CC(,)
        If r1 = 0 Then
            sR1 = 1
        Else
            sR1 = r1
        End If

        If r2 = 0 Then
            sR2 = nRows()
        Else
            sR2 = r2
        End If

        If c1 = 0 Then
            sC1 = 1
        Else
            sC1 = c1
        End If

        If c2 = 0 Then
            sC2 = nCols()
        Else
            sC2 = c2
        End If
        ' The block read runs from (sR1,sC1) to the used-range row and column counts, and the
        ' requested sub-block is then taken from it.
        sCells = Range(xlMakeRange(sR1, sC1, nRows(), nCols())).Value
        ReDim CC(sR2 - sR1 + 1, sC2 - sC1 + 1)
        For R = sR1 To sR2
            For c = sC1 To sC2
                ' Date values are passed through xlFormatDate, except on sheet row 1, which holds
                ' the headers.
                If R > 1 And TypeName(sCells(R - sR1 + 1, c - sC1 + 1)) = "Date" Then
                    CC(R - sR1 + 1, c - sC1 + 1) = xlFormatDate(sCells(R - sR1 + 1, c - sC1 + 1))
                Else
                    CC(R - sR1 + 1, c - sC1 + 1) = sCells(R - sR1 + 1, c - sC1 + 1)
                End If

            Next
        Next
        Return CC

    End Function

End Class
