' Buffers cell values in an in-memory array and writes each block to a worksheet range in one
' assignment. Init (or wksInit/wksInitEx, which call it with a 1000-row buffer at row 1, column 1)
' allocates the buffers. The Write* methods fill the buffer at row r - baseRec and record each
' column's value type. Flush/FlushEx write the block at destRow, apply date or per-column number
' formats, then advance destRow and baseRec and reallocate. The wks* layer tracks a current
' absolute row, counts rows dropped past the sheet limit, and queues range formats in WksFmt to
' apply after each flush.
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel

Friend Class clsExcelWriter
    'PURPOSE
    '   This module supports fast write to Excel
    Public bOpen As Boolean
    ''' <summary>
    ''' Buffer capacity in rows; reaching it makes the next write flush first.
    ''' </summary>
    Public nRecsInBuffer As Integer
    ''' <summary>
    ''' Rows counted since the last flush; sets the height of the range Flush writes, so a count of
    ''' zero makes Flush do nothing.
    ''' </summary>
    Public curRecCount As Integer
    ''' <summary>
    ''' Absolute row number already flushed; buffer row = r - baseRec.
    ''' </summary>
    Public baseRec As Integer
    Public nCols As Integer 'number of columns in output
    Public v As Object      'records as variant array
    ''' <summary>
    ''' Per-cell flag indexed like v: Boolean from WriteRow/WriteCell, the format string from
    ''' WriteCellEx; FlushFormats treats True entries as bold requests.
    ''' </summary>
    Public f(,) As Object      'format flags
    ''' <summary>
    ''' Only row 1 is used: per column, the type letter (D, S, N) of the last non-Nothing value
    ''' written; Flush acts only on "D".
    ''' </summary>
    Public ty(,) As Object    'format type
    ''' <summary>
    ''' Only row 1 is used: per column, the last non-empty NumberFormatLocal string given to
    ''' WriteCellEx, applied by FlushEx to that block.
    ''' </summary>
    Public colFmt(,) As Object
    Public destSheet As Microsoft.Office.Interop.Excel.Worksheet
    ''' <summary>
    ''' Top-left target cell of the next flush; destRow moves down by each flushed block.
    ''' </summary>
    Public destRow As Integer
    Public destCol As Integer
    ''' <summary>
    ''' Growth step for the WksFmt queue.
    ''' </summary>
    Private Const WksBlockSize As Integer = 512
    Private WksFmtSize As Integer
    Private nWksFmt As Integer
    ''' <summary>
    ''' Queue of pending range formats, used from index 1 because nWksFmt is incremented before each
    ''' store.
    ''' </summary>
    Private WksFmt() As wksFmtType
    ''' <summary>
    ''' Absolute sheet row that wksWriteCell/wksWriteCellEx write to.
    ''' </summary>
    Public wksRow As Integer
    Public wksCol As Integer
    ''' <summary>
    ''' Set once wksRow reaches the row limit; after that wksNextRow only counts truncated rows.
    ''' </summary>
    Public wksFull As Boolean
    Public wksTruncCount As Integer

    ''' <summary>
    ''' One queued format: Rng is a range address string; entries with autofit set ignore the other
    ''' fields.
    ''' </summary>
    Public Structure wksFmtType
        Dim Rng
        Dim bold As Boolean
        Dim align
        Dim fmt
        Dim autofit As Boolean
    End Structure

    ''' <summary>
    ''' Allocates fresh buffers and resets counters. ReDim upper bounds are inclusive, so 1-based
    ''' row and column indexing fits. It always returns True.
    ''' </summary>
    Public Function Init(ByVal nRecs2Buffer As Integer, ByVal nColumns As Integer, ByVal dSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal dRow As Integer, ByVal dCol As Integer) As Boolean
        Init = False
        bOpen = True
        v = xlCreateRangeArray(nRecs2Buffer, nColumns)
        ReDim f(nRecs2Buffer, nColumns)
        ReDim ty(1, nColumns) 'initializes (nColumns+1) elements in array (extra element indexed 0)
        ReDim colFmt(1, nColumns) 'initializes (nColumns+1) elements in array (extra element indexed 0)
        nRecsInBuffer = nRecs2Buffer
        nCols = nColumns
        curRecCount = 0
        baseRec = 0
        destSheet = dSheet
        destRow = dRow
        destCol = dCol

        Init = True
    End Function

    ''' <summary>
    ''' Writes any buffered rows with FlushEx and releases the buffers. Clearing bOpen turns later
    ''' write and flush calls into no-ops.
    ''' </summary>
    Public Sub FinishEx()
        If Not bOpen Then Exit Sub
        FlushEx()
        v = Nothing
        f = Nothing
        ty = Nothing
        colFmt = Nothing
        bOpen = False
    End Sub
    ''' <summary>
    ''' Same as FinishEx, but flushes with Flush, which formats date columns instead of applying
    ''' colFmt.
    ''' </summary>
    Public Sub Finish()
        If Not bOpen Then Exit Sub
        Flush()
        v = Nothing
        f = Nothing
        ty = Nothing
        colFmt = Nothing
        bOpen = False
    End Sub
    ''' <summary>
    ''' Stores one row of values at absolute row r. The full-buffer check runs before counting, so
    ''' with 1000 buffered rows, writing row 1001 flushes first; baseRec becomes 1000, and r0 = 1.
    ''' </summary>
    Public Sub WriteRow(ByVal r As Integer, ByVal vRow As Object, ByVal nColumns As Integer, Optional ByVal fmt As Boolean = False)
        If Not bOpen Then Exit Sub
        If curRecCount = nRecsInBuffer Then Flush()
        curRecCount = curRecCount + 1
        Dim i As Integer
        Dim tyTemp As String
        Dim r0 As Integer
        r0 = r - baseRec
        ' An out-of-range row is still counted above, so it flushes as an empty row.
        If (r0 < 1 Or r0 > nRecsInBuffer) Then Exit Sub
        For i = 1 To nColumns
            If vRow(i) IsNot Nothing Then
                tyTemp = TypeName(vRow(i))

                ' Dates are converted by xlFormatDate and the column is marked D, so Flush later
                ' gives the whole column's block xlaDateFormat.
                If tyTemp = "Date" Then
                    v(r0, i) = xlFormatDate(vRow(i))
                    ty(1, i) = "D" 'date
                ElseIf tyTemp = "String" Then
                    v(r0, i) = vRow(i)
                    ty(1, i) = "S" 'string
                Else
                    v(r0, i) = vRow(i)
                    ty(1, i) = "N" 'number
                End If
            Else
                ' Nothing is stored as is and leaves the column's type letter unchanged.
                v(r0, i) = vRow(i)
            End If
            f(r0, i) = fmt
        Next i

    End Sub
    ''' <summary>
    ''' Same as WriteRow, but reads row sourceRow of a 2-D source. It sets no format flags in f.
    ''' </summary>
    Public Sub WriteRowFromCells(ByVal r As Integer, ByVal sourceRow As Integer, ByRef cells As Object, ByVal nColumns As Integer)
        If Not bOpen Then Exit Sub
        If curRecCount = nRecsInBuffer Then Flush()
        curRecCount = curRecCount + 1
        Dim i As Integer
        Dim tyTemp As String
        Dim r0 As Integer
        r0 = r - baseRec
        If (r0 < 1 Or r0 > nRecsInBuffer) Then Exit Sub
        For i = 1 To nColumns
            If cells(sourceRow, i) IsNot Nothing Then
                tyTemp = TypeName(cells(sourceRow, i))
                If tyTemp = "Date" Then
                    v(r0, i) = xlFormatDate(cells(sourceRow, i))
                    ty(1, i) = "D" 'date
                ElseIf tyTemp = "String" Then
                    v(r0, i) = cells(sourceRow, i)
                    ty(1, i) = "S" 'string
                Else
                    v(r0, i) = cells(sourceRow, i)
                    ty(1, i) = "N" 'number
                End If
            Else
                v(r0, i) = cells(sourceRow, i)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' WriteCell and WriteCellEx do not advance the count, so each row of cells must be followed by
    ''' NextRow or the row is never flushed.
    ''' </summary>
    Public Sub NextRow()
        curRecCount = curRecCount + 1
    End Sub
    Public Sub WriteCellEx(ByVal r As Integer, ByVal Col As Integer, ByVal vCell As Object, ByVal fmt As String)
        If Not bOpen Then Exit Sub
        ' Stops buffering once more rows than xlaMaxRows() - 2 have been counted.
        If curRecCount > xlaMaxRows() - 2 Then Exit Sub
        ' The flush happens before the store, so the next row lands at r0 = 1 of the fresh buffer.
        If curRecCount = nRecsInBuffer Then FlushEx()
        Dim r0 As Integer
        Dim tyTemp As String
        r0 = r - baseRec
        If (r0 < 1 Or r0 > nRecsInBuffer) Then Exit Sub
        If vCell IsNot Nothing Then
            tyTemp = TypeName(vCell)
            If tyTemp = "Date" Then
                v(r0, Col) = xlFormatDate(vCell)
                ty(1, Col) = "D" 'date
            ElseIf tyTemp = "String" Then
                v(r0, Col) = vCell
                ty(1, Col) = "S" 'string
            Else
                v(r0, Col) = vCell
                ty(1, Col) = "N" 'number
            End If
            ' For a column, the last non-empty format in the block is the one FlushEx applies.
            If fmt <> "" Then
                colFmt(1, Col) = fmt
            End If
        Else
            v(r0, Col) = vCell
            If fmt <> "" Then
                colFmt(1, Col) = fmt
            End If
        End If
        f(r0, Col) = fmt
    End Sub
    ''' <summary>
    ''' Boolean-flag counterpart of WriteCellEx; its date handling takes effect through Flush.
    ''' </summary>
    Public Sub WriteCell(ByVal r As Integer, ByVal Col As Integer, ByVal vCell As Object, Optional ByVal fmt As Boolean = False)
        If Not bOpen Then Exit Sub
        If curRecCount > xlaMaxRows() - 2 Then Exit Sub
        If curRecCount = nRecsInBuffer Then Flush()
        Dim r0 As Integer
        Dim tyTemp As String
        r0 = r - baseRec
        If (r0 < 1 Or r0 > nRecsInBuffer) Then Exit Sub
        If vCell IsNot Nothing Then
            tyTemp = TypeName(vCell)
            If tyTemp = "Date" Then
                v(r0, Col) = xlFormatDate(vCell)
                ty(1, Col) = "D" 'date
            ElseIf tyTemp = "String" Then
                v(r0, Col) = vCell
                ty(1, Col) = "S" 'string
            Else
                v(r0, Col) = vCell
                ty(1, Col) = "N" 'number
            End If
        Else
            v(r0, Col) = vCell
        End If
        f(r0, Col) = fmt
    End Sub
    ''' <summary>
    ''' Writes the buffered rows, e.g. destRow 1, destCol 1, curRecCount 3, nCols 4 → A1:D3. Errors
    ''' are ignored, so the bookkeeping below advances even if the write fails.
    ''' </summary>
    Public Sub FlushEx()
        If Not bOpen Then Exit Sub
        If curRecCount = 0 Then Exit Sub
        On Error Resume Next
        Dim r As String
        Dim c As String

        r = xlMakeRange(destRow, destCol, destRow + curRecCount - 1, destCol + nCols - 1)
        ' The array may have more rows than the range; Excel fills the range from the array's
        ' top-left part, so unused buffer rows are dropped.
        destSheet.Range(r).Value = v

        adDoEvents(-1)
        For i As Integer = 1 To nCols
            c = xlMakeColumnRange(destCol + i - 1, destRow, destRow + curRecCount - 1)
            ' Column formats cover only the rows of this block.
            If colFmt(1, i) IsNot Nothing Then
                destSheet.Range(c).NumberFormatLocal = colFmt(1, i)
                adDoEvents(-1)
            End If
        Next i

        'Initialization for new expanded buffer
        destRow = destRow + curRecCount
        ' Moves the mapping so the next absolute row maps to r0 = 1. ty and colFmt are cleared
        ' below, so formats apply per block.
        baseRec = baseRec + curRecCount
        curRecCount = 0
        v = Nothing
        v = xlCreateRangeArray(nRecsInBuffer, nCols)
        ReDim f(nRecsInBuffer, nCols)
        ReDim ty(1, nCols) 'initializes (nCols + 1 ) elements in array (extra element indexed 0)
        ReDim colFmt(1, nCols) 'initializes (nCols + 1 ) elements in array (extra element indexed 0)
    End Sub
    ''' <summary>
    ''' Like FlushEx, but instead of colFmt it formats each column whose last value was a date.
    ''' </summary>
    Public Sub Flush()
        If Not bOpen Then Exit Sub
        If curRecCount = 0 Then Exit Sub
        On Error Resume Next
        Dim r As String
        Dim c As String


        r = xlMakeRange(destRow, destCol, destRow + curRecCount - 1, destCol + nCols - 1)
        destSheet.Range(r).Value = v

        'Update date columns
        For i As Integer = 1 To nCols
            If ty(1, i) IsNot Nothing Then
                If ty(1, i) = "D" Then
                    c = xlMakeColumnRange(destCol + i - 1, destRow, destRow + curRecCount - 1)
                    destSheet.Range(c).NumberFormatLocal = xlaDateFormat
                End If
            End If
        Next i

        'Initialization for new expanded buffer
        destRow = destRow + curRecCount
        baseRec = baseRec + curRecCount
        curRecCount = 0
        v = Nothing
        v = xlCreateRangeArray(nRecsInBuffer, nCols)
        ReDim f(nRecsInBuffer, nCols)
        ' colFmt is not reset here.
        ReDim ty(1, nCols)
    End Sub
    ''' <summary>
    ''' Reads f for rows 1..curRecCount at the current destRow, so it must run before Flush, which
    ''' resets both. A row where every set flag is True, including a row with no flags (0 = 0),
    ''' joins one union range that is made bold and right-aligned. Other rows are bolded cell by
    ''' cell.
    ''' </summary>
    Public Sub FlushFormats()
        'Final output will be rows in the printed range that are bolded.
        'The objective here is to biuld a final string array that contains the range we want to bold.
        Dim i, j As Integer
        Dim N As Integer
        Dim cnt As Integer
        Dim s As String
        Dim r1 As Range
        r1 = Nothing
        For i = 1 To curRecCount
            cnt = 0
            N = 0
            For j = 1 To nCols
                If f(i, j) IsNot Nothing Then
                    N = N + 1
                    If f(i, j) Then cnt = cnt + 1
                End If
            Next j
            If N = cnt Then 'all the cells in the row are to be bolded
                s = xlMakeRange(destRow + i - 1, destCol, destRow + i - 1, destCol + nCols - 1)
                If r1 Is Nothing Then
                    r1 = destSheet.Range(s)
                Else
                    ' Union combines the rows so bold and alignment are set in a single call.
                    r1 = AddinModule.ExcelApp.Union(r1, destSheet.Range(s)) 'add new range to union
                End If
            Else
                'Go through the row, bolding each cell that needs it (individually)
                For j = 1 To nCols
                    If f(i, j) IsNot Nothing Then
                        If f(i, j) Then
                            On Error Resume Next
                            destSheet.Range(xlMakeCellRange(destRow + i - 1, destCol + j - 1)).Font.Bold = True
                            On Error GoTo 0
                        End If
                    End If
                Next j
            End If
        Next i
        ' If no whole row qualified, r1 is Nothing and the resulting errors are suppressed.
        On Error Resume Next
        r1.Font.Bold = True
        r1.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
    End Sub


    ''' <summary>
    ''' Uses a 1000-row buffer anchored at A1. r is the absolute starting row, so later writes use
    ''' absolute sheet rows.
    ''' </summary>
    Public Sub wksInitEx(ByVal r As Integer, ByVal Sheet As Microsoft.Office.Interop.Excel.Worksheet, Optional ByVal nColumns As Integer = 32)
        If Not Init(1000, Int(nColumns), Sheet, 1, 1) Then Exit Sub
        wksTruncCount = 0
        wksFull = False
        wksRow = r
        wksCol = 1
        ReDim WksFmt(WksBlockSize)
        WksFmtSize = WksBlockSize
        nWksFmt = 0

    End Sub


    Public Sub wksInit(ByVal r As Integer, ByVal Sheet As Microsoft.Office.Interop.Excel.Worksheet, Optional ByVal nColumns As Integer = 32)
        'r = row
        'nColumns = number of columns in output table

        If Not Init(1000, Int(nColumns), Sheet, 1, 1) Then Exit Sub
        wksTruncCount = 0
        wksFull = False
        wksRow = r 'row
        wksCol = 1
        ReDim WksFmt(WksBlockSize)
        WksFmtSize = WksBlockSize
        nWksFmt = 0
    End Sub

    ''' <summary>
    ''' Finishes the output, then reports how many rows were dropped after the sheet filled.
    ''' </summary>
    Public Sub wksFinitEx()
        Call FinishEx()
        If wksFull And wksTruncCount > 0 Then
            Call jwMsgBox(aaMsg(2638, "Warning: ", False) & wksTruncCount & aaMsg(2639, " rows truncated", False), True)
        End If
    End Sub
    Public Sub wksFinit()
        Call Finish()
        If wksFull And wksTruncCount > 0 Then
            Call jwMsgBox(aaMsg(2638, "Warning: ", False) & wksTruncCount & aaMsg(2639, " rows truncated", False), True)
        End If
    End Sub

    ''' <summary>
    ''' Writes at the current wksRow. The parameter v hides the buffer field v.
    ''' </summary>
    Public Sub wksWriteCellEx(ByVal Col As Integer, ByVal v As Object, Optional ByVal fmt As String = "")
        WriteCellEx(wksRow, Col, v, fmt)
    End Sub
    Public Sub wksWriteCell(ByVal Col As Integer, ByVal v As Object, Optional ByVal fmt As Boolean = False)
        WriteCell(wksRow, Col, v, fmt)
    End Sub
    ''' <summary>
    ''' Advances both the buffer count and wksRow. When wksRow reaches xlaMaxRows() - 1, it warns
    ''' once; later calls only count truncated rows.
    ''' </summary>
    Public Sub wksNextRow()
        If wksFull Then
            wksTruncCount = wksTruncCount + 1
            Exit Sub
        End If
        Call NextRow()
        wksRow = wksRow + 1
        If wksRow >= xlaMaxRows() - 1 Then
            wksFull = True
            Call jwMsgBox(aaMsg(2640, "Warning: The number of rows generated exceeds Excel's limit. All subsequent output will be truncated", False), True)
        End If
    End Sub

    ''' <summary>
    ''' Formats are applied after the data write so they land on written cells. The queue is emptied
    ''' but keeps its grown size.
    ''' </summary>
    Public Sub wksFlushEx()
        Call FlushEx()
        Call wksApplyFmtEx()
        ReDim WksFmt(WksFmtSize)
        nWksFmt = 0
    End Sub
    Public Sub wksFlush()
        Call Flush()
        Call wksApplyFmt()
        ReDim WksFmt(WksFmtSize)
        nWksFmt = 0
    End Sub

    ''' <summary>
    ''' Grows the queue by a block when full, e.g. 512 stored of 512 → resize to 1024, keeping
    ''' entries. bold is set only when True, relying on the False default of fresh entries.
    ''' </summary>
    Private Sub wksFmtAdd(ByVal Rng As String, ByVal bold As Boolean, ByVal align As Integer, ByVal fmt As String)
        If nWksFmt >= WksFmtSize Then
            WksFmtSize = WksFmtSize + WksBlockSize
            ReDim Preserve WksFmt(WksFmtSize)
        End If
        nWksFmt = nWksFmt + 1
        WksFmt(nWksFmt).Rng = Rng
        If bold Then WksFmt(nWksFmt).bold = True
        WksFmt(nWksFmt).align = align
        WksFmt(nWksFmt).fmt = fmt
    End Sub
    ''' <summary>
    ''' Applies each queued entry. NumberFormatLocal is set only for non-empty formats, and errors
    ''' on one entry are skipped.
    ''' </summary>
    Private Sub wksApplyFmtEx() 'applies the preceding format arrays to Excel
        Dim i As Integer
        Dim r As Microsoft.Office.Interop.Excel.Range
        On Error Resume Next
        For i = 1 To nWksFmt
            r = destSheet.Range(WksFmt(i).Rng)
            If WksFmt(i).autofit Then
                'AutoFit data range is independent of other formatting for this range
                r.Columns.AutoFit()
            Else
                r.Font.Bold = WksFmt(i).bold
                r.HorizontalAlignment = WksFmt(i).align
                If WksFmt(i).fmt <> "" Then r.NumberFormatLocal = WksFmt(i).fmt
                adDoEvents(-1)
            End If
        Next i
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Unlike wksApplyFmtEx, this sets NumberFormatLocal even when the format is empty.
    ''' </summary>
    Private Sub wksApplyFmt() 'applies the preceding format arrays to Excel
        Dim i As Integer
        Dim r As Microsoft.Office.Interop.Excel.Range
        On Error Resume Next
        For i = 1 To nWksFmt
            r = destSheet.Range(WksFmt(i).Rng)
            If WksFmt(i).autofit Then
                'AutoFit data range is independent of other formatting for this range
                r.Columns.AutoFit()
            Else
                r.Font.Bold = WksFmt(i).bold
                r.HorizontalAlignment = WksFmt(i).align
                r.NumberFormatLocal = WksFmt(i).fmt
            End If
        Next i
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Queues a format for one column over rows top..bot; it takes effect at the next
    ''' wksFlush/wksFlushEx.
    ''' </summary>
    Public Sub wksFormatCol(ByVal Col As Integer, _
                            ByVal top As Integer, _
                            ByVal bot As Integer, _
                            Optional ByVal bold As Boolean = False, _
                            Optional ByVal align As Integer = Microsoft.Office.Interop.Excel.Constants.xlLeft, _
                            Optional ByVal fmt As String = "")
        'Stores a format entry for the specified range.
        'Assumes that the range is only one dimensional
        Dim s As String
        s = xlMakeColumnRange(Col, top, bot)
        Call wksFmtAdd(s, bold, align, fmt)
    End Sub

    ''' <summary>
    ''' Queues a format for one row over columns left..Right.
    ''' </summary>
    Public Sub wksFormatRow(ByVal Row As Integer, _
                            ByVal left As Integer, _
                            ByVal Right As Integer, _
                            Optional ByVal bold As Boolean = False, _
                            Optional ByVal align As Integer = Microsoft.Office.Interop.Excel.Constants.xlLeft, _
                            Optional ByVal fmt As String = "")
        Dim s As String
        s = xlMakeRange(Row, left, Row, Right)
        Call wksFmtAdd(s, bold, align, fmt)
    End Sub

    ''' <summary>
    ''' Queues an autofit entry; it repeats wksFmtAdd's growth step and leaves bold, align and fmt
    ''' at their defaults.
    ''' </summary>
    Public Sub wksAutoFitRange(ByVal r1 As Integer, _
                               ByVal c1 As Integer, _
                               ByVal r2 As Integer, _
                               ByVal c2 As Integer)
        'Stores a format entry for the specified range.

        Dim s As String
        s = xlMakeRange(r1, c1, r2, c2)

        If nWksFmt >= WksFmtSize Then
            WksFmtSize = WksFmtSize + WksBlockSize
            ReDim Preserve WksFmt(WksFmtSize)
        End If

        nWksFmt = nWksFmt + 1
        WksFmt(nWksFmt).Rng = s
        'the bold setting has no significance here, therefore it is not set.
        WksFmt(nWksFmt).autofit = True
    End Sub

End Class
