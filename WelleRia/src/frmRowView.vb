' Shows the Excel row that holds the current selection as a transposed grid with one grid row per
' sheet column. Each grid row lists the column letter, an optional header taken from a chosen
' sheet row, the value, the formula, and the type with its number format. Initialize restores
' saved options and builds the headings, then UpdateRowView reads the selection and used range
' into the shared Range, Row, Col and nCols fields before UpdateGrid paints them. Option handlers
' either repaint or only resize columns, and moving within the grid moves Excel's selection to the
' matching column.
Imports Microsoft.Office.Interop
Public Class frmRowView

    Const SettingsType = "frmRowView"

    ''' <summary>
    ''' Grid column indexes; grid row 0 holds the headings, so grid row c shows sheet column c.
    ''' </summary>
    Private Const AddressCol As Integer = 0
    Private Const NameCol As Integer = 1
    Private Const ValueCol As Integer = 2
    Private Const FormulaCol As Integer = 3
    Private Const TypeCol As Integer = 4
    ''' <summary>
    ''' Pixel cap for the address column, also used as the smallest client width that Resize will
    ''' lay out.
    ''' </summary>
    Private Const MaxAddressColumnWidth As Integer = 180
    ''' <summary>
    ''' Stays True until Initialize has painted the grid. Handlers fired by loading saved options
    ''' then skip work that needs Sheet, and filling the grid does not move Excel's selection.
    ''' </summary>
    Private Initializing As Boolean = True

    Private Range As Excel.Range = Nothing
    Private Sheet As Excel.Worksheet = Nothing
    Private Book As Excel.Workbook = Nothing
    Private ColumnNameRange As Excel.Range = Nothing
    ''' <summary>
    ''' Header row values: a 2-D array when the row spans several cells, or a single value when
    ''' nCols is 1.
    ''' </summary>
    Private ColumnNames As Object

    Private Row As Integer = 0
    Private Col As Integer = 0
    ''' <summary>
    ''' Last used column, UsedRange.Column + Columns.Count - 1; a used range of C:F gives 3 + 4 - 1
    ''' = 6, so columns A to F are listed.
    ''' </summary>
    Private nCols As Integer = 0

    ''' <summary>
    ''' Returns False and leaves the form unfilled if shared setup fails. Options are loaded before
    ''' the first paint so it honours them, and Initializing is cleared last.
    ''' </summary>
    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me, False) Then Return False
        RestoreFormPosition(Me, True)

        chkAlwaysOnTop.Checked = xlaGetSettingChecked("Settings", "RowViewAlwaysOnTop", True)
        chkShowFormulas.Checked = xlaGetSettingChecked("Settings", "RowViewShowFormulas", True)
        chkShowFormats.Checked = xlaGetSettingChecked("Settings", "RowViewShowFormats", True)
        chkColumnNames.Checked = xlaGetSettingChecked("Settings", "RowViewShowColumnNames", False)
        ' NumericUpDown.Value is Decimal, hence CDec.
        nudColumnNameRow.Value = CDec(xlaGetSetting("Settings", "RowViewColumnNamesInRow", 1, True))

        'Never open non-modally off-top, or always on-top:
        AlwaysOnTop(Me, chkAlwaysOnTop.Checked)

        InitGrid()
        UpdateRowView()
        Initializing = False

        Return True
    End Function

    ''' <summary>
    ''' Saves the same five options Initialize reads, then clears bRowViewOpen and refreshes the
    ''' menu and ribbon checkbox so they show the view as closed.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        xlaSaveSettingChecked("Settings", "RowViewAlwaysOnTop", chkAlwaysOnTop.Checked)
        xlaSaveSettingChecked("Settings", "RowViewShowFormulas", chkShowFormulas.Checked)
        xlaSaveSettingChecked("Settings", "RowViewShowFormats", chkShowFormats.Checked)
        xlaSaveSettingChecked("Settings", "RowViewShowColumnNames", chkColumnNames.Checked)
        xlaSaveSetting("Settings", "RowViewColumnNamesInRow", nudColumnNameRow.Value)
        SaveFormPosition(Me, True)
        bRowViewOpen = False
        oResources.UpdateCheckboxMenus()
        oAddin.InvalidateRibbonControl("adRowViewCheckbox")
    End Sub
    '
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        oResources.SetCurrentSheet("")
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()


    End Sub

    Private Sub chkAlwaysOnTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlwaysOnTop.CheckedChanged
        xlaSaveSettingChecked("Settings", "RowViewAlwaysOnTop", chkAlwaysOnTop.Checked)
        AlwaysOnTop(Me, chkAlwaysOnTop.Checked)
    End Sub

    ''' <summary>
    ''' Also runs on Shown so the first layout fits. Minimized or very small windows are skipped,
    ''' where the subtractions below could give negative sizes.
    ''' </summary>
    Private Sub frmRowView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.Shown
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub
        If Me.ClientSize.Height <= 80 Then Exit Sub
        If Me.ClientSize.Width <= MaxAddressColumnWidth Then Exit Sub

        ' Gives equal left and right margins and puts the options box below the grid, separated by
        ' a gap equal to the grid's top offset.
        Me.GroupBoxGrid.Width = Me.ClientSize.Width - Me.GroupBoxGrid.Left * 2
        Me.GroupBoxGrid.Height = Me.ClientSize.Height - Me.GroupBoxOptions.Height - Me.GroupBoxGrid.Top * 3
        Me.Grid.Width = Me.GroupBoxGrid.Width - Me.Grid.Left * 2
        Me.Grid.Height = Me.GroupBoxGrid.Height - Me.Grid.Top * 2
        Me.GroupBoxOptions.Top = Me.GroupBoxGrid.Top + Me.GroupBoxGrid.Height + Me.GroupBoxGrid.Top
        Me.GroupBoxOptions.Width = Me.GroupBoxGrid.Width

    End Sub

    ''' <summary>
    ''' Leaves the display unchanged while screen updating is off or bSelectingWorksheet is set.
    ''' Under Resume Next, a failed Excel call lets later steps run on whatever the fields already
    ''' hold.
    ''' </summary>
    Sub UpdateRowView()

        On Error Resume Next

        If Not AddinModule.ExcelApp.ScreenUpdating Then Exit Sub
        If bSelectingWorksheet Then Exit Sub

        Book = AddinModule.ExcelApp.ActiveWorkbook
        If Book Is Nothing Then Exit Sub
        Sheet = AddinModule.ExcelApp.ActiveSheet
        If Sheet Is Nothing Then Exit Sub
        Range = AddinModule.ExcelApp.Selection ' Do not use oResources because this may refer to a selected chart which does not have a .Range
        If Range Is Nothing Then Exit Sub

        ' Row and Col come from the selection's top-left cell.
        Row = Range.Row
        Col = Range.Column
        nCols = Sheet.UsedRange.Column + Sheet.UsedRange.Columns.Count - 1
        ' Widens to the whole row from column 1 to nCols; a selection at D5 with nCols 6 becomes
        ' A5:F5.
        Range = Sheet.Range(xlMakeRange(Row, 1, Row, nCols))
        If chkColumnNames.Checked Then
            ' Decimal to Integer; the header row may be any row, even below the viewed one.
            Dim r As Integer = nudColumnNameRow.Value
            ColumnNameRange = Sheet.Range(xlMakeRange(r, 1, r, nCols))
            ColumnNames = ColumnNameRange.Value
        End If

        UpdateGrid()
        UpdateStatusText()

    End Sub

    Private Sub UpdateStatusText()
        'Show the sheet in the form title and the current row in the groupbox title:
        Me.Text = aaMsg(3384, "Row View", False) + ": " + Sheet.Name
        ' Formats the row with a thousands separator, so 12345 shows as 12,345 under an English
        ' locale.
        Me.GroupBoxGrid.Text = aaMsg(3316, "Row", False) + ": " + Format(Row, xlLocaleFormat("#,###"))
    End Sub

    Private Sub InitGrid()
        ' Autosized columns are capped at 80% of the grid width.
        Grid.Cols.MaxSize = Grid.Width * 0.8
        Grid.Cols(AddressCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        Grid.Cols(NameCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        Grid.Cols(ValueCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        Grid.Cols(FormulaCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        Grid.Cols(TypeCol).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        SetGridTextMatrix(0, AddressCol, aaMsg(2429, "Column", False))
        SetGridTextMatrix(0, NameCol, aaMsg(2111, "Name", False))
        SetGridTextMatrix(0, ValueCol, aaMsg(2045, "Value", False))
        SetGridTextMatrix(0, FormulaCol, aaMsg(2009, "Formula", False))
        SetGridTextMatrix(0, TypeCol, aaMsg(3389, "Type/Format", False))
    End Sub

    ''' <summary>
    ''' Needs UpdateRowView to have set Range, nCols and Col first. Row 0 stays the heading row, so
    ''' the count is nCols + 1.
    ''' </summary>
    Private Sub UpdateGrid()

        On Error Resume Next

        Grid.EndUpdate()
        Grid.BeginUpdate()
        Grid.Rows.Count = nCols + 1

        ' Get the value array once from the range to avoid multiple calls to excel which slow things down a lot
        ' There can be no calls to excel at all while excel is busy erasing the undo stack or you get a real crash

        Dim RowValues = Range.Value
        Dim RowFormula = Range.Formula

        For c As Integer = 1 To nCols
            SetGridTextMatrix(c, AddressCol, xlColumnLetter(c))
            If chkColumnNames.Checked Then
                Err.Clear()
                ' A one-cell range returns a plain value, not an array, so indexing it raises an
                ' error and the plain value is used instead.
                Dim cn = ColumnNames(1, c)
                If Err.Number Then cn = ColumnNames
                SetGridTextMatrix(c, NameCol, cn)
            End If
            Err.Clear()
            Dim v = RowValues(1, c)
            If Err.Number Then v = RowValues
            SetGridTextMatrix(c, ValueCol, v)
            Err.Clear()
            Dim f = RowFormula(1, c)
            If Err.Number Then f = RowFormula
            SetGridTextMatrix(c, FormulaCol, f)

            Err.Clear()
            Dim Typ As String = ""
            ' Empty cells arrive as Nothing.
            If v Is Nothing Then
                Typ = aaMsg(2951, "Blank", False)   'We use 'Blank' for Null values.
            Else
                ' For example, "Double" for numbers or "String" for text.
                Typ = TypeName(v)
            End If
            ' Read per cell, one Excel call for each column.
            Dim Fmt As String = Range.Cells(1, c).NumberFormat
            SetGridTextMatrix(c, TypeCol, Typ + "/" + Fmt)
        Next

        Grid.AutoSizeCol(AddressCol)

        If chkColumnNames.Checked Then
            Grid.AutoSizeCol(NameCol)
        Else
            ' Width 0 hides the column without clearing its contents; the formula and type columns
            ' follow the same pattern.
            Grid.Cols(NameCol).Width = 0
        End If
        ' Applied after autosizing so long column letters or wide fonts cannot widen it past the
        ' cap.
        If Grid.Cols(AddressCol).Width > MaxAddressColumnWidth Then Grid.Cols(AddressCol).Width = MaxAddressColumnWidth
        Grid.AutoSizeCol(ValueCol)

        If chkShowFormulas.Checked Then
            Grid.AutoSizeCol(FormulaCol)
        Else
            Grid.Cols(FormulaCol).Width = 0
        End If

        If chkShowFormats.Checked Then
            Grid.AutoSizeCol(TypeCol)
        Else
            Grid.Cols(TypeCol).Width = 0
        End If

        Grid.Row = Col ' We set the grid row to the current column in the Excel sheet...so it's a good match in case the grid is only displaying the formula column.
        Grid.EndUpdate()
    End Sub

    ''' <summary>
    ''' Writes one cell and discards any error, such as an index outside the grid.
    ''' </summary>
    Private Sub SetGridTextMatrix(ByVal r As Integer, ByVal c As Integer, ByVal v As Object)
        Try
            Grid.Rows(r).Item(c) = v
        Catch ex As System.Exception
            Dim msg = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Only widths change; UpdateGrid always fills formulas and types, so showing them needs no
    ''' repaint.
    ''' </summary>
    Private Sub chkShowFormulas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowFormulas.CheckedChanged
        If chkShowFormulas.Checked Then
            Grid.AutoSizeCol(FormulaCol)
        Else
            Grid.Cols(FormulaCol).Width = 0
        End If
    End Sub

    Private Sub chkShowFormats_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowFormats.CheckedChanged
        If chkShowFormats.Checked Then
            Grid.AutoSizeCol(TypeCol)
        Else
            Grid.Cols(TypeCol).Width = 0
        End If
    End Sub

    ''' <summary>
    ''' Reloads header values from the current row number only when turned on; turning it off just
    ''' repaints, which hides the name column. Errors are ignored.
    ''' </summary>
    Private Sub chkColumnNames_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkColumnNames.CheckedChanged
        If Initializing Then Exit Sub
        Try
            If chkColumnNames.Checked Then
                Dim r As Integer = nudColumnNameRow.Value
                ColumnNameRange = Sheet.Range(xlMakeRange(r, 1, r, nCols))
                ColumnNames = ColumnNameRange.Value
            End If
            UpdateGrid()
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Changing the header row re-reads it only while column names are shown; otherwise it only
    ''' repaints.
    ''' </summary>
    Private Sub nudColumnNameRow_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudColumnNameRow.ValueChanged
        If Initializing Then Exit Sub
        Try
            If chkColumnNames.Checked Then
                Dim r As Integer = nudColumnNameRow.Value
                ColumnNameRange = Sheet.Range(xlMakeRange(r, 1, r, nCols))
                ColumnNames = ColumnNameRange.Value
            End If
            UpdateGrid()
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Because grid row c matches sheet column c, choosing grid row 4 sends Excel to column D of
    ''' the selected row.
    ''' </summary>
    Private Sub Grid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.RowColChange
        If Initializing Then Exit Sub

        Try
            Dim r, c As Integer
            Dim CurrentRange As Excel.Range = AddinModule.ExcelApp.Selection
            If CurrentRange Is Nothing Then Exit Sub

            r = CurrentRange.Row
            c = Grid.Row
            ' The heading row is ignored, and no jump happens when Excel is already on that
            ' column. The True argument makes Goto scroll so the cell is at the window's top-left.
            If c > 0 AndAlso c <> CurrentRange.Column Then AddinModule.ExcelApp.Goto(xlRC(r, c), True)
        Catch ex As System.Exception
        End Try
    End Sub

End Class
