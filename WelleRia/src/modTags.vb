Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports WelleRia.AddinModule

''' <summary>
''' Tags mark rows: the tag column, headed xlaTagColumnName, holds xlaTagColumnIndicator in each
''' tagged row, and clsWorksheetSchema.ConditionalFormat highlights those rows. The commands bind
''' wksSchema to the named sheet, or to the active one when the names are "". Tagging adds tags
''' and leaves the tags of other rows as they are.
''' </summary>
Module modTags

    ''' <summary>
    ''' The TagColumnIndicator setting. It is read on first use, and the Options form sets it.
    ''' </summary>
    Public gTagColumnIndicator As String = ""

    Public Function xlaTagColumnName() As String
        Return "Tag"
    End Function

    Public Function xlaTagColumnIndicator() As String
        If gTagColumnIndicator = "" Then gTagColumnIndicator = xlaGetSetting("Settings", "TagColumnIndicator", "T")
        Return gTagColumnIndicator
    End Function

    ''' <summary>
    ''' The highlight of tagged (bTagged) or untagged rows, from the Tagged... and UnTagged...
    ''' settings that the Options form saves. Untagged rows default to black on white, tagged rows
    ''' to black on light yellow.
    ''' </summary>
    Public Function xlaTagInteriorColorIndex(ByVal bTagged As Boolean) As Integer
        Return xlaGetSetting("Settings", IIf(bTagged, "Tagged", "UnTagged") & "InteriorColorIndex", IIf(bTagged, 36, 2), True)
    End Function

    Public Function xlaTagFontColorIndex(ByVal bTagged As Boolean) As Integer
        Return xlaGetSetting("Settings", IIf(bTagged, "Tagged", "UnTagged") & "FontColorIndex", 1, True)
    End Function

    ''' <summary>
    ''' 1 for bold, 0 for normal. TaggedFontWeight is saved as a check box, UnTaggedFontWeight as a
    ''' number.
    ''' </summary>
    Public Function xlaTagFontWeight(ByVal bTagged As Boolean) As Integer
        If bTagged Then Return Bool2Number(xlaGetSettingChecked("Settings", "TaggedFontWeight", False))
        Return xlaGetSetting("Settings", "UnTaggedFontWeight", 0, True)
    End Function

    Public Function xlaTagColumnFontFace() As String
        Return xlaGetSetting("Settings", "TagColumnFontFace", "Arial")
    End Function

    Public Function xlaTagColumnFontSize() As Integer
        Return xlaGetSetting("Settings", "TagColumnFontSize", 10, True)
    End Function

    Public Function xlaTagColumnFontBold() As Boolean
        Return xlaGetSettingChecked("Settings", "TagColumnFontBold", True)
    End Function

    Public Function xlaTagColumnFontItalic() As Boolean
        Return xlaGetSettingChecked("Settings", "TagColumnFontItalic", False)
    End Function

    Public Function xlaTagColumnFontUnderline() As Boolean
        Return xlaGetSettingChecked("Settings", "TagColumnFontUnderline", False)
    End Function

    ''' <summary>
    ''' The tag cell of row r, or Nothing when the sheet has no tag column. Like
    ''' clsWorksheetSchema.Init, the rightmost column headed with the tag column name counts.
    ''' </summary>
    Public Function xlFindTagColumn(ByVal Sheet As Worksheet, ByVal r As Integer) As Range
        Dim c As Integer
        xlFindTagColumn = Nothing
        For c = Sheet.UsedRange.Columns.Count To 1 Step -1
            If CStr(Sheet.Range(xlMakeCellRange(1, c)).Value) = xlaTagColumnName() Then
                Return Sheet.Range(xlMakeCellRange(r, c))
            End If
        Next c
    End Function

    ''' <summary>
    ''' On the sheet wksSchema is bound to, tags (or with bTag False untags) each data row r for
    ''' which bRow(r) holds, then rebuilds the highlighting. Returns the number of such rows.
    ''' </summary>
    Private Function xlSetTags(ByVal bTag As Boolean, ByVal bRow As Func(Of Integer, Boolean)) As Integer
        Dim ta As Object
        Dim r As Integer
        Dim n As Integer = 0
        ta = wksSchema.TagValues()
        For r = wksSchema.FirstDataRow To wksSchema.endRow
            If bRow(r) Then
                ta(r, 1) = IIf(bTag, xlaTagColumnIndicator(), "")
                n = n + 1
            End If
        Next r
        wksSchema.SetTagValues(ta)
        wksSchema.ConditionalFormat(False)
        Return n
    End Function

    ''' <summary>
    ''' The number of blank cells of row r, columns c1 to c2, in the sheet values v.
    ''' </summary>
    Private Function xlBlankCount(ByVal v As Object, ByVal r As Integer, ByVal c1 As Integer, ByVal c2 As Integer) As Integer
        Dim c As Integer
        xlBlankCount = 0
        For c = c1 To c2
            If IsCellBlank(v(r, c)) Then xlBlankCount = xlBlankCount + 1
        Next c
    End Function

    ''' <summary>
    ''' Tags, or with bTag False untags, the rows of the current selection. The selection is kept.
    ''' </summary>
    Public Sub xlTagCells(ByVal bTag As Boolean, ByVal wkb As String, ByVal wks As String)
        Dim oSel As Range = ExcelApp.Selection
        Dim bSel() As Boolean
        Dim r As Integer
        If Not wksSchema.Init(wkb, wks, True) Then Exit Sub
        ReDim bSel(wksSchema.endRow)
        For Each oArea As Range In oSel.Areas
            For r = oArea.Row To Math.Min(oArea.Row + oArea.Rows.Count - 1, wksSchema.endRow)
                bSel(r) = True
            Next r
        Next
        xlSetTags(bTag, Function(i) bSel(i))
        oSel.Select()
    End Sub

    ''' <summary>
    ''' Tags the even (nType 2) or odd (nType 3) numbered rows.
    ''' </summary>
    Public Sub xlTagOddEven(ByVal nType As Integer, ByVal wkb As String, ByVal wks As String)
        If wksSchema.Init(wkb, wks, True) Then xlSetTags(True, Function(r) r Mod 2 = nType Mod 2)
    End Sub

    ''' <summary>
    ''' Asks for N and tags data rows N, 2N, 3N and so on.
    ''' </summary>
    Public Sub xlTagEveryNthRow()
        Dim n As Integer = jwIntVal(InputBox("Tag every Nth data row. N:", "Tag Every Nth Row", "2"))
        If n > 0 AndAlso wksSchema.Init("", "", True) Then
            xlSetTags(True, Function(r) (r - wksSchema.FirstDataRow + 1) Mod n = 0)
        End If
    End Sub

    ''' <summary>
    ''' Tags the rows whose data cells are all blank.
    ''' </summary>
    Public Sub xlTagBlankRows(ByVal wkb As String, ByVal wks As String)
        Dim v As Object
        Dim nCols As Integer
        If Not wksSchema.Init(wkb, wks, True) Then Exit Sub
        nCols = wksSchema.nDataCols()
        v = wksSchema.Values(1, 1, wksSchema.endRow, nCols)
        xlSetTags(True, Function(r) xlBlankCount(v, r, 1, nCols) = nCols)
    End Sub

    ''' <summary>
    ''' Tags the rows of the selection that have a blank cell in the selected columns. A single
    ''' selected cell stands for every data row and column.
    ''' </summary>
    Public Sub xlTagBlankCells(ByVal wkb As String, ByVal wks As String, ByVal bUI As Boolean)
        Dim oSel As Range = ExcelApp.Selection
        Dim v As Object
        Dim r1 As Integer, r2 As Integer, c1 As Integer, c2 As Integer
        If Not wksSchema.Init(wkb, wks, True) Then Exit Sub
        r1 = oSel.Row
        r2 = oSel.Row + oSel.Rows.Count - 1
        c1 = oSel.Column
        c2 = Math.Min(oSel.Column + oSel.Columns.Count - 1, wksSchema.nDataCols())
        If oSel.Rows.Count = 1 And oSel.Columns.Count = 1 Then
            r1 = 1
            r2 = wksSchema.endRow
            c1 = 1
            c2 = wksSchema.nDataCols()
        End If
        v = wksSchema.Values(1, 1, wksSchema.endRow, wksSchema.nDataCols())
        If xlSetTags(True, Function(r) r >= r1 And r <= r2 AndAlso xlBlankCount(v, r, c1, c2) > 0) = 0 And bUI Then
            jwMsgBox("No rows with blank cells were found", True)
        End If
    End Sub

    ''' <summary>
    ''' Tags the rows whose cell in the active cell's column has the active cell's font (bold,
    ''' italic, colour) and fill colour.
    ''' </summary>
    Public Sub xlTagRowsByFormat(ByVal wkb As String, ByVal wks As String)
        Dim oCell As Range = ExcelApp.ActiveCell
        Dim sFormat As String
        If Not wksSchema.Init(wkb, wks, True) Then Exit Sub
        sFormat = xlCellFormatKey(oCell)
        xlSetTags(True, Function(r) xlCellFormatKey(wksSchema.Sheet.Range(xlMakeCellRange(r, oCell.Column))) = sFormat)
    End Sub

    Private Function xlCellFormatKey(ByVal oCell As Range) As String
        Return oCell.Font.Bold & "|" & oCell.Font.Italic & "|" & oCell.Font.Color & "|" & oCell.Interior.Color
    End Function

    Public Sub xlClearTags()
        If wksSchema.Init() Then wksSchema.ClearTags(True)
    End Sub

    Public Sub xlInvertTags(ByVal wkb As String, ByVal wks As String, ByVal bUI As Boolean)
        If wksSchema.Init(wkb, wks, True) Then wksSchema.InvertTaggedRows()
    End Sub

    ''' <summary>
    ''' Copy and Move ask for the destination sheet.
    ''' </summary>
    Public Sub xlCopyTags()
        If wksSchema.Init() Then wksSchema.CopyTaggedRows(Nothing, True)
    End Sub

    Public Sub xlMoveTags()
        If wksSchema.Init() Then wksSchema.MoveTaggedRows(Nothing, True)
    End Sub

    Public Sub xlDeleteTags()
        If wksSchema.Init() Then wksSchema.DeleteTaggedRows(True)
    End Sub

    ''' <summary>
    ''' Removes the tag highlighting and every tag column, tagged rows or not.
    ''' </summary>
    Public Sub xlDeleteTagCols(ByVal wkb As String, ByVal wks As String)
        Dim n As Integer
        If Not wksSchema.Init(wkb, wks) Then Exit Sub
        ' A column that cannot be deleted stops the loop after nCols tries.
        n = wksSchema.nCols
        Do While wksSchema.nTagColumn > 0 And n > 0
            ' Only the pair of rules that ConditionalFormat adds is removed, as in ClearTags.
            With wksSchema.Range(xlMakeRange(2, 1, wksSchema.endRow, wksSchema.endCol)).FormatConditions
                If .Count = 2 Then .Delete()
            End With
            wksSchema.DeleteColumn(xlaTagColumnName())
            n = n - 1
        Loop
    End Sub

    Public Sub xlSelectTaggedCells(ByVal wkb As String, ByVal wks As String, ByVal bUI As Boolean)
        If wksSchema.Init(wkb, wks) Then wksSchema.SelectTaggedRows(bUI)
    End Sub

    ''' <summary>
    ''' Selects the first (0), next (1), previous (2) or last (3) tagged row.
    ''' </summary>
    Public Sub xlFindTags(ByVal tagOption As Integer)
        If wksSchema.Init() Then wksSchema.FindTaggedRows(tagOption)
    End Sub

End Module
