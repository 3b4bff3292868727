' Declares a language list, a two-dimensional string table of names, and two public integer
' counts.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms


Partial Public Class clsExcelFunctions
    Dim functionLanguages As String()
    Dim functionNames As String(,)

    Public nFns, nLangs As Integer

End Class
