''' <summary>
''' Small string and value helpers: a nesting-aware reverse search, character classification,
''' trimming and escaped replace, splitting into count-prefixed arrays or name/value pairs,
''' DBNull-tolerant conversions and an in-place bubble sort. The helpers are independent of one
''' another; only IsAlphaNumericCharacter builds on the two classification functions.
''' </summary>
Module modStringUtils

    ''' <summary>
    ''' Scans right to left one character at a time; each tokenAlt raises the depth and each token
    ''' lowers it, and the 1-based position where the depth reaches zero or below is returned, or 0
    ''' if that never happens. For "(a(b)c)" with token "(" and tokenAlt ")", the depth goes 1, 2,
    ''' 1, 0 and the result is 1. Only single-character tokens can match.
    ''' </summary>
    Function InstrRevNested(inText As String, token As String, tokenAlt As String) As Integer
        Dim intPos As Integer
        Dim sTest As String
        Dim intNest As Integer

        intNest = 0
        For intPos = inText.Length To 1 Step -1
            sTest = Mid(inText, intPos, 1)

            Select Case sTest
                Case token
                    intNest -= 1
                    If intNest <= 0 Then
                        Return (intPos)
                    End If
                Case tokenAlt
                    intNest += 1
            End Select
        Next

        Return (0)
    End Function

    Public Function IsAlphabeticCharacter(c As String) As Boolean
        Dim n As Integer
        Dim bRC As Boolean = False

        ' Under English culture only ASCII letters count; otherwise any character above space that
        ' is not one of the listed symbols or digits counts, so accented and non-Latin letters
        ' pass.
        If IsEnglishCulture() Then
            If (c >= "a" And c <= "z") Or _
             (c >= "A" And c <= "Z") Then
                bRC = True
            End If
        Else ' International support
            n = AscW(c)
            ' The empty Case branches leave bRC False for those symbols and digits.
            If n > Asc(" ") Then
                Select Case c
                    Case "~"
                    Case "`"
                    Case "!"
                    Case "@"
                    Case "#"
                    Case "$"
                    Case "%"
                    Case "^"
                    Case "&"
                    Case "*"
                    Case "("
                    Case ")"
                    Case "+"
                    Case "-"
                    Case "="
                    Case "\"
                    Case "|"
                    Case "{"
                    Case "}"
                    Case "["
                    Case "]"
                    Case "'"
                    Case Chr(34)
                    Case ":"
                    Case ";"
                    Case "."
                    Case ","
                    Case "?"
                    Case "/"
                    Case "<"
                    Case ">"
                    Case "0" To "9"
                    Case Else
                        bRC = True
                End Select
            End If
        End If
        Return (bRC)
    End Function

    Public Function IsNumericCharacter(c As String) As Boolean
        Dim bRC As Boolean = False
        If (c >= "0" And c <= "9") Then
            bRC = True
        End If
        Return (bRC)
    End Function

    Public Function IsAlphaNumericCharacter(c As String) As Boolean
        Dim bRC As Boolean
        bRC = IsAlphabeticCharacter(c) Or IsNumericCharacter(c)
        Return (bRC)
    End Function

    Public Function AllTrim(txt As String) As String
        Return txt.Trim
    End Function

    Public Function WSTrim(str As String) As String
        Dim sNew As String = str

        ' *** Special routine to trim in a user friendly way by special requirement. ***
        If str <> "" Then
            ' Only trailing characters with codes of 32 or below are removed; leading whitespace
            ' is kept.
            While sNew <> "" AndAlso Asc(Right(sNew, 1)) <= 32
                sNew = Left(sNew, Len(sNew) - 1)
            End While
        End If

        WSTrim = sNew
    End Function

    Public Function myReplace(Source As String, Find As String, Repl As String) As String
        ' Callers can pass escapes as literal text: "\r" and "\n" become CR and LF, and "\44"
        ' becomes a comma, so "a\nb" is searched as a, LF, b.
        Find = Replace(Find, "\r", vbCr)
        Find = Replace(Find, "\n", vbLf)
        Find = Replace(Find, "\44", ",")
        Repl = Replace(Repl, "\r", vbCr)
        Repl = Replace(Repl, "\n", vbLf)
        Repl = Replace(Repl, "\44", ",")
        myReplace = Replace(Source, Find, Repl)
    End Function

    Public Function myTrim(Source As String) As String
        Dim sResult As String = ""
        Dim i As Integer = Len(Source)
        Do While i > 0
            ' Walks back to the last character that sorts above a space; a string that is all
            ' blanks yields "".
            If Mid(Source, i, 1) > " " Then Exit Do
            i = i - 1
        Loop
        If i > 0 Then sResult = Mid(Source, 1, i)
        myTrim = sResult
    End Function

    Public Function TextToArray(txt As String) As String()
        Return Split(txt, vbCrLf)
    End Function

    Public Function Chop(str As String) As String
        If Len(str) > 0 Then
            Chop = Left(str, Len(str) - 1)
        Else
            Chop = str
        End If
    End Function

    Public Function Chomp(str As String) As String
        If Len(str) > 0 Then
            Select Case Right(str, 1)
                Case "\", "/"
                    Chomp = Left(str, Len(str) - 1)
                Case Else
                    Chomp = str
            End Select
        Else
            Chomp = str
        End If
    End Function

    Public Function ParseString(txt As String, Optional delim As String = ",", Optional nArgs As Integer = 16) As String()
        ' Slot 0 holds the field count as text and slots 1..nArgs hold the fields, with unused
        ' slots set to "", so "a,b" gives {"2","a","b","",...}. An empty txt gives a count of "0".
        ' Only the first character of delim is used.
        Dim ia(0 To nArgs + 1) As String
        Dim j As Integer
        Dim i As Integer
        Dim na() As String
        Dim n As Integer

        ia(0) = "0"
        For j = 1 To nArgs
            ia(j) = ""
        Next j

        If txt <> "" Then
            na = txt.Split(CChar(delim))
            n = UBound(na) + 1
            ia(0) = n.ToString
            For i = 1 To n
                ia(i) = na(i - 1)
            Next i
        End If
        ParseString = ia
    End Function

    Public Sub SplitNVP(sBuf As String, sSep As String, ByRef sName As String, ByRef sValue As String)
        Dim k As Integer

        ' The match ignores case; "key=val" with "=" gives the name "key" and the value "val". The
        ' value starts one character after the match, and if there is no separator both outputs
        ' are emptied.
        k = InStr(1, sBuf, sSep, vbTextCompare)

        If k <= 0 Then
            sName = ""
            sValue = ""
            Exit Sub
        End If

        sName = Mid(sBuf, 1, k - 1)
        sValue = Mid(sBuf, k + 1)
    End Sub

    Public Function dbNull2Str(o As Object) As String
        ' On Error Resume Next suppresses a failing ToString, so the function returns its default
        ' value.
        On Error Resume Next
        If IsDBNull(o) Then
            dbNull2Str = ""
            Exit Function
        End If
        dbNull2Str = o.ToString
    End Function

    Public Function dbNull2Int(o As Object) As Integer
        On Error Resume Next
        If IsDBNull(o) Then
            dbNull2Int = 0
            Exit Function
        End If
        ' When CInt cannot convert the value, the suppressed error leaves the default of 0.
        dbNull2Int = CInt(o)
    End Function

    Public Function vbTabs(n As Integer) As String
        Dim sRC As String = ""
        Dim i As Integer
        For i = 1 To n
            sRC &= vbTab
        Next
        Return sRC
    End Function

    ''' <summary>
    ''' Sorts elements 1 through plngMaxItem ascending in place and ignores index 0, repeating
    ''' passes until one pass makes no swap.
    ''' </summary>
    Public Sub BubbleSortString(pstrArray() As Object, plngMaxItem As Integer)
        Dim varTemp As String
        Dim blnChange As Boolean
        Dim lngI As Integer

        Do
            blnChange = False
            For lngI = 1 To plngMaxItem - 1
                If pstrArray(lngI) > pstrArray(lngI + 1) Then
                    blnChange = True
                    varTemp = CStr(pstrArray(lngI))
                    pstrArray(lngI) = pstrArray(lngI + 1)
                    pstrArray(lngI + 1) = varTemp
                End If
            Next
        Loop While blnChange
    End Sub
End Module
