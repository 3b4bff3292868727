Imports Microsoft.Office.Interop
Imports System.IO

''' <summary>
''' Finds a text in the cells (formulas included) of the open workbooks, or of the workbooks in a
''' folder, and lists each cell on a new sheet with a link to it. With chkReplace the text is also
''' replaced; while chkConfirm is on, each replacement is asked through frmFindWorkbooksConfirm.
''' </summary>
Public Class frmFindWorkbooks

    Const SettingsType As String = "FindInWorkbooks"

    ''' <summary>
    ''' One output row per cell found, indexed from 1 as clsExcelWriter.WriteRow reads it.
    ''' </summary>
    Private Results As New List(Of Object())
    Private nReplaced As Integer
    Private bConfirm As Boolean
    ''' <summary>
    ''' Set by Cancel in the confirm dialog or the status form. The search stops, and the cells
    ''' found so far are still listed.
    ''' </summary>
    Private bCancel As Boolean

    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me, True) Then Return False
        LoadSaveSettings(False)
        Return True
    End Function

    ''' <summary>
    ''' Each text box and option is kept under its own name, with the designer value as default.
    ''' </summary>
    Private Sub LoadSaveSettings(ByVal bSave As Boolean)
        For Each ctl As Object In New Object() {txtFind, txtReplace, txtPath}
            If bSave Then xlaSaveSetting(SettingsType, ctl.Name, ctl.Text) Else ctl.Text = xlaGetSetting(SettingsType, ctl.Name, ctl.Text)
        Next
        For Each ctl As Object In New Object() {optFolder, chkIncludeSubFolders, chkMatchCase, chkReplace, chkConfirm}
            If bSave Then xlaSaveSettingChecked(SettingsType, ctl.Name, ctl.Checked) Else ctl.Checked = xlaGetSettingChecked(SettingsType, ctl.Name, ctl.Checked)
        Next
    End Sub

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim sFiles() As String
        Dim wb As Excel.Workbook
        Dim bOpened As Boolean
        Dim nBefore, i As Integer
        Dim o As clsExcelWriter
        Dim sComment As String
        Dim oOut As clsWorksheetSchema

        If txtFind.Text = "" Then
            jwMsgBox(aaMsg(-1, "You did not enter a text to find.", False), True)
            Exit Sub
        End If
        If optFolder.Checked And Not isFolder(txtPath.Text) Then
            jwMsgBox(aaMsg(2027, "Unable to find folder ", False) & txtPath.Text, True)
            Exit Sub
        End If
        LoadSaveSettings(True)

        Me.Hide()
        xlScreenRefresh(False, False, False)
        xlAddinStatus = 2
        Results.Clear()
        nReplaced = 0
        bConfirm = chkConfirm.Checked
        bCancel = False
        StatusInit(False)

        If optFolder.Checked Then
            ' Books of the folder are opened without their events, read-only unless text is
            ' replaced, saved when something was replaced and closed again. Books the user had
            ' open stay open and unsaved. A book that cannot be opened is skipped.
            sFiles = Directory.GetFiles(txtPath.Text, "*.xls*", If(chkIncludeSubFolders.Checked, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
            AddinModule.ExcelApp.EnableEvents = False
            For i = 0 To sFiles.Length - 1
                UpdateStatusPC(aaMsg(2636, "Processing ", False) & sFiles(i), i + 1, sFiles.Length, "")
                bOpened = Not xlIsWorkbookOpen(FileNameOf(sFiles(i)), PathOf(sFiles(i)))
                Try
                    If bOpened Then
                        wb = AddinModule.ExcelApp.Workbooks.Open(sFiles(i), 0, Not chkReplace.Checked)
                    Else
                        wb = AddinModule.ExcelApp.Workbooks(FileNameOf(sFiles(i)))
                    End If
                Catch ex As Exception
                    Continue For
                End Try
                nBefore = nReplaced
                SearchWorkbook(wb)
                If bOpened Then
                    If nReplaced > nBefore Then wb.Save()
                    wb.Close(False)
                End If
                If bCancel Then Exit For
            Next i
            AddinModule.ExcelApp.EnableEvents = True
        Else
            For Each wb In AddinModule.ExcelApp.Workbooks
                UpdateStatusPC(aaMsg(2636, "Processing ", False) & wb.Name, -1, -1, "")
                SearchWorkbook(wb)
                If bCancel Then Exit For
            Next
        End If

        If Results.Count = 0 Then
            StatusDone()
            xlScreenRefresh(True, False, False)
            jwMsgBox(aaMsg(2130, "No items were found in ", False) & IIf(optFolder.Checked, txtPath.Text, aaMsg(-1, "the open workbooks", False)), True)
            xlAddinStatus = 1
            Me.Show()
            Me.Select()
            Exit Sub
        End If

        If xlCreateNewSheet(aaMsg(-1, "Find Results", False)) = "" Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If
        UpdateStatusPC(aaMsg(1978, "Generating Output Sheet", False), -1, -1, "")
        o = New clsExcelWriter
        o.Init(1000, 5, AddinModule.ExcelApp.ActiveSheet, 1, 1)
        o.WriteRow(1, New Object() {Nothing, aaMsg(2042, "Workbook", False), aaMsg(2043, "Worksheet", False), aaMsg(-1, "Cell", False), aaMsg(2045, "Value", False), aaMsg(-1, "Replaced With", False)}, 5)
        For i = 1 To Results.Count
            o.WriteRow(i + 1, Results(i - 1), 5)
        Next i
        o.Finish()

        sComment = THISAPP & aaMsg(-1, " Global Find/Replace", False) & vbLf
        sComment = sComment & aaMsg(3401, "Find", False) & " " & txtFind.Text & vbLf
        If chkReplace.Checked Then sComment = sComment & aaMsg(-1, "Replace With", False) & " " & txtReplace.Text & vbLf
        If optFolder.Checked Then
            sComment = sComment & aaMsg(2132, "For ", False) & PathAppend(txtPath.Text, "*.xls*", "") & vbLf
            If chkIncludeSubFolders.Checked Then sComment = sComment & aaMsg(2013, "Include Sub Folders", False) & vbLf
        Else
            sComment = sComment & aaMsg(2132, "For ", False) & aaMsg(-1, "the open workbooks", False) & vbLf
        End If
        sComment = sComment & aaMsg(-1, "# Cells Found: ", False) & Results.Count & vbLf
        sComment = sComment & aaMsg(-1, "# Cells Replaced: ", False) & nReplaced & vbLf
        sComment = sComment & "//"
        oOut = New clsWorksheetSchema
        If oOut.Init("", "", False, True, True) Then
            oOut.FormatSheet(1, 1, True, sComment, True, True, True, True, False)
        End If
        Results.Clear()
        StatusDone()

        EmitScript()

        oResources.SetCurrentSheet("")
        xlAddinStatus = 3

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds one result for each cell of wb whose formula holds the text, and replaces the text when
    ''' chkReplace is on. The confirm dialog answers through FindReplaceConfirmStatus: -1 cancel,
    ''' 0 skip the cell, 1 replace, 2 replace this and all the rest unasked, 3 skip the rest of the
    ''' sheet, 4 skip the rest of the book; FindReplaceText is the cell's new content. Skipped
    ''' cells are still listed.
    ''' </summary>
    Private Sub SearchWorkbook(ByVal wb As Excel.Workbook)
        Dim rng As Excel.Range
        Dim v, f As Object
        Dim r, c As Integer
        Dim sCell, sOld, sNew As String
        Dim bReplace As Boolean
        Dim bSkipBook As Boolean = False
        Dim bSkipSheet As Boolean
        Dim frmConfirm As frmFindWorkbooksConfirm
        Dim cmp As CompareMethod = If(chkMatchCase.Checked, CompareMethod.Binary, CompareMethod.Text)

        For Each sh As Excel.Worksheet In wb.Worksheets
            bSkipSheet = bSkipBook
            rng = sh.UsedRange
            ' A one-cell range gives a single value rather than an array.
            v = rng.Formula
            f = xlCreateRangeArray(1, 1)
            If IsArray(v) Then f = v Else f(1, 1) = v
            For r = 1 To UBound(f, 1)
                For c = 1 To UBound(f, 2)
                    sOld = CStr(f(r, c))
                    If InStr(1, sOld, txtFind.Text, cmp) > 0 Then
                        sCell = xlMakeCellRange(r + rng.Row - 1, c + rng.Column - 1)
                        bReplace = chkReplace.Checked And Not bSkipSheet
                        sNew = Replace(sOld, txtFind.Text, txtReplace.Text, 1, -1, cmp)
                        If bReplace And bConfirm Then
                            FindReplaceConfirmStatus = -1
                            frmConfirm = New frmFindWorkbooksConfirm
                            PositionForm(frmConfirm, jw_CENTER)
                            If frmConfirm.Initialize() Then
                                frmConfirm.lblWorkbook.Text = wb.Name
                                frmConfirm.lblWorksheet.Text = sh.Name
                                frmConfirm.lblCell.Text = sCell
                                frmConfirm.txtSource.Text = sOld
                                frmConfirm.txtDestination.Text = sNew
                                frmConfirm.ShowDialog()
                            End If
                            bReplace = (FindReplaceConfirmStatus = 1 Or FindReplaceConfirmStatus = 2)
                            sNew = FindReplaceText
                            Select Case FindReplaceConfirmStatus
                                Case -1 : bCancel = True
                                Case 2 : bConfirm = False
                                Case 3 : bSkipSheet = True
                                Case 4 : bSkipSheet = True : bSkipBook = True
                            End Select
                        End If
                        If bReplace Then
                            sh.Range(sCell).Formula = sNew
                            nReplaced = nReplaced + 1
                        End If
                        Results.Add(New Object() {Nothing, "=" & xlHyperlinkExpression("[" & wb.FullName & "]'" & sh.Name & "'!" & sCell, wb.Name), sh.Name, sCell, AsText(sOld), IIf(bReplace, AsText(sNew), Nothing)})
                        If bCancel Then Exit Sub
                    End If
                Next c
            Next r
            If bStatusCancel() Then
                bCancel = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Cell contents are listed as text, so a formula found is shown and not calculated.
    ''' </summary>
    Private Function AsText(ByVal s As String) As String
        If s.StartsWith("=") Then Return "'" & s
        Return s
    End Function

    Private Sub cmdBrowseForFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseForFolder.Click
        Dim sFolder As String = SelectFolder(txtPath.Text)
        If sFolder <> "" Then
            txtPath.Text = sFolder
            optFolder.Checked = True
        End If
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

    Private Sub EmitScript()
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
