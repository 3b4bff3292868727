Option Explicit On

Imports Microsoft.Office.Interop.Excel

''' <summary>
''' The schemas of the sheets a command works on, and the names the callers give to the column
''' types that clsWorksheetSchema.iColTypes returns: 1 text, 2 number, 3 date (xlaText, xlaNumber
''' and xlaDate of modExcelUtils).
''' </summary>
Module modSchema

    ''' <summary>
    ''' The sheet the current command works on. Forms and commands bind it with Init.
    ''' </summary>
    Public wksSchema As New clsWorksheetSchema
    ''' <summary>
    ''' The second sheet of Compare and Merge.
    ''' </summary>
    Public wksSchemaS As New clsWorksheetSchema

    Public Enum eColType
        CharFixed = xlaText
        [Decimal] = xlaNumber
        DateTimeLocal = xlaDate
        eColTypeMoney = xlaNumber
        eColTypeDate = xlaDate
    End Enum

    Public Enum eDataTypes
        etText = xlaText
        etNumber = xlaNumber
        etDate = xlaDate
    End Enum

    Public Enum aaColumnType
        eDataColType_Number = xlaNumber
    End Enum

    Public Enum CellValueType
        xlaNumeric = xlaNumber
    End Enum

    Public Const dbColText As Integer = xlaText
    Public Const dbColNumber As Integer = xlaNumber
    Public Const dbColDate As Integer = xlaDate

    Public Const xlColTypeText As Integer = xlaText
    Public Const xlColTypeNumber As Integer = xlaNumber
    Public Const xlColTypeDate As Integer = xlaDate

    ''' <summary>
    ''' The order of month, day and year last chosen with xlGetDateType, as Excel's column data
    ''' type: 3 MDY, 4 DMY, 5 YMD, 6 MYD, 7 DYM, 8 YDM.
    ''' </summary>
    Public gSelectedDateType As Integer

    ''' <summary>
    ''' Asks for the order of month, day and year in text dates. Returns Excel's column data type
    ''' for it (see gSelectedDateType), which is also kept in gSelectedDateType, or -1 when the
    ''' list is cancelled.
    ''' </summary>
    Public Function xlGetDateType(ByVal sCaption As String) As Integer
        ' Element 0 is not listed, so list item i is data type i + 2.
        Dim aOrders() As String = {"", "MDY", "DMY", "YMD", "MYD", "DYM", "YDM"}
        Dim i As Integer = Array.IndexOf(aOrders, SelectList(sCaption, aOrders), 1)
        If i < 1 Then Return -1
        gSelectedDateType = i + 2
        Return gSelectedDateType
    End Function

    ''' <summary>
    ''' The sheet that the chart and formula ranges of a result sheet are resolved on, which is the
    ''' result sheet itself.
    ''' </summary>
    Public Function wsFormulas(ByVal Sheet As Worksheet) As Worksheet
        Return Sheet
    End Function

End Module
