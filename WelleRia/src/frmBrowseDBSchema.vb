''' <summary>
''' Shows every ADO.NET schema collection of an open database connection as a read-only grid, one
''' tab per collection. After construction, Initialize must be called: it restores the window
''' position, stores the database, builds the tabs and clears the Initializing flag. LoadSchemaGrids
''' reads the list of collections from GetSchema() and passes each name to LoadSchemaGrid.
''' LoadSchemaGrid stores each grid in its tab's Tag, which is how the Excel and clipboard buttons
''' find the grid of the selected tab. The window position is saved when the form closes.
''' </summary>
Friend Class frmBrowseDBSchema
    Const SettingsType As String = "frmBrowseDBSchema"
    Private oDB As clsDB
    Private Initializing As Boolean

    Public Sub New()
        MyBase.New()
        Me.Initializing = True
        Me.InitializeComponent()
    End Sub
    ''' <summary>
    ''' Returns False without loading any grids if adFormInitialize fails; otherwise the title shows
    ''' the database name once the tabs are built.
    ''' </summary>
    Public Function Initialize(db As clsDB) As Boolean
        If Not adFormInitialize(Me, False) Then Return False
        RestoreFormPosition(Me, False)
        Me.oDB = db
        LoadSchemaGrids()
        Me.Text = aaMsg(3393, "Schema: ", False) & Me.oDB.Database
        Me.Initializing = False
        Return True
    End Function

    Private Sub cmdDone_Click(sender As Object, e As System.EventArgs) Handles cmdDone.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub LoadSchemaGrids()
        Dim dt As DataTable
        Dim i As Integer

        ' With a closed connection the form keeps whatever tabs it already has.
        If Not oDB.bOpen Then Exit Sub
        ClearSchemaGrids()
        dt = oDB.oConn.GetSchema()
        ' The loop counts from 1 and reads row i - 1; for example, 5 collections give rows 0 to 4.
        For i = 1 To dt.Rows.Count
            LoadSchemaGrid(dt.Rows(i - 1)("CollectionName"))
            adDoEvents(-1)
        Next i
    End Sub
    Private Sub LoadSchemaGrid(schName As String)
        Dim dt As DataTable
        Dim pg As TabPage
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim ex As Exception
        If Not oDB.bOpen Then Exit Sub
        ' Any error for one collection is swallowed, so that collection may get no tab, or a tab
        ' without a grid, and the loop carries on with the next one.
        Try

            ' With no name, GetSchema() returns the metadata list of collections itself.
            If (schName = vbNullString) Then
                dt = oDB.oConn.GetSchema()
            Else
                dt = oDB.oConn.GetSchema(schName)
            End If

            ' The tab's key and caption both come from the returned table's name, and the page is
            ' then looked up by that key.
            tabSchema.TabPages.Add(dt.TableName, dt.TableName)
            pg = tabSchema.TabPages(dt.TableName)
            grid = New C1.Win.C1FlexGrid.C1FlexGrid
            With grid
                .Name = schName
                .Parent = pg
                .AllowEditing = False
                .AutoClipboard = True ' allow copy selection to clipboard
                .Dock = DockStyle.Fill
                .Height = tabSchema.ClientSize.Height - 50
                .VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
                .AutoResize = True
                .DataSource = dt
            End With
            ' cmdToExcel_Click and cmdCopyToClipboard_Click read the grid back from here.
            pg.Tag = grid
        Catch ex
        End Try
    End Sub
    Private Sub ClearSchemaGrids()
        'remove table tab pages
        Do While (Me.tabSchema.TabPages.Count <> 0)
            Dim pg As TabPage
            pg = tabSchema.TabPages(0)
            'remove the grid control object (doesn't happen automatically (!)
            Do While pg.Controls.Count <> 0
                pg.Controls.RemoveAt(0)
            Loop
            tabSchema.TabPages.Remove(pg)
        Loop
    End Sub

    Private Sub frmBrowseDBSchema_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me, False)
    End Sub

    Private Sub frmBrowseDBSchema_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize, MyBase.Shown
        ' Leaves three left margins: before the schema box, between the boxes and after the button
        ' box. For example, client width 800, buttons 100 and left 10 give a width of 670.
        Me.GroupBoxSchema.Width = Me.ClientSize.Width - GroupBoxButtons.Width - Me.GroupBoxSchema.Left * 3
        Me.GroupBoxSchema.Height = Me.ClientSize.Height - Me.GroupBoxSchema.Top * 1.5
        Me.GroupBoxButtons.Height = Me.GroupBoxSchema.Height
        Me.GroupBoxButtons.Left = Me.GroupBoxSchema.Left + Me.GroupBoxSchema.Width + Me.GroupBoxSchema.Left
        Me.tabSchema.Width = Me.GroupBoxSchema.Width - Me.tabSchema.Left * 2
        Me.tabSchema.Height = Me.GroupBoxSchema.Height - Me.tabSchema.Top * 1.5
    End Sub


    Private Sub cmdToExcel_Click(sender As System.Object, e As System.EventArgs) Handles cmdToExcel.Click
        ' Errors are ignored, for example a tab whose Tag holds no grid.
        On Error Resume Next
        Dim pg As TabPage = Me.tabSchema.SelectedTab
        If pg Is Nothing Then Exit Sub
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = pg.Tag
        GridToExcel(grid, pg.Text)
    End Sub

    Private Sub cmdCopyToClipboard_Click(sender As System.Object, e As System.EventArgs) Handles cmdCopyToClipboard.Click
        On Error Resume Next
        Dim sClip As String
        Dim pg As TabPage = Me.tabSchema.SelectedTab
        If pg Is Nothing Then Exit Sub
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = pg.Tag

        ' If nothing is selected or only one cell is selected, the whole grid from row 0 and
        ' column 0 is selected and copied instead.
        If (grid.Clip = vbNullString) Or (grid.Selection.IsSingleCell) Then
            Dim rng As C1.Win.C1FlexGrid.CellRange
            rng = grid.GetCellRange(0, 0, grid.Rows.Count - 1, grid.Cols.Count - 1)
            grid.Select(rng)
            sClip = rng.Clip
        Else
            sClip = grid.Clip
        End If
        Clipboard.SetText(sClip)

    End Sub

End Class
