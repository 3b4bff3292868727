' Builds A1-style address strings from numeric rows and columns, prompts the user for ranges
' through Excel's InputBox, and runs commands on the current selection such as inserting N rows or
' columns, transposing or un-crosstabbing a block, clipping it to the used range, and reordering
' sheet tabs. Most routines act through the shared ExcelApp object, so they work on whatever
' window, sheet and selection are active when called. The address builders rely on xlColumnLetter,
' which uses xlColumnLetterEX for wide columns. The picker functions share one flow: they call
' xlGetUserRange or xlGetUserRangeEx, which focus Excel and show the box, and they show the prompt
' again until the choice meets their shape rules or the user cancels.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports VB = Microsoft.VisualBasic
Imports System.Reflection

Module modExcelRanges

  Public xlColumnRange As Excel.Range
  Public xlRowRange As Excel.Range

  Public bTagEntireRow As Boolean = False

  ''' <summary>
  ''' Scrolls in up to three steps and stops once any part of tRng is visible. It first puts the
  ''' target row at the top, then nudges one column right, and only then makes the target column the
  ''' leftmost one.
  ''' </summary>
  Public Sub xlGotoRange(ByVal tRng As Excel.Range)
    Dim xlVisReg As Excel.Range

    xlVisReg = ExcelApp.ActiveWindow.VisibleRange
    If ExcelApp.Intersect(tRng, xlVisReg) Is Nothing Then
      ExcelApp.ActiveWindow.ScrollRow = tRng.Row
      xlVisReg = ExcelApp.ActiveWindow.VisibleRange
      If ExcelApp.Intersect(tRng, xlVisReg) Is Nothing Then
        ExcelApp.ActiveWindow.ScrollColumn = ExcelApp.ActiveWindow.ScrollColumn + 1
        xlVisReg = ExcelApp.ActiveWindow.VisibleRange
        If ExcelApp.Intersect(tRng, xlVisReg) Is Nothing Then
          ExcelApp.ActiveWindow.ScrollColumn = tRng.Column
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Joins the two xlRC corner strings with a colon. The corners are not reordered, so the caller
  ''' supplies top-left first.
  ''' </summary>
  Public Function xlMakeRCRange(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer) As String
    xlMakeRCRange = xlRC(r1, c1) & ":" & xlRC(r2, c2)
  End Function

  Public Function xlMakeRCColumnRange(ByVal c As Integer, ByVal r1 As Integer, ByVal r2 As Integer) As String
    xlMakeRCColumnRange = xlRC(r1, c) & ":" & xlRC(r2, c)
  End Function

  Public Function xlMakeRCCellRange(ByVal r1 As Integer, ByVal c1 As Integer) As String
    xlMakeRCCellRange = xlRC(r1, c1)
  End Function

  ''' <summary>
  ''' Collapses to a single cell when both rows match. Column 3 with rows 5 and 5 gives "C5", and
  ''' rows 5 to 9 give "C5:C9".
  ''' </summary>
  Public Function xlMakeColumnRange(ByVal Col As Integer, ByVal startRow As Integer, ByVal endRow As Integer) As String
    Dim s As String
    Dim rv As String

    s = xlColumnLetter(Col)
    If startRow = endRow Then
      rv = s & startRow
    Else
      rv = s & startRow & ":" & s & endRow

    End If
    Return rv
  End Function

  ''' <summary>
  ''' A column address without rows, so column 2 gives "B:B".
  ''' </summary>
  Public Function xlMakeEntireColumnRange(ByVal Col As Integer) As String
    Dim s As String
    Dim rv As String
    s = xlColumnLetter(Col)
    rv = s & ":" & s
    Return rv
  End Function

  ''' <summary>
  ''' Takes arguments in row, column order, so (2, 1, 4, 3) gives "A2:C4".
  ''' </summary>
  Public Function xlMakeRange(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer) As String
    Dim s1 As String
    Dim s2 As String
    Dim rv As String
    s1 = xlColumnLetter(c1)
    s2 = xlColumnLetter(c2)
    rv = s1 & r1 & ":" & s2 & r2
    Return rv
  End Function

  Public Function xlMakeCellRange(ByVal r1 As Integer, ByVal c1 As Integer) As String
    Dim s As String
    Dim rv As String
    s = xlColumnLetter(c1)
    rv = s & r1
    Return rv
  End Function

  ''' <summary>
  ''' Copies only values and number formats through property assignment, without the clipboard.
  ''' Formulas arrive as their results, and borders and fonts are left behind, unlike xlCopyRangeEX,
  ''' which uses Range.Copy with a destination.
  ''' </summary>
  Public Sub xlCopyRange(ByVal sRng As Excel.Range, ByVal dRng As Excel.Range)
    dRng.Value = sRng.Value
    dRng.NumberFormat = sRng.NumberFormat
  End Sub

  Public Sub xlCopyRangeEX(ByVal sRng As Excel.Range, ByVal dRng As Excel.Range)
    Call sRng.Copy(dRng)
  End Sub

  ''' <summary>
  ''' InputBox with Type 8 returns a Range reference and offers the address of cell (r, c) as the
  ''' default. On cancel there is no range to return, and On Error Resume Next leaves the result as
  ''' Nothing, which is what the callers test for.
  ''' </summary>
  Public Function xlGetUserRange(ByVal r As Integer, ByVal c As Integer, _
                                 ByVal Prompt As String, ByVal title As String, ByVal Sheet As Excel.Worksheet) As Excel.Range
    On Error Resume Next

    Call xlSetFocus()

    xlGetUserRange = ExcelApp.InputBox(Prompt, title, Sheet.Cells(r, c).Address, Type:=8)

  End Function

  Public Function xlGetUserRangeEx(ByVal txtRange As String, _
                                   ByVal Prompt As String, ByVal title As String, ByVal Sheet As Excel.Worksheet) As Excel.Range
    On Error Resume Next
    ' A blank or all-space txtRange falls back to the address of cell A1 as the default text.
    Dim s As String = AllTrim(txtRange)

    If s = "" Then
      s = Sheet.Cells(1, 1).Address
    End If
    Call xlSetFocus()

    xlGetUserRangeEx = ExcelApp.InputBox(Prompt, title, s, Type:=8)

  End Function

  ''' <summary>
  ''' Shows the picker again until the choice is one area, one column wide, within maxItems (0 means
  ''' no limit), and, when bComplete is set, at least as tall as the sheet's used range. Each new
  ''' prompt offers txtRange again, not the user's last entry. Cancel returns Nothing.
  ''' </summary>
  Public Function xlGetUserColumnRange(ByVal r As Integer, ByVal c As Integer, ByVal Prompt As String, ByVal title As String, ByVal maxItems As Integer, ByVal bComplete As Boolean, Sheet As Excel.Worksheet, ByVal txtRange As String) As Excel.Range
    Dim rg As Excel.Range
    Dim rg2 As Excel.Range
    Dim i As Integer

