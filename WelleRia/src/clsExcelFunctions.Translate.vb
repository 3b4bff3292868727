' Translates an English spreadsheet function name into another language using two lookup tables.
' It first finds the target language's index in functionLanguages. It then scans column 0 of
' functionNames for the English name and returns that row's entry in the target column. If either
' lookup fails, it returns the input unchanged.
Partial Public Class clsExcelFunctions

    Public Function xlateFunction(ByVal englishFunction As String, ByVal toLanguage As String) As String
        Dim i As Integer
        Dim iTargetLanguage As Integer
        xlateFunction = englishFunction
        iTargetLanguage = -1

        For i = 0 To nLangs - 1
            If functionLanguages(i) = toLanguage Then
                iTargetLanguage = i
                Exit For
            End If
        Next i

        If (iTargetLanguage <> -1) Then
            For i = 0 To nFns - 1
                If functionNames(i, 0) = englishFunction Then
                    xlateFunction = functionNames(i, iTargetLanguage)
                    Exit For
                End If
            Next i
        End If

    End Function
End Class
