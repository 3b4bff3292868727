''' <summary>
''' Captures the formatting of an Excel range into fields, writes it back onto another range one
''' group of settings at a time, and stores it as plain text. LoadFromRange reads the border,
''' interior, font and alignment settings from a range, and ApplyFormat pushes the stored values
''' onto a range. SaveToFile and LoadFromFile write and read the same values one per line after a
''' tag line. Each line is matched to its field only by its position, so the two file methods must
''' keep the same field order. The range methods swallow errors from Excel, so a setting that cannot
''' be read or set is skipped.
''' </summary>
Class clsCellFormat

    Public Caption As String
    Public Param As String

    ''' <summary>
    ''' The arrays have bounds 0 to 4, but only indices 1 to 4 are used, one slot for each index
    ''' passed to Range.Borders.
    ''' </summary>
    Private BorderColor(4) As Integer
    Private BorderColorIndex(4) As Integer
    Private BorderLineStyle(4) As Integer
    Private BorderWeight(4) As Integer
    ''' <summary>
    ''' These fields have no declared type, so they hold Object values and keep whatever Excel
    ''' returns, including DBNull.
    ''' </summary>
    Private FontBold
    Private FontColor
    Private FontColorIndex
    Private FontFontStyle
    Private FontItalic
    Private FontName
    Private FontOutlineFont
    Private FontShadow
    Private FontSize
    Private FontST
    Private FontSubscript
    Private FontSuperscript
    Private FontUnderline
    Private InteriorColor
    Private InteriorColorIndex
    Private InteriorInvertIfNegative
    Private InteriorPattern
    Private InteriorPatternColor
    Private InteriorPatternColorIndex

    Public AddIndent As Boolean
    Public FormulaHidden As Boolean
    Public HorizontalAlignment
    Public IndentLevel As Integer
    Public NumberFormat As String
    Public NumberFormatLocal As String
    Public Orientation As Integer
    Public ReadingOrder As Integer
    Public ShrinkToFit As Boolean
    Public VerticalAlignment
    Public WrapText As Boolean
    ''' <summary>
    ''' RowHeight has no type, so it can hold DBNull. ApplyFormat then leaves the row height alone,
    ''' and the file stores it as an empty line.
    ''' </summary>
    Public RowHeight

    Sub LoadFromRange(ByVal Range As Microsoft.Office.Interop.Excel.Range)
        ' Each read is independent. A property that throws leaves its field at its earlier value,
        ' so a reused instance can mix old and new settings.
        On Error Resume Next
        For i = 1 To 4
            BorderColor(i) = Range.Borders(i).Color
            BorderColorIndex(i) = Range.Borders(i).ColorIndex
            BorderLineStyle(i) = Range.Borders(i).LineStyle
            BorderWeight(i) = Range.Borders(i).Weight
        Next i

        InteriorColor = Range.Interior.Color
        InteriorColorIndex = Range.Interior.ColorIndex
        InteriorPattern = Range.Interior.Pattern
        InteriorPatternColor = Range.Interior.PatternColor
        InteriorPatternColorIndex = Range.Interior.PatternColorIndex

        FontBold = Range.Font.Bold
        FontColor = Range.Font.Color
        FontColorIndex = Range.Font.ColorIndex
        FontFontStyle = Range.Font.FontStyle
        FontItalic = Range.Font.Italic
        FontName = Range.Font.Name
        FontOutlineFont = Range.Font.OutlineFont
        FontShadow = Range.Font.Shadow
        FontSize = Range.Font.Size
        FontST = Range.Font.Strikethrough
        FontSubscript = Range.Font.Subscript
        FontSuperscript = Range.Font.Superscript
        FontUnderline = Range.Font.Underline

        ' If Excel returns DBNull for a typed Boolean or Integer field, the conversion throws and
        ' the skipped error leaves the old value.
        AddIndent = Range.AddIndent

        FormulaHidden = Range.FormulaHidden
        HorizontalAlignment = Range.HorizontalAlignment
        IndentLevel = Range.IndentLevel
        NumberFormat = Range.NumberFormat
        NumberFormatLocal = Range.NumberFormatLocal
        Orientation = Range.Orientation
        ReadingOrder = Range.ReadingOrder
        ShrinkToFit = Range.ShrinkToFit
        VerticalAlignment = Range.VerticalAlignment
        WrapText = Range.WrapText
        RowHeight = Range.RowHeight
    End Sub

    ''' <summary>
    ''' Each flag turns on one group. AddIndent is applied whatever the flags are. bColors also
    ''' covers font size, bold, italic and underline, while bFont covers the name, style and
    ''' effects.
    ''' </summary>
    Sub ApplyFormat(ByVal Range As Microsoft.Office.Interop.Excel.Range, Optional bFont As Boolean = True, Optional bColors As Boolean = True, Optional bBorders As Boolean = True, Optional bOther As Boolean = True)
        ' An assignment that Excel rejects is skipped, and the next one still runs.
        On Error Resume Next
        Range.AddIndent = AddIndent
        If bColors = True Then
            ' Colors are restored by index only. The Color and PatternColor values are captured
            ' and saved but not applied here.
            Range.Interior.ColorIndex = InteriorColorIndex
            Range.Interior.Pattern = InteriorPattern
            Range.Interior.PatternColorIndex = InteriorPatternColorIndex
            Range.Font.ColorIndex = FontColorIndex
            Range.Font.Size = FontSize
            Range.Font.Bold = FontBold
            Range.Font.Italic = FontItalic
            Range.Font.Underline = FontUnderline
        End If
        If bBorders = True Then
            For i = 1 To 4
                Range.Borders(i).ColorIndex = BorderColorIndex(i)
                Range.Borders(i).LineStyle = BorderLineStyle(i)
                ' Weight is set from the stored value.
                Range.Borders(i).Weight = BorderWeight(i)
            Next i
        End If
        If bFont = True Then
            Range.Font.Name = FontName
            Range.Font.FontStyle = FontFontStyle
            Range.Font.OutlineFont = FontOutlineFont
            Range.Font.Shadow = FontShadow
            Range.Font.Strikethrough = FontST
            Range.Font.Subscript = FontSubscript
            Range.Font.Superscript = FontSuperscript
        End If
        If bOther = True Then
            Range.FormulaHidden = FormulaHidden
            Range.Orientation = Orientation
            Range.HorizontalAlignment = HorizontalAlignment
            Range.VerticalAlignment = VerticalAlignment
            Range.IndentLevel = IndentLevel
            ' NumberFormatLocal is assigned after NumberFormat, so when both are accepted the
            ' later assignment decides the format left in effect.
            Range.NumberFormat = NumberFormat
            Range.NumberFormatLocal = NumberFormatLocal
            Range.ReadingOrder = ReadingOrder
            Range.ShrinkToFit = ShrinkToFit
            Range.WrapText = WrapText
            If Not IsDBNull(RowHeight) Then Range.RowHeight = RowHeight
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Writes one record of 50 lines: the tag, Caption, Param, AddIndent, four lines per border,
    ''' six interior lines, thirteen font lines and eleven other lines. Values are written as their
    ''' ToString text, so DBNull and Nothing become empty lines. Any new field must be added at the
    ''' same position in LoadFromFile.
    ''' </summary>
    Sub SaveToFile(ByVal oFh As IO.StreamWriter)
        oFh.WriteLine("clsCellFormat")
        oFh.WriteLine(Caption)
        oFh.WriteLine(Param)
        oFh.WriteLine(AddIndent)

        For i = 1 To 4
            oFh.WriteLine(BorderColor(i))
            oFh.WriteLine(BorderColorIndex(i))
            oFh.WriteLine(BorderLineStyle(i))
            oFh.WriteLine(BorderWeight(i))
        Next i
        oFh.WriteLine(InteriorColor)
        oFh.WriteLine(InteriorColorIndex)
        oFh.WriteLine(InteriorInvertIfNegative)
        oFh.WriteLine(InteriorPattern)
        oFh.WriteLine(InteriorPatternColor)
        oFh.WriteLine(InteriorPatternColorIndex)
        oFh.WriteLine(FontBold)
        oFh.WriteLine(FontColor)
        oFh.WriteLine(FontColorIndex)
        oFh.WriteLine(FontFontStyle)
        oFh.WriteLine(FontItalic)
        oFh.WriteLine(FontName)
        oFh.WriteLine(FontOutlineFont)
        oFh.WriteLine(FontShadow)
        oFh.WriteLine(FontSize)
        oFh.WriteLine(FontST)
        oFh.WriteLine(FontSubscript)
        oFh.WriteLine(FontSuperscript)
        oFh.WriteLine(FontUnderline)


        oFh.WriteLine(FormulaHidden)
        oFh.WriteLine(HorizontalAlignment)
        oFh.WriteLine(IndentLevel)
        oFh.WriteLine(NumberFormat)
        oFh.WriteLine(NumberFormatLocal)
        oFh.WriteLine(Orientation)
        oFh.WriteLine(ReadingOrder)
        oFh.WriteLine(ShrinkToFit)
        oFh.WriteLine(VerticalAlignment)
        oFh.WriteLine(WrapText)
        oFh.WriteLine(RowHeight)

    End Sub

    ''' <summary>
    ''' The tag line is read and discarded without being checked. Past the end of the stream,
    ''' ReadLine gives Nothing, which compares equal to "". Missing fields therefore load as 0, False
    ''' or Nothing, and the function returns False.
    ''' </summary>
    Function LoadFromFile(ByVal oFh As IO.StreamReader) As Boolean
        LoadFromFile = False

        On Error Resume Next
        Dim sLine As String
        sLine = oFh.ReadLine
        ' An empty stream or a failed read ends the method before any field changes, so the object
        ' keeps its current values.
        If Err.Number <> 0 Or sLine Is Nothing Then
            Return LoadFromFile
        End If

        Caption = LineInputString(oFh)
        Param = LineInputString(oFh)
        AddIndent = LineInputBool(oFh)

        For i = 1 To 4
            BorderColor(i) = LineInputValue(oFh)
            BorderColorIndex(i) = LineInputValue(oFh)
            BorderLineStyle(i) = LineInputValue(oFh)
            BorderWeight(i) = LineInputValue(oFh)
        Next i
        InteriorColor = LineInputValue(oFh)
        InteriorColorIndex = LineInputValue(oFh)
        InteriorInvertIfNegative = LineInputBool(oFh)
        InteriorPattern = LineInputValue(oFh)
        InteriorPatternColor = LineInputValue(oFh)
        InteriorPatternColorIndex = LineInputValue(oFh)
        FontBold = LineInputBool(oFh)
        FontColor = LineInputValue(oFh)
        FontColorIndex = LineInputValue(oFh)
        FontFontStyle = LineInputString(oFh)
        FontItalic = LineInputBool(oFh)
        FontName = LineInputString(oFh)
        FontOutlineFont = LineInputBool(oFh)
        FontShadow = LineInputBool(oFh)
        FontSize = LineInputValue(oFh)
        FontST = LineInputBool(oFh)
        FontSubscript = LineInputBool(oFh)
        FontSuperscript = LineInputBool(oFh)
        FontUnderline = LineInputValue(oFh)

        FormulaHidden = LineInputBool(oFh)
        HorizontalAlignment = LineInputValue(oFh)
        IndentLevel = LineInputValue(oFh)
        NumberFormat = LineInputString(oFh)
        NumberFormatLocal = LineInputString(oFh)
        Orientation = LineInputValue(oFh)
        ReadingOrder = LineInputValue(oFh)
        ShrinkToFit = LineInputBool(oFh)
        VerticalAlignment = LineInputValue(oFh)
        WrapText = LineInputBool(oFh)
        ' RowHeight is read directly instead of through LineInputValue, so an empty or "Null" line
        ' becomes DBNull rather than 0. This matches the empty line that SaveToFile writes for
        ' DBNull.
        sLine = oFh.ReadLine
        ' A record cut short at any earlier line also ends here, because every later ReadLine
        ' gives Nothing as well.
        If sLine Is Nothing Then
            Return LoadFromFile
        End If
        If sLine = "Null" Or sLine = "" Then
            RowHeight = DBNull.Value
        Else
            RowHeight = jwVal(sLine)
        End If

        LoadFromFile = True
        Return LoadFromFile
    End Function

    ''' <summary>
    ''' Only an empty line, the end of the stream, "Null" or "False" give False. Any other text,
    ''' such as "True" or "0", gives True.
    ''' </summary>
    Private Function LineInputBool(ByVal oFh As IO.StreamReader) As Boolean
        Dim sLine As String
        sLine = oFh.ReadLine
        If sLine = "" Or sLine = "Null" Or sLine = "False" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' An empty line, the end of the stream or "Null" gives 0, and other text goes through jwVal.
    ''' The untyped result is converted again when it is stored into a typed field.
    ''' </summary>
    Private Function LineInputValue(ByVal oFh As IO.StreamReader)
        Dim sRes As String
        Dim val
        sRes = oFh.ReadLine
        If sRes = "Null" Or sRes = "" Then
            val = 0
        Else
            val = jwVal(sRes)
        End If
        Return val
    End Function

    ''' <summary>
    ''' Returns the line unchanged, including Nothing at the end of the stream, so a missing Caption
    ''' or NumberFormat loads as Nothing.
    ''' </summary>
    Private Function LineInputString(ByVal oFh As IO.StreamReader)
        Dim sRes As String
        Dim val
        sRes = oFh.ReadLine
        val = sRes
        Return val
    End Function
End Class
