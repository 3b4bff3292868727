' Class to hold gap information

Class clsGaps
    Public baseValue As Double
    Public endValue As Double
    Public baseDate As Date
    Public endDate As Date
    Public Increment As Double
    ''' <summary>
    ''' A ty of 3 switches every method here to dates (baseDate, endDate, day counts); any other
    ''' value uses baseValue and endValue.
    ''' </summary>
    Public ty As Integer

    Function nIncrements() As Integer
        ' Errors are ignored, so a failing division or conversion, as with a zero Increment,
        ' leaves the result 0. For example, dates 14 days apart with Increment 7 give 2, and
        ' values 10 to 20 with Increment 2.5 give 4.
        On Error Resume Next
        If (Me.ty = 3) Then
            Dim diff = endDate - baseDate
            nIncrements = diff.Days() / Increment
        Else
            nIncrements = (Me.endValue - Me.baseValue) / Increment
        End If
    End Function


    Function DisplayValue(v) As Object
        If (Me.ty = 3) Then
            ' Dates
            DisplayValue = Date.FromOADate(v).ToShortDateString()
        Else
            DisplayValue = v.ToString
        End If
    End Function

    ''' <summary>
    ''' Returns 1, -1 or 0 as v is above, below or equal to the i-th expected value; for dates, v is
    ''' an OLE Automation date and only year, month and day are compared, so the time of day is
    ''' ignored.
    ''' </summary>
    Function Compare(v As Object, i As Integer) As Integer
        Dim expv = ExpectedValue(i)
        If (Me.ty = 3) Then
            ' Dates
            Dim dv = Date.FromOADate(v)
            Compare = YMDCompare(dv, expv)
        Else
            Dim dv = CDbl(v)
            If (v > expv) Then
                Compare = 1
            ElseIf (v < expv) Then
                Compare = -1
            Else
                Compare = 0
            End If
        End If
    End Function

    Private Function YMDCompare(d1 As Date, d2 As Date) As Integer
        Dim yr1 = Year(d1)
        Dim yr2 = Year(d2)
        Dim m1, m2, d1d, d2d As Integer
        m1 = Month(d1)
        m2 = Month(d2)
        d1d = Day(d1)
        d2d = Day(d2)
        If (yr1 > yr2) Then
            YMDCompare = 1
        ElseIf (yr1 < yr2) Then
            YMDCompare = -1
        ElseIf (m1 > m2) Then
            YMDCompare = 1
        ElseIf (m1 < m2) Then
            YMDCompare = -1
        ElseIf (d1d > d2d) Then
            YMDCompare = 1
        ElseIf (d1d < d2d) Then
            YMDCompare = -1
        Else
            YMDCompare = 0
        End If
    End Function

    Function ExpectedValue(i As Integer)
        If (Me.ty = 3) Then
            ExpectedValue = Me.ExpectedDate(i)
        Else
            ExpectedValue = ExpectedNumeric(i)
        End If
    End Function
    Function ExpectedNumeric(i As Integer) As Double
        ' Positions are 1-based: with baseValue 0 and Increment 5, position 3 expects 10.
        ExpectedNumeric = Me.baseValue + ((i - 1) * Me.Increment)
    End Function
    Function ExpectedDate(i As Integer) As Date
        ExpectedDate = baseDate.AddDays((i - 1) * Me.Increment)
    End Function
End Class
