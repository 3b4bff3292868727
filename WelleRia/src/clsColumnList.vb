''' <summary>
''' Holds a table name and its column names, 1-based, with a parallel selection flag for each
''' column. Init copies the names from index 1 and marks every column selected. SelectColumns passes
''' the same two arrays to xlSelectColumns and returns its result. The counting, lookup and
''' field-list functions read only the flags, so a column's number is its index in ColNames. For
''' example, with flags False, True, True, nthSelectedCol(2) returns 3, and
''' GetSelectedFieldList("[", "]") joins the second and third names, each in brackets, with commas;
''' with nothing selected it returns an empty string.
''' </summary>
Class clsColumnList
    Public bSelected() As Boolean
    Public ColNames() As String
    Public nCols As Integer
    Public TableName As String
    Public ColumnEncapsulatorOpen, ColumnEncapsulatorClose As String
    Public TableEncapsulatorOpen, TableEncapsulatorClose As String
    Sub Init(tbl As String, n As Integer, colNamesArray As Object)
        nCols = n
        TableName = tbl
        ReDim bSelected(n)
        ReDim ColNames(n)
        For i = 1 To nCols
            ColNames(i) = colNamesArray(i)
            bSelected(i) = True
        Next i
    End Sub
    Function nSelectedCols() As Integer
        Dim count As Integer = 0
        For i = 1 To nCols
            If (bSelected(i)) Then count = count + 1
        Next i
        nSelectedCols = count
    End Function
    Function nthSelectedCol(n As Integer) As Integer
        Dim count As Integer = 0
        For i = 1 To nCols
            If (bSelected(i)) Then
                count = count + 1
                If (count = n) Then
                    nthSelectedCol = i
                    Exit Function
                End If
            End If
        Next i
        nthSelectedCol = 0
    End Function
    Function SelectColumns(Title As String, FrameTitle As String) As Integer
        SelectColumns = xlSelectColumns(ColNames, bSelected, Title, FrameTitle)
    End Function

    Public Function GetSelectedFieldList(Optional OpenQ As String = "",
                                         Optional CloseQ As String = "") As String
        GetSelectedFieldList = "*"
        Dim cols = ""
        For i = 1 To nCols
            If (bSelected(i)) Then
                If (cols <> "") Then cols = cols & ","

                cols = cols & OpenQ + Me.ColNames(i) + CloseQ
            End If
        Next i
        GetSelectedFieldList = cols
    End Function
End Class
