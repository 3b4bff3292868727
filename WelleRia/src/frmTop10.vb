Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Public Class frmTop10
    Inherits System.Windows.Forms.Form

    Const SettingsType As String = "TopBottomItems"

    Dim TopKeys As New clsSortColumns
    Dim Sheet As Worksheet
    Dim nRequiredFields As Integer
    Dim RequiredFields As Object
    Dim Initializing As Boolean = True

    Public Function Initialize() As Boolean
        'initialize this dialog
        If Not adFormInitialize(Me, True) Then Return False

        'this is a priced feature, exit if not licensed for this feature
        If Not ServiceLevelCheck(gServiceLevelFull) Then Return False

        ReDim Me.RequiredFields(xlaMaxCols())
        If Not wksSchema.Init("", "", False, False, True) Then Return False

        Me.cmbPSortCol.Items.Add(aaMsg(1771, "None", False))
        Me.cmbSSortCol.Items.Add(aaMsg(1771, "None", False))

        Dim bNumericCol As Boolean
        ' Only columns with type 2 are offered as items. The abort message below treats them as
        ' the numeric columns.
        For i As Integer = 1 To wksSchema.nDataCols()
            If wksSchema.iColTypes(i) = 2 Then
                Me.cmbTSortCol.Items.Add(wksSchema.ColumnName(i, False))
                bNumericCol = True
            End If
            Me.cmbPSortCol.Items.Add(wksSchema.ColumnName(i, False))
            Me.cmbSSortCol.Items.Add(wksSchema.ColumnName(i, False))
        Next i


        If Not bNumericCol Then
            jwMsgBox(aaMsg(2475, "This worksheet does not contain any numeric columns.", False), True)
            'OK, we can abort
            Initializing = False
            Return False
        End If

        cmbPSortCol.SelectedIndex = 0
        cmbSSortCol.SelectedIndex = 0
        cmbTSortCol.SelectedIndex = 0


        ' Index 0 is "None". The second group-by is only restored when a first group-by was
        ' restored.
        Me.cmbPSortCol.SelectedIndex = GetMostRecentComboboxIndex(Me, Me.cmbPSortCol)
        If Me.cmbPSortCol.SelectedIndex > 0 Then
            Me.cmbSSortCol.SelectedIndex = GetMostRecentComboboxIndex(Me, Me.cmbSSortCol)
        End If
        Me.cmbTSortCol.SelectedIndex = GetMostRecentComboboxIndex(Me, Me.cmbTSortCol)

        ' When nothing is saved the count defaults to 5, which replaces the designer text of 10.
        Me.txtTop10.Text = CStr(xlaGetSetting("Settings", "nTopBottomItems", 5, False))

        Initializing = False
        Return True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'revert to original state
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim i As Integer
        Dim SourceSheet As Excel.Worksheet
        Dim cols As clsColumns
        Dim nTop As Integer
        Dim PrevKeys(), RowKeys() As Object
        Dim j As Integer
        Dim nRowToWrite As Integer
        Dim sTitle As String
        Dim i1 As Integer
        Dim sRange As String
        Dim content As Object
        Dim oProfile As clsWorksheetSchema
        Dim bAppend As Boolean
        Dim o As clsExcelWriter

        'retrieve the schema of the input sheet
        If Not wksSchema.IsSheetOpen() Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If

        If cmbTSortCol.Text = "" Then
            'Displays reminder message.
            jwMsgBox(aaMsg(2476, "You did not select an item.", False), True)
            Exit Sub
        End If

        'Get the sort settings.
        If Not CheckAndSetGroupFields(Me, TopKeys, wksSchema, True, False) Then Exit Sub

        If optBottom.Checked Then
            ' The direction is stored in slot 3 first and then copied to whichever slot holds the
            ' item column (1 or 2 below). With two group-bys it stays in slot 3.
            TopKeys(3) = 1 '(-1)
        Else
            TopKeys(3) = 2 '(1)
        End If
        If cmbPSortCol.Text = "" Or cmbPSortCol.Text = aaMsg(1771, "None", False) Then
            'groupbys are equal to the item column, i.e. no groupby
            TopKeys.KeyNames(1) = cmbTSortCol.Text
            TopKeys.KeyNames(2) = ""
            TopKeys.KeyNames(3) = ""
            TopKeys.nKeys = 1
            ' With no group-by the item column is the only key, so it takes the top or bottom
            ' direction.
            TopKeys(1) = TopKeys(3)
        ElseIf cmbSSortCol.Text = "" Or cmbSSortCol.Text = aaMsg(1771, "None", False) Then
            'one groupby and plus the item column
            TopKeys.KeyNames(2) = cmbTSortCol.Text
            TopKeys.KeyNames(3) = ""
            TopKeys.nKeys = 2
            ' With one group-by the item column is the second key.
            TopKeys(2) = TopKeys(3)
        Else
            'two groupbys and plus the item column
            TopKeys.KeyNames(2) = cmbSSortCol.Text
            TopKeys.KeyNames(3) = Me.cmbTSortCol.Text
            TopKeys.nKeys = 3
        End If
        For i = 1 To TopKeys.nKeys
            TopKeys.ColumnNo(i) = wksSchema.ColumnNumber(TopKeys.KeyNames(i), True)
        Next i

        nTop = CInt(jwVal(Me.txtTop10.Text))
        ' Only counts from 1 to 1000 are accepted.
        If (nTop <= 0) Or (nTop > 1000) Then
            jwMsgBox(aaMsg(3015, "The # of items must be greater than 0 and less than or equal to 1,000", False), True)
            Exit Sub
        End If

        'If the "Top10" button is clicked, then get the criteria.
        If optTop.Checked Then
            ' This text becomes the prefix of the proposed output sheet name.
            sTitle = aaMsg(2478, "Top ", False) & nTop & " " & cmbTSortCol.Text
        Else
            sTitle = aaMsg(2479, "Bottom ", False) & nTop & " " & cmbTSortCol.Text
        End If

        'get append option
        bAppend = chkAppendOutputToSheet.Checked

        'Hides current form.
        Me.Hide()
        xlScreenRefresh(False, False, False)

        'Sorts in temporary sheet (append a title based on the groupbys).
        sTitle = wksSchema.SelectSheet(sTitle & aaMsg(2480, " From", False), bAppend, "", False)                        'get the sheet name
        ' An empty name means the sheet choice was cancelled, so the hidden form and screen
        ' refresh are restored before returning.
        If sTitle = "" Then
            'user pressed cancel
            Me.Show()
            xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If
        xlAddinStatus = 2
        xlActivateSelectedSheet("", "")                                     'this allows us to go to a new sheet if the user changes sheets
        SourceSheet = Nothing
        ' When appending, the sort goes to a temp sheet. The sheet read from ActiveSheet right
        ' after activation is the one that receives the profile in the later CopySheet call.
        If bAppend Then
            'get a reference to the sheet that will get the profile data once we are done
            SourceSheet = AddinModule.ExcelApp.ActiveSheet

            'create a temp sheet for the sorted data.  We will soon rename this to the desired name
            Sheet = xlCreateTempSheet()

        Else
            'select the desired sheet
            Sheet = AddinModule.ExcelApp.ActiveSheet

        End If

        'define the output columns.  These are all the columns (except possible number ones)
        cols = New clsColumns
        For i = 1 To wksSchema.endCol
            ' Key columns are left out of the output list because the sort places them in the
            ' leading columns itself.
            If (i <> TopKeys.ColumnNo(1)) And (i <> TopKeys.ColumnNo(2)) And (i <> TopKeys.ColumnNo(3)) Then
                cols.Add(i)
            End If
        Next

        'sort the data
        StatusInit(False)
        UpdateStatusPC(aaMsg(1780, "Sorting", False), -1, -1, "")
        wksSchema.SortToSheet(Sheet, TopKeys, cols, False)

        'create the output sheet, keep the n1 largest records (sorted ascending)
        If (TopKeys.nKeys = 1) Then

            'create 1 to n1 rows only
            If nTop + 2 <= wksSchema.endRow Then
                sRange = xlMakeRange(nTop + 2, 1, wksSchema.endRow, wksSchema.endCol)
                Sheet.Range(sRange).Delete()
            End If

        Else
            'copy subset of key points to array
            For i = 1 To TopKeys.nKeys
                ' After SortToSheet the key columns are the first nKeys columns of Sheet, so key
                ' positions are renumbered 1..nKeys for the comparisons below.
                TopKeys.ColumnNo(i) = i
            Next i

            'copy the key values to s2 array
            sRange = xlMakeRange(1, 1, wksSchema.endRow, TopKeys.nKeys)
            TopKeys.cells = Sheet.Range(sRange).Value

            'read output sheet, keep the n1 largest records, delete the smaller ones.
            sRange = xlMakeRange(1, 1, wksSchema.endRow, wksSchema.endCol)
            content = Sheet.Range(sRange).Value
            Sheet.Range(sRange).Delete()

            'read the key values from the data sheet and compare it to the key
            'values of the previous row do determine if the are the same.
            o = New clsExcelWriter
            o.Init(1000, wksSchema.endCol, Sheet, 1, 1)
            ' Copies the header row before any data rows; nRowToWrite starts at 1 to match.
            o.WriteRowFromCells(1, 1, content, wksSchema.endCol)
            ReDim RowKeys(6)

            ReDim PrevKeys(6)
            'load up the data from the previous row
            TopKeys.LoadKey(PrevKeys, 2, 0, False)

            ' j starts at 0, so the first data row counts as 1 whichever branch it takes.
            j = 0
            nRowToWrite = 1
            ' Row 1 was already written as the header, so scanning starts at the first data row.
            For i1 = 2 To wksSchema.endRow
                'load the keys for this row
                TopKeys.LoadKey(RowKeys, i1, TopKeys.nKeys - 1, False)

                'if the keys equal the previous keys exist loop
                If TopKeys.CompareKeys(RowKeys, PrevKeys, False, TopKeys.nKeys - 1) = 0 Then
                    j = j + 1

                    'does this row belong to the top n1
                    If CInt(j) <= nTop Then
                        'write this row
                        nRowToWrite = nRowToWrite + 1
                        o.WriteRowFromCells(nRowToWrite, i1, content, wksSchema.endCol)
                    Else
                        'skip the rest of the rows that match these keys, since it is guaranteed that this row belongs to the last row kept
                    End If
                Else
                    'write it (since this is always true for the 1st row
                    j = 1

                    'this is a new key
                    If CInt(j) <= nTop Then
                        'write this row
                        nRowToWrite = nRowToWrite + 1
                        o.WriteRowFromCells(nRowToWrite, i1, content, wksSchema.endCol)
                    Else
                        'skip the rest of the rows that match these keys, since it is guaranteed that this row belongs to the last row kept
                    End If
                End If
                'update the previous keys to the new ones
                TopKeys.CopyKeys(RowKeys, PrevKeys, TopKeys.nKeys - 1)

                If i1 Mod xlaStatusFrequency(wksSchema.endRow) = 0 Then
                    UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), i1, wksSchema.endRow, "")
                End If

                ' On cancel the loop stops early, but o.Finish still runs and the rows written so
                ' far stay on the sheet.
                If bStatusCancel() Then Exit For
            Next i1
            o.Finish()
        End If

        'form the profile
        sTitle = THISAPP & aaMsg(2481, " Top/Bottom Items Profile", False) & vbLf

        If optTop.Checked Then
            sTitle = THISAPP & aaMsg(2482, " Top ", False) & nTop & " " & cmbTSortCol.Text & aaMsg(1810, " items", False) & vbLf
        Else
            sTitle = THISAPP & aaMsg(2483, " Bottom ", False) & nTop & " " & cmbTSortCol.Text & aaMsg(1810, " items", False) & vbLf
        End If

        sTitle = sTitle & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
        ' The last key is the item column, so only the group-by keys are listed.
        For i = 1 To TopKeys.nKeys - 1
            sTitle = sTitle & aaMsg(2224, "GroupBy ", False) & TopKeys.KeyNames(i) & vbLf
        Next i

        'open the derived schema.  We need a new one so that the group itemname column can be picked up
        oProfile = New clsWorksheetSchema
        If oProfile.Init("", "", False, True, True) Then
            sTitle = sTitle & aaMsg(1796, "# Rows: ", False) & oProfile.nRows & vbLf

            'format the output, ensure that item names and groups without items are included.
            sTitle = sTitle & "//"

            'make sure item names copied in (even the blank lines).
            oProfile.ClearTags(False)

            'format the sheet
            oProfile.FormatSheet(1, 1, True, sTitle, True, True, True, True, False)
        End If

        ' Releases the copied cell array before the script and settings are saved.
        content = Nothing

        EmitScript()

        'save selection in registry
        xlaSaveSetting("Settings", "nTopBottomItems", Me.txtTop10.Text)

        SaveMostRecentComboboxIndex(Me, Me.cmbTSortCol)
        SaveMostRecentComboboxIndex(Me, Me.cmbPSortCol)
        SaveMostRecentComboboxIndex(Me, Me.cmbSSortCol)
        If bAppend Then
            'copy the profile sheet to the original
            oProfile.CopySheet(SourceSheet, True, True, True, True, True)
        End If

        'record this as the current sheet
        oResources.SetCurrentSheet("")

        xlAddinStatus = 3

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

    Private Sub EmitScript()

        'emit code to replay
        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")
        ScriptEmitFormControls(Me, "", False)
        ScriptEmitButtonClick("Done")

        gMacroRecord = False

        ScriptEmitFinit("", False)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub
End Class
