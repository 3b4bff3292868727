Imports Microsoft.Office.Interop

''' <summary>
''' The audit of one worksheet for the workbook and sheet index: its name and type, then counts
''' (rows, columns and cells of the used range, formulas, values, comments, hyperlinks, charts).
''' xlAuditSheet takes them from a sheet; ItemsHeaders and ItemsValues copy the item names and the
''' last audit into an output array, one item a column.
''' </summary>
Friend Class clsWorksheetIndex

    Public ReadOnly nItems As Integer = 10 ' number of audit items
    Public bExtra As Boolean = True ' items 3 to nItems are counts, so the index adds Total, Average, Max and Min rows
    Private Items(10) As Object ' the values of the last audited sheet, 1 to nItems

    ''' <summary>
    ''' Writes the item names into row r of cells, from column c on.
    ''' </summary>
    Public Sub ItemsHeaders(ByVal cells As Object, ByVal r As Integer, ByVal c As Integer)
        Dim Headers() As String = {aaMsg(2043, "Worksheet", False), aaMsg(2119, "Type", False), aaMsg(3250, "Rows", False), _
            aaMsg(2958, "Columns", False), aaMsg(-1, "Cells", False), aaMsg(-1, "Formulas", False), aaMsg(-1, "Values", False), _
            aaMsg(-1, "Comments", False), aaMsg(-1, "Hyperlinks", False), aaMsg(-1, "Charts", False)}
        For i As Integer = 1 To nItems
            cells(r, c + i - 1) = Headers(i - 1)
        Next
    End Sub

    ''' <summary>
    ''' Writes the values of the last audited sheet into row r of cells, from column c on.
    ''' </summary>
    Public Sub ItemsValues(ByVal cells As Object, ByVal r As Integer, ByVal c As Integer)
        For i As Integer = 1 To nItems
            cells(r, c + i - 1) = Items(i)
        Next
    End Sub

    ''' <summary>
    ''' Audits sheet. With bHyperlink the name is a link to the sheet's A1, for an index kept in the
    ''' same workbook. pc, when 0 or more, is the percent shown on the status while the cells are
    ''' counted.
    ''' </summary>
    Public Sub xlAuditSheet(ByVal sheet As Excel.Worksheet, Optional ByVal bHyperlink As Boolean = False, Optional ByVal pc As Integer = -1)
        Dim Used As Excel.Range = sheet.UsedRange
        Dim Formulas As Object = Used.Formula
        Dim nFormulas As Integer = 0, nValues As Integer = 0

        If pc >= 0 Then StatusUpdateElapsed("", aaMsg(2636, "Processing ", False) & sheet.Name, pc)

        If Not IsArray(Formulas) Then Formulas = New Object(,) {{Formulas}}
        For Each f As Object In Formulas
            If Left(CStr(f), 1) = "=" Then
                nFormulas = nFormulas + 1
            ElseIf CStr(f) <> "" Then
                nValues = nValues + 1
            End If
        Next

        If bHyperlink Then
            Items(1) = "=" & xlHyperlinkExpression("#'" & Replace(sheet.Name, "'", "''") & "'!A1", sheet.Name)
        Else
            Items(1) = sheet.Name
        End If
        Items(2) = TypeName(sheet)
        Items(3) = Used.Rows.Count
        Items(4) = Used.Columns.Count
        Items(5) = Used.Cells.Count
        Items(6) = nFormulas
        Items(7) = nValues
        Items(8) = sheet.Comments.Count
        Items(9) = sheet.Hyperlinks.Count
        Items(10) = sheet.ChartObjects.Count
    End Sub

End Class
