Imports Microsoft.Office.Interop

''' <summary>
''' Keeps Excel's calculation mode while a command runs: Save pushes the current mode, Restore pops
''' the last one saved and sets it back. nCalcs is the number of modes saved and not yet restored;
''' setting it to 0 drops them.
''' </summary>
Friend Class clsCalculationModeStack

    Public nCalcs As Integer = 0
    Private CalcModes(15) As Excel.XlCalculation

    Public Sub Save()
        Dim Mode As Excel.XlCalculation = AddinModule.ExcelApp.Calculation
        If nCalcs > UBound(CalcModes) Then ReDim Preserve CalcModes(2 * nCalcs)
        CalcModes(nCalcs) = Mode
        nCalcs = nCalcs + 1
    End Sub

    Public Sub Restore()
        If nCalcs <= 0 Then Exit Sub
        nCalcs = nCalcs - 1
        AddinModule.ExcelApp.Calculation = CalcModes(nCalcs)
    End Sub

End Class