LOOPIT:
    rg = xlGetUserRangeEx(txtRange, Prompt, title, Sheet)
    If rg Is Nothing Then
      Return rg
    End If
    If rg.Areas.Count > 1 Then
      Call jwMsgBox(aaMsg(3396, "You may only select a single area", False), True)
      GoTo LOOPIT
    End If


    i = 0
    For Each rg2 In rg.Areas
      If rg2.Columns.Count > 1 Then
        Call jwMsgBox(aaMsg(2578, "You may only select ", False) & "1 " & aaMsg(2429, "Column", False), True)
        GoTo LOOPIT
      End If
      i = i + rg2.Columns.Count
      If maxItems > 0 And i > maxItems Then
        Call jwMsgBox(aaMsg(2578, "You may only select ", False) & maxItems & aaMsg(1810, " items", False), True)
        GoTo LOOPIT
      End If
      If bComplete Then
        ' This compares row counts only, not positions. With a 50-row used range, A1:A40 is
        ' rejected and A:A passes.
        If rg2.Rows.Count < rg.Worksheet.UsedRange.Rows.Count Then
          Call jwMsgBox(aaMsg(2579, "You must select entire columns", False), True)
          GoTo LOOPIT
        End If

      End If


    Next rg2

    Return rg

  End Function

  ''' <summary>
  ''' Unlike the column picker, several areas are allowed. maxItems limits the total rows across all
  ''' areas, so with maxItems 3 the areas 1:2 and 5:6 give 4 and are rejected.
  ''' </summary>
  Public Function xlGetUserRowRange(ByVal r As Integer, ByVal c As Integer, ByVal Prompt As String, ByVal title As String, ByVal maxItems As Integer, ByVal bComplete As Boolean, Sheet As Excel.Worksheet) As Excel.Range
    Dim rg As Excel.Range
    Dim rg2 As Excel.Range
    Dim i As Integer

