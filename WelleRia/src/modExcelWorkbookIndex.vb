' Builds an Index worksheet in the active workbook that lists every sheet, then adds totals,
' document properties and cell comments below and beside that list. xlIndexSheets walks Sheets in
' order and lets a clsWorksheetIndex audit each worksheet into one row of a 2D array. It gathers
' every worksheet's comments into a growing 1D Notes array through ReDimPreserve1d, then writes
' the whole array with a single Range assignment. Screen refresh is switched off at the start and
' restored on both exits. On Error Resume Next stays in force through the sheet loop and tab
' colouring, so calls that fail there are skipped silently.
Imports Microsoft.Office.Interop.Excel

Module modExcelWorkbookIndex

  ''' <summary>
  ''' wkb names the workbook used to find or create the Index sheet, and empty means the active
  ''' workbook's name. The sheet loop, the counts and the properties always read ActiveWorkbook,
  ''' whatever wkb holds.
  ''' </summary>
  Public Sub xlIndexSheets(Optional wkb As String = "")
    Dim Items As Object
    Dim msg As String
    Dim Notes As Object
    Dim SheetComments As Object
    Dim nr As Integer
    Dim sr As String
    Dim nSheets As Integer
    Dim nCharts As Integer
    Dim nComments As Integer
    Dim i As Integer
    Dim iNote As Integer
    Dim v As clsWorksheetIndex
    Dim nContents As Integer
    Dim strSheetAddress As String
    Dim ws As Worksheet
    Dim wsPrev As Worksheet
    Dim tcr As Integer
    Dim tcc As Integer
    Dim tc As Integer
    Dim sPrevName As String
    Dim WB As String

    If wkb = "" Then
      WB = AddinModule.ExcelApp.ActiveWorkbook.Name
    Else
      WB = wkb
    End If

    wsPrev = Nothing
    On Error Resume Next
    bVBIDEScreenRefresh = True
    xlScreenRefresh(False, False, False)
    ' Alerts are off only around the delete so Excel does not ask for confirmation; if no Index
    ' sheet exists, the delete raises and Resume Next moves on.
    AddinModule.ExcelApp.DisplayAlerts = False
    AddinModule.ExcelApp.ActiveWorkbook.Worksheets(aaMsg(2727, "Index", False)).Delete() ' blow away previous index
    AddinModule.ExcelApp.DisplayAlerts = True


    ' create the target sheet for the index if it doesn't already exist:
    ws = xlGetSheet(WB, aaMsg(2727, "Index", False))
    ' If no Index sheet is found, a new one is created and looked up again. If the sheet survived
    ' the delete, its cells are cleared and reset to general format instead.
    If ws Is Nothing Then
      sr = xlCreateNewSheet(aaMsg(2727, "Index", False), WB, True, True, 30, Nothing)
      ' An empty name back from xlCreateNewSheet means no sheet was made, so refresh is restored
      ' before leaving.
      If sr = "" Then
        xlScreenRefresh(True, False, False)
        Exit Sub
      End If
      ' grab its pointer:
      ws = xlGetSheet(WB, aaMsg(2727, "Index", False))
    Else
      ws.Cells.Delete()
      ws.Cells.NumberFormatLocal = xlGeneralNumberFormat
      ws.Activate()
    End If
    nCharts = AddinModule.ExcelApp.ActiveWorkbook.Charts.Count
    nSheets = AddinModule.ExcelApp.ActiveWorkbook.Sheets.Count
    tcr = 0
    tcc = 0
    tc = 0
    nr = 1
    sPrevName = ""
    v = New clsWorksheetIndex
    ' Items is sized from the sheet count, and row 1 gets the headers. nr starts at 1 and is
    ' bumped before each entry is written, so sheet rows begin at row 2.
    Items = xlCreateRangeArray(nSheets, v.nItems + 2)
    v.ItemsHeaders(Items, 1, 1)
    Notes = Nothing
    nComments = 0
    i = 1

    Do While i <= nSheets
      Call UpdateStatusPC(aaMsg(2627, "Indexing ", False) & wsPrev.Name, i, nSheets, "")

      Select Case TypeName(AddinModule.ExcelApp.ActiveWorkbook.Sheets(i))
        Case "Worksheet"
          wsPrev = AddinModule.ExcelApp.ActiveWorkbook.Sheets(i)
          Select Case wsPrev.Name
            ' The Index sheet itself, and any worksheet named the same as the previous listed
            ' entry, get no row and do not advance nr.
            Case aaMsg(2727, "Index", False), sPrevName
              ' don't re-audit the index sheet or duplicate sheets
            Case Else
              nr = nr + 1
              Call v.xlAuditSheet(wsPrev, True, -2)
              v.ItemsValues(Items, nr, 1)
              SheetComments = xlGetComments(wsPrev)
              ' SheetComments(0) holds the count and entries 1..count hold the comments. Example:
              ' 2 comments on the first sheet create Notes of size 2; 3 more on a later sheet grow
              ' it to 5 through ReDimPreserve1d, filling Notes(3) to Notes(5).
              If SheetComments(0) > 0 Then
                ' may have to increase the stored comments array:
                If nComments = 0 Then
                  Notes = xlCreateRangeArray(nComments + SheetComments(0), 0) ' create it from scratch
                Else
                  Notes = ReDimPreserve1d(Notes, nComments + SheetComments(0)) ' stash new comments but keep old ones
                End If
                For iNote = 1 To SheetComments(0)
                  Notes(nComments + iNote) = SheetComments(iNote) ' stash the new comment
                Next iNote
                nComments = nComments + SheetComments(0)
              End If
              tcr = tcr + wsPrev.UsedRange.Rows.Count
              tcc = tcc + wsPrev.UsedRange.Columns.Count
              tc = tc + wsPrev.UsedRange.Cells.Count
              sPrevName = wsPrev.Name
          End Select

        ' Chart sheets get only their name and type in columns 1 and 2; the audit columns stay
        ' empty.
        Case "Chart"
          With AddinModule.ExcelApp.ActiveWorkbook.Sheets(i)
            sr = .Name
            nr = nr + 1
            Items(nr, 1) = sr
            Items(nr, 2) = TypeName(AddinModule.ExcelApp.ActiveWorkbook.Sheets(i))
            sPrevName = sr
          End With

        Case Else
          ' what kind of object IS this??
          nr = nr + 1
          ' Set to empty on every pass, so a failed Name read leaves a blank cell rather than the
          ' previous entry's name.
          Dim sKnownObjectName As String = ""
          On Error Resume Next ' not all unknown objects support the Name method
          sKnownObjectName = AddinModule.ExcelApp.ActiveWorkbook.Sheets(i).name
          Items(nr, 1) = sKnownObjectName
          Items(nr, 2) = TypeName(AddinModule.ExcelApp.ActiveWorkbook.Sheets(i))
          sPrevName = sKnownObjectName

      End Select

      i = i + 1
    Loop
    nContents = v.nItems

    ' now write the 2D array to the spreadsheet:
    strSheetAddress = xlMakeRange(1, 1, nr, v.nItems)
    ' The write goes to ActiveSheet, not the ws found earlier, so the Index sheet has to be active
    ' here. The block covers rows 1..nr and v.nItems columns.
    ws = AddinModule.ExcelApp.ActiveSheet
    ws.Range(strSheetAddress).Value = Items

    ' give each listed sheet's row in the index the color of that sheet's tab:

    For ii = 1 To nSheets
      ' Row ii+1 is taken as sheet ii's row. The name in column A is looked up in Sheets to fetch
      ' its tab colour, and only a positive colour value is applied.
      Dim xlRow As Range = AddinModule.ExcelApp.Range(xlMakeCellRange(ii + 1, 1))
      Dim sSheetName As String = xlRow.Value
      Dim ti As Integer = AddinModule.ExcelApp.ActiveWorkbook.Sheets(sSheetName).Tab.Color
      If ti > 0 Then
        xlRow.Interior.Color = ti
      End If
    Next
    On Error GoTo 0


    ' i = nr + 1 is a blank row after the list, and the totals sit in rows i+1 to i+4. Example:
    ' three listed sheets give nr = 4 and i = 5, so Total, Average, Max and Min land in rows 6 to
    ' 9.
    i = nr + 1
    If v.bExtra Then
      ' for the totals avgs maxs mins:
      strSheetAddress = xlMakeRange(i + 1, 2, i + 1, 2)
      ws.Range(strSheetAddress).Value = aaMsg(2165, "Total", False)
      strSheetAddress = xlMakeRange(i + 2, 2, i + 2, 2)
      ws.Range(strSheetAddress).Value = aaMsg(2166, "Average", False)
      strSheetAddress = xlMakeRange(i + 3, 2, i + 3, 2)
      ws.Range(strSheetAddress).Value = aaMsg(2167, "Max", False)
      strSheetAddress = xlMakeRange(i + 4, 2, i + 4, 2)
      ws.Range(strSheetAddress).Value = aaMsg(2168, "Min", False)

      ' Each column from 3 to nContents gets SUM, INT of AVERAGE, MAX and MIN formulas over rows
      ' 2..nr. The column from row 1 down to the Min row gets a thousands-separated format.
      For ic = 3 To nContents
        strSheetAddress = xlMakeRange(i + 1, ic, i + 1, ic)
        ws.Range(strSheetAddress).Formula = "=" & xlSumExpression(xlMakeRange(2, ic, nr, ic))
        strSheetAddress = xlMakeRange(i + 2, ic, i + 2, ic)
        Dim sAvg As String = xlAverageExpression(xlMakeRange(2, ic, nr, ic))
        ws.Range(strSheetAddress).Formula = "=" & xlIntExpression(sAvg)
        strSheetAddress = xlMakeRange(i + 3, ic, i + 3, ic)
        ws.Range(strSheetAddress).Formula = "=" & xlMaxExpression(xlMakeRange(2, ic, nr, ic))
        strSheetAddress = xlMakeRange(i + 4, ic, i + 4, ic)
        ws.Range(strSheetAddress).Formula = "=" & xlMinExpression(xlMakeRange(2, ic, nr, ic))
        strSheetAddress = xlMakeRange(1, ic, i + 4, ic)
        ws.Range(strSheetAddress).NumberFormat = xlLocaleFormat("#,##0")
      Next ic

      strSheetAddress = xlMakeRange(i + 1, 3, i + 4, nContents)
      ' Assigning the values back onto themselves replaces the formulas with their current
      ' results.
      ws.Range(strSheetAddress).Value = ws.Range(strSheetAddress).Value

      strSheetAddress = xlMakeRange(i + 1, 2, i + 4, nContents)
      On Error Resume Next
      ws.Range(strSheetAddress).Font.Bold = True
      On Error GoTo 0
    End If

    ' Built-in properties go into column nContents+1 as Name=Value lines. The header, workbook
    ' name, path and file size take rows 1 to 4, then there is one row per non-empty property,
    ' with 20 spare rows allowed beyond the property count.
    Dim nProps As Integer = AddinModule.ExcelApp.ActiveWorkbook.BuiltinDocumentProperties.Count
    If nProps > 0 Then
      Items = xlCreateRangeArray(nProps + 20, 1)
      Items(1, 1) = "WorkbookProperties"
      nr = 2
      Items(nr, 1) = aaMsg(2628, "Name=", False) & AddinModule.ExcelApp.ActiveWorkbook.Name
      nr = nr + 1
      Items(nr, 1) = aaMsg(2629, "Path=", False) & AddinModule.ExcelApp.ActiveWorkbook.Path
      nr = nr + 1
      On Error Resume Next
      ' If FileLen or Format raises, Resume Next skips the assignment and row 4 stays blank,
      ' because nr was already advanced.
      Items(nr, 1) = aaMsg(2630, "Size=", False) & Format(FileLen(PathAppend(AddinModule.ExcelApp.ActiveWorkbook.Path, AddinModule.ExcelApp.ActiveWorkbook.Name, "", "")), xlLocaleFormat("#,##0")) & aaMsg(2631, "bytes", False)
      On Error GoTo 0
      For Each thisProp In AddinModule.ExcelApp.ActiveWorkbook.BuiltinDocumentProperties
        Dim sPValue As String = ""
        Dim sPName As String = ""
        ' Reading a property's Name or Value can raise. The guard then leaves the string empty,
        ' and a property with an empty value is not listed.
        On Error Resume Next
        sPName = thisProp.name
        sPValue = thisProp.Value
        On Error GoTo 0
        If sPValue <> "" Then
          nr = nr + 1
          Items(nr, 1) = sPName & "=" & sPValue
        End If
      Next
      strSheetAddress = xlMakeRange(1, nContents + 1, nr, nContents + 1)
      AddinModule.ExcelApp.ActiveSheet.Range(strSheetAddress).Value = Items
      AddinModule.ExcelApp.ActiveSheet.Range(strSheetAddress).Font.bold = True
      AddinModule.ExcelApp.ActiveSheet.Range(strSheetAddress).EntireColumn.autofit()
    End If

    ' Custom properties go one column further right, at nContents+2, and only the header cell is
    ' bolded there.
    nProps = AddinModule.ExcelApp.ActiveWorkbook.CustomDocumentProperties.Count
    If nProps > 0 Then
      Items = xlCreateRangeArray(nProps + 1, 1)
      Items(1, 1) = aaMsg(2632, "CustomProperties", False)
      nr = 1
      For Each thisProp In AddinModule.ExcelApp.ActiveWorkbook.CustomDocumentProperties
        Dim sCPValue As String = ""
        Dim sCPName As String = ""
        On Error Resume Next
        sCPName = thisProp.name
        sCPValue = thisProp.Value
        On Error GoTo 0
        If sCPValue <> "" Then
          nr = nr + 1
          Items(nr, 1) = sCPName & "=" & sCPValue
        End If
      Next
      strSheetAddress = xlMakeRange(1, nContents + 2, nr, nContents + 2)
      AddinModule.ExcelApp.ActiveSheet.Range(strSheetAddress).Value = Items
      strSheetAddress = xlMakeCellRange(1, nContents + 2)
      On Error Resume Next
      AddinModule.ExcelApp.ActiveSheet.Range(strSheetAddress).Font.bold = True
      AddinModule.ExcelApp.ActiveSheet.Range(strSheetAddress).EntireColumn.autofit()
      On Error GoTo 0
    End If

    msg = ""

    ' The summary lists the sheet, chart and comment counts and ends with "//". It reaches
    ' FormatSheet only when Init returns True.
    If wksSchema.Init("", "", False, True, True) Then ' always create a schema internally to compare and stash hyperlinks
      msg = THISAPP & aaMsg(2164, "Workbook Index", False) & vbLf
      msg = msg & aaMsg(2967, "# Sheets: ", False) & nSheets & vbLf
      msg = msg & aaMsg(2968, "# Charts: ", False) & nCharts & vbLf
      msg = msg & aaMsg(2969, "# Comments: ", False) & nComments & vbLf
      msg = msg & "//"
      wksSchema.FormatSheet(1, 1, True, msg, False, True, True, True, False)
    End If

    ' now pop the Comments into the cells below the index:

    If v.bExtra Then
      ' Comments start below the totals, with the header at row i+6 and comment j at row i+6+j.
      ' With i = 5, the header lands in row 11 and the first comment in row 12.
      strSheetAddress = xlMakeCellRange(i + 5 + 1, 1)
      ws.Range(strSheetAddress).Value = "Comments"
      On Error Resume Next
      ws.Range(strSheetAddress).Font.Bold = True
      On Error GoTo 0
      For j = 1 To nComments
        ' Each stored comment is split at its first line feed into a cell name and the note text.
        ' For example, "A1" & vbLf & "Check" gives nLF = 3, cell "A1" and note "Check".
        Dim nLF As Integer = InStr(1, Notes(j), vbLf) ' Chr(10)
        Dim sCellName As String = Mid(Notes(j), 1, nLF - 1)
        Dim sNote As String = Mid(Notes(j), nLF + 1)
        strSheetAddress = xlMakeCellRange(i + 6 + j, 1)
        ws.Range(strSheetAddress).Value = sCellName
        strSheetAddress = xlMakeCellRange(i + 6 + j, 2)
        ws.Range(strSheetAddress).Value = sNote
        strSheetAddress = xlMakeRange(i + 6 + j, 1, i + 6 + j, 2)
        ' just for good measure:
        ws.Range(strSheetAddress).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBoth
        ws.Range(strSheetAddress).VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlTop

      Next j
      ' format the columns as needed:
      ws.Range("A1").EntireColumn.AutoFit()
      ' Column B gets a fixed width, and both A and B are set to text format only after their
      ' values are written.
      ws.Range("B1").EntireColumn.ColumnWidth = 36
      ws.Range("A1").EntireColumn.NumberFormat = "@"
      ws.Range("B1").EntireColumn.NumberFormat = "@"
    End If

    Call xlScreenRefresh(True, False, False)
    Call StatusDone()
    oResources.SetCurrentSheet("")

  End Sub

  ''' <summary>
  ''' Returns a new 1D array built for nr entries, holding elements 1 up to the old upper bound of
  ''' Cells; element 0 is not copied. Every old index is written into the new array, so nr must not
  ''' be smaller than the old size.
  ''' </summary>
  Private Function ReDimPreserve1d(Cells As Array, nr As Integer) As Array

    'this function will take a NEW nr to dimension from and preserve the contents of the 1st dimension only of the particular 1D array passed in
    'i know it is odd and has only 1 use but this works fine

    'dimension the new blank array to the desired number of rows:
    Dim NewCells As Array = xlCreateRangeArray(nr, 0)

    Dim rowUBound As Integer = Cells.GetUpperBound(0)

    ' loop thru the original array contents and restore as needed:
    For i = 1 To rowUBound
      NewCells(i) = Cells(i)
    Next

    Return NewCells

  End Function

End Module
