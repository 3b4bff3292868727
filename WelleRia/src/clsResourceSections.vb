' Loads named resource sections and a table of variables, and expands %name% placeholders in text.
' String-table and text-block sections are read from an open StreamReader up to the next line
' starting with "[/", and blank lines and ';' comment lines are skipped. String tables split each
' line at '|' into a key and a value, while text blocks keep their lines in a 1-based array.
' Variables come either from a *.Settings.txt file of name=value lines (Load5) or from the
' Products and Variables database tables (Load), and both loaders first add language and
' product-name entries.
Option Strict Off
Option Explicit On

Imports System.IO

Friend Class clsResourceStringTable
    Public name As String
    Public Count As Integer
    Public Items As New Collection
    Public Text
    Public bDirty As Boolean
    ''' <summary>
    ''' Resolved when the object is constructed, so oResources must already hold a "main" variable
    ''' set before any string table is created.
    ''' </summary>
    Dim Variables As clsResourceVariables = oResources.Variables("main")

    Public Sub Load(oFh As StreamReader, sName As String)
        Dim i As Integer
        Dim sLine As String
        ' Drops the last character of sName, so "Menu]" becomes "Menu".
        name = Mid(sName, 1, Len(sName) - 1)
        Do While Not oFh.EndOfStream
            sLine = oFh.ReadLine()
            ' Reading stops at the first line whose left-trimmed start is "[/", or at end of
            ' stream, so the reader is left just past the section's closing line.
            If Left(LTrim(sLine), 2) = "[/" Then Exit Do
            If sLine.Trim <> "" And Not Left(sLine.Trim, 1) = ";" Then
                Count = Count + 1 ' only count non-comment and non-empty lines
                Text = Text & sLine & vbCrLf
            End If
        Loop
        Dim s As String
        Dim p As Integer
        Dim iStart As Integer = 1
        Dim iEnd As Integer = InStr(iStart, Text, vbCrLf, vbTextCompare)
        Dim Key As String
        Dim Value As String
        ' Count equals the number of lines appended to Text, so each pass cuts exactly one
        ' CRLF-terminated line and then moves iStart past the CRLF.
        For i = 1 To Count
            s = Mid(Text, iStart, iEnd - iStart)
            p = InStr(1, s, "|", vbTextCompare)
            ' Splits at the first '|', so "Title|A|B" gives key "Title" and value "A|B"; a line
            ' with no '|', or one starting with '|', becomes a key with an empty value.
            If p > 1 Then
                Key = Mid(s, 1, p - 1)
                Value = Mid(s, p + 1)
            Else
                Key = s
                Value = ""
            End If
            ' Collection keys must be unique and compare case-insensitively; a repeated key raises
            ' an error here because Load has no error handler.
            Items.Add(Value, Key, Nothing, Nothing)
            iStart = iEnd + 2
            iEnd = InStr(iStart, Text, vbCrLf, vbTextCompare)
        Next

    End Sub
    ''' <summary>
    ''' Does not read Items; it only runs the given text through the "main" variable set's
    ''' placeholder expansion.
    ''' </summary>
    Public Function m(ByVal sName As String) As String

        m = Variables.SubstituteVariables(sName)

    End Function
End Class
Friend Class clsResourceTextBlock
    Public name As String
    Public Count As Integer
    Public Items() As Object

    Public Text As String
    ''' <summary>
    ''' RawText keeps every line of the section, including blanks and comments, while Text and Items
    ''' keep only content lines.
    ''' </summary>
    Public RawText As String = ""
    Public Sub Load(oFh As StreamReader, sName As String)

        Dim i As Integer
        Dim sLine As String

        name = Mid(sName, 1, Len(sName) - 1)
        Do While Not oFh.EndOfStream
            sLine = oFh.ReadLine()
            If Left(LTrim(sLine), 2) = "[/" Then Exit Do

            RawText = RawText & sLine & vbCrLf
            If sLine.Trim <> "" And Not Left(sLine.Trim, 1) = ";" Then
                Count = Count + 1 ' only count non-comment and non-empty lines
                Text = Text & sLine & vbCrLf
            End If
        Loop

        'don't save the empty and comment lines
        ReDim Items(Count)

        ' Items was sized to Count + 1 and is filled from index 1 to Count, so index 0 stays
        ' empty.
        Dim iStart As Integer = 1
        Dim iEnd As Integer = InStr(iStart, Text, vbCrLf, vbTextCompare)
        For i = 1 To Count
            Items(i) = Mid(Text, iStart, iEnd - iStart)
            iStart = iEnd + 2
            iEnd = InStr(iStart, Text, vbCrLf, vbTextCompare)
        Next

    End Sub
