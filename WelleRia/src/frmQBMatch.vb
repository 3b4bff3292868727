Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Matches the rows of the active sheet against a second sheet on the column pairs listed in
''' lstPairs ("Sheet1 column=Sheet2 column"), exactly or by the fuzzy matchers of modMatch. A row
''' matches when one row of the second sheet agrees on every pair. Matching rows are copied to a
''' result sheet, or with bTag tagged in place.
''' </summary>
Public Class frmQBMatch

    Const SettingsType As String = "QBMatch"

    ''' <summary>
    ''' Set before Initialize, as CreateNewForm does for "QBMatchTag", since Initialize reads it for
    ''' wksSchema.Init.
    ''' </summary>
    Public bTag As Boolean = False

    Public Function Initialize() As Boolean
        Dim sParams() As String
        Dim sName As String = ""
        Dim sValue As String = ""

        If Not adFormInitialize(Me, True) Then Return False
        If Not wksSchema.Init("", "", bTag, False, True) Then Return False

        On Error Resume Next
        ' On replay the second sheet arrives as "workbook path|sheet name", as EmitScript records it.
        ' If it cannot be activated, the user picks one.
        If gMacroFormParameters <> "" Then
            sParams = ParseString(gMacroFormParameters, "|", 2)
            If Not xlIsWorkbookOpen(FileNameOf(sParams(1)), PathOf(sParams(1))) Then AddinModule.ExcelApp.Workbooks.Open(sParams(1))
            Err.Clear()
            AddinModule.ExcelApp.Workbooks(FileNameOf(sParams(1))).Worksheets(sParams(2)).Activate()
            If Err.Number = 0 Then GoTo SecondSheet
        End If
SelectSecondSheet:
        If Not xlSelectWorksheet(aaMsg(-1, "Select A Sheet To Match With ", False) & wksSchema.sSheetName, wksSchema, "", False, True, False, True, "", "") Then
            gModalFormDone = True
            Return False
        End If