LOOPIT:
    rg = xlGetUserRange(r, c, Prompt, title, Sheet)
    If rg Is Nothing Then
      Return rg
    End If

    i = 0
    For Each rg2 In rg.Areas
      i = i + rg2.Rows.Count
      If maxItems > 0 And i > maxItems Then
        Call jwMsgBox(aaMsg(2578, "You may only select ", False) & maxItems & aaMsg(1810, " items", False), True)
        GoTo LOOPIT
      End If
      If bComplete Then
        ' Each area must span at least as many columns as the used range, which whole-row
        ' selections always do.
        If rg2.Columns.Count < rg.Worksheet.UsedRange.Columns.Count Then
          Call jwMsgBox(aaMsg(2580, "You must select entire rows", False), True)
          GoTo LOOPIT
        End If

      End If


    Next rg2

    Return rg

  End Function

  ''' <summary>
  ''' Rejects multi-area choices first, then any area larger than one cell, so only a single cell or
  ''' Nothing on cancel comes back.
  ''' </summary>
  Public Function xlGetUserCell(ByVal r As Integer, ByVal c As Integer, ByVal Prompt As String, ByVal title As String, ByVal Sheet As Excel.Worksheet) As Excel.Range
    Dim rg As Excel.Range
    Dim rg2 As Excel.Range
    Dim i As Integer

LOOPIT:
    rg = xlGetUserRange(r, c, Prompt, title, Sheet)
    If rg Is Nothing Then
      Return rg
    End If
    If rg.Areas.Count > 1 Then
      Call jwMsgBox(aaMsg(2581, "You may only select a single cell", False), True)
      GoTo LOOPIT
    End If

    i = 0
    For Each rg2 In rg.Areas
      If rg2.Rows.Count > 1 Or rg2.Columns.Count > 1 Then
        Call jwMsgBox(aaMsg(2581, "You may only select a single cell", False), True)
        GoTo LOOPIT
      End If


    Next rg2

    Return rg

  End Function
  Public Function xlGetRangeFormat(ByVal Range As Excel.Range)
    Dim v(,) As Object

    Dim rows As Integer
    Dim Cols As Integer
    Dim r As Integer
    Dim c As Integer

    rows = Range.Rows.Count
    Cols = Range.Columns.Count

    ' ReDim gives bounds 0 to rows and 0 to Cols. Index 0 stays empty so the array is read
    ' 1-based, like Cells and like xlSetRangeFormat.
    ReDim v(rows, Cols)

    For r = 1 To rows
      For c = 1 To Cols
        v(r, c) = Range.Cells(r, c).NumberFormat
      Next c
    Next r

    xlGetRangeFormat = v
  End Function

  ''' <summary>
  ''' The reverse of xlGetRangeFormat. fmt is read 1-based and must cover at least the range's rows
  ''' and columns.
  ''' </summary>
  Public Sub xlSetRangeFormat(ByVal Range As Excel.Range, _
                              ByVal fmt As Object)
    Dim rows As Integer
    Dim Cols As Integer
    Dim r As Integer
    Dim c As Integer

    rows = Range.Rows.Count
    Cols = Range.Columns.Count

    For r = 1 To rows
      For c = 1 To Cols
        Range.Cells(r, c).NumberFormat = fmt(r, c)
      Next c
    Next r

  End Sub

  Public Sub xlInsertNRows()
    Dim i As Integer
    Dim rc As Integer
    Dim s As String
DoIt:
    ' The default shown is the last count saved under Settings/InsertNRows, with 2 passed to
    ' xlaGetSetting.
    rc = xlaGetSetting("Settings", "InsertNRows", 2, True)
    s = VB.InputBox(aaMsg(3286, "Insert how many rows?", False), aaMsg(3287, "Insert N Rows", False), rc)
    ' An empty reply, which includes Cancel, ends the command without inserting.
    If s = "" Then
      Exit Sub
    End If

    rc = jwIntVal(s)
    Try

      If rc > 0 Then
        ' Each Insert adds a block the size of the selection. A one-row selection with 3 gives
        ' three rows, but a two-row selection with 3 gives six.
        For i = 1 To rc
          ExcelApp.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Next i

        ExcelApp.ActiveSheet.Activate()
        ' The count is saved only after the inserts succeed, and the raw reply s is stored. A
        ' zero, negative or failed insert shows a message and asks again.
        Call xlaSaveSetting("Settings", "InsertNRows", s)
      Else
        Call jwMsgBox(aaMsg(3288, "Invalid number of rows specified", False), True)
        GoTo DoIt
      End If

    Catch ex As Exception
      Call MsgBoxDebugPrint(ex.Message, vbExclamation, Nothing)
      GoTo DoIt

    End Try

  End Sub

  Public Sub xlInsertNColumns()
    Dim i As Integer
    Dim rc As Integer
    Dim s As String
