' Fixed column layout for a stratification grid: each constant is a zero-based column index, and
' nStratGridColumns is one past the last index, 14.
Imports C1.Win.C1FlexGrid
Module modStratify
    Public Const nStratGridColumns As Integer = 15
    Public Const colStratStrata As Integer = 0
    Public Const colStratBandLower As Integer = 1
    Public Const colStratBandUpper As Integer = 2
    Public Const colStratCount As Integer = 3
    Public Const colStratCountPercent As Integer = 4
    Public Const colStratTotal As Integer = 5
    Public Const colStratTotalPercent As Integer = 6
    Public Const colStratSample As Integer = 7
    Public Const colStratMin As Integer = 8
    Public Const colStratMax As Integer = 9
    Public Const colStratAvg As Integer = 10
    Public Const colStratVarS As Integer = 11
    Public Const colStratStdS As Integer = 12
    Public Const colStratVarP As Integer = 13
    Public Const colStratStdP As Integer = 14

    ''' <summary>
    ''' Upper bound 8 gives nine integers, each zero until assigned.
    ''' </summary>
    Public StratifyChartColumns(8) As Integer

End Module