SecondSheet:
        If Not wksSchemaS.Init("", "", False, False, True) Then GoTo SelectSecondSheet
        If wksSchemaS.sBookName = wksSchema.sBookName And wksSchemaS.sSheetName = wksSchema.sSheetName Then
            jwMsgBox(aaMsg(2213, "You must select a different worksheet.", False), True)
            GoTo SelectSecondSheet
        End If
        wksSchema.Activate()
        On Error GoTo 0

        If bTag Then Me.Text = aaMsg(-1, "Tag Rows By Match", False)
        lblPSheet.Text = aaMsg(1970, "Sheet1: ", False) & wksSchema.sSheetName
        lblSSheet.Text = aaMsg(1971, "Sheet2: ", False) & wksSchemaS.sSheetName
        For c As Integer = 1 To wksSchema.nDataCols()
            lstSheet1Columns.Items.Add(wksSchema.ColumnName(c, False))
        Next c
        For c As Integer = 1 To wksSchemaS.nDataCols()
            lstSheet2Columns.Items.Add(wksSchemaS.ColumnName(c, False))
        Next c

        ' The pairs of the last run come back where both sheets still have their columns.
        For Each sPair As String In Split(xlaGetSetting(SettingsType, "Pairs", ""), "|")
            SplitNVP(sPair, "=", sName, sValue)
            If lstSheet1Columns.Items.Contains(sName) And lstSheet2Columns.Items.Contains(sValue) Then lstPairs.Items.Add(sPair)
        Next
        Select Case CInt(xlaGetSetting(SettingsType, "Method", 0, True))
            Case 1 : optJW.Checked = True
            Case 2 : optLD.Checked = True
        End Select
        txtMaxDifference.Text = xlaGetSetting(SettingsType, "MaxDifference", 2, True)

        Return True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pairs the column selected on each side. VBAInstance.AddColumn presses this button.
    ''' </summary>
    Public Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        If lstSheet1Columns.SelectedIndex < 0 Or lstSheet2Columns.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(-1, "Select one column of each sheet to pair.", False), True)
            Exit Sub
        End If
        lstPairs.Items.Add(lstSheet1Columns.Text & "=" & lstSheet2Columns.Text)
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        lstPairs.Items.Clear()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim nPairs As Integer = lstPairs.Items.Count
        Dim pCol(nPairs), sCol(nPairs) As Integer
        Dim sName As String = ""
        Dim sValue As String = ""
        Dim sPairs As String = ""
        Dim pv, sv, tags As Object
        Dim sKeys As New HashSet(Of String)
        Dim r, s, i, nMatched As Integer
        Dim bMatch As Boolean
        Dim nMax As Double = jwVal(txtMaxDifference.Text)
        Dim Sheet As Excel.Worksheet
        Dim Comment As String

        If Not wksSchema.IsSheetOpen() Or Not wksSchemaS.IsSheetOpen() Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If
        If nPairs = 0 Then
            jwMsgBox(aaMsg(-1, "You must pair at least one column of each sheet.", False), True)
            Exit Sub
        End If
        For i = 1 To nPairs
            SplitNVP(lstPairs.Items(i - 1).ToString, "=", sName, sValue)
            pCol(i) = wksSchema.ColumnNumber(sName, True)
            sCol(i) = wksSchemaS.ColumnNumber(sValue, True)
            If pCol(i) = 0 Or sCol(i) = 0 Then
                jwMsgBox(aaMsg(-1, "A paired column is missing: ", False) & lstPairs.Items(i - 1).ToString, True)
                Exit Sub
            End If
            sPairs = sPairs & "|" & lstPairs.Items(i - 1).ToString
        Next i
        sPairs = Mid(sPairs, 2)
        If optLD.Checked And nMax < 0 Then
            jwMsgBox(aaMsg(-1, "The maximum difference must be 0 or more.", False), True)
            Exit Sub
        End If

        Me.Hide()
        xlScreenRefresh(False, False, False)
        xlAddinStatus = 2
        StatusInit(False)

        pv = wksSchema.Values(1, 1, wksSchema.endRow, wksSchema.endCol)
        sv = wksSchemaS.Values(1, 1, wksSchemaS.endRow, wksSchemaS.endCol)
        tags = xlCreateRangeArray(wksSchema.nRows, 1)
        tags(1, 1) = xlaTagColumnName()
        ' An exact match looks the row's joined key up among those of the second sheet. A fuzzy
        ' match compares the row with each row of the second sheet until one agrees on every pair.
        If optExact.Checked Then
            For s = 2 To wksSchemaS.endRow
                sKeys.Add(RowKey(sv, s, sCol, nPairs))
            Next s
        End If
        nMatched = 0
        For r = 2 To wksSchema.endRow
            If optExact.Checked Then
                bMatch = sKeys.Contains(RowKey(pv, r, pCol, nPairs))
            Else
                bMatch = False
                s = 2
                Do While Not bMatch And s <= wksSchemaS.endRow
                    bMatch = True
                    For i = 1 To nPairs
                        If optJW.Checked Then
                            bMatch = matchJW(CStr(pv(r, pCol(i))), CStr(sv(s, sCol(i))), 0) = 1
                        Else
                            bMatch = matchLD(CStr(pv(r, pCol(i))), CStr(sv(s, sCol(i)))) <= nMax
                        End If
                        If Not bMatch Then Exit For
                    Next i
                    s = s + 1
                Loop
            End If
            If bMatch Then
                tags(r, 1) = xlaTagColumnIndicator()
                nMatched = nMatched + 1
            End If
            If r Mod xlaStatusFrequency(wksSchema.endRow) = 0 Then
                UpdateStatusPC(aaMsg(-1, "Matching Sheets", False), r, wksSchema.endRow, "")
            End If
            If bStatusCancel() Then Exit For
        Next r
        pv = Nothing
        sv = Nothing

        If nMatched = 0 Then
            StatusDone()
            xlScreenRefresh(True, False, False)
            jwMsgBox(aaMsg(2237, "No rows matched your criteria", False), True)
            xlAddinStatus = 1
            Me.Show()
            Me.Select()
            Exit Sub
        End If

        If bTag Then
            UpdateStatusPC(aaMsg(2236, "Tagging Selected Rows", False), -1, -1, "")
            wksSchema.SetTagValues(tags)
            wksSchema.ConditionalFormat(False)
        Else
            If wksSchema.SelectSheet(aaMsg(-1, "Matched", False), False, "", False) = "" Then
                ' the sheet choice was cancelled
                StatusDone()
                Me.Show()
                xlScreenRefresh(True, False, False)
                xlAddinStatus = 1
                Me.Select()
                Exit Sub
            End If
            xlActivateSelectedSheet("", "")
            Sheet = AddinModule.ExcelApp.ActiveSheet
            ' The copy keeps an OriginalRow column, whose double-click leads back to the source row.
            wksSchema.CopyTaggedRows(Sheet, True, tags, True)

            Comment = THISAPP & aaMsg(-1, " Match Sheets", False) & vbLf
            Comment = Comment & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
            Comment = Comment & lblSSheet.Text & vbLf
            Comment = Comment & aaMsg(2843, "Match Columns:", False) & " " & Replace(sPairs, "|", ", ") & vbLf
            If optJW.Checked Then
                Comment = Comment & Replace(optJW.Text, "&", "") & vbLf
            ElseIf optLD.Checked Then
                Comment = Comment & Replace(optLD.Text, "&", "") & " " & txtMaxDifference.Text & vbLf
            Else
                Comment = Comment & Replace(optExact.Text, "&", "") & vbLf
            End If
            Comment = Comment & aaMsg(1796, "# Rows: ", False) & nMatched & vbLf
            Comment = Comment & "//"
            xlAddComment(Sheet, "A1", Comment)

            AddinModule.ExcelApp.Goto("R1C1", True)
            Sheet.Range("A2").Select()
            AddinModule.ExcelApp.ActiveWindow.FreezePanes = True
        End If
        StatusDone()

        xlaSaveSetting(SettingsType, "Pairs", sPairs)
        xlaSaveSetting(SettingsType, "Method", IIf(optJW.Checked, 1, IIf(optLD.Checked, 2, 0)))
        xlaSaveSetting(SettingsType, "MaxDifference", txtMaxDifference.Text)
        EmitScript()

        oResources.SetCurrentSheet("")
        xlAddinStatus = 3

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Joins the text of row r's paired cells, so equal keys mean equal cells on every pair.
    ''' </summary>
    Private Function RowKey(ByVal v As Object, ByVal r As Integer, ByVal cols() As Integer, ByVal nPairs As Integer) As String
        RowKey = ""
        For i As Integer = 1 To nPairs
            RowKey = RowKey & CStr(v(r, cols(i))) & vbTab
        Next i
    End Function

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

    Private Sub EmitScript()
        gMacroRecord = True
        ScriptEmitInit(SettingsType, False)
        ' The Tag variant loads under its own name, so bTag is set before Initialize runs. The
        ' parameters name the second sheet in the layout Initialize parses.
        ScriptEmitFormLoad(IIf(bTag, SettingsType & "Tag", SettingsType), wksSchemaS.Sheet.Parent.FullName & "|" & wksSchemaS.sSheetName)
        ScriptEmitFormControls(Me, "lstSheet1Columns,lstSheet2Columns", False)
        ScriptEmitButtonClick("Done")
        gMacroRecord = False
        ScriptEmitFinit("", False)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub

End Class
