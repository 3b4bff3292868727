' Imports ODBC tables into Excel worksheets, one new sheet per checked table. LoadDataSources
' lists system and user DSNs and reselects the last one used; selecting a DSN opens oDB and fills
' the table list through LoadTableList, which the filter controls also rerun. cmdDone_Click walks
' the checked tables and hands each to ImportItem, which builds a SELECT, writes the header and
' rows with clsExcelWriter and formats the sheet. Per-table column choices live in
' SelectedColumns, keyed by bare table name, and are filled by cmdSelectColumns_Click or by
' AddColumns during script replay. EmitSettings and EmitScript write the form state out as script
' lines that drive this form on replay.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.Data

Public Class frmImportDB
    ''' <summary>
    ''' Key passed to the settings menu and used as the script section name in EmitScript.
    ''' </summary>
    Private Const SettingsType As String = "ImportODBC"

    ''' <summary>
    ''' LoadTableList returns at once while this is True; emitted scripts set it around control
    ''' assignments so each replayed filter change does not reload the table list.
    ''' </summary>
    Public Initializing As Boolean = True
    ''' <summary>
    ''' Single connection shared by the table list, column lookups, imports and any frmBrowseDB
    ''' opened from here.
    ''' </summary>
    Private oDB As New clsDB
    Private hDB As Integer
    ''' <summary>
    ''' Holds one clsColumnList per table, keyed by the name after RemoveTableDescriptionFromName.
    ''' It is cleared whenever a new data source opens, because the choices belong to that source's
    ''' tables.
    ''' </summary>
    Public SelectedColumns As New Collection

    ' Column and table encapsulators needed for processing SELECT statements
    Private colEncapsulatorOpen As String
    Private colEncapsulatorClose As String
    Private tblEncapsulatorOpen As String
    Private tblEncapsulatorClose As String

    Public Function Initialize() As Boolean
        ' Standard settings on load
        If (Not adFormInitialize(Me, True)) Then
            Initialize = False
            Exit Function
        End If
        ' Cleared before the data source list is filled, so selecting the saved data source loads
        ' its tables. Change handlers fired by adFormInitialize still return from LoadTableList at once.
        Initializing = False
        Call LoadDataSources()
        Call EnableButtons()
        Initialize = True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clean up
        Call adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Call Me.Close()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim i As Integer, k As Integer
        Dim nRowsImported As Integer
        Dim nTablesImported As Integer
        Dim selColumns As clsColumnList
        Dim sTable As String

        ' Nothing is hidden or created unless at least one table is checked.
        If lstTables.CheckedItems.Count < 1 Then
            Call jwMsgBox(aaMsg(2142, "You have not selected any tables to import", False), True)
            Return
        End If

        nRowsImported = 0
        nTablesImported = 0
        ' The form is hidden and screen refresh turned off for the whole import loop.
        Me.Hide()
        Call xlScreenRefresh(False, False, False)

        If chkNewWKB.Checked Then
            Dim nwb As Excel.Workbook
            nwb = AddinModule.ExcelApp.Workbooks.Add
            nwb.Activate()
        End If

        ' The loop counts from 1 while the list is 0-based, so every list access uses i - 1.
        For i = 1 To lstTables.Items.Count
            If lstTables.GetItemChecked(i - 1) Then
                sTable = RemoveTableDescriptionFromName(lstTables.Items(i - 1).ToString)
                nTablesImported = nTablesImported + 1
                If bStatusCancel() Then Exit For
                ' Progress counts checked tables only. For example, the third of four checked
                ' tables reports PercentCompleteValue(3, 4).
                Call UpdateStatus(aaMsg(2143, "Importing", False), sTable, PercentCompleteValue(nTablesImported, lstTables.CheckedItems.Count))

                ' Collection.Item raises an error for a missing key. The error is ignored, so
                ' selColumns stays Nothing and ImportItem then selects every column.
                selColumns = Nothing
                On Error Resume Next
                selColumns = SelectedColumns.Item(sTable)

                ' k is preset to -1 so that an error raised inside ImportItem, which is ignored
                ' here, is handled the same way as a reported failure.
                k = -1
                k = ImportItem(sTable, selColumns)
                ' After a failure the user may stop or go on while later list entries remain; on
                ' the last entry the error is only reported.
                If k = -1 Then
                    If i < lstTables.Items.Count Then
                        If MsgBox(aaMsg(2144, "An error occurred while importing ", False) & lstTables.Items(i - 1).ToString & vbCrLf & vbCrLf & aaMsg(2145, "Would you like to continue importing other items?", False), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, aaMsg(1853, "Error", False)) = MsgBoxResult.No Then
                            Exit For
                        Else
                            GoTo GetNextTable
                        End If
                    Else
                        Call jwMsgBox(aaMsg(2144, "An error occurred while importing ", False) & lstTables.Items(i - 1).ToString & vbCrLf & vbCrLf, True)
                    End If
                Else
                    nRowsImported = nRowsImported + k
                End If
            End If