End Class
Friend Class clsResourceVariables
    Public name As String
    Public Count As Integer
    Public Items As New Collection


    Public Text As String

    ''' <summary>
    ''' Prefers THISAPP.Settings.txt, falls back to THISAPP.ExcelFunctions.EN.txt, and returns ""
    ''' when neither file exists.
    ''' </summary>
    Private Function GetSettingsFile() As String
        Dim sFilename As String = PathAppend(ProductPath, THISAPP & ".Settings.txt", "", "")
        If isFile(sFilename) Then
            GetSettingsFile = sFilename
        Else
            sFilename = PathAppend(ProductPath, THISAPP & ".ExcelFunctions.EN.txt", "", "")
            If isFile(sFilename) Then
                GetSettingsFile = sFilename
            Else
                GetSettingsFile = ""
            End If
        End If
    End Function
    Sub Load5()
        ' Under Resume Next, adding a key that already exists fails silently, so the first entry
        ' wins and the file cannot override the three built-in keys added below.
        On Error Resume Next

        name = "main"
        Dim s As String
        ' Dir returns the name of the first file in ProductPath that matches the pattern.
        Dim sFileName As String = Dir(PathAppend(ProductPath, "*.Settings.txt", "", ""))
        Dim sText As String = LoadTextFile(PathAppend(ProductPath, sFileName, "", ""), "", False)
        Dim aStr() As String = TextToArray(sText)

        Dim iMax As Integer = aStr.GetUpperBound(0)
        Dim Key As String
        Dim Value As String

        Key = "language" : Value = LanguageCode : Items.Add(Value, Key, Nothing, Nothing)
        Key = "ProductName" : Value = THISAPPFULL : Items.Add(Value, Key, Nothing, Nothing)
        Key = "ProductNameShort" : Value = THISAPP : Items.Add(Value, Key, Nothing, Nothing)
        ' Runs i from 1 to iMax + 1 and reads aStr(i - 1), which covers indices 0 through iMax.
        For i As Integer = 1 To iMax + 1
            Key = "" : Value = ""
            s = aStr(i - 1).Trim
            If s <> "" And Not s.StartsWith(";") Then
                Call SplitNVP(s, "=", Key, Value)
                ' Lines where SplitNVP yields an empty key or an empty value are dropped.
                If Key <> "" And Value <> "" Then
                    Items.Add(Value, Key, Nothing, Nothing)
                End If
            End If
        Next i

    End Sub
    Public Sub Load(sName As String, Product As String)


        On Error Resume Next
        name = sName
        ' Single quotes are doubled so that the product name stays inside the SQL string literal.
        Dim oProducts As DataTable = oDB.GetTable("Select * From Products Where [Product] = '" & Replace(Product, "'", "''") & "'")
        If oProducts Is Nothing Then Exit Sub
        Dim oVariables As DataTable = oDB.GetTable("Select * From Variables Where [Language] = '" & Replace(LanguageCode, "'", "''") & "' and [Product] = '" & Replace(Product, "'", "''") & "'")
        If oVariables Is Nothing Then Exit Sub

        Dim ItemName As String
        Dim ItemValue As String
        ItemName = "language" : ItemValue = LanguageCode : Items.Add(ItemValue, ItemName, Nothing, Nothing)
        ItemName = "ProductName" : ItemValue = oProducts.Rows.Item(0)("ProductName") : Items.Add(ItemValue, ItemName, Nothing, Nothing)
        ItemName = "ProductNameShort" : ItemValue = oProducts.Rows.Item(0)("ProductNameShort") : Items.Add(ItemValue, ItemName, Nothing, Nothing)

        On Error Resume Next
        Dim r As DataRow
        For Each r In oVariables.Rows
            ItemName = r("VarName")
            ItemValue = ""

            ' VarType picks the column that holds the value; any other type stores an empty
            ' string.
            Select Case r("VarType")
                Case "Text"
                    ItemValue = r.Item("VarText")
                Case "Memo"
                    ItemValue = r.Item("VarMemo")
            End Select

            ' A duplicate VarName fails under Resume Next, so the first row for that name is kept.
            Items.Add(ItemValue, ItemName, Nothing, Nothing)
        Next
        On Error GoTo 0

        oProducts.Clear()
        oVariables.Clear()
        oProducts = Nothing
        oVariables = Nothing
    End Sub

    ''' <summary>
    ''' Nothing in gives Nothing out; otherwise at least one pass runs, and passes repeat until
    ''' fewer than two '%' signs remain.
    ''' </summary>
    Public Function SubstituteVariables(ByVal srcString As String) As String
        Dim sReturn As String = Nothing
        Dim p As Integer
        Dim p2 As Integer

        If srcString Is Nothing Then
        Else
            Dim s As String = srcString
            p = InStr(1, s, "%", vbTextCompare)
            p2 = InStr(p + 1, s, "%", vbTextCompare)
            Do
                s = pSubstituteVariables(s)
                p = InStr(1, s, "%", vbTextCompare)
                p2 = InStr(p + 1, s, "%", vbTextCompare)
                If p = 0 Or p2 = 0 Then Exit Do
            Loop
            sReturn = s
        End If
        SubstituteVariables = sReturn
    End Function
    Private Function pSubstituteVariables(ByVal srcString As String) As String
        On Error Resume Next
        Dim p As Integer
        Dim p2 As Integer
        Dim sVarName As String
        Dim sValue As String

        ' A string that is exactly one "%name%" token is replaced by that item's value directly.
        If Left(srcString, 1) = "%" And Right(srcString, 1) = "%" And InStr(2, srcString, "%", vbTextCompare) = Len(srcString) Then
            sVarName = Mid(srcString, 2, Len(srcString) - 2)
            pSubstituteVariables = Items(sVarName)
        Else
            pSubstituteVariables = srcString
        End If
        ' Built-in application tokens are replaced first, ignoring case, before any lookup in
        ' Items.
        pSubstituteVariables = Replace(pSubstituteVariables, "%AppPath%", AppPath, , , vbTextCompare)
        pSubstituteVariables = Replace(pSubstituteVariables, "%app.major%", AppMajorVersion, , , vbTextCompare)
        pSubstituteVariables = Replace(pSubstituteVariables, "%app.minor%", AppMinorVersion, , , vbTextCompare)
        pSubstituteVariables = Replace(pSubstituteVariables, "%app.revision%", AppRevision, , , vbTextCompare)

        p = InStr(1, pSubstituteVariables, "%", vbTextCompare)
        p2 = InStr(p + 1, pSubstituteVariables, "%", vbTextCompare)
        ' Each pass takes the first two '%' signs and then rescans from the start, so a
        ' substituted value that itself contains tokens is expanded too.
        While p > 0 And p2 > 0
            sVarName = Mid(pSubstituteVariables, p + 1, p2 - p - 1)
            If sVarName = "affid" Then
                sValue = gAffId
                pSubstituteVariables = Mid(pSubstituteVariables, 1, p - 1) & sValue & Mid(pSubstituteVariables, p2 + 1)
            Else
                sValue = ""
                ' A missing key raises an error and leaves sValue as "", so the token is removed:
                ' "a%x%b" becomes "ab", and "50% to 60%" becomes "50".
                sValue = Items(sVarName)
                If Err.Number = 0 Then
                    pSubstituteVariables = Mid(pSubstituteVariables, 1, p - 1) & sValue & Mid(pSubstituteVariables, p2 + 1)
                Else
                    pSubstituteVariables = Mid(pSubstituteVariables, 1, p - 1) & sValue & Mid(pSubstituteVariables, p2 + 1)
                End If
            End If
            p = InStr(1, pSubstituteVariables, "%", vbTextCompare)
            p2 = InStr(p + 1, pSubstituteVariables, "%", vbTextCompare)
        End While

    End Function
    ''' <summary>
    ''' Returns Nothing when ItemName is not a key, because the failed lookup is skipped.
    ''' </summary>
    Public Function GetItemValue(ItemName As String) As String
        On Error Resume Next

        GetItemValue = Items(ItemName)

        On Error GoTo 0
    End Function
End Class
