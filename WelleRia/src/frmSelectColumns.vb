' Dialog for picking columns from a caller-supplied name array, in one of two modes: a
' single-choice list or a checked list for several columns. The caller runs Initialize or
' InitializeMultiSelect, sets bMultiSelect to match, then shows the form. On Done, the choice is
' written to the shared xlSelectedColumns, xlSelectedColumnsCount and xlSelectedColumn, and
' DialogResult becomes OK only when the choice is valid.
Imports C1.Win.C1FlexGrid


Friend Class frmSelectColumns
#Region "Interface"
    Const SettingsType As String = "SelectColumns"
    Private Initializing As Boolean = True

    Private wksSchema As New clsWorksheetSchema

    ''' <summary>
    ''' cmdDone_Click and cmdClear_Click pick their mode from this flag, not from whichever
    ''' initializer ran.
    ''' </summary>
    Public bMultiSelect As Boolean

    Public Function Initialize(ByVal Cols() As String) As Boolean
        If Not adFormInitialize(Me, True) Then Return False
        If Not wksSchema.Init("", "", False, False, True) Then Return False

        chklstColumns.Visible = False
        cmdClear.Visible = False
        cmdCancel.Top = cmdClear.Top
        lstColumns.Height = Frame1.Height - lstColumns.Top * 1.5
        lstColumns.Items.Clear()

        ' Cols is treated as 1-based and element 0 is skipped, so list index k holds Cols(k + 1).
        For j = 1 To Cols.GetUpperBound(0)
            lstColumns.Items.Add(Cols(j))
        Next

        lstColumns.SelectedIndex = 0

        Initializing = False
        Return True
    End Function

    Public Function InitializeMultiSelect(ByVal Cols() As String, ByVal selCols() As Boolean) As Boolean
        If Not adFormInitialize(Me, False) Then Return False

        xlSelectedColumnsCount = 0

        lstColumns.Visible = False
        chklstColumns.Top = lstColumns.Top
        chklstColumns.Height = Frame1.Height - lstColumns.Top * 1.5
        chklstColumns.Items.Clear()

        Dim upper As Integer = UBound(Cols)
        For j = 1 To upper
            chklstColumns.Items.Add(Cols(j))
            ' selCols uses the same 1-based indexing as Cols, so it needs at least UBound(Cols) +
            ' 1 elements.
            chklstColumns.SetItemChecked(chklstColumns.Items.Count - 1, selCols(j))
        Next

        chklstColumns.SelectedIndex = 0

        Initializing = False
        Return True

    End Function
#End Region

#Region "Form Event Handlers"

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        If bMultiSelect Then
            xlSelectedColumnsCount = 0
            For i = 1 To chklstColumns.Items.Count
                ' xlSelectedColumns is filled 1-based to line up with Cols. If items 2 and 4 are
                ' checked, the count becomes 2 and xlSelectedColumn becomes 2, the first checked
                ' item.
                xlSelectedColumns(i) = chklstColumns.GetItemChecked(i - 1)
                If chklstColumns.GetItemChecked(i - 1) Then
                    xlSelectedColumnsCount += 1
                    If xlSelectedColumnsCount = 1 Then xlSelectedColumn = i
                End If

            Next i
            ' The form stays open, so the user can check a column or cancel.
            If xlSelectedColumnsCount = 0 Then
                jwMsgBox(aaMsg(2312, "You have not selected a column", False), True)
                Exit Sub
            End If
        Else
            If lstColumns.SelectedIndex < 0 Then
                jwMsgBox(aaMsg(2313, "You must select a single column", False), True)
                Exit Sub
            End If
            ' Only the single-select path checks that the worksheet is still open, using the
            ' schema set up in Initialize.
            If Not wksSchema.IsSheetOpen Then
                jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
                Exit Sub
            End If

            xlSelectedColumnsCount = 1
            ' Maps back to the Cols index; for example, the third item (index 2) gives 3.
            xlSelectedColumn = lstColumns.SelectedIndex + 1

        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        If bMultiSelect Then
            For i As Integer = 0 To chklstColumns.Items.Count - 1
                chklstColumns.SetItemChecked(i, False)
            Next i
        End If
    End Sub
    Private Sub lstColumns_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstColumns.DoubleClick
        cmdDone_Click(sender, e)
    End Sub
#End Region

End Class