DoIt:
    rc = xlaGetSetting("Settings", "InsertNColumns", 2, True)
    s = VB.InputBox(aaMsg(3289, "Insert how many columns?", False), aaMsg(3290, "Insert N Columns", False), rc)
    If s = "" Then
      Exit Sub
    End If

    rc = jwIntVal(s)
    Try

      If rc > 0 Then
        For i = 1 To rc
          ' As with rows, each pass shifts a selection-sized block to the right, so the columns
          ' inserted are N times the selection width.
          ExcelApp.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Next i

        ExcelApp.ActiveSheet.Activate()
        Call xlaSaveSetting("Settings", "InsertNColumns", s)
      Else
        Call jwMsgBox(aaMsg(3291, "Invalid number of columns specified", False), True)
        GoTo DoIt
      End If
    Catch ex As Exception
      Call MsgBoxDebugPrint(ex.Message, vbExclamation, Nothing)
      GoTo DoIt

    End Try

  End Sub

  Public Sub xlTransposeCells(Optional ByVal Target As String = "", Optional ByVal bDeCrossTab As Boolean = False)

    Dim TargetRC As Integer
    Dim TargetCC As Integer

    Dim rg As Excel.Range
    Dim rg2 As Excel.Range
    Dim RowCount As Integer
    Dim ColumnCount As Integer
    Dim nCells As Integer
    Dim cptVal
    Dim cptRng As String
    Dim cRow As Integer
    Dim cCol As Integer
    Dim c As Integer
    Dim v As Object
    Dim bDeCrossTabbing As Boolean = False

    rg = ExcelApp.Selection
    RowCount = rg.Rows.Count
    ColumnCount = rg.Columns.Count
    nCells = RowCount * ColumnCount

    ' A single cell's Value is not a 2-D array, so v(1, 1) below would fail. The command needs at
    ' least two cells.
    If nCells = 1 Then
      Call jwMsgBox(aaMsg(2582, "You must select more than one cell", False), True)
      Exit Sub
    End If

    v = rg.Value
    cRow = ExcelApp.Selection.Row
    cCol = ExcelApp.Selection.Column

    If Target = "" Then
      rg2 = xlGetUserCell(cRow, cCol, aaMsg(2583, "Select Destination Cell For Transpose", False), aaMsg(1947, "Select Cell", False), ExcelApp.ActiveSheet)
      If rg2 Is Nothing Then Exit Sub
      ' Un-crosstabbing is honoured only on the interactive path. With an explicit Target,
      ' bDeCrossTabbing stays False and a plain transpose runs.
      bDeCrossTabbing = bDeCrossTab
    Else
      rg2 = ExcelApp.ActiveSheet.Range(Target)
    End If


    If rg2 Is Nothing Then Exit Sub
    If bDeCrossTabbing Then
      ' The first row holds column headers and the first column holds row names. Each inner cell
      ' becomes one output row of name, header and value, so a 3x4 block gives 1 + 2*3 = 7 rows by
      ' 3 columns, with a header row first.
      cptVal = xlCreateRangeArray(1 + (RowCount - 1) * (ColumnCount - 1), 3)
      cptVal(1, 1) = v(1, 1)
      cptVal(1, 2) = aaMsg(2370, "ColumnName", False) ' "Column Name"
      cptVal(1, 3) = aaMsg(2992, "ColumnValue", False) ' "Column Value"
      c = 2
      For cRow = 2 To RowCount
        For cCol = 2 To ColumnCount
          cptVal(c, 1) = v(cRow, 1)               'row name
          cptVal(c, 2) = v(1, cCol)               'column name
          cptVal(c, 3) = v(cRow, cCol)            'column value
          c = c + 1
        Next cCol
      Next cRow
      ' The output is 3 columns wide, from the chosen cell down (RowCount - 1) * (ColumnCount - 1)
      ' rows below the header row.
      cptRng = xlMakeRange(rg2.Row, rg2.Column, rg2.Row + (RowCount - 1) * (ColumnCount - 1), rg2.Column + 2)
      Try
        ' The source is cleared before writing so that a destination overlapping the selection
        ' keeps the new values. The data survives only in v, and Clear also drops the formats, so
        ' the destination is looked up first: one past the sheet's edge fails before the clear.
        Dim rgOut As Excel.Range = rg2.Worksheet.Range(cptRng)
        rg.Cells.Clear()
        rgOut.Value = cptVal
        rgOut.Select()
      Catch ex As Exception
        Call jwMsgBox(ex.Message, True)
      End Try

    Else

      'standard Tranpose

      If RowCount > xlaMaxCols() Then
        Call jwMsgBox(aaMsg(3292, "Transposing the data will result in too many rows.", False), True)
        Exit Sub
      End If

      cptVal = xlCreateRangeArray(ColumnCount, RowCount)

      TargetRC = rg2.Row
      TargetCC = rg2.Column

      For cRow = 1 To RowCount
        For cCol = 1 To ColumnCount
          cptVal(cCol, cRow) = v(cRow, cCol)
        Next cCol
      Next cRow

      ' The output swaps the dimensions. A 2-row by 3-column selection sent to F1 fills F1:G3.
      cptRng = xlMakeRange(rg2.Row, rg2.Column, rg2.Row + ColumnCount - 1, rg2.Column + RowCount - 1)

      Try
        ' The destination is resolved before the clear for the same reason given in the
        ' un-crosstab branch.
        Dim rgOut As Excel.Range = rg2.Worksheet.Range(cptRng)
        rg.Cells.Clear()
        rgOut.Value = cptVal
        rgOut.Select()
      Catch ex As Exception
        Call jwMsgBox(ex.Message, True)
      End Try

    End If

  End Sub

  ''' <summary>
  ''' Only the first column of Rng is scanned. It returns True as soon as one of its cells has a
  ''' formula beginning with "=".
  ''' </summary>
  Public Function xlAreFormulas(ByVal Rng As Excel.Range) As Boolean
    xlAreFormulas = False

    If Rng Is Nothing Then Exit Function
    Dim rc As Integer = Rng.Rows.Count

    If rc = 0 Then Exit Function
    Dim v As Object = Rng.Formula
    ' A single cell's Formula is a string, not an array.
    If Not IsArray(v) Then Return Left(v, 1) = "="
    Dim r As Integer
    For r = 1 To rc
      If Left(v(r, 1), 1) = "=" Then
        xlAreFormulas = True
        Exit Function
      End If
    Next r
  End Function

  ''' <summary>
  ''' Converts to bijective base 26 with no zero digit, building letters right to left. TestNum ends
  ''' each pass as 26, 702 or 18278, the last column that 1, 2 or 3 letters can reach. For 28, the
  ''' first pass gives "B" and TestNum 26, the second gives "A", and TestNum 702 stops the loop, so
  ''' the result is "AB". Numbers below 1 give "".
  ''' </summary>
  Public Function xlColumnLetterEX(ByVal InputNumber As Integer) As String

    Dim i As Integer
    Dim n As Decimal = InputNumber
    Dim ColNum
    Dim TestNum
    Dim NewLetter As Integer
    Dim NewLetters As String
    Dim cn As Integer

    xlColumnLetterEX = ""
    On Error GoTo errorhandler
    If n >= 1 Then
      i = 0
      TestNum = 0D
      NewLetters = ""
      Do
        ColNum = Int((n - TestNum - 1) / (26 ^ i))
        NewLetter = ColNum - (Int(ColNum / 26) * 26)
        NewLetters = Chr(NewLetter + 65) & NewLetters
        i = i + 1
        TestNum = 0D
        For cn = 1 To i
          TestNum = (TestNum + 1) * 26
        Next
      Loop Until TestNum >= n
      Return NewLetters

    Else
      Exit Function
    End If
