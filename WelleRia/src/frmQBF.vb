' Provides a dialog that runs a user-built formula against each data row of the schema worksheet
' and then either tags the matching rows or copies them to an output sheet. Initialize must run
' first: it prepares the schema, chooses the mode from bTag and fills the recent-formula combo
' from the MRU store. When the form is shown, the formula builder opens, and a non-empty builder
' result goes straight to cmdDone_Click. cmdDone_Click translates the formula and calls DoQueryEX,
' which computes the formula in a temporary sheet column and turns its TRUE results into a tag
' array. DoQueryEX reports its outcome through bAnyItemsSelected and bQueryCancelled, and
' cmdDone_Click reads both after the call.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class frmQBF

    Const SettingsType = "QBF"
    Dim bSelectList As Boolean

    ''' <summary>
    ''' Set by DoQueryEX when at least one row's formula result is True, and read by cmdDone_Click
    ''' to decide whether to report that no rows matched.
    ''' </summary>
    Dim bAnyItemsSelected As Boolean
    ''' <summary>
    ''' Captures the status-cancel state after the row scan, so cmdDone_Click can re-show the form
    ''' silently.
    ''' </summary>
    Dim bQueryCancelled As Boolean
    Dim QueryColumn As Integer
    Dim mru As New clsMRU
    Dim p_frmCriteria As frmBuildCriteria
    ''' <summary>
    ''' Both are passed by reference to xlTranslateCriteria in cmdDone_Click.
    ''' </summary>
    Dim nRequiredFields As Integer
    Dim RequiredFields

    ''' <summary>
    ''' Must be set before Initialize. True gives Tag mode (highlight rows), False gives Query mode
    ''' (copy rows).
    ''' </summary>
    Public bTag As Boolean = False
    ''' <summary>
    ''' Stays True while Initialize fills the combo, so cmbRecent_SelectedIndexChanged ignores the
    ''' selections made during setup.
    ''' </summary>
    Dim Initializing As Boolean = True

    Public Function Initialize() As Boolean

        Dim i As Integer

        ' Sized to indexes 0..xlaMaxCols before any translation uses it.
        ReDim RequiredFields(xlaMaxCols)

        If Not adFormInitialize(Me, True) Then
            Return False
        End If

        ' If the schema cannot be prepared, False is returned so the caller can skip showing the
        ' form.
        If Not wksSchema.Init("", "", bTag, False, True) Then
            Return False
        End If

        ' The append option only matters in the copy branch of DoQueryEX, so Tag mode hides it and
        ' defaults to highlighting.
        If bTag Then
            chkAppendOutputToSheet.Visible = False
            chkAppendOutputToSheet.Enabled = False
            chkHighlightRows.Checked = True
            Me.Text = aaMsg(2264, "Tag By Formula", False)
        Else
            chkAppendOutputToSheet.Visible = True
            chkAppendOutputToSheet.Enabled = True
            chkCopyRows.Checked = True
            Me.Text = aaMsg(2265, "Query By Formula", False)
        End If

        '  Restore saved MRU items from registry
        '
        mru.Init(20)
        mru.Restore("QBFMRU")

        '  Fill combo box with recent mru items
        '
        cmbRecent.Items.Clear()
        ' The combo layout is fixed: the prompt at index 0, MRU entries at 1..Count, and the reset
        ' entry last. cmdDone_Click and the SelectedIndexChanged handler both rely on this layout.
        cmbRecent.Items.Add(aaMsg(3187, "Recent Queries...", False))


        ' cmdDone_Click rejects text starting with "Click ", and cmdFormula_Click compares against
        ' this exact text to decide whether to preload the builder.
        txtCriteria.Text = aaMsg(3174, "Click on the formula button to create your formula.", False)

        For i = 1 To mru.Count()
            cmbRecent.Items.Add(mru.Item(i))
        Next
        cmbRecent.Items.Add(aaMsg(3188, "Reset Recent Query List", False))
        ' This raises SelectedIndexChanged, but Initializing is still True, so the handler returns
        ' at once.
        cmbRecent.SelectedIndex = 0      ' Select no item initially

        QueryColumn = wksSchema.endCol   ' assume we can use last col.


        Initializing = False

        Return True

    End Function
    ''' <summary>
    ''' Persists the MRU list under the same key that Initialize restores from, so formulas added in
    ''' cmdDone_Click survive to the next session.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As System.Object,
                  ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                  Handles Me.FormClosing

        '  Save combo box items in registry
        '
        mru.Save("QBFMRU")

        '  Dispose of form instance variable
        '
        adFormDispose(Me, True)

    End Sub

    '---------------------------------------------------------------------
    '  Cancel button
    '---------------------------------------------------------------------
    '
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub


    '---------------------------------------------------------------------
    '  Done button
    '---------------------------------------------------------------------
    '
    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim QueryStatus As Boolean
        Dim HighlightRows As Boolean
        Dim xlaCriteria As String


        '  Make sure the worksheet is open
        '
        If Not wksSchema.IsSheetOpen() Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If

        '  The user pressed the done button
        '
        If AllTrim(txtCriteria.Text) = "" Or AllTrim(txtCriteria.Text).StartsWith("Click ") Then
            ' Reached for blank text or the placeholder. Because the test is on the prefix, a
            ' formula that itself begins with "Click " is also refused.
            jwMsgBox(aaMsg(2266, "You did not enter a formula", False), True)
            Exit Sub
        End If

        If bTag Then
            chkAppendOutputToSheet.Visible = False
            chkAppendOutputToSheet.Enabled = False
            Me.Text = aaMsg(2264, "Tag By Formula", False)
        Else
            chkAppendOutputToSheet.Visible = True
            chkAppendOutputToSheet.Enabled = True
            Me.Text = aaMsg(2265, "Query By Formula", False)
        End If

        ' At least one option is required. DoQueryEX highlights if that box is checked and
        ' otherwise copies.
        If chkHighlightRows.Checked = False And chkCopyRows.Checked = False Then
            jwMsgBox(aaMsg(2233, "You must select an option for selected rows", False), True)
            chkHighlightRows.Select()
            Exit Sub
        End If

        ' The dialog stays hidden while Excel works. Each early exit below shows it again and sets
        ' xlAddinStatus back to 1.
        Me.Hide()

        xlAddinStatus = 2

        Dim tags2(wksSchema.endRow)
        tags2(1) = True  ' start off the tags array

        Const ForReports As Boolean = False

        xlaCriteria = xlTranslateCriteria(txtCriteria.Text, wksSchema, nRequiredFields, RequiredFields, ForReports)
        ' DoQueryEX returns False only from its error path. Cancellation and zero matches still
        ' return True and are signalled through the flags.
        QueryStatus = DoQueryEX(xlaCriteria)

        If Not QueryStatus Then
            jwMsgBox(aaMsg(2267, "There is something wrong with your formula.", False), True)
            Me.Show()
            Me.Select()
            xlAddinStatus = 1
            Exit Sub
        Else
            ' The formula is saved as a setting once it evaluates without error, even if the scan
            ' is then cancelled or matches nothing.
            xlaSaveSetting("Settings", "QBFCriteria", txtCriteria.Text)
        End If

        If bQueryCancelled Then
            Me.Show()
            Me.Select()
            xlAddinStatus = 1
            Exit Sub
        End If

        If Not bAnyItemsSelected Then
            jwMsgBox(aaMsg(2237, "No rows matched your criteria", False), True)

            Me.Show()
            Me.Select()
            xlAddinStatus = 1
            Exit Sub
        End If

        ' Removes an earlier copy of this formula. Index i-1 covers only the MRU entries: with 5
        ' items (prompt, three entries, reset), i runs 2..4, so indexes 1..3 are checked.
        For i As Integer = 2 To cmbRecent.Items.Count() - 1
            If cmbRecent.Items(i - 1).ToString() = txtCriteria.Text Then
                cmbRecent.Items.RemoveAt(i - 1)
                Exit For
            End If
        Next i

        ' Index 1 places the newest formula first, directly after the prompt.
        cmbRecent.Items.Insert(1, txtCriteria.Text)
        ' Returns the display to the prompt, which the change handler ignores.
        cmbRecent.SelectedIndex = 0

        '  add this criteria to MRU list
        '
        mru.Add(txtCriteria.Text)

        EmitScript()

        oResources.SetCurrentSheet("")
        xlAddinStatus = 3
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    '---------------------------------------------------------------------
    '  Perform selection on required fields
    '    here we use excel to determine what rows should be selected
    '    to make life simple we write our own criteria line that is returned
    '    from the call to xlTranslateCriteria
    '---------------------------------------------------------------------
    '
    Private Function DoQueryEX(ByVal Criteria As String) As Boolean
        Dim r As Integer, c As Integer, p As Integer
        Dim xlEX As Excel.Application
        Dim RF
        Dim RFR As Excel.Range
        Dim EQRC As Excel.Range
        Dim tags
        Dim ReportsSheet As String     '    Name of the output sheet
        Dim bAppendMode As Boolean
        Dim Sheet As Excel.Worksheet
        Dim Comment As String

        ' Flags are cleared up front so that a stale result from a previous run cannot leak into
        ' cmdDone_Click.
        DoQueryEX = False
        bAnyItemsSelected = False
        bQueryCancelled = False

        xlEX = ExcelApp
        ' The user's current selection is remembered so it can be reselected after the copy and
        ' paste below move the selection.
        RFR = ExcelApp.Selection

        '  turn off various EX control settings
        '
        WkbDirtyStack.Save(Nothing)
        ' Set before screen updating is switched off, so any failure in the Excel work lands in
        ' the cleanup that restores the workbook, screen and status.
        On Error GoTo noQueryResultslabel
        xlScreenRefresh(False, False, False)
        StatusInit(False)


        UpdateStatusPC(aaMsg(2235, "Query In Progress", False), 0, wksSchema.endRow, "")
        RF = xlCreateRangeArray(wksSchema.nRows, 1)
        ' Only row 2 gets the formula here. The copy and paste below fill it down so that Excel
        ' adjusts relative references for each row.
        RF(2, 1) = "=" & AllTrim(Criteria)

        '  Insert the criteria formula into the first blank column
        '
        c = wksSchema.CreateColumn("QBFtemp", -1, "", RF, "")
        xlEX.Range(xlMakeCellRange(2, c)).Select()

        ExcelApp.CutCopyMode = False
        ExcelApp.Selection.Copy()

        ' The paste target runs from row 3 to endRow, so each data row gets its own copy of the
        ' formula.
        xlEX.Range(xlMakeColumnRange(c, 3, wksSchema.endRow)).Select()

        ExcelApp.ActiveSheet.Paste()

        ' Now, make sure that the formulas that calculate are calculated
        '
        EQRC = xlEX.Range(xlMakeColumnRange(c, 2, 2))

        EQRC.Select()

        ' Calculate the sheet
        '
        ExcelApp.Calculate()

        ' Put us back to the range we started with since we don't really care about the
        '   formula range
        '
        RFR.Select()

        ' RF(p, 1) now holds the computed result for sheet row p.
        RF = wksSchema.ColumnValues(c, 0, 0)
        '
        '  Might as well delete the temporary column now before we forget
        '
        wksSchema.DeleteColumn("QBFtemp")
        ' Zeroing c stops the error handler from deleting a column at that index once the
        ' temporary column is already gone.
        c = 0

        ' Row 1 holds the tag column name. Other rows get the indicator only when they match and
        ' stay empty otherwise.
        tags = xlCreateRangeArray(wksSchema.nRows, 1)
        tags(1, 1) = xlaTagColumnName()

        ' Errors from here on go to the label and leave the return value False, as do earlier
        ' errors after the handler set near the top.
        On Error GoTo noQueryResultslabel
        ' r starts at 1, so after the scan it is the match count plus one. For example, 3 matches
        ' leave r = 4, and that value is written to the "# Rows" comment.
        r = 1
        For p = 2 To wksSchema.endRow
            ' Only a Boolean True counts as a match; error values and text do not.
            If RF(p, 1) = True Then
                tags(p, 1) = xlaTagColumnIndicator()
                bAnyItemsSelected = True
                r += 1
            End If

            ' Progress is refreshed only every xlaStatusFrequency rows, not on every row.
            If p Mod xlaStatusFrequency(wksSchema.endRow) = 0 Then
                UpdateStatusPC(aaMsg(2235, "Query In Progress", False), p, wksSchema.endRow, "")
            End If
            If bStatusCancel() Then Exit For
        Next p
        bQueryCancelled = bStatusCancel()

        If Not bStatusCancel() Then

            ' When nothing matched, the Else branch restores the state recorded by
            ' WkbDirtyStack.Save at the start.
            If bAnyItemsSelected Then

                If chkHighlightRows.Checked Then
                    UpdateStatusPC(aaMsg(2236, "Tagging Selected Rows", False), p, wksSchema.endRow, "")


                    wksSchema.SetTagValues(tags)

                    wksSchema.ConditionalFormat(False)

                Else
                    bAppendMode = chkAppendOutputToSheet.Checked
                    ' An empty name means no output sheet was chosen. Nothing is copied, but the
                    ' function still returns True.
                    ReportsSheet = wksSchema.SelectSheet(aaMsg(2238, "Query From", False), bAppendMode, "", False)


                    If ReportsSheet <> "" Then

                        xlActivateSelectedSheet("", "")
                        Sheet = ExcelApp.ActiveSheet

                        wksSchema.CopyTaggedRows(Sheet, True, tags, True)

                        ' add comment
                        Comment = THISAPP & aaMsg(2269, " Query Formula", False) & vbLf
                        Comment = Comment & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
                        Comment = Comment & aaMsg(1767, "Formula ", False) & txtCriteria.Text & vbLf
                        Comment = Comment & aaMsg(1796, "# Rows: ", False) & CStr(r) & vbLf
                        ' The comment ends with a "//" line.
                        Comment = Comment & "//"
                        ' Any existing comment in A1 is removed first, so a repeat query to the
                        ' same sheet replaces it rather than failing or stacking.
                        xlDeleteComment(Sheet, "A1")
                        xlAddComment(Sheet, "A1", Comment, True)

                        ExcelApp.Goto("R1C1", True)
                        ' Selecting A2 before freezing keeps row 1 fixed while the copied rows
                        ' scroll.
                        Sheet.Range("A2").Select()
                        ExcelApp.ActiveWindow.FreezePanes = True
                    End If
                End If
            Else
                ' no rows selected, restore sheet
                WkbDirtyStack.Restore()
            End If
        End If


        DoQueryEX = True


        xlScreenRefresh(True, False, False)
        StatusDone()

        Exit Function

