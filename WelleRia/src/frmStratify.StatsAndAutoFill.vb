' Drives the stratification form's column statistics, band autofill helpers and the stratify run.
' Picking a column in lstTotals records its number and type in CurrentProfileColumn and
' CurrentProfileColumnType, fills the stats grid through UpdateStatsFrame and sets which autofill
' controls can be used. Picking a totals column in lstTotals1 shows or hides the total columns of
' the band grid. The profile low, high and range values that UpdateStatsFrame saves are used by
' AutoIncrement and MakeDate. cmdStratify_Click validates the band rows through CheckBands and gv,
' which read cells according to the current column type, then runs the stratification and either
' formats the results or restores the bands after a cancel.
Imports C1.Win.C1FlexGrid
Partial Public Class frmStratify
	Inherits System.Windows.Forms.Form
	'
	'Parameters for the default Stratification amounts:

	' 
	' This function updates the stats frame.
	' 
	Private Sub UpdateStatsFrame(ByVal nCol As Integer)
		' Fills sGrid as a two-column table, with labels in column 0 and values in column 1, using
		' a row set that depends on the column type; it also stores the column's low, high and
		' range in the CurrentProfile fields that autofill uses.
		Dim nGrid As Integer
		Dim nColType As Integer
		Dim i As Integer
		Dim j As Integer
		Dim nCol0 As Integer
		Dim Stats As New clsStats

		i = 0
		j = 0
		ClearSGrid()
		i = 0
		j = 0
		' A negative nCol means stratum number -nCol rather than a worksheet column; strata carry
		' only number statistics, so this path shows nothing unless the profiled column is
		' numeric.
		If nCol < 0 Then
			If CurrentProfileColumnType <> dbColNumber Then
				Exit Sub
			End If
			nColType = dbColNumber
		Else
			nColType = wksSchema.iColTypes(nCol)
		End If
		Select Case nColType
			Case dbColText
				Stats.TextColumnStats(nCol, wksSchema)
				sGrid(0, 0) = aaMsg(2429, "Column", False)
				sGrid(1, 0) = aaMsg(2119, "Type", False)
				sGrid(2, 0) = aaMsg(2430, "Low", False)
				sGrid(3, 0) = aaMsg(2431, "High", False)
				sGrid(4, 0) = aaMsg(2432, "# Empty", False)
				sGrid(5, 0) = aaMsg(2433, "# Errors", False)
				sGrid(0, 1) = wksSchema.ColumnName(nCol, False)
				sGrid(1, 1) = aaMsg(2434, "Text", False)
				sGrid(2, 1) = Stats.min
				sGrid(3, 1) = Stats.max
				sGrid(4, 1) = Stats.nEmpty
				sGrid(5, 1) = Stats.nErrs
				' 
			Case dbColDate
				Stats.DateColumnStats(nCol, wksSchema)
				sGrid(0, 0) = aaMsg(2429, "Column", False)
				sGrid(1, 0) = aaMsg(2119, "Type", False)
				sGrid(2, 0) = aaMsg(2430, "Low", False)
				sGrid(3, 0) = aaMsg(2431, "High", False)
				sGrid(4, 0) = aaMsg(2435, "DaysDiff", False)
				sGrid(5, 0) = aaMsg(2432, "# Empty", False)
				sGrid(6, 0) = aaMsg(2433, "# Errors", False)
				sGrid(0, 1) = wksSchema.ColumnName(nCol, False)
				sGrid(1, 1) = aaMsg(2436, "Date", False)
				sGrid(2, 1) = Stats.min
				CurrentProfileDateLow = Stats.min
				sGrid(3, 1) = Stats.max
				CurrentProfileDateHigh = Stats.max
				' Range in whole days between high and low; for example, a high 45 days after the
				' low stores and shows 45.
				CurrentProfileDateRange = CDate(Stats.max).Subtract(CDate(Stats.min)).Days
				sGrid(4, 1) = CurrentProfileDateRange
				sGrid(5, 1) = Stats.nEmpty
				sGrid(6, 1) = Stats.nErrs
				' 
			Case dbColNumber
				' An nCol of 0 or below takes the precomputed Stats of stratum -nCol, so -3 shows
				' "Strata # 3"; a positive nCol computes fresh statistics from the worksheet
				' column.
				If nCol <= 0 Then
					nCol0 = nCol * -1
					Stats = Nothing
					Stats = Strat(nCol0).Stats
					sGrid(0, 1) = aaMsg(2437, "Strata # ", False) & CStr(nCol0)
				Else
					Stats.ColumnStats(nCol, wksSchema)
					sGrid(0, 1) = wksSchema.ColumnName(nCol, False)
				End If
				sGrid(0, 0) = aaMsg(2429, "Column", False)
				sGrid(1, 0) = aaMsg(2119, "Type", False)
				sGrid(2, 0) = aaMsg(2438, "Net Value", False)
				sGrid(3, 0) = aaMsg(2439, "Abs Value", False)
				sGrid(4, 0) = aaMsg(2440, "Min Value", False)
				sGrid(5, 0) = aaMsg(2441, "Max Value", False)
				sGrid(6, 0) = aaMsg(2442, "Avg Value", False)
				sGrid(7, 0) = aaMsg(2433, "# Errors", False)
				sGrid(8, 0) = aaMsg(2432, "# Empty", False)
				sGrid(9, 0) = aaMsg(2443, "Sample Var", False)
				sGrid(10, 0) = aaMsg(2444, "Sample StdDev", False)
				sGrid(11, 0) = aaMsg(2445, "Pop Var", False)
				sGrid(12, 0) = aaMsg(2446, "Pop StdDev", False)
				sGrid(13, 0) = aaMsg(2447, "# Rows", False)
				sGrid(14, 0) = aaMsg(2448, "# 0 Items", False)
				sGrid(15, 0) = aaMsg(2449, "# +ve's", False)
				sGrid(16, 0) = aaMsg(2450, "Total +ve's", False)
				sGrid(17, 0) = aaMsg(2451, "# -ve's", False)
				sGrid(18, 0) = aaMsg(2452, "Total -ve's", False)
				sGrid(1, 1) = aaMsg(2453, "Number", False)
				sGrid(2, 1) = Format(Stats.tNet, xlLocaleFormat("#,##0.00"))
				sGrid(3, 1) = Format(Stats.tAbs, xlLocaleFormat("#,##0.00"))
				sGrid(4, 1) = Format(Stats.min, xlLocaleFormat("#,##0.00"))
				sGrid(5, 1) = Format(Stats.max, xlLocaleFormat("#,##0.00"))
				sGrid(6, 1) = Format(Stats.Avg, xlLocaleFormat("#,##0.00"))
				sGrid(7, 1) = Format(Stats.nErrs, xlLocaleFormat("#,##0"))
				sGrid(8, 1) = Format(Stats.nEmpty, xlLocaleFormat("#,##0"))
				sGrid(9, 1) = Format(Stats.VarS, xlLocaleFormat("#,##0.00"))
				sGrid(10, 1) = Format(Stats.StdS, xlLocaleFormat("#,##0.00"))
				sGrid(11, 1) = Format(Stats.VarP, xlLocaleFormat("#,##0.00"))
				sGrid(12, 1) = Format(Stats.StdP, xlLocaleFormat("#,##0.00"))
				sGrid(13, 1) = Format(Stats.n, xlLocaleFormat("#,##0"))
				sGrid(14, 1) = Format(Stats.nZeroItems, xlLocaleFormat("#,##0"))
				sGrid(15, 1) = Format(Stats.nPosItems, xlLocaleFormat("#,##0"))
				sGrid(16, 1) = Format(Stats.tPosItems, xlLocaleFormat("#,##0.00"))
				sGrid(17, 1) = Format(Stats.nNegItems, xlLocaleFormat("#,##0"))
				sGrid(18, 1) = Format(Stats.tNegItems, xlLocaleFormat("#,##0.00"))
				CurrentProfileNumberLow = Stats.min
				CurrentProfileNumberHigh = Stats.max
				' Number range is max minus min, so a min of -50 and a max of 200 give 250.
				CurrentProfileNumberRange = Stats.max - Stats.min
		End Select
		AutoFitSGrid()
		sGrid.TopRow = 1
	End Sub
	Private Sub GridEdit(ByVal KeyAscii As Integer, Optional ByVal bFlag As Boolean = False)
		Dim ColType As Integer
		If bFlag Then
			ColType = dbColNumber
		Else
			ColType = CurrentProfileColumnType
		End If
	End Sub
	' This helper procedure automatically increments values
	Private Function AutoIncrement(ByVal txt As String, ByVal AutoIncr As String) As Object
		' Advances txt by AutoIncr according to the profiled type: numbers add, so "100" and "25"
		' give 125, and dates add AutoIncr days. Text columns make no assignment, so the result is
		' Nothing, and a failed conversion also leaves it unset because of the error trap.
		On Error Resume Next
		Dim TempNumber As Double
		Dim TempDate As DateTime
		Dim TempDateTxt As DateTime
		Select Case CurrentProfileColumnType
			Case dbColText
			Case dbColNumber
				TempNumber = jwVal(txt) + jwVal(AutoIncr)
				AutoIncrement = TempNumber
				' 
			Case dbColDate
				' First, if txt is empty, use the current profiled date low value
				' Note that this routine is also used when resetting after a (C)ancel
				' from a compute autofill, so we need to check for empty txt here
				If txt = "" Then txt = CurrentProfileDateLow
				' MakeDate falls back to the profile low for text that won't convert, so there is
				' always a date to add days to.
				TempDateTxt = MakeDate(txt)
				TempDate = TempDateTxt.AddDays(jwVal(AutoIncr))
				AutoIncrement = TempDate
		End Select
	End Function
	' 
	' MakeDate is a local version of jwMakeDate that returns the
	' current profiled date for a blank or invalid txt value
	' 
	Public Function MakeDate(ByVal txt As String) As DateTime
		' Returns CurrentProfileDateLow when txt is empty or CDate rejects it; the error trap
		' turns the CDate failure into a nonzero Err.Number instead of an exception.
		On Error Resume Next
		If TypeName(txt) = "Date" Then
			MakeDate = txt
		ElseIf txt = "" Then
			MakeDate = CurrentProfileDateLow
		Else
			' Clearing first makes the Err.Number test reflect only this CDate call.
			Err.Clear()
			MakeDate = CDate(txt)
			If Err.Number Then MakeDate = CurrentProfileDateLow
		End If
		On Error GoTo 0
	End Function


	Private Sub lblGroupColumns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGroupColumns.Click
		If Not lblGroupColumns.Enabled Then Exit Sub
		SelectGroups(False)
	End Sub
	Private Sub lstTotals_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTotals.SelectedIndexChanged
		Dim N As Integer
		Dim nCol As Integer
		' The new column's type is compared with the previously profiled one before
		' CurrentProfileColumn is overwritten; ClearGrid gets False when the type changes and True
		' when it matches or when no column was profiled yet.
		N = lstTotals.SelectedIndex
		nCol = wksSchema.ColumnNumber(lstTotals.Items(N).ToString, True)
		If CurrentProfileColumn > 0 Then
			If wksSchema.iColTypes(nCol) <> wksSchema.iColTypes(CurrentProfileColumn) Then
				ClearGrid(False)
			Else
				ClearGrid(True)
			End If
		Else
			ClearGrid(True)
		End If
		CurrentProfileColumn = wksSchema.ColumnNumber(lstTotals.Items(N).ToString, True)
		CurrentProfileColumnType = wksSchema.iColTypes(CurrentProfileColumn)
		UpdateStatsFrame(CurrentProfileColumn)
		'  If the column is a text column, disable the AutoFill button and the
		'  increment text box.
		If CurrentProfileColumnType = dbColText Then
			txtAutoIncr.Enabled = False
			cmdAutoFill.Enabled = False
			cmdFixedBands.Enabled = False
		Else
			' Passing this handler's own sender makes the sender Is optAutoFillN test inside
			' false, so the button states are reapplied without starting an autofill run.
			optAutoFillFixed_CheckedChanged(sender, e)
			txtAutoIncr.Enabled = True
			cmdAutoFill.Enabled = optAutoFillN.Checked
		End If
		If CurrentProfileColumnType = dbColNumber Then
			' A numeric column preselects itself as the totals column; if it isn't in lstTotals1,
			' FindLstTotals1 returns 0 and the first item is selected.
			lstTotals1.SelectedIndex = FindLstTotals1(lstTotals.Text)
		End If
		lstTotals1.Enabled = True
		If CurrentProfileColumnType = dbColDate Then
			' Band limit columns 1 and 2 are typed DateTime for date columns so entries are held
			' as dates; other types accept any object.
			Grid.Cols(1).DataType = GetType(DateTime)
			Grid.Cols(2).DataType = GetType(DateTime)
		Else
			Grid.Cols(1).DataType = GetType(Object)
			Grid.Cols(2).DataType = GetType(Object)
		End If
		lstTotals1.Enabled = True
		chkSample.Checked = False
		cmdSample.Enabled = False
		' Column 7 is hidden and the done, sample and stratified flags are reset, so Done stays
		' disabled until a new run for this column.
		Grid.Cols(7).Width = 0
		StratifyDone = False
		bProfileClicked = False
		cmdDone.Enabled = False
	End Sub
	Private Sub optAutoFillFixed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAutoFillN.CheckedChanged, optAutoFillFixed.CheckedChanged
		' Choosing the N-bands option runs an autofill at once, but only when optAutoFillN itself
		' raised the event and no settings load or initialisation is under way; the fixed option
		' enables the fixed-bands command instead.
		If optAutoFillN.Checked Then
			cmdAutoFill.Enabled = True
			cmdFixedBands.Enabled = False
			If (sender Is optAutoFillN) And (Not gLoadingSettings) And (Not Initializing) Then
				cmdAutoFill_Click(sender, e)
			End If
		Else
			cmdAutoFill.Enabled = False
			cmdFixedBands.Enabled = True
		End If
	End Sub
	' 
	' Find the column in lstTotals1 (the numeric column), if it is in the list.
	' 
	Private Function FindLstTotals1(ByVal nm As String) As Integer
		Dim i As Integer
		For i = 0 To lstTotals1.Items.Count - 1 Step 1
			If lstTotals1.Items(i).ToString = nm Then
				FindLstTotals1 = i
				Exit Function
			End If
		Next i
		FindLstTotals1 = 0
	End Function


	Private Sub lstTotals1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTotals1.SelectedIndexChanged
		Dim n As Integer
		Dim nCol As Integer
		n = lstTotals1.SelectedIndex
		nCol = wksSchema.ColumnNumber(lstTotals1.Text, True)
		ClearGrid(True)
		chkSample.Checked = False
		chkSample.Enabled = False
		StratifyDone = False
		bProfileClicked = False
		cmdDone.Enabled = False

		' A positive column number shows its statistics and sizes total columns 5, 6 and 8 through
		' 14 to their content; otherwise those columns collapse to zero width.
		If nCol > 0 Then
			UpdateStatsFrame(nCol)
			Grid.AutoSizeCol(5)
			Grid.AutoSizeCol(6)
			For n = 8 To 14 Step 1
				Grid.AutoSizeCol(n)
			Next
		Else
			Grid.Cols(5).Width = 0
			Grid.Cols(6).Width = 0
			For n = 8 To 14 Step 1
				Grid.Cols(n).Width = 0
			Next
		End If

	End Sub

	Public Sub cmdStratify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStratify.Click
		Dim ColumnToStrat As String
		Dim IndexHi As Integer
		Dim Index As Integer
		Dim nCol2 As Integer
		' 
		'  Check that the worksheet has not been closed by the user
		' 
		If Not wksSchema.IsSheetOpen Then
			jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
			Exit Sub
		End If
		If lstTotals.SelectedIndex < 0 Then
			jwMsgBox(aaMsg(2402, "You have not selected a column to stratify", False), True)
			Exit Sub
		End If
		ColumnToStrat = lstTotals.Items(lstTotals.SelectedIndex).ToString
		If lstTotals1.SelectedIndex < 0 Then
			jwMsgBox(aaMsg(2403, "You have not selected a column to total", False), True)
			Exit Sub
		End If
		If Not CheckBands() Then Exit Sub
		If chkGroup.Checked Then
			If Not CheckAndSetGroupFields(Me, StratKeys, wksSchema, False, False) Then Exit Sub
		End If
		SaveMostRecentComboboxIndex(Me, lstTotals)
		' rpp counts report rows per group: nBands plus three, plus one each for totals, group
		' keys and chart. For example, 5 bands with totals only gives 9, and rppMaxGroups becomes
		' CLng(20000 / 9) = 2222.
		rpp = nBands + 2 + 1
		If chkIncludeTotals.Checked Then rpp = rpp + 1
		If StratKeys.nKeys > 0 Then rpp = rpp + 1
		If chkChart.Checked Then rpp = rpp + 1
		rppMaxGroups = CInt(CLng(20000 / rpp))
		'
		xlAddinStatus = 2
		xlScreenRefresh(False, False, False)
		bSaved = False
		nCol2 = wksSchema.ColumnNumber(lstTotals1.Text, True)
		' Strat is set up from the nBands, BandsLo and BandsHi values that CheckBands has just
		' stored.
		Strat.Init(nBands, BandsLo, BandsHi, wksSchema.ColumnNumber(ColumnToStrat, True), CurrentProfileColumnType, nCol2, wksSchema)
		' Grid painting stays suspended until EndUpdate below, which runs on both the cancel path
		' and the success path.
		Grid.BeginUpdate()
		ClearGrid(False)
		If chkGroup.Checked Then
			DoKeyStratify(Strat, StratKeys)
		Else
			DoStratify(Strat)
		End If
		' On cancel, only the band limits are written back to columns 1 and 2, so the user can
		' edit and run again.
		If (bStatusCancel() Or bCancel) Then
			bProfileClicked = False
			cmdDone.Enabled = False
			bCancel = False
			bSaved = True
			UpdateStatusPC(aaMsg(2404, "Resetting...", False), -1, -1, "")
			ClearGrid(False)
			GridHeader(0)
			For Index = 1 To nBands Step 1
				Grid.Item(Index, 1) = BandsLo(Index)
				Grid.Item(Index, 2) = BandsHi(Index)
			Next Index
		Else
			bProfileClicked = True
			cmdDone.Enabled = True
			UpdateStatusPC(aaMsg(2405, "Formatting Output...", False), -1, -1, "")
			ColorCells()
			AutoFitGrid()
		End If
		' Put the selection back to the "corner" of the grid
		GridHome()
		Grid.EndUpdate()
		xlScreenRefresh(True, False, False)
		xlAddinStatus = 1
		' Script emission and status completion run whether or not the run was cancelled.
		EmitScriptStratify()
		StatusDone()
	End Sub
	''' <summary>
	''' Reads a grid cell as the profiled type: numbers through jwVal, dates through CDate, and
	''' anything else as text. A failed conversion, such as CDate on an empty cell, leaves the
	''' result as Nothing.
	''' </summary>
	Private Function gv(ByVal r As Integer, ByVal c As Integer) As Object
		' Grid value returns numbers as numbers and dates as dates
		On Error Resume Next ' In case of empty dates, etc.
		Select Case CurrentProfileColumnType
			Case dbColNumber
				gv = jwVal(CStr(Grid.Item(r, c))) ' Make sure it is a number
			Case dbColDate
				gv = CDate(Grid.Item(r, c)) ' Make it a date
			Case Else
				gv = CStr(Grid.Item(r, c))
		End Select
		On Error GoTo 0
	End Function

	''' <summary>
	''' Scans band rows from row 1 until the first row that lacks a low or a high, copies them to
	''' BandsLo and BandsHi and sets nBands. Bands must rise and be contiguous: rows 0-10 and 10-20
	''' followed by a blank row give 2 bands, while a second row starting at 15 is rejected because
	''' it isn't the previous high of 10.
	''' </summary>
	Private Function CheckBands() As Boolean
		Dim Index As Integer
		Dim LowVal As Object, LastHiVal As Object, HiVal As Object
		CheckBands = False
		LastHiVal = Nothing
		For Index = 1 To xlMaxStratifyBands Step 1
			' A row with only a high gets a low of "0", so a first band can be entered by its
			' upper limit alone.
			If IsCellBlank(Grid(Index, 1)) And Not IsCellBlank(Grid(Index, 2)) Then Grid(Index, 1) = "0"
			If IsCellBlank(Grid(Index, 1)) Or IsCellBlank(Grid(Index, 2)) Then
				'If this row is blank then there are no more values
				Dim c As Integer
				' The first incomplete row is blanked across every column and ends the scan; later
				' rows are never read.
				For c = 1 To Grid.Cols.Count - 1
					Grid(Index, c) = ""
				Next
				Exit For
			End If
			LowVal = gv(Index, 1)
			HiVal = gv(Index, 2)
			If LowVal >= HiVal Then
				jwMsgBox(aaMsg(2406, "For strata #", False) & Index & aaMsg(2407, ", the lower limit must be less than the upper limit", False), True)
				Grid.Row = Index
				Grid.Col = 1
				Grid.Select()
				Exit Function
			ElseIf Not LastHiVal Is Nothing Then
				If LowVal <> LastHiVal Then
					jwMsgBox(aaMsg(2406, "For strata #", False) & Index & aaMsg(2408, ", the lower limit must be = to the upper limit of the previous strata", False), True)
					Grid.Row = Index
					Grid.Col = 1
					Grid.Select()
					Exit Function
				End If
			End If
			'Save the bands, taking into account the type of column
			BandsHi(Index) = HiVal
			BandsLo(Index) = LowVal
			LastHiVal = HiVal
		Next Index
		' Index stays 1 only when the first row was incomplete; if all xlMaxStratifyBands rows are
		' filled, Index ends one past the last row and nBands equals xlMaxStratifyBands.
		If Index = 1 Then
			jwMsgBox(aaMsg(2409, "You have not entered any bands", False), True)
		Else
			nBands = Index - 1
			CheckBands = True
		End If
	End Function
End Class
