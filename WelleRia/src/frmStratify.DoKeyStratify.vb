Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class frmStratify
	Inherits System.Windows.Forms.Form
	
	''
	'' The DoKeyStratify procedure stratifies the workbook on multiple keys.  We
	'' use the Sort command to get the total data in sorted order, store it (temporarily)
	'' on this spreadsheet (with the row numbers), then for each group stratify the group
	'' into bands.
	''
	'' nGroups and StratKeys must be properly set up before calling this procedure.
	
	''
    Private Sub DoKeyStratify(ByVal Strat As clsStratify, ByVal StratKeys As clsSortColumns)

        Dim wksKeyStrat As Microsoft.Office.Interop.Excel.Worksheet


        Dim i As Integer
        Dim c As Integer

        Dim lNextSortRow As Integer
        Dim Cols As clsColumns



        Dim vBand() As Object
        Dim vKey() As Object


        ''Ask Windows to save the workbook as we're going to do something
        ''that it may not be able to undo.

        WkbDirtyStack.Save(AddinModule.ExcelApp.ActiveWorkbook)


        ''Create the temporary sheet
		
		wksKeyStrat = xlCreateTempSheet()
		wksKeyStrat.Activate()
		
		
		
		''Do all the calcs on a separate sheet to hide them from the end user
		
		lNextSortRow = 2
		
		''Use c to create space between groups.
		c = 0
		
		Cols = New clsColumns
		Cols.Add(Strat.Column)
		' A non-zero TotalsColumn adds a second column, and the column count decides the totals
		' layout below.
		If Strat.TotalsColumn Then  Cols.Add(Strat.TotalsColumn)

        With wksKeyStrat

            ''Stratify the sheet into the temporary sheet
            ''The Sort routine will work with rows missing
            StatusInit(False)
            UpdateStatusPC(aaMsg(1780, "Sorting", False), 0, CInt(wksSchema.endRow), "")
            wksSchema.SortToSheet(wksKeyStrat, StratKeys, Cols, False)

            ''Set the key to an increasing number
            For i = 1 To StratKeys.nKeys
                ' After SortToSheet the keys sit in columns 1 to nKeys of the temporary sheet, so
                ' each key is pointed at its new column before the sheet is analyzed.
                StratKeys.ColumnNo(i) = i
            Next i


            ''Now, we pretend that the sheet we've just created (totally sorted)
            ''is a new DB to analyze.
            ''Set up the Strat object to analyze this temp list
            Strat.Sheet = wksKeyStrat
            ' The value column is copied right after the keys and the totals column after that.
            ' With 3 keys the value is column 4 and totals column 5.
            Strat.Column = StratKeys.nKeys + 1
            If Cols.nColumns = 2 Then
                Strat.TotalsColumn = StratKeys.nKeys + 2
            Else
                Strat.TotalsColumn = 0
            End If

        End With

		''Analyze the groups
		ReDim vBand(6)
		ReDim vKey(6)

        UpdateStatusPC(aaMsg(1781, "Analyzing", False), -1, -1, "")
        ' Data starts in row 2, so endRow - 1 is the number of data rows read into the key cells.
        StratKeys.cells = wksKeyStrat.Range(xlMakeRange(2, 1, CInt(wksSchema.endRow), StratKeys.nKeys)).Value


        '''Count the number of the new groups
        StratKeys.nGroups = StratKeys.CountKeys(CInt(wksSchema.endRow - 1))

        ''The next line is to handle Lotus worksheets, which cannot have more than 256 columns
        If StratKeys.nGroups >= rppMaxGroups Then
            ' Any count at or above rppMaxGroups is refused before anything is written to the
            ' grid. The temporary sheet is dropped, the workbook restored, and bCancel tells the
            ' caller nothing was produced.
            jwMsgBox(aaMsg(1782, "Your worksheet contains ", False) & StratKeys.nGroups & aaMsg(2983, " groups.", False) & vbCrLf & vbCrLf & aaMsg(2984, "Only ", False) & rppMaxGroups & aaMsg(1784, " groups can be analyzed.", False), True) 'Use rppMaxGroups all over the place
            xlDeleteSheet(wksKeyStrat)
            WkbDirtyStack.Restore()
            bCancel = True
            Exit Sub
        Else
            ' The count was only needed for the limit check; nGroups is reset here and reused
            ' below as the running group number shown in the status.
            StratKeys.nGroups = 0
        End If

        bCancel = False

        Do
            ' StratifyKey returns the first row of the next group; a value of zero or less ends
            ' the loop after this group is shown.
            lNextSortRow = Strat.StratifyKey(StratKeys, lNextSortRow, vKey, vBand, False)

            StratKeys.nGroups = StratKeys.nGroups + 1

            UpdateStatusPC(aaMsg(2410, "Stratifying Group #", False) & StratKeys.nGroups & ": " & StratKeys.FieldValueList(",", vBand, wksSchema), lNextSortRow, CInt(wksSchema.endRow), "")

            ''Mark up order statistic numbers and first value field for the banded display
            Call GridHeader(c)

            'Put out group name
            For i = 1 To 3
                ' Only the first three keys fit in the header, in grid columns 0 to 2.
                If i <= StratKeys.nKeys Then
                    Call SetGrid(c, i - 1, StratKeys.KeyNames(i) & "=" & vKey(i), False)
                End If
            Next i

            ' 7/15/99 changed from +1 to +2 because of introduction of Totals column.
            For i = 1 To Strat.nBands
                ' Leaving the loop early still reaches the sheet deletion and workbook restore
                ' below.
                If bStatusCancel() Or bCancel Then Exit Do
                SetGrid(c + i, 0, Format(i, xlLocaleFormat("#,##0")), False)
                SetGrid(c + i, 1, Strat.Item(i).vLow, False)
                SetGrid(c + i, 2, Strat.Item(i).vHigh, False)
                ' StratifiedCells row layout: row 2 is the low exceptions (Item(0)), rows 3 to
                ' nBands+2 are bands 1 to nBands, row nBands+3 is the high exceptions and row
                ' nBands+4 the totals. With nBands = 5, band 5 is row 7 and totals row 9.
                SetGrid(c + i, 3, Format(Strat.StratifiedCells(i + 2, 3), xlLocaleFormat("#,##0")), False)
                ' Share columns hold fractions and are scaled by 100 for display; grid column 7 is
                ' never written.
                SetGrid(c + i, 4, Format(Strat.StratifiedCells(i + 2, 4) * 100, xlLocaleFormat("0.00")) & "%", False)
                SetGrid(c + i, 5, Format(Strat.StratifiedCells(i + 2, 5), xlLocaleFormat("#,##0.00")), False)
                SetGrid(c + i, 6, Format(Strat.StratifiedCells(i + 2, 6) * 100, xlLocaleFormat("0.00")) & "%", False)
                SetGrid(c + i, 8, Format(Strat.Item(i).Stats.min, xlLocaleFormat("#,##0.00")), False)
                SetGrid(c + i, 9, Format(Strat.Item(i).Stats.max, xlLocaleFormat("#,##0.00")), False)
                SetGrid(c + i, 10, Format(Strat.Item(i).Stats.Avg, xlLocaleFormat("#,##0.00")), False)
                SetGrid(c + i, 11, Format(Strat.Item(i).Stats.VarS, xlLocaleFormat("#,##0.00")), False)
                SetGrid(c + i, 12, Format(Strat.Item(i).Stats.StdS, xlLocaleFormat("#,##0.00")), False)
                SetGrid(c + i, 13, Format(Strat.Item(i).Stats.VarP, xlLocaleFormat("#,##0.00")), False)
                SetGrid(c + i, 14, Format(Strat.Item(i).Stats.StdP, xlLocaleFormat("#,##0.00")), False)
            Next i

            If bStatusCancel() Or bCancel Then Exit Do

            i = Strat.nBands + 1
            SetGrid(c + i, 0, "< Exceptions", False)
            SetGrid(c + i, 3, Format(Strat.StratifiedCells(2, 3), xlLocaleFormat("#,##0")), False)
            SetGrid(c + i, 4, Format(Strat.StratifiedCells(2, 4) * 100, xlLocaleFormat("0.00")) & "%", False)
            SetGrid(c + i, 5, Format(Strat.StratifiedCells(2, 5), xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 6, Format(Strat.StratifiedCells(2, 6) * 100, xlLocaleFormat("0.00")) & "%", False)
            SetGrid(c + i, 8, Format(Strat.Item(0).Stats.min, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 9, Format(Strat.Item(0).Stats.max, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 10, Format(Strat.Item(0).Stats.Avg, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 11, Format(Strat.Item(0).Stats.VarS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 12, Format(Strat.Item(0).Stats.StdS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 13, Format(Strat.Item(0).Stats.VarP, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 14, Format(Strat.Item(0).Stats.StdP, xlLocaleFormat("#,##0.00")), False)

            If bStatusCancel() Or bCancel Then Exit Do

            i = i + 1
            SetGrid(c + i, 0, "> Exceptions", False)
            SetGrid(c + i, 3, Format(Strat.StratifiedCells(Strat.nBands + 3, 3), xlLocaleFormat("#,##0")), False)
            SetGrid(c + i, 4, Format(Strat.StratifiedCells(Strat.nBands + 3, 4) * 100, xlLocaleFormat("0.00")) & "%", False)
            SetGrid(c + i, 5, Format(Strat.StratifiedCells(Strat.nBands + 3, 5), xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 6, Format(Strat.StratifiedCells(Strat.nBands + 3, 6) * 100, xlLocaleFormat("0.00")) & "%", False)
            SetGrid(c + i, 8, Format(Strat.Item(Strat.nBands + 1).Stats.min, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 9, Format(Strat.Item(Strat.nBands + 1).Stats.max, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 10, Format(Strat.Item(Strat.nBands + 1).Stats.Avg, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 11, Format(Strat.Item(Strat.nBands + 1).Stats.VarS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 12, Format(Strat.Item(Strat.nBands + 1).Stats.StdS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 13, Format(Strat.Item(Strat.nBands + 1).Stats.VarP, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 14, Format(Strat.Item(Strat.nBands + 1).Stats.StdP, xlLocaleFormat("#,##0.00")), False)

            If bStatusCancel() Or bCancel Then Exit Do

            i = i + 1
            SetGrid(c + i, 0, "Totals", False)
            SetGrid(c + i, 3, Format(Strat.StratifiedCells(Strat.nBands + 4, 3), xlLocaleFormat("#,##0")), False)
            SetGrid(c + i, 4, Format(Strat.StratifiedCells(Strat.nBands + 4, 4) * 100, xlLocaleFormat("0.00")) & "%", False)
            SetGrid(c + i, 5, Format(Strat.StratifiedCells(Strat.nBands + 4, 5), xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 6, Format(Strat.StratifiedCells(Strat.nBands + 4, 6) * 100, xlLocaleFormat("0.00")) & "%", False)
            SetGrid(c + i, 8, Format(Strat.Item(Strat.nBands + 2).Stats.min, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 9, Format(Strat.Item(Strat.nBands + 2).Stats.max, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 10, Format(Strat.Item(Strat.nBands + 2).Stats.Avg, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 11, Format(Strat.Item(Strat.nBands + 2).Stats.VarS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 12, Format(Strat.Item(Strat.nBands + 2).Stats.StdS, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 13, Format(Strat.Item(Strat.nBands + 2).Stats.VarP, xlLocaleFormat("#,##0.00")), False)
            SetGrid(c + i, 14, Format(Strat.Item(Strat.nBands + 2).Stats.StdP, xlLocaleFormat("#,##0.00")), False)

            If bStatusCancel() Or bCancel Then Exit Do

            i = i + 1
            ''Blank row
            ClearGridRow(c + i, False)

            ''Move to next display start row
            i = i + 1
            ' Each group takes a header row, nBands band rows, two exception rows, a totals row
            ' and a blank row. The next group therefore starts nBands + 5 rows further down, 15
            ' rows for 10 bands.
            c = c + i

            If lNextSortRow <= 0 Or bStatusCancel() Then Exit Do
        Loop

        ''Remove the temporary sheet

        xlDeleteSheet(wksKeyStrat)

        ' This restore runs on every path that reaches the end, including cancellation.
        WkbDirtyStack.Restore()

    End Sub
End Class
