' Collects options for summarizing the active worksheet and produces either an Excel pivot table
' or a grouped summary sheet. Initialize fills the combo boxes and lists from the worksheet schema
' and from saved settings. cmdDone_Click checks the choices, saves them, records a script, and
' then runs one of two output paths. The pivot path can add a temporary derived date column first.
' The group path hands the keys and totals to Summarizer and then formats its output sheet.
' Summarizer, the parallel lookup arrays and wksSchema are shared between these steps, so
' Initialize must run before Done is clicked.
Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Public Class frmSummarize
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Key passed to the settings menu, settings emission and script emission, so those routines
    ''' all treat this dialog as one settings group.
    ''' </summary>
    Const SettingsType As String = "Summarize"
	
	''' <summary>
	''' Set while Initialize fills the controls and cleared only after every control has its
	''' starting value.
	''' </summary>
	Private Initializing As Boolean = True
	Private nRequiredFields As Integer
	Private RequiredFields As Object
	''' <summary>
	''' Its Keys and Totals collections are created again in each Initialize and filled in
	''' cmdDone_Click, from the sort combos and from lstTotals.
	''' </summary>
	Private Summarizer As clsSummarize = New clsSummarize
    ''' <summary>
    ''' csFuncs and csCaps are parallel arrays: the same cmbCrosstabCalculation.SelectedIndex picks
    ''' both the pivot function code and its caption text.
    ''' </summary>
    Private csFuncs() As Integer
    Private csCaps() As String
    ''' <summary>
    ''' Format codes indexed by cmbDateFuncs.SelectedIndex. Entry 0 is empty and stands for the "As
    ''' is" item.
    ''' </summary>
    Private dFormat() As String

    ''' <summary>
    ''' Used as the ReDim upper bound for csFuncs and csCaps.
    ''' </summary>
    Private Const ncsFuncs As Integer = 11

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
	
	
	''' <summary>
	''' Returns False if the base form setup or the schema setup fails. It returns True only after
	''' every list and combo box has been filled and given a selection.
	''' </summary>
	Public Function Initialize() As Boolean
		
		Initialize = False
		If Not (adFormInitialize(Me, True)) Then
			Exit Function
		End If
		ReDim RequiredFields(xlaMaxCols)
		
		chkTotals.Checked = xlaGetSettingChecked("Settings", "SummaryTotals", False)
		chkStats.Checked = xlaGetSettingChecked("Settings", "SummaryStats", False)
		chkColumnwise.Checked = xlaGetSettingChecked("Settings", "SummaryColumnwise", False)
		
		' The saved indexes and field names are read first but applied only after the matching
		' combo boxes have items, because SelectedIndex can only point at an existing item.
		Dim nCrossFunc As Integer = xlaGetSetting("Settings", "SummaryCrosstabFunctionIndex", 0, True) ' Need these later, before we set them...
		Dim xDateFunc As Integer = xlaGetSetting("Settings", "SummaryDateFunctionIndex", 0, True)
        Dim sPivotField As String = xlaGetSetting("Settings", "SummaryPivotField", "", False)
        Dim i As Integer
        Dim sGroupFieldP As String = xlaGetSetting("Settings", "SummaryGroupFieldP", "", False)

        ReDim csFuncs(ncsFuncs)
        ReDim csCaps(ncsFuncs)

        csFuncs(0) = -4157
        csFuncs(1) = -4112
        csFuncs(2) = -4106
        csFuncs(3) = -4113
        csFuncs(4) = -4136
        csFuncs(5) = -4139
        csFuncs(6) = -4149
        csFuncs(7) = -4155
        csFuncs(8) = -4156
        csFuncs(9) = -4164
        csFuncs(10) = -4165
        csCaps(0) = aaMsg(2165, "Total", False)
        csCaps(1) = aaMsg(1926, "Count", False)
        csCaps(2) = aaMsg(2166, "Average", False)
        csCaps(3) = aaMsg(3340, "Count Numbers", False)
        csCaps(4) = aaMsg(2385, "Maximum", False)
        csCaps(5) = aaMsg(2384, "Minimum", False)
        csCaps(6) = aaMsg(3343, "Product", False)
        csCaps(7) = aaMsg(3344, "Standard Deviation", False)
        csCaps(8) = aaMsg(3345, "Population Standard Deviation", False)
        csCaps(9) = aaMsg(3346, "Variance", False)
        csCaps(10) = aaMsg(3347, "Population Variance", False)

        cmbCrosstabCalculation.Items.Add(aaMsg(2165, "Total", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(1926, "Count", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(2166, "Average", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(3340, "Count Numbers", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(2385, "Maximum", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(2384, "Minimum", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(3343, "Product", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(3344, "Standard Deviation", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(3345, "Population Standard Deviation", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(3346, "Variance", False))
        cmbCrosstabCalculation.Items.Add(aaMsg(3347, "Population Variance", False))
        ' A saved index larger than the item count would raise an error here, so the item list
        ' must keep at least as many entries as any value that was saved before.
        cmbCrosstabCalculation.SelectedIndex = nCrossFunc

        ' The order must match the cmbDateFuncs items below. For example, index 3, "Month", maps
        ' to "MMM" and is handled by the MMM case in cmdDone_Click.
        ReDim dFormat(7)
        dFormat(0) = ""
        dFormat(1) = "q"
        dFormat(2) = "yyyy"
        dFormat(3) = "MMM"
        dFormat(4) = "d"
        dFormat(5) = "ddd"
        dFormat(6) = "y"
        dFormat(7) = "ww"

        cmbDateFuncs.Items.Add(aaMsg(3348, "As is", False))
        cmbDateFuncs.Items.Add(aaMsg(3349, "Financial Quarter", False))
        cmbDateFuncs.Items.Add(aaMsg(3350, "Year", False))
        cmbDateFuncs.Items.Add(aaMsg(3351, "Month", False))
        cmbDateFuncs.Items.Add(aaMsg(3352, "Day Of Month", False))
        cmbDateFuncs.Items.Add(aaMsg(3353, "Day Of Week", False))
        cmbDateFuncs.Items.Add(aaMsg(3354, "Day Of Year", False))
        cmbDateFuncs.Items.Add(aaMsg(3355, "Week Of Year", False))

        cmbDateFuncs.SelectedIndex = xDateFunc

        ' New collections each time, so keys and totals from an earlier run do not carry over.
        Summarizer.Keys = New clsSortColumns
        Summarizer.Totals = New clsColumns

		' Loads the schema of the active worksheet. Every column loop below depends on it.
		If Not (wksSchema.Init("", "", False, False, True)) Then
			Exit Function
		End If
		Initializing = True

        ' Each sort combo gets "None" at index 0, which shifts data column i to combo index i.
        ' cmbPivot has no such entry, so column i sits at index i - 1 there.
        cmbPSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbSSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbTSortCol.Items.Add(aaMsg(1771, "None", False))

        Dim nPivotPos As Integer = 0
        Dim nGroupFieldPPos As Integer = 0
        ' Example: if the saved pivot field is data column 3, nPivotPos becomes 2 for cmbPivot,
        ' while in the sort combos the same column would be at index 3.
        For i = 1 To wksSchema.nDataCols
            If wksSchema.ColumnName(i, False) = sPivotField Then
                nPivotPos = i - 1
            End If
            cmbPivot.Items.Add(wksSchema.ColumnName(i, False))
            If wksSchema.ColumnName(i, False) = sGroupFieldP Then
                nGroupFieldPPos = i
            End If

            cmbPSortCol.Items.Add(wksSchema.ColumnName(i, False))
            cmbSSortCol.Items.Add(wksSchema.ColumnName(i, False))
            cmbTSortCol.Items.Add(wksSchema.ColumnName(i, False))
            ' Only columns whose type code is 2 are listed in lstTotals, so lstTotals indexes do
            ' not line up with column numbers. That is why later checks match entries by name.
            If wksSchema.iColTypes(i) = 2 Then
                lstTotals.Items.Add(wksSchema.ColumnName(i, False))
            End If
        Next

        cmbPSortCol.SelectedIndex = 0
        cmbSSortCol.SelectedIndex = 0
        cmbTSortCol.SelectedIndex = 0
        nGroupFieldPPos = 0
        If nGroupFieldPPos = 0 Then
            ' The recent selections are restored as a chain: the secondary key only if a primary
            ' key was chosen, and the tertiary key only if a secondary key was chosen. This keeps
            ' gaps out of the key order.
            cmbPSortCol.SelectedIndex = GetMostRecentComboboxIndex(Me, cmbPSortCol)
            If cmbPSortCol.SelectedIndex > 0 Then
                cmbSSortCol.SelectedIndex = GetMostRecentComboboxIndex(Me, cmbSSortCol)
                If cmbSSortCol.SelectedIndex > 0 Then
                    cmbTSortCol.SelectedIndex = GetMostRecentComboboxIndex(Me, cmbTSortCol)
                End If
            End If
        Else
            cmbPSortCol.SelectedIndex = nGroupFieldPPos
        End If
        ' Setting this raises cmbPivot_SelectedIndexChanged, which runs EnablePivotControls for
        ' the chosen column.
        cmbPivot.SelectedIndex = nPivotPos

        ' Called again here so the enabled state also follows chkPivot even when the pivot
        ' selection did not change.
        Call EnablePivotControls()

        Initialize = True
        Initializing = False

    End Function
	
	''' <summary>
	''' Runs on every close, whether from Cancel or Done, so the form is always released through
	''' adFormDispose.
	''' </summary>
	Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		
		Call adFormDispose(Me, True)
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
		
	End Sub
	
    ''' <summary>
    ''' Any failed check exits with the dialog still open. Only the paths that reach the end set
    ''' DialogResult to OK and close the form.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDone.Click

        If Not (wksSchema.IsSheetOpen) Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Return
        End If


        ' Fills Summarizer.Keys from the sort combos. A False result means the group fields were
        ' rejected, so nothing is produced.
        If Not (CheckAndSetGroupFields(Me, Summarizer.Keys, wksSchema, False, False)) Then
            Exit Sub
        End If

		Dim nCol As Integer
		Dim nKey As Integer

        ' Check to see whether any key columns have been selected in the total box, if so warn the user

        For nCol = 1 To lstTotals.Items.Count
            If lstTotals.GetItemChecked(nCol - 1) Then

                For nKey = 1 To Summarizer.Keys.nKeys
                    If wksSchema.ColumnName(Summarizer.Keys.ColumnNo(nKey), False) = lstTotals.Items.Item(nCol - 1).ToString Then
                        lstTotals.SelectedIndex = nCol - 1
                        jwMsgBox(aaMsg(1972, "Warning: You may not total on ", False) & lstTotals.Items.Item(nCol - 1).ToString & aaMsg(1973, " because it is a group column", False), True)
                        Exit Sub

                    End If
                Next
            End If

        Next

        ' Statistics are computed on the total columns, so at least one must be checked.
        If chkStats.Checked And lstTotals.CheckedItems.Count = 0 Then
            jwMsgBox(aaMsg(2867, "You have not selected any columns to total", False), True)
            Exit Sub

        End If

        xlaSaveSettingChecked("Settings", "SummaryTotals", chkTotals.Checked)
        xlaSaveSettingChecked("Settings", "SummaryStats", chkStats.Checked)
        xlaSaveSettingChecked("Settings", "SummaryColumnwise", chkColumnwise.Checked)
		' The script is emitted before any output is built, so the recording reflects the dialog's
		' settings even if a later step fails.
		Call EmitScript
		
        Call SaveMostRecentComboboxIndex(Me, cmbPSortCol)
        Call SaveMostRecentComboboxIndex(Me, cmbSSortCol)
        Call SaveMostRecentComboboxIndex(Me, cmbTSortCol)
		
		Dim bDisplayDebug As Boolean = False
		Dim sDebug As String = ""
        Dim pfld As String = ""
        Dim pfld2 As String

		' From here on, a failing statement is skipped instead of raising an error. The pivot path
		' therefore clears and tests Err.Number around the pivot cache and pivot table calls.
		On Error Resume Next

        Dim bAddPivot As Boolean = chkPivot.Checked

        If chkPivot.Checked Then

            'Pivot Table
            Call GetMacroRecorderCodeModule()
            If Not MacroRecorderCodeModule Is Nothing Then
                chkPivot.Checked = False
                Call jwMsgBox(aaMsg(3205, "Because macro recording is enabled, the requested pivot table will not be generated at this time. Instead, it will be generated when the code in the macro is run.", False), True)
            End If
            ' sDebug collects a text description of the run, which is attached as a comment to
            ' cell A1 of the result.
            sDebug = THISAPP & aaMsg(2834, " Crosstab/Pivot Table", False) & vbLf
            sDebug = sDebug & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf

            sDebug = sDebug & aaMsg(1795, "Group By ", False) & Summarizer.Keys.FieldList(",", wksSchema, True) & vbLf

            ' Totals are added before the single-column check, so the "Summarize On" line lists
            ' every checked column.
            Summarizer.Totals.AddColumnsFromListBox(CheckedListBoxToArray(lstTotals), wksSchema)
            sDebug = sDebug & aaMsg(2470, "Summarize On ", False) & Summarizer.Totals.FieldList(",", wksSchema) & vbLf

            ' A pivot table summarizes exactly one data field, so exactly one total must be
            ' checked.
            If lstTotals.CheckedItems.Count <> 1 Then
                jwMsgBox(aaMsg(2835, "You must select a single column to summarize", False), True)
                Exit Sub
            End If

            For nKey = 1 To Summarizer.Keys.nKeys
                If wksSchema.ColumnName(Summarizer.Keys.ColumnNo(nKey), False) = cmbPivot.Text Then
                    jwMsgBox(aaMsg(2836, "Warning: You may not use ", False) & cmbPivot.Text & aaMsg(2837, " as the pivot column because it is a group column", False), True)
                    Exit Sub
                End If
            Next

            ' Screen updating is off from here. Each later exit turns it back on before returning.
            xlScreenRefresh(False, False, False)
            pfld = cmbPivot.Text
            pfld2 = ""

            ' Finds the single checked total and puts it in pfld2. If that total is the pivot
            ' column itself, the run stops.
            For nCol = 1 To lstTotals.Items.Count
                If lstTotals.GetItemChecked(nCol - 1) Then
                    If cmbPivot.Text = lstTotals.Items.Item(nCol - 1).ToString Then
                        Call xlScreenRefresh(True, False, False)
                        jwMsgBox(aaMsg(2836, "Warning: You may not use ", False) & cmbPivot.Text & aaMsg(2838, " as the pivot column because it is the summarized column", False), True)
                        Exit Sub
                    Else
                        pfld2 = lstTotals.Items.Item(nCol - 1).ToString
                        ' For a pivot column with type code 3 and a date function other than "As
                        ' is", a helper column named "f" plus the pivot name is added. It is
                        ' filled with derived values and used as the pivot field instead. It is
                        ' deleted afterwards or on failure.
                        If isPivotDate And cmbDateFuncs.SelectedIndex > 0 Then
                            wksSchema.CreateColumn("f" & cmbPivot.Text, -1, "", Nothing, "")

                            Dim lastr As Long
                            Dim d As Object
                            Dim f As Object
                            Dim sDateFunc As String

                            d = wksSchema.ColumnValues(wksSchema.ColumnNumber(cmbPivot.Text, True), 0, 0)
                            f = wksSchema.ColumnValues(wksSchema.ColumnNumber("f" & cmbPivot.Text, True), 0, 0)
                            For lastr = 2 To wksSchema.nRows
                                sDateFunc = dFormat(cmbDateFuncs.SelectedIndex)
                                ' Each cell is treated as an OLE date serial. For example, a date
                                ' in May gives 2 for "q" and the month abbreviation for the
                                ' current culture for "MMM".
                                Select Case sDateFunc
                                Case "q"
                                    f(lastr, 1) = DatePart(DateInterval.Quarter, Date.FromOADate(CDbl(d(lastr, 1))))
                                Case "yyyy"
                                    f(lastr, 1) = DatePart(DateInterval.Year, Date.FromOADate(CDbl(d(lastr, 1))))
                                Case "MMM"
                                    f(lastr, 1) = Format(Date.FromOADate(CDbl(d(lastr, 1))), "MMM")
                                Case "d"
                                    f(lastr, 1) = DatePart(DateInterval.Day, Date.FromOADate(CDbl(d(lastr, 1))))
                                Case "ddd"
                                    f(lastr, 1) = DatePart(DateInterval.Weekday, Date.FromOADate(CDbl(d(lastr, 1))))
                                Case "y"
                                    f(lastr, 1) = DatePart(DateInterval.DayOfYear, Date.FromOADate(CDbl(d(lastr, 1))))
                                Case "ww"
                                    f(lastr, 1) = DatePart(DateInterval.WeekOfYear, Date.FromOADate(CDbl(d(lastr, 1))))
                                Case Else
                                    f(lastr, 1) = d(lastr, 1)
                                End Select
                            Next
                            wksSchema.SetColumnValues(wksSchema.ColumnNumber("f" & cmbPivot.Text, True), f, 0, 0)
                            pfld = "f" & cmbPivot.Text
                        End If
                    End If
                End If
            Next

            Dim rptDataRange As String
		
			' Covers the used range from A1 across as many rows and columns as it holds. The sheet
			' name is quoted so names with spaces still parse.
			rptDataRange = "'" & wksSchema.sSheetName & "'!" & xlMakeRange(1, 1, wksSchema.Sheet.UsedRange.Rows.Count, wksSchema.Sheet.UsedRange.Columns.Count)

            Dim shortkeys As Object
            Dim longkeys As Object

            ' A single key is passed to AddFields as a plain value and several keys as a
            ' zero-based array. The long names come from OriginalName for one key and from
            ' ColumnName with True for several.
            If (Summarizer.Keys.nKeys = 1) Then
                shortkeys = wksSchema.ColumnName(Summarizer.Keys.ColumnNo(1), False)
                longkeys = wksSchema.OriginalName(shortkeys)
            Else
                ReDim shortkeys(Summarizer.Keys.nKeys - 1)
                ReDim longkeys(Summarizer.Keys.nKeys - 1)
                For nKey = 1 To Summarizer.Keys.nKeys
                    shortkeys(nKey - 1) = wksSchema.ColumnName(Summarizer.Keys.ColumnNo(nKey), False)
                    longkeys(nKey - 1) = wksSchema.ColumnName(Summarizer.Keys.ColumnNo(nKey), True)
                Next
            End If

            Dim pivotkey As String
            Dim summarykey As String
            Dim pivottable As Microsoft.Office.Interop.Excel.PivotTable
            Dim pivotfield As Microsoft.Office.Interop.Excel.PivotField

            ' Pivot fields are looked up by the sheet's original header text, not by the schema's
            ' column names.
            pivotkey = wksSchema.OriginalName(pfld)
            summarykey = wksSchema.OriginalName(pfld2)

            sDebug = sDebug & aaMsg(2839, "Pivot By ", False) & cmbPivot.Text & vbLf
            sDebug = sDebug & aaMsg(2840, "Function ", False) & cmbCrosstabCalculation.Text & vbLf

            'Saving Pivot settings.
            xlaSaveSettingChecked("Settings", "SummaryPivot", chkPivot.Checked)
            xlaSaveSetting("Settings", "SummaryCrosstabFunctionIndex", cmbCrosstabCalculation.SelectedIndex)
            xlaSaveSetting("Settings", "SummaryPivotField", cmbPivot.Text)
            xlaSaveSetting("Settings", "SummaryGroupFieldP", cmbPSortCol.Text)
            xlaSaveSetting("Settings", "SummaryDateFunctionIndex", cmbDateFuncs.SelectedIndex)

            Dim pivotname As String
            pivotname = Replace(xlCreateNewSheet(aaMsg(2468, "Summary Of", False) & " " & wksSchema.sSheetName, "", False, False, 20, Nothing), " ", "")

            ' Err is cleared before each risky call so Err.Number reflects only that call. On
            ' failure, the new sheet is removed, the source sheet is reactivated and any helper
            ' column is deleted.
            Err.Clear()
            Dim pivotCache As Excel.PivotCache = AddinModule.ExcelApp.ActiveWorkbook.PivotCaches.Add(Microsoft.Office.Interop.Excel.XlPivotTableSourceType.xlDatabase, rptDataRange)
            If Err.Number Then
                xlDeleteSheet(AddinModule.ExcelApp.ActiveSheet)
                Call wksSchema.Activate()
                Call xlScreenRefresh(True, False, False)
                MsgBoxDebugPrint(Err.Description, MsgBoxStyle.Exclamation, Nothing)
                If isPivotDate And cmbDateFuncs.SelectedIndex > 0 Then
                    wksSchema.DeleteColumn("f" & cmbPivot.Text)
                End If
                Exit Sub
            End If
            Err.Clear()
            pivottable = pivotCache.CreatePivotTable(AddinModule.ExcelApp.ActiveSheet.cells(1, 1))

            If Err.Number Then
                MsgBoxDebugPrint(Err.Description, MsgBoxStyle.Exclamation, Nothing)
                xlDeleteSheet(AddinModule.ExcelApp.ActiveSheet)
                Call wksSchema.Activate()
                If isPivotDate And cmbDateFuncs.SelectedIndex > 0 Then
                    wksSchema.DeleteColumn("f" & cmbPivot.Text)
                End If
                Call xlScreenRefresh(True, False, False)
                Exit Sub
            End If

            pivotname = pivottable.Name

            ' Grand totals for both rows and columns follow chkTotals.
            With AddinModule.ExcelApp.ActiveSheet.PivotTables(pivotname)
                .ColumnGrand = chkTotals.Checked
                .RowGrand = chkTotals.Checked
            End With

            ' Group keys become row fields and the pivot field (possibly the derived helper
            ' column) becomes the column field.
            AddinModule.ExcelApp.ActiveSheet.PivotTables(pivotname).AddFields(RowFields:=longkeys, ColumnFields:=pivotkey)

            pivotfield = AddinModule.ExcelApp.ActiveSheet.PivotTables(pivotname).PivotFields(pivotkey)
            On Error Resume Next
            ' Errors from the format and caption settings are ignored, so a field that rejects
            ' them still leaves a usable table.
            CObj(pivotfield).NumberFormatLocal = xlGeneralNumberFormat
            pivotfield.Caption = "_" & cmbPivot.Text
            On Error Resume Next
            ' Turns the summarized column into the data field. For example, with index 2 and a
            ' column named Amount, the caption becomes "Average of Amount" and Function takes
            ' csFuncs(2).
            With AddinModule.ExcelApp.ActiveSheet.PivotTables(pivotname).PivotFields(summarykey)
                .NumberFormat = xlLocaleFormat("#,##0.00")
                .Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlDataField
                .Caption = csCaps(cmbCrosstabCalculation.SelectedIndex) & " of " & pfld2
                ' Change the Pivot Table Calc method, still need ENGLISH use of function.
                .Function = csFuncs(cmbCrosstabCalculation.SelectedIndex)
            End With
            On Error GoTo 0

            xlAddComment(AddinModule.ExcelApp.ActiveSheet, "A1", sDebug, True)

            ' The helper column is needed only while the pivot cache is built from the source
            ' range, so it is removed once the table exists.
            If isPivotDate And cmbDateFuncs.SelectedIndex > 0 Then
                wksSchema.DeleteColumn("f" & cmbPivot.Text)
            End If
            chkPivot.Checked = bAddPivot
            Call xlScreenRefresh(True, False, False)

        Else
            ' Grouped summary path: the Summarizer writes rows to a sheet the user picks.
            sDebug = THISAPP & aaMsg(2469, " Group Summary", False) & vbLf
            sDebug = sDebug & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
            sDebug = sDebug & aaMsg(1795, "Group By ", False) & Summarizer.Keys.FieldList(",", wksSchema, True) & vbLf

            ' The form is hidden while the sheet is chosen. An empty name means the choice was
            ' abandoned, so the form is shown again and stays open.
            Me.Hide()
            xlScreenRefresh(False, False, False)
            pfld = wksSchema.SelectSheet(aaMsg(2468, "Summary Of", False), bDisplayDebug, "", False)

            If pfld = "" Then
                Me.Show()
                xlScreenRefresh(True, False, False)
                Me.Select()
                Exit Sub
            End If

            xlAddinStatus = 2
            Call xlActivateSelectedSheet("", "")
            Call StatusInit(False)

            ' Summarizer needs its output sheet and source schema set before Summarize is called.
            Summarizer.OutputSheet = xlGetSheet(xlSelectedBook, xlSelectedSheet)
            Summarizer.Schema = wksSchema
            
            Summarizer.Totals.AddColumnsFromListBox(CheckedListBoxToArray(lstTotals), wksSchema)
            sDebug = sDebug & aaMsg(2470, "Summarize On ", False) & Summarizer.Totals.FieldList(",", wksSchema) & vbLf
            
            Dim aOutput As clsWorksheetSchema = New clsWorksheetSchema

		
            Dim bTotals As Boolean = chkTotals.Checked
            Summarizer.bCountFirst = True
            ' The output sheet is formatted only when Summarize returns True. In either case the
            ' dialog then closes with OK.
            If Summarizer.Summarize(True, bTotals, chkStats.Checked) Then
                If bDisplayDebug Then
                    ' Reads the now active output sheet. The row count reported excludes the rows
                    ' above OutputStartRow.
                    If aOutput.Init("", "", False, True, True) Then
                        sDebug = sDebug & aaMsg(1796, "# Rows: ", False) & (aOutput.nRows - Summarizer.OutputStartRow) & vbLf
                        sDebug = sDebug & "//"
                        Call aOutput.FormatSheet(Summarizer.OutputStartRow, 1, False, sDebug, True, True, True, True, False)
                    End If
                Else
                    If aOutput.Init("", "", False, True, True) Then
                        ' Hyperlinks are added before FormatSheet, while key values still sit in
                        ' the first columns.
                        Call CreateKeyHyperLinks(aOutput)
                        sDebug = sDebug & aaMsg(1796, "# Rows: ", False) & CStr(aOutput.nRows) & vbLf
                        sDebug = sDebug & "//"
                        Call aOutput.FormatSheet(1, 1, True, sDebug, False, True, True, True, True)
                        ' Columnwise output transposes the whole used range and then returns the
                        ' selection to A1.
                        If chkColumnwise.Checked Then
                            aOutput.Sheet.UsedRange.Select()
                            xlTransposeCells("A1:A1", False)
                            aOutput.Sheet.Range("A1:A1").Select()
                        End If
                    End If
                End If
            End If

        End If

        ' Runs after either path, so the resource tracker no longer points at a specific sheet.
        oResources.SetCurrentSheet("")

        xlAddinStatus = 3
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
	
	Private Sub cmdSettings_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSettings.Click
		
		Call ShowSettingsMenu(Me, SettingsType)
		
	End Sub
	
	Public Sub EmitSettings(ByVal fil As String)
		
		Call ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
		
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		
		Call DisplayHelpTopic("")
		
	End Sub
	
	Private Sub cmdPCheckAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPCheckAll.Click
		
		Dim nCol As Integer
		
		For nCol = 1 To lstTotals.Items.Count
			lstTotals.SetItemChecked(nCol - 1, True)
		Next 
		
		' Set first item selected.
		lstTotals.SelectedIndex = 0
		
	End Sub
	
	Private Sub cmdPCheckNone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPCheckNone.Click
		
        Dim nCol As Integer

        For nCol = 1 To lstTotals.Items.Count
            lstTotals.SetItemChecked(nCol - 1, False)
        Next
        ' Set first item selected.
        lstTotals.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' True when the type code of the column currently named in cmbPivot is 3. It controls
    ''' cmbDateFuncs and the helper column logic.
    ''' </summary>
    Private Function isPivotDate() As Boolean
        isPivotDate = wksSchema.iColTypes(wksSchema.ColumnNumber(cmbPivot.Text, True)) = 3
    End Function


    ''' <summary>
    ''' In pivot mode, statistics are unchecked and disabled and columnwise output is disabled,
    ''' since the pivot path uses neither. cmdStatsFields then follows chkStats.
    ''' </summary>
    Private Sub EnablePivotControls()

        If chkPivot.Checked Then
            cmbPivot.Enabled = True
            cmbCrosstabCalculation.Enabled = True
            If isPivotDate() Then
                cmbDateFuncs.Enabled = True
            Else
                cmbDateFuncs.Enabled = False
            End If
            chkStats.Enabled = False
            chkStats.Checked = False
            chkColumnwise.Enabled = False
        Else
            cmbPivot.Enabled = False
            cmbCrosstabCalculation.Enabled = False
            cmbDateFuncs.Enabled = False
            chkStats.Enabled = True
            chkColumnwise.Enabled = True
        End If
        cmdStatsFields.Enabled = chkStats.Checked
    End Sub

    ''' <summary>
    ''' Each summary row gets a drill-down hyperlink in the first column after the keys. Its text
    ''' combines that row's SummedCells value with a description of the source sheet and the row's
    ''' key values.
    ''' </summary>
    Private Sub CreateKeyHyperLinks(ByVal oSchema As clsWorksheetSchema)

        ' Goes from the first to the last row, and extracts lowerest level group field names,
        '    and places them as hyperlinks
        Dim sURL As String
        On Error Resume Next

        sURL = "WelleRia Drill Down: Summary from [" & wksSchema.Sheet.Parent.FullName & "]'" & wksSchema.Sheet.Name & "' "

        ' Row 1 of this block is sheet row 2, hence r - 1 below. A single-cell range returns a
        ' scalar instead of an array, which the IsArray test covers.
        Dim key_values As Object = oSchema.Range(xlMakeRange(2, 1, CInt(oSchema.nRows), Summarizer.Keys.nKeys)).Value()
        Dim last_row As Integer
        ' With totals on, the last row is the totals line and gets no link. For example, with
        ' nRows = 10 links go on rows 2 to 9.
        If chkTotals.Checked Then
            last_row = oSchema.nRows - 1 ' don't link up totals line to anything.
        Else
            last_row = oSchema.nRows
        End If

        For r As Integer = 2 To last_row

            For nKey As Integer = 1 To Summarizer.Keys.nKeys
                If IsArray(key_values) Then
                    Summarizer.Keys.KeyValues(nKey) = key_values(r - 1, nKey)
                Else
                    Summarizer.Keys.KeyValues(nKey) = key_values
                End If
            Next

            Dim sValue As String
            sValue = sURL & "(" & Summarizer.Keys.KeyFieldValueList(",") & ")"
            ' Uses the sheet that is active at this point, which is the output sheet activated in
            ' cmdDone_Click.
            Call xlDrillDownCreateHyperLink(xlGetSheet("", ""), r, Summarizer.Keys.nKeys + 1, Summarizer.SummedCells(r, Summarizer.Keys.nKeys + 1) & ":" & sValue)
        Next

    End Sub
	
	''' <summary>
	''' gMacroRecord is set only while the body is emitted. The steps run in order: init, form load,
	''' control values, Done click, finish.
	''' </summary>
	Private Sub EmitScript()
		
        gMacroRecord = True
		
        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")

        Dim sList As String = ""
        ' The pivot controls are listed only when pivot mode is on, so a replayed script sets them
        ' only in that case.
        If chkPivot.Checked Then
            sList = sList & "cmbPivot,cmbDateFuncs,cmbCrosstabCalculation"
        End If

        ScriptEmitFormControls(Me, sList, False)
		
		ScriptEmitButtonClick("Done")
		
		gMacroRecord = False
		ScriptEmitFinit("", False)
		
	End Sub
	
	''' <summary>
	''' Opens the statistics field selector modally. If its Initialize fails, the form is closed
	''' without being shown.
	''' </summary>
	Private Sub cmdStatsFields_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStatsFields.Click
		
		Dim oForm As frmStatsSelect = New frmStatsSelect
		
		If Not (oForm.Initialize("Summary")) Then
			On Error Resume Next
			oForm.Close()
			oForm = Nothing
			Exit Sub
		End If
		
		Call PositionForm(oForm, 0)
		
        oForm.ShowDialog(Me)
		
	End Sub
	
	
	''' <summary>
	''' Keeps the statistics field button usable only while statistics are requested.
	''' </summary>
	Private Sub chkStats_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkStats.CheckedChanged
		
		cmdStatsFields.Enabled = chkStats.Checked
		
	End Sub
	
	
    Private Sub chkPivot_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPivot.CheckedChanged

        EnablePivotControls()

    End Sub

    
    ''' <summary>
    ''' The pivot column's type decides whether cmbDateFuncs is enabled, so the control states are
    ''' recomputed on every change.
    ''' </summary>
    Private Sub cmbPivot_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPivot.SelectedIndexChanged

        EnablePivotControls()

    End Sub
End Class