noQueryResultslabel:

        ' c is positive only while the temporary column still exists, so an error before its
        ' creation or after its deletion removes nothing.
        If c > 0 Then
            ExcelApp.Range(xlMakeCellRange(1, c)).EntireColumn.Delete()
        End If

        ' Handling is switched off so a failure during cleanup is not trapped back into this
        ' label.
        On Error GoTo 0
        WkbDirtyStack.Restore()
        xlScreenRefresh(True, False, False)
        StatusDone()

    End Function

    '---------------------------------------------------------------------
    '  Menu: settings
    '---------------------------------------------------------------------
    '
    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click

        ShowSettingsMenu(Me, SettingsType)

    End Sub
    ''' <summary>
    ''' Writes this form's settings under the QBF settings type to the given target.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)

        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)

    End Sub

    ''' <summary>
    ''' Records a macro that replays the query: bTag first, then the control values, then a Done
    ''' click. ScriptEmitInit must come before the emitted lines and ScriptEmitFinit after them.
    ''' </summary>
    Private Sub EmitScript()
        Dim controlNames As String

        '  Tell ScriptEmit that we are being called
        '
        gMacroRecord = True

        '  Setup for a macro.
        '
        ScriptEmitInit(SettingsType, False)

        '  Log this form load
        '
        ScriptEmitFormLoad(SettingsType, "")

        '  Log settings of each checkbox and option button
        '
        controlNames = "chkHighlightRows,chkCopyRows,cmbRecent"
        ' bTag is not a control, so it is emitted as an explicit assignment ahead of the control
        ' values.
        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.bTag = " & IIf(bTag, "True", "False"))
        ScriptEmitFormControls(Me, controlNames, False)

        '  Log a click to the OK button. This will cause the macro to
        '  display the appropriate dialog box.
        '
        ScriptEmitButtonClick("Done")

        '  Turn off macro creation
        '
        gMacroRecord = False

        '  Clean up at end of macro
        '
        ScriptEmitFinit("", False)

    End Sub
    '---------------------------------------------------------------------
    '  Menu: help
    '---------------------------------------------------------------------
    '
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        DisplayHelpTopic("")

    End Sub

    '---------------------------------------------------------------------
    '  Criteria button - display criteria form
    '---------------------------------------------------------------------
    '
    Private Sub cmdFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFormula.Click
        Dim SaveMacroRecord As Boolean

        ' Recording is suspended while the builder is open and restored on every path below.
        SaveMacroRecord = gMacroRecord
        gMacroRecord = False ' disable until we replay the message that populated the list


        ' A new builder is created for each click.
        p_frmCriteria = New frmBuildCriteria()
        PositionForm(p_frmCriteria, 0)

        p_frmCriteria.CriteriaType = 0
        If p_frmCriteria.Initialize(wksSchema) Then

            If txtCriteria.Text = aaMsg(3174, "Click on the formula button to create your formula.", False) Then
                '  not set yet.
            Else
                '  Reflect the text shown in the label
                p_frmCriteria.txtExpr.Text = txtCriteria.Text
                p_frmCriteria.txtExpr.SelectionStart = 0
                p_frmCriteria.txtExpr.SelectionLength = Len(txtCriteria.Text)
            End If
            If bTag Then
                p_frmCriteria.Text = aaMsg(2264, "Tag By Formula", False)
            Else
                p_frmCriteria.Text = aaMsg(2265, "Query By Formula", False)
            End If
            ' Errors in the remaining lines of this handler are ignored.
            On Error Resume Next
            Me.Hide()
            p_frmCriteria.ShowDialog()
            Me.Show()
            Me.Select()

            gMacroRecord = SaveMacroRecord

            ' A non-empty builder result runs the query at once. An empty result calls Cancel, so
            ' leaving the builder without a formula closes this dialog too.
            If gBuilderExpression <> "" Then
                gMacroRecord = SaveMacroRecord
                txtCriteria.Text = gBuilderExpression

                cmdDone_Click(sender, e)

            Else
                cmdCancel_Click(sender, e)
            End If
        Else
            gMacroRecord = SaveMacroRecord
            p_frmCriteria = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Clicking the formula text opens the builder, the same as the formula button.
    ''' </summary>
    Private Sub txtCriteria_Click(sender As Object, e As System.EventArgs) Handles txtCriteria.Click

        cmdFormula_Click(sender, e)
    End Sub


    '---------------------------------------------------------------------
    '  Handle an item selected from the recently used box
    '---------------------------------------------------------------------
    '
    Private Sub cmbRecent_SelectedIndexChanged(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) Handles cmbRecent.SelectedIndexChanged

        If Initializing Then Exit Sub

        ' Index 0 is the prompt, and -1 means no item is selected; neither does anything.
        If cmbRecent.SelectedIndex <= 0 Then Exit Sub

        ' The last item is the reset entry. After a confirmed reset, the combo holds only the
        ' prompt and the reset entry.
        If cmbRecent.SelectedIndex = cmbRecent.Items.Count - 1 Then

            If MsgBox(aaMsg(3173, "Are you sure that you would like to remove all recent items from the list?", False), MsgBoxStyle.YesNo, aaMsg(1824, "Confirm", False)) = MsgBoxResult.Yes Then

                mru.Reset()

                cmbRecent.Items.Clear()
                cmbRecent.Items.Add(aaMsg(3187, "Recent Queries...", False))
                cmbRecent.Items.Add(aaMsg(3188, "Reset Recent Query List", False))
                cmbRecent.SelectedIndex = 0
            End If
        Else
            ' A chosen MRU entry only fills the text box; the query runs when Done is clicked.
            txtCriteria.Text = cmbRecent.Text  ' put criteria on screen
        End If
    End Sub
    ''' <summary>
    ''' Opens the builder as soon as the form first appears.
    ''' </summary>
    Private Sub frmQBF_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        RemoveHandler Me.Shown, AddressOf frmQBF_Shown ' Mono raises Shown again when the builder's Me.Show() re-shows the form
        cmdFormula_Click(sender, e)
    End Sub
End Class
