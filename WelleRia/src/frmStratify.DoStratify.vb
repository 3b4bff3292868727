' Runs the stratification held by a clsStratify object and, when it succeeds, writes the results
' into the form's grid. The grid gets one row per band, then rows labelled "< exceptions" and ">=
' exceptions", then a totals row. Each row takes counts and fractions from Strat.StratifiedCells
' and min, max, average, variance and deviation figures from Strat.Item(...).Stats. StratifyDone
' is set and chkSample is enabled only after all of this, so both depend on a successful Stratify
' call.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Partial Public Class frmStratify
	Inherits System.Windows.Forms.Form
#Region "Perform Stratification"
	
    ''' <summary>
    ''' If Stratify returns False, nothing in the grid is written, StratifyDone keeps its old value
    ''' and chkSample is left as it was. Band r goes to grid row r and reads StratifiedCells row r +
    ''' 2 and Item(r). For example, with nBands = 5 the bands use cell rows 3 to 7, and the trailing
    ''' grid rows 6, 7 and 8 read cell rows 2, 8 and 9 and Items 0, 6 and 7.
    ''' </summary>
    Private Sub DoStratify(ByVal Strat As clsStratify)
        Dim i As Integer
        Dim sl As Object
        If Strat.Stratify(True) Then
            GridHeader(0)
            For i = 1 To Strat.nBands
                sl = Strat.Item(i)
                ' Column 0 holds the band number, and columns 1 and 2 hold the band's vLow and
                ' vHigh unformatted.
                SetGrid(i, 0, Format(i, xlLocaleFormat("#,##0")), False)
                SetGrid(i, 1, Strat.Item(i).vLow, False)
                SetGrid(i, 2, Strat.Item(i).vHigh, False)
                ' Columns 3 and 5 copy cell columns 3 and 5. Columns 4 and 6 hold fractions scaled
                ' by 100, so 0.1234 shows as "12.34%". Grid column 7 is never written here.
                SetGrid(i, 3, Format(Strat.StratifiedCells(i + 2, 3), xlLocaleFormat("#,##0")), False)
                SetGrid(i, 4, Format(Strat.StratifiedCells(i + 2, 4) * 100, xlLocaleFormat("0.00")) & "%", False)
                SetGrid(i, 5, Format(Strat.StratifiedCells(i + 2, 5), xlLocaleFormat("#,##0.00")), False)
                SetGrid(i, 6, Format(Strat.StratifiedCells(i + 2, 6) * 100, xlLocaleFormat("0.00")) & "%", False)
                ' Columns 8 to 14 take the band's Stats in a fixed order: min, max, Avg, VarS,
                ' StdS, VarP, StdP. The three trailing rows repeat this order.
                SetGrid(i, 8, Format(Strat.Item(i).Stats.min, xlLocaleFormat("#,##0.00")), False)
                SetGrid(i, 9, Format(Strat.Item(i).Stats.max, xlLocaleFormat("#,##0.00")), False)
                SetGrid(i, 10, Format(Strat.Item(i).Stats.Avg, xlLocaleFormat("#,##0.00")), False)
                SetGrid(i, 11, Format(Strat.Item(i).Stats.VarS, xlLocaleFormat("#,##0.00")), False)
                SetGrid(i, 12, Format(Strat.Item(i).Stats.StdS, xlLocaleFormat("#,##0.00")), False)
                SetGrid(i, 13, Format(Strat.Item(i).Stats.VarP, xlLocaleFormat("#,##0.00")), False)
                SetGrid(i, 14, Format(Strat.Item(i).Stats.StdP, xlLocaleFormat("#,##0.00")), False)
            Next i
            ' The row after the last band holds the "<" exceptions, whose data sits before the
            ' bands: cell row 2 and Item(0). Columns 1 and 2 stay empty for this row and the two
            ' after it.
            i = Strat.nBands + 1

            SetGrid(i, 0, aaMsg(3335, "< exceptions", False), False) 'less than
            SetGrid(i, 3, Format(Strat.StratifiedCells(2, 3), xlLocaleFormat("#,##0")), False)
            SetGrid(i, 4, Format(Strat.StratifiedCells(2, 4) * 100, xlLocaleFormat("0.00")) & "%", False)
            SetGrid(i, 5, Format(Strat.StratifiedCells(2, 5), xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 6, Format(Strat.StratifiedCells(2, 6) * 100, xlLocaleFormat("0.00")) & "%", False)

            SetGrid(i, 8, Format(Strat.Item(0).Stats.min, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 9, Format(Strat.Item(0).Stats.max, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 10, Format(Strat.Item(0).Stats.Avg, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 11, Format(Strat.Item(0).Stats.VarS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 12, Format(Strat.Item(0).Stats.StdS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 13, Format(Strat.Item(0).Stats.VarP, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 14, Format(Strat.Item(0).Stats.StdP, xlLocaleFormat("#,##0.00")), False)

            i = i + 1

            ' The ">=" exceptions sit after the bands: cell row nBands + 3 and Item(nBands + 1).
            SetGrid(i, 0, aaMsg(3336, ">= exceptions", False), False) 'greater than or equal to
            SetGrid(i, 3, Format(Strat.StratifiedCells(Strat.nBands + 3, 3), xlLocaleFormat("#,##0")), False)
            SetGrid(i, 4, Format(Strat.StratifiedCells(Strat.nBands + 3, 4) * 100, xlLocaleFormat("0.00")) & "%", False)
            SetGrid(i, 5, Format(Strat.StratifiedCells(Strat.nBands + 3, 5), xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 6, Format(Strat.StratifiedCells(Strat.nBands + 3, 6) * 100, xlLocaleFormat("0.00")) & "%", False)

            SetGrid(i, 8, Format(Strat.Item(Strat.nBands + 1).Stats.min, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 9, Format(Strat.Item(Strat.nBands + 1).Stats.max, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 10, Format(Strat.Item(Strat.nBands + 1).Stats.Avg, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 11, Format(Strat.Item(Strat.nBands + 1).Stats.VarS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 12, Format(Strat.Item(Strat.nBands + 1).Stats.StdS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 13, Format(Strat.Item(Strat.nBands + 1).Stats.VarP, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 14, Format(Strat.Item(Strat.nBands + 1).Stats.StdP, xlLocaleFormat("#,##0.00")), False)

            i = i + 1

            'totals
            SetGrid(i, 0, aaMsg(1803, "Totals", False), False)
            ' Totals come from the last cell row, nBands + 4, and the last Item, nBands + 2.
            SetGrid(i, 3, Format(Strat.StratifiedCells(Strat.nBands + 4, 3), xlLocaleFormat("#,##0")), False)
            SetGrid(i, 4, Format(Strat.StratifiedCells(Strat.nBands + 4, 4) * 100, xlLocaleFormat("0.00")) & "%", False)
            SetGrid(i, 5, Format(Strat.StratifiedCells(Strat.nBands + 4, 5), xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 6, Format(Strat.StratifiedCells(Strat.nBands + 4, 6) * 100, xlLocaleFormat("0.00")) & "%", False)

            SetGrid(i, 8, Format(Strat.Item(Strat.nBands + 2).Stats.min, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 9, Format(Strat.Item(Strat.nBands + 2).Stats.max, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 10, Format(Strat.Item(Strat.nBands + 2).Stats.Avg, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 11, Format(Strat.Item(Strat.nBands + 2).Stats.VarS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 12, Format(Strat.Item(Strat.nBands + 2).Stats.StdS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 13, Format(Strat.Item(Strat.nBands + 2).Stats.VarP, xlLocaleFormat("#,##0.00")), False)
            SetGrid(i, 14, Format(Strat.Item(Strat.nBands + 2).Stats.StdP, xlLocaleFormat("#,##0.00")), False)


            ' Reached only on the success path, after every grid row has been filled.
            StratifyDone = True
            chkSample.Enabled = True
        End If
    End Sub

#End Region


End Class
