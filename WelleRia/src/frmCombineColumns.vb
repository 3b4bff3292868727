' Builds a new worksheet column from an ordered list of existing columns and quoted literal
' separators, or, in debit/credit mode, folds two numeric columns into one signed amount.
' Initialize fills the source list from wksSchema and restores the last separator, and must run
' before the form is used. The list buttons edit lstOutputColumn, and EnableControls keeps the
' buttons in step with its selection. cmdDone_Click copies every item's values into a
' row-by-column array, combines each row, and creates the column. It then saves the separator,
' records a script and closes with OK.
Option Strict Off
Option Explicit On

Public Class frmCombineColumns
    Private Const SettingsType As String = "CombineColumns"

    Private nRequiredFields As Integer
    Private RequiredFields As Object
    Private Initializing As Boolean = True

    Public Function Initialize() As Boolean

        RequiredFields = New Object(xlaMaxCols) {}

        ' Either setup step failing returns False before the source list is filled.
        If Not adFormInitialize(Me, True) Then Initialize = False : Exit Function

        If Not wksSchema.Init("", "", False, False, True) Then Initialize = False : Exit Function

        lstColumns.Items.Clear()
        ' Columns are listed in schema order, so list index i holds column i + 1.
        For i As Integer = 1 To wksSchema.nDataCols
            lstColumns.Items.Add(wksSchema.ColumnName(i, False))
        Next i

        ' Setting SelectedIndex to 0 on an empty list raises an error, so errors are ignored for
        ' this one line.
        On Error Resume Next
        lstColumns.SelectedIndex = 0
        On Error GoTo 0
        ' Restores the separator that cmdDone_Click saves after a successful run, or empty if none
        ' was saved.
        txtSeparator.Text = xlaGetSetting("Settings", "CombineColumnSeparator", "", False)

        EnableControls()
        Initializing = False

        Initialize = True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click

        ShowSettingsMenu(Me, SettingsType)

    End Sub

    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

    ''' <summary>
    ''' gMacroRecord is set only while the form load, list control and Done click are emitted, and
    ''' is cleared before ScriptEmitFinit.
    ''' </summary>
    Private Sub EmitScript()

        Dim list As String

        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")
        list = "lstColumns"
        ScriptEmitFormControls(Me, list, False)

        ScriptEmitButtonClick("Done")

        gMacroRecord = False

        ScriptEmitFinit("", False)

    End Sub

    ''' <summary>
    ''' Remove needs a selection, Up needs one past the first item and Down one before the last. For
    ''' example, with three items and index 2 selected, Down is disabled. In debit mode the
    ''' separator controls are disabled because cmdDone_Click rejects quoted items there.
    ''' </summary>
    Private Sub EnableControls()

        cmdRemove.Enabled = (lstOutputColumn.SelectedIndex <> -1) And (lstOutputColumn.Items.Count > 0)
        cmdMoveUp.Enabled = (lstOutputColumn.SelectedIndex > 0)
        cmdMoveDown.Enabled = (lstOutputColumn.SelectedIndex <> -1) And (lstOutputColumn.SelectedIndex < lstOutputColumn.Items.Count - 1)

        cmdAddSep.Enabled = (Not chkDebits.Checked)
        txtSeparator.Enabled = (Not chkDebits.Checked)

    End Sub

    Private Sub lstOutputColumn_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstOutputColumn.DoubleClick

        cmdRemove_Click(sender, e)

    End Sub

    Private Sub lstOutputColumn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOutputColumn.SelectedIndexChanged
        EnableControls()
    End Sub

    Private Sub lstColumns_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstColumns.DoubleClick

        cmdAdd_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Swaps the selected item with the next one and moves the selection with it, so repeated
    ''' clicks walk the item downward.
    ''' </summary>
    Private Sub cmdMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click

        Dim i As Integer
        Dim selt As Object

        i = lstOutputColumn.SelectedIndex

        If (i < lstOutputColumn.Items.Count - 1) Then
            selt = lstOutputColumn.Items(i)
            lstOutputColumn.Items(i) = lstOutputColumn.Items(i + 1)
            lstOutputColumn.Items(i + 1) = selt
            lstOutputColumn.SelectedIndex = i + 1
        End If

        EnableControls()

    End Sub

    ''' <summary>
    ''' Mirror of cmdMoveDown_Click: swaps with the previous item and keeps the moved item selected.
    ''' </summary>
    Private Sub cmdMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click

        Dim i As Integer
        Dim selt As Object

        i = lstOutputColumn.SelectedIndex

        If (i > 0) Then
            selt = lstOutputColumn.Items(i)
            lstOutputColumn.Items(i) = lstOutputColumn.Items(i - 1)
            lstOutputColumn.Items(i - 1) = selt
            lstOutputColumn.SelectedIndex = i - 1
        End If

        EnableControls()

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        If (lstColumns.SelectedIndex < 0) Then Beep() : Exit Sub

        ' With nothing selected the column is appended. Otherwise it is inserted just after the
        ' selection, e.g. selection at 1 puts it at 2.
        If (lstOutputColumn.SelectedIndex < 0) Then
            lstOutputColumn.Items.Add(lstColumns.Text)
        Else
            lstOutputColumn.Items.Insert(lstOutputColumn.SelectedIndex + 1, lstColumns.Text)
        End If

        lstOutputColumn.SelectedIndex = lstOutputColumn.Items.Count - 1

        EnableControls()

    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click

        Dim i As Integer

        i = lstOutputColumn.SelectedIndex

        ' An empty selection beeps instead of removing anything.
        If (i < 0) Then Beep() : Exit Sub

        lstOutputColumn.Items.RemoveAt((lstOutputColumn.SelectedIndex))

        ' Keeps the selection at the same position, or on the new last item if the last one was
        ' removed. For example, removing index 2 of three leaves two items with index 1 selected.
        ' When the list becomes empty, this sets -1.
        If (i >= lstOutputColumn.Items.Count) Then
            lstOutputColumn.SelectedIndex = lstOutputColumn.Items.Count - 1
        Else
            lstOutputColumn.SelectedIndex = i
        End If

        EnableControls()

    End Sub

    Private Sub cmdAddSep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSep.Click

        ' An empty separator is refused because it would add nothing to the combined text.
        If txtSeparator.Text = "" Then
            jwMsgBox(aaMsg(3151, "No separator specified", False), True) : Exit Sub
        End If

        If (lstOutputColumn.SelectedIndex < 0) Then
            ' Separators are stored wrapped in double quotes. cmdDone_Click relies on that leading
            ' quote to tell them from column names.
            lstOutputColumn.Items.Add("""" & txtSeparator.Text & """")
        Else
            lstOutputColumn.Items.Insert(lstOutputColumn.SelectedIndex + 1, """" & txtSeparator.Text & """")
        End If

        lstOutputColumn.SelectedIndex = lstOutputColumn.Items.Count - 1

        EnableControls()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click

        Dim rInput As Object
        Dim rOutput As Object
        Dim aValue As Object

        Dim col As String
        Dim colno As Integer
        Dim n As Integer
        Dim ncols As Integer
        Dim s As String
        Dim sep As String

        ' Stops before reading any values if the schema's worksheet is no longer open.
        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If

        ' get the number of items selected
        ncols = lstOutputColumn.Items.Count

        If ncols < 1 Then
            jwMsgBox(aaMsg(2476, "You did not select an item.", False), True) : Exit Sub
        End If

        If chkDebits.Checked Then
            ' Debit mode needs exactly two items, debit first and credit second, and neither may
            ' be a quoted separator.
            If ncols <> 2 Then
                jwMsgBox(aaMsg(3152, "You must select the debit and then credit field. Separators are not permitted.", False), True) : Exit Sub
            End If

            If (InStr(lstOutputColumn.Items(0).ToString, """") > 0) Or (InStr(lstOutputColumn.Items(1).ToString, """") > 0) Then
                jwMsgBox(aaMsg(3152, "You must select the debit and then credit field. Separators are not permitted.", False), True) : Exit Sub
            End If
        End If

        sep = txtSeparator.Text

        ' Builds the description handed to CreateColumn: the app name and title, then the item
        ' list joined by ", ", ending with "//".
        s = THISAPP & " " & aaMsg(2956, "Combine Columns", False) & vbLf

        s = s & aaMsg(2958, "Columns", False) & ": "
        For n = 1 To ncols
            col = lstOutputColumn.Items(n - 1).ToString
            s = s + col
            If n < ncols Then s = s + ", "
        Next n
        s = s & vbLf
        s = s + "//"

        ' get column references into a local array
        rInput = xlCreateRangeArray(wksSchema.nRows, lstOutputColumn.Items.Count)

        ' create a new column
        rOutput = xlCreateRangeArray(wksSchema.nRows, 1)
        ' Row 1 of the output carries the header name. Data rows start at 2, which is where the
        ' combining loop begins.
        rOutput(1, 1) = "CombinedColumns"

        ' The first progress phase counts items gathered (0 to ncols). The second counts rows
        ' against endRow.
        UpdateStatusPC(aaMsg(2959, "Processing...", False), 0, ncols, "")

        ' On Error GoTo CombineFailed stays in force to the end of this handler, so it also covers the
        ' combining loop below.
        On Error GoTo CombineFailed
        For n = 1 To ncols

            col = lstOutputColumn.Items(n - 1).ToString

            If col.StartsWith("""") Then
                ' a separator
                For i As Long = 1 To wksSchema.nRows
                    ' Mid strips the surrounding quotes. For example, a stored item of
                    ' quote-dash-quote yields "-" repeated on every row.
                    rInput(i, n) = Mid(col, 2, Len(col) - 2)
                Next i
            Else
                ' Each named column's values are read as a one-column array indexed (row, 1) and
                ' copied into column n of rInput.
                colno = wksSchema.ColumnNumber(col, True)

                ' get its values into a local array
                aValue = wksSchema.ColumnValues(colno, 0, 0)

                For i As Long = 1 To wksSchema.nRows
                    rInput(i, n) = aValue(i, 1)
                Next i
            End If

        Next n

        UpdateStatusPC(aaMsg(2960, "Combining...", False), 0, wksSchema.endRow, "")

        For row As Integer = 2 To wksSchema.nRows

            ' Progress is refreshed only every xlaStatusFrequency(endRow) rows to limit status
            ' updates.
            If row Mod xlaStatusFrequency(wksSchema.endRow) = 0 Then UpdateStatusPC(aaMsg(2960, "Combining...", False), row, wksSchema.endRow, "")

            If chkDebits.Checked Then
                ' Both values nonzero keeps their raw sum. For example, 40 and -10 give 30. Only a
                ' debit gives its absolute value, so -40 gives 40. Only a credit gives its negated
                ' absolute value, so 25 gives -25. Neither gives 0.
                If (Math.Abs(rInput(row, 1)) > 0) And (Math.Abs(rInput(row, 2)) > 0) Then
                    aValue = rInput(row, 1) + rInput(row, 2)
                Else
                    If (Math.Abs(rInput(row, 1)) > 0) Then
                        aValue = Math.Abs(rInput(row, 1))
                    ElseIf (Math.Abs(rInput(row, 2)) > 0) Then
                        aValue = Math.Abs(rInput(row, 2)) * -1
                    Else
                        aValue = 0.0#
                    End If
                End If
            Else
                ' Concatenates every item's value for the row in list order. For example, "A",
                ' "-", "B" gives "A-B".
                aValue = ""
                For c As Integer = 1 To ncols
                    aValue = aValue & rInput(row, c)
                Next c
            End If

            rOutput(row, 1) = aValue
        Next row

        ' create a column to hold the results
        wksSchema.CreateColumn("CombinedColumns", -1, s, rOutput, "")

        ' The separator is saved only after the column exists, so a failed run does not change the
        ' value Initialize restores.
        xlaSaveSetting("Settings", "CombineColumnSeparator", txtSeparator.Text)

        EmitScript()

        oResources.SetCurrentSheet("")

        ' indicate a successful operation
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
        ' Exit Sub keeps a successful run from falling into the error handler.
        Exit Sub

' Any error after the handler is set shows its description. DialogResult is not set to OK and the
' form stays open.
CombineFailed:
        jwMsgBox(Err.Description, True)

    End Sub

End Class
