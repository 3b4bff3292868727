Imports Microsoft.Office.Interop

'------------------------------------------------------------------------
' Summarize welleria list
'------------------------------------------------------------------------
Friend Class clsSummarize

	Public Keys As clsSortColumns
	Public Totals As clsColumns
	Public cells
	Public SummedCells ' variant data array to receive the result of Summarize
	Public nSummedRows As Integer ' num rows returned in the summarized array
	Public MergedCells
	Public OutputSheet As Excel.Worksheet
	Public OutputStartRow As Integer
	Public bAppendSheet As Boolean
	Public bCountFirst As Boolean
    Public Schema As clsWorksheetSchema

	'------------------------------------------------------------------------
	' summarize data by grouping
	'------------------------------------------------------------------------
	Public Function Summarize(Optional ByVal bUI As Boolean = False, Optional ByVal bTotals As Boolean = False, Optional ByVal bStats As Boolean = False) As Boolean
		Dim i As Integer
		Dim ws As Excel.Worksheet
		Dim TotalColumns As clsColumns
		Dim TmpSortKeys As clsSortColumns
		Dim TmpTotalColumns As clsColumns
		Dim r As Integer
		Dim c As Integer
		Dim col As Integer
		Dim nrows As Integer
		Dim OKey()
		Dim nKeyCount As Integer
		Dim OutRow As Integer
        Dim cTemp As Integer
        Dim s As String
        Dim vAppliedKeys() As Object
        Dim j As Integer
        Dim nKeyRows As Integer
        Dim StartRow As Integer
        Dim LastKey As Integer
		Dim NextCol As Integer
        Dim EndCol As Integer
        Dim nStats As Integer
        Dim iStat As Integer
        Dim stats As Collection
        Dim tstats As clsStats
        Dim vAppliedColNames As Object
        Dim AppliedColNames() As Object
        Dim nStatCols As Integer
        Dim vAvgCells As Object
        Dim nTotalColumns As Integer

		Summarize = False

        ' create an output sheet if none is specified...
        If OutputSheet Is Nothing Then
            s = Schema.CreateSheet(aaMsg(2468, "Summary Of", False))
            If s <> "" Then
                OutputSheet = xlGetSheet("", "")
            End If
        End If
        ' If no sheet could be created, nothing is summarized and the function returns False.
        If OutputSheet Is Nothing Then Exit Function

		TotalColumns = New clsColumns
		For i = 1 To Totals.nTotals
			TotalColumns.Add(Totals.ColumnNo(i))
		Next
        TmpTotalColumns = New clsColumns
        stats = New Collection

        ' define stats and pivot columns
        nStatCols = 0
        nStats = 0
        vAppliedColNames = Nothing
        If bStats Then
            For i = 1 To Totals.nTotals
                tstats = New clsStats
                stats.Add(tstats)
                ' The stats selection is restored once and applied to every total column. With 2
                ' totals and 3 stats, nStatCols is 6.
                If i = 1 Then
                    vAppliedColNames = tstats.RestoreSelectedValues("Summary")
                End If
                AppliedColNames = tstats.GetSelectedNames(vAppliedColNames)
                If i = 1 Then
                    nStats = AppliedColNames(0)
                End If
                nStatCols = nStatCols + nStats
            Next i
        End If

		'the first group - sort keys with summed values

        ' sort (report) the set
        If bUI Then
            StatusInit(False)
            UpdateStatus(aaMsg(1875, "Sorting ", False), "", -1)
        End If
        ws = xlCreateTempSheet()
        ' The temp sheet is read as key columns first, then total columns in order, with the
        ' header in row 1.
        Schema.SortToSheet(ws, Keys, TotalColumns, False)

        ' Includes the header row, so data rows are 2 to nrows.
        nrows = ws.UsedRange.Rows.Count

        ' define sort keys for the new set
        TmpSortKeys = New clsSortColumns
        For i = 1 To Keys.nKeys
			TmpSortKeys.Add(i, Keys(i), "", "")
		Next
        For i = 1 To Totals.nTotals
            TmpTotalColumns.Add(Keys.nKeys + i)
		Next

        ' read the sorted set into the cells array
        s = xlMakeRange(1, 1, nrows, TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 1 + nStatCols)
		cells = ws.Range(s).Value

        ' read the keys
        s = xlMakeRange(1, 1, nrows, TmpSortKeys.nKeys)
        TmpSortKeys.cells = ws.Range(s).Value

        ' the count column follows the total columns
        NextCol = TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 1
        EndCol = TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 1

        ' perform the summarization
        If bUI Then
            StatusInit(False)
            UpdateStatusPC(aaMsg(2707, "Summarizing", False), 0, nrows, "")
        End If

        nKeyRows = 0
        r = 2
        StartRow = 2
        LastKey = 0

		' Key buffers have indices 0 to 6, so the key columns must fit in that range.
		ReDim OKey(6)
        ReDim vAppliedKeys(6)

        ' initialize ranges of average stats
        vAvgCells = Nothing
        If bStats Then
            vAvgCells = xlCreateRangeArray(nrows, TmpTotalColumns.nTotals)
        End If
        ' Stays in effect for the rest of the function. A total cell that cannot be added skips
        ' the addition and leaves the total unchanged.
        On Error Resume Next

        Do
            ' load a key into the key buffer for this row
            TmpSortKeys.LoadKey(vAppliedKeys, r, 0, False)

            ' Seeding OKey with the first row's key makes row 2 compare equal, so it joins the
            ' first group instead of closing an empty one.
            If r = 2 Then
                ' first time only, save the first key
                TmpSortKeys.CopyKeys(vAppliedKeys, OKey, 0)
            End If

			If TmpSortKeys.CompareKeys(vAppliedKeys, OKey, False, 0) <> 0 Then
                ' save the row count of the finished group
                cells(StartRow, NextCol) = LastKey

                col = TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 2

                ' store the total value for the Totals column
                For j = 1 To TmpTotalColumns.nTotals
                    ' The running total now holds the finished group's sum. It restarts from the
                    ' current row, and an error cell starts it at 0.
                    cells(StartRow, TmpSortKeys.nKeys + j) = TmpTotalColumns(j)

                    If TypeName(cells(r, TmpSortKeys.nKeys + j)) <> "Error" Then
                        TmpTotalColumns(j) = cells(r, TmpSortKeys.nKeys + j)
                    Else
                        TmpTotalColumns(j) = 0
                    End If
                    If bStats Then
                        tstats = stats(j)
                        tstats.Complete()
                        tstats.MedianMode(vAvgCells, j, LastKey)
                        AppliedColNames = tstats.GetSelectedValues(vAppliedColNames)
                        For iStat = 1 To nStats
                            cells(StartRow, col) = AppliedColNames(iStat)
                            col = col + 1
                        Next iStat
                        tstats.Clear()
                    End If
                Next j

                ' reset the average cells and start the stats of the new group
                If bStats Then
                    ' The current row opens the new group as entry 1, matching LastKey = 1 below.
                    vAvgCells = xlCreateRangeArray(nrows, TmpTotalColumns.nTotals)
                    For j = 1 To TmpTotalColumns.nTotals
                        vAvgCells(1, j) = cells(r, TmpSortKeys.nKeys + j)
                        stats(j).Add(cells(r, TmpSortKeys.nKeys + j))
                    Next j
                End If

                ' start a new group
                StartRow = r
                nKeyRows = nKeyRows + 1
                LastKey = 1

            Else
                LastKey = LastKey + 1

                ' increment the total for column
                For j = 1 To TmpTotalColumns.nTotals
                    If bStats Then
                        stats(j).Add(cells(r, TmpSortKeys.nKeys + j))
                        ' Entries are indexed by position within the group, so MedianMode gets
                        ' LastKey values per column.
                        vAvgCells(LastKey, j) = cells(r, TmpSortKeys.nKeys + j)
                    End If
                    If TypeName(cells(r, TmpSortKeys.nKeys + j)) <> "Error" Then
                        TmpTotalColumns(j) = TmpTotalColumns(j) + cells(r, TmpSortKeys.nKeys + j)
                    End If
                Next j
            End If

			' Keys are compared only with the previous row. This relies on the sort above, which
			' puts equal keys in adjacent rows.
			TmpSortKeys.CopyKeys(vAppliedKeys, OKey, 0)
			r = r + 1
			' Leaving here means the last group is still open. It is closed after the loop.
			If r > nrows Then Exit Do

			' interrupt point
			If bUI Then
                If r Mod xlaStatusFrequency(nrows) = 0 Then
                    UpdateStatusPC(aaMsg(2707, "Summarizing", False), r, nrows, "")
                End If
				' Cancelling returns False before anything is written to the output sheet.
				If bStatusCancel() Then
                    xlDeleteSheet(ws)
                    Summarize = False
                    Exit Function
                End If
			End If
		Loop

		' save the row count of the last group
		cells(StartRow, NextCol) = LastKey
		nKeyRows = nKeyRows + 1

		col = TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 2

        ' store the total value for the Totals column
        For j = 1 To TmpTotalColumns.nTotals
            cells(StartRow, TmpSortKeys.nKeys + j) = TmpTotalColumns(j)

            If bStats Then
                tstats = stats(j)
                tstats.Complete()
                tstats.MedianMode(vAvgCells, j, LastKey)
                AppliedColNames = tstats.GetSelectedValues(vAppliedColNames)
                For iStat = 1 To nStats
                    cells(StartRow, col) = AppliedColNames(iStat)
                    col = col + 1
                Next iStat
                tstats.Clear()
            End If
        Next j

        r = 2
        StartRow = 2

		' prepare an array for the summed cells
		SummedCells = xlCreateRangeArray(nKeyRows + 2, TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 1 + nStatCols)
		nSummedRows = nKeyRows + 1

        ' put column names into the array
        For c = 1 To TmpSortKeys.nKeys + TmpTotalColumns.nTotals
            If c > TmpSortKeys.nKeys Then
                SummedCells(1, c) = cells(1, c) & aaMsg(3189, ".Total", False)
            Else
                SummedCells(1, c) = cells(1, c)
            End If
        Next c

        ' After the loop, c is nKeys + nTotals + 1, which is the Count column.
        SummedCells(1, c) = aaMsg(1926, "Count", False)
        c = c + 1
        If bStats Then
            For i = 1 To TmpTotalColumns.nTotals
                AppliedColNames = stats(i).GetSelectedNames(vAppliedColNames)
                For iStat = 1 To AppliedColNames(0)
                    SummedCells(1, c) = cells(1, TmpSortKeys.nKeys + i) & "." & AppliedColNames(iStat)
                    c = c + 1
                Next iStat
            Next i
        End If

        ' create output columns
        If bUI Then
            StatusInit(False)
            UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), 0, nrows, "")
        End If
        Dim TotalRows As Object
        TotalRows = Nothing
        If TmpTotalColumns.nTotals > 0 Then
            ' holds a total for the Totals column...
            ReDim TotalRows(TmpTotalColumns.nTotals)
        End If

        ' get the group totals ...
        Do
            ' first the keys for the current group
            For c = 1 To TmpSortKeys.nKeys
                SummedCells(StartRow, c) = cells(r, c)
            Next c

            ' then the total..
            For i = 1 To TmpTotalColumns.nTotals
                SummedCells(StartRow, TmpSortKeys.nKeys + i) = cells(r, TmpSortKeys.nKeys + i)
                If TmpTotalColumns.nTotals > 0 Then
                    TotalRows(i) = TotalRows(i) + cells(r, TmpSortKeys.nKeys + i)
                End If
            Next i

            ' get the row count for this group
            nKeyCount = cells(r, TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 1)
            ' OutRow starts at 0 and sums all group counts, giving the grand row count for the
            ' totals row.
            OutRow = OutRow + nKeyCount
            SummedCells(StartRow, TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 1) = nKeyCount

            ' copy the stats columns
            If bStats Then
                c = TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 2
                For i = 1 To TmpTotalColumns.nTotals
                    For j = 1 To nStats
                        SummedCells(StartRow, c) = cells(r, c)
                        c = c + 1
                    Next j
                Next i
            End If

            ' set the row variables for the next group
            StartRow = StartRow + 1
            ' Jumps by the group size to the first row of the next group, where the results were
            ' stored.
            r = r + nKeyCount
            If r > nrows Then Exit Do

            ' interrupt point
            If bUI Then
                If StartRow Mod xlaStatusFrequency(nSummedRows) = 0 Then
                    UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), r, nrows, "")
                    If bStatusCancel() Then
                        xlDeleteSheet(ws)
                        Summarize = False
                        Exit Function
                    End If
                End If
            End If
        Loop

        ' add totals row
        SummedCells(StartRow, TmpSortKeys.nKeys) = aaMsg(1803, "Totals", False)
        For i = 1 To TmpTotalColumns.nTotals
            SummedCells(StartRow, TmpSortKeys.nKeys + i) = TotalRows(i)
        Next i
        SummedCells(StartRow, TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 1) = OutRow

        ' finally write the summarized cells on the sheet
        OutputSheet.Activate()
        xlDeleteSheet(ws)

        If Not bTotals Then
            ' Without totals the written range stops at the last group. The totals row stays in
            ' the array but falls outside the range.
            StartRow = StartRow - 1
        End If

        If xlDestSheetIsEmpty(OutputSheet) Then
            OutputStartRow = 1
            bAppendSheet = False
        Else
            ' Appends below the existing content, leaving one blank row. This assumes the used
            ' range starts at row 1.
            OutputStartRow = OutputSheet.UsedRange.Rows.Count + 2
            bAppendSheet = True
        End If
        ' Covers StartRow rows. With 3 groups and totals, StartRow is 5 and the range spans rows 1
        ' to 5 of the output area.
        s = xlMakeRange(OutputStartRow, 1, OutputStartRow + StartRow - 1, EndCol + nStatCols)
        Call xlAdjustVariantDates(SummedCells, StartRow, EndCol + nStatCols)

        If bCountFirst Then
            ' Runs after the headers are built, so the Count header moves with its column. The
            ' format loop below skips one column to match.
            MoveColumnInSummedCells(TmpSortKeys.nKeys + TmpTotalColumns.nTotals + 1, TmpSortKeys.nKeys + 1)
        End If
        Me.OutputSheet.Range(s).Value = Me.SummedCells
        If bTotals Then
            s = xlMakeRange(OutputStartRow + StartRow - 1, 2, OutputStartRow + StartRow - 1, EndCol + nStatCols)
            On Error Resume Next
            OutputSheet.Range(s).Font.Bold = True
            On Error GoTo 0
        End If

        ' set the number format for the column names ..
        cTemp = 0
		nTotalColumns = StartRow - 1
        For c = 1 To TmpSortKeys.nKeys
            cTemp = cTemp + 1
            OutputSheet.Range(xlMakeColumnRange(cTemp, OutputStartRow, OutputStartRow + nTotalColumns)).NumberFormat = _
                    Schema.Sheet.Range(xlMakeColumnRange(Keys.ColumnNo(c), 2, nTotalColumns)).NumberFormat
        Next c

        ' Count Column
        If bCountFirst Then
            cTemp = cTemp + 1
        End If

        For c = 1 To TmpTotalColumns.nTotals
            cTemp = cTemp + 1
            OutputSheet.Range(xlMakeColumnRange(cTemp, OutputStartRow, OutputStartRow + nTotalColumns)).NumberFormat = _
                    Schema.Sheet.Range(xlMakeColumnRange(TotalColumns.ColumnNo(c), 2, nTotalColumns)).NumberFormat
        Next c

        ' format for the stats columns ...
        If bStats Then
            ' When Count is not first it sits between the totals and the stats, so one column is
            ' skipped.
            If Not bCountFirst Then
                cTemp = cTemp + 1
            End If
            For c = 1 To nStatCols
                cTemp = cTemp + 1
                OutputSheet.Range(xlMakeColumnRange(cTemp, OutputStartRow + 1, OutputStartRow + nTotalColumns)).NumberFormat = _
                        xlLocaleFormat("#,##0.00")
            Next c
        End If
		Summarize = True
    End Function

    ' load a keyset from the summed row
    Public Sub LoadSummedKey(ByVal Kys As Object, ByVal r As Integer)
        Dim c As Integer
        For c = 1 To Keys.nKeys
            ' The array is filled in place, using indices 1 to nKeys, because arrays are reference
            ' types.
            Kys(c) = SummedCells(r, c)
        Next c
    End Sub

    ' redimension the merged cells array
    Public Sub RedimMergedCells(ByVal maxRows As Integer, ByVal maxCols As Integer)
		MergedCells = xlCreateRangeArray(maxRows, maxCols)
	End Sub

	' merge secondary into the primary...
	Public Function Merge(ByVal Secondary As clsSummarize) As Boolean
		Dim cres As Integer
		Dim nKeySource As Integer
		Dim nKeyPrimary As Integer
		Dim rpm As Integer
		Dim rsc As Integer
		Dim col1 As Integer
		Dim primaryKey() As Object
		Dim secondaryKey() As Object
        Dim c As Integer
        Dim rMergedRow As Integer
        Dim nSecondary As Integer
        Dim nMerged As Integer
        Dim nPrimary As Integer
        Dim nTotalCols As Integer

		Merge = False

		' prepare the merged data range...
        nPrimary = nSummedRows
        nSecondary = Secondary.nSummedRows
        ' This is an upper bound, reached when no keys match. Unused trailing rows stay empty.
        nMerged = nPrimary + nSecondary

		' column counts of both tables and of the merged table
        nKeyPrimary = Keys.nKeys + Totals.nTotals + 1
		nKeySource = Secondary.Keys.nKeys + Secondary.Totals.nTotals + 1
        ' Keys appear once. Primary keys, totals and count come first, then the secondary totals
        ' and count. With 2 keys and 1 total on each side, this gives 4 + 4 - 2 = 6 columns.
        nTotalCols = nKeyPrimary + nKeySource - Keys.nKeys

		' load the first keys of both tables
        rpm = 2
        rsc = 2
        rMergedRow = 2
		ReDim primaryKey(6)
		ReDim secondaryKey(6)
		' Both summaries must be sorted by the same keys, because the walk below is a merge-join
		' over rows 2 to nSummedRows.
		LoadSummedKey(primaryKey, rpm)
		Secondary.LoadSummedKey(secondaryKey, rsc)

        RedimMergedCells(nMerged, nTotalCols)

        ' write the headers..
        For c = 1 To nKeyPrimary
            MergedCells(1, c) = SummedCells(1, c)
            If c > Keys.nKeys Then
                ' The sheet name is appended so the totals of both sides can be told apart.
                MergedCells(1, c) = MergedCells(1, c) & "." & Schema.sSheetName
            End If
        Next

        col1 = nKeyPrimary + 1
        For c = Secondary.Keys.nKeys + 1 To nKeySource
            MergedCells(1, col1) = Secondary.SummedCells(1, c) & "." & Secondary.Schema.sSheetName
            col1 = col1 + 1
        Next c


        While True
			cres = Keys.CompareKeys(primaryKey, secondaryKey, False, 0)
			' The key exists only in the primary, so the secondary count is shown as 0.
			If cres < 0 Then
				' copy data from the primary table..
                For c = 1 To nKeyPrimary
                    MergedCells(rMergedRow, c) = SummedCells(rpm, c)
                Next c
				MergedCells(rMergedRow, nKeyPrimary + Secondary.Totals.nColumns + 1) = 0

				' incr pointer to key in the primary table and go to the next line in the Summedcols
				rpm = rpm + 1
				rMergedRow = rMergedRow + 1
				If rpm > nPrimary Then Exit While
				LoadSummedKey(primaryKey, rpm)

			ElseIf cres > 0 Then
				' copy data from the secondary table..
                For c = 1 To Secondary.Keys.nKeys
                    MergedCells(rMergedRow, c) = Secondary.SummedCells(rsc, c)
                Next c

                col1 = nKeyPrimary + 1
                For c = Secondary.Keys.nKeys + 1 To nKeySource
                    MergedCells(rMergedRow, col1) = Secondary.SummedCells(rsc, c)
                    col1 = col1 + 1
                Next c

                ' The key exists only in the secondary. The primary count column, the last primary
                ' column, is set to 0.
                MergedCells(rMergedRow, nKeyPrimary) = 0

                ' incr pointer to key in the secondary table and go to the next line in the Summedcols
                rsc = rsc + 1
                rMergedRow = rMergedRow + 1
                If rsc > nSecondary Then Exit While
                Secondary.LoadSummedKey(secondaryKey, rsc)

            Else
                For c = 1 To nKeyPrimary
                    MergedCells(rMergedRow, c) = SummedCells(rpm, c)
                Next c

                col1 = nKeyPrimary + 1
                For c = Secondary.Keys.nKeys + 1 To nKeySource
                    MergedCells(rMergedRow, col1) = Secondary.SummedCells(rsc, c)
                    col1 = col1 + 1
                Next c

                rpm = rpm + 1
                rsc = rsc + 1
                rMergedRow = rMergedRow + 1
                ' Stops when either side runs out. The remaining rows of the other side are copied
                ' below.
                If rpm > nPrimary OrElse rsc > nSecondary Then Exit While

                LoadSummedKey(primaryKey, rpm)
                Secondary.LoadSummedKey(secondaryKey, rsc)
            End If
        End While

        If rsc > nSecondary Then
            While rpm <= nPrimary
                For c = 1 To nKeyPrimary
                    MergedCells(rMergedRow, c) = SummedCells(rpm, c)
                Next c
                MergedCells(rMergedRow, nKeyPrimary + Secondary.Totals.nColumns + 1) = 0
                rpm = rpm + 1
                rMergedRow = rMergedRow + 1
            End While
        ElseIf rpm > nPrimary Then
            While rsc <= nSecondary
                For c = 1 To Secondary.Keys.nKeys
                    MergedCells(rMergedRow, c) = Secondary.SummedCells(rsc, c)
                Next c

                col1 = nKeyPrimary + 1
                For c = Secondary.Keys.nKeys + 1 To nKeySource
                    MergedCells(rMergedRow, col1) = Secondary.SummedCells(rsc, c)
                    col1 = col1 + 1
                Next c
                MergedCells(rMergedRow, nKeyPrimary) = 0

                rsc = rsc + 1
                rMergedRow = rMergedRow + 1
            End While
        End If


        SummedCells = MergedCells
        ' The header plus every merged row written.
        nSummedRows = rMergedRow - 1
        MergedCells = Nothing

		' add the totals from the secondary columns
        For c = 1 To Secondary.Totals.nTotals
            Totals.Add(nKeyPrimary + c)
        Next c

        Totals.Add(nKeyPrimary + c)
        Merge = True
    End Function

	' insert a new difference columns into the cell array
    Public Sub InsertDifferenceColumnInSummedCells(ByVal insCol As Integer)
        Dim r As Integer
        Dim c As Integer
        Dim newarr As Array
        Dim n1 As Integer
        Dim n2 As Integer

        ' skip if there are no rows or only one column
        n2 = UBound(SummedCells)
        n1 = UBound(SummedCells, 2)
        ' Skips an empty array or one with no columns.
        If n2 <= 0 Or n1 = 0 Then Exit Sub

        ' moves everything to right first and insert the difference column

        ' first resize by one column
        newarr = xlCreateRangeArray(n2, n1 + 1)

        ' copy summedcells into the new array
        For r = 1 To n2
            For c = 1 To n1
                newarr(r, c) = SummedCells(r, c)
            Next c
        Next r

        ' copy new array into summedcells
        SummedCells = newarr

        ' move the last column to its new place
        MoveColumnInSummedCells(n1 + 1, insCol)

        ' add the difference column
        On Error Resume Next
        SummedCells(1, insCol) = "Count.Difference"
        For r = 2 To n2
            ' Each row gets the column two to the left minus the one directly left, so insCol must
            ' be at least 3. With insCol 5 this is column 3 minus column 4. Rows that cannot be
            ' subtracted are left empty under Resume Next.
            SummedCells(r, insCol) = SummedCells(r, insCol - 2) - SummedCells(r, insCol - 1)
        Next r
    End Sub

    ''' <summary>
    ''' Rotates one column into a new place. With sCol 5 and dCol 2, columns 2 to 4 shift to 3 to 5
    ''' and the old column 5 lands in 2.
    ''' </summary>
    Public Sub MoveColumnInSummedCells(ByVal sCol As Integer, ByVal dCol As Integer)
        Dim r As Integer
        Dim tmp
        Dim n1 As Integer
        Dim n2 As Integer
        Dim c As Integer
        ' get the bounds of the array
        n2 = UBound(SummedCells)
        n1 = UBound(SummedCells, 2)

        ' Out-of-range or identical columns leave the array unchanged.
        If sCol > n1 Or sCol = dCol Or dCol > n1 Then Exit Sub

        ' copy source column to tmp array
        tmp = xlCreateRangeArray(n2, 1)
        For r = 1 To n2
            tmp(r, 1) = SummedCells(r, sCol)
        Next r

        ' move the columns between cols
        If sCol < dCol Then
            ' Walks away from the source so each column is read before it is overwritten.
            For c = sCol To dCol - 1
                For r = 1 To n2
                    SummedCells(r, c) = SummedCells(r, c + 1)
                Next r
            Next c
        Else
            ' Walks downward for the same reason, so no column is overwritten before it is copied.
            For c = sCol To dCol + 1 Step -1
                For r = 1 To n2
                    SummedCells(r, c) = SummedCells(r, c - 1)
                Next r
            Next c
        End If

        ' insert back the column at its new place
        For r = 1 To n2
            SummedCells(r, dCol) = tmp(r, 1)
        Next r
    End Sub
End Class
