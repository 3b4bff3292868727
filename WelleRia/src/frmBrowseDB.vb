''' <summary>
''' Lets the user browse the open database: a list of tables and views on the left, and one tab per
''' opened table on the right. Initialize takes the clsDB, fills the list, and opens the first
''' entry. Each opened table gets a tab holding two grids. The row grid above shows the data, and
''' the column grid below shows the column schema. Both grids are stored under the table name in
''' RowGrids and ColGrids, and the tab caption is the same name, so every later lookup goes through
''' it. GridRowColChange keeps each pair of grids in step, and CloseTab removes a pair again.
''' </summary>
Friend Class frmBrowseDB
    Const SettingsType As String = "frmBrowseDB"

    Public Function Initialize(ByVal db As clsDB) As Boolean
        ' If the shared form setup fails, the form returns False before oDB is set.
        If adFormInitialize(Me, False) = False Then Return False
        Call RestoreFormPosition(Me, True)

        oDB = db

        Me.Text = aaMsg(3392, "Database: ", False) & oDB.Database
        '        
        Initializing = False
        Call LoadTableList()
        ' Opens whichever entry LoadTableList selected, which is the first one in the list.
        Dim sTable As String = RemoveTableDescriptionFromName(lstTables.Text)
        Call ShowTable(sTable)
        '        
        Return True
    End Function

    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only one schema window is allowed. If a form named frmBrowseDBSchema is already open it is
    ''' brought forward; otherwise a new one is created and shown only if its Initialize succeeds.
    ''' </summary>
    Private Sub cmdSchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSchema.Click
        'If the schema form is already open...just show it.
        '
        If Application.OpenForms.Count > 0 Then
            Dim f As Windows.Forms.Form
            For Each f In Application.OpenForms
                If f.Name = "frmBrowseDBSchema" Then
                    f.Show()
                    f.Select()
                    Exit Sub
                End If
            Next
        End If
        '
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New frmBrowseDBSchema
        If frm.Initialize(oDB) = True Then
            frm.Show()
        Else
            frm.Close()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub lstTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTables.DoubleClick
        Dim sTable As String = RemoveTableDescriptionFromName(lstTables.Text)
        Call ShowTable(sTable)
    End Sub

    ''' <summary>
    ''' Toggling the filter enables or disables the filter inputs and then reloads the list with the
    ''' new filter state.
    ''' </summary>
    Private Sub chkFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilter.CheckedChanged
        Call EnableButtons()
        Call LoadTableList()
    End Sub

    Private Sub chkShowTables_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowTables.CheckedChanged
        Call LoadTableList()
    End Sub

    Private Sub chkShowViews_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowViews.CheckedChanged
        Call LoadTableList()
    End Sub

    Private Sub chkShowSystemTables_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowSystemTables.CheckedChanged
        Call LoadTableList()
    End Sub

    Private Sub optContains_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optContains.CheckedChanged
        Call LoadTableList()
    End Sub

    Private Sub optLike_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLike.CheckedChanged
        Call LoadTableList()
    End Sub

    Private Sub frmBrowseDatabase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call SaveFormPosition(Me, True)
    End Sub

    ''' <summary>
    ''' Runs on Shown as well as Resize, so the layout is applied once before any user resize.
    ''' Example: client height 600, options 80, buttons 50, GroupBoxTables.Top 12 gives 600-80-50-18
    ''' = 452 for the tables box. The option and button boxes are then stacked directly under it.
    ''' </summary>
    Private Sub frmBrowseDatabase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.Shown
        GroupBoxTables.Height = Me.ClientSize.Height - GroupBoxOptions.Height - GroupBoxButtons.Height - GroupBoxTables.Top * 1.5
        lstTables.Height = GroupBoxTables.Height - lstTables.Top * 1.5
        GroupBoxOptions.Top = GroupBoxTables.Top + GroupBoxTables.Height
        GroupBoxButtons.Top = GroupBoxOptions.Top + GroupBoxOptions.Height
        '
        GroupBoxRows.Width = Me.ClientSize.Width - GroupBoxTables.Width - GroupBoxTables.Left * 3
        GroupBoxRows.Height = Me.ClientSize.Height - GroupBoxRows.Top * 1.5
        '       
        TabControl1.Width = GroupBoxRows.Width - TabControl1.Left * 2
        TabControl1.Height = GroupBoxRows.Height - TabControl1.Top * 1.5
        ' The row grids inside each tab are resized to match the new TabControl height.
        Call ResizeTabs()
    End Sub

    ''' <summary>
    ''' Hooked to each row grid's DoubleClick in ShowTable; it takes no action.
    ''' </summary>
    Private Sub GridDoubleClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Starts True so that list reloads triggered while the form is being set up are skipped until
    ''' Initialize clears it.
    ''' </summary>
    Dim Initializing As Boolean = True
    Dim oDB As clsDB
    ''' <summary>
    ''' Row grids and column grids, each keyed by table name. That name is also the tab's Text,
    ''' which is how the menu handlers and CloseTab find a tab's grids.
    ''' </summary>
    Dim RowGrids As New Collection
    Dim ColGrids As New Collection

    ''' <summary>
    ''' Moves the paired grid to the matching column. Moving the current column in a row grid
    ''' selects that column's row in the column grid. Moving the current row in the column grid
    ''' moves the row grid to that column. The static InSub guard stops the recursion: setting Row
    ''' or Col on the other grid raises its RowColChange, which calls back into this method.
    ''' </summary>
    Private Sub GridRowColChange(ByVal sender As Object, ByVal e As System.EventArgs)
        Static InSub As Boolean = False
        If InSub = True Then Exit Sub
        InSub = True
        On Error Resume Next
        Dim origGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        Dim otherGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        '
        Dim sOrigTag As String = origGrid.Tag
        Dim sOrientation As String = ""
        Dim sTab As String = ""
        ' The grid's Tag was set in ShowTable as "Table:<name>" or "Columns:<name>". For example,
        ' "Table:Orders" splits into orientation "Table" and key "Orders".
        Call SplitNVP(sOrigTag, ":", sOrientation, sTab)
        '
        If sOrientation = "Table" Then
            '                
            otherGrid = ColGrids(sTab)
            ' The column name is read from header row 0 of the row grid.
            Dim sColName As String = ColumnName(origGrid.Col, origGrid)
            Dim iRowNo As Integer = FindColumnNameInColGrid(sColName, otherGrid)
            otherGrid.Row = iRowNo
            '
        Else
            '
            'columnname in rowgrid equals row with param column name.
            otherGrid = RowGrids(sTab)
            ' In the column grid, each row describes one column, and its COLUMN_NAME field names
            ' it.
            Dim sColName As String = origGrid.Rows(origGrid.Row)("COLUMN_NAME")
            Dim iColNo As Integer = FindColumnNameInRowGrid(sColName, otherGrid)
            otherGrid.Col = iColNo
            '
        End If
        Initializing = False
        InSub = False
    End Sub

    ''' <summary>
    ''' Row 0 is the header row, so this returns the caption of column colNo.
    ''' </summary>
    Private Function ColumnName(ByVal colNo As Integer, ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid) As String
        Return grid.Rows(0)(colNo)
    End Function

    ''' <summary>
    ''' Starts at row 1 to skip the header row. Returns the first row whose COLUMN_NAME equals
    ''' colName, or -1 when there is no match.
    ''' </summary>
    Private Function FindColumnNameInColGrid(ByVal colName As String, ByVal colGrid As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
        Dim rowNo As Integer = -1
        For iCtr As Integer = 1 To colGrid.Rows.Count - 1
            If colGrid.Rows(iCtr)("COLUMN_NAME") = colName Then
                rowNo = iCtr
                Exit For
            End If
        Next
        Return rowNo
    End Function

    ''' <summary>
    ''' Scans header row 0 from column 0, because the grids are built with no fixed columns. Returns
    ''' the first matching column, or -1 when there is no match.
    ''' </summary>
    Private Function FindColumnNameInRowGrid(ByVal colName As String, ByVal rowGrid As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
        Dim colNo As Integer = -1
        For iCtr As Integer = 0 To rowGrid.Cols.Count - 1
            If rowGrid.Rows(0)(iCtr) = colName Then
                colNo = iCtr
                Exit For
            End If
        Next
        Return colNo
    End Function

    'Current row grid context menu...copy to clipboard.
    Private Sub CopyToClipboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToClipboardToolStripMenuItem.Click
        On Error Resume Next
        Dim selTab As TabPage = TabControl1.SelectedTab
        If selTab Is Nothing Then
            Exit Sub
        End If
        Dim tblName As String = selTab.Text
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = RowGrids(tblName)
        Dim sClip As String
        ' If nothing or only one cell is selected, the whole grid, headers included, is selected
        ' and copied instead. Otherwise only the current selection is copied.
        If grid.Clip = "" Or grid.Selection.IsSingleCell Then
            Dim cr As C1.Win.C1FlexGrid.CellRange = _
                grid.GetCellRange(0, 0, grid.Rows.Count - 1, grid.Cols.Count - 1)
            grid.Select(cr)
            sClip = cr.Clip
        Else
            sClip = grid.Clip
        End If
        Clipboard.SetText(sClip)
    End Sub

    'Current rows grid context menu...save to excel.
    Private Sub SaveGridToExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveGridToExcelToolStripMenuItem.Click
        On Error Resume Next
        Dim selTab As TabPage = TabControl1.SelectedTab
        If selTab Is Nothing Then
            Exit Sub
        End If
        Dim tblName As String = selTab.Text
        ' The grid is found by the selected tab's caption, which is the key used in ShowTable.
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = RowGrids(tblName)
        Me.Cursor = Cursors.WaitCursor
        GridToExcel(grid, tblName)
        Me.Cursor = Cursors.Default
    End Sub

    'Current col grid context menu...copy to clipboard
    Private Sub CopyColsGridToClipBoardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyColsGridToClipBoardToolStripMenuItem.Click
        On Error Resume Next
        Dim selTab As TabPage = TabControl1.SelectedTab
        If selTab Is Nothing Then
            Exit Sub
        End If
        Dim tblName As String = selTab.Text
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = ColGrids(tblName)
        Dim sClip As String
        ' Same rule as the row grid copy: an empty or single-cell selection is widened to the
        ' entire column grid before copying.
        If grid.Clip = "" Or grid.Selection.IsSingleCell Then
            Dim cr As C1.Win.C1FlexGrid.CellRange = _
                grid.GetCellRange(0, 0, grid.Rows.Count - 1, grid.Cols.Count - 1)
            grid.Select(cr)
            '        
            sClip = cr.Clip
        Else
            sClip = grid.Clip
        End If
        Clipboard.SetText(sClip)
    End Sub

    'Current col grid context menu...save to Excel.
    Private Sub SaveColsGridToExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveColsGridToExcelToolStripMenuItem.Click
        On Error Resume Next
        Dim selTab As TabPage = TabControl1.SelectedTab
        If selTab Is Nothing Then
            Exit Sub
        End If
        Dim tblName As String = selTab.Text
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = ColGrids(tblName)
        Me.Cursor = Cursors.WaitCursor
        GridToExcel(grid, tblName)
        Me.Cursor = Cursors.Default
    End Sub

    'Context menu for col grid - close table tab.
    Private Sub CloseTableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseTableToolStripMenuItem.Click
        On Error Resume Next
        Dim selTab As TabPage = TabControl1.SelectedTab
        If selTab Is Nothing Then
            Exit Sub
        End If
        ' The column grid menu and the row grid menu both close the currently selected tab.
        Call CloseTab(selTab)
    End Sub

    'Context menu for row grid - close table tab.
    Private Sub CloseTableToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseTableToolStripMenuItem1.Click
        On Error Resume Next
        Dim selTab As TabPage = TabControl1.SelectedTab
        If selTab Is Nothing Then
            Exit Sub
        End If
        Call CloseTab(selTab)
    End Sub

    ''' <summary>
    ''' Each tab's Tag holds its row grid (set in ShowTable). Its height is the TabControl height
    ''' less a fixed offset, leaving room for the column grid docked below it.
    ''' </summary>
    Private Sub ResizeTabs()
        For Each p As TabPage In TabControl1.TabPages
            Dim rowGrid As C1.Win.C1FlexGrid.C1FlexGrid = p.Tag
            rowGrid.Height = TabControl1.Height - 190
        Next
    End Sub

    ''' <summary>
    ''' Cuts the list entry at the first "(" and trims the result. For example, "Orders (sales
    ''' data)" becomes "Orders". When "(" is the first character or is absent, the whole text is
    ''' trimmed instead.
    ''' </summary>
    Private Function RemoveTableDescriptionFromName(ByVal sTable As String) As String
        'Remove the table description from the tblName.
        '
        Dim iPos As Integer = InStr(1, sTable, "(", CompareMethod.Text)
        If iPos > 1 Then
            RemoveTableDescriptionFromName = AllTrim(Mid$(sTable, 1, iPos - 1))
        Else
            RemoveTableDescriptionFromName = AllTrim(sTable)
        End If
    End Function

    ''' <summary>
    ''' Opens a table in a new tab, or switches to its tab if it is already open. Nothing happens
    ''' unless the database is open.
    ''' </summary>
    Private Sub ShowTable(ByVal tblName As String)
        Dim rowGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim colGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim dt As DataTable, dtCols As DataTable
        Dim table As TabPage
        Dim iListHeight As Integer
        Dim iGridHeight As Integer
        Dim bRowAdded As Boolean = False
        Dim bColAdded As Boolean = False
        '        
        If oDB.bOpen = False Then Exit Sub
        'If the table is already pulled up, just select its tab.
        '
        For Each table In TabControl1.TabPages
            If table.Text = tblName Then
                TabControl1.SelectedTab = table
                Exit Sub
            End If
        Next
        '
        Me.Cursor = Cursors.WaitCursor

        Try
            ' Closing brackets in the name are doubled so the bracketed identifier stays intact.
            ' For example, a]b becomes [a]]b].
            dt = oDB.GetTable("Select * from [" & tblName.Replace("]", "]]") & "]")
            table = New TabPage()
            rowGrid = New C1.Win.C1FlexGrid.C1FlexGrid
            table.Tag = rowGrid
            table.Name = tblName
            table.Text = tblName
            ' The tooltip shows the row count with a thousands separator, for example "Orders:
            ' 1,234 rows".
            table.ToolTipText = tblName & ": " & Format(dt.Rows.Count, xlLocaleFormat("#,##0")) & " rows"
            rowGrid.Parent = table
            ' The Tag prefix tells GridRowColChange that this grid holds table data.
            rowGrid.Tag = "Table:" & tblName
            rowGrid.ContextMenuStrip = ContextMenuStripRows
            rowGrid.Dock = DockStyle.Top
            rowGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
            rowGrid.AllowAddNew = False
            rowGrid.AllowDelete = False
            rowGrid.AllowEditing = False
            rowGrid.AllowFiltering = True
            rowGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Columns
            rowGrid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Both
            rowGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
            rowGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
            rowGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            rowGrid.AutoClipboard = True
            rowGrid.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.Both
            rowGrid.AutoResize = True
            rowGrid.Cols.MaxSize = 600
            rowGrid.Cols.Fixed = 0
            rowGrid.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
            rowGrid.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.None
            rowGrid.Rows.DefaultSize = 18
            rowGrid.TabIndex = 0
            AddHandler rowGrid.DoubleClick, AddressOf GridDoubleClickHandler
            AddHandler rowGrid.RowColChange, AddressOf GridRowColChange
            rowGrid.DataSource = dt

            ' bRowAdded and bColAdded record which collection entries exist, so the Catch block
            ' can undo them if a later step fails.
            RowGrids.Add(rowGrid, tblName)
            bRowAdded = True

            ' The restriction slots for the Columns schema are catalog, schema, table name and
            ' column name. Only the table name is set here.
            Dim Restrictions(3) As String
            Restrictions(0) = Nothing    'table_catalog
            Restrictions(1) = Nothing    'table_schema
            Restrictions(2) = tblName    'table_name
            Restrictions(3) = ""    'column_name
            dtCols = oDB.GetSchema("Columns", Restrictions)
            colGrid = New C1.Win.C1FlexGrid.C1FlexGrid
            colGrid.Parent = table
            colGrid.Height = 160
            colGrid.ContextMenuStrip = ContextMenuStripCols
            ' The "Columns:" prefix marks this as the schema grid for GridRowColChange.
            colGrid.Tag = "Columns:" & tblName
            colGrid.Dock = DockStyle.Bottom
            colGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
            colGrid.AllowAddNew = False
            colGrid.AllowDelete = False
            colGrid.AllowEditing = False
            colGrid.AllowFiltering = True
            colGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Columns
            colGrid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Both
            colGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
            colGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
            colGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            colGrid.AutoClipboard = True
            colGrid.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.Both
            colGrid.AutoResize = True
            colGrid.Cols.Fixed = 0
            colGrid.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
            colGrid.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.None
            colGrid.Rows.DefaultSize = 18
            colGrid.TabIndex = 1
            AddHandler colGrid.RowColChange, AddressOf GridRowColChange
            colGrid.DataSource = dtCols
            '        
            ColGrids.Add(colGrid, tblName)
            bColAdded = True
            '
            TabControl1.Controls.Add(table)
            ' The new tab is the last page, so selecting TabCount - 1 makes it the active tab.
            TabControl1.SelectedIndex = TabControl1.TabCount - 1
            iListHeight = TabControl1.ClientSize.Height
            iGridHeight = TabControl1.Height
            ' The row grid takes the client height not used by the column grid, which is fixed at
            ' 160.
            rowGrid.Height = iListHeight - colGrid.Height

        Catch ex As Exception
            ' If the tab never reached the TabControl, any grids already stored under the table
            ' name are removed, so a later ShowTable of the same name can add them again.
            If (bRowAdded Or bColAdded) AndAlso Not TabControl1.TabPages.Contains(table) Then
                If bRowAdded Then RowGrids.Remove(tblName)
                If bColAdded Then ColGrids.Remove(tblName)
            End If
            MsgBoxDebugPrint(ex.Message, MsgBoxStyle.Critical, Nothing)
        End Try
        '
        Call ResizeTabs()
        Call EnableButtons()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The tab caption is the key for both collections. Both entries are removed and their grids
    ''' disposed before the page itself is removed.
    ''' </summary>
    Private Sub CloseTab(ByVal tabPg As TabPage)
        On Error Resume Next
        Dim tblName As String = tabPg.Text
        Dim rowGrid As C1.Win.C1FlexGrid.C1FlexGrid = RowGrids(tblName)
        Dim colGrid As C1.Win.C1FlexGrid.C1FlexGrid = ColGrids(tblName)
        RowGrids.Remove(tblName)
        ColGrids.Remove(tblName)
        rowGrid.Dispose()
        colGrid.Dispose()
        TabControl1.TabPages.Remove(tabPg)
    End Sub

    ''' <summary>
    ''' Reloads the list from the current checkbox and filter settings, and selects the first item
    ''' when the database returns an array.
    ''' </summary>
    Private Sub LoadTableList()
        Dim arTables() As String
        '
        'Don't load the table list if this procedure is being called while the form is being loaded.
        If Initializing = True Then
            Exit Sub
        End If
        lstTables.Items.Clear()
        '
        'Get the vendor specific list of tables from the connected database.
        arTables = oDB.GetTables(chkShowTables.Checked, chkShowSystemTables.Checked, chkShowViews.Checked, chkFilter.Checked, optContains.Checked, txtFilter.Text)
        '
        If arTables IsNot Nothing Then
            ' Items are added from index 1 to the upper bound, so element 0 of the returned array
            ' is never shown.
            For iCtr As Integer = 1 To arTables.GetUpperBound(0)
                lstTables.Items.Add(arTables(iCtr))
            Next
            lstTables.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The filter text and the Contains/Like options can only be changed while the filter checkbox
    ''' is ticked.
    ''' </summary>
    Private Sub EnableButtons()
        txtFilter.Enabled = chkFilter.Checked
        optContains.Enabled = chkFilter.Checked
        optLike.Enabled = chkFilter.Checked
    End Sub

End Class
