' Lists the worksheet's numeric columns, lets the user pick columns and options, and on Done
' computes statistics for each checked column with clsStats, writing one row per column through
' clsExcelWriter. Output goes to the active sheet, or to a temp sheet that is then copied onto the
' previously active sheet. As an option, rows beyond n population standard deviations can be
' tagged in the source sheet, or a z-score column can be added there. Initialize must succeed
' first, because it prepares wksSchema and RequiredFields, which cmdDone_Click, TagOutliers and
' EmitScript read. Options are saved under SettingsType and replayed through script emission.
Option Explicit On
Option Infer Off


Public Class frmStats

	Private Const SettingsType As String = "Stats"
	''' <summary>
	''' Output worksheet set in cmdDone_Click; TagOutliers switches back to it after working on the
	''' source sheet.
	''' </summary>
	Private Sheet As Microsoft.Office.Interop.Excel.Worksheet
	Private nRequiredFields As Integer
	''' <summary>
	''' Filled from index 1 by EmitScript with checked column names; nRequiredFields is its count.
	''' </summary>
	Private RequiredFields As Object
	''' <summary>
	''' Set from the checkboxes in cmdDone_Click and read by TagOutliers to choose which outlier
	''' outputs to build.
	''' </summary>
	Private bTagOutliers, bAddOutliers As Boolean
	Private Initializing As Boolean = True

	''' <summary>
	''' Returns False on any failed step, so the caller should not show the form.
	''' </summary>
	Public Function Initialize() As Boolean

		If Not modForms.adFormInitialize(Me, True) Then Return False

		' Select the current worksheet:
		If Not wksSchema.Init("", "", False, False, True) Then Return False

		If Not ServiceLevelCheck(gServiceLevelFull) Then Return False

		' Sized 0 to xlaMaxCols(); slot 0 is never written because EmitScript increments the count
		' before storing.
		ReDim RequiredFields(xlaMaxCols())

		' Identify the numeric columns and add them to the column list:
		lstColumns.Items.Clear()
		For i As Integer = 1 To wksSchema.nDataCols()
			' Type code 2 is taken as numeric here, so only those columns become candidates.
			If wksSchema.iColTypes(i) = 2 Then
				lstColumns.Items.Add(wksSchema.ColumnName(i, False))
			End If
		Next

		' Nothing can be analyzed without a numeric column, so the form refuses to open.
		If lstColumns.Items.Count = 0 Then
			jwMsgBox(aaMsg(2367, "There are no numeric columns in the current worksheet.", False), True)
			Return False
		End If

		' Initialize the form fields from the saved settings:
		chkColumnwise.Checked = xlaGetSettingChecked(SettingsType, "bColumnwise", True)
		' The second argument is the default used when no setting has been saved yet.
		chkOutliers.Checked = xlaGetSettingChecked(SettingsType, "bOutliers", False)
		chkAddOutliers.Checked = xlaGetSettingChecked(SettingsType, "bAddOutliers", False)
		txtOutliers.Text = xlaGetSetting(SettingsType, "Outliers", "", False)

		Initializing = False

		Return True

	End Function

	Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		adFormDispose(Me, True)
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click 
		Me.Close()
	End Sub

	Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click 

		If Not wksSchema.IsSheetOpen() Then
			jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
			Return
		End If

		bTagOutliers = False
		bAddOutliers = False
		Dim Outliers As Integer = 0
		If chkOutliers.Checked Then
			' On Error Resume Next
			Outliers = CInt(jwVal(txtOutliers.Text))
			If Outliers <= 0 Then
				Beep()
				Return
			End If
			bTagOutliers = True
			' On Error GoTo 0
		End If
		If chkAddOutliers.Checked Then bAddOutliers = True

		' Validation runs before settings are saved, so rejected input is never stored.
		If lstColumns.CheckedItems.Count = 0 Then
			jwMsgBox(aaMsg(2368, "You have not selected any columns to analyze.", False), True)
			Return
		End If

		' Save the form fields to the registry:
		xlaSaveSetting(SettingsType, "Outliers", txtOutliers.Text)
		xlaSaveSettingChecked(SettingsType, "bOutliers", chkOutliers.Checked)
		xlaSaveSettingChecked(SettingsType, "bAddOutliers", chkAddOutliers.Checked)
		xlaSaveSettingChecked(SettingsType, "bColumnwise", chkColumnwise.Checked)

		Dim bAppend As Boolean = False 
		If chkAppendOutputToSheet.Checked Then bAppend = True


		' The form is hidden while SelectSheet runs; an empty title means the choice was
		' cancelled, so the form is restored and nothing is written.
		Me.Hide()
		xlScreenRefresh(False, False, False)

		Dim sPageTitle As String
		sPageTitle = wksSchema.SelectSheet(aaMsg(2369, "Stats For", False), bAppend, "", False)
		If sPageTitle = "" Then 
			Me.Show()
			xlScreenRefresh(True, False, False)
			Me.Select()
			Return
		End If

		xlAddinStatus = 2
		xlActivateSelectedSheet("", "")

		' Save the active worksheet and add a temp worksheet for the stats output:
		Dim wshActive As Microsoft.Office.Interop.Excel.Worksheet = Nothing
		' In append mode the stats are built on a temp sheet and copied onto the remembered sheet
		' near the end.
		If bAppend Then
			wshActive = AddinModule.ExcelApp.ActiveSheet
			Sheet = xlCreateTempSheet()
		Else
			Sheet = AddinModule.ExcelApp.ActiveSheet
		End If

		' Start a clsStats and a clsExcelWriter to do the work:
		Dim wschema As clsWorksheetSchema
		Dim PercentComplete As Integer = 0
		StatusInit(False)
		UpdateStatus(aaMsg(1876, "Analyzing ", False) & wksSchema.sSheetName, "", PercentComplete)
		Dim Stat As New clsStats
		Dim Writer As New clsExcelWriter
		Dim ColumnsDone As Integer = 0

		' Initialize and write the output statistic names:
		Writer.wksInit(1, Sheet, 32)
		Writer.wksWriteCell(1, aaMsg(2370, "ColumnName", False), False)
		Dim SelectedIndexes As Object = Stat.RestoreSelectedValues("")
		Dim ColumnHeaders As Object = Stat.GetSelectedNames(SelectedIndexes)
		For x As Integer = 1 To ColumnHeaders(0)
			Writer.wksWriteCell(x + 1, ColumnHeaders(x), False)
		Next
		Writer.wksNextRow()

		' Process each selected column in the listbox:
		For item As Integer = 0 To lstColumns.Items.Count - 1
			If lstColumns.GetItemChecked(item) Then
				ColumnsDone += 1
				' The percentage uses the checked count as the denominator, so it reaches 100 on
				' the last checked column.
				PercentComplete = PercentCompleteValue(ColumnsDone, lstColumns.CheckedItems.Count)
				UpdateStatus("", lstColumns.Items(item).ToString, PercentComplete)

				' Clear runs before each column so values from the previous column do not carry
				' over.
				Stat.Clear()
				Stat.ColumnStats(wksSchema.ColumnNumber(lstColumns.Items(item).ToString, True), wksSchema)
				' Outlier work uses the mean and population standard deviation just computed for
				' this column.
				If bTagOutliers Or bAddOutliers Then TagOutliers(lstColumns.Items(item).ToString, Stat.Avg, Stat.StdP, Outliers)


				' Output the column name in its standard form:
				Writer.wksWriteCell(1, wksSchema.ColumnName(Stat.Col, True), False)

				' Write the statistic's values:
				Dim ColumnData As Object = Stat.GetSelectedValues(SelectedIndexes)
				' The same SelectedIndexes are used as for the headers, so each value lands under
				' its statistic name.
				For x As Integer = 1 To ColumnData(0)
					Writer.wksWriteCell(x + 1, ColumnData(x), False)
				Next
				Writer.wksNextRow()
			End If ' If item checked
		Next item  ' Next item in lstColumns
		Writer.wksFlush()
		Writer.wksFinit()

		' Transpose the output if selected:
		If chkColumnwise.Checked Then 
			Sheet.UsedRange.Select()
			xlTransposeCells("A1:A1", False)
			Sheet.Range("A1:A1").Select()
		End If

		' Identify the source of the data on the output sheet:
		Dim sHeaderText As String = THISAPP & aaMsg(2390, " Stats", False) & vbLf
		sHeaderText &= aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf

		' A new schema object, not wksSchema, supplies the row count for the header and later
		' performs the copy.
		wschema = New clsWorksheetSchema
		If wschema.Init("", "", False, True, True) Then
			sHeaderText &= aaMsg(1796, "# Rows: ", False) & wschema.nRows & vbLf
			sHeaderText &= "//"
			wschema.FormatSheet(1, 1, True, sHeaderText, True, True, True, True, False)
		End If

		UpdateStatus("", "Finished", PercentComplete)

		' Format the data:
		Sheet.UsedRange.NumberFormat = xlLocaleFormat("#,##0.00")

		' Copies the temp output onto the sheet that was active before the temp sheet was created.
		If bAppend Then wschema.CopySheet(wshActive, True, True, True, True, False)

		' Records this run as a script after the output is complete.
		EmitScript()
		oResources.SetCurrentSheet("")
		xlAddinStatus = 3
		Me.Close()

	End Sub

	''' <summary>
	''' Works on the source sheet, starting at row 2 below the header. A row is tagged when |Avg -
	''' value| &gt; n * StdP. With Avg 100, StdP 10 and n 2, 125 is tagged (25 &gt; 20) but 115 is
	''' not. The z-score column gets (value - Avg) / StdP, so 125 gives 2.5. Values are read into
	''' arrays, changed in memory, and written back in one call each.
	''' </summary>
	Private Sub TagOutliers(ByVal colName As String, _
					ByVal Avg As Double, ByVal StdP As Double, ByVal n As Integer) 

		' On Error Resume Next
		wksSchema.Activate()
		' On Error GoTo 0
		Dim col As Integer, ValuesIndexer As Object
		Dim i As Integer

		col = wksSchema.ColumnNumber(colName, True)
		Dim sNote As String
		Dim colOut As Integer = 0, ColOutValues As Object = Nothing
		If bAddOutliers Then 
			sNote = THISAPP & " " & aaMsg(2768, "Outlier", False) & " " _
					& aaMsg(2769, "for", False) & " " & colName & vbLf
			sNote &= aaMsg(2770, "Mean: ", False) & Format(Avg, xlLocaleFormat("#,##0.00")) & vbLf
			sNote &= aaMsg(2771, "Standard Deviation: ", False) & Format(StdP, xlLocaleFormat("#,##0.00")) & vbLf
			sNote &= aaMsg(2772, "Formula: (AmountColumn - Mean) / StandardDeviation", False) & vbLf
			sNote &= "//"
			' Creates colName_Outlier next to the source column, with a note giving the mean,
			' standard deviation and formula used.
			colOut = wksSchema.CreateColumn(colName & "_" & aaMsg(2768, "Outlier", False), _
				col, sNote, Nothing, "")
			ColOutValues = wksSchema.ColumnValues(colOut, 0, 0)
		End If
		Dim TagValues As Object = Nothing
		If bTagOutliers Then TagValues = wksSchema.TagValues()

		ValuesIndexer = wksSchema.ColumnValues(col, 0, 0)
		' On Error Resume Next
		For i = 2 To wksSchema.nRows
			If bTagOutliers Then
				If Math.Abs(Avg - ValuesIndexer(i, 1)) > (n * StdP) Then TagValues(i, 1) = xlaTagColumnIndicator()
			End If
			If bAddOutliers Then
				' On Error Resume Next
				ColOutValues(i, 1) = (ValuesIndexer(i, 1) - Avg) / StdP
			End If
		Next i

		If bAddOutliers Then
			wksSchema.SetColumnValues(colOut, ColOutValues, 0, 0)
			wksSchema.SetColumnFormat(colOut, xlLocaleFormat("#,##0.00"), 0, 0)
		End If

		If bTagOutliers Then
			' Tags are written back, then conditional formatting is applied so tagged rows can be
			' seen.
			wksSchema.SetTagValues(TagValues)
			wksSchema.ConditionalFormat(False)
		End If

		' wksSchema.Activate switched to the source sheet, so the output sheet is activated again
		' for the caller.
		Sheet.Activate()
		' On Error GoTo 0

	End Sub

	Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click 

		ShowSettingsMenu(Me, SettingsType)

	End Sub

	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click 

		DisplayHelpTopic("")

	End Sub

	''' <summary>
	''' Checks every listed column; Initialize guarantees at least one item, so selecting index 0 is
	''' valid.
	''' </summary>
	Private Sub cmdCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckAll.Click 

		Dim i As Integer

		Dim nItems As Integer = lstColumns.Items.Count
		For i = 1 To nItems
			lstColumns.SetItemChecked(i - 1, True)
		Next i

		lstColumns.SelectedIndex = 0

	End Sub

	Private Sub cmdCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckNone.Click 

		Dim i As Integer

		Dim nItems As Integer = lstColumns.Items.Count
		For i = 1 To nItems
			lstColumns.SetItemChecked(i - 1, False)
		Next i

		lstColumns.SelectedIndex = 0

	End Sub

	''' <summary>
	''' The threshold box is editable only while tagging is on, the only case in which cmdDone_Click
	''' reads it.
	''' </summary>
	Private Sub chkOutliers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOutliers.CheckedChanged 

		txtOutliers.Enabled = chkOutliers.Checked

	End Sub

	''' <summary>
	''' Opens frmStatsSelect modally with this form hidden; if it fails to initialize it is closed
	''' and this form stays as it was.
	''' </summary>
	Private Sub cmdStatsFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStatsFields.Click 

		Dim Selector As New frmStatsSelect
		PositionForm(Selector, 0)
		If Not Selector.Initialize("") Then
			' On Error Resume Next
			Selector.Close()
			Return
		End If
		Me.Hide()


		PositionForm(Selector, 0)
		Selector.ShowDialog()
		Me.Show()

	End Sub

	Public Sub EmitSettings(ByVal fil As String) 

		ScriptEmitFormSettings(Me, SettingsType, fil, "", True)

	End Sub

	''' <summary>
	''' gMacroRecord is True only while the column list, form load, controls and Done click are
	''' recorded, then cleared before ScriptEmitFinit.
	''' </summary>
	Private Sub EmitScript()
		Dim i As Integer

		gMacroRecord = True

		ScriptEmitInit(SettingsType, False)

		For i = 0 To lstColumns.Items.Count - 1
			If lstColumns.GetItemChecked(i) Then
				nRequiredFields = nRequiredFields + 1
				RequiredFields(nRequiredFields) = lstColumns.Items(i).ToString
			End If
		Next
		ScriptEmitRequiredFields(nRequiredFields, RequiredFields, 0, RequiredFields, wksSchema)
		ScriptEmitFormLoad(SettingsType, "")
		ScriptEmitFormControls(Me, "", False)
		ScriptEmitButtonClick("Done")

		gMacroRecord = False
		ScriptEmitFinit("", False)

	End Sub

	''' <summary>
	''' Emits the same sequence as EmitScript, but without init, finit or the macro-record flag, so
	''' the caller must manage those.
	''' </summary>
	Private Sub EmitDoneScript()
		Dim i As Integer

		For i = 0 To lstColumns.Items.Count - 1
			If lstColumns.GetItemChecked(i) Then
				nRequiredFields = nRequiredFields + 1
				RequiredFields(nRequiredFields) = lstColumns.Items(i).ToString
			End If
		Next
		ScriptEmitRequiredFields(nRequiredFields, RequiredFields, 0, RequiredFields, wksSchema)
		ScriptEmitFormLoad(SettingsType, "")
		ScriptEmitFormControls(Me, "", False)
		ScriptEmitButtonClick("Done")

	End Sub

End Class
