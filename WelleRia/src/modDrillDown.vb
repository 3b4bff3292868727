Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports WelleRia.AddinModule

''' <summary>
''' Drill-down links on result sheets. A link's screen tip names the source rows that a result cell
''' stands for: "WelleRia Drill Down: Command from [book full name]'sheet' (criteria)". Following
''' the link copies those rows to a DrillDown sheet.
''' </summary>
Module modDrillDown

    Private Const xlDrillDownPrefix As String = "WelleRia Drill Down:"

    ''' <summary>
    ''' Result sheets with charts are set up to print in landscape.
    ''' </summary>
    Public bPaginateResultSheets As Boolean = False

    ''' <summary>
    ''' One test of a drill-down's criteria: the source column, the operator ("=", "&lt;", "&lt;=",
    ''' "&gt;", "&gt;=", "Rounded" or a digit test), the value, and for an age test the date the age
    ''' in days is counted to.
    ''' </summary>
    Private Structure DrillTest
        Dim Col As Integer
        Dim Op As String
        Dim Value As String
        Dim AsOf As Date
    End Structure

    Private ReadOnly xlDrillDownDigitTests() As String = {"FirstDigit", "SecondDigit", "First2Digits", "First3Digits", "Last2Digits"}

    ''' <summary>
    ''' The code for a cell that gets its link later from xlDrillDownCreateHyperLinks: the text
    ''' shown, ":" and the drill-down.
    ''' </summary>
    Public Function xlDrillDownHyperLinkCode(ByVal Sheet As Worksheet, ByVal r As Integer, ByVal c As Integer, ByVal sText As String, ByVal sDrill As String) As String
        Return sText & ":" & sDrill
    End Function

    ''' <summary>
    ''' Links cell (r, c) to the drill-down in sCode, which is the text shown, ":" and the
    ''' drill-down. The link points at the cell itself and carries the drill-down as its screen
    ''' tip. A cell that holds the code itself, or nothing, gets the code's text.
    ''' </summary>
    Public Sub xlDrillDownCreateHyperLink(ByVal Sheet As Worksheet, ByVal r As Integer, ByVal c As Integer, ByVal sCode As String)
        Dim i As Integer
        Dim sText As String
        Dim oCell As Range
        Dim d As Double
        On Error Resume Next
        i = InStr(sCode, ":" & xlDrillDownPrefix)
        If i = 0 Then Exit Sub
        sText = Left(sCode, i - 1)
        oCell = Sheet.Range(xlMakeCellRange(r, c))
        If CStr(oCell.Value) = sCode OrElse oCell.Value Is Nothing Then
            ' A band label such as "180+" stays text (IsNumeric would take the trailing sign).
            If Double.TryParse(sText, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Nothing, d) Then oCell.Value = d Else oCell.Value = sText
        End If
        Sheet.Hyperlinks.Add(Anchor:=oCell, Address:="", SubAddress:="'" & Sheet.Name & "'!" & xlMakeCellRange(r, c), ScreenTip:=Mid(sCode, i + 1))
    End Sub

    ''' <summary>
    ''' Turns the codes of xlDrillDownHyperLinkCode in column c, rows r1 to r1 + n - 1, into links.
    ''' </summary>
    Public Sub xlDrillDownCreateHyperLinks(ByVal Sheet As Worksheet, ByVal c As Integer, ByVal r1 As Integer, ByVal n As Integer)
        Dim r As Integer
        For r = r1 To r1 + n - 1
            xlDrillDownCreateHyperLink(Sheet, r, c, CStr(Sheet.Range(xlMakeCellRange(r, c)).Value))
        Next r
    End Sub

    ''' <summary>
    ''' Copies the source rows that meet the drill-down's criteria, under their heading, to the
    ''' DrillDown sheet of the active workbook, below earlier drill-downs, or with the
    ''' DDSeparateSheets option to a new sheet. The block's note names the source and the criteria.
    ''' </summary>
    Public Sub xlDrillDown(ByVal sDrill As String)
        Dim i1 As Integer, i2 As Integer, i3 As Integer
        Dim sCommand As String, sBook As String, sSheet As String, sCriteria As String
        Dim oSource As New clsWorksheetSchema
        Dim lTests As List(Of DrillTest)
        Dim vals As Object
        Dim TagList As Object
        Dim r As Integer, n As Integer, rBlock As Integer
        Dim sDest As String
        Dim dws As Worksheet

        i1 = InStr(sDrill, " from [")
        i2 = InStr(sDrill, "]'")
        i3 = InStrRev(sDrill, "' (")
        If InStr(sDrill, xlDrillDownPrefix) <> 1 Or i1 = 0 Or i2 < i1 Or i3 < i2 Then Exit Sub
        sCommand = Trim(Mid(sDrill, Len(xlDrillDownPrefix) + 1, i1 - Len(xlDrillDownPrefix) - 1))
        sBook = FileNameOf(Mid(sDrill, i1 + 7, i2 - i1 - 7))
        sSheet = Mid(sDrill, i2 + 2, i3 - i2 - 2)
        sCriteria = Mid(sDrill, i3 + 3)
        If Right(sCriteria, 1) = ")" Then sCriteria = Left(sCriteria, Len(sCriteria) - 1)

        If Not xlIsSheet(sBook & "!" & sSheet) Then
            jwMsgBox(aaMsg(2617, "The original workbook (") & sBook & aaMsg(2618, ") is not open"), True)
            Exit Sub
        End If
        If Not oSource.Init(sBook, sSheet, False, True) Then Exit Sub
        lTests = xlDrillDownTests(oSource, sCriteria)
        If lTests Is Nothing Then
            jwMsgBox("Drill down criteria not understood: " & sCriteria, True)
            Exit Sub
        End If

        vals = oSource.Values(1, 1, oSource.endRow, oSource.nCols)
        TagList = xlCreateRangeArray(oSource.endRow, 1)
        n = 0
        For r = oSource.FirstDataRow To oSource.endRow
            If xlDrillDownRowMatches(vals, r, lTests) Then
                TagList(r, 1) = xlaTagColumnIndicator()
                n = n + 1
            End If
        Next r
        If n = 0 Then
            jwMsgBox("No rows of " & sSheet & " match " & sCriteria, True)
            Exit Sub
        End If

        sDest = aaMsg(2966, "DrillDown")
        If xlaGetSettingChecked("Settings", "DDSeparateSheets", False) Or Not xlIsSheet(sDest) Then
            sDest = xlCreateNewSheet(sDest, "", False, False, 30, Nothing)
            If sDest = "" Then Exit Sub
        End If
        dws = xlGetSheet("", sDest)
        ' CopyTaggedRows starts the block in A1 on an empty sheet, else one row below the last.
        rBlock = IIf(dws.UsedRange.Rows.Count > 1, dws.UsedRange.Rows.Count + 2, 1)
        If oSource.CopyTaggedRows(dws, True, TagList, False) Then
            xlAddComment(dws, xlMakeCellRange(rBlock, 1), THISAPP & " Drill Down: " & sCommand & vbLf & aaMsg(1789, "From ") & sBook & "!" & sSheet & vbLf & sCriteria & vbLf & "//", True)
        End If
    End Sub

    ''' <summary>
    ''' Reads criteria such as "Region=East, Year=2020", "Amount &gt; 10 &lt;= 100", "Date &lt;= 30
    ''' days from 2020/01/31", "Amount FirstDigit=5" or "Amount Rounded To 100, 1000", each
    ''' optionally followed by " Group By " and Name=value pairs. Returns Nothing when a column is
    ''' not found or a part is not understood.
    ''' </summary>
    Private Function xlDrillDownTests(ByVal oSchema As clsWorksheetSchema, ByVal sCriteria As String) As List(Of DrillTest)
        Dim lTests As New List(Of DrillTest)
        Dim t As DrillTest
        Dim sCol As String = ""
        Dim aOps() As String = {}
        Dim i As Integer, k As Integer

        i = InStr(sCriteria, " Group By ")
        If i > 0 Then
            If Not xlDrillDownPairs(oSchema, Mid(sCriteria, i + 10), lTests) Then Return Nothing
            sCriteria = Left(sCriteria, i - 1)
        End If
        i = InStr(sCriteria, " days from ")
        If i > 0 Then
            t.AsOf = Date.ParseExact(Mid(sCriteria, i + 11), "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
            sCriteria = Left(sCriteria, i - 1)
        End If

        ' aOps holds operator and value pairs for the column sCol.
        i = InStr(sCriteria, " Rounded To ")
        If i > 0 Then aOps = {"Rounded", Mid(sCriteria, i + 12)}
        For Each sTest As String In xlDrillDownDigitTests
            If i = 0 Then
                i = InStr(sCriteria, " " & sTest & "=")
                If i > 0 Then aOps = {sTest, Mid(sCriteria, i + Len(sTest) + 2)}
            End If
        Next
        If i = 0 Then
            i = InStr(sCriteria, " <")
            If i = 0 Or (InStr(sCriteria, " >") > 0 And InStr(sCriteria, " >") < i) Then i = InStr(sCriteria, " >")
            If i > 0 Then aOps = Split(Trim(Mid(sCriteria, i + 1)), " ")
        End If
        If i = 0 Then
            If xlDrillDownPairs(oSchema, sCriteria, lTests) Then Return lTests
            Return Nothing
        End If

        sCol = Left(sCriteria, i - 1)
        t.Col = oSchema.ColumnNumber(sCol)
        If t.Col = 0 Or UBound(aOps) Mod 2 = 0 Then Return Nothing
        For k = 0 To UBound(aOps) - 1 Step 2
            t.Op = aOps(k)
            t.Value = aOps(k + 1)
            lTests.Add(t)
        Next k
        Return lTests
    End Function

    ''' <summary>
    ''' Adds a test for each "Name=value" of the comma-separated list. False when a name is not a
    ''' column of oSchema.
    ''' </summary>
    Private Function xlDrillDownPairs(ByVal oSchema As clsWorksheetSchema, ByVal sPairs As String, ByVal lTests As List(Of DrillTest)) As Boolean
        Dim t As DrillTest
        Dim sName As String = ""
        Dim sValue As String = ""
        For Each sPair As String In Split(sPairs, ",")
            If Trim(sPair) <> "" Then
                SplitNVP(sPair, "=", sName, sValue)
                If Trim(sName) = "" Then Return False
                t.Col = oSchema.ColumnNumber(Trim(sName))
                If t.Col = 0 Then Return False
                t.Op = "="
                t.Value = Trim(sValue)
                lTests.Add(t)
            End If
        Next
        Return True
    End Function

    Private Function xlDrillDownRowMatches(ByVal vals As Object, ByVal r As Integer, ByVal lTests As List(Of DrillTest)) As Boolean
        For Each t As DrillTest In lTests
            If Not xlDrillDownMatch(vals(r, t.Col), t) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Whether cell value v passes test t. Values are compared as text for "=", as numbers, as
    ''' dates when the test value is a yyyy/MM/dd date, or as the age in days on t.AsOf. A blank
    ''' cell or one that cannot be read as needed fails every other test.
    ''' </summary>
    Private Function xlDrillDownMatch(ByVal v As Object, ByVal t As DrillTest) As Boolean
        Dim x As Double, y As Double
        Dim d As Date
        If t.Op = "=" Then Return StrComp(Trim(CStr(v)), t.Value, CompareMethod.Text) = 0
        If v Is Nothing Then Return False
        Try
            Select Case t.Op
                Case "Rounded"
                    For Each sMultiple As String In Split(t.Value, ",")
                        If CDbl(v) Mod CDbl(sMultiple) = 0 Then Return True
                    Next
                    Return False
                Case "FirstDigit"
                    Return benFirstDigit(CDbl(v)) = CInt(t.Value)
                Case "SecondDigit"
                    Return benSecondDigit(CDbl(v)) = CInt(t.Value)
                Case "First2Digits"
                    Return benFirstTwoDigits(CDbl(v)) = CInt(t.Value)
                Case "First3Digits"
                    Return benFirstThreeDigits(CDbl(v)) = CInt(t.Value)
                Case "Last2Digits"
                    Return benLastTwoDigits(CDbl(v), False) = CInt(t.Value)
            End Select
            If t.AsOf <> Date.MinValue Then
                x = (t.AsOf - xlDrillDownDate(v).Date).Days
                y = CDbl(t.Value)
            ElseIf Date.TryParseExact(t.Value, "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
                x = xlDrillDownDate(v).ToOADate()
                y = d.ToOADate()
            Else
                x = CDbl(v)
                y = CDbl(t.Value)
            End If
            Select Case t.Op
                Case "<"
                    Return x < y
                Case "<="
                    Return x <= y
                Case ">"
                    Return x > y
                Case ">="
                    Return x >= y
            End Select
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' A date cell's value, also when it comes as a serial number.
    ''' </summary>
    Private Function xlDrillDownDate(ByVal v As Object) As Date
        If TypeOf v Is Date Then Return v
        If IsNumeric(v) Then Return Date.FromOADate(CDbl(v))
        Return CDate(v)
    End Function

    ''' <summary>
    ''' Writes every cell of the grid, header row first, to a new sheet named after sName in the
    ''' active workbook, or in a new workbook when none is open.
    ''' </summary>
    Public Sub GridToExcel(ByVal Grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal sName As String)
        Dim aCells As Object
        Dim nR As Integer = Grid.Rows.Count
        Dim nC As Integer = Grid.Cols.Count
        Dim r As Integer, c As Integer
        If ExcelApp.ActiveWorkbook Is Nothing Then ExcelApp.Workbooks.Add()
        If xlCreateNewSheet(xlNormalizeName(sName), "", False, False, 30, Nothing) = "" Then Exit Sub
        aCells = xlCreateRangeArray(nR, nC)
        For r = 0 To nR - 1
            For c = 0 To nC - 1
                aCells(r + 1, c + 1) = Grid(r, c)
            Next c
        Next r
        With CType(ExcelApp.ActiveSheet, Worksheet)
            .Range(xlMakeRange(1, 1, nR, nC)).Value = aCells
            .Range(xlMakeRange(1, 1, 1, nC)).Font.Bold = True
            .Range(xlMakeRange(1, 1, nR, nC)).Columns.AutoFit()
        End With
    End Sub

End Module
