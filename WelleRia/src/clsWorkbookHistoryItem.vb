''' <summary>
''' Holds one workbook entry's path, time, flags, category, and user, machine and domain fields.
''' </summary>
Class clsWorkbookHistoryItem

    Public path As String
    Public dt As DateTime
    Public Favorite As Integer
    Public AutoOpen As Integer
    Public Category As String
    Public User As String
    Public Machine As String
    Public Domain As String

End Class
