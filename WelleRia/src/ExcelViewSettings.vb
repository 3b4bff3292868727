' Flips one display option of the active Excel window or sheet per public routine, each with the
' same sequence: call xlScreenRefresh with no argument, invert the option, rerun the worksheet
' schema's conditional formatting when its Init returns True, refresh the sheet menus, then call
' xlScreenRefresh(True). The flip runs under On Error Resume Next, so a failure there is skipped
' and the remaining steps still run.
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop

Friend Module ExcelViewSettings

    Public Sub xlToggleGridLines()

        Dim oSchema As New clsWorksheetSchema
        Call xlScreenRefresh()

        'Toggle grid lines
        On Error Resume Next
        AddinModule.ExcelApp.ActiveWindow.DisplayGridlines = Not AddinModule.ExcelApp.ActiveWindow.DisplayGridlines
        On Error GoTo 0

        If oSchema.Init("", "", False, True, True) = True Then oSchema.ConditionalFormat(False)
        Call oResources.UpdateSheetMenus()
        Call xlScreenRefresh(True)

    End Sub

    Public Sub xlToggleFormulas()

        Dim oSchema As New clsWorksheetSchema
        Call xlScreenRefresh()

        'Toggle formulas
        On Error Resume Next
        AddinModule.ExcelApp.ActiveWindow.DisplayFormulas = Not AddinModule.ExcelApp.ActiveWindow.DisplayFormulas
        On Error GoTo 0

        ' Only this toggle also calls AutoFit, and it does so after ConditionalFormat.
        If oSchema.Init("", "", False, True, True) = True Then
            oSchema.ConditionalFormat(False)
            oSchema.AutoFit()
        End If
        Call oResources.UpdateSheetMenus()
        Call xlScreenRefresh(True)

    End Sub

    Public Sub xlToggleZeroValues()

        Dim oSchema As New clsWorksheetSchema
        Call xlScreenRefresh()

        'Toggle Show Zero Values
        On Error Resume Next
        AddinModule.ExcelApp.ActiveWindow.DisplayZeros = Not AddinModule.ExcelApp.ActiveWindow.DisplayZeros
        On Error GoTo 0

        If oSchema.Init("", "", False, True, True) = True Then oSchema.ConditionalFormat(False)
        Call oResources.UpdateSheetMenus()
        Call xlScreenRefresh(True)

    End Sub

    Public Sub xlTogglePageBreaks()

        Dim oSchema As New clsWorksheetSchema
        Call xlScreenRefresh()

        'Toggle page breaks
        On Error Resume Next
        ' Automatic page breaks belong to the sheet rather than the window, so this toggle reads
        ' and writes ActiveSheet.
        AddinModule.ExcelApp.ActiveSheet.DisplayAutomaticPageBreaks = Not AddinModule.ExcelApp.ActiveSheet.DisplayAutomaticPageBreaks
        On Error GoTo 0

        If oSchema.Init("", "", False, True, True) = True Then oSchema.ConditionalFormat(False)
        Call oResources.UpdateSheetMenus()
        Call xlScreenRefresh(True)

    End Sub

    Public Sub xlToggleRowColHeaders()

        Dim oSchema As New clsWorksheetSchema
        Call xlScreenRefresh()

        'Toggle row col headers
        On Error Resume Next
        AddinModule.ExcelApp.ActiveWindow.DisplayHeadings = Not AddinModule.ExcelApp.ActiveWindow.DisplayHeadings
        On Error GoTo 0

        If oSchema.Init("", "", False, True, True) = True Then oSchema.ConditionalFormat(False)
        Call oResources.UpdateSheetMenus()
        Call xlScreenRefresh(True)

    End Sub

End Module
