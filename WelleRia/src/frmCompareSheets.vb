' Builds a dialog that compares two Excel worksheets. The user picks a primary and a secondary
' sheet, chooses group columns, and chooses total columns for each sheet. Initialize fills the
' controls from wksSchema (Sheet1) and wksSchemaS (Sheet2) and must run before the form is used.
' cmdDone_Click runs one clsSummarize pass per sheet with the same group keys, merges the results
' into one array, rearranges its columns and writes it to an output sheet with drill-down
' hyperlinks. EmitScript then records a macro, and Initialize parses that macro's form-load
' parameter on replay.
Option Strict Off
Option Explicit On

Imports Excel = Microsoft.Office.Interop.Excel
Public Class frmCompareSheets
	Private Const SettingsType As String = "Compare"
	
	''' <summary>
	''' Stays True while Initialize fills the lists, so lstTotalsSheet2_ItemCheck ignores checks
	''' raised during loading; it is cleared only after every list and combo is set.
	''' </summary>
	Private Initializing As Boolean = True
	Private Sheets As clsWorksheetSchema
	Private nSheets As Integer
	Private SheetsLstIndex(256) As Integer
	Private KeyOrders(6) As Object
	
	Private nRequiredFields As Integer
	''' <summary>
	''' 1-based names of checked Sheet1 totals handed to the script emitter; sized to xlaMaxCols()
	''' in Initialize, and nRequiredFields counts the used slots.
	''' </summary>
	Private RequiredFields() As String
	
	''' <summary>
	''' Sheet1 summarizer; its Keys are the group columns both passes share, and after Merge its
	''' SummedCells holds the combined result.
	''' </summary>
	Private Summarizer As clsSummarize = New clsSummarize
	
	''' <summary>
	''' Returns False when form setup, either schema or the sheet prompt fails or is cancelled. On
	''' macro replay, gMacroFormParameters holds "workbook path|sheet name"; that sheet is activated
	''' and becomes Sheet2 without prompting, and any error on the way falls back to the prompt.
	''' </summary>
	Public Function Initialize() As Boolean
		Dim formParams() As String
		Dim book As Excel.Workbook
		Dim shCol As Integer
		
		If Not adFormInitialize(Me, True) Then Return False
		ReDim RequiredFields(xlaMaxCols())
		Summarizer.Keys = New clsSortColumns
		Summarizer.Totals = New clsColumns
		If Not wksSchema.Init("", "", False, False, True) Then Return False
		
		' Errors no longer throw from here, so each step that matters tests Err.Number instead,
		' and Err.Clear runs before the first workbook lookup.
		On Error Resume Next
		
		book = Nothing
		If gMacroFormParameters <> "" Then
			formParams = ParseString(gMacroFormParameters, "|", 2)
			Err.Clear()
			
			' A workbook that is already open is taken from the Workbooks collection by file name
			' instead of being opened again.
			If xlIsWorkbookOpen(FileNameOf(formParams(1)), PathOf(formParams(1))) Then
				book = ExcelApp.Workbooks(FileNameOf(formParams(1)))
			Else
				book = ExcelApp.Workbooks.Open(formParams(1))
				If Err.Number <> 0 Then GoTo SelectSheetToInitiallyShow
			End If
			
			If Err.Number = 0 Then
				book.Worksheets(formParams(2)).Activate()
				If Err.Number = 0 Then GoTo SelectSecondSheetToCompare
			End If
		End If
		
' The sheet picked here becomes Sheet2. If wksSchemaS cannot be built from it, control jumps back
' here, so the prompt repeats until a usable sheet is chosen or the user cancels.
SelectSheetToInitiallyShow: 
		If Not xlSelectWorksheet(aaMsg(1969, "Select A Sheet To Compare With ", False) & wksSchema.sSheetName, wksSchema, "", False, True, False, True, "", "") Then
			gModalFormDone = True
			Return False
		End If
		
SelectSecondSheetToCompare: 
		If Not wksSchemaS.Init("", "", False, False, True) Then GoTo SelectSheetToInitiallyShow
		
		lblPSheet.Text = aaMsg(1970, "Sheet1: ", False) & wksSchema.sSheetName
		lblSSheet.Text = aaMsg(1971, "Sheet2: ", False) & wksSchemaS.sSheetName
		
		Initializing = True
		
		' Index 0 of each group combo is "None", so combo index k is Sheet1 column k. All three
		' combos list Sheet1 columns because keys are later matched in Sheet2 by name.
		cmbPSortCol.Items.Add(aaMsg(1771, "None", False))
		cmbSSortCol.Items.Add(aaMsg(1771, "None", False))
		cmbTSortCol.Items.Add(aaMsg(1771, "None", False))
		
		For shCol = 1 To wksSchema.nDataCols()
			cmbPSortCol.Items.Add(wksSchema.ColumnName(shCol, False))
			cmbSSortCol.Items.Add(wksSchema.ColumnName(shCol, False))
			cmbTSortCol.Items.Add(wksSchema.ColumnName(shCol, False))
			If wksSchema.iColTypes(shCol) = 2 Then
				lstTotalsSheet1.Items.Add(wksSchema.ColumnName(shCol, False))
			End If
		Next 
		
		For shCol = 1 To wksSchemaS.nDataCols()
			If wksSchemaS.iColTypes(shCol) = 2 Then
				lstTotalsSheet2.Items.Add(wksSchemaS.ColumnName(shCol, False))
			End If
		Next 
		
		cmbPSortCol.SelectedIndex = 0
		cmbSSortCol.SelectedIndex = 0
		cmbTSortCol.SelectedIndex = 0
		
		' Get the most recently used column/order, and show these on the form
		cmbPSortCol.SelectedIndex = GetMostRecentComboboxIndex(Me, cmbPSortCol)
		' A lower group level is restored only when the level above is not "None", so a saved
		' second or third group never shows without a first.
		If cmbPSortCol.SelectedIndex > 0 Then
			cmbSSortCol.SelectedIndex = GetMostRecentComboboxIndex(Me, cmbSSortCol)
			If cmbSSortCol.SelectedIndex > 0 Then
				cmbTSortCol.SelectedIndex = GetMostRecentComboboxIndex(Me, cmbTSortCol)
			End If
		End If
		
		Initializing = False
		
		Return True
	End Function
	
	Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		adFormDispose(Me, True)
	End Sub
	
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub
	
	''' <summary>
	''' Validates the choices, summarizes both sheets by the same groups and writes the comparison;
	''' each validation failure, or a blank output-sheet choice, returns with nothing written and
	''' the form still usable.
	''' </summary>
	Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
		Dim shCol As Integer
		Dim shRow As Integer
		Dim j As Integer
		Dim i As Integer
		Dim nPrior As Integer
		Dim nSheetsUsed As Integer
		Dim nFieldsSelected As Integer
		Dim ThisRange As String
		Dim SumSchema As clsWorksheetSchema
		
		Dim lNewSheetCreated As Boolean
		Dim sSheet1Name As String
		Dim sMsg As String
		Dim xlSheet1 As Excel.Worksheet
		Dim xlOutSheet As Excel.Worksheet
		Dim xlTempSheet As Excel.Worksheet
		Dim recSheet1StartCol As Integer
		Dim recSheet2StartCol As Integer
		Dim col As Integer
		Dim LinkKeys As clsSortColumns
		Dim schema2 As clsWorksheetSchema
		Dim Summarizer2 As clsSummarize

		If Not wksSchema.IsSheetOpen() Then
			jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
			Exit Sub
		End If
		' Fills Summarizer.Keys from the form; the total-column checks below compare against these
		' keys.
		If Not CheckAndSetGroupFields(Me, Summarizer.Keys, wksSchema, False, False) Then Exit Sub

		For shCol = 1 To lstTotalsSheet1.Items.Count
			If lstTotalsSheet1.GetItemChecked(shCol - 1) Then
				For j = 1 To Summarizer.Keys.nKeys
					If wksSchema.ColumnName(Summarizer.Keys.ColumnNo(j), False) = lstTotalsSheet1.Items(shCol - 1).ToString Then
						lstTotalsSheet1.SelectedIndex = shCol - 1
						jwMsgBox(aaMsg(1972, "Warning: You may not total on ", False) & lstTotalsSheet1.Items(shCol - 1).ToString & aaMsg(1973, " because it is a group column", False), True)
						Exit Sub
					End If
				Next 
			End If
		Next 
		
		If Not wksSchemaS.IsSheetOpen() Then
			jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
			Exit Sub
		End If
		For shCol = 1 To lstTotalsSheet2.Items.Count
			If lstTotalsSheet2.GetItemChecked(shCol - 1) Then
				For j = 1 To Summarizer.Keys.nKeys
					' Sheet2 totals are checked against Sheet1 group names, because those same
					' names are looked up in Sheet2 below.
					If wksSchema.ColumnName(Summarizer.Keys.ColumnNo(j), False) = lstTotalsSheet2.Items(shCol - 1).ToString Then
						lstTotalsSheet2.SelectedIndex = shCol - 1
						jwMsgBox(aaMsg(1972, "Warning: You may not total on ", False) & lstTotalsSheet2.Items(shCol - 1).ToString & aaMsg(1974, " because it is a key column", False), True)
						Exit Sub
					End If
				Next 
			End If
		Next 
		
		Summarizer2 = New clsSummarize
		Summarizer2.Keys = New clsSortColumns
		Summarizer2.Totals = New clsColumns
		
		schema2 = wksSchemaS
		
		Summarizer2.Keys.Clear()
		For j = 1 To Summarizer.Keys.nKeys
			' Each Sheet1 key is re-addressed in Sheet2 by column name, keeping its sort setting;
			' a name Sheet2 lacks shows as column number 0 in the checks that follow.
			Summarizer2.Keys.AddEx(schema2.ColumnNumber(wksSchema.ColumnName(Summarizer.Keys.ColumnNo(j), False), True), Summarizer.Keys(j), "", "")
		Next 
		Summarizer2.Schema = schema2
		
		' At the first unmatched key, the user may choose Sheet2's group columns; the second loop
		' rejects the result if any key is still 0.
		For shRow = 1 To Summarizer2.Keys.nKeys
			If Summarizer2.Keys.ColumnNo(shRow) = 0 Then
				jwMsgBox(aaMsg(2217, "Sheet ", False) & wksSchemaS.sSheetName & aaMsg(1976, " does not contain all of the group columns you specified for ", False) & wksSchema.sSheetName & vbLf & vbLf & aaMsg(2868, "Please select the group fields to use from the secondary worksheet", False), True)
				If SelectGroupColumnsEX(wksSchemaS, Summarizer2.Keys) Then
					Exit For 
				Else
					Exit Sub
				End If
			End If
		Next 
		
		For shRow = 1 To Summarizer2.Keys.nKeys
			If Summarizer2.Keys.ColumnNo(shRow) = 0 Then
				jwMsgBox(aaMsg(2217, "Sheet ", False) & wksSchemaS.sSheetName & aaMsg(1976, " does not contain all of the group columns you specified for ", False) & wksSchema.sSheetName, True)
				Exit Sub
			End If
		Next 
		
		nSheetsUsed = 0
		nFieldsSelected = 0
		nSheetsUsed = nSheetsUsed + 1
		nFieldsSelected = wksSchema.ColumnsSelectedCount()
		nFieldsSelected = nFieldsSelected + wksSchemaS.ColumnsSelectedCount()
		
		lNewSheetCreated = False
		' When the append box is checked, the summary is built on a temporary sheet and copied to
		' the chosen sheet at the end.
		If chkAppendOutputToSheet.Checked Then
			lNewSheetCreated = True
		End If
		
		' The form is hidden and screen updating is paused while output is written; if no sheet
		' name comes back, both are restored.
		Hide()
		xlScreenRefresh(False, False, False)
		sSheet1Name = wksSchema.SelectSheet(aaMsg(1977, "Sheet Comparison For", False), lNewSheetCreated, "", False)
		If sSheet1Name = "" Then
			Show()
			xlScreenRefresh(True, False, False)
			Me.Select()
			Exit Sub
		End If
		xlAddinStatus = 2
		Call xlActivateSelectedSheet("", "")
		
		xlSheet1 = Nothing
		xlOutSheet = Nothing
		' When appending, the chosen sheet is kept in xlSheet1 for the final CopySheet.
		If lNewSheetCreated Then
			xlSheet1 = ExcelApp.ActiveSheet
			xlOutSheet = xlCreateTempSheet()
		Else
			xlOutSheet = ExcelApp.ActiveSheet
		End If
		sMsg = ""
		
		Dim vPriorCount(16) As Object
		
		Summarizer.OutputSheet = xlOutSheet
		Summarizer.Schema = wksSchema
		
		Summarizer.Totals.AddColumnsFromListBox(CheckedListBoxToArray(lstTotalsSheet1), wksSchema)
		
		nPrior = 1
		' Running column widths: each pass adds its keys or totals plus one. With 2 keys, 3 Sheet1
		' totals and 2 Sheet2 totals, the entries are 6, then 9.
		vPriorCount(nPrior) = Summarizer.Keys.nKeys + Summarizer.Totals.nTotals + 1
		Call StatusInit(False)
		Summarizer.Summarize(True, False, False)
		' Taken right after the first pass: the key count and the Sheet1 total count, used below
		' to locate columns in the merged array.
		recSheet1StartCol = Summarizer.Keys.nKeys
		recSheet2StartCol = Summarizer.Totals.nTotals
		
		' Sheet2 is summarized onto a cleared temp sheet so it does not overwrite Sheet1's output.
		xlTempSheet = xlCreateTempSheet()
		ExcelApp.DisplayAlerts = False
		xlTempSheet.Cells.Delete()
		ExcelApp.DisplayAlerts = True
		
		Summarizer2.OutputSheet = xlTempSheet
		
		' Sheet2 totals come from the schema's column flags, which lstTotalsSheet2_ItemCheck keeps
		' in step, not from the list box itself.
		Summarizer2.Totals.AddSelectedColumns(schema2)
		col = Summarizer2.Totals.nTotals
		
		nPrior = nPrior + 1
		vPriorCount(nPrior) = vPriorCount(nPrior - 1) + Summarizer2.Totals.nTotals + 1
		
		If Summarizer2.Summarize(True, False, False) Then
			' Merge folds Sheet2's summary into Summarizer.SummedCells, after which Sheet2's own
			' array is released.
			If Summarizer.Merge(Summarizer2) Then
				Summarizer2.SummedCells = Nothing
			End If
		End If
		UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), -1, -1, "")
		Summarizer.OutputSheet.Activate()
		Call xlDeleteSheet(xlTempSheet)
		' Moves the column just past the Sheet1 keys and totals to sit right after the keys, then
		' moves the column one past the Sheet2 totals into the next slot, then inserts a
		' difference column. With 2 keys, 3 Sheet1 totals and 2 Sheet2 totals: column 6 goes to 3,
		' column 9 goes to 4, and the difference lands at 5.
		Call Summarizer.MoveColumnInSummedCells(recSheet1StartCol + recSheet2StartCol + 1, recSheet1StartCol + 1)
		Call Summarizer.MoveColumnInSummedCells(recSheet1StartCol + recSheet2StartCol + 1 + col + 1, recSheet1StartCol + 2)
		Summarizer.InsertDifferenceColumnInSummedCells(recSheet1StartCol + 3)
		' Spans every summed row and keys plus totals plus two columns; the range is cleared, then
		' filled from the array in one assignment.
		ThisRange = xlMakeRange(1, 1, Summarizer.nSummedRows, Summarizer.Keys.nKeys + Summarizer.Totals.nTotals + 1 + 1)
		ExcelApp.DisplayAlerts = False
		Summarizer.OutputSheet.Range(ThisRange).Delete()
		ExcelApp.DisplayAlerts = True
		Summarizer.OutputSheet.Range(ThisRange).Value = Summarizer.SummedCells
		LinkKeys = New clsSortColumns
		UpdateStatusPC(aaMsg(2982, "Generating Hyperlinks", False), -1, -1, "")
		' Row 1 is skipped. In each later row, the key values become LinkKeys, and the values in
		' columns nKeys+1 and nKeys+2 get links. Cancelling at a status update stops adding links,
		' but the sheet is still formatted.
		For j = 2 To Summarizer.nSummedRows
			LinkKeys.Clear()
			For i = 1 To Summarizer.Keys.nKeys
				LinkKeys.Add(Summarizer.Keys.ColumnNo(i), Summarizer.Keys(i), Summarizer.SummedCells(j, i), Summarizer.Keys.KeyNames(i))
			Next 
			Call SetCountHyperlinks(j, Summarizer.SummedCells(j, Summarizer.Keys.nKeys + 1), Summarizer.SummedCells(j, Summarizer.Keys.nKeys + 2), LinkKeys)
			If (j Mod xlaStatusFrequency(Summarizer.nSummedRows)) = 0 Then
				Call UpdateStatusPC(aaMsg(2982, "Generating Hyperlinks", False), j, Summarizer.nSummedRows, "")
				If bStatusCancel() Then Exit For
			End If
		Next 
		Summarizer.SummedCells = Nothing
		' Rebuilt from the Sheet1 list before the "Sheet1 Totals" header line reads it.
		Summarizer.Totals.Clear()
		Summarizer.Totals.AddColumnsFromListBox(CheckedListBoxToArray(lstTotalsSheet1), wksSchema)
		Summarizer.OutputSheet.Activate()
		
		sMsg = THISAPP & aaMsg(1979, " Compare Sheets", False) & vbLf
		sMsg = sMsg & lblPSheet.Text & vbLf
		sMsg = sMsg & lblSSheet.Text & vbLf
		sMsg = sMsg & aaMsg(1795, "Group By ", False) & Summarizer.Keys.FieldList(",", wksSchema, True) & vbLf
		sMsg = sMsg & aaMsg(1980, "Sheet1 Totals ", False) & Summarizer.Totals.FieldList(",", wksSchema) & vbLf
		sMsg = sMsg & aaMsg(1981, "Sheet2 Totals ", False) & Summarizer2.Totals.FieldList(",", wksSchemaS) & vbLf
		SumSchema = New clsWorksheetSchema
		If SumSchema.Init("", "", True, True, True) Then
			sMsg = sMsg & aaMsg(1796, "# Rows: ", False) & SumSchema.nRows & vbLf
			sMsg = sMsg & "//"
			SumSchema.FormatSheet(1, 1, True, sMsg, True, True, True, True, False)
			' With nPrior at 2, this tags rows holding 0 in columns nKeys+1 and nKeys+2, the two
			' columns moved beside the keys.
			For i = 1 To nPrior
				SumSchema.TagRowsByColumnValue(recSheet1StartCol + i, "=", 0)
			Next 
			SumSchema.ConditionalFormat(False)
			If lNewSheetCreated Then SumSchema.CopySheet(xlSheet1, True, True, True, True, False)
		End If
		' Combo choices are saved only after a completed run, for Initialize to restore.
		SaveMostRecentComboboxIndex(Me, cmbPSortCol)
		SaveMostRecentComboboxIndex(Me, cmbSSortCol)
		SaveMostRecentComboboxIndex(Me, cmbTSortCol)
		Call EmitScript()
		Call oResources.SetCurrentSheet("")
		
		xlAddinStatus = 3
		
		Me.DialogResult = DialogResult.OK
		Me.Close()
	End Sub
	
	Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
		ShowSettingsMenu(Me, SettingsType)
	End Sub
	
	Public Sub EmitSettings(ByVal fil As String)
		ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
	End Sub
	
	''' <summary>
	''' Records the run as a macro: checked Sheet1 totals and group keys as required fields, then a
	''' form load whose parameter joins Sheet2's workbook full name and sheet name with "|", the
	''' same shape Initialize parses. Control states and a Done click follow, and gMacroRecord is
	''' True only while these are emitted.
	''' </summary>
	Private Sub EmitScript()
		Dim ctlList As String
		Dim i As Integer
		
		gMacroRecord = True
		
		Call ScriptEmitInit(SettingsType, False)
		
		For i = 0 To lstTotalsSheet1.Items.Count - 1
			If lstTotalsSheet1.GetItemChecked(i) Then
				nRequiredFields = nRequiredFields + 1
				RequiredFields(nRequiredFields) = lstTotalsSheet1.Items(i).ToString
			End If
		Next 
		
		Call ScriptEmitRequiredFieldsEX(nRequiredFields, RequiredFields, Summarizer.Keys.nKeys, Summarizer.Keys.vArray(), Summarizer.Schema, False)
		
		Call ScriptEmitFormLoad(SettingsType, wksSchemaS.Sheet.Parent.FullName & "|" & wksSchemaS.sSheetName)
		ctlList = "lstSTotals,lstSheets"
		Call ScriptEmitFormControls(Me, ctlList, False)
		Call ScriptEmitButtonClick("Done")
		gMacroRecord = False
		Call ScriptEmitFinit("", False)
	End Sub
	
	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		Call DisplayHelpTopic("")
	End Sub
	
	Private Sub cmdPCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPCheckAll.Click
		Dim i As Integer
		
		For i = 1 To (lstTotalsSheet1.Items.Count)
			lstTotalsSheet1.SetItemChecked(i - 1, True)
		Next 
		lstTotalsSheet1.SelectedIndex = 0
	End Sub
			
	Private Sub cmdPCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPCheckNone.Click
		Dim i As Integer
		
		For i = 1 To (lstTotalsSheet1.Items.Count)
			lstTotalsSheet1.SetItemChecked(i - 1, False)
		Next 
		lstTotalsSheet1.SelectedIndex = 0
	End Sub
	
	Private Sub cmdSCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSCheckAll.Click
		Dim i As Integer
		
		' SetItemChecked raises ItemCheck, so Check All and Check None on this list also update
		' Sheet2's column flags.
		For i = 1 To (lstTotalsSheet2.Items.Count)
			lstTotalsSheet2.SetItemChecked(i - 1, True)
		Next 
		lstTotalsSheet2.SelectedIndex = 0
	End Sub
	
	Private Sub cmdSCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSCheckNone.Click
		Dim i As Integer
		
		For i = 1 To (lstTotalsSheet2.Items.Count)
			lstTotalsSheet2.SetItemChecked(i - 1, False)
		Next 
		lstTotalsSheet2.SelectedIndex = 0
	End Sub
	
	''' <summary>
	''' Puts links in row r, in column nKeys+1 for Sheet1 and nKeys+2 for Sheet2. Each link's text
	''' is the cell value, a colon, and a description naming the workbook, the sheet and this row's
	''' key values.
	''' </summary>
	Private Sub SetCountHyperlinks(ByVal r As Integer, ByVal cc1Value As String, ByVal cc2Value As String, ByVal Keys As clsSortColumns)
		Dim oneItem As String
		
		oneItem = "WelleRia Drill Down: CompareByGroup from [" & wksSchema.Sheet.Parent.FullName & "]'" & wksSchema.Sheet.Name & "' (" & Keys.KeyFieldValueList(",") & ")"
		Call xlDrillDownCreateHyperLink(xlGetSheet("", ""), r, Summarizer.Keys.nKeys + 1, cc1Value & ":" & oneItem)
		oneItem = "WelleRia Drill Down: CompareByGroup from [" & wksSchemaS.Sheet.Parent.FullName & "]'" & wksSchemaS.Sheet.Name & "' (" & Keys.KeyFieldValueList(",") & ")"
		Call xlDrillDownCreateHyperLink(xlGetSheet("", ""), r, Summarizer.Keys.nKeys + 2, cc2Value & ":" & oneItem)
	End Sub
	
	''' <summary>
	''' ItemCheck fires before the state changes, so e.NewValue gives the new selection; the item
	''' name is mapped back to its Sheet2 column number.
	''' </summary>
	Private Sub lstTotalsSheet2_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstTotalsSheet2.ItemCheck
		Dim shCol As Integer
		
		If Initializing Then Exit Sub
		shCol = wksSchemaS.ColumnNumber(lstTotalsSheet2.Items(e.Index).ToString, True)
		wksSchemaS.bColSelected(shCol) = (e.NewValue = CheckState.Checked)
	End Sub
End Class
