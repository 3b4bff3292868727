' Lists the current Excel selection cell by cell in a flex grid, with each selected column shown
' as a block of six grid columns: worksheet row, value, type name of the value, decimal count,
' formula and local number format. Initialize restores the window settings and calls LoadGrid.
' LoadGrid reads the selection's values and formulas in bulk, trims the size to the used range and
' to 30,000 rows, and writes each cell through SetGridTextMatrix. wksSchema is set up again on
' every load and supplies the column names and column types. The loaded grid can then be copied to
' a new worksheet or the clipboard, or reloaded using Value2.
Imports C1.Win.C1FlexGrid
Imports Excel = Microsoft.Office.Interop.Excel

Public Class frmCellValues
    ''' <summary>
    ''' Offsets inside one six-column block, which starts at (col - 1) * nColsPerCell; for the
    ''' second selected column, the value lands in grid column 6 + 1 = 7. NameCol and ValueCol share
    ''' offset 1 because the header row puts the column name above the values.
    ''' </summary>
    Private Const RowNumberCol As Integer = 0
    Private Const NameCol As Integer = 1
    Private Const ValueCol As Integer = 1
    Private Const TypeCol As Integer = 2
    Private Const DecsCol As Integer = 3
    Private Const FormulaCol As Integer = 4
    Private Const FormatCol As Integer = 5

    Private Const nColsPerCell As Integer = 6

    Private Const SettingsType As String = "frmCellValues"

    ''' <summary>
    ''' Indexed by worksheet column number in iColTypes and ColumnName, so selection column col maps
    ''' to col - 1 + Rng.Column.
    ''' </summary>
    Private wksSchema As New clsWorksheetSchema
    Private Initializing As Boolean = True

    ''' <summary>
    ''' Returns False without loading anything if adFormInitialize fails. chkUseValue2 is only
    ''' visible when bVBIDE is set.
    ''' </summary>
    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me, False) Then
            Return False
        End If

        Call RestoreFormPosition(Me, True)

        Me.chkAlwaysOnTop.Checked = xlaGetSettingChecked("Settings", "ColumPropertiesAlwaysOnTop", True)

        chkUseValue2.Visible = bVBIDE
        AlwaysOnTop(Me, chkAlwaysOnTop.Checked)
        Call LoadGrid(False)
        Initializing = False
        Return True
    End Function

    ''' <summary>
    ''' Keeps the header row 0, so the AddItem calls in LoadGrid number the data rows from 1.
    ''' </summary>
    Private Sub ClearGrid()

        Grid.Clear()
        Do While Grid.Rows.Count > 1
            Grid.Rows.Remove(1)
        Loop
    End Sub
    ''' <summary>
    ''' bExcelEvent only suppresses the "column names" message. The 30,000-row warning is shown
    ''' either way.
    ''' </summary>
    Public Sub LoadGrid(ByVal bExcelEvent As Boolean)
        Dim col As Integer
        Dim r As Integer
        Dim NFormat As Object
        Dim NFormatL As Object
        Dim Formulas As Object
        Dim v As Object
        Dim f As Object
        Dim vTypeName As String
        Dim CellFormat As String
        Dim ColType As String
        Dim Rng As Excel.Range
        Dim maxMax As Integer
        Dim acol As Integer
        Dim row As Integer

        ' Any COM failure below falls through to the next statement instead of aborting the load.
        On Error Resume Next

        ' When the selection is not a Range, the failed assignment leaves Rng as Nothing and the
        ' load stops.
        Rng = AddinModule.ExcelApp.Selection
        If (Rng Is Nothing) Then
            Exit Sub
        End If

        If Not wksSchema.Init("", "", False, True, False) Then
            Exit Sub
        End If

        Grid.EndUpdate()
        Grid.BeginUpdate()
        Call ClearGrid()
        Dim nCols As Integer = Rng.Columns.Count
        Dim nRowsTotal As Integer = Rng.Rows.Count

        ' The row and column counts are capped so the selection ends at the last row and column of
        ' the used range, so blank rows and columns past it are not listed.
        If nRowsTotal > wksSchema.Sheet.UsedRange.Rows.Count - Rng.Row + 1 Then
            nRowsTotal = wksSchema.Sheet.UsedRange.Rows.Count - Rng.Row + 1
        End If
        If nCols > wksSchema.Sheet.UsedRange.Columns.Count - Rng.Column + 1 Then
            nCols = wksSchema.Sheet.UsedRange.Columns.Count - Rng.Column + 1
        End If

        Dim firstDisplayCol As Integer = Rng.Column
        ' A selection starting to the right of the used columns has no column names to show, so
        ' the grid stays empty.
        If firstDisplayCol > wksSchema.Sheet.UsedRange.Columns.Count Then
            Grid.EndUpdate()
            If Not bExcelEvent Then
                jwMsgBox(aaMsg(2085, "This feature only works with columns containing column names in the first row", False), True)
            End If
            Exit Sub
        End If

        Dim firstDisplayRow As Integer = Rng.Row
        Dim firstCellCol As Integer = Rng.Column

        Const maxRows As Integer = 30000
        If nRowsTotal > maxRows Then
            jwMsgBox(aaMsg(2993, "Warning: Only the first 30,000 rows can be displayed", False), True)
            nRowsTotal = maxRows
        End If

        Dim colWidth1 As Integer = 380

        ' This is the worksheet being displayed in the grid
        Me.Text = Rng.Worksheet.Parent.name & ":" & Rng.Worksheet.Name & ":" & Rng.Address(, , Excel.XlReferenceStyle.xlA1) & " " & nRowsTotal & " x " & nCols

        ' The progress bar is used only above 100 rows. Its first maximum is wksSchema.endRow,
        ' while later updates use nRowsTotal.
        If nRowsTotal > 100 Then
            Call StatusInit(False)
            Call UpdateStatusPC(aaMsg(1956, "Loading Column Data", False), 0, wksSchema.endRow, "")
        End If

        ' Value2 gives dates and currency as plain doubles. If reading Value raises an error,
        ' Value2 is used instead.
        If chkUseValue2.Checked Then
            f = Rng.Value2
        Else
            f = Rng.Value()
            If [Err].Number <> 0 Then
                f = Rng.Value2
            End If
        End If

        ' This works for both unprotected, but errors on protected sheets
        Formulas = Rng.Formula


        NFormat = Rng.NumberFormat
        NFormatL = Rng.NumberFormatLocal

        Grid.Cols.Count = nCols * nColsPerCell
        For r = 1 To nRowsTotal
            Grid.AddItem("")
            For col = 1 To nCols
                Grid.Cols((col - 1) * nColsPerCell + 1).TextAlign = TextAlignEnum.LeftCenter
                Grid.Cols((col - 1) * nColsPerCell + 2).TextAlign = TextAlignEnum.RightCenter
                Grid.Cols((col - 1) * nColsPerCell + 3).TextAlign = TextAlignEnum.RightCenter
                Grid.Cols((col - 1) * nColsPerCell + 4).TextAlign = TextAlignEnum.RightCenter
                Grid.Cols((col - 1) * nColsPerCell + 5).TextAlign = TextAlignEnum.RightCenter
                Grid.Cols((col - 1) * nColsPerCell + 1).Width = 50

                colWidth1 = 20
                ' Each of the four right-aligned columns gets a fifth of the grid width left after
                ' the row-number column and a 20-pixel margin.
                Grid.Cols((col - 1) * nColsPerCell + 2).Width = (Grid.Width - Grid.Cols(RowNumberCol).Width - colWidth1) / 5
                Grid.Cols((col - 1) * nColsPerCell + 3).Width = (Grid.Width - Grid.Cols(RowNumberCol).Width - colWidth1) / 5
                Grid.Cols((col - 1) * nColsPerCell + 4).Width = (Grid.Width - Grid.Cols(RowNumberCol).Width - colWidth1) / 5
                Grid.Cols((col - 1) * nColsPerCell + 5).Width = (Grid.Width - Grid.Cols(RowNumberCol).Width - colWidth1) / 5

                ' Code 2 is labelled numeric, code 3 date, and anything else text.
                If wksSchema.iColTypes(col - 1 + firstDisplayCol) = 2 Then
                    ColType = aaMsg(1949, "(Num)", False)
                ElseIf wksSchema.iColTypes(col - 1 + firstDisplayCol) = 3 Then
                    ColType = aaMsg(1950, "(Date)", False)
                Else
                    ColType = aaMsg(1951, "(Text)", False)
                End If

                ' Only the first block's row-number column keeps the grid's own header.
                If (col > 1) Then
                    Call SetGridTextMatrix(0, (col - 1) * nColsPerCell + RowNumberCol, aaMsg(3316, "Row", False))
                End If

                Call SetGridTextMatrix(0, (col - 1) * nColsPerCell + NameCol, wksSchema.ColumnName(col - 1 + firstDisplayCol, False) & " (" & xlColumnLetter(col - 1 + firstDisplayCol) & ")")
                Call SetGridTextMatrix(0, (col - 1) * nColsPerCell + TypeCol, aaMsg(1953, "Type ", False) & ColType)
                Call SetGridTextMatrix(0, (col - 1) * nColsPerCell + DecsCol, aaMsg(1954, "Decimals", False))
                Call SetGridTextMatrix(0, (col - 1) * nColsPerCell + FormulaCol, aaMsg(2009, "Formula", False))
                Call SetGridTextMatrix(0, (col - 1) * nColsPerCell + FormatCol, aaMsg(3318, "Format", False))

                ' Read one cell at a time, so this costs one Excel call per displayed cell.
                CellFormat = Rng.Parent.cells(firstDisplayRow + r - 1, firstCellCol + col - 1).NumberFormatLocal

                Dim s As String = ""
                On Error Resume Next
                ' For a single-cell selection, Formula is a scalar rather than an array, so
                ' indexing fails and the whole value is used. The same applies to f at the value
                ' read below.
                s = Formulas(r, col)
                If [Err].Number <> 0 Then
                    s = Formulas
                End If

                On Error GoTo 0

                [Err].Clear()

                On Error Resume Next
                v = f(r, col)
                If [Err].Number <> 0 Then
                    v = f
                End If
                On Error GoTo 0
                [Err].Clear()

                ' Blank cells come back as Nothing. Other values get their runtime type name, such
                ' as Double, String or Date.
                If (v Is Nothing) Then
                    vTypeName = aaMsg(1957, "Empty/Blank", False)
                Else
                    On Error Resume Next
                    vTypeName = TypeName(v)
                    On Error GoTo 0

                End If
                [Err].Clear()

                ' Shows the worksheet row rather than the grid row; a selection starting at row 5
                ' shows 7 for r = 3.
                SetGridTextMatrix(r, (col - 1) * nColsPerCell + RowNumberCol, (firstDisplayRow + r - 1))
                On Error Resume Next
                Call SetGridTextMatrix(r, (col - 1) * nColsPerCell + ValueCol, v)
                Call SetGridTextMatrix(r, (col - 1) * nColsPerCell + TypeCol, vTypeName)

                If wksSchema.iColTypes(col - 1 + firstDisplayCol) = 2 Then
                    ' Decimals are counted only in columns whose schema type is numeric.
                    Call SetGridTextMatrix(r, (col - 1) * nColsPerCell + DecsCol, CountDecimals(v))
                End If
                On Error GoTo 0
                On Error Resume Next
                ' This only works with non locked sheets
                If s <> v Then
                    Call SetGridTextMatrix(r, (col - 1) * nColsPerCell + FormulaCol, s)
                End If
                Call SetGridTextMatrix(r, (col - 1) * nColsPerCell + FormatCol, CellFormat)

                On Error GoTo 0
            Next col

            ' Progress is updated every 25 rows. Cancelling leaves the rows loaded so far in the
            ' grid.
            If nRowsTotal > 100 Then
                If r Mod 25 = 0 Then
                    Call UpdateStatusPC(aaMsg(1956, "Loading Column Data", False), r, nRowsTotal, "")
                End If
                If bStatusCancel() Then
                    Exit For
                End If
            End If

        Next r

        ' Caps auto-sizing at 320 pixels per column, then restores the previous limit.
        maxMax = Grid.Cols.MaxSize
        Grid.Cols.MaxSize = 320
        Call Grid.AutoSizeCols()
        Grid.Cols.MaxSize = maxMax

        Dim cstyle As CellStyle = Grid.Styles.Add("ColColor")
        cstyle.BackColor = Color.PowderBlue

        ' Colours the row-number column that starts each block after the first (grid columns 6,
        ' 12, ...) so the blocks stand apart.
        For acol = 2 To nCols
            row = (acol - 1) * nColsPerCell
            Grid.Cols(row).Style = Grid.Styles("ColColor")
        Next

        ' Puts the cursor on the first data cell.
        Grid.Row = 1
        Grid.Col = 1
        Grid.EndUpdate()
        If nRowsTotal > 100 Then
            StatusDone()
        End If
    End Sub
    ''' <summary>
    ''' Persists the on-top choice and window position that Initialize restores.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call xlaSaveSettingChecked("Settings", "ColumPropertiesAlwaysOnTop", Me.chkAlwaysOnTop.Checked)
        Call SaveFormPosition(Me, True)
    End Sub

    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Relies on the newly created sheet being the active sheet. The header row is bolded.
    ''' </summary>
    Private Sub cmdToSheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdToSheet.Click
        On Error Resume Next
        Dim aryCell As Object

        ' Copy the values to a new worksheet
        Dim sheetName As String = xlCreateNewSheet("ColumnInfo", "", False, False, 30, Nothing)
        ' An empty name means the sheet could not be created.
        If sheetName = "" Then
            Exit Sub
        End If

        Dim wks As Excel.Worksheet = AddinModule.ExcelApp.ActiveSheet
        If (wks Is Nothing) Then
            Exit Sub
        End If

        ' The array is one row and one column larger than the grid, but only the grid-sized range
        ' is written. Indexes are shifted by one because Excel arrays start at 1.
        aryCell = xlCreateRangeArray(Grid.Rows.Count + 1, Grid.Cols.Count + 1)

        For r As Integer = 0 To Grid.Rows.Count - 1
            For c As Integer = 0 To Grid.Cols.Count - 1
                aryCell(r + 1, c + 1) = GridTextMatrix(r, c)
            Next
        Next

        wks.Range(xlMakeRange(1, 1, Grid.Rows.Count, Grid.Cols.Count)).Value = aryCell
        wks.Range(xlMakeRange(1, 1, 1, Grid.Cols.Count)).Font.Bold = True

        wks.Range(xlMakeRange(1, 1, Grid.Rows.Count, Grid.Cols.Count)).Columns.AutoFit()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call DisplayHelpTopic("")
    End Sub

    ''' <summary>
    ''' Returns Nothing for an index outside the grid.
    ''' </summary>
    Private Function GridTextMatrix(ByVal r As Integer, ByVal c As Integer) As Object
        Dim s As Object = Nothing
        Try

            s = Grid.Rows(r).Item(c)
        Catch ex As Exception

        End Try

        Return s

    End Function

    ''' <summary>
    ''' Exceptions are swallowed, so a bad index or value leaves the cell unchanged without any
    ''' message.
    ''' </summary>
    Private Sub SetGridTextMatrix(ByVal r As Integer, ByVal c As Integer, ByVal v As Object)

        Try

            Grid.Rows(r).Item(c) = v
        Catch ex As Exception
            Dim s As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Grid.Clip holds the text of the current grid selection. The clipboard is emptied even when
    ''' that text is empty.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopy.Click

        Clipboard.Clear()
        If Not String.IsNullOrEmpty(Grid.Clip) Then
            Clipboard.SetText(Grid.Clip)
        End If
    End Sub

    Private Sub chkAlwaysOnTop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlwaysOnTop.CheckedChanged
        Call AlwaysOnTop(Me, chkAlwaysOnTop.Checked)
    End Sub

    ''' <summary>
    ''' Runs on Shown as well as Resize, so the first layout happens before any resize. The button
    ''' panel is placed to the right of the grid box with the same margin on both sides.
    ''' </summary>
    Private Sub frmCellValues_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize, MyBase.Shown
        ' Resize the grid to fit the screen
        GroupBoxGrid.Height = ClientSize.Height - GroupBoxGrid.Top * 1.5
        GroupBoxGrid.Width = ClientSize.Width - GroupBoxButtons.Width - GroupBoxGrid.Left * 3

        GroupBoxButtons.Left = GroupBoxGrid.Left + GroupBoxGrid.Width + GroupBoxGrid.Left
        GroupBoxButtons.Height = GroupBoxGrid.Height

        Grid.Width = GroupBoxGrid.Width - Grid.Left * 2
        Grid.Height = GroupBoxGrid.Height - Grid.Top * 1.5

    End Sub

    ''' <summary>
    ''' Reloads with bExcelEvent False, so the column-name message can appear.
    ''' </summary>
    Private Sub chkUseValue2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseValue2.CheckedChanged

        Call LoadGrid(False)
    End Sub
End Class
