' Wraps one Excel worksheet as a table: Init reads the used range, takes row 1 as column headings
' and the rows below as data, normalizes the heading names, and samples up to 250 rows to guess
' each column's type and decimal places. It stores the results in per-column arrays indexed by
' column number. Most other members rely on that cached shape (nRows, nCols, endRow, endCol,
' nTagColumn), and each method that adds or removes a column through this class calls Init again
' so the arrays follow the sheet. A tag column, found by its heading name, marks rows with an
' indicator value, and the tag methods read and write it as one array. To act on tagged rows they
' sort them to the top with a temporary OriginalRow column, work on them, then sort back by that
' column and delete it.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Friend Class clsWorksheetSchema
    ''' <summary>
    ''' Init sets this to nDataRows plus one for the heading row, so with data starting at row 2 it
    ''' equals endRow; UpdateUsedRange instead copies the used row count straight in.
    ''' </summary>
    Public nRows As Long ' Number of active rows on the sheet
    ''' <summary>
    ''' Includes the tag column when there is one; nDataCols subtracts it. Init trims it back to the
    ''' last column whose stored name is non-empty.
    ''' </summary>
    Public nCols As Integer ' Number of active columns on the sheet
    ''' <summary>
    ''' Init always ends up setting 2 here, because its own row counters stay at zero and the
    ''' heading is taken from row 1.
    ''' </summary>
    Public FirstDataRow As Long ' First row to contain data

    Public endRow As Long ' last active row on the sheet (may be > FirstDataRow)
    ''' <summary>
    ''' Derived as endRow - FirstDataRow + 1, so 101 used rows give 100 data rows.
    ''' </summary>
    Public nDataRows As Long ' Number of data rows (FirstDataRow - nDataRows-1)

    Public endCol As Integer ' Last active column on the sheet

    ''' <summary>
    ''' Holds the normalized names. Index 0 is never filled, and a blank or non-text heading becomes
    ''' "Column" followed by xlColumnLetter of its number.
    ''' </summary>
    Public ColNames() As String ' Names of Columns (Excel rules apply) BY COLUMN NUMBER, not selection position.
    ''' <summary>
    ''' Raw heading values as read from the sheet; ColumnNumber and OriginalName match a name
    ''' against both this array and ColNames.
    ''' </summary>
    Private OrigColNames() As String ' Original Names of columns
    ''' <summary>
    ''' Reset to all False each time Init reallocates the arrays, so selections made before a column
    ''' is added or deleted are lost.
    ''' </summary>
    Private ColSelected() As Boolean ' True if the column has been selected for output
    Public nColsSelected As Integer ' Columns selected
    ''' <summary>
    ''' Init starts every column at 1 and changes it only when a sampled row holds a recognized
    ''' value.
    ''' </summary>
    Private ColTypes() As Integer '1=String,2=Number,3=Date
    ''' <summary>
    ''' Init rounds a maximum of 1 up to 2 and 3 up to 4; FormatSheet turns a non-zero value into a
    ''' number format.
    ''' </summary>
    Private ColDecs() As Integer ' Decimals for the column, 0= none, 4=>4 etc
    ''' <summary>
    ''' Taken from the first data cell of each column only, trimmed.
    ''' </summary>
    Private NumberFormat() As String 'Format String for the column if any.
    Public Sheet As Excel.Worksheet ' The worksheet this object represents
    ''' <summary>
    ''' Set by IsCompatibleSheet; when True, Init's error path always shows its message, even in
    ''' quiet mode.
    ''' </summary>
    Public bSheetIsProtected As Boolean
    Public ColHeadingRow As Long ' Row number for Column Headings
    ''' <summary>
    ''' Zero means the sheet has no tag column; tagRange creates one on demand when it is zero.
    ''' </summary>
    Public nTagColumn As Integer ' Col number for tags
    ''' <summary>
    ''' Address of the tag data cells, rebuilt whenever Init finds the tag heading or
    ''' CreateTagColumn adds it.
    ''' </summary>
    Public sTagRange As String
    Public sSheetName As String ' sheet name and book name
    Public sBookName As String
    Public InternalName As String ' Internal name of this sheet from _RegistrySheetBooks
    Public DataSource As String ' C=Comma,T=Tab,X=Excel,D=DB2
    ''' <summary>
    ''' Set by IsCompatibleSheet after it deletes trailing blank rows; Init reads it to jump back to
    ''' its start and read the shortened sheet.
    ''' </summary>
    Private bRetry As Boolean
    ''' <summary>
    ''' Any failure reading the used range, such as a sheet whose workbook has closed or an unset
    ''' Sheet, raises an error that On Error Resume Next turns into a False result.
    ''' </summary>
    Public Function IsSheetOpen() As Boolean
        On Error Resume Next

        Dim tstnrows As Integer

        tstnrows = Sheet.UsedRange.Rows.Count
        ' The On Error statement clears Err, so only the UsedRange read decides the result.
        IsSheetOpen = (Err.Number = 0)
    End Function
    ''' <summary>
    ''' Resolves the sheet through xlGetSheet and rebuilds every cached count and per-column array
    ''' from it. It returns False without touching the arrays when IsCompatibleSheet rejects the
    ''' sheet. Column-changing methods call it with bQuiet True, so no dialog appears and trailing
    ''' blank rows are removed without asking.
    ''' </summary>
    Public Function Init(Optional wkb As String = "", Optional wks As String = "", Optional bCreateTags As Boolean = False, Optional bQuiet As Boolean = False, Optional bEraseTrailingBlankRows As Boolean = True) As Boolean

'	Inputs:	Existing ExcelSheet object
'			Name of current worsheet, if no name is specified, the active sheet is used
'			True is tags should be created if they do not already exist
'	Outputs:	True if successful, with ExcelSheet object populated with all relevant information about the sheet
' don't do autofilter header stuff for Datawatch (parameter array indexing fails when looking for the header row)
tryagain:
 modExcelUtils.xlaMaxRowCount = -1 ' needed or autofilter header rows for Datawatch will think the row limit is 65535 for XL12 regardless of the actual graphics card being used
		Dim nRowsUsed As Integer
		Dim nColsUsed As Integer
		nRowsUsed = 0
		nColsUsed = 0
		Dim ThisRow As Integer
        Dim ThisCol As Integer
        Dim thisValue As Object
        Dim NF As String
        Dim CT As String
        Dim iTxtSize As Integer
        Dim FirstDataCell As String
        On Error Resume Next
        ' Cleared on every pass so a second restart only happens if IsCompatibleSheet removes
        ' blank rows again.
        bRetry = False
        Init = False
        ' On Error Resume Next is active from here to the end, so the only way to reach InitError
        ' is the GoTo taken when IsCompatibleSheet returns False.
        Sheet = xlGetSheet(wkb, wks)
        sSheetName = Sheet.Name
        sBookName = Sheet.Parent.name
        If InternalName <> "" Then
            DebugPrint("clsWorksheetSchema.Init(" & InternalName & ":" & sBookName & "!" & sSheetName & ")")
        Else
            DebugPrint("clsWorksheetSchema.Init(" & sBookName & "!" & sSheetName & ")")
        End If
        ' A False result with bRetry set means rows were deleted rather than that the sheet is
        ' unusable, so Init starts over instead of reporting an error.
        If Not IsCompatibleSheet(Sheet, bQuiet, bEraseTrailingBlankRows) Then
            If bRetry Then
                GoTo tryagain
            End If
            GoTo InitError
        End If
        ' nRowsUsed and nColsUsed are still zero at this point, so the heading is row 1, data
        ' starts at row 2 and endRow is the used row count. For example, 101 used rows give endRow
        ' 101, nDataRows 100 and nRows 101.
        If nRowsUsed = 0 Then
            FirstDataRow = 2
            ColHeadingRow = 1
        Else
            FirstDataRow = nRowsUsed + 1
            ColHeadingRow = nRowsUsed
        End If
        If nColsUsed = 0 Then
            endRow = Sheet.UsedRange.Rows.Count
        Else
            endRow = FirstDataRow + nColsUsed - 1
        End If

        nDataRows = endRow - FirstDataRow + 1
        nRows = nDataRows + 1

        ' Column count before any tag column is created; it is read again after the creation step.
        nCols = Sheet.UsedRange.Columns.Count
        nTagColumn = 0
        sTagRange = ""
        ' Get y (column) count and look for title of first column
        Dim lcols As Object
        ' Reads the whole heading row as one array. When there is a single column, Excel returns a
        ' scalar instead of an array, hence the branch below.
        lcols = Me.Sheet.Range(xlMakeRange(ColHeadingRow, 1, ColHeadingRow, nCols)).Value

        ' Populate column array
        For ThisCol = 1 To nCols
            If nCols = 1 Then
                thisValue = lcols
            Else
                thisValue = lcols(ColHeadingRow, ThisCol)
            End If
            If Not thisValue Is Nothing Then
                ' The tag column is recognized only by its heading text equalling
                ' xlaTagColumnName; the first match wins.
                If thisValue.ToString = xlaTagColumnName() Then
                    nTagColumn = ThisCol
                    sTagRange = xlMakeColumnRange(ThisCol, FirstDataRow, nDataRows)
                    Exit For
                End If
            End If
        Next ThisCol
        ' CreateTagColumn calls Init itself with bCreateTags False, so this nested call cannot
        ' loop, and it finds the new heading by name.
        If bCreateTags Then
            If nTagColumn = 0 Then
                CreateTagColumn()
            End If
        End If
        nCols = Sheet.UsedRange.Columns.Count ' Get number of columns after tag column has been created
        endCol = nCols
        ' Reallocates every per-column array, discarding names, types, formats and selection flags
        ' from the previous pass.
        RedimColumns(nCols)

        Dim ltypes() As Integer ' Flags for column type - number, date, text
        Dim ldecs() As Integer ' values for possible decimal places
        ' The type sample covers the heading plus up to 249 data rows; a 1000-row sheet samples
        ' rows 1 to 250, and a 10-row sheet samples all 10.
        iTxtSize = nRows
        If iTxtSize > 250 Then
            iTxtSize = 250
        End If
        On Error Resume Next
        ' Reads a block from the heading row down iTxtSize rows, so sample row n of the array is
        ' sheet row n while the heading stays in row 1.
        lcols = xlGetValueOrValue2(Me.Sheet.Range(xlMakeRange(ColHeadingRow, 1, ColHeadingRow + iTxtSize - 1, nCols)))
        ' Indexed by sample row; each column's pass writes the entries it visits.
        ReDim ltypes(0 To iTxtSize)
        ReDim ldecs(0 To iTxtSize)

        For ThisCol = 1 To nCols
            ' Cleared per column so the error check after the heading read reflects only this
            ' column.
            Err.Clear()
            FirstDataCell = xlMakeColumnRange(ThisCol, FirstDataRow, FirstDataRow)
            NF = Me.Sheet.Range(FirstDataCell).NumberFormat
            If Not NF Is Nothing Then
                NumberFormat(ThisCol) = AllTrim(NF)
            End If
            ' A one-column, one-row block comes back from Excel as a scalar rather than a 2-D
            ' array.
            If nCols = 1 And iTxtSize = 1 Then
                thisValue = lcols
            Else
                thisValue = lcols(1, ThisCol)
            End If
            OrigColNames(ThisCol) = thisValue
            ' If reading the heading failed, the raw name is set to "A" and the empty value falls
            ' through to the generated "Column" name.
            If Err.Number <> 0 Then
                OrigColNames(ThisCol) = "A"
                thisValue = ""
            ElseIf VarType(thisValue) = vbString Then
                thisValue = xlNormalizeColumnName(thisValue)
            ElseIf VarType(thisValue) = vbDate Then
                ' A heading stored as a date is replaced by the current date formatted "MMM dd
                ' yyyy" and normalized, not by the cell's own date.
                thisValue = xlNormalizeColumnName(Format$(Now, "MMM dd yyyy"))
            Else
                thisValue = ""
            End If
            ' Numbers, booleans and empty headings all end up here, so every column gets a
            ' non-empty name; column 3 becomes "Column" plus xlColumnLetter(3).
            If thisValue = "" Then
                thisValue = "Column" & xlColumnLetter(ThisCol)
            End If
            ColNames(ThisCol) = thisValue
            ' Checked again on the normalized name so a tag column created after the first scan is
            ' also recorded.
            If thisValue.ToString = xlaTagColumnName() Then
                nTagColumn = ThisCol
                sTagRange = xlMakeColumnRange(ThisCol, FirstDataRow, nDataRows)
            End If
            ColTypes(ThisCol) = 1
            ColDecs(ThisCol) = 0
            ' For each sample row, ltypes becomes -1 for empty or other values, 1 for text, 2 for
            ' numbers and 3 for dates. Each number can raise ColDecs to the largest CountDecimals
            ' result seen.
            For ThisRow = 2 To iTxtSize
                ltypes(ThisRow) = -1
                thisValue = lcols(ThisRow, ThisCol)
                If Not thisValue Is Nothing Then
                    CT = TypeName(thisValue)
                    Select Case CT
                        Case "String"
                            ltypes(ThisRow) = 1
                        Case "Date"
                            ltypes(ThisRow) = 3
                            ' Exit For leaves the row loop at the first date, so later sample rows
                            ' in this column are not examined and add no decimals.
                            Exit For
                        Case "Single", "Double", "Currency", "Decimal"
                            ltypes(ThisRow) = 2
                            Dim nDecs As Integer
                            nDecs = CountDecimals(thisValue) ' check how many decimals we *might* have
                            If nDecs > ColDecs(ThisCol) Then
                                ColDecs(ThisCol) = nDecs
                            End If
                    End Select
                End If
            Next ThisRow
            ' loop through the first rows of data and determine column type
            For ThisRow = 2 To iTxtSize - 1
                If ltypes(ThisRow) <> -1 Then
                    Exit For
                End If
            Next ThisRow
            If ThisRow <= iTxtSize Then
                ColTypes(ThisCol) = ltypes(ThisRow)
            End If
            ' Odd precisions are widened: a largest value with one decimal is formatted with two,
            ' and one with three decimals is formatted with four.
            If ColDecs(ThisCol) = 1 Then ColDecs(ThisCol) = 2
            If ColDecs(ThisCol) = 3 Then ColDecs(ThisCol) = 4
        Next ThisCol

        ' Walks left from the last column to the first one with a non-empty name and makes that
        ' the column count and end column.
        For ThisCol = nCols To 1 Step -1
            If ColNames(ThisCol) <> "" Then
                Exit For
            End If
        Next ThisCol
        nCols = ThisCol
        endCol = ThisCol
        Init = True
        Exit Function

InitError:
        ' Reached only when IsCompatibleSheet rejected the sheet without asking for a retry; Init
        ' stays False.
        Dim ErrText As String
        ErrText = Err.Description
        DebugPrint("*** Error: clsWorksheetSchema.Init(" & sBookName & "!" & sSheetName & ") " & ErrText)
        Dim myMsg As String
        myMsg = ""
        ' Each line comes from aaMsg by message number, with the English text as fallback, and the
        ' swallowed error description is appended at the end.
        myMsg = myMsg & aaMsg(2040, "Error: ", False) & THISAPP & aaMsg(2708, " was unable to understand the format of the current worksheet. ", False)
        myMsg = myMsg & aaMsg(2709, "This may be for one or more of the following reasons:", False) & vbCrLf & vbCrLf
        myMsg = myMsg & aaMsg(2710, "       The sheet does not contain valid column headers in row 1", False) & vbCrLf
        myMsg = myMsg & aaMsg(2711, "       The sheet may contain blank rows or merged cells", False) & vbCrLf
        myMsg = myMsg & aaMsg(2712, "       The sheet may contain cells with errors or invalid formatting", False) & vbCrLf
        myMsg = myMsg & aaMsg(2713, "       The workbook or sheet may be protected", False) & vbCrLf & vbCrLf
        myMsg = myMsg & ErrText
        ' A protected sheet always gets the message. Otherwise it appears only when no book or
        ' sheet name was passed and bQuiet is False, so calls naming a sheet fail silently.
        If bSheetIsProtected Then
            jwMsgBox(myMsg, False)
        ElseIf (wkb = "" And wks = "") Then
            If bQuiet = False Then
                jwMsgBox(myMsg, False)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True when the sheet can be read as a table. It sets bSheetIsProtected, and it may
    ''' delete trailing blank rows and set bRetry, in which case it returns False so Init re-reads
    ''' the sheet.
    ''' </summary>
    Private Function IsCompatibleSheet(Sheet As Excel.Worksheet, bQuiet As Boolean, bEraseTrailingBlankRows As Boolean) As Boolean

        Dim oCells As Object
        Dim bIsProtected As Boolean
        IsCompatibleSheet = False
        ' Errors while reading the parent workbook jump to the empty handler at the end, leaving
        ' the result False.
        On Error GoTo IsCompatibleSheetError

        Dim bl As Boolean
        Dim BookName As String
        Dim OutBook As Excel.Workbook

        BookName = Sheet.Parent.name
        OutBook = Sheet.Parent

        ' Set True first so each protection exit below leaves it True; it becomes False only after
        ' both protection checks pass.
        bSheetIsProtected = True
        If OutBook.ProtectStructure Or OutBook.ProtectWindows Then
            Exit Function
        End If

        ' From here on, failing property reads are skipped rather than ending the check.
        On Error Resume Next

        bIsProtected = Sheet.ProtectContents
        If bIsProtected = True Then
            Exit Function
        End If
        bSheetIsProtected = False

        ' Quiet callers accept a sheet with only one used row; interactive callers need at least a
        ' heading and one data row.
        If bQuiet Then
            If Sheet.UsedRange.Rows.Count < 1 Then
                Exit Function
            End If
        Else
            If Sheet.UsedRange.Rows.Count < 2 Then
                Exit Function
            End If
        End If
        ' Headings are always taken from row 1, so a used range starting lower is rejected.
        If Sheet.UsedRange.Row <> 1 Then
            Exit Function ' Data must start in row 1
        End If
        If Sheet.UsedRange.Columns.Count < 1 Then
            Exit Function ' and at least 1 column
        End If
        Dim iLastUsedCol As Integer
        Dim iLastUsedRow As Integer
        iLastUsedCol = Sheet.UsedRange.Columns.Count
        iLastUsedRow = Sheet.UsedRange.Rows.Count
        ' Reads the last used row across all used columns to see whether it is blank; with one
        ' column Excel returns a scalar, which is tested directly.
        oCells = Sheet.Range(xlMakeRange(iLastUsedRow, 1, iLastUsedRow, iLastUsedCol)).Value
        Dim i As Integer
        Dim reply As Integer
        Dim blastrowempty As Boolean
        blastrowempty = True
        If iLastUsedCol = 1 Then
            If oCells IsNot Nothing Then
                blastrowempty = False
            End If
        Else
            For i = 1 To iLastUsedCol
                If oCells(1, i) IsNot Nothing Then
                    blastrowempty = False
                    Exit For
                End If
            Next i
        End If

        ' Every structural check has passed; only the blank-row cleanup below can still turn the
        ' result to False.
        IsCompatibleSheet = True

        ' Excel can keep formatted but empty rows in the used range. Quiet mode answers Yes
        ' without asking, so the rows are deleted automatically.
        If bEraseTrailingBlankRows Then
            If blastrowempty Then

                If Not bQuiet Then
                    reply = MsgBox(aaMsg(2715, "Warning: The bottom of the sheet named ", False) & Sheet.name & aaMsg(2716, " contains one or more blank rows", False) & " " & aaMsg(2852, "ending at row: ", False) & iLastUsedRow & " " & aaMsg(2905, "These trailing blank rows may cause problems when processing your data and should probably be deleted.", False) & vbLf & vbLf & _
                        aaMsg(2946, "Would you like to remove them now?", False), MsgBoxStyle.YesNo, aaMsg(1824, "Confirm", False))
                Else
                    reply = MsgBoxResult.Yes
                End If

                If reply = MsgBoxResult.Yes Then
                    ' After the rows are deleted, returning False with bRetry True makes Init jump
                    ' back and recompute every count from the shorter sheet.
                    xlRemoveBlankRows(Sheet, True, False)
                    bRetry = True
                    IsCompatibleSheet = False
                End If
            End If
        End If
        Exit Function