errorhandler:
    Return ""
  End Function

  Public Function xlColumnLetter(ByVal Col As Integer) As String

    If Col > 256 Then
      Return xlColumnLetterEX(Col)

    ElseIf Col > 26 Then
      ' A two-letter formula for columns 27 to 256. For 28, Int(27/26) = 1 gives "A" and 27 Mod 26
      ' = 1 gives "B", so the result is "AB". For 52 it gives "AZ".
      Return Chr(Int((Col - 1) / 26) + 64) & Chr(((Col - 1) Mod 26) + 65)
    Else
      Return Chr(Col + 64)
    End If

  End Function

  Public Function xlGetSafeRangeValues(ByVal Range As Excel.Range)
    Dim v As Object
    Dim rows As Integer
    Dim Cols As Integer
    Dim r As Integer
    Dim c As Integer
    Dim DT As String

    On Error Resume Next
    v = Range.Value
    rows = Range.Rows.Count
    Cols = Range.Columns.Count

    For r = 1 To rows
      For c = 1 To Cols
        ' A single-cell Value is a scalar, so v(r, c) raises an error. That error is cleared each
        ' pass and then used to fall back to the type of v itself.
        Err.Clear()
        DT = TypeName(v(r, c))
        If Err.Number <> 0 Then
          DT = TypeName(v)
        End If

        ' Date cells are replaced with the output of xlFormatDate. All other types are returned as
        ' Excel gave them.
        If DT = "Date" Then
          v(r, c) = xlFormatDate(v(r, c))
        End If
      Next c
    Next r

    xlGetSafeRangeValues = v

  End Function

  Public Sub xlAdjustSelectionToUsedRange()
    Dim rgSel As Excel.Range
    Dim b As Boolean
    Dim sr As Integer
    Dim er As Integer
    Dim sc As Integer
    Dim ec As Integer
    Dim Er2 As Integer
    Dim Ec2 As Integer
    Dim ur As Excel.Range

    Try
      rgSel = ExcelApp.Selection
      sr = rgSel.Row
      er = sr + rgSel.Rows.Count - 1
      sc = rgSel.Column
      ec = sc + rgSel.Columns.Count - 1

      ur = ExcelApp.ActiveSheet.UsedRange
      ' The last row and column of the used range, which need not start at A1. A used range of
      ' C5:F20 gives 20 and 6.
      Er2 = ur.Rows.Count + ur.Row - 1
      Ec2 = ur.Columns.Count + ur.Column - 1

      ' Only the far edges are pulled in. For example, A1:Z1000 over a used range of A1:D20
      ' becomes A1:D20, while a start before the used range is kept. The selection is reselected
      ' only if something changed, and any error is ignored.
      If sr > Er2 Then
        sr = Er2 : b = True
      End If
      If er > Er2 Then
        er = Er2 : b = True
      End If
      If sc > Ec2 Then
        sc = Ec2 : b = True
      End If
      If ec > Ec2 Then
        ec = Ec2 : b = True
      End If

      If b Then
        ExcelApp.ActiveSheet.Range(xlMakeRange(sr, sc, er, ec)).Select()

      End If
    Catch ex As Exception

    End Try

  End Sub
  Public Sub xlReorderWorksheetTabs()
    Dim rg As Excel.Range
    Dim wsh As Excel.Worksheet
    Dim rc As Integer
    Dim cc As Integer
    Dim v As Object
    Dim i As Integer
    Dim nCells As Integer

    rg = ExcelApp.Selection
    wsh = rg.Worksheet
    rc = rg.Rows.Count
    cc = rg.Columns.Count

    If cc <> 1 Then
      Call jwMsgBox(aaMsg(3293, "You may only select cells from a single column", False), True)
      Exit Sub
    End If

    nCells = rc * cc

    If nCells < 3 Then
      Call jwMsgBox(aaMsg(3294, "You must select at least three cells", False), True)
      Exit Sub
    End If

    v = rg.Value
    On Error Resume Next
    ' The screen refresh is off during the moves and turned back on after the loop.
    Call xlScreenRefresh(False, False, False)
    ' Each listed sheet is moved to the front, working from the bottom of the list up, so the
    ' list's order is the final order. For Jan, Feb, Mar, Mar moves first, then Feb goes before
    ' it, then Jan. Sheets not listed end up after them, and names that do not match a sheet are
    ' passed over by Resume Next.
    For i = rc To 1 Step -1
      ExcelApp.Sheets(v(i, 1)).Move(ExcelApp.Sheets(1))

    Next i

    Call xlScreenRefresh(True, False, False)

  End Sub

  Public Sub xlUnderLineRange(ByVal sh As Excel.Worksheet, ByVal Rng As String)
    Dim b As Excel.Border

    ' The bottom edge of a multi-row range is the edge of the whole block, so only its last row
    ' gets the medium, automatic-colour line.
    b = sh.Range(Rng).Borders(Excel.XlBordersIndex.xlEdgeBottom)
    b.LineStyle = Excel.XlLineStyle.xlContinuous
    b.Weight = Excel.XlBorderWeight.xlMedium
    b.ColorIndex = Excel.Constants.xlAutomatic
    b = Nothing

  End Sub

End Module
