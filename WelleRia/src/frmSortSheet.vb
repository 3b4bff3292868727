' A form that builds a sorted copy of a worksheet, grouped by up to six chosen key columns and
' keeping only the columns the user ticks. Initialize must run before the form is shown: it reads
' the source sheet into wksSchema and fills the column list and key combos from it. cmdDone_Click
' then reads the same wksSchema and the KeysEx keys filled from the combos. It copies the sheet,
' rereads the copy into wksOutSchema, sorts it and deletes the unticked columns. Finally it
' records a script that replays the form.
Imports Microsoft.Office.Interop.Excel

Public Class frmSortSheet
    ''' <summary>
    ''' The same "Sort" tag is passed to the settings menu, settings emission and script emission,
    ''' so saved settings and scripts for this form match.
    ''' </summary>
    Const SettingsType As String = "Sort"
    Dim Sheet As Microsoft.Office.Interop.Excel.Worksheet
    Dim Keys As New clsSortColumns
    Dim KeysEx As New clsSortColumns
    Dim nRequiredFields As Integer
    Dim RequiredFields As Object

    Dim Initializing As Boolean = True

    ''' <summary>
    ''' Returns False as soon as form setup or reading the source sheet fails, leaving the lists
    ''' empty, so the caller should not show the form then.
    ''' </summary>
    Public Function Initialize() As Boolean
        'Initialize the form, 
        RequiredFields = New Object(xlaMaxCols()) {}

        If Not adFormInitialize(Me, True) Then
            Initialize = False
            Exit Function
        End If

        If Not wksSchema.Init("", "", False, False, True) Then
            Initialize = False
            Exit Function
        End If

        'Populate the lists from the given worksheet
        lstColumns.Items.Clear()

        'Provide a value for "None in all combos
        cmbPSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbSSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbTSortCol.Items.Add(aaMsg(1771, "None", False))
        cmb4SortCol.Items.Add(aaMsg(1771, "None", False))
        cmb5SortCol.Items.Add(aaMsg(1771, "None", False))
        cmb6SortCol.Items.Add(aaMsg(1771, "None", False))

        ' Each combo gets "None" at index 0 first, so combo index k is data column k, while
        ' lstColumns index i is data column i + 1; cmdDone_Click relies on that offset.
        For I = 1 To wksSchema.nDataCols()
            lstColumns.Items.Add(wksSchema.ColumnName(I, False))
            cmbPSortCol.Items.Add(wksSchema.ColumnName(I, False))
            cmbSSortCol.Items.Add(wksSchema.ColumnName(I, False))
            cmbTSortCol.Items.Add(wksSchema.ColumnName(I, False))
            cmb4SortCol.Items.Add(wksSchema.ColumnName(I, False))
            cmb5SortCol.Items.Add(wksSchema.ColumnName(I, False))
            cmb6SortCol.Items.Add(wksSchema.ColumnName(I, False))
        Next I

        ' Runs after the combos are filled, so the restored selections have entries to point at.
        GetMostRecentGroupComboboxIndices(Me)
        chkIncludeOriginalRowNumbers.Checked = xlaGetSettingChecked("Settings", "SortIncludeOriginalRowNumbers", True)
        ' Calls the Check All handler directly so every column starts ticked; the handler ignores
        ' its arguments, so Nothing is enough.
        Call cmdCheckAll_Click(Nothing, Nothing)

        Initializing = False
        Initialize = True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        'FormClosing handler - clean up variables and resources, let the Closing event proceed
        Call adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim IncludeOriginalRowNumbers As Boolean, AppendToSheet As Boolean
        Dim I As Integer
        Dim include As clsColumns, ColNum As Integer
        Dim HeaderText As String, NewSheetName As String
        Dim wksOutSchema As clsWorksheetSchema

        'Check that the workbook is open
        If Not wksSchema.IsSheetOpen() Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If

        ' Fills KeysEx from the combos; on False the form stays open for correction.
        If Not CheckAndSetGroupFields(Me, KeysEx, wksSchema, False, False) Then
            Exit Sub
        End If

        'At least one column must be selected
        include = New clsColumns
        For I = 0 To lstColumns.Items.Count - 1
            If lstColumns.GetItemChecked(I) Then
                ColNum = I + 1
                ' Tag and key columns are never counted as carried-over columns. If the user ticks
                ' only the column chosen as primary key, include stays empty and the message below
                ' is shown.
                If Not (ColNum = wksSchema.nTagColumn) And KeysEx.IsKey(ColNum) = 0 Then
                    include.Add(ColNum)
                End If
            End If
        Next I

        If include.nColumns = 0 Then
            jwMsgBox(aaMsg(2860, "You must select at least one non-group column to carry over", False), True)
            Exit Sub
        End If

        IncludeOriginalRowNumbers = chkIncludeOriginalRowNumbers.Checked
        xlaSaveSettingChecked("Settings", "SortIncludeOriginalRowNumbers", chkIncludeOriginalRowNumbers.Checked)

        AppendToSheet = chkAppendOutputToSheet.Checked

        ' The form is hidden while the output sheet is chosen. An empty name means no sheet was
        ' chosen, so the form and screen updating come back and nothing is written.
        Me.Hide()
        xlScreenRefresh(False, False, False)
        NewSheetName = wksSchema.SelectSheet(aaMsg(2321, "Sorted", False), AppendToSheet, "", False)
        If NewSheetName = "" Then
            Me.Show()
            xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If
        ' From here the status is 2 until the work ends. Both later exits set it back to 3.
        xlAddinStatus = 2

        'Activate the selected sheet, creating it if necessary
        xlActivateSelectedSheet("", "")

        'Build the header of the sheet
        HeaderText = THISAPP & aaMsg(2323, " Sort", False) & vbLf
        HeaderText = HeaderText & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
        HeaderText = HeaderText & aaMsg(1795, "Group By ", False) & KeysEx.FieldList(",", wksSchema, True) & vbLf
        HeaderText = HeaderText & aaMsg(2324, "Include Columns ", False) & include.FieldList(",", wksSchema) & vbLf

        UpdateStatusPC(aaMsg(2322, "Generating Sorted Output Sheet", False), -1, -1, "")

        'Copy the current sheet to the output sheet
        wksOutSchema = New clsWorksheetSchema
        ' The sheet activated above becomes the copy target. AppendToSheet decides whether the
        ' copy is added to what is already there.
        Sheet = AddinModule.ExcelApp.ActiveSheet
        wksSchema.CopySheet(Sheet, AppendToSheet, True, False, False, False)


        'Refresh the sheet schema, sort it
        If Not wksOutSchema.Init("", "", False, False, True) Then
            Me.Show()
            xlScreenRefresh(True, False, False)
            xlAddinStatus = 3
            Me.Select()
            Exit Sub
        End If

        ' Sorts the copy by the resolved keys. It optionally adds the original row numbers and is
        ' given the source sheet as well.
        wksOutSchema.Sort(KeysEx, IncludeOriginalRowNumbers, wksSchema.Sheet, False)

        'Delete excluded fields
        For I = 0 To lstColumns.Items.Count - 1
            ' Columns are deleted by header name, so earlier deletions shifting later columns do
            ' not matter. Unticked key and tag columns are deleted too, even though they were kept
            ' out of include.
            If Not lstColumns.GetItemChecked(I) Then wksOutSchema.DeleteColumn(lstColumns.Items(I).ToString())
        Next I

        'Add comment to A1 and select
        xlDeleteComment(wksOutSchema.Sheet, "A1")
        ' Any old A1 comment is removed first, so the new one holds only this run's multi-line
        ' header text.
        xlAddComment(wksOutSchema.Sheet, "A1", HeaderText, True)
        ' Scrolling to the top-left and selecting A2 before freezing keeps row 1 frozen as the
        ' header.
        AddinModule.ExcelApp.Goto("R1C1", True)
        wksOutSchema.Range("A2").Select()
        AddinModule.ExcelApp.ActiveWindow.FreezePanes = True

        'Emit script for this operation
        Call EmitScript()

        'Return
        Call oResources.SetCurrentSheet("")
        xlAddinStatus = 3

        'ROI - user clicked OK
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        'Get information from the user
        Call ShowSettingsMenu(Me, SettingsType)
    End Sub

    Sub EmitSettings(ByVal fil As String)
        Call ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

    ''' <summary>
    ''' gMacroRecord is true only while the form load, control values and Done click are written,
    ''' and is cleared before the script is closed.
    ''' </summary>
    Private Sub EmitScript()
        'Emit script, without asking the user; the user's responses are enough

        gMacroRecord = True
        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")
        Dim ID As String = ""
        ScriptEmitFormControls(Me, ID, False)
        ScriptEmitButtonClick("Done")
        gMacroRecord = False
        ScriptEmitFinit("", False)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call DisplayHelpTopic("")
    End Sub

    Private Sub cmdCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckAll.Click
        'Check all the columns
        Dim I As Integer

        ' Also called from Initialize to set the starting state.
        For I = 0 To lstColumns.Items.Count - 1
            lstColumns.SetItemChecked(I, True)
        Next I

        'Set the current selection one, so the upper right corner is visible
        lstColumns.SelectedIndex = 0

    End Sub

    Private Sub cmdCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckNone.Click
        'Check none of the columns
        Dim I As Integer

        ' Unticking everything leaves include empty, so Done will refuse until at least one
        ' non-key column is ticked again.
        For I = 0 To lstColumns.Items.Count - 1
            lstColumns.SetItemChecked(I, False)
        Next I

        'Set the current selection one, so the upper right corner is visible
        lstColumns.SelectedIndex = 0

    End Sub

End Class