IsCompatibleSheetError:
    End Function
    ''' <summary>
    ''' The tag column, when present, is counted in nCols but holds no data, so it is subtracted
    ''' here.
    ''' </summary>
    Public Function nDataCols() As Integer
        If nTagColumn Then
            nDataCols = nCols - 1
        Else
            nDataCols = nCols
        End If
    End Function
    ''' <summary>
    ''' Each array runs from 0 to nCols, and index 0 is never used, so arrays can be indexed
    ''' directly by sheet column number.
    ''' </summary>
    Public Sub RedimColumns(ByVal nCols As Integer)
        ReDim ColNames(0 To nCols)
        ReDim OrigColNames(0 To nCols)
        ReDim ColTypes(0 To nCols)
        ReDim ColDecs(0 To nCols)
        ReDim NumberFormat(0 To nCols)
        ReDim ColSelected(0 To nCols)
    End Sub
    ''' <summary>
    ''' Deletes the whole sheet column whose normalized or original heading matches, searching from
    ''' the right. Unknown names do nothing.
    ''' </summary>
    Public Sub DeleteColumn(colName As String)
        Dim iCol As Integer
        iCol = ColumnNumber(colName, True)
        If iCol > 0 Then
            Sheet.Range(xlMakeCellRange(1, iCol)).EntireColumn.Delete()
            ' Adjusts the tag column index for the shift caused by the delete; Init then rebuilds
            ' everything from the sheet anyway.
            If (nTagColumn = iCol) Then
                nTagColumn = 0
            ElseIf nTagColumn > iCol Then
                nTagColumn = nTagColumn - 1
            End If
            nCols = nCols - 1
            endCol = endCol - 1
            ' Runs quietly and lets trailing blank rows be removed without a prompt.
            Init(sBookName, sSheetName, False, True, True)
        End If
    End Sub
    ''' <summary>
    ''' Each insert goes before the same column and pushes the previous insert right, so n passes
    ''' leave n blank columns starting at BeforeColumn. The cached counts and column arrays are left
    ''' as they were.
    ''' </summary>
    Public Function InsertBlankColumns(BeforeColumn As Integer, nCols As Integer) As Boolean
        Dim i As Integer
        InsertBlankColumns = False
        Try
            For i = 1 To nCols
                Sheet.Range(xlMakeCellRange(1, BeforeColumn)).EntireColumn.Insert()
            Next i
            InsertBlankColumns = True
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Inserts and fills one column, then reruns Init so the arrays include it, and returns the new
    ''' column number.
    ''' </summary>
    Public Function CreateColumn(colName As String, Optional AfterColumn As Integer = -1, Optional Comment As String = "", Optional Values As Object = Nothing, Optional fmt As String = "") As Integer
        Dim NewCol As Integer
        ' if no Afterolumn passed in, need to work it out...
        If AfterColumn = -1 Then
            If nTagColumn > 0 Then
                NewCol = nTagColumn ' if there is a tag column, add before it
                nTagColumn = nTagColumn + 1
            Else
                NewCol = nCols + 1
            End If
        Else
            ' An explicit position always shifts the tag index by one, even when the new column
            ' lands after the tag column.
            NewCol = AfterColumn + 1 ' add after the supplied Aftercolumn
            If nTagColumn > 0 Then
                nTagColumn = nTagColumn + 1
            End If
        End If
        On Error Resume Next
        Sheet.Range(xlMakeCellRange(1, NewCol)).EntireColumn.Insert()
        ' The number format, underline and colour are reset on rows 2 to nRows so the inserted
        ' column does not take on the look of its neighbour.
        If fmt <> "" Then
            Sheet.Range(xlMakeColumnRange(NewCol, 2, nRows)).NumberFormat = fmt
        Else
            Sheet.Range(xlMakeColumnRange(NewCol, 2, nRows)).NumberFormatLocal = xlGeneralNumberFormat
        End If
        Sheet.Range(xlMakeColumnRange(NewCol, 2, nRows)).Font.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        Sheet.Range(xlMakeColumnRange(NewCol, 2, nRows)).Font.ColorIndex = Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic
        ' Values are written from row 1, but the heading write that follows replaces whatever the
        ' first element put in row 1.
        If Not Values Is Nothing Then Sheet.Range(xlMakeColumnRange(NewCol, 1, nRows)).Value = Values
        If Comment <> "" Then
            xlAddComment(Sheet, xlMakeCellRange(1, NewCol), Comment, True)
        End If
        Sheet.Range(xlMakeCellRange(1, NewCol)).Value = colName
        Sheet.Range(xlMakeCellRange(1, NewCol)).Font.Bold = True
        Sheet.Range(xlMakeCellRange(1, NewCol)).Columns.AutoFit()
        nCols = nCols + 1
        endCol = endCol + 1
        ' Rebuilds the arrays so the new column is typed and named like the others.
        Init(sBookName, sSheetName, False, True, True)
        CreateColumn = NewCol
    End Function
    ''' <summary>
    ''' Returns the first column, in the chosen direction, whose normalized or original name matches
    ''' exactly or ignoring case. Because both tests run on each column in turn, looking for "Total"
    ''' right to left with "Total" in column 2 and "TOTAL" in column 5 returns 5. It returns 0 when
    ''' nothing matches.
    ''' </summary>
    Public Function ColumnNumber(colName As String, Optional bRightToLeft As Boolean = True) As Integer
        ' "Translate" column name to column number on sheet
        Dim Col As Integer
        If bRightToLeft = True Then
            For Col = nCols To 1 Step -1
                If ColNames(Col) = colName Or OrigColNames(Col) = colName Then
                    ColumnNumber = Col
                    Exit Function
                ElseIf LCase(ColNames(Col)) = LCase(colName) Or LCase(OrigColNames(Col)) = LCase(colName) Then
                    ColumnNumber = Col
                    Exit Function
                End If
            Next Col
        Else
            For Col = 1 To nCols
                If ColNames(Col) = colName Or OrigColNames(Col) = colName Then
                    ColumnNumber = Col
                    Exit Function
                ElseIf LCase(ColNames(Col)) = LCase(colName) Or LCase(OrigColNames(Col)) = LCase(colName) Then
                    ColumnNumber = Col
                    Exit Function
                End If

            Next Col
        End If

        ColumnNumber = 0
    End Function
    ''' <summary>
    ''' An index outside the arrays raises an error that is skipped, leaving the result unassigned.
    ''' </summary>
    Public Function ColumnName(colNo As Integer, Optional bOrig As Boolean = False) As String
        On Error Resume Next
        If VarType(colNo) = vbString Then
            ColumnName = colNo ' It must already be a column name
        Else
            If bOrig Then
                ColumnName = OrigColNames(colNo)
            Else
                ColumnName = ColNames(colNo)
            End If
        End If
    End Function
    ''' <summary>
    ''' Formats the sheet for display: freeze panes, a bold heading row, fixed row heights, number
    ''' formats from the sampled column types and capped column widths. It optionally reports
    ''' progress through modStatus.
    ''' </summary>
    Public Sub FormatSheet(Optional sRow As Integer = 1, Optional sCol As Integer = 1, Optional bFreeze As Boolean = True, Optional Comment As String = "", Optional bFormatColumns As Boolean = True, Optional bFormatRows As Boolean = True, Optional bFormatPrint As Boolean = True, Optional bUI As Boolean = True, Optional bAutosizeColumns As Boolean = False)

        On Error Resume Next
        Dim i As Integer ' Column
        Dim sRange As String ' Excel range
        Dim Wdth As Integer
        Dim bHasFormats As Boolean
        If bUI Then
            modStatus.UpdateStatusPC(aaMsg(2717, "Formatting Output Sheet...", False), -1, -1, "")
        End If
        ' Freeze panes and Goto act on the active window, so the sheet is activated first.
        Activate()
        If bFreeze Then

            ' Panes are frozen below the heading only when the heading is row 1, by selecting the
            ' cell under it and setting FreezePanes.
            If sRow = 1 Then
                Err.Clear()
                AddinModule.ExcelApp.Goto(xlRC(sRow, sCol), True)
                If Err.Number <> 0 Then
                    DebugPrint("FormatSheet.Goto Exception: " & Err.Description)
                End If
                sRange = xlMakeCellRange(sRow + 1, sCol)
                Sheet.Range(sRange).Select()
                AddinModule.ExcelApp.ActiveWindow.FreezePanes = True
            End If
        Else
            ' Unfreezing happens only when the heading is not row 1; with bFreeze False and sRow 1
            ' the pane state is left alone.
            If sRow <> 1 Then
                sRange = xlMakeCellRange(2, sCol)
                Sheet.Range(sRange).Select()
                ' unfreeze panes
                AddinModule.ExcelApp.ActiveWindow.FreezePanes = False
            End If
        End If


        If Comment <> "" Then
            xlAddComment(Sheet, xlMakeCellRange(sRow, sCol), Comment, True)
        End If

        If bFormatRows Then

            ' Bolds the heading row across the current used width, not the cached column count.
            sRange = xlMakeRange(sRow, sCol, sRow, sCol + Sheet.UsedRange.Columns.Count - 1) ' format the ENTIRE column heading row
            Sheet.Range(sRange).Font.Bold = True

            ' format the data rows
            sRange = xlMakeRange(1, 1, endRow, endCol)
            ' Sets a fixed 12.75 height on every row from 1 to endRow.
            Sheet.Range(sRange).Rows.RowHeight = 12.75
        End If

        If bFormatColumns Then
            bHasFormats = False
            ' The data area is selected because format conditions are read and deleted through the
            ' application Selection.
            sRange = xlMakeRange(2, 1, endRow, endCol)
            Sheet.Range(sRange).Select()
            ' Conditions are removed before number formats change and are rebuilt afterwards by
            ' ConditionalFormat, which restores tag highlighting.
            If AddinModule.ExcelApp.Selection.FormatConditions.Count > 0 Then
                ' format conditions already exist on this sheet and must be cleared
                ' before calling ConditionalFormat to avoid incorrect borders
                AddinModule.ExcelApp.Selection.FormatConditions.Delete()
                bHasFormats = True
            End If

            Dim tw As String
            Dim iw As Integer
            For i = 1 To nCols
                If bUI Then
                    modStatus.UpdateStatusPC(aaMsg(2717, "Formatting Output Sheet...", False), i, nCols, aaMsg(2718, " Columns Formatted.", False))
                End If
                ' Formats only the data rows, offset by sCol, so a table placed further right
                ' still maps column i of the schema to sheet column sCol + i - 1.
                sRange = xlMakeColumnRange(sCol + i - 1, FirstDataRow, endRow)
                On Error Resume Next
                ' Numbers with no decimals and text get the general format, numbers with decimals
                ' get a format from xlNumberFormatFromDecs, and dates get xlaDateFormat.
                Select Case ColTypes(i)
                    Case 2
                        If iColDecs(i) = 0 Then
                            Sheet.Range(sRange).NumberFormatLocal = xlGeneralNumberFormat
                        Else
                            Sheet.Range(sRange).NumberFormat = xlNumberFormatFromDecs(iColDecs(i))
                        End If
                    Case 3
                        Sheet.Range(sRange).NumberFormat = xlaDateFormat
                    Case 1
                        Sheet.Range(sRange).NumberFormatLocal = xlGeneralNumberFormat
                End Select
                Dim lrng As String
                lrng = xlMakeColumnRange(sCol + i - 1, 1, endRow)
                ' Autofits each column and then limits any width above 100.
                Sheet.Range(lrng).EntireColumn.AutoFit()
                iw = Sheet.Range(lrng).EntireColumn.ColumnWidth
                If iw > 100 Then
                    Sheet.Columns(i).ColumnWidth = 100
                End If
                On Error GoTo 0

            Next
            ' Tag highlighting is rebuilt only when conditions existed before, so plain sheets do
            ' not gain new rules.
            If bHasFormats Then
                ConditionalFormat()
            End If
        Else
            If bAutosizeColumns Then
                Sheet.Columns.AutoFit()
            End If
        End If

        ' Position the cursor on the top left corner of the sheet
        sRange = xlMakeCellRange(sRow, sCol)
        ' Leaves the cursor on the heading cell; Goto also scrolls there when the heading is not
        ' row 1.
        Sheet.Range(sRange).Select()
        If sRow > 1 Then
            AddinModule.ExcelApp.Goto(xlRC(sRow, sCol), True)
        End If
        If bUI And AddinModule.ExcelApp.ScreenUpdating Then
            modStatus.StatusDone()
        End If

    End Sub
    ''' <summary>
    ''' Does nothing without a tag column. Otherwise it replaces conditional formatting with two
    ''' rules, one for rows whose tag cell holds the indicator and one for all others, applied to
    ''' the whole data area or just the tag column depending on bTagEntireRow. It then sets the tag
    ''' column's font from settings.
    ''' </summary>
    Public Sub ConditionalFormat(Optional bClear As Boolean = False)
        ' Apply tag highlighting to current sheet, if necessary
        Dim toColNo As String
        Dim gr As Integer
        Dim br As Integer
        Dim od As Boolean
        Dim Font As Excel.Font
        If nTagColumn = 0 Then
            Exit Sub
        End If
        On Error Resume Next
        ' The gridline setting decides the rule borders: thin borders when gridlines are shown,
        ' and -4142 (xlNone) when they are hidden.
        od = AddinModule.ExcelApp.ActiveWindow.DisplayGridlines
        On Error GoTo 0
        If od Then
            br = 1 ' Thin
            gr = 15 'black
        Else
            br = -4142 ' None
            gr = 2
        End If

        ' Column letter used to build the rule formulas.
        toColNo = xlColumnLetter(nTagColumn)

        ' Clear any existing conditional formatting rules
        Dim lra As String, lrc As String
        lra = xlMakeRange(2, 1, endRow, endCol) 'data area
        lrc = xlMakeColumnRange(nTagColumn, 2, endRow) 'tag column

        ' Existing rules are removed here only when exactly two are present, the number this
        ' method creates.
        If Range(lra).FormatConditions.Count = 2 Then Range(lra).FormatConditions.Delete()
        If Range(lrc).FormatConditions.Count = 2 Then Range(lrc).FormatConditions.Delete()

        If bTagEntireRow Then ' Highlight Entire Rows
            Sheet.Range(lra).Select()
        Else ' or just tag column
            Sheet.Range(lrc).Select()
        End If

        ' Errors from here on are skipped, so a missing selection or rule leaves later steps
        ' running.
        On Error Resume Next
        ' Always clear any conditional formatting before applying
        ' new formatting
        AddinModule.ExcelApp.Selection.FormatConditions.Delete()
        AddinModule.ExcelApp.Selection.Select()

        ' The formula fixes the column with $ but leaves row 2 relative, and the selection starts
        ' at row 2, so Excel adjusts the row for each cell. For example, with tags in column F, a
        ' cell in row 7 tests $F7.
        AddinModule.ExcelApp.Selection.FormatConditions.Add(Type:=Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Formula1:="=$" & toColNo & "2=" & Chr(34) & xlaTagColumnIndicator() & Chr(34))
        With AddinModule.ExcelApp.Selection.FormatConditions(1).Font
            .colorIndex = xlaTagFontColorIndex(True)
            .Bold = Number2Bool(xlaTagFontWeight(True))
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(1).Borders(Constants.xlLeft)
            .LineStyle = br
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .colorIndex = gr
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(1).Borders(Constants.xlRight)
            .LineStyle = br
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .colorIndex = gr
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(1).Borders(Constants.xlTop)
            .LineStyle = br
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .colorIndex = gr
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(1).Borders(Constants.xlBottom)
            .LineStyle = br
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .colorIndex = gr
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(1).Interior
            .colorIndex = xlaTagInteriorColorIndex(True)
            .PatternColorIndex = xlaTagInteriorColorIndex(True)
            .pattern = Constants.xlBoth
        End With

        ' The second rule is the exact complement of the first, so every row in the range gets one
        ' of the two styles.
        AddinModule.ExcelApp.Selection.FormatConditions.Add(Type:=Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Formula1:="=$" & toColNo & "2<>" & Chr(34) & xlaTagColumnIndicator() & Chr(34))

        With AddinModule.ExcelApp.Selection.FormatConditions(2).Font
            .colorIndex = xlaTagFontColorIndex(False)
            .Bold = Number2Bool(xlaTagFontWeight(False))
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(2).Borders(Constants.xlLeft)
            .LineStyle = br
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .colorIndex = gr
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(2).Borders(Constants.xlRight)
            .LineStyle = br
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .colorIndex = gr
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(2).Borders(Constants.xlTop)
            .LineStyle = br
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .colorIndex = gr
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(2).Borders(Constants.xlBottom)
            .LineStyle = br
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .colorIndex = gr
        End With

        With AddinModule.ExcelApp.Selection.FormatConditions(2).Interior
            .colorIndex = xlaTagInteriorColorIndex(False)
            .PatternColorIndex = xlaTagInteriorColorIndex(False)
            .pattern = Constants.xlBoth
        End With

        ' tag column must be typeless
        ' must have no format to prevent "123' characters from displaying
        Sheet.Range(lrc).HorizontalAlignment = XlHAlign.xlHAlignCenter
        ' Font settings apply directly to the tag cells, not through a rule, so they remain when
        ' rules are deleted.
        Font = Sheet.Range(lrc).Font
        Font.Name = xlaTagColumnFontFace()
        Font.Size = xlaTagColumnFontSize()
        Font.ColorIndex = 2
        Font.Bold = xlaTagColumnFontBold()
        Font.Italic = xlaTagColumnFontItalic()
        If xlaTagColumnFontUnderline() Then
            Font.Underline = XlUnderlineStyle.xlUnderlineStyleSingle
        Else
            Font.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End If
        Font = Nothing

        ' Leaves the selection on the first data cell after the range selections made above.
        Sheet.Range(xlMakeRange(2, 1, 2, 1)).Select()

    End Sub
    ''' <summary>
    ''' Copies, in source order, each column that is a sort key or a listed column, packing them
    ''' left to right on destSheet. It records each column's new position in both lists. For
    ''' example, keys {3} and columns {1, 3} put column 1 in position 1 and column 3 in position 2,
    ''' recorded in both lists.
    ''' </summary>
    Public Sub CopySheetColumns(destSheet As Excel.Worksheet, pKeys As clsSortColumns, pCols As clsColumns)
        Dim Col As Integer
        Dim NewCol As Integer
        Dim i As Integer, j As Integer
        NewCol = 1
        For Col = 1 To nCols
            ' A key column is copied once even when it is also a listed column; the check below
            ' only records its position.
            i = pKeys.IsKey(Col)
            If i > 0 Then
                Range(xlMakeColumnRange(Col, 1, nRows)).Copy(destSheet.Range(xlMakeColumnRange(NewCol, 1, 1)))
                pKeys.NewColumnNo(i) = NewCol
                j = pCols.IsColumn(Col)
                If j > 0 Then
                    pCols.NewColumnNo(j) = NewCol
                End If
                NewCol = NewCol + 1
            Else
                ' Columns that are neither keys nor listed are skipped and take no destination
                ' position.
                j = pCols.IsColumn(Col)
                If j > 0 Then
                    Range(xlMakeColumnRange(Col, 1, nRows)).Copy(destSheet.Range(xlMakeColumnRange(NewCol, 1, 1)))
                    pCols.NewColumnNo(j) = NewCol
                    NewCol = NewCol + 1
                End If
            End If
        Next Col
        ' Both lists are told to apply their recorded new positions after all copies are done.
        pKeys.UpdateColumnNos()
        pCols.UpdateColumnNos()
    End Sub
    ''' <summary>
    ''' Copies the whole used range of this sheet to destSheet, either at the top or below existing
    ''' content. When bActivate is set, it also handles widths, deleting the source and freezing
    ''' panes.
    ''' </summary>
    Public Sub CopySheet(destSheet As Excel.Worksheet, Optional bAppend As Boolean = False, Optional bActivate As Boolean = False, Optional bDeleteSource As Boolean = False, Optional bAutoFitDestColumns As Boolean = False, Optional bFreeze As Boolean = False)
        Dim Row As Integer
        Dim Col As Integer
        Dim sRange As String
        Dim dwsResults As clsWorksheet

        ' A destination whose used range is a single cell is treated as blank. Otherwise one empty
        ' row is left, so a destination using 10 rows receives the copy at row 12.
        If bAppend = True Then
            If destSheet.UsedRange.Rows.Count = 1 And destSheet.UsedRange.Columns.Count = 1 Then ' is the destination sheet blank?
                Row = 1
            Else
                Row = destSheet.UsedRange.Rows.Count + 2
            End If
        Else
            Row = 1
        End If
        Col = 1
        sRange = xlMakeCellRange(Row, Col)
        ' An empty argument makes Range return the block from A1 to the used range size.
        Range("").Copy(destSheet.Range(sRange))

        If bActivate Then

            destSheet.Activate()

            If bAppend Then
                AddinModule.ExcelApp.Goto(xlRC(Row, Col), True)
            End If

            If bAutoFitDestColumns Then
                dwsResults = New clsWorksheet
                dwsResults.Attach(destSheet)
                dwsResults.Range("").Columns.AutoFit()
                dwsResults = Nothing
            Else
                ' Without autofit, widths are copied column by column for the cached column count.
                For Col = 1 To nCols
                    destSheet.Range(xlMakeCellRange(1, Col)).ColumnWidth = Sheet.Range(xlMakeCellRange(1, Col)).ColumnWidth
                Next Col
            End If

            ' After the source is deleted, Sheet is set to Nothing, so this object cannot be used
            ' on it again.
            If bDeleteSource Then
                xlDeleteSheet(Sheet)
                Sheet = Nothing
            End If

            xlFreezeColumnNames(bFreeze)
        End If

    End Sub
    ''' <summary>
    ''' Copies the heading row and every source row whose mask entry is true into one array, writes
    ''' it to destSheet in one assignment, and reapplies the date format. Date cells are converted
    ''' through xlFormatDate, and tag values are blanked.
    ''' </summary>
    Public Sub Copy(bRecordsSelected As Object, destSheet As Excel.Worksheet, sMsg As String, Optional bUI As Boolean = False, Optional bInsert As Boolean = False)
        ' Copies from Current Sheet starting at start column with number of cols to destsheet, using row mask
        On Error Resume Next
        Dim CopyRowCount As Integer
        Dim CopyColCount As Integer
        Dim CopyRow As String
        Dim la As Object
        Dim oa As Object
        Dim Row As Integer, srcRow As Integer
        Dim Col As Integer
        Dim sRange As String
        Dim fromRow As Integer
        Dim toRow As Integer

        ' Reads rows 1 to nRows across all cached columns in one call; a read failure is shown and
        ' nothing is copied.
        la = Sheet.Range(xlMakeRange(1, 1, nRows, nCols)).Value
        If Err.Number <> 0 Then
            jwMsgBox(Err.Description, True)
            Exit Sub
        End If
        ' The output array is sized for every source row, and selected rows are packed at its top.
        oa = xlCreateRangeArray(nRows, nCols)
        If Err.Number <> 0 Then
            jwMsgBox(Err.Description, True)
            Exit Sub
        End If
        If bUI Then
            StatusInit(False)
            modStatus.UpdateStatusPC(sMsg, 0, nRows, "")
        End If
        CopyRowCount = 0
        For srcRow = 1 To nRows
            ' bRecordsSelected is indexed by source row number, and row 1 is always copied, so
            ' CopyRowCount includes the heading.
            If srcRow = 1 Or bRecordsSelected(srcRow) Then
                CopyRowCount = CopyRowCount + 1
                For Col = 1 To nCols
                    ' Date data cells are rewritten as formatted values; the heading row is copied
                    ' as is.
                    If srcRow > 1 And ColTypes(Col) = 3 Then
                        oa(CopyRowCount, Col) = xlFormatDate(la(srcRow, Col))
                    Else
                        oa(CopyRowCount, Col) = la(srcRow, Col)
                    End If
                Next Col
                ' Tags are not carried over, so copied rows arrive untagged.
                If srcRow > 1 And nTagColumn > 0 Then
                    ' Don't copy tag values
                    oa(CopyRowCount, nTagColumn) = ""
                End If
            End If
            If bUI Then
                If srcRow Mod xlaStatusFrequency(nRows) = 0 Then
                    modStatus.UpdateStatusPC(sMsg, srcRow, nRows, "")
                End If

                ' A cancel from the status display ends the copy before anything is written to the
                ' destination.
                If modStatus.bStatusCancel Then
                    If AddinModule.ExcelApp.ScreenUpdating Then
                        StatusDone()
                    End If
                    Exit Sub
                End If
            End If
        Next srcRow
        If bUI Then
            modStatus.UpdateStatusPC(sMsg, nRows, nRows, "")
        End If
        If CopyRowCount = 0 Then
            If bUI Then
                If AddinModule.ExcelApp.ScreenUpdating Then
                    StatusDone()
                End If
                jwMsgBox(aaMsg(2720, "No rows copied.", False), True)
            End If
            Exit Sub
        End If
        ' Placement follows three cases: an empty destination gets the rows at the top, bInsert
        ' pushes existing rows down to make room at the top, and otherwise the rows go after one
        ' blank row. For example, with 10 used rows and 5 copied rows they land in rows 12 to 16.
        If xlDestSheetIsEmpty(destSheet) Then 'blank
            fromRow = 1
            toRow = CopyRowCount

            ' if results sheet was just inserted, then
            ' no need to make room
            CopyRow = xlMakeRange(1, 1, CopyRowCount, nCols)
        Else
            If bInsert Then
                ' Insert DataRowCount blank rows at the top of the existing data 
                xlInsertRows(destSheet, CopyRowCount, 1)

                fromRow = 1
                toRow = CopyRowCount

                ' highlight entire range of copied data
                CopyRow = xlMakeRange(1, 1, CopyRowCount, nCols)
            Else
                fromRow = destSheet.UsedRange.Rows.Count + 2
                toRow = destSheet.UsedRange.Rows.Count + CopyRowCount + 1

                'highlight entire range of copied data
                CopyRow = xlMakeRange(destSheet.UsedRange.Rows.Count + 2, 1, destSheet.UsedRange.Rows.Count + CopyRowCount + 1, nCols)
            End If
        End If
        ' The array is larger than the target range when rows were skipped; Excel writes only the
        ' part that fits, so the unused empty rows are not written.
        destSheet.Range(CopyRow).Value = oa
        ' Date columns are reformatted after writing because values produced by xlFormatDate would
        ' otherwise stay as text.
        For Col = 1 To nCols
            If iColTypes(Col) = 3 Then
                sRange = xlMakeColumnRange(Col, fromRow, toRow)
                ' Dates may have been converted here from "text" format. We MUST
                ' reformat them as dates Or we will revert to text.
                On Error Resume Next
                destSheet.Range(sRange).NumberFormat = xlaDateFormat
                On Error GoTo 0
            End If
        Next Col
        If bUI And AddinModule.ExcelApp.ScreenUpdating Then
            modStatus.StatusDone()
        End If
    End Sub
    ''' <summary>
    ''' Builds a key list from up to three column names and sorts this sheet with it. Names not
    ''' found give column 0 through ColumnNumber.
    ''' </summary>
    Public Sub SortByColumn(c1 As String, Optional c2 As String = "", Optional c3 As String = "", Optional bIncludeOriginalRowNumbers As Boolean = False)
        ' Sort by single column or 3 columns
        Dim Keys As clsSortColumns
        If bIncludeOriginalRowNumbers Then
            CreateOriginalRowColumn(Nothing)
        End If
        ' Lets Excel process pending events after the optional column insert and before the sort.
        adDoEvents(-1)

        Keys = New clsSortColumns
        ' Each key is added with the same second argument of 1, so all three keys share one order
        ' setting.
        Keys.Add(ColumnNumber(c1), 1, "", "")
        If Not c2 = "" Then Keys.Add(ColumnNumber(c2), 1, "", "")
        If Not c3 = "" Then Keys.Add(ColumnNumber(c3), 1, "", "")
        Sort(Keys, False, Nothing, False)
    End Sub
    ''' <summary>
    ''' Puts a heading comment on column Col naming the source book and sheet, then styles rows 2 to
    ''' nRows of that column with a double underline and a fixed font colour.
    ''' </summary>
    Public Sub AddOriginalRowComment(Col As Integer, srcSheet As Excel.Worksheet, Optional dSheet As Excel.Worksheet = Nothing)
        Dim sTxt As String
        If dSheet Is Nothing Then dSheet = Sheet
        sTxt = THISAPP & " " & aaMsg(2289, "OriginalRow", False) & vbLf
        sTxt = sTxt & "From " & srcSheet.Parent.name & "!" & srcSheet.name & vbLf
        sTxt = sTxt & aaMsg(2947, "Double-click a row number in this column to navigate to the row in the original worksheet", False) & vbLf
        ' The comment text ends with a "//" line, the same terminator used by the tagged-items
        ' comment.
        sTxt = sTxt & "//"

        xlAddComment(dSheet, xlMakeCellRange(1, Col), sTxt, True)
        On Error Resume Next
        dSheet.Range(xlMakeRange(2, Col, nRows, Col)).Font.Underline = XlUnderlineStyle.xlUnderlineStyleDouble
        dSheet.Range(xlMakeRange(2, Col, nRows, Col)).Font.Color = 16711680
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Adds an OriginalRow column holding each row's current row number, so a later sort on it puts
    ''' the rows back in their present order. It returns the column number.
    ''' </summary>
    Public Function CreateOriginalRowColumn(Optional srcSheet As Excel.Worksheet = Nothing) As Integer
        Dim oa As Object
        Dim r As Integer
        Dim c As Integer
        'Create and populate an extra column
        'to each row of the Data worksheet
        '
        oa = xlCreateRangeArray(nRows, 1)
        oa(1, 1) = aaMsg(2289, "OriginalRow", False)
        ' Each data row stores its own number (row 2 stores 2), so the values stay meaningful
        ' after other columns are sorted.
        For r = 2 To nRows
            oa(r, 1) = r 'original row
        Next r
        'And Add A New Column To The active Sheet
        c = CreateColumn(aaMsg(2289, "OriginalRow", False), -1)
        'display the new column of data
        On Error Resume Next
        ' CreateColumn has already rerun Init, so c is the column's number after the insert,
        ' placed before any tag column.
        Sheet.Range(xlMakeColumnRange(c, 1, nRows)).Value = oa
        Sheet.Range(xlMakeColumnRange(c, 1, nRows)).NumberFormat = xlLocaleFormat("#,###")
        Sheet.Range(xlMakeCellRange(1, c)).Font.Bold = True
        Sheet.Range(xlMakeCellRange(1, c)).Font.Bold = True
        On Error GoTo 0
        ' The comment names srcSheet when given, otherwise this sheet.
        If srcSheet IsNot Nothing Then
            AddOriginalRowComment(c, srcSheet)
        Else
            AddOriginalRowComment(c, Sheet)
        End If
        adDoEvents(-1)
        CreateOriginalRowColumn = c
    End Function
    ''' <summary>
    ''' Returns non-string values unchanged. Strings are upper-cased, and all spaces and the listed
    ''' punctuation characters are removed. For example, "ab-12 c." becomes "AB-12C." after
    ''' upper-casing and space removal, and "AB12C" after punctuation is dropped.
    ''' </summary>
    Private Function NormalizeKeyColumnValue(oTxt As Object) As Object
        Dim sChar As String
        Dim nChars As Integer
        ' Can only normalize characters, no other data types
        If Not TypeName(oTxt) = "String" Then
            NormalizeKeyColumnValue = oTxt
            Exit Function
        End If
        Dim sTxt As String
        ' Normalize the value passed in by converting to upper case,
        ' and removing spaces and punctuation characters
        sTxt = ""
        On Error Resume Next
        sTxt = oTxt.ToString
        If sTxt = "" Then
            NormalizeKeyColumnValue = ""
            Exit Function
        End If

        ' Upper-casing happens before the character scan, so lower-case letters are never seen by
        ' the loop.
        sTxt = Replace(sTxt.ToUpper(), " ", "") ' migrated for .net compatibility
        nChars = Len(sTxt)
        Dim iStart As Integer
        Dim sOut As String
        sOut = ""
        For iStart = 1 To nChars
            sChar = Mid$(sTxt, iStart, 1) ' Possible input char
            ' Letters, digits and any character not listed, such as accented letters, fall through
            ' and are kept; only the listed punctuation jumps past the append.
            Select Case sChar
                Case "A" To "Z" ' "a" to "z" are converted to upper case
                Case "0" To "9"
                Case "+", "-", "/", "?", ",", ".", "<", ">", ";", ":", "'", """", "[", "]", "{", "}", "\", "|", "=", "_", "(", ")", "&", "^", "%", "$", "#", "@", "!", "~", "`"
                    GoTo skip
                Case Else
            End Select
            sOut = sOut & sChar
skip:
        Next iStart
        NormalizeKeyColumnValue = sOut
    End Function
    ''' <summary>
    ''' Overwrites the column's data cells on the sheet with normalized values; the original text is
    ''' not kept anywhere.
    ''' </summary>
    Private Sub NormalizeKeyColumn(ColNo As Integer)

        On Error Resume Next

        Dim aKeys As Object, i As Integer
        aKeys = Sheet.Range(xlMakeColumnRange(ColNo, 1, nRows)).Value
        ' Normalize key values column
        For i = 2 To nRows
            aKeys(i, 1) = NormalizeKeyColumnValue(aKeys(i, 1))
        Next i
        ' The heading in row 1 is written back unchanged because the loop starts at row 2.
        Sheet.Range(xlMakeColumnRange(ColNo, 1, nRows)).Value = aKeys
    End Sub
    Private Sub NormalizeKeyColumns(Keys As clsSortColumns)
        Dim i As Integer
        For i = 1 To Keys.nKeys
            NormalizeKeyColumn(Keys.ColumnNo(i))
        Next i
    End Sub
    ''' <summary>
    ''' Sorts rows 1 to nRows of this sheet in place, treating row 1 as the heading, optionally
    ''' after adding an OriginalRow column and normalizing the key columns. With zero keys or more
    ''' than six keys, no sort is done.
    ''' </summary>
    Public Sub Sort(Keys As clsSortColumns, Optional bIncludeOriginalRowNumbers As Boolean = False, Optional srcSheet As Excel.Worksheet = Nothing, Optional bNormalizeKeyColumns As Boolean = False)
        ' sorts the entire current worksheet
        Dim sRange As String
        If bIncludeOriginalRowNumbers Then
            CreateOriginalRowColumn(srcSheet)
        End If
        If bNormalizeKeyColumns Then
            NormalizeKeyColumns(Keys)
        End If
        ' The range uses the cached counts, so an OriginalRow column added just above is included
        ' because CreateColumn reran Init.
        sRange = xlMakeRange(1, 1, nRows, nCols)

        On Error Resume Next
        ' Up to three keys sort in one call, each with its column from Keys.ColumnNo and its order
        ' from Keys(n).
        If Keys.nKeys > 0 Then
            Select Case Keys.nKeys
                Case 1
                    Sheet.Range(sRange).Sort(key1:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(1))), order1:=Keys(1), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 2
                    Sheet.Range(sRange).Sort(key1:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(1))), order1:=Keys(1), Key2:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(2))), order2:=Keys(2), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 3
                    Sheet.Range(sRange).Sort(key1:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(1))), order1:=Keys(1), Key2:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(2))), order2:=Keys(2), Key3:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(3))), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                ' Excel sorts on at most three keys per call, so four to six keys take two passes:
                ' keys 4 to 6 first, then keys 1 to 3. This relies on rows tied on the first three
                ' keys keeping the order the first pass gave them.
                Case 4
                    Sheet.Range(sRange).Sort(key1:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(4))), order1:=Keys(4), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                    Sheet.Range(sRange).Sort(key1:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(1))), order1:=Keys(1), Key2:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(2))), order2:=Keys(2), Key3:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(3))), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 5
                    Sheet.Range(sRange).Sort(key1:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(4))), order1:=Keys(4), Key2:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(5))), order2:=Keys(5), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                    Sheet.Range(sRange).Sort(key1:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(1))), order1:=Keys(1), Key2:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(2))), order2:=Keys(2), Key3:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(3))), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 6
                    Sheet.Range(sRange).Sort(key1:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(4))), order1:=Keys(4), Key2:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(5))), order2:=Keys(5), Key3:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(6))), order3:=Keys(6), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                    Sheet.Range(sRange).Sort(key1:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(1))), order1:=Keys(1), Key2:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(2))), order2:=Keys(2), Key3:=Sheet.Range(xlMakeCellRange(2, Keys.ColumnNo(3))), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Builds destination columns from value arrays, with key columns first in key order, then the
    ''' listed columns, then an optional OriginalRow column. It then sorts that block. Because key i
    ''' always lands in destination column i, the sort can use fixed cells A2, B2 and so on.
    ''' </summary>
    Public Sub SortToSheetEX(dSheet As Excel.Worksheet, Keys As clsSortColumns, Columns As clsColumns, Optional bIncludeOriginalRowNumbers As Boolean = False)
        Dim sRange As String
        Dim oa As Object
        Dim r As Integer
        Dim c As Integer
        Dim i As Integer
        Dim col As Integer

        On Error GoTo SortToSheetEXError
        ''if the worksheet called for by the WorkSheets property is missing
        ''Then create it and
        If dSheet Is Nothing Then
            ' Worksheets.Add on the application adds the sheet to the active workbook.
            dSheet = AddinModule.ExcelApp.Worksheets.Add
        End If
        dSheet.Activate()
        On Error GoTo 0

        ' Errors are skipped from here, so a failing column read or write leaves that column
        ' incomplete while the rest continue.
        On Error Resume Next
        c = 0

        ' Each key column goes through ReplaceEmptyCells before writing; date columns get
        ' xlFormatDate text and the date number format.
        For i = 1 To Keys.nKeys
            c = c + 1
            oa = Sheet.Range(xlMakeColumnRange(Keys.ColumnNo(i), 1, nRows)).Value
            ReplaceEmptyCells(oa, nRows, 1)
            If ColTypes(Keys.ColumnNo(i)) = 3 Then ' format date columns in a "readable" way
                For r = 2 To nRows
                    oa(r, 1) = xlFormatDate(oa(r, 1))
                Next r
                dSheet.Range(xlMakeColumnRange(c, 1, nRows)).Value = oa
                dSheet.Range(xlMakeColumnRange(c, 2, nRows)).NumberFormat = xlaDateFormat
            Else
                dSheet.Range(xlMakeColumnRange(c, 1, nRows)).Value = oa
            End If
            oa = Nothing
        Next
        ' Listed columns follow the keys; a column that is both a key and listed is written twice.
        For col = 1 To Columns.nColumns
            c = c + 1
            oa = Sheet.Range(xlMakeColumnRange(Columns.ColumnNo(col), 1, nRows)).Value
            ReplaceEmptyCells(oa, nRows, 1)
            If ColTypes(Columns.ColumnNo(col)) = 3 Then ' format date columns in a "readable" way
                For r = 2 To nRows
                    oa(r, 1) = xlFormatDate(oa(r, 1))
                Next r
                dSheet.Range(xlMakeColumnRange(c, 1, nRows)).Value = oa
                dSheet.Range(xlMakeColumnRange(c, 2, nRows)).NumberFormat = xlaDateFormat
            Else
                dSheet.Range(xlMakeColumnRange(c, 1, nRows)).Value = oa
            End If
            oa = Nothing
        Next

        ' The OriginalRow values are source row numbers, added after all copied columns and
        ' included in the sorted block.
        If bIncludeOriginalRowNumbers Then
            oa = xlCreateRangeArray(nRows, 1)
            oa(1, 1) = aaMsg(2289, "OriginalRow", False)
            For r = 2 To nRows
                oa(r, 1) = r 'original row
            Next r

            dSheet.Range(xlMakeColumnRange(c + 1, 1, nRows)).Value = oa
            AddOriginalRowComment(c + 1, Sheet, dSheet)
            sRange = xlMakeRange(1, 1, nRows, Keys.nKeys + Columns.nColumns + 1)
        Else
            sRange = xlMakeRange(1, 1, nRows, Keys.nKeys + Columns.nColumns)
        End If
        ' Uses the same two-pass scheme as Sort for four to six keys, with fixed destination
        ' columns A to F.
        If Keys.nKeys > 0 Then
            Select Case Keys.nKeys
                Case 1
                    dSheet.Range(sRange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 2
                    dSheet.Range(sRange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 3
                    dSheet.Range(sRange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Key3:=dSheet.Range("C2"), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 4
                    dSheet.Range(sRange).Sort(key1:=dSheet.Range("D2"), order1:=Keys(4), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                    dSheet.Range(sRange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Key3:=dSheet.Range("C2"), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 5
                    dSheet.Range(sRange).Sort(key1:=dSheet.Range("D2"), order1:=Keys(4), Key2:=dSheet.Range("E2"), order2:=Keys(5), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                    dSheet.Range(sRange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Key3:=dSheet.Range("C2"), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 6
                    dSheet.Range(sRange).Sort(key1:=dSheet.Range("D2"), order1:=Keys(4), Key2:=dSheet.Range("E2"), order2:=Keys(5), Key3:=dSheet.Range("F2"), order3:=Keys(6), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                    dSheet.Range(sRange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Key3:=dSheet.Range("C2"), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
            End Select
        End If

SortToSheetEXError:
    End Sub
    ''' <summary>
    ''' Like SortToSheetEX, but it copies with Excel Copy, which keeps formatting, except for
    ''' columns containing formulas, whose values are copied instead. It also carries over each
    ''' source column width.
    ''' </summary>
    Public Sub SortToSheet(dSheet As Excel.Worksheet, Keys As clsSortColumns, Columns As clsColumns, Optional bIncludeOriginalRowNumbers As Boolean = False)
        Dim srange As String
        Dim col As Integer
        Dim colCnt As Integer
        Dim c As Integer

        On Error GoTo SortToSheetError
        ''if the worksheet called for by the WorkSheets property is missing
        ''Then create it and
        If dSheet Is Nothing Then
            dSheet = AddinModule.ExcelApp.Worksheets.Add
        End If
        dSheet.Activate()
        On Error GoTo 0

        Dim iMaxCol As Integer
        Dim v As Object
        Dim r As Integer

        colCnt = 0

        On Error Resume Next

        For c = 1 To Keys.nKeys
            colCnt = colCnt + 1
            ' Formula columns are copied as values so references do not shift when pasted into
            ' other positions.
            If xlAreFormulas(Sheet.Range(xlMakeColumnRange(Keys.ColumnNo(c), 1, nRows))) Then
                dSheet.Range(xlMakeColumnRange(colCnt, 1, nRows)).Value = Sheet.Range(xlMakeColumnRange(Keys.ColumnNo(c), 1, nRows)).Value
            Else
                Sheet.Range(xlMakeColumnRange(Keys.ColumnNo(c), 1, nRows)).Copy(dSheet.Range(xlMakeColumnRange(colCnt, 1, 1)))
            End If
            ' Width is copied from the source column to the destination position.
            dSheet.Range(xlMakeCellRange(1, colCnt)).ColumnWidth = Sheet.Range(xlMakeCellRange(1, Keys.ColumnNo(c))).ColumnWidth
        Next

        For col = 1 To Columns.nColumns
            colCnt = colCnt + 1
            If xlAreFormulas(Sheet.Range(xlMakeColumnRange(Columns.ColumnNo(col), 1, nRows))) Then
                dSheet.Range(xlMakeColumnRange(colCnt, 1, nRows)).Value = Sheet.Range(xlMakeColumnRange(Columns.ColumnNo(col), 1, nRows)).Value
            Else
                Sheet.Range(xlMakeColumnRange(Columns.ColumnNo(col), 1, nRows)).Copy(dSheet.Range(xlMakeColumnRange(colCnt, 1, 1)))
            End If
            dSheet.Range(xlMakeCellRange(1, colCnt)).ColumnWidth = Sheet.Range(xlMakeCellRange(1, Columns.ColumnNo(col))).ColumnWidth
        Next

        On Error GoTo 0

        ' The OriginalRow column holds source row numbers and is sorted with the block, so it
        ' shows where each sorted row came from.
        If bIncludeOriginalRowNumbers Then
            v = xlCreateRangeArray(nRows, 1)
            v(1, 1) = aaMsg(2289, "OriginalRow", False)
            For r = 2 To nRows
                v(r, 1) = r 'original row
            Next r

            dSheet.Range(xlMakeColumnRange(colCnt + 1, 1, nRows)).Value = v
            srange = xlMakeRange(1, 1, nRows, Keys.nKeys + Columns.nColumns + 1)
            AddOriginalRowComment(colCnt + 1, Sheet, dSheet)
        Else
            srange = xlMakeRange(1, 1, nRows, Keys.nKeys + Columns.nColumns)
        End If

        If Keys.nKeys > 0 Then
            Select Case Keys.nKeys
                Case 1
                    dSheet.Range(srange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 2
                    dSheet.Range(srange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 3
                    dSheet.Range(srange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Key3:=dSheet.Range("C2"), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 4
                    dSheet.Range(srange).Sort(key1:=dSheet.Range("D2"), order1:=Keys(4), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                    dSheet.Range(srange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Key3:=dSheet.Range("C2"), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 5
                    dSheet.Range(srange).Sort(key1:=dSheet.Range("D2"), order1:=Keys(4), Key2:=dSheet.Range("E2"), order2:=Keys(5), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                    dSheet.Range(srange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Key3:=dSheet.Range("C2"), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                Case 6
                    dSheet.Range(srange).Sort(key1:=dSheet.Range("D2"), order1:=Keys(4), Key2:=dSheet.Range("E2"), order2:=Keys(5), Key3:=dSheet.Range("F2"), order3:=Keys(6), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
                    dSheet.Range(srange).Sort(key1:=dSheet.Range("A2"), order1:=Keys(1), Key2:=dSheet.Range("B2"), order2:=Keys(2), Key3:=dSheet.Range("C2"), order3:=Keys(3), Header:=Excel.XlYesNoGuess.xlYes, MatchCase:=False)
            End Select
        End If

SortToSheetError:
    End Sub
    ''' <summary>
    ''' Recounts the selected flags for columns 1 to nCols and caches the count in nColsSelected.
    ''' </summary>
    Public Function ColumnsSelectedCount() As Integer
        Dim c As Integer
        nColsSelected = 0
        For c = 1 To nCols
            If bColSelected(c) Then
                nColsSelected = nColsSelected + 1
            End If
        Next c
        ColumnsSelectedCount = nColsSelected
    End Function
    ''' <summary>
    ''' Builds a sheet name from "m1 sheetname m2 m3"; m3 is used only when m2 is given. For
    ''' example, m1 "Sorted", sheet "Sales", m2 "2" gives "Sorted Sales 2".
    ''' </summary>
    Public Function newSheet(m1 As String, Optional m2 As String = "", Optional m3 As String = "") As String
        Dim ShtNm As String
        Dim nm As String
        If m1 = "" Then
            ShtNm = sSheetName
        Else
            ShtNm = m1 & " " & sSheetName
        End If
        If m2 <> "" Then
            ShtNm = ShtNm & " " & m2
            If m3 <> "" Then
                ShtNm = ShtNm & " " & m3
            End If
        End If
        ' Cut to 30 characters, below Excel's 31-character sheet name limit.
        If Len(ShtNm) > 30 Then
            ShtNm = Mid(ShtNm, 1, 30)
        End If
        nm = xlCreateNewSheet(ShtNm, "", False, False, 30, Nothing)
        ' Records the new sheet as the module's selected book and sheet for later calls that read
        ' xlSelectedBook and xlSelectedSheet.
        xlSelectedBook = sBookName
        xlSelectedSheet = nm
        newSheet = nm
    End Function
    ''' <summary>
    ''' Same as newSheet but with the name given directly, cut to 30 characters.
    ''' </summary>
    Public Function CreateSheet(baseName As String) As String
        Dim ShtNm As String
        Dim nm As String
        ShtNm = baseName
        If Len(ShtNm) > 30 Then
            ShtNm = Mid(ShtNm, 1, 30)
        End If
        nm = xlCreateNewSheet(ShtNm, "", False, False, 30, Nothing)
        xlSelectedBook = sBookName
        xlSelectedSheet = nm
        CreateSheet = nm
    End Function
    ''' <summary>
    ''' For date columns, returns the value converted to Date when the conversion succeeds,
    ''' otherwise returns it unchanged; other columns pass through as is.
    ''' </summary>
    Public Function NormalizeValue(c As Integer, v As Object) As Object
        Dim d As Date
        If ColTypes(c) = 3 Then
            On Error Resume Next
            d = v
            If Err.Number = 0 Then
                NormalizeValue = d
                Exit Function
            End If
            NormalizeValue = v
            Exit Function
        End If
        NormalizeValue = v
    End Function
    ''' <summary>
    ''' Asks the user for an output sheet through xlSelectWorksheet and returns the chosen name, or
    ''' an empty string on cancel. The default name is baseName followed by this sheet's name,
    ''' except for the folder listing name.
    ''' </summary>
    Public Function SelectSheet(baseName As String, bAppendSheet As Boolean, Optional Prompt As String = "", Optional bAllowCreate As Boolean = False) As String

        Dim cName As String
        Dim bMustExist As Boolean
        If Prompt = "" Then
            Prompt = aaMsg(1961, "Select Output Sheet", False)
        End If
        If baseName = aaMsg(2110, "Folder Listing", False) Then
            ' Special case for folder listing
            cName = baseName
        Else
            cName = baseName & " " & sSheetName
        End If

        ' Appending passes "@" as the suggested name and does not require the sheet to exist.
        ' Otherwise the sheet must exist unless creation is allowed.
        If bAppendSheet Then
            cName = "@"
            bMustExist = False
        Else
            bMustExist = Not bAllowCreate
        End If

        If xlSelectWorksheet(Prompt, Me, cName, bMustExist, False, bAllowCreate, True, "", "") Then
            SelectSheet = xlSelectedSheet
        Else
            SelectSheet = ""
        End If
    End Function
    ''' <summary>
    ''' Reads one cell into a new clsCellFormat, using its value as both caption and parameter
    ''' before LoadFromRange copies the cell's formatting.
    ''' </summary>
    Public Function CellFormat(r As Integer, c As Integer) As clsCellFormat
        Dim cellRange As Excel.Range
        Dim Cf As clsCellFormat
        cellRange = Sheet.Range(xlMakeCellRange(r, c)).Cells
        Cf = New clsCellFormat
        Cf.Caption = cellRange.Value
        Cf.Param = Cf.Caption
        Cf.LoadFromRange(cellRange)
        CellFormat = Cf

    End Function
    ''' <summary>
    ''' Applies the format to data rows only, from FirstDataRow to endRow; errors such as an invalid
    ''' format are skipped.
    ''' </summary>
    Public Sub FormatColumn(Col As Integer, fmt As String)
        Dim lrange As String
        On Error Resume Next
        lrange = xlMakeColumnRange(Col, FirstDataRow, endRow)
        Sheet.Range(lrange).NumberFormat = fmt
    End Sub
    ''' <summary>
    ''' Autofit is measured on the data rows, but the width applies to the entire column.
    ''' </summary>
    Public Sub AutofitColumn(Col As Integer)
        Dim lrange As String
        lrange = xlMakeColumnRange(Col, FirstDataRow, endRow)
        Sheet.Range(lrange).EntireColumn.AutoFit()
    End Sub
    Public Sub Activate()
        On Error Resume Next
        Sheet.Activate()
    End Sub
    Public Sub AutoFit()
        Range(xlMakeRange(1, 1, nRows, nCols)).Columns.AutoFit()

    End Sub
    Public Function Value(r1 As Integer, c1 As Integer) As Object
        Value = Range(xlMakeCellRange(r1, c1)).Value
    End Function
    Public Function Values(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer) As Object
        Values = Range(xlMakeRange(r1, c1, r2, c2)).Value
    End Function
    ''' <summary>
    ''' Returns a copy of a block of cells in which date data cells are turned into xlFormatDate
    ''' text. Zero arguments default to row or column 1 and to endRow or endCol.
    ''' </summary>
    Public Function ValuesEx(Optional ByVal r1 As Integer = 0, Optional ByVal c1 As Integer = 0, Optional ByVal r2 As Integer = 0, Optional ByVal c2 As Integer = 0) As Object

        Dim rFrom As Integer
        Dim rTo As Integer
        Dim cFrom As Integer
        Dim cTo As Integer
        Dim v As Object
        Dim oa(,) As Object
        Dim r As Integer, c As Integer
        If r1 = 0 Then
            rFrom = 1
        Else
            rFrom = r1
        End If
        If r2 = 0 Then
            rTo = endRow
        Else
            rTo = r2
        End If
        If c1 = 0 Then
            cFrom = 1
        Else
            cFrom = c1
        End If
        If c2 = 0 Then
            cTo = endCol
        Else
            cTo = c2
        End If
        ' The read always runs to endRow and endCol, and values are then picked by offset. For
        ' example, with r1 3, sheet row 3 lands at index 1 of the result, and index 0 stays empty.
        v = Sheet.Range(xlMakeRange(rFrom, cFrom, endRow, endCol)).Value
        ReDim oa(0 To (rTo - rFrom) + 1, 0 To (cTo - cFrom) + 1)
        For r = rFrom To rTo
            For c = cFrom To cTo
                ' The test uses the sheet row, so only a block starting at row 1 keeps its heading
                ' unconverted.
                If r > 1 And ColTypes(c) = 3 Then
                    oa(r - rFrom + 1, c - cFrom + 1) = xlFormatDate(v(r - rFrom + 1, c - cFrom + 1))
                Else
                    oa(r - rFrom + 1, c - cFrom + 1) = v(r - rFrom + 1, c - cFrom + 1)
                End If
            Next c
        Next r
        ValuesEx = oa
    End Function
    ''' <summary>
    ''' Zero row arguments mean row 1 and endRow; the read goes through xlGetSafeRangeValues.
    ''' </summary>
    Public Function ColumnValues(c1 As Integer, Optional ByVal r1 As Integer = 0, Optional ByVal r2 As Integer = 0) As Object
        Dim rFrom As Integer
        Dim rTo As Integer
        If r1 = 0 Then
            rFrom = 1
        Else
            rFrom = r1
        End If
        If r2 = 0 Then
            rTo = endRow
        Else
            rTo = r2
        End If
        ColumnValues = xlGetSafeRangeValues(Sheet.Range(xlMakeColumnRange(c1, rFrom, rTo)))
    End Function
    Public Function ColumnWidth(c As Integer) As Integer
        ColumnWidth = Sheet.Columns(xlMakeEntireColumnRange(c)).ColumnWidth
    End Function
    Public Sub SetColumnWidth(c As Integer, w As Integer)
        Sheet.Columns(xlMakeEntireColumnRange(c)).ColumnWidth = w
    End Sub
    Public Function ColumnFormat(c1 As Integer, Optional ByVal r1 As Integer = 0, Optional ByVal r2 As Integer = 0) As Object
        Dim rFrom As Integer
        Dim rTo As Integer
        If r1 = 0 Then
            rFrom = 1
        Else
            rFrom = r1
        End If
        If r2 = 0 Then
            rTo = endRow
        Else
            rTo = r2
        End If
        ColumnFormat = xlGetRangeFormat(Range(xlMakeColumnRange(c1, rFrom, rTo)))
    End Function
    Public Sub SetColumnFormat(c1 As Integer, fmt As String, Optional ByVal r1 As Integer = 0, Optional ByVal r2 As Integer = 0)
        Dim rFrom As Integer
        Dim rTo As Integer
        If r1 = 0 Then
            rFrom = 1
        Else
            rFrom = r1
        End If
        If r2 = 0 Then
            rTo = endRow
        Else
            rTo = r2
        End If
        On Error Resume Next
        Range(xlMakeColumnRange(c1, rFrom, rTo)).NumberFormat = fmt
    End Sub
    ''' <summary>
    ''' Zero row arguments mean row 1 and endRow, and write failures, such as a size mismatch, are
    ''' skipped.
    ''' </summary>
    Public Sub SetColumnValues(c1 As Integer, Values As Object, Optional ByVal r1 As Integer = 0, Optional ByVal r2 As Integer = 0)
        Dim rFrom As Integer
        Dim rTo As Integer
        If r1 = 0 Then
            rFrom = 1
        Else
            rFrom = r1
        End If
        If r2 = 0 Then
            rTo = endRow
        Else
            rTo = r2
        End If
        On Error Resume Next
        Range(xlMakeColumnRange(c1, rFrom, rTo)).Value = Values
        On Error GoTo 0
    End Sub
    Public Function ColumnFormulas(c1 As Integer, Optional ByVal r1 As Integer = 0, Optional ByVal r2 As Integer = 0) As Object
        Dim rFrom As Integer
        Dim rTo As Integer
        If r1 = 0 Then
            rFrom = 1
        Else
            rFrom = r1
        End If
        If r2 = 0 Then
            rTo = endRow
        Else
            rTo = r2
        End If
        ColumnFormulas = Range(xlMakeColumnRange(c1, rFrom, rTo)).Formula
    End Function
    ''' <summary>
    ''' Writes the tag heading in the column after the last one, updates the counters, then reruns
    ''' Init quietly, which finds the column again by its heading.
    ''' </summary>
    Private Sub CreateTagColumn()
        ' Create tag column to contain row/record tags
        Dim TagCell As String

        TagCell = xlMakeColumnRange(nCols + 1, ColHeadingRow, 1)
        Sheet.Range(TagCell).Value = xlaTagColumnName()
        On Error Resume Next
        Sheet.Range(TagCell).Font.Bold = True
        On Error GoTo 0
        Sheet.Range(TagCell).Columns.AutoFit()

        nCols = nCols + 1
        endCol = endCol + 1

        nTagColumn = nCols
        sTagRange = xlMakeColumnRange(nCols, FirstDataRow, nDataRows)
        ' Init resets nTagColumn and sTagRange from the sheet, so the values set just above are
        ' replaced by what the rescan finds.
        Init(sBookName, sSheetName, False, True, True)
    End Sub
    ''' <summary>
    ''' Reading tags through tagRange creates a tag column first if there is none, so this call can
    ''' change the sheet.
    ''' </summary>
    Public Function TagValues() As Object
        TagValues = tagRange.Value
    End Function
    ''' <summary>
    ''' Writes a full tag column array from row 1 to endRow. Both steps swallow errors, so a
    ''' wrong-sized array or a read-only value fails silently.
    ''' </summary>
    Public Sub SetTagValues(TagValues As Object)
        Try
            ' Row 1 of the array is forced to the tag heading so the write cannot rename the
            ' column and hide it from Init's search.
            TagValues(1, 1) = xlaTagColumnName() ' restore correct column name
        Catch ex As Exception

        End Try
        Try
            tagRange.Value = TagValues
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Creates the tag column when missing, then returns rows 1 to endRow of it.
    ''' </summary>
    Public Function tagRange() As Excel.Range
        If nTagColumn = 0 Then
            CreateTagColumn()
        End If
        tagRange = Range(xlMakeColumnRange(nTagColumn, 1, endRow))
    End Function
    ''' <summary>
    ''' Counts rows 2 to nRows holding the indicator; without a tag column it returns 0 and does not
    ''' create one.
    ''' </summary>
    Public Function TagCount() As Integer
        Dim r As Integer
        Dim oa As Object
        Dim n As Integer
        n = 0
        If nTagColumn > 0 Then
            oa = TagValues()
            For r = 2 To nRows
                If oa(r, 1) = xlaTagColumnIndicator() Then
                    n = n + 1
                End If
            Next r
        End If
        TagCount = n
    End Function
    ''' <summary>
    ''' Stops at the first tagged row. Without a tag column the result is False and no column is
    ''' created.
    ''' </summary>
    Public Function AreTags() As Boolean
        Dim r As Integer
        Dim oa As Object
        Dim n As Integer
        n = 0
        AreTags = False

        If nTagColumn > 0 Then
            oa = TagValues()
            For r = 2 To nRows
                If oa(r, 1) = xlaTagColumnIndicator() Then
                    AreTags = True
                    Exit Function
                End If
            Next r
        End If

    End Function
    ''' <summary>
    ''' Marks rows 2 to endRow whose value in colNo satisfies the comparison with colVal. It never
    ''' clears existing tags, and an unknown operator tags nothing. It reads nTagColumn directly, so
    ''' a tag column must already exist.
    ''' </summary>
    Public Sub TagRowsByColumnValue(colNo As Integer, nType As String, colVal As Object)
        Dim r As Integer
        Dim ta As Object
        Dim ca As Object
        ta = Sheet.Range(xlMakeColumnRange(nTagColumn, 1, endRow)).Value
        ca = Sheet.Range(xlMakeColumnRange(colNo, 1, endRow)).Value
        ' Comparisons use the cell's own type, so text compares with text rules and numbers
        ' compare numerically.
        For r = 2 To endRow
            Select Case nType
                Case "=" ' Equal to
                    If ca(r, 1) = colVal Then
                        ta(r, 1) = xlaTagColumnIndicator()
                    End If
                Case "<>" ' Not equal to
                    If ca(r, 1) <> colVal Then
                        ta(r, 1) = xlaTagColumnIndicator()
                    End If
                Case ">" ' greater than
                    If ca(r, 1) > colVal Then
                        ta(r, 1) = xlaTagColumnIndicator()
                    End If
                Case "<" ' less than
                    If ca(r, 1) < colVal Then
                        ta(r, 1) = xlaTagColumnIndicator()
                    End If
                Case ">=" ' greater than or equal to
                    If ca(r, 1) >= colVal Then
                        ta(r, 1) = xlaTagColumnIndicator()
                    End If
                Case "<=" ' less than or equal to
                    If ca(r, 1) <= colVal Then
                        ta(r, 1) = xlaTagColumnIndicator()
                    End If

            End Select
        Next r
        Sheet.Range(xlMakeColumnRange(nTagColumn, 1, endRow)).Value = ta

    End Sub
    Public Function AppRange(Rng As String) As Excel.Range
        AppRange = AddinModule.ExcelApp.Range(Rng)
    End Function

    ''' <summary>
    ''' An empty argument gives a block anchored at A1 with the same number of rows and columns as
    ''' the used range. Otherwise the address is resolved on this sheet, and errors leave the result
    ''' Nothing.
    ''' </summary>
    Public Function Range(Optional Rng As String = "") As Excel.Range
        On Error Resume Next
        Dim cRng As String

        If Rng = "" Then
            cRng = xlMakeRange(1, 1, Sheet.UsedRange.Rows.Count, Sheet.UsedRange.Columns.Count)
            Range = Sheet.Range(cRng)
        Else
            Range = Sheet.Range(Rng)
        End If
    End Function
    ''' <summary>
    ''' Parameters left at -1 default to row 1, column 1, nRows and nCols.
    ''' </summary>
    Public Function RowRange(Optional ByVal r1 As Integer = -1, Optional ByVal c1 As Integer = -1, Optional ByVal r2 As Integer = -1, Optional ByVal c2 As Integer = -1) As Excel.Range
        If r1 = -1 Then
            r1 = 1
        End If
        If c1 = -1 Then
            c1 = 1
        End If
        If r2 = -1 Then
            r2 = nRows
        End If
        If c2 = -1 Then
            c2 = nCols
        End If
        RowRange = Sheet.Range(xlMakeRange(r1, c1, r2, c2))

    End Function
    Public Function ColumnRange(c As Integer, Optional ByVal r1 As Integer = -1, Optional ByVal r2 As Integer = -1) As Excel.Range
        If r1 = -1 Then
            r1 = 1
        End If
        If r2 = -1 Then
            r2 = nRows
        End If
        ColumnRange = Sheet.Range(xlMakeColumnRange(c, r1, r2))
    End Function
    ''' <summary>
    ''' A zero end row selects a single cell; otherwise the rectangle is selected, and the same
    ''' range is returned.
    ''' </summary>
    Public Function SelectRange(r1 As Integer, c1 As Integer, Optional ByVal r2 As Integer = 0, Optional ByVal c2 As Integer = 0) As Excel.Range

        If r2 = 0 Then
            Range(xlMakeCellRange(r1, c1)).Select()
            SelectRange = Range(xlMakeCellRange(r1, c1))
        Else
            Range(xlMakeRange(r1, c1, r2, c2)).Select()
            SelectRange = Range(xlMakeRange(r1, c1, r2, c2))
        End If

    End Function


    ''' <summary>
    ''' Resets the row and column counts from the used range only; FirstDataRow, nDataRows and the
    ''' column arrays are not touched.
    ''' </summary>
    Public Sub UpdateUsedRange()
        nRows = Sheet.UsedRange.Rows.Count
        endRow = nRows
        nCols = Sheet.UsedRange.Columns.Count
        endCol = nCols
    End Sub

    ''' <summary>
    ''' Removes every tagged data row by sorting tags to the top, filtering on the tag indicator and
    ''' deleting rows from 2 down. It then removes highlighting and the tag column itself. It does
    ''' nothing, apart from an optional message, when no row is tagged.
    ''' </summary>
    Public Sub DeleteTaggedRows( _
        Optional bUI As Boolean = False)

        ' Deletes all tagged rows from Current Sheet
        Dim bDoScreen As Boolean
        Dim hiddenrows As Integer

        If AreTags() = False Then
            If bUI Then
                jwMsgBox(aaMsg(2855, "No tags found", False), True)
            End If
            Exit Sub
        End If

        ' Screen updating is turned off only if it was on, and restored at the end under the same
        ' condition.
        bDoScreen = AddinModule.ExcelApp.ScreenUpdating
        If bDoScreen Then
            xlScreenRefresh(False, False, False)
        End If

        If bUI Then
            modStatus.UpdateStatus(aaMsg(2594, "Deleting Tagged Items...", False), aaMsg(1764, "Please wait...", False), -1)
        End If


        Activate()


        ' Any existing filter is cleared so the tag filter below is the only one applied.
        Sheet.AutoFilterMode = False ' remove autofilter settings
        hiddenrows = TagCount() + 1
        SortByColumn(xlaTagColumnName) ' sort all tagged (True) rows to the top of the sheet

        ' use the tag as an AutoFilter to filter out (hide)
        ' all tagged rows
        Range().AutoFilter(nTagColumn, xlaTagColumnIndicator,
         Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)

        ' Delete tagged rows
        ' Do not display confirmation alert if records are deleted

        AddinModule.ExcelApp.DisplayAlerts = False

        ' With the tag filter on, deleting rows 2 to the end affects the rows left visible, which
        ' are the tagged ones.
        Sheet.Rows("2:" & Sheet.UsedRange.Rows.Count).Select()
        AddinModule.ExcelApp.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)

        Sheet.AutoFilterMode = False ' turn off autofilter settings
        ' The row count shrinks after the delete, so the cached counts are refreshed before the
        ' range-based steps below.
        UpdateUsedRange()

        ' DeleteColumn then reruns Init, so the arrays end up without the tag column.
        Range().FormatConditions.Delete() 'remove tag highlighting
        DeleteColumn(xlaTagColumnName) 'delete tag column
        Sheet.Range("A2").Select()
        AddinModule.ExcelApp.Goto(Sheet.Range("A2"), True)

        ' Alerts are restored so later Excel actions confirm deletions as usual.
        AddinModule.ExcelApp.DisplayAlerts = True

        If bDoScreen Then
            xlScreenRefresh(True, False, False)
        End If


        If bUI And AddinModule.ExcelApp.ScreenUpdating Then
            modStatus.StatusDone()
        End If

    End Sub
    ''' <summary>
    ''' Removes the two tag highlighting rules and deletes the tag column, which discards all tag
    ''' values; it does nothing when no row is tagged.
    ''' </summary>
    Public Sub ClearTags(Optional bUI As Boolean = False)
        ' Removes hightlights and tags
        Dim oSheet As Excel.Worksheet
        Dim sDataRange As String
        ' This local name shadows the sTagRange field, so the field is not changed here.
        Dim sTagRange As String
        Dim bDoScreen As Boolean
 
        If AreTags() = False Then
            ' no tags to clear
            Exit Sub
        End If

        bDoScreen = AddinModule.ExcelApp.ScreenUpdating
        If bDoScreen Then
            xlScreenRefresh(False, False, False)
        End If

        If bUI Then
            modStatus.UpdateStatus(aaMsg(2586, "Clearing Tags...", False), aaMsg(1764, "Please wait...", False), -1)
        End If

        Activate()

        sDataRange = xlMakeRange(2, 1, endRow, endCol) ' the data area is all but the first row
        sTagRange = xlMakeColumnRange(nTagColumn, 2, endRow)
        ' Remove hightlights and tag column
        On Error Resume Next

        ' Rules are removed only when exactly two exist, the number ConditionalFormat creates.
        If Range(sDataRange).FormatConditions.Count = 2 Then Range(sDataRange).FormatConditions.Delete()
        If Range(sTagRange).FormatConditions.Count = 2 Then Range(sTagRange).FormatConditions.Delete()
        ' Deleting the column reruns Init, which resets nTagColumn to zero.
        DeleteColumn(xlaTagColumnName())
        Sheet.Range("A2").Select()
        AddinModule.ExcelApp.Goto(Sheet.Range("A2"), True)

        If bDoScreen Then
            xlScreenRefresh(True, False, False)
        End If


        If bUI And AddinModule.ExcelApp.ScreenUpdating Then
            modStatus.StatusDone()
        End If

    End Sub

    ''' <summary>
    ''' Copies tagged rows to dSheet, or to a sheet the user picks when dSheet is Nothing, and
    ''' leaves a comment on the pasted heading. It then puts the source rows back in their order.
    ''' TagList temporarily replaces the sheet's tags and is undone before returning on every path
    ''' that ends here.
    ''' </summary>
    Public Function CopyTaggedRows(dSheet As Excel.Worksheet, Optional bUI As Boolean = False, Optional TagList As Object = Nothing, Optional bIncludeOriginalRow As Boolean = False) As Boolean

        Dim bDoScreen As Boolean
        Dim dws As Excel.Worksheet
        Dim srcHidden As Integer
        Dim sRngCopy As String
        Dim iDRowCount As Integer
        Dim dwsResults As clsWorksheet
        Dim i As Integer
        Dim c As Integer
        Dim sComment As String
        Dim sCommentRange As String
        Dim saveTagList As Object
        Dim bTagColumnAdded As Boolean
        CopyTaggedRows = False
        ' The sort methods and Range calls act on this sheet, and the destination is activated
        ' only after sorting.
        Activate() ' make sure this is the active sheet for Sort methods
        saveTagList = Nothing
        bTagColumnAdded = False
        ' Existing tags are saved before TagList overwrites them. When there is no tag column,
        ' SetTagValues creates one, and the flag records that it must be deleted again.
        If TagList IsNot Nothing Then
            If nTagColumn > 0 Then
                saveTagList = TagValues() ' save existing tags
            Else
                bTagColumnAdded = True
            End If
            SetTagValues(TagList) ' apply input tag values
        End If

        ' With no tagged rows, the temporary tags are undone and the function returns False.
        If AreTags() = False Then
            If Not TagList Is Nothing Then
                If bTagColumnAdded Then
                    DeleteColumn(xlaTagColumnName())
                Else
                    SetTagValues(saveTagList)
                End If
            ElseIf bUI Then
                jwMsgBox(aaMsg(2855, "No tags found", False), True)
            End If
            Exit Function
        End If


        bDoScreen = AddinModule.ExcelApp.ScreenUpdating
        If bDoScreen Then
            xlScreenRefresh(False, False, False)
        End If


        ' Without a destination sheet, the user chooses one; cancelling undoes the temporary tags
        ' and screen state and returns False.
        If dSheet Is Nothing Then
            ' Add the selected records to a sheet in another workbook
            Dim bAppendCopy As Boolean
            Dim sDestSheet As String
            bAppendCopy = False
            sDestSheet = SelectSheet(aaMsg(2593, "Tagged Items From", False), bAppendCopy, , True)
            If sDestSheet = "" Then
                If Not TagList Is Nothing Then
                    If bTagColumnAdded Then
                        DeleteColumn(xlaTagColumnName())
                    Else
                        SetTagValues(saveTagList)
                    End If
                End If
                If bDoScreen Then
                    xlScreenRefresh(True, False, False)
                End If
                Exit Function
            End If

            xlScreenRefresh(False, False, True)
            xlActivateSelectedSheet("", "")

            dws = AddinModule.ExcelApp.ActiveSheet

        Else
            dws = dSheet
        End If


        If bUI Then
            modStatus.UpdateStatus(aaMsg(2591, "Copying Tagged Items...", False), aaMsg(1764, "Please wait...", False), -1)
        End If

        Sheet.Activate()


        ' Heading plus tagged rows; the sort below moves exactly these rows to the top, so this is
        ' the height of the copy block.
        srcHidden = TagCount() + 1
        ' Passing True adds an OriginalRow column, placed just before the tag column, so the two
        ' last columns are OriginalRow and the tag. With 5 data columns this gives column 6
        ' OriginalRow and column 7 tag.
        SortByColumn(xlaTagColumnName, , , True) 'sort all tagged rows to the top of the sheet
        dws.Activate()
        iDRowCount = dws.UsedRange.Rows.Count
        'copy rows to the top of the destination sheet
        'or reuse header row on sheet just created
        If iDRowCount > 1 Then
            sRngCopy = xlMakeCellRange(iDRowCount + 2, 1)
            ' Copying to nCols - 2 leaves out both OriginalRow and the tag column; nCols - 1 keeps
            ' OriginalRow.
            If bIncludeOriginalRow Then
                sCommentRange = xlMakeRange(1, 1, srcHidden, nCols - 1)
            Else
                sCommentRange = xlMakeRange(1, 1, srcHidden, nCols - 2)
            End If
            Range(sCommentRange).Copy(dws.Range(sRngCopy))
            ' Conditional formatting is removed from the destination's existing rows so tag
            ' highlighting does not carry over.
            sRngCopy = xlMakeRange(1, 1, iDRowCount, dws.UsedRange.Columns.Count)
            dws.Range(sRngCopy).FormatConditions.Delete()
            sRngCopy = xlMakeCellRange(iDRowCount + 2, 1)
            'these rows  will be deleted so
            'Referencing may produce incorrect comments
            i = iDRowCount + 2
            ' Counts data rows pasted after one blank row. For example, 10 existing rows and a
            ' 4-row block pasted at rows 12 to 15 give 15 - 10 - 2 = 3.
            iDRowCount = dws.UsedRange.Rows.Count - iDRowCount - 2
        Else
            'copy entire column header row including the original row number column
            If bIncludeOriginalRow Then
                sCommentRange = xlMakeRange(1, 1, srcHidden, nCols - 1)
            Else
                sCommentRange = xlMakeRange(1, 1, srcHidden, nCols - 2)
            End If
            ' On a blank destination the block starts at A1, and widths are copied for the data
            ' columns.
            Range(sCommentRange).Copy(dws.Range("A1"))

            For c = 1 To nCols - 2
                dws.Range(xlColumnLetter(c) & "1").ColumnWidth = Range(xlColumnLetter(c) & "1").ColumnWidth
            Next

            ' Eliminate Formatting
            sRngCopy = xlMakeRange(1, 1, dws.UsedRange.Rows.Count, dws.UsedRange.Columns.Count)
            dws.Range(sRngCopy).FormatConditions.Delete()
            sRngCopy = "A1"
            i = 1
            ' A blank destination reports a used row count of 1, so a 4-row block gives 4 - 1 = 3
            ' data rows.
            iDRowCount = dws.UsedRange.Rows.Count - iDRowCount
        End If

        ' The comment goes on the first pasted cell and records the source sheet and the data row
        ' count.
        sComment = THISAPP & " " & aaMsg(2593, "Tagged Items From", False) & " " & sSheetName & vbLf
        sComment = sComment & aaMsg(1796, "# Rows: ", False) & CType(iDRowCount, String) & vbLf
        sComment = sComment & "//" 'separate display lines from range address.

        xlDeleteComment(dws, sRngCopy) ' remove any previous comments
        xlAddComment(dws, sRngCopy, sComment, True)

        xlGoto(i, 1, False, True)

        ' Sorting on OriginalRow restores the source's row order before that helper column is
        ' deleted.
        SortByColumn(aaMsg(2289, "OriginalRow", False)) 'sort to normal sequencing
        DeleteColumn(aaMsg(2289, "OriginalRow", False)) 'delete the original row number
        ' The source is reactivated around the column delete so its screen state matches, and the
        ' destination is left active.
        If Not TagList Is Nothing Then
            If bTagColumnAdded Then
                Sheet.Activate()
                DeleteColumn(xlaTagColumnName())
                dws.Activate()
            Else
                SetTagValues(saveTagList)
            End If

        End If
        If bDoScreen Then
            xlScreenRefresh(True, False, False)
        End If


        If bUI And AddinModule.ExcelApp.ScreenUpdating Then
            modStatus.StatusDone()
        End If

        CopyTaggedRows = True

    End Function
    ''' <summary>
    ''' Copies tagged rows with CopyTaggedRows and, if that succeeds, deletes them from this sheet.
    ''' </summary>
    Public Function MoveTaggedRows(dSheet As Excel.Worksheet, Optional bUI As Boolean = False) As Boolean
        Dim bDoScreen As Boolean
        Dim dws As Excel.Worksheet
        MoveTaggedRows = False
        If AreTags() = False Then
            If bUI Then
                jwMsgBox(aaMsg(2855, "No tags found", False), True)
            End If
            Exit Function
        End If
        bDoScreen = AddinModule.ExcelApp.ScreenUpdating
        If bDoScreen Then
            xlScreenRefresh(False, False, False)
        End If
        ' CopyTaggedRows ends with the destination active, which is why the active sheet is taken
        ' as the destination here.
        If CopyTaggedRows(dSheet, bUI) Then
            dws = AddinModule.ExcelApp.ActiveSheet 'this should be the destination sheet
            xlScreenRefresh(False, False, True)
            DeleteTaggedRows(bUI)
            dws.Activate()
            dws = Nothing
            If bUI Then
                modStatus.StatusDone()
            End If
        End If
        If bDoScreen Then
            xlScreenRefresh(True, False, False)
        End If
        MoveTaggedRows = True

    End Function
    ''' <summary>
    ''' Formats the tagged data rows in place using settings saved under "Settings", optionally
    ''' hiding columns named in ColumnList during formatting. It then restores row order and removes
    ''' helper columns. TagList works as in CopyTaggedRows.
    ''' </summary>
    Public Function FormatTaggedRows(Optional bUI As Boolean = False, Optional TagList As Object = Nothing, Optional ColumnList As Object = Nothing) As Boolean

        'Select All Tagged Rows in Current Sheet

        Dim bDoScreen As Boolean
        Dim tagCol As Integer
        Dim br As Integer 'line style for borders
        Dim linecolor As Integer 'color value for borders
        Dim c As Integer, i As Integer
        Dim TagRng As String
        Dim FormatRange As Excel.Range
        Dim saveTagList As Object
        Dim bTagColumnAdded As Boolean
        Dim bHasGridLines As Boolean

        FormatTaggedRows = False
        Activate()
        saveTagList = Nothing
        bTagColumnAdded = False
        ' TagList handling matches CopyTaggedRows: existing tags are saved, or the flag records
        ' that a tag column was created for this call.
        If TagList IsNot Nothing Then
            If nTagColumn > 0 Then
                saveTagList = TagValues() ' save existing tags
            Else
                bTagColumnAdded = True
            End If
            SetTagValues(TagList) ' apply input tag values
        End If
        If AreTags() = False Then
            If Not TagList Is Nothing Then
                If bTagColumnAdded Then
                    DeleteColumn(xlaTagColumnName())
                Else
                    SetTagValues(saveTagList)
                End If
            End If
            Exit Function
        End If

        bDoScreen = AddinModule.ExcelApp.ScreenUpdating
        If bDoScreen Then
            xlScreenRefresh(False, False, False)
        End If


        On Error Resume Next
        ' Get gridline setting
        bHasGridLines = AddinModule.ExcelApp.ActiveWindow.DisplayGridlines
        On Error GoTo 0
        ' The gridline setting decides the borders, as in ConditionalFormat: thin when gridlines
        ' show, -4142 (xlNone) when they are hidden.
        If bHasGridLines Then
            br = 1 ' Thin
            linecolor = 15 'black
        Else
            br = -4142 ' None
            linecolor = 2
        End If

        If bUI Then
            modStatus.UpdateStatus(aaMsg(2853, "Formatting Tagged Items...", False), aaMsg(1764, "Please wait...", False), -1)
        End If


        Sheet.AutoFilterMode = False
        ' The OriginalRow column added here is sorted on and deleted at the end, so row order is
        ' unchanged afterwards.
        SortByColumn(xlaTagColumnName, , , True) 'sort all tagged rows to the top
        ' The filter leaves the tagged rows visible; the current selection is kept so it can be
        ' reselected after formatting.
        Range().AutoFilter(nTagColumn, xlaTagColumnIndicator, Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)
        FormatRange = AddinModule.ExcelApp.Selection

        ' Hide the listed columns
        If Not ColumnList Is Nothing Then
            ' ColumnList(0) holds the count of names, and entries 1 to that count are column names
            ' resolved through ColumnNumber.
            For c = 1 To ColumnList(0)
                'Then Hide this column
                Me.Range(xlMakeColumnRange(ColumnNumber(ColumnList(c)), 1, 1)).EntireColumn.Hidden = True
            Next c
        End If

        ' After the sort, the tagged rows are rows 2 to TagCount()+1. The range stops one column
        ' short of endCol, leaving out the last column.
        TagRng = xlMakeRange(2, 1, TagCount() + 1, endCol - 1)
        ' format sheet - data rows only, show gridlines if setting is turned on
        On Error Resume Next
        ' Each setting falls back to the current font of cell A2 when no saved value exists.
        Range(TagRng).Font.Name = xlaGetSetting("Settings", "FormatTaggedRowsFontName", Sheet.Range("A2").Font.Name, False)
        Range(TagRng).Font.Size = xlaGetSetting("Settings", "FormatTaggedRowsFontSize", Sheet.Range("A2").Font.Size, False)
        Range(TagRng).Font.Bold = Number2Bool(CInt(xlaGetSetting("Settings", "FormatTaggedRowsFontBold", Sheet.Range("A2").Font.Bold, True)))
        Range(TagRng).Font.Italic = Number2Bool(CInt(xlaGetSetting("Settings", "FormatTaggedRowsFontItalic", Sheet.Range("A2").Font.Italic, True)))
        Range(TagRng).Font.ColorIndex = xlaGetSetting("Settings", "FormatTaggedRowsForeground", 2, True)
        Range(TagRng).Interior.ColorIndex = xlaGetSetting("Settings", "FormatTaggedRowsBackground", 15, True)
        'Borders
        Range(TagRng).Borders(Constants.xlLeft).LineStyle = br 'left border
        Range(TagRng).Borders(Constants.xlLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        Range(TagRng).Borders(Constants.xlLeft).ColorIndex = linecolor
        Range(TagRng).Borders(Constants.xlRight).LineStyle = br 'right border
        Range(TagRng).Borders(Constants.xlRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        Range(TagRng).Borders(Constants.xlRight).ColorIndex = linecolor
        Range(TagRng).Borders(Constants.xlTop).LineStyle = br 'top border
        Range(TagRng).Borders(Constants.xlTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        Range(TagRng).Borders(Constants.xlTop).ColorIndex = linecolor
        Range(TagRng).Borders(Constants.xlBottom).LineStyle = br 'bottom border
        Range(TagRng).Borders(Constants.xlBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        Range(TagRng).Borders(Constants.xlBottom).ColorIndex = linecolor

        ' Restore hidden columns
        If Not ColumnList Is Nothing Then
            'Go Through the List of hidden columns and show them
            For c = 1 To ColumnList(0)
                'Then Unhide this column
                Me.Range(xlMakeColumnRange(Me.ColumnNumber(ColumnList(c)), 1, 1)).EntireColumn.Hidden = False
            Next c
        End If
        ' Row heights are refit after the font changes.
        Range(TagRng).Rows.AutoFit()
        FormatRange.Select()
        On Error GoTo 0

        ' The filter must be off before sorting back, or the sort would see only the visible rows.
        Sheet.AutoFilterMode = False '(Turn off the last autofilter)
        SortByColumn(aaMsg(2289, "OriginalRow", False))
        DeleteColumn(aaMsg(2289, "OriginalRow", False))
        If Not TagList Is Nothing Then
            If bTagColumnAdded Then
                DeleteColumn(xlaTagColumnName())
            Else
                SetTagValues(saveTagList)
            End If
        End If
        If bDoScreen Then
            xlScreenRefresh(True, False, False)
        End If

        If bUI And AddinModule.ExcelApp.ScreenUpdating Then
            modStatus.StatusDone()
        End If
        FormatTaggedRows = True
    End Function
    ''' <summary>
    ''' Selects all tagged rows as one union range, leaving out the last column. A cancel from the
    ''' status display stops the scan early and selects what was found so far.
    ''' </summary>
    Public Function SelectTaggedRows(Optional bUI As Boolean = False) As Boolean

        'Select All Tagged Rows in Current Sheet

        Dim bDoScreen As Boolean
        Dim rcnt As Integer
        Dim r As Integer
        Dim ta As Object
        Dim rng As Excel.Range
        SelectTaggedRows = False
        If AreTags() = False Then
            If bUI Then
                jwMsgBox(aaMsg(2855, "No tags found", False), True)
            End If
            Exit Function
        End If

        bDoScreen = AddinModule.ExcelApp.ScreenUpdating
        If bDoScreen Then
            xlScreenRefresh(False, False, False)
        End If
        If bUI Then
            modStatus.UpdateStatus(aaMsg(2584, "Selecting tagged items...", False), aaMsg(1764, "Please wait...", False), -1)
        End If

        Activate()

        ' Tags are read once as an array and indexed by sheet row.
        ta = TagValues()

        rng = Nothing
        rcnt = 0
        For r = 2 To nRows
            If ta(r, 1) = xlaTagColumnIndicator Then
                If rcnt = 0 Then
                    ' The first tagged row starts the range, and each later one is joined with
                    ' Application.Union.
                    rng = Range(xlMakeRange(r, 1, r, nCols - 1))
                Else
                    rng = AddinModule.ExcelApp.Union(Arg1:=rng, Arg2:=Range(xlMakeRange(r, 1, r, nCols - 1)))
                End If
                rcnt = rcnt + 1
            End If
            If bUI Then
                If r Mod xlaStatusFrequency(endRow) = 0 Then
                    modStatus.UpdateStatusPC(aaMsg(2584, "Selecting tagged items...", False), r, endRow, "")
                End If
                ' Cancelling only ends the scan; the selection and cleanup below still run.
                If modStatus.bStatusCancel() Then
                    Exit For
                End If
            End If
        Next r
        rng.Select()

        If bDoScreen Then
            xlScreenRefresh(True, False, False)
        End If


        If bUI And AddinModule.ExcelApp.ScreenUpdating Then
            modStatus.StatusDone()
        End If

        SelectTaggedRows = True

    End Function

    ''' <summary>
    ''' Moves the selection to a tagged row relative to the current selection row, or beeps when
    ''' none is found. Options outside 0 to 3 always beep.
    ''' </summary>
    Public Sub FindTaggedRows(ByVal tagOption As Integer)
        ' Tag Options:
        '       0 = first tagged row in column
        '       1 = next tagged row after current row
        '       2 = previous tagged row before current row
        '       3 = last tagged row in column

        If AreTags() = False Then
            jwMsgBox(aaMsg(2855, "No tags found", False), True)
            Exit Sub
        End If

        Dim r0 As Integer
        Dim c0 As Integer
        Dim r As Integer
        Dim tagrow As Integer

        ' r0 is the first row of the current selection, so "next" and "previous" count from the
        ' top of a multi-row selection.
        With CType(AddinModule.ExcelApp.Selection, Excel.Range)
            r0 = .Row
            c0 = .Column
            Dim tags As Object
            tags = TagValues()
            tagrow = 0
            Select Case tagOption
                Case 0
                    For r = 2 To endRow
                        If tags(r, 1) = xlaTagColumnIndicator() Then
                            tagrow = r
                            Exit For
                        End If
                    Next r
                Case 1
                    For r = r0 + 1 To endRow
                        If tags(r, 1) = xlaTagColumnIndicator() Then
                            tagrow = r
                            Exit For
                        End If
                    Next r
                Case 2
                    ' Stops at row 2 so the heading row is never treated as a tag.
                    For r = r0 - 1 To 2 Step -1
                        If tags(r, 1) = xlaTagColumnIndicator() Then
                            tagrow = r
                            Exit For
                        End If
                    Next r
                Case 3
                    For r = endRow To 2 Step -1
                        If tags(r, 1) = xlaTagColumnIndicator() Then
                            tagrow = r
                            Exit For
                        End If
                    Next r
            End Select
            ' A tagrow of zero means no match, since data rows start at 2.
            If tagrow Then
                Sheet.Range(xlMakeCellRange(tagrow, 1)).EntireRow.Select()
                AddinModule.ExcelApp.Goto(xlRC(tagrow, 1), True)
            Else
                Beep()
            End If

        End With

    End Sub
    ''' <summary>
    ''' Flips every tag in rows 2 to endRow: indicator cells become empty, and every other value,
    ''' including stray text, becomes the indicator. Highlighting is then rebuilt.
    ''' </summary>
    Public Sub InvertTaggedRows()
        ' Invert all tags in current worksheet
        Dim od As Boolean
        Dim ot As Object
        Dim tt As String
        Dim r As Integer
        od = AddinModule.ExcelApp.ScreenUpdating
        If od Then
            xlScreenRefresh(False, False, False)
        End If
        ot = TagValues()
        tt = xlaTagColumnIndicator() ' get tag value that denotes tagged rows
        ' Runs to endRow, so with no tag column TagValues first creates one and every data row
        ' ends up tagged.
        For r = 2 To endRow
            If ot(r, 1) = tt Then
                ot(r, 1) = "" 'untag the row
            Else
                ot(r, 1) = tt ' tag untagged rows
            End If
        Next r
        SetTagValues(ot)
        ' Highlighting rules are rebuilt because the tag values they test have all changed.
        ConditionalFormat(False) ' reset highlighting as tag values have been changed
        If od Then
            xlScreenRefresh(True, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Each insert goes at the same row, pushing earlier inserts down, so n passes leave n blank
    ''' rows just above Before.
    ''' </summary>
    Public Sub InsertRows(ByVal Before As Integer, n As Integer)

        ' Inserts blank rows before the row index inputed
        Dim r As Integer
        ' Refreshes the cached row counts after the inserts; the column arrays stay as they were.
        For r = 1 To n
            Range(xlMakeCellRange(Before, 1)).EntireRow.Insert(XlDirection.xlDown)
        Next r
        UpdateUsedRange()
    End Sub
    Public Function OriginalName(colName As String) As String
        'converts the normalized Ms-Excel column name of the
        'currently selected Worksheet
        'into the original data source column name
        Dim C As Integer
        ' A name that is not found is returned unchanged rather than as an empty string.
        C = ColumnNumber(colName, True)
        If C > 0 Then
            OriginalName = OrigColNames(C)
        Else
            OriginalName = colName
        End If
    End Function

    ''' <summary>
    ''' True only when the cached shape is exactly one row by one column.
    ''' </summary>
    Public Function IsBlankWorksheet() As Boolean
        IsBlankWorksheet = False
        If nRows = 1 And nCols = 1 Then
            IsBlankWorksheet = True
        End If
    End Function

    ''' <summary>
    ''' Default property, so indexing the object directly returns the raw heading of that column
    ''' number.
    ''' </summary>
    Default Public ReadOnly Property sOrigColNames(i As Integer) As String
        Get
            sOrigColNames = OrigColNames(i)
        End Get
    End Property
    Public Property sColNames(i As Integer) As String
        Get
            sColNames = ColNames(i)
        End Get
        Set(ByVal value As String)
            ColNames(i) = value
        End Set
    End Property
    ''' <summary>
    ''' With a tag column, only columns 1 to nCols-1 return their stored type, and any other index,
    ''' including the tag column, returns 0. Without one, an index out of range returns 1, the text
    ''' type.
    ''' </summary>
    Public Property iColTypes(i As Integer) As Integer
        Get
            If nTagColumn Then
                If i > 0 And i < nCols Then
                    iColTypes = ColTypes(i)
                End If
            Else
                If i > 0 And i <= nCols Then
                    iColTypes = ColTypes(i)
                Else
                    iColTypes = 1
                End If
            End If
        End Get
        Set(ByVal value As Integer)
            ColTypes(i) = value
        End Set
    End Property
    Public Property iColDecs(i As Integer) As Integer
        Get
            iColDecs = ColDecs(i)
        End Get
        Set(ByVal value As Integer)
            ColDecs(i) = value
        End Set
    End Property
    Public Property sNumberFormat(i As Integer) As String
        Get
            sNumberFormat = NumberFormat(i)
        End Get
        Set(ByVal value As String)
            NumberFormat(i) = value
        End Set
    End Property
    Public Property bColSelected(i As Integer) As Boolean
        Get
            bColSelected = ColSelected(i)
        End Get
        Set(ByVal value As Boolean)
            ColSelected(i) = value
        End Set
    End Property


End Class
