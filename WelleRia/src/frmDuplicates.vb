Imports Microsoft.Office.Interop.Excel

''' <summary>
''' Lists the rows of the active sheet whose key columns hold the same values as at least one other
''' row. The result sheet starts with the OriginalRow column and carries the "Duplicates" comment in
''' A1, so a double-click on a row number leads back to the source row (xlAddinDoubleClick).
''' </summary>
Public Class frmDuplicates

    Const SettingsType As String = "Duplicates"

    Public Function Initialize() As Boolean
        Dim sKeys As String

        If Not adFormInitialize(Me, True) Then Return False
        If Not wksSchema.Init("", "", False, False, True) Then Return False

        ' The key columns of the last run are checked again where the sheet still has them. The
        ' names are kept as "|a|b", so "|" around a name finds it.
        sKeys = "|" & xlaGetSetting(SettingsType, "KeyColumns", "") & "|"
        For i As Integer = 1 To wksSchema.nDataCols()
            lstColumns.Items.Add(wksSchema.ColumnName(i, False))
            lstColumns.SetItemChecked(i - 1, InStr(sKeys, "|" & wksSchema.ColumnName(i, False) & "|") > 0)
        Next i

        Return True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim Keys As New clsColumns
        Dim aKeys As Object
        Dim v As Object
        Dim Groups As New Dictionary(Of String, List(Of Integer))
        Dim Order As New List(Of List(Of Integer))
        Dim sKey As String
        Dim r, k, c, nOut As Integer
        Dim oRow() As Object
        Dim o As clsExcelWriter
        Dim sComment As String
        Dim oOut As clsWorksheetSchema

        If Not wksSchema.IsSheetOpen() Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If

        aKeys = CheckedListBoxToArray(lstColumns)
        Keys.AddColumnsFromListBox(aKeys, wksSchema)
        If Keys.nColumns = 0 Then
            jwMsgBox(aaMsg(-1, "You must select at least one key column.", False), True)
            Exit Sub
        End If

        Me.Hide()
        xlScreenRefresh(False, False, False)
        xlAddinStatus = 2

        ' Rows are grouped by the text of their key cells. Order keeps the groups in the order of
        ' their first row, and each group keeps its rows in sheet order.
        StatusInit(False)
        v = wksSchema.Values(1, 1, wksSchema.endRow, wksSchema.endCol)
        For r = 2 To wksSchema.endRow
            sKey = ""
            For k = 1 To Keys.nColumns
                sKey = sKey & CStr(v(r, Keys.ColumnNo(k))) & vbTab
            Next k
            If Not Groups.ContainsKey(sKey) Then
                Groups.Add(sKey, New List(Of Integer))
                Order.Add(Groups(sKey))
            End If
            Groups(sKey).Add(r)
            If r Mod xlaStatusFrequency(wksSchema.endRow) = 0 Then
                UpdateStatusPC(aaMsg(-1, "Finding Duplicates", False), r, wksSchema.endRow, "")
            End If
            If bStatusCancel() Then Exit For
        Next r

        nOut = 0
        For Each grp As List(Of Integer) In Order
            If grp.Count > 1 Then nOut = nOut + grp.Count
        Next
        If nOut = 0 Then
            StatusDone()
            xlScreenRefresh(True, False, False)
            jwMsgBox(aaMsg(-1, "No duplicate rows were found.", False), True)
            xlAddinStatus = 1
            Me.Show()
            Exit Sub
        End If

        If wksSchema.SelectSheet(aaMsg(-1, "Duplicates", False), False, "", False) = "" Then
            ' the sheet choice was cancelled
            StatusDone()
            Me.Show()
            xlScreenRefresh(True, False, False)
            xlAddinStatus = 1
            Me.Select()
            Exit Sub
        End If
        xlActivateSelectedSheet("", "")

        ' Column 1 is the source row number, then the source columns as they are.
        o = New clsExcelWriter
        o.Init(1000, wksSchema.endCol + 1, AddinModule.ExcelApp.ActiveSheet, 1, 1)
        ReDim oRow(wksSchema.endCol + 1)
        oRow(1) = aaMsg(2289, "OriginalRow", False)
        For c = 1 To wksSchema.endCol
            oRow(c + 1) = v(1, c)
        Next c
        o.WriteRow(1, oRow, wksSchema.endCol + 1)
        nOut = 1
        For Each grp As List(Of Integer) In Order
            If grp.Count > 1 Then
                For Each r In grp
                    nOut = nOut + 1
                    oRow(1) = r
                    For c = 1 To wksSchema.endCol
                        oRow(c + 1) = v(r, c)
                    Next c
                    o.WriteRow(nOut, oRow, wksSchema.endCol + 1)
                Next
                UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), nOut, wksSchema.endRow, "")
            End If
        Next
        o.Finish()
        v = Nothing

        ' The first line must name the command literally: xlAddinDoubleClick matches "Duplicates".
        sComment = THISAPP & " Duplicates" & vbLf
        sComment = sComment & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
        sComment = sComment & aaMsg(-1, "Key Columns ", False) & Keys.FieldList(",", wksSchema) & vbLf
        oOut = New clsWorksheetSchema
        If oOut.Init("", "", False, True, True) Then
            sComment = sComment & aaMsg(1796, "# Rows: ", False) & oOut.nRows & vbLf
            sComment = sComment & aaMsg(2947, "Double-click a row number in this column to navigate to the row in the original worksheet", False) & vbLf
            sComment = sComment & "//"
            oOut.FormatSheet(1, 1, True, sComment, True, True, True, True, False)
        End If

        xlaSaveSetting(SettingsType, "KeyColumns", Join(aKeys, "|"))
        StatusDone()
        EmitScript()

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
        ' Replay loads the form, checks the same key columns and presses Done.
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
