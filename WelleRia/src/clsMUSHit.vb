Friend Class clsMUSHit
    Public TargetValue As Double 'The Input value to get the 'hit point'
    Public AccumulatedValue As Double 'The point at which the target value was hit
    Public RowValue As Double 'value of the data on the hit row, ie in the argument it is the index of the pps array as passed to the FindEndPPSPoint
    Public Row As Integer 'the row in the array of data that has the hit point.
    ''' <summary>
    ''' Amount by which the running total passed the target. It is zero when the total lands exactly
    ''' on it.
    ''' </summary>
    Public Excess As Double
    Public HitPoint As Double
    Public CellLow As Double 'these low and high are for the ogive being built, not PPS
    Public CellHigh As Double

    Public Sub Hit(ByVal r As Integer, ByVal dTargetValue As Double, ByVal dAccumulatedValue As Double, ByVal dDataValue As Double, ByVal dCellLow As Double, ByVal dCellHigh As Double)
        TargetValue = dTargetValue
        AccumulatedValue = dAccumulatedValue
        RowValue = dDataValue
        Excess = dAccumulatedValue - dTargetValue
        ' Offset into the row's value where the target fell. Example: target 1000, accumulated
        ' 1250 and row value 400 give Excess 250 and HitPoint 150.
        HitPoint = RowValue - Excess
        CellLow = dCellLow
        CellHigh = dCellHigh
        Row = r
    End Sub

End Class
