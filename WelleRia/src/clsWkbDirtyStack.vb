Imports Microsoft.Office.Interop

''' <summary>
''' Keeps a workbook's Saved state while a command runs: Save pushes the workbook (the active one
''' when none is given) with its Saved flag, Restore pops the last one pushed and sets the flag back,
''' so work that only refreshes the screen or is undone leaves the book as clean as it was.
''' </summary>
Friend Class clsWkbDirtyStack

    Private Books As New Stack(Of Excel.Workbook)
    Private SavedFlags As New Stack(Of Boolean)

    Public Sub Save(Optional ByVal wkb As Excel.Workbook = Nothing)
        If wkb Is Nothing Then wkb = AddinModule.ExcelApp.ActiveWorkbook
        ' with no workbook open an empty entry is pushed, so Save and Restore stay in pairs
        SavedFlags.Push(wkb Is Nothing OrElse wkb.Saved)
        Books.Push(wkb)
    End Sub

    ''' <summary>
    ''' Restoring more often than saving does nothing.
    ''' </summary>
    Public Sub Restore()
        If Books.Count = 0 Then Exit Sub
        Dim wkb As Excel.Workbook = Books.Pop()
        Dim bSaved As Boolean = SavedFlags.Pop()
        If wkb IsNot Nothing Then wkb.Saved = bSaved
    End Sub

End Class
