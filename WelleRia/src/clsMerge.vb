Option Strict Off
Option Explicit On

''' <summary>
''' Merge walks both sheets in key order after sorting them. FuzzyMatch compares every p row with
''' every s row, so it makes p rows × s rows comparisons.
''' </summary>
Friend Class clsMerge

	Private Writer As clsExcelWriter
	
	' Primary (left) table sort
	Public pEof As Boolean
	Public pKeys As New clsSortColumns
	Public pCols As New clsColumns
	Public pSchema As clsWorksheetSchema
	Public pCells As Object
	
	' Secondary (right) table sort
	Public sEof As Boolean
	Public sKeys As New clsSortColumns
	Public sCols As New clsColumns
	Public sSchema As clsWorksheetSchema
	Public sCells As Object
	
	Public OutputSheet As Microsoft.Office.Interop.Excel.Worksheet
	
	Const Sheet1MatchesSheet2 As Integer = 1 ' p Matches s
	Const Sheet1DoesNotMatchSheet2 As Integer = 2 ' p No Match s
	Const Sheet2MatchesSheet1 As Integer = 3 ' s Match p
	Const Sheet2DoesNotMatchSheet1 As Integer = 4 ' s No Match p
	Private Options(4) As Boolean

	Private nCols As Integer
	
	Private rP As Integer ' p row number
	Private rS As Integer ' s row number
	Private rJ As Integer ' join row number
	Private nrP As Integer ' number of p rows
	Private nrS As Integer ' number of s rows
	
	' set by Merge
	Public pMissing As Integer
	Public sMissing As Integer
	
	' used to break up status update messages
	Private pcCount As Integer
	
	Public Function FuzzyMatch(ByVal SensyLower As Integer, ByVal SensyUpper As Integer, ByVal MaxMatches As Integer, Optional ByVal bUI As Boolean = True) As Boolean
		
		Dim j As Integer
		Dim ik As Integer
		Dim c As Integer
		Dim i As Integer
		Dim cols As Integer
		Dim CurrentOutputRow As Integer
		Dim colVals() As Object
		Dim ColToWrite As Integer
		Dim pSearchKey As String
		Dim SensyScore As Integer
		Dim JoinKey As clsSortColumns
		Dim oSortSchema As clsWorksheetSchema
		Dim RowCount As Integer
		Dim pvals(,) As Object
		Dim svals(,) As Object
		Dim sKeyCells As Object
		Dim pNRows As Integer
		Dim srow As Integer
		Dim sKeyRow As Integer
		Dim nMatches As Integer
		Dim pKey As String
		
		' this function records the matches of each row on rows in sheet2
		Dim bDone As Boolean
		Dim k As Object
		
		bDone = False
		
		Call modStatus.StatusInit(False)
		
		If bUI Then Call modStatus.UpdateStatusPC(aaMsg(2847, "Fuzzy Match In Progress", False), 0, (pSchema.nRows), "")
		
		' When the key counts differ, nothing is loaded or written and the function returns False.
		If pKeys.nKeys <> sKeys.nKeys Then
		Else
			
			' load all of the p search column vals into the p cells matrix
			pNRows = pSchema.nRows
			' Here pCells holds one joined key string per p row, not the cell block that Merge
			' uses.
			ReDim pCells(pNRows, 1)
			
			For cols = 1 To pKeys.nKeys
				k = pSchema.ColumnValues((pKeys.ColumnNo(cols)), 0, 0)
				For RowCount = 1 To pNRows
					If cols > 1 Then
						' Multiple key columns are joined with single spaces, so "Smith" and "42"
						' become "Smith 42". The s side is built the same way, so both keys have
						' the same form when scored.
						pCells(RowCount, 1) = pCells(RowCount, 1) & " " & k(RowCount, 1)
					Else
						pCells(RowCount, 1) = k(RowCount, 1)
					End If
				Next RowCount
			Next cols
			
			' load output columns into p matrix
			ReDim pvals(1 + pCols.nColumns, pNRows)
			
			For j = 1 To pCols.nColumns
				k = pSchema.ColumnValues((pCols.ColumnNo(j)), 0, 0)
				For RowCount = 1 To pNRows
					pvals(j, RowCount) = k(RowCount, 1)
				Next RowCount
			Next j
			
			' load all of the s search column vals into the array
			srow = sSchema.nRows
			ReDim sKeyCells(srow, 1)
			
			For cols = 1 To sKeys.nKeys
				k = sSchema.ColumnValues((sKeys.ColumnNo(cols)), 0, 0)
				For i = 1 To srow
					If cols > 1 Then
						sKeyCells(i, 1) = sKeyCells(i, 1) & " " & k(i, 1)
					Else
						sKeyCells(i, 1) = k(i, 1)
					End If
				Next i
			Next cols
			
			' load output columns into s matrix
			ReDim svals(sCols.nColumns, srow)
			
			For j = 1 To sCols.nColumns
				k = sSchema.ColumnValues((sCols.ColumnNo(j)), 0, 0)
				For i = 1 To srow
					svals(j, i) = k(i, 1)
				Next i
			Next j
			
			' calculate the total number of columns to output: p key + s key + difference + pcols + scols + column name column
			cols = 3 + pCols.nColumns + sCols.nColumns + 1
			Writer = New clsExcelWriter
			Call Writer.Init((1000), cols, OutputSheet, 1, 1)
			
			' output headers
			ReDim colVals(cols)
			colVals(1) = pKeys.FieldList("_", pSchema, False)
			colVals(2) = sSchema.sSheetName & "." & sKeys.FieldList("_", sSchema, False)
			colVals(3) = "Difference"
			ColToWrite = 4
			
			For j = 1 To pCols.nColumns
				colVals(ColToWrite) = pSchema.ColumnName(pCols.ColumnNo(j), False)
				ColToWrite = ColToWrite + 1
			Next j
			
			For j = 1 To sCols.nColumns
				colVals(ColToWrite) = sSchema.sSheetName & "." & sSchema.ColumnName(sCols.ColumnNo(j), False)
				ColToWrite = ColToWrite + 1
			Next j
			
			' write out a column name column
			colVals(ColToWrite) = xlaTagColumnName()
			
			CurrentOutputRow = 1
			Call Writer.WriteRow(CurrentOutputRow, colVals, (cols), False)
			ReDim colVals((cols))
			
			RowCount = 0
			
			' Row 1 holds headers, so both p and s scanning start at row 2.
			ik = 2
			Do While ik <= pNRows And Not bStatusCancel() And RowCount < xlaMaxRows()
				c = PercentCompleteValue((ik), pNRows)
				If bUI Then Call modStatus.UpdateStatus(aaMsg(2847, "Fuzzy Match In Progress", False), aaMsg(2848, "Processing Row ", False) & ik & aaMsg(2079, " of ", False) & pNRows & ". " & CurrentOutputRow - 1 & aaMsg(2849, " rows matched", False), (c))
				
				' get current p search value
				If Not (pCells(ik, 1) Is Nothing) Then
					pSearchKey = pCells(ik, 1)
					
					' now loop through all rows in s
					sKeyRow = 2
					nMatches = 0
					' nMatches is reset for each p row, so MaxMatches limits matches per p row.
					' RowCount limits the total output to xlaMaxRows(). A MaxMatches of zero or
					' less writes nothing.
					Do While sKeyRow <= srow And Not bStatusCancel() And RowCount < xlaMaxRows() And nMatches < MaxMatches
						If Not (sKeyCells(sKeyRow, 1) Is Nothing) Then
							pKey = sKeyCells(sKeyRow, 1)
							SensyScore = matchLD(pSearchKey, pKey)
							
							' Both bounds are inclusive. With a lower bound of 0 and an upper
							' bound of 2, scores 0, 1 and 2 are written.
							If ((SensyScore >= SensyLower) And (SensyScore <= SensyUpper)) Then
								RowCount = RowCount + 1
								nMatches = nMatches + 1
								CurrentOutputRow = CurrentOutputRow + 1
								
								' write out the joined key(s)
								colVals(1) = pSearchKey
								colVals(2) = pKey
								
								' write out the difference
								colVals(3) = SensyScore
								
								' write out the pcol vals
								ColToWrite = 4
								
								For j = 1 To pCols.nColumns
									colVals(ColToWrite) = pvals(j, ik)
									ColToWrite = ColToWrite + 1
								Next j
								
								' write out the scol vals
								For j = 1 To sCols.nColumns
									colVals(ColToWrite) = svals(j, sKeyRow)
									ColToWrite = ColToWrite + 1
								Next j
								
								' write out the p row number
								colVals(ColToWrite) = ik
								Call Writer.WriteRow(CurrentOutputRow, colVals, (cols), False)
							End If
						End If
						
						' Every 1000 s rows, events are processed so a cancel request is seen.
						' Exit Do leaves only the inner loop, and the check after ik advances
						' leaves the outer loop.
						If sKeyRow Mod 1000 = 0 Then
							Call modForms.adDoEvents(-1)
							If bStatusCancel() Then
								Exit Do
							End If
						End If
						sKeyRow = sKeyRow + 1
					Loop
				End If
				ik = ik + 1
				If bStatusCancel() Then
					Exit Do
				End If
			Loop
			Call Writer.Finish()
			Writer = Nothing
			
			' now sort the output data
			JoinKey = New clsSortColumns
			' The written rows are re-read and sorted on column 3, the Difference column.
			Call JoinKey.Add(3, 1, "", "")
			oSortSchema = New clsWorksheetSchema
			If oSortSchema.Init("", "", False, True, True) Then
				Call oSortSchema.Sort((JoinKey), False, Nothing, False)
			End If
			oSortSchema = Nothing
			
			' A cancelled run still reaches this point and returns True with partial, sorted
			' output.
			bDone = True
			Call modStatus.StatusDone()
		End If
		
		Return bDone
		
	End Function
	
	Public Function MergeEX(Optional ByVal bUI As Boolean = False) As Boolean
		
		Dim gb As clsGroupBy
		Dim k As Integer
		Dim WS1 As Microsoft.Office.Interop.Excel.Worksheet = AddinModule.ExcelApp.ActiveSheet
		Dim WS2 As Microsoft.Office.Interop.Excel.Worksheet
		Dim DestSheet As clsWorksheetSchema
		Dim JoinSheet As clsWorksheetSchema
		Dim g As clsGroupBy
		
		If bUI Then Call modStatus.UpdateStatusPC(aaMsg(1875, "Sorting ", False) & pSchema.sSheetName & "...", -1, -1, "")
		
		Call pSchema.CopySheetColumns(WS1, pKeys, pCols)
		DestSheet = New clsWorksheetSchema
		Call DestSheet.Init("", "", False, True, True)
		Call DestSheet.Sort((pKeys), False, Nothing, False)
		gb = New clsGroupBy
		Call gb.Init(DestSheet, (pKeys))
		
		If bUI Then Call modStatus.UpdateStatusPC(aaMsg(1875, "Sorting ", False) & sSchema.sSheetName & "...", -1, -1, "")
		
		WS2 = xlCreateTempSheet()
		Call sSchema.SortToSheet((WS2), sKeys, sCols, False)
		' SortToSheet lays out keys first and then output columns, so column numbers are remapped
		' to the temp sheet. Example: 2 keys and 3 columns become keys 1,2 and columns 3,4,5. This
		' changes sKeys and sCols in place for any later call.
		For k = 1 To sKeys.nKeys
			sKeys.ColumnNo(k) = k
		Next k
		
		For k = 1 To sCols.nColumns
			sCols.ColumnNo(k) = sKeys.nKeys + k
		Next k
		
		JoinSheet = New clsWorksheetSchema
		Call JoinSheet.Init("", "", False, True, True)
		JoinSheet.sSheetName = sSchema.sSheetName
		g = New clsGroupBy
		Call g.Init(JoinSheet, (sKeys))
		
		Call DestSheet.Activate()
		MergeEX = gb.Join(g, bUI)
		
		' The temp sheet is deleted only after the join has finished.
		Call xlDeleteSheet((WS2))
		
		If bUI Then Call modStatus.StatusDone()
		
	End Function
	
	Public Function Merge(Optional ByVal bUI As Boolean = False) As Boolean
		
		Dim j As Integer
		Dim WS2 As Microsoft.Office.Interop.Excel.Worksheet
		Dim k As Integer
		Dim compare As Integer
		Dim pVal As Object
		Dim sVal As Object
		Dim pRange As String
		Dim pKeyRange As String
		Dim sRange As String
		Dim sKeyRange As String
		Dim pLimit As Integer
		Dim outCols() As Object
		Dim JoinKey As clsSortColumns
		
		Merge = False
		
		nrP = pSchema.endRow
		nrS = sSchema.endRow
		
		' calc number of columns needed
		nCols = pKeys.nKeys + pCols.nColumns + sCols.nColumns + 1
		
		' current row pointers
		rP = 2
		' Row 1 of every sheet holds headers, and the header is written to output row 1 below.
		rS = 2
		rJ = 2 ' output row
		
		Writer = New clsExcelWriter
		Call Writer.Init((1000), nCols, OutputSheet, 1, 1)
		
		' write header line
		ReDim outCols(nCols)
		k = 1
		
		For j = 1 To pKeys.nKeys
			outCols(k) = pSchema.ColumnName(pKeys.ColumnNo(j), True)
			k = k + 1
		Next j
		
		For j = 1 To pCols.nColumns
			outCols(k) = pSchema.ColumnName(pCols.ColumnNo(j), True)
			k = k + 1
		Next j
		
		For j = 1 To sCols.nColumns
			outCols(k) = xlNormalizeColumnName(sSchema.sSheetName) & "." & sSchema.ColumnName(sCols.ColumnNo(j), True)
			k = k + 1
		Next j
		
		' write out a column name column
		outCols(k) = xlaTagColumnName()
		
		Call Writer.WriteRow(1, (outCols), nCols, False)
		
		' next sort the sheets
		If bUI Then Call modStatus.UpdateStatusPC(aaMsg(1875, "Sorting ", False) & pSchema.sSheetName & "...", -1, -1, "")
		
		WS2 = xlCreateTempSheet()
		' save the original sheet to a temporary sheet so we can convert the
		' key columns to an array and delete the temp sheet so that we have a clear
		' clipboard for a subsequent sort... if we leave both worksheets on the clipboard when
		' sorting, Excel will sometimes screw up and not sort the data correctly.
		'   The wrinkle here is that the keyranges may well span multiple columns and if
		'   the keys are not in consecutive columns then you can't grab the key data with
		'   a single Range, so I'll use two ranges.
		pRange = xlMakeRange(1, 1, (pSchema.endRow), pSchema.endCol)
		' The key range spans columns 1 to nKeys because SortToSheet places keys first.
		pKeyRange = xlMakeRange(1, 1, (pSchema.endRow), pKeys.nKeys)
		' sort and save the sorted data to a temporary sheet
		Call pSchema.SortToSheet((WS2), pKeys, pCols, False)
		' now save the data to an array
		pCells = WS2.Range(pRange).Value
		pKeys.cells = WS2.Range(pKeyRange).Value
		' since the keycols and the livecols are stored together, the hard copy stuff assumes that
		' the keycols are one, two, three, etc. and that the livecols are four, five, six, etc.
		' here we need to figure out where the live cols are because we're loading key values
		' differently than data which comes from the original worksheet. In both place, though,
		' the sorted live cols reside one, two three, etc.
		For j = 1 To pKeys.nKeys
			pKeys.ColumnNo(j) = j
		Next j
		
		For j = 1 To pCols.nColumns
			pCols.ColumnNo(j) = pKeys.nKeys + j
		Next j
		
		' rows (hopefully) will be more than 255 so we have to empty the clipboard
		Call WS2.Cells.Delete()
		
		' now sort s
		If bUI Then Call modStatus.UpdateStatusPC(aaMsg(1875, "Sorting ", False) & sSchema.sSheetName & "...", -1, -1, "")
		
		sRange = xlMakeRange(1, 1, (sSchema.endRow), sSchema.endCol)
		sKeyRange = xlMakeRange(1, 1, (sSchema.endRow), sKeys.nKeys)
		Call sSchema.SortToSheet((WS2), sKeys, sCols, False)
		sCells = WS2.Range(sRange).Value
		sKeys.cells = WS2.Range(sKeyRange).Value
		For j = 1 To sKeys.nKeys
			sKeys.ColumnNo(j) = j
		Next j
		
		For j = 1 To sCols.nColumns
			sCols.ColumnNo(j) = sKeys.nKeys + j
		Next j
		
		' ok, now unadorned column numbers in these tables point at the newly hard-copied
		' tables!
		
		' Bring back the OutputSheet
		Call OutputSheet.Activate()
		Call xlDeleteSheet((WS2))
		
		' now tell the sort objects that data has already been loaded into the hard copy
		pKeys.nRows = nrP
		sKeys.nRows = nrS
		Call pKeys.Load(rP)
		Call sKeys.Load(rS)
		
		pcCount = 0 ' reset counter used by UpdatePC
		
		pMissing = 0
		sMissing = 0
		
		JoinKey = New clsSortColumns
		
		' At this point we're matching on relaxed keys so that missing data doesn't
		' totally screw up the match logic.  Missing keys are flagged correctly,
		' as cols so everything still works.
		
		pKeys.bRelaxedCompare = True
		
		' because we're comparing numbers to text, I'm declaring the variant type
		' up here outside a couple of loops.  The problem is that if I don't
		' the compiler will force a variant clear and that adds 10000X to the running
		' time. The variant is actually AutoClassed because of the way access storage
		' is configured.
		
		Do Until ((pKeys.bEof) Or (sKeys.bEof))
			' get p key into a variant
			pVal = pKeys.KeyValues(1)
			' the p key name will be determined by the structure of the
			' vals read in from the s sheet
			' get s key into a variant
			sVal = sKeys.KeyValues(1)
			
			If bUI Then Call UpdatePC(False)
			
			' compare the two
			' the compare function relaxes typecasting
			' so that an empty key will force a -1 or
			' a +1 vs. always being a 0
			
			compare = pKeys.Compare(sKeys, False)
			
			' Only the first p row of a key group pairs with later s rows. Example: p rows 5 and 6
			' and s rows 8 and 9 all share key A. Output is (5,8) and (6,8) from the loop below,
			' then (5,9) from the s loop, which runs only when Sheet2MatchesSheet1 is set.
			If compare = 0 Then
				' candidate join keys match
				pLimit = rP

				' Next, mark all p records for the current s record
				Do While ((Not pKeys.bEof) And (pKeys.Compare(sKeys, False) = 0))
					If Options(Sheet1MatchesSheet2) Or Options(Sheet2MatchesSheet1) Then
						' since we're doing a match and p eq s, output this pairing
						' joined columns: output j columns from left table
						' output j columns from right table
						Call JoinRows(rP, rS, pKeys, pCols, sCols, outCols)
						Call Writer.WriteRow(rJ, (outCols), nCols, False)
						rJ = rJ + 1
					End If
					rP = rP + 1
					Call pKeys.Load(rP)

					If bUI Then Call UpdatePC(False)
				Loop

				' reset the s key list
				JoinKey.Clear()
				' The current s key is copied here because advancing rS reloads sKeys, so later s
				' rows must be compared against this copy.
				For k = 1 To sKeys.nKeys
					Call JoinKey.Add((sKeys.ColumnNo(k)), (sKeys(k)), (sKeys.KeyValues(k)), (sKeys.KeyNames(k)))
				Next k
				
				' now mark succeeding S records equal to current record
				rS = rS + 1
				Call sKeys.Load(rS)
				Do While ((Not sKeys.bEof) And (sKeys.Compare((JoinKey), False) = 0))
					If Options(Sheet2MatchesSheet1) Then
						Call JoinRows(pLimit, rS, sKeys, pCols, sCols, outCols)
						Call Writer.WriteRow(rJ, (outCols), nCols, False)
						rJ = rJ + 1
					End If
					rS = rS + 1
					Call sKeys.Load(rS)
					If bUI Then Call UpdatePC(False)
				Loop

			ElseIf compare > 0 Then

				' A positive compare means the p key sorts after the s key, so the current s row
				' has no p partner. This only holds because both sides were sorted on their keys
				' above.
				If Options(Sheet2DoesNotMatchSheet1) Then
					sMissing = sMissing + 1
					' no match in P for this s record
					Call JoinRows(-1, rS, sKeys, pCols, sCols, outCols)
					Call Writer.WriteRow(rJ, (outCols), nCols, False)
					rJ = rJ + 1
				End If
				rS = rS + 1
				Call sKeys.Load(rS)

			Else

				If Options(Sheet1DoesNotMatchSheet2) Then
					pMissing = pMissing + 1
					Call JoinRows(rP, -1, pKeys, pCols, sCols, outCols)
					Call Writer.WriteRow(rJ, (outCols), nCols, False)
					rJ = rJ + 1
				End If
				rP = rP + 1
				Call pKeys.Load(rP)
			End If

		Loop

		' Once the main loop ends, only the side that is not exhausted still has rows, and all of
		' them are unmatched. If both end together, neither branch writes anything.
		If sKeys.bEof Then

			' the second table is exhausted, so
			' p non-matches are unique to p

			Do While rP <= nrP

				' mark p record not on s
				If Options(Sheet1DoesNotMatchSheet2) Then
					pMissing = pMissing + 1
					Call JoinRows(rP, -1, pKeys, pCols, sCols, outCols)
					Call Writer.WriteRow(rJ, (outCols), nCols, False)
					rJ = rJ + 1
				End If
				rP = rP + 1
				Call pKeys.Load(rP)
				If bUI Then Call UpdatePC(False)
			Loop

		ElseIf pKeys.bEof Then

			' unique to s
			Do While rS <= nrS

				If Options(Sheet2DoesNotMatchSheet1) Then
					sMissing = sMissing + 1
					Call JoinRows(-1, rS, sKeys, pCols, sCols, outCols)
					Call Writer.WriteRow(rJ, (outCols), nCols, False)
					rJ = rJ + 1
				End If

				rS = rS + 1
				Call sKeys.Load(rS)
				If bUI Then Call UpdatePC(False)
			Loop
		End If

		' Setting rP to nrP makes the forced final update report rP of nrP.
		rP = nrP

		If bUI Then Call UpdatePC(True)

		Call Writer.Finish()
		Writer = Nothing

		pCells = Nothing

		pKeys.cells = Nothing

		sCells = Nothing

		sKeys.cells = Nothing

		Call modStatus.StatusDone()

		Merge = True
	End Function
	
	''' <summary>
	''' A row number of -1 means there is no row on that side, and its columns are written as
	''' blanks. outCols is an array, so writes here land in the caller's buffer.
	''' </summary>
	Private Sub JoinRows(ByVal rP As Integer, ByVal rS As Integer, ByVal pKeys As clsSortColumns, ByVal pCols As clsColumns, ByVal sCols As clsColumns, ByVal outCols As Object)
		' capture the current p row and s row and
		' output same to the next line in the joined sheet
		
		Dim j As Integer
		Dim k As Integer
		
		k = 1
		' outCols is reused for every row, so the tag column is cleared first. Otherwise an
		' earlier missing-side indicator would carry over. The indicator is set only when that
		' side has at least one output column.
		outCols(nCols) = ""
		For j = 1 To pKeys.nKeys
			' Key values come from whichever key object is passed: the p keys for matched and
			' p-only rows, and the s keys for s-only rows.
			outCols(k) = pKeys.KeyValues(j)
			k = k + 1
		Next j
		
		For j = 1 To pCols.nColumns
			If (rP = -1) Then
				outCols(k) = ""
				outCols(nCols) = xlaTagColumnIndicator()
			Else
				outCols(k) = pCells(rP, pCols.ColumnNo(j))
			End If
			k = k + 1
		Next j
		
		For j = 1 To sCols.nColumns
			If (rS = -1) Then
				outCols(k) = ""
				outCols(nCols) = xlaTagColumnIndicator()
			Else
				outCols(k) = sCells(rS, sCols.ColumnNo(j))
			End If
			k = k + 1
		Next j
		
	End Sub
	
	''' <summary>
	''' Use the constants 1 to 4 defined above. Index 0 is unused, and indexes outside 0 to 4 throw
	''' IndexOutOfRangeException.
	''' </summary>
	Public Sub SetOption(ByVal i As Integer, ByVal bFlg As Boolean)
		Options(i) = bFlg
	End Sub
	
	Private Sub UpdatePC(Optional ByVal bIgnoreFreq As Boolean = False)
		
		pcCount = pcCount + 1
		' Reports every xlaStatusFrequency(0)-th call, unless bIgnoreFreq forces it. A frequency
		' of zero throws DivideByZeroException.
		If (bIgnoreFreq Or (pcCount Mod xlaStatusFrequency(0) = 0)) Then
			Call modStatus.UpdateStatusPC(aaMsg(2661, "Merging...", False), rP, nrP, "")
		End If
		
	End Sub
End Class
