''' <summary>
''' Where a result sheet came from, read from the audit-trail note in its A1 cell ("From
''' Book!Sheet"), and which of its columns holds the original row numbers.
''' </summary>
Friend Class clsWorksheetInfo
    Public parentBook As String = ""
    Public parentSheet As String = ""
    ''' <summary>
    ''' True when the parent workbook is open and still holds the parent sheet.
    ''' </summary>
    Public bParentIsOpen As Boolean
    ''' <summary>
    ''' The column headed OriginalRow, or 0 when there is none.
    ''' </summary>
    Public OriginalRowNumbersColumn As Integer

    Public Sub Attach(ByVal sh As Object)
        Dim c As Integer
        On Error Resume Next
        ' A quoted book, as in "'My Book'!Data", loses its quotes, as in xlAddinDoubleClick.
        SplitNVP(xlAddinComment(aaMsg(2600, "From"), xlComment(sh, "A1")), "!", parentBook, parentSheet)
        If Left(parentBook, 1) = "'" Then parentBook = Mid(parentBook, 2, Len(parentBook) - 2)
        bParentIsOpen = parentSheet <> "" AndAlso xlIsSheet(parentBook & "!" & parentSheet)
        For c = 1 To sh.UsedRange.Columns.Count
            If CStr(sh.Range(xlMakeCellRange(1, c)).Value) = aaMsg(2289, "OriginalRow", False) Then
                OriginalRowNumbersColumn = c
                Exit For
            End If
        Next c
    End Sub
End Class
