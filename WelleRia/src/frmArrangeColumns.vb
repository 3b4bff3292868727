' A dialog that lists the data columns of the worksheet held by clsWorksheetSchema and lets the
' user reorder, hide, format, rename, insert, autofit, delete or split them directly in Excel.
' Initialize must run first: it prepares the form, initializes the schema and fills the list box,
' where list index i is worksheet column i + 1. After moves, inserts and deletes the schema is
' re-initialized and the list rebuilt from the sheet; hide and rename patch only the single list
' entry. Screen refresh is switched off around most multi-step edits and switched back on
' afterwards.
Imports Microsoft.Office.Interop.Excel.XlDirection
Imports Microsoft.Office.Core

Public Class frmArrangeColumns

    Const SettingsType As String = "frmArrangeColumns"

    ''' <summary>
    ''' Shared by every handler; supplies the sheet, the cached column names and endRow, and is
    ''' re-initialized whenever columns change position so later index lookups match the sheet.
    ''' </summary>
    Private wksSchema As New clsWorksheetSchema

    ''' <summary>
    ''' Starts True so selection events raised while the list is first filled are ignored and do not
    ''' scroll Excel or enable buttons.
    ''' </summary>
    Private Initializing As Boolean = True

    ''' <summary>
    ''' Returns False when form setup or schema initialization fails, in which case the list is
    ''' never loaded and the caller should not show the form.
    ''' </summary>
    Public Function Initialize() As Boolean

        If Not adFormInitialize(Me, True) Then Return False

        ' initialize the workbook data and the worksheet schema object

        If Not wksSchema.Init("", "", False, False, True) Then Return False

        ' Buttons stay disabled until the first real selection change, because every action needs
        ' a selected column.
        EnableButtons(False)
        Initializing = True
        AlwaysOnTop(Me, True)
        ' Clearing and refilling the list can raise SelectedIndexChanged; the Initializing flag
        ' makes that handler return at once.
        LoadColumns()
        Initializing = False
        Return True

    End Function

    Private Sub EnableButtons(ByVal bFlag As Boolean)
        cmdMoveUp.Enabled = bFlag
        cmdMoveDown.Enabled = bFlag
        cmdMoveTo.Enabled = bFlag
        cmdFormat.Enabled = bFlag
        cmdAutoFit.Enabled = bFlag
        cmdHide.Enabled = bFlag
        cmdRename.Enabled = bFlag
        cmdDelete.Enabled = bFlag
        cmdAddColumn.Enabled = bFlag
        cmdInsertColumn.Enabled = bFlag
        cmdSplit.Enabled = bFlag
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the schema, one item per data column in sheet order, so index i maps
    ''' to column i + 1. A hidden column gets the " (Hidden)" suffix; for example a hidden column 3
    ''' named Age appears as "Age (Hidden)" at index 2, and cmdRename_Click relies on that suffix.
    ''' </summary>
    Private Sub LoadColumns()
        Dim wksCol As Integer

        lstColumns.Items.Clear()

        For wksCol = 1 To wksSchema.nDataCols()
            ' Hidden state is read from the entire column through the range from row 1 to endRow.
            If wksSchema.Sheet.Range(xlMakeColumnRange(wksCol, 1, wksSchema.endRow)).EntireColumn.Hidden Then
                lstColumns.Items.Add(wksSchema.ColumnName(wksCol) & aaMsg(1825, " (Hidden)"))
            Else
                lstColumns.Items.Add(wksSchema.ColumnName(wksCol))
            End If
        Next
    End Sub

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        adFormDispose(Me, True)

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        DisplayHelpTopic("")

    End Sub

    ''' <summary>
    ''' Moves the selected column one place left. For example, selection 2 is column 3, so
    ''' MoveColumn(3, 2) runs and the selection becomes index 1. The first item cannot move left and
    ''' only beeps.
    ''' </summary>
    Private Sub cmdMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If

        Dim currentCol As Integer
        Dim fromCol As Integer
        Dim toCol As Integer
        Dim selection As Integer

        selection = lstColumns.SelectedIndex

        If selection = -1 Then

            jwMsgBox(aaMsg(1822, "You have not selected a column."), True)
            Return

        ElseIf selection = 0 Then

            Beep()
            Exit Sub

        End If

        currentCol = selection + 1
        toCol = currentCol - 1
        fromCol = currentCol

        xlScreenRefresh(False)

        MoveColumn(fromCol, toCol)


        ' Column order changed, so the schema's cached names are re-read before the list is
        ' rebuilt; if Init fails the list is left as it was.
        If (wksSchema.Init("", "", False, False, True)) Then
            LoadColumns()
            selection = selection - 1
            ' Clamps the selection in case the rebuilt list is shorter than expected.
            If selection < lstColumns.Items.Count Then
                lstColumns.SelectedIndex = selection
            Else
                lstColumns.SelectedIndex = lstColumns.Items.Count - 1
            End If
            lstColumns.Select()

        End If

        xlScreenRefresh(True)
        Me.Select()

    End Sub

    ''' <summary>
    ''' Moves a whole column so it ends up at position toCol, by cutting it and inserting the cut
    ''' cells. Equal positions return early with no change.
    ''' </summary>
    Private Sub MoveColumn(ByVal fromCol As Integer, ByVal toCol As Integer)
        If fromCol = toCol Then Exit Sub

        Dim source As String
        Dim xlPasteRange As String

        source = xlMakeEntireColumnRange(fromCol)

        ' Any Excel error here is shown to the user, and callers always re-read the schema and list
        ' whether or not the move happened.
        Try

            ' Cut and Insert act on Excel's current selection, so the source column and then the
            ' target cell must be selected first.
            wksSchema.Sheet.Columns(source).Select()
            AddinModule.ExcelApp.Selection.cut()

            ' Moving left, inserting at toCol pushes the old toCol right, so from 5 to 2 lands in
            ' column 2. Moving right, the source gap closes during the insert, so from 2 to 5
            ' inserts before column 6 and ends in column 5.
            If fromCol > toCol Then xlPasteRange = xlMakeCellRange(1, toCol) Else xlPasteRange = xlMakeCellRange(1, toCol + 1)

            wksSchema.Sheet.Range(xlPasteRange).Select()
            AddinModule.ExcelApp.Selection.Insert(Shift:=xlToRight)

        Catch e As Exception
            jwMsgBox(e.Message, True)
        End Try


    End Sub

    Private Sub ShowStatus()

    End Sub

    ''' <summary>
    ''' Moves the selected column one place right; for example selection 2 is column 3, so
    ''' MoveColumn(3, 4) runs and the selection becomes index 3. The last item only beeps.
    ''' </summary>
    Private Sub cmdMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If

        Dim currentCol As Integer
        Dim fromCol As Integer
        Dim toCol As Integer
        Dim selection As Integer

        selection = lstColumns.SelectedIndex
        If selection = -1 Then
            jwMsgBox(aaMsg(1822, "You have not selected a column."), True)
            Return

        ElseIf selection = lstColumns.Items.Count - 1 Then
            Beep()
            Exit Sub

        End If

        currentCol = selection + 1
        fromCol = currentCol
        toCol = fromCol + 1

        xlScreenRefresh(False)

        MoveColumn(fromCol, toCol)

        If (wksSchema.Init("", "", False, False, True)) Then
            LoadColumns()
            selection = selection + 1
            If selection < lstColumns.Items.Count Then
                lstColumns.SelectedIndex = selection
            Else
                lstColumns.SelectedIndex = lstColumns.Items.Count - 1
            End If
            lstColumns.Select()
        End If

        xlScreenRefresh(True)
        Me.Select()

    End Sub


    Private Sub cmdMoveTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveTo.Click

        'allows a column to be moved to a new location

        Dim currentCol As Integer
        Dim destCol As Integer
        Dim fromCol As Integer
        Dim selection As Integer
        Dim sTitle As String
        Dim sDestCol As String

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If

        selection = lstColumns.SelectedIndex
        If selection = -1 Then
            jwMsgBox(aaMsg(1822, "You have not selected a column."), True)
            Return
        End If

        currentCol = selection + 1
        fromCol = currentCol

        ' Loops until the user picks a usable "insert before" column or cancels, which
        ' xlSelectColumn reports as 0.
        Do

            sTitle = aaMsg(1829, "Select Destination Column")
            sDestCol = aaMsg(1830, "Insert Before Column")
            destCol = xlSelectColumn(wksSchema.ColNames, sTitle, sDestCol)

            If destCol = 0 Then
                Exit Sub

            ElseIf destCol = fromCol Or destCol = fromCol + 1 Then
                jwMsgBox(aaMsg(1831, "Please choose a different destination column"), True)

            Else
                Exit Do

            End If

        Loop

        xlScreenRefresh(False)
        Dim targetCol As Integer
        ' When moving right the source gap shifts everything left by one, so "before column 6" for
        ' column 2 becomes final position 5. targetCol is that final position as a zero-based list
        ' index.
        If destCol > fromCol Then destCol = destCol - 1
        targetCol = destCol - 1

        MoveColumn(fromCol, destCol)

        If wksSchema.Init("", "", False, False, True) Then
            LoadColumns()
            selection = targetCol
            If selection < lstColumns.Items.Count Then
                lstColumns.SelectedIndex = selection
            Else
                lstColumns.SelectedIndex = lstColumns.Items.Count - 1
            End If
            lstColumns.Select()
        End If


        xlScreenRefresh(True)
        Me.Select()

    End Sub

    ''' <summary>
    ''' Toggles the selected column's hidden state and updates only that list entry; no
    ''' re-initialization is needed because column order is unchanged.
    ''' </summary>
    Private Sub cmdHide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHide.Click

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If

        Dim tf As Boolean
        Dim wasHidden As Boolean
        Dim selection As Integer

        selection = lstColumns.SelectedIndex
        If selection = -1 Then
            jwMsgBox(aaMsg(1822, "You have not selected a column."), True)
            Return
        End If

        wasHidden = wksSchema.Sheet.Range(xlMakeColumnRange(selection + 1, 1, wksSchema.endRow)).EntireColumn.Hidden
        tf = Not wasHidden

        wksSchema.Sheet.Range(xlMakeColumnRange(selection + 1, 1, wksSchema.endRow)).EntireColumn.Hidden = tf

        If tf Then
            lstColumns.Items.Item(selection) = wksSchema.ColumnName(selection + 1) & aaMsg(1825, " (Hidden)")
        Else
            lstColumns.Items.Item(selection) = wksSchema.ColumnName(selection + 1)
        End If

        lstColumns.SelectedIndex = selection
        Me.Select()

    End Sub

    ''' <summary>
    ''' Selects the column's cells from row 2 to endRow, leaving out the header row, then hides this
    ''' form while a control looked up on Excel's first command bar is run. Any error in that lookup
    ''' or run is ignored, and the form is shown again afterwards.
    ''' </summary>
    Private Sub cmdFormat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFormat.Click

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If

        Dim xlCmd As CommandBarControl
        Dim selection As Integer

        selection = lstColumns.SelectedIndex

        If selection = -1 Then
            jwMsgBox(aaMsg(1822, "You have not selected a column."), True)
            Return
        End If

        wksSchema.Sheet.Range(xlMakeColumnRange(selection + 1, 2, wksSchema.endRow)).Select()
        Me.Hide()
        On Error Resume Next
        xlCmd = AddinModule.ExcelApp.CommandBars(1).FindControl(1, 855, , , True)
        If Not xlCmd Is Nothing Then xlCmd.Execute()
        On Error GoTo 0
        Me.Show()
        Me.Select()

    End Sub

    ''' <summary>
    ''' Renames the selected column in both the schema's cached names and the header cell in row 1,
    ''' keeping the hidden suffix on the list entry.
    ''' </summary>
    Private Sub cmdRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRename.Click

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If

        If lstColumns.SelectedIndex = -1 Then
            jwMsgBox(aaMsg(1822, "You have not selected a column."), True)
            Return
        End If


        Dim newName As String

        Dim selection As Integer
        Dim oldName As String
        Dim ipos As Integer

        selection = lstColumns.SelectedIndex

        newName = ""

        Dim currentName As String

        currentName = lstColumns.Items.Item(selection).ToString
        ' Strips the display suffix to recover the stored name; for example "Age (Hidden)" gives
        ' ipos 4 and oldName "Age". ipos > 0 is reused later to put the suffix back.
        ipos = InStr(1, currentName, " (")

        If ipos > 0 Then
            oldName = Mid(currentName, 1, ipos - 1)
        Else
            oldName = currentName
        End If

        Do
            newName = InputBox(aaMsg(1832, "Please enter a new name for this column"),
                aaMsg(1833, "Rename Column"), oldName)

            ' An empty result, which InputBox also returns on Cancel, ends the rename without
            ' changes; invalid names re-prompt.
            If newName = "" Then
                Return
            ElseIf Not xlIsValidColumnName(newName) Then
                jwMsgBox(aaMsg(1828, "Column names must begin with a letter and contain either letters, numbers, the underscore or a dot"), True)
            Else
                Exit Do
            End If
        Loop

        ' From here on, errors in updating the list, schema or sheet are ignored so the remaining
        ' steps still run.
        On Error Resume Next

        xlScreenRefresh(False)

        If ipos > 0 Then
            lstColumns.Items.Item(selection) = newName & aaMsg(1825, " (Hidden)")
        Else
            lstColumns.Items.Item(selection) = newName
        End If

        lstColumns.SelectedIndex = selection

        wksSchema.sColNames(selection + 1) = newName
        wksSchema.Sheet.Cells(1, selection + 1) = newName

        lstColumns.Select()
        xlScreenRefresh(True)
        Me.Select()

    End Sub

    ''' <summary>
    ''' Inserts a new named column before the selected one, so the new column takes the selected
    ''' index and the rest shift right.
    ''' </summary>
    Private Sub cmdInsertColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsertColumn.Click

        ' Note this is dangerous because the column names may be out of sequence

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If

        Dim newName As String
        Dim oldName As String
        Dim selection As Integer

        selection = lstColumns.SelectedIndex

        If selection = -1 Then
            jwMsgBox(aaMsg(1822, "You have not selected a column."), True)
            Return
        End If

        newName = ""
        oldName = ""

        Do
            newName = InputBox(aaMsg(1826, "Please enter a name for the new column"),
                aaMsg(1827, "New Column"), oldName)

            If newName = "" Then
                Return
            ElseIf Not xlIsValidColumnName(newName) Then
                jwMsgBox(aaMsg(1828, "Column names must begin with a letter and contain either letters, numbers, the underscore or a dot"), True)
            Else
                Exit Do
            End If
        Loop

        ' Inserting the entire column shifts the selected column and everything after it one place
        ' right.
        wksSchema.Sheet.Range(xlMakeColumnRange(selection + 1, 1, wksSchema.endRow)).EntireColumn.Insert()

        ' Only the header cell is written; the rest of the new column stays empty.
        wksSchema.Sheet.Cells(1, selection + 1) = newName

        If wksSchema.Init("", "", False, False, True) Then
            LoadColumns()

            If selection < lstColumns.Items.Count Then
                lstColumns.SelectedIndex = selection
            Else
                lstColumns.SelectedIndex = lstColumns.Items.Count - 1
            End If

            lstColumns.Select()
        End If

        Me.Select()

    End Sub

    ''' <summary>
    ''' Autofits the width of the selected column as a whole.
    ''' </summary>
    Private Sub cmdAutoFit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAutoFit.Click

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If

        Dim selection As Integer

        selection = lstColumns.SelectedIndex

        If selection = -1 Then
            jwMsgBox(aaMsg(1822, "You have not selected a column."), True)
            Return
        End If

        wksSchema.Sheet.Range(xlMakeColumnRange(selection + 1, 1, wksSchema.endRow)).EntireColumn.AutoFit()

        Me.Select()


    End Sub

    ''' <summary>
    ''' Deletes the selected column after a Yes/No confirmation, then autofits all remaining columns
    ''' over rows 1 to endRow.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If

        Dim selection As Integer

        selection = lstColumns.SelectedIndex

        If selection = -1 Then
            jwMsgBox(aaMsg(1822, "You have not selected a column."), True)
            Return
        End If

        If MsgBox(aaMsg(1823, "Are you sure?"), MsgBoxStyle.YesNo, aaMsg(1824, "Confirm")) =
            MsgBoxResult.No Then
            Return
        End If

        xlScreenRefresh(False)

        wksSchema.Sheet.Columns(selection + 1).Delete()

        If wksSchema.Init("", "", False, False, True) Then
            wksSchema.Sheet.Range(xlMakeRange(1, 1, wksSchema.endRow, wksSchema.endCol)).Columns.AutoFit()
            LoadColumns()
            ' Deleting the last column leaves the index one past the end; for example with 5
            ' columns, deleting index 4 leaves 4 items and index 3 is selected.
            If selection < lstColumns.Items.Count Then
                lstColumns.SelectedIndex = selection
            Else
                lstColumns.SelectedIndex = lstColumns.Items.Count - 1
            End If
            lstColumns.Select()
        End If

        xlScreenRefresh(True)
        Me.Select()

    End Sub

    ''' <summary>
    ''' Hands off to the "SplitColumn" action through the add-in dispatcher, then closes this dialog
    ''' with an OK result; no list selection is required.
    ''' </summary>
    Private Sub cmdSplit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSplit.Click

        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Return
        End If
        ' Sets the shared gModalFormDone flag before dispatching.
        gModalFormDone = True
        xlAddinDispatch("SplitColumn", "Split Columns", True, True)
        Call cmdDone_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Scrolls Excel so the selected column sits about five columns from the window's left edge,
    ''' then selects its header cell. For example index 9 is column 10, giving R1C5; index 2 gives 3
    ''' - 5 = -2, clamped to column 1. Any error is swallowed.
    ''' </summary>
    Private Sub lstColumns_SelectedIndexChanged(ByVal sender As System.Object,
            ByVal e As System.EventArgs) Handles lstColumns.SelectedIndexChanged

        If Initializing Then Exit Sub

        Try
            Dim scrollTo As Integer
            scrollTo = lstColumns.SelectedIndex + 1
            scrollTo = scrollTo - 5
            If scrollTo <= 0 Then scrollTo = 1

            EnableButtons(True)

            ' Goto with an R1C1 reference and scroll set to True puts that cell at the top-left of
            ' the window.
            AddinModule.ExcelApp.Goto("R1C" & scrollTo, True)
            wksSchema.Sheet.Range(xlMakeCellRange(1, lstColumns.SelectedIndex + 1)).Select()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the calculated-columns form, then closes this dialog with an OK result.
    ''' </summary>
    Private Sub cmdAddColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddColumn.Click

        xlaShowForm("AddCalculatedColumns", False, True, True, Nothing)
        Call cmdDone_Click(sender, e)
    End Sub
End Class