GetNextTable:
        Next i
        ' A new workbook starts with default sheets that now sit beside the imported ones. Each
        ' delete is allowed to fail in case a name does not exist, and the first sheet is then
        ' activated.
        If chkNewWKB.Checked Then
            On Error Resume Next
            xlDeleteSheet(AddinModule.ExcelApp.ActiveWorkbook.Worksheets("Sheet1"))
            xlDeleteSheet(AddinModule.ExcelApp.ActiveWorkbook.Worksheets("Sheet2"))
            xlDeleteSheet(AddinModule.ExcelApp.ActiveWorkbook.Worksheets("Sheet3"))
            AddinModule.ExcelApp.ActiveWorkbook.Worksheets(1).Activate()
            On Error GoTo 0
        End If
        If chkIndex.Checked Then
            xlIndexSheets("")
        End If
        ' The finished run is recorded as a replayable script before the dialog returns OK.
        Call EmitScript()
        Call oResources.SetCurrentSheet("")

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns -1 on any failure, 0 when the import is cancelled or an empty table is dropped,
    ''' otherwise the row counter r, which is one past the last written row.
    ''' </summary>
    Private Function ImportItem(ByVal sTableName As String, Optional ByVal selCols As clsColumnList = Nothing) As Integer
        Dim v() As Object 'array for reading sheet data
        Dim r As Integer
        Dim maxRow As Integer
        Dim nCols As Integer
        Dim col As Integer
        Dim XLWriter As clsExcelWriter
        Dim sSheet As String
        Dim sWorkbook As String
        Dim sStatus As String
        Dim Schema As clsWorksheetSchema
        Dim sSQL As String = ""
        Dim row As DataRow

        ' Assume we have an error
        ImportItem = -1

        Call UpdateStatus(aaMsg(2143, "Importing", False), aaMsg(2147, "Table ", False) & sTableName & aaMsg(2148, " (Fetching Rows)", False), -1)
        ' Use original table name for new worksheet since Excel truncates sheets
        sSheet = sTableName
        ' Reading ActiveWorkbook.Name fails when no workbook is open. In that case one is added
        ' and the first workbook's name is used.
        On Error Resume Next
        sWorkbook = AddinModule.ExcelApp.ActiveWorkbook.Name
        If VB.Err.Number <> 0 Then
            Call AddinModule.ExcelApp.Workbooks.Add()
            VB.Err.Clear()
            sWorkbook = AddinModule.ExcelApp.Workbooks.Item(1).Name
        End If
        On Error GoTo 0
        ' xlCreateNewSheet reports failure with an empty string.
        sStatus = xlCreateNewSheet(sSheet, sWorkbook, False, False, 30, Nothing)
        If sStatus = "" Then
            Call jwMsgBox(aaMsg(2149, "An error occurred while trying to create a new sheet called ", False) & sSheet, True)
            Exit Function
        End If

        ' Now fetch the data for this table
        Dim cols As String = "*"
        sSQL = ""

        Dim dt As DataTable

        ' With a column list, columns and table are wrapped in square brackets and any "]" is
        ' doubled, so a table named a]b becomes [a]]b]. Without a list, the encapsulator text
        ' boxes are used and the closing encapsulator is doubled inside the name the same way.
        If (selCols IsNot Nothing) Then
            cols = selCols.GetSelectedFieldList("[", "]")
            sSQL = "Select " & cols & " From [" & Replace(sTableName, "]", "]]") & "]"
            dt = oDB.GetTable(sSQL)
        Else
            sSQL = "Select " & cols & " From " & Me.txtTableEncapsulatorOpen.Text & Replace(sTableName, Me.txtTableEncapsulatorClose.Text, Me.txtTableEncapsulatorClose.Text & Me.txtTableEncapsulatorClose.Text) & Me.txtTableEncapsulatorClose.Text
            dt = oDB.GetTable(sSQL)
        End If

        If (dt Is Nothing) Then
            Call jwMsgBox(aaMsg(3394, "Nothing was returned. Table: ", False) & sTableName, True)
            Exit Function
        End If

        nCols = dt.Columns.Count
        ' v runs from 0 to nCols, but only 1 through nCols are filled, matching the 1-based column
        ' loop below.
        ReDim v(nCols)

        XLWriter = New clsExcelWriter
        ' The writer starts at row 1, column 1 of the active sheet; the header goes into row 1.
        XLWriter.Init(1000, nCols, AddinModule.ExcelApp.ActiveSheet, 1, 1)

        For col = 1 To nCols
            v(col) = dt.Columns(col - 1).ColumnName
        Next col
        XLWriter.WriteRow(1, v, nCols, False)

        Call StatusInit(False)
        Call UpdateStatus(aaMsg(2143, "Importing", False), aaMsg(2147, "Table ", False) & sTableName & " (" & 0 & " rows)", -1)

        ' Two rows are reserved. The loop exits once r reaches maxRow, so the last data row
        ' written is maxRow - 1 and any further rows are dropped.
        maxRow = xlaMaxRows() - 2

        ' Sheet headers are in R1C1
        r = 2

        For Each row In dt.Rows
            ' Do each row
            For col = 1 To nCols
                v(col) = row(col - 1)
            Next col
            XLWriter.WriteRow(r, v, nCols, False)
            r = r + 1
            If r >= maxRow Then Exit For
            If bStatusCancel() Then Exit For
            ' The status text is refreshed only every xlaStatusFrequency(0) rows to keep the loop
            ' fast.
            If r Mod xlaStatusFrequency(0) = 0 Then Call UpdateStatus(aaMsg(2143, "Importing", False), aaMsg(2147, "Table ", False) & sTableName & " (" & r & aaMsg(2150, " rows)", False), -1)
        Next

        ' Finish is called before the sheet may be deleted or formatted.
        XLWriter.Finish()
        XLWriter = Nothing

        ' And binds tighter than Or, so the sheet is deleted when the user cancelled, or when no
        ' data row was written (r is still 2) and empty tables are not wanted. Both cases return
        ' 0.
        If bStatusCancel() Or r = 2 And Not chkImportEmptyTables.Checked Then
            ImportItem = 0
            Call xlDeleteSheet(AddinModule.ExcelApp.ActiveSheet)
            Exit Function
        End If

        Call UpdateStatus(aaMsg(2143, "Importing", False), aaMsg(2151, "Formatting Table ", False) & sTableName & " (" & r & aaMsg(2150, " rows)", False), -1)
        ' Create new schema and set it to initialize from the current sheet only
        Schema = New clsWorksheetSchema
        sStatus = THISAPP & aaMsg(3017, " Import ODBC Tables", False) & vbLf
        sStatus = sStatus & aaMsg(3019, "Connection String: ", False) & vbLf
        ' r - 1 counts the header as well; three data rows leave r at 5, so the text reads 4.
        sStatus = sStatus & aaMsg(1796, "# Rows: ", False) & r - 1 & vbLf
        sStatus = sStatus & "//"

        ' Formatting runs only if the schema initialises.
        If Schema.Init("", "", False, True, True) Then Schema.FormatSheet(1, 1, True, sStatus, True, True, False, False, False)

        ImportItem = r
    End Function

    ''' <summary>
    ''' An open frmBrowseDB is found by its Name and brought forward instead of opening a second
    ''' copy.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim f As Form
        ' Check if form already open
        If Application.OpenForms.Count > 0 Then
            For Each f In Application.OpenForms
                If f.Name = "frmBrowseDB" Then
                    f.Show()
                    f.Select()
                    Exit Sub
                End If
            Next
        End If

        Dim frmBrowse As New frmBrowseDB
        Me.Cursor = Cursors.WaitCursor
        ' The browser shares this form's open connection and is closed again if its Initialize
        ' fails.
        If frmBrowse.Initialize(Me.oDB) = True Then
            frmBrowse.Show()
        Else
            frmBrowse.Close()
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    Public Sub EmitSettings(ByVal fil As String)
        ' Skipped while EmitScript is recording, so a run's script does not also pick up settings
        ' output.
        If gMacroRecord Then Exit Sub
        Call ScriptEmitInit("' ----- " & THISAPP & " Settings: ImportODBC", True)
        Call ScriptEmitGetForm(Me.Name, True)
        Call ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.Initializing = True")
        ' The three list boxes are excluded here and emitted afterwards, with Initializing back to
        ' False. On replay the DSN selection therefore opens the connection and loads the tables
        ' before the table checks and AddColumns calls are applied.
        Call ScriptEmitFormControls(Me, "lstDS,lstDS1,lstTables", True)
        Call ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.Initializing = False")

        Call ScriptEmitControl(Me, lstDS, "", True)
        Call ScriptEmitControl(Me, lstTables, "", True)

        EmitSelectedColumns()
        Call ScriptEmitFinit(fil, True)
    End Sub

    ''' <summary>
    ''' Emits one AddColumns("table","col1,col2") line per stored table so that replay rebuilds
    ''' SelectedColumns.
    ''' </summary>
    Private Sub EmitSelectedColumns()
        Dim i As Integer, s As String
        Dim selCols As clsColumnList
        For i = 1 To Me.SelectedColumns.Count
            selCols = SelectedColumns.Item(i)
            s = ScriptCleanObjectName(THISAPP) & "Form.AddColumns (" & EncloseQuote(selCols.TableName, """")
            ' The ")" appended after the quoted list ends the emitted AddColumns call.
            s = s & "," & EncloseQuote(selCols.GetSelectedFieldList("", ""), """") & ")"
            ScriptEmitLine(s)
        Next
    End Sub

    ''' <summary>
    ''' Replay side of EmitSelectedColumns. Errors are ignored throughout, so an unknown table or
    ''' column leaves that part unset instead of stopping the script.
    ''' </summary>
    Public Sub AddColumns(ByVal sTableName As String, ByVal columnList As String)
        On Error Resume Next
        Dim colNames() As String = Me.oDB.GetColumnNames(sTableName)
        Dim SelectedColNames() As String
        ' Column names are used from index 1 to the upper bound; index 0 is not read.
        Dim NCols As Integer = colNames.GetUpperBound(0)
        Dim i As Integer, k As Integer, kMax As Integer
        Dim selCols As New clsColumnList
        selCols.Init(sTableName, NCols, colNames)
        selCols.ColumnEncapsulatorOpen = Me.txtColumnEncapsulatorOpen.Text
        selCols.ColumnEncapsulatorClose = Me.txtColumnEncapsulatorClose.Text
        selCols.TableEncapsulatorOpen = Me.txtTableEncapsulatorOpen.Text
        selCols.TableEncapsulatorClose = Me.txtTableEncapsulatorClose.Text
        SelectedColNames = ParseString(columnList, ",", xlaMaxCols())
        ' Element 0 of the parsed list is read as the count. For "Id,Name" the names are then
        ' taken from elements 1 and 2.
        kMax = CInt(jwVal(SelectedColNames(0)))
        For i = 1 To NCols
            selCols.bSelected(i) = False
        Next
        ' Each requested name selects the first column whose name matches it exactly; names with
        ' no match are skipped.
        For k = 1 To kMax
            For i = 1 To NCols
                If selCols.ColNames(i) = SelectedColNames(k) Then
                    selCols.bSelected(i) = True
                    Exit For
                End If
            Next
        Next
        ' Collection keys must be unique, so any existing entry is removed first; a failed Remove
        ' for a new key is ignored.
        Me.SelectedColumns.Remove(sTableName)
        Me.SelectedColumns.Add(selCols, sTableName)
    End Sub

    Private Sub cmdSelectColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectColumns.Click
        Dim sTableName As String
        Dim colNames() As String
        Dim NCols As Integer
        Dim selCols As clsColumnList

        If lstTables.Items.Count < 1 Then
            Call jwMsgBox(aaMsg(3277, "Nothing is selected", False), True)
            Exit Sub
        End If
        ' Columns can only be picked for the highlighted table, and only when it is checked.
        If Not lstTables.GetItemChecked(lstTables.SelectedIndex) Then
            Call jwMsgBox(aaMsg(3278, "Item is not checked", False), True)
            Exit Sub
        End If
        sTableName = RemoveTableDescriptionFromName(lstTables.Text)
        colNames = Me.oDB.GetColumnNames(sTableName)
        If colNames Is Nothing Then Exit Sub
        NCols = colNames.GetUpperBound(0)
        On Error Resume Next
        ' A missing key raises an error that is ignored here, leaving selCols Nothing so that a
        ' new list is built and stored.
        selCols = Me.SelectedColumns.Item(sTableName)
        If selCols Is Nothing Then
            selCols = New clsColumnList
            selCols.Init(sTableName, NCols, colNames)
            selCols.ColumnEncapsulatorOpen = Me.txtColumnEncapsulatorOpen.Text
            selCols.ColumnEncapsulatorClose = Me.txtColumnEncapsulatorClose.Text
            selCols.TableEncapsulatorOpen = Me.txtTableEncapsulatorOpen.Text
            selCols.TableEncapsulatorClose = Me.txtTableEncapsulatorClose.Text
            Me.SelectedColumns.Add(selCols, sTableName)
        End If
        ' The list is stored again under its table key only when SelectColumns returns a positive
        ' value.
        If selCols.SelectColumns(aaMsg(3279, "Select Columns To Import", False), aaMsg(3280, "Select Columns", False)) > 0 Then
            Me.SelectedColumns.Remove(sTableName)
            Me.SelectedColumns.Add(selCols, sTableName)
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call DisplayHelpTopic("")
    End Sub

    Private Sub optContains_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optContains.CheckedChanged
        LoadTableList()
    End Sub

    Private Sub optLike_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLike.CheckedChanged
        LoadTableList()
    End Sub

    Private Sub chkFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilter.CheckedChanged
        EnableButtons()
        LoadTableList()
    End Sub

    Private Sub chkShowSystemTables_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowSystemTables.CheckedChanged
        LoadTableList()
    End Sub

    Private Sub chkShowViews_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowViews.CheckedChanged
        LoadTableList()
    End Sub

    Private Sub chkShowTables_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowTables.CheckedChanged
        LoadTableList()
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click
        Dim i As Integer
        ' Items are 0-based while the counter starts at 1, hence i - 1.
        For i = 1 To lstTables.Items.Count
            lstTables.SetItemChecked(i - 1, True)
        Next
    End Sub

    Private Sub cmdSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectNone.Click
        Dim i As Integer
        For i = 1 To lstTables.Items.Count
            lstTables.SetItemChecked(i - 1, False)
        Next
    End Sub

    Private Sub lstTables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTables.SelectedIndexChanged
        If lstTables.Items.Count < 1 Then Exit Sub
        EnableButtons()
    End Sub

    Private Sub txtFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
        LoadTableList()
    End Sub

    ''' <summary>
    ''' A failed Open keeps the previous table list and column choices.
    ''' </summary>
    Private Sub lstDS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDS.SelectedIndexChanged
        Dim i As Integer
        i = lstDS.SelectedIndex
        If i < 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        If oDB.Open("Provider=MSDASQL;DSN=" & lstDS.Text) Then
            SelectedColumns.Clear()
            Call LoadTableList()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub LoadDataSources()
        Dim i As Integer, j As Integer, sLastDSN As String
        Dim sDSN() As String
        Dim idxCurrentDS As Integer = -1

        sLastDSN = CStr(xlaGetSetting("Settings", "LastDSN", "", False))

        ' lstDS holds two bracketed group headers as well as the DSNs, but lstDS1 holds the DSN
        ' names only, so indices in the two lists do not line up. lstDS1 is the list EmitScript
        ' records.
        lstDS.Items.Clear()
        lstDS1.Items.Clear()

        lstDS.Items.Add("[System Data Sources]")
        sDSN = oDB.GetOdbcSystemDSNs

        If Not sDSN Is Nothing Then
            For i = 0 To sDSN.GetUpperBound(0)
                lstDS.Items.Add(sDSN(i))
                lstDS1.Items.Add(sDSN(i))
                ' If the saved DSN appears in both groups, the user entry wins because it is
                ' checked later.
                If sDSN(i) = sLastDSN Then
                    idxCurrentDS = lstDS.Items.Count - 1
                End If
            Next
        End If

        lstDS.Items.Add("[User Data Sources]")
        sDSN = oDB.GetOdbcUserDSNs

        If Not sDSN Is Nothing Then
            For j = 0 To sDSN.GetUpperBound(0)
                lstDS.Items.Add(sDSN(j))
                lstDS1.Items.Add(sDSN(j))
                If sDSN(j) = sLastDSN Then
                    idxCurrentDS = lstDS.Items.Count - 1
                End If
            Next
        End If

        If idxCurrentDS <> -1 Then
            ' Setting the index fires lstDS_SelectedIndexChanged, which opens the saved DSN and
            ' loads its tables.
            lstDS.SelectedIndex = idxCurrentDS
        End If
    End Sub

    Private Sub LoadTableList()
        Dim i As Integer, lstIndex As Integer
        Dim tables() As String

        If Initializing Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        lstIndex = lstTables.SelectedIndex
        lstTables.Items.Clear()

        ' The table list is rebuilt from oDB using the current type and filter controls.
        tables = oDB.GetTables(chkShowTables.Checked, chkShowSystemTables.Checked, _
            chkShowViews.Checked, chkFilter.Checked, optContains.Checked, txtFilter.Text)
        If Not tables Is Nothing Then
            ' Entry 0 of the returned array is skipped, and the first listed table is highlighted
            ' so that column selection has a target.
            For i = 1 To tables.GetUpperBound(0)
                lstTables.Items.Add(tables(i))
            Next i
            lstTables.SelectedIndex = 0
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Strips a trailing description in parentheses, so "Orders (View)" becomes "Orders". A name
    ''' that begins with "(" is kept whole apart from trimming.
    ''' </summary>
    Private Function RemoveTableDescriptionFromName(ByVal sTable As String) As String
        Dim i As Integer

        i = InStr(1, sTable, "(", CompareMethod.Text)
        If i > 1 Then
            RemoveTableDescriptionFromName = AllTrim(VB.Mid(sTable, 1, i - 1))
        Else
            RemoveTableDescriptionFromName = AllTrim(sTable)
        End If
    End Function

    Public Sub EnableButtons()
        ' Browsing is enabled only while a table is highlighted; the filter inputs follow the
        ' filter checkbox.
        If lstTables.SelectedIndex >= 0 Then
            cmdBrowse.Enabled = True
        Else
            cmdBrowse.Enabled = False
        End If
        txtFilter.Enabled = chkFilter.Checked
        optContains.Enabled = chkFilter.Checked
        optLike.Enabled = chkFilter.Checked
    End Sub

    Private Sub EmitScript()
        ' gMacroRecord stays True while lines are emitted and is cleared before ScriptEmitFinit.
        ' The recorded script loads the form, sets lstDS1 and clicks Done.
        gMacroRecord = True
        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")
        ScriptEmitFormControls(Me, "lstDS1", False)
        ScriptEmitButtonClick("Done")
        gMacroRecord = False
        ScriptEmitFinit("", False)
    End Sub

    Private Sub cmdDataSources_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDataSources.Click
        x3264.RunODBCDataSourceAdmin()
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        ' Reloading reselects the saved DSN, which reopens the connection and clears
        ' SelectedColumns.
        LoadDataSources()
        EnableButtons()
    End Sub
End Class
