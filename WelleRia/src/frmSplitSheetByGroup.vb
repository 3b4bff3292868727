Imports Microsoft.Office.Interop

''' <summary>
''' Dialog that splits the active worksheet's rows by up to three group columns. It copies each
''' group to its own sheet, separates groups with blank rows, or pads groups to a multiple of a row
''' count.
''' </summary>
Public Class frmSplitSheetByGroup

    'This module implements the Split worksheet by group feature

    Const SettingsType As String = "SplitSheetByGroup"

    ''' <summary>
    ''' Filled by CheckAndSetGroupFields in cmdDone_Click before any split routine reads it.
    ''' </summary>
    Dim SplitKeys As New clsSortColumns ' sort keys for splitting

    ''' <summary>
    ''' EnableControls does nothing while this is True.
    ''' </summary>
    Dim Initializing As Boolean 'True if initializting form
    Dim cells As Object

    Dim tmpSheet As Excel.Worksheet 'the temp sheet

    Dim nRequiredFields As Integer
    Dim RequiredFields As Object

    Public Function Initialize() As Boolean

        'Initialize form
        If Not adFormInitialize(Me, True) Then Return False

        'Initialize worksheet schema
        If Not wksSchema.Init("", "", False, False, True) Then Return False

        'Prepare to identify required fields
        ReDim RequiredFields(xlaMaxCols())

        'Retrieve previous settings
        optSeparateSheets.Checked = xlaGetSettingChecked("SplitSheets", "SeparateSheets", True)
        ' Checking one radio button clears the others in the same box. If more than one saved
        ' value is True, the last one set wins, and each change runs EnableControls.
        optSeparateGroups.Checked = xlaGetSettingChecked("SplitSheets", "SeparateGroups", False)
        optPadSheets.Checked = xlaGetSettingChecked("SplitSheets", "PadSheets", False)
        txtBlankRows.Text = CStr(xlaGetSetting("SplitSheets", "txtBlankRows", "1", False))
        txtRowsPerGroup.Text = CStr(xlaGetSetting("SplitSheets", "txtRowsPerGroup", "50", False))
        chkInsertBefore.Checked = xlaGetSettingChecked("SplitSheets", "chkInsertBefore", False)
        chkIncludePageBreaks.Checked = xlaGetSettingChecked("SplitSheets", "chkIncludePageBreaks", False)
        chkNameSheets.Checked = xlaGetSettingChecked("SplitSheets", "chkNameSheets", True)
        chkIncludeRowNumbers.Checked = xlaGetSettingChecked("SplitSheets", "chkIncludeRowNumbers", True)

        'Initialize group by dropdown lists
        cmbPSortCol.Items.Add(aaMsg(1771, "None"))
        cmbSSortCol.Items.Add(aaMsg(1771, "None"))
        cmbTSortCol.Items.Add(aaMsg(1771, "None"))
        For i As Integer = 1 To wksSchema.nDataCols
            cmbPSortCol.Items.Add(wksSchema.ColumnName(i))
            cmbSSortCol.Items.Add(wksSchema.ColumnName(i))
            cmbTSortCol.Items.Add(wksSchema.ColumnName(i))
        Next
        cmbPSortCol.SelectedIndex = 0

        'Retrieve previous group index
        Call GetMostRecentGroupComboboxIndices(Me)

        'Done initializing
        Initializing = False

        'Initialize enabled/disabled state
        Call EnableControls()

        'Done
        Return True

    End Function

    Private Sub Handle_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Perform common form cleanup
        Call adFormDispose(Me, True)

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        'Close dialog
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click

        'Attempt to split the sheet

        'Make sure worksheet is still open
        If Not wksSchema.IsSheetOpen() Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"))
            Return
        End If

        'Set up split columns
        If Not CheckAndSetGroupFields(Me, SplitKeys, wksSchema) Then Return

        'Validate blank rows parameter
        Dim nBlanks As Integer
        If optSeparateGroups.Checked Then
            'Determine # of blank rows
            'extract the integer
            On Error Resume Next
            ' Val takes the leading number, so "12abc" gives 12 and "abc" gives 0. If CInt
            ' overflows, Resume Next skips the assignment and nBlanks stays 0, which the range
            ' check rejects.
            nBlanks = CInt(Val(txtBlankRows.Text))
            On Error GoTo 0
            If nBlanks < 1 Or nBlanks > 25 Then
                jwMsgBox(aaMsg(2359, "Please enter between 1 and 25 for the # of blank rows"))
                Return
            End If
        End If

        'Validate rows per group parameter
        Dim nRowsPerGroup As Integer
        If optPadSheets.Checked Then
            On Error Resume Next
            ' Same parsing as the blank-rows box. A failed or overflowing value leaves 0 and is
            ' rejected.
            nRowsPerGroup = CInt(Val(txtRowsPerGroup.Text))
            On Error GoTo 0
            If nRowsPerGroup < 1 Or nRowsPerGroup > 250 Then
                jwMsgBox(aaMsg(2360, "Please enter between 1 and 250 for the # of rows per group"))
                Return
            End If
        End If

        'Hide form
        Me.Hide()

        'Update status
        xlScreenRefresh(False)
        xlAddinStatus = 2
        StatusInit()

        'Split data
        If optSeparateSheets.Checked Then ' separate each group to its own sheet
            Call SplitByGroupEX()
        ElseIf optSeparateGroups.Checked Then  ' separate groups with blanks
            Call SeparateByGroupEX(nBlanks)
        ElseIf optPadSheets.Checked Then ' pad groups with blanks
            Call PadByGroupEX(nRowsPerGroup)
        End If

        'Save current settings
        xlaSaveSetting("SplitSheets", "txtBlankRows", txtBlankRows.Text)
        xlaSaveSetting("SplitSheets", "txtRowsPerGroup", txtRowsPerGroup.Text)
        xlaSaveSetting("SplitSheets", "chkInsertBefore", chkInsertBefore.Checked)
        xlaSaveSetting("SplitSheets", "chkIncludePageBreaks", chkIncludePageBreaks.Checked)
        xlaSaveSetting("SplitSheets", "chkNameSheets", chkNameSheets.Checked)
        xlaSaveSetting("SplitSheets", "chkIncludeRowNumbers", chkIncludeRowNumbers.Checked)

        'Update status
        xlAddinStatus = 3

        'Restore screen settings
        xlScreenRefresh(True)

        'Save macro
        Call EmitScript()

        'Save settings in registry
        xlaSaveSettingChecked("SplitSheets", "SeparateSheets", optSeparateSheets.Checked)
        xlaSaveSettingChecked("SplitSheets", "SeparateGroups", optSeparateGroups.Checked)
        xlaSaveSettingChecked("SplitSheets", "PadSheets", optPadSheets.Checked)

        'Save most recent group
        SaveMostRecentGroupComboboxIndices(Me)

        'Return to normal mode
        oResources.SetCurrentSheet("")
        xlAddinStatus = 3

        'Close form
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Call Me.Close()

    End Sub

    Private Sub SplitByGroupEX()

        'Split by group into a separate worksheet for each group

        'Update status
        On Error Resume Next
        ' From here on, errors are skipped and execution continues with the next statement.
        UpdateStatus(aaMsg(2327, "Splitting ") & wksSchema.sSheetName, aaMsg(1811, "Group # ") & CStr(1), 0)

        'Create a temporary sheet
        tmpSheet = xlCreateTempSheet()

        'Copy the sheet
        wksSchema.CopySheet(tmpSheet, False, True, False, False, False) ' no filter, rownum header

        Dim sName As String 'name of current split sheet
        Dim wksSplit As Excel.Worksheet 'current split sheet

        'Create the worksheet schema
        Dim wksNewSchema As New clsWorksheetSchema
        wksNewSchema.Init("", "", False, True, True)

        'Sort the new schema
        wksNewSchema.Sort(SplitKeys, chkIncludeRowNumbers.Checked, wksSchema.Sheet)

        'Determine the groups
        Dim Groups As New clsGroupBy
        Call Groups.Init(wksNewSchema, SplitKeys)

        'Get # of groups
        Dim nGroups As Integer
        nGroups = Groups.nGroups

        'Make sure # of groups is within limit
        If nGroups + AddinModule.ExcelApp.ActiveWorkbook.Worksheets.Count > 254 Then
            StatusDone()
            xlDeleteSheet(tmpSheet)
            jwMsgBox(aaMsg(2347, "There are ") & CStr(nGroups) & aaMsg(2348, " different sets of data.") & vbLf & vbLf & aaMsg(2349, "You only have room for ") & CStr(254 - AddinModule.ExcelApp.ActiveWorkbook.Worksheets.Count) & aaMsg(2350, " sets"))
            Return
        End If

        'Split data
        Dim i As Integer
        For i = 1 To nGroups

            'Update status
            UpdateStatus(aaMsg(2327, "Splitting ") & wksSchema.sSheetName, aaMsg(1811, "Group # ") & CStr(i), CInt(Int((i * 100) / nGroups) + 1))

            If chkNameSheets.Checked Then 'use group key value as sheet name
                sName = Groups.GroupKey(i)
                ' Excel rejects an empty sheet name, so a blank key gets a placeholder word.
                If sName = "" Then sName = aaMsg(3283, "blank")
                sName = xlNormalizeName(sName)
            Else
                sName = wksSchema.sSheetName & aaMsg(2351, " Split")
            End If
            If xlSelectWorksheet(aaMsg(1961, "Select Output Sheet"), wksSchema, sName, True, True, True, True) Then
                wksSplit = CType(AddinModule.ExcelApp.ActiveSheet, Excel.Worksheet)
            Else
                ' Declining the output sheet skips the remaining groups, but the temp sheet is
                ' still deleted below.
                Exit For
            End If

            'Copy data to the next sheet
            wksNewSchema.Range(xlMakeRange(1, 1, 1, wksNewSchema.nCols)).Copy(wksSplit.Range("A1"))
            wksNewSchema.Range(Groups.GroupRange(i)).Copy(wksSplit.Range("A2"))

            'Adjust column widths
            For j As Integer = 1 To wksNewSchema.nCols
                wksSplit.Range(xlMakeCellRange(1, j)).ColumnWidth = wksNewSchema.Range(xlMakeCellRange(1, j)).ColumnWidth
            Next

            'Add comment to new worksheet
            Dim Comment As String
            Comment = THISAPP & aaMsg(2357, " Split Sheet") & vbLf
            Comment = Comment & aaMsg(1789, "From ") & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
            Comment = Comment & Groups.GroupKeyValueList(i)
            Comment = Comment & "//"
            ' A1 of a reused sheet may already hold a comment, so it is removed before the new one
            ' is added.
            Call xlDeleteComment(wksSplit, "A1")
            Call xlAddComment(wksSplit, "A1", Comment)

            'Goto first row of data
            AddinModule.ExcelApp.Goto("R1C1", True)
            wksSplit.Range("A2").Select()
            AddinModule.ExcelApp.ActiveWindow.FreezePanes = True

            'Check for cancel from user
            If bStatusCancel() Then Exit For

        Next i

        'Delete temp sheet
        Call xlDeleteSheet(tmpSheet)

        'Update status
        StatusDone()

    End Sub

    ''' <summary>
    ''' Pads the copy on the chosen output sheet in place, with no temp sheet.
    ''' </summary>
    Private Sub PadByGroupEX(ByVal nPadRows As Integer)

        'Pad groups with blank rows

        'Update status
        On Error Resume Next
        UpdateStatus(aaMsg(2327, "Splitting ") & wksSchema.sSheetName, aaMsg(1811, "Group # ") & CStr(1), 0)

        'Select output worksheet
        Dim sName As String 'name of current split sheet
        sName = wksSchema.sSheetName & aaMsg(2351, " Split")
        If xlSelectWorksheet(aaMsg(1961, "Select Output Sheet"), wksSchema, sName, True, True, True, True) Then
            tmpSheet = CType(AddinModule.ExcelApp.ActiveSheet, Excel.Worksheet)
        Else
            StatusDone()
            Return
        End If

        'Copy the sheet
        wksSchema.CopySheet(tmpSheet, False, True, False, False, False) ' no filter, rownum header
        AddinModule.ExcelApp.Goto("R1C1", True)
        tmpSheet.Range("A2").Select()
        AddinModule.ExcelApp.ActiveWindow.FreezePanes = True

        'Create the worksheet schema
        Dim wksNewSchema As New clsWorksheetSchema
        wksNewSchema.Init("", "", False, True, True)

        'Sort the new schema
        wksNewSchema.Sort(SplitKeys, False, Nothing)

        'Determine the groups
        Dim Groups As New clsGroupBy
        Call Groups.Init(wksNewSchema, SplitKeys)

        'Get # of groups
        Dim nGroups As Integer
        nGroups = Groups.nGroups

        'see if we are including page breaks
        Dim bIncPB As Boolean
        bIncPB = CBool(chkIncludePageBreaks.Checked)

        'Pad the data
        Dim i As Integer
        Dim j As Integer
        Dim nInsertRows As Integer
        For i = 1 To nGroups

            'Update status
            UpdateStatusPC(aaMsg(2362, "Padding ") & wksSchema.sSheetName, i, nGroups)

            'determine the # of blank rows to insert
            nInsertRows = nPadRows - (Groups.GroupRowCount(i) Mod nPadRows)

            'insert blank rows
            If nInsertRows = nPadRows Then
                'group already fills whole blocks
            ElseIf chkInsertBefore.Checked Then
                wksNewSchema.InsertRows(Groups.GroupStartRow(i), nInsertRows)
                ' Every insert is followed by UpdateIndex with the same row count, before the next
                ' group's GroupStartRow is read.
                Call Groups.UpdateIndex(i, nInsertRows)
            Else
                wksNewSchema.InsertRows(Groups.GroupStartRow(i) + Groups.GroupRowCount(i), nInsertRows)
                Call Groups.UpdateIndex(i, nInsertRows)
            End If

            'insert page break
            If bIncPB And i > 1 Then
                'add page breaks
                On Error Resume Next
                wksNewSchema.Sheet.HPageBreaks.Add(wksNewSchema.Range(xlMakeCellRange(Groups.GroupStartRow(i), 1)))
                On Error GoTo 0
            End If

            'Check for cancel from user
            If bStatusCancel() Then
                Exit For
            End If

        Next i

        'Add comment to new worksheet
        Dim Comment As String
        Comment = THISAPP & aaMsg(2357, " Split Sheet") & vbLf
        Comment = Comment & aaMsg(1789, "From ") & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
        ' One sheet holds every group, so the comment lists the grouping columns, not the key
        ' values.
        For j = 1 To SplitKeys.nKeys
            Comment = Comment & aaMsg(2224, "GroupBy ") & SplitKeys.KeyNames(j) & vbLf
        Next
        Comment = Comment & "//"
        Call xlDeleteComment(wksNewSchema.Sheet, "A1")
        Call xlAddComment(wksNewSchema.Sheet, "A1", Comment)

        'Update status
        StatusDone()

    End Sub

    ''' <summary>
    ''' Inserts nBlanks rows between groups on the chosen output sheet, after or before each group
    ''' depending on chkInsertBefore.
    ''' </summary>
    Private Sub SeparateByGroupEX(ByVal nBlanks As Integer)

        'Separate groups with blank rows

        'Update status
        On Error Resume Next
        UpdateStatus(aaMsg(2327, "Splitting ") & wksSchema.sSheetName, aaMsg(1811, "Group # ") & CStr(1), 0)

        'Select output worksheet
        Dim sName As String 'name of current split sheet
        sName = wksSchema.sSheetName & aaMsg(2351, " Split")
        If xlSelectWorksheet(aaMsg(1961, "Select Output Sheet"), wksSchema, sName, True, True, True, True) Then
            tmpSheet = CType(AddinModule.ExcelApp.ActiveSheet, Excel.Worksheet)
        Else
            StatusDone()
            Return
        End If

        'Copy the sheet
        wksSchema.CopySheet(tmpSheet, False, True, False, False, False) ' no filter, rownum header
        AddinModule.ExcelApp.Goto("R1C1", True)
        tmpSheet.Range("A2").Select()
        AddinModule.ExcelApp.ActiveWindow.FreezePanes = True

        'Create the worksheet schema
        Dim wksNewSchema As New clsWorksheetSchema
        wksNewSchema.Init("", "", False, True, True)

        'Sort the new schema
        wksNewSchema.Sort(SplitKeys, False, Nothing)

        'Determine the groups
        Dim Groups As New clsGroupBy
        Call Groups.Init(wksNewSchema, SplitKeys)

        'Get # of groups
        Dim nGroups As Integer
        nGroups = Groups.nGroups

        'Separate the groups
        Dim i As Integer
        For i = 1 To nGroups

            'Update status
            UpdateStatus(aaMsg(2327, "Splitting ") & wksSchema.sSheetName, aaMsg(1811, "Group # ") & CStr(i), CInt(Int((i * 100) / nGroups) + 1))

            'insert blank rows
            If chkInsertBefore.Checked Then
                wksNewSchema.InsertRows(Groups.GroupStartRow(i), nBlanks)
                Call Groups.UpdateIndex(i, nBlanks)
            Else
                ' chkInsertBefore is enabled only in pad mode, but its checked state is still read
                ' here.
                wksNewSchema.InsertRows(Groups.GroupStartRow(i) + Groups.GroupRowCount(i), nBlanks)
                Call Groups.UpdateIndex(i, nBlanks)
            End If

            'Check for cancel from user
            If bStatusCancel() Then Exit For

        Next i

        'Add comment to new worksheet
        Dim Comment As String
        Comment = THISAPP & aaMsg(2357, " Split Sheet") & vbLf
        Comment = Comment & aaMsg(1789, "From ") & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
        For j As Integer = 1 To SplitKeys.nKeys
            Comment = Comment & aaMsg(2224, "GroupBy ") & SplitKeys.KeyNames(j) & vbLf
        Next
        Comment = Comment & "//"
        Call xlDeleteComment(wksNewSchema.Sheet, "A1")
        Call xlAddComment(wksNewSchema.Sheet, "A1", Comment)

        'Update status
        StatusDone()

    End Sub


    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click

        'Handle settings button
        Call ShowSettingsMenu(Me, SettingsType)

    End Sub

    Public Sub EmitSettings(ByVal fil As String)

        'Emit settings for form
        ScriptEmitFormSettings(Me, SettingsType, fil)

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        'Handle help button
        Call DisplayHelpTopic("")

    End Sub

    Private Sub EmitScript()

        'Save script for form

        'Turn on macro recording
        gMacroRecord = True

        'Emit boilerplate code
        ScriptEmitInit(SettingsType)
        ScriptEmitFormLoad(SettingsType)

        'Emit code to set form state
        Dim sCntlNames As String = ""
        ' Each list names controls that the chosen mode does not read.
        If optSeparateSheets.Checked Then
            sCntlNames = sCntlNames & "txtBlankRows,txtRowsPerGroup,chkInsertBefore,chkIncludePageBreaks"
        ElseIf optSeparateGroups.Checked Then
            sCntlNames = sCntlNames & "txtRowsPerGroup"
        ElseIf optPadSheets.Checked Then
            sCntlNames = sCntlNames & "txtBlankRows"
        End If
        ScriptEmitFormControls(Me, sCntlNames)

        'Emit code to press Done button
        ScriptEmitButtonClick("Done")

        'Turn off macro recording
        gMacroRecord = False

        'Terminate script
        ScriptEmitFinit()

    End Sub

    Private Sub optSeparateSheets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSeparateSheets.CheckedChanged
        Call EnableControls()
    End Sub

    Private Sub optPadSheets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPadSheets.CheckedChanged
        Call EnableControls()
    End Sub

    Private Sub optSeparateGroups_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSeparateGroups.CheckedChanged
        Call EnableControls()
    End Sub

    ''' <summary>
    ''' With no option checked, the Else branch enables the pad controls.
    ''' </summary>
    Private Sub EnableControls()
        'Set enabled/disabled status for controls
        'Kinda hard-coded for the moment

        If Initializing Then Exit Sub

        'Set all disabled
        lblSeparatorRows.Enabled = False
        txtBlankRows.Enabled = False
        lblRowsPerGroup.Enabled = False
        txtRowsPerGroup.Enabled = False
        chkInsertBefore.Enabled = False
        chkIncludePageBreaks.Enabled = False
        chkNameSheets.Enabled = False
        chkIncludeRowNumbers.Enabled = False

        'Enable appropriate controls
        If optSeparateSheets.Checked Then
            chkNameSheets.Enabled = True
            chkIncludeRowNumbers.Enabled = True
        ElseIf optSeparateGroups.Checked Then
            lblSeparatorRows.Enabled = True
            txtBlankRows.Enabled = True
        Else 'optPadSheets
            lblRowsPerGroup.Enabled = True
            txtRowsPerGroup.Enabled = True
            chkInsertBefore.Enabled = True
            chkIncludePageBreaks.Enabled = True
        End If

    End Sub

End Class
