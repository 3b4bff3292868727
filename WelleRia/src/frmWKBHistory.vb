' Shows the add-in's workbook history in a grid, where the user can filter it, open the selected
' workbooks, toggle the Favorite and AutoOpen flags, edit categories and export the list to a
' worksheet. Initialize must run before the form is used: it restores settings, fills the grid
' through InitGrid and builds the filter combo. Every filter change goes through
' cmbShow_SelectedIndexChanged, which sets ShowMask and then calls cmdRefresh_Click to rebuild the
' grid. Grid rows are not history indices, so each per-row edit rebuilds the full path from the
' Path and Workbook cells and looks up the history item by that path.
Option Explicit On
Imports System.IO
Imports System.Reflection.Missing
Imports System.Windows.Forms.Application
Imports System.Runtime.InteropServices
Imports System.Environment
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlCellType
Imports Microsoft.Office.Interop.Excel.XlBordersIndex
Imports Microsoft.Office.Interop.Excel.XlBorderWeight
Imports Microsoft.Office.Interop.Excel.XlLineStyle
Imports Microsoft.Office.Interop.Excel.XlColorIndex
Imports Microsoft.Office.Interop.Excel.XlCellInsertionMode
Imports Microsoft.Office.Interop.Excel.XlFindLookIn
Imports xl = Microsoft.Office.Interop.Excel
Imports C1.Win.C1FlexGrid

Friend Class frmWKBHistory

    ''' <summary>
    ''' Identifies this form in the calls to the shared settings helpers.
    ''' </summary>
    Private Const SettingsType As String = "frmWKBHistory"

#Region "  Parameters and variables "

    ''' <summary>
    ''' Stays True until Initialize finishes, so chkAlwaysOnTop_CheckedChanged does not save the
    ''' setting while it is being restored.
    ''' </summary>
    Private Initializing As Boolean = True
    ''' <summary>
    ''' Lets Initialize run only once per opening; FormClosing resets it so the next opening
    ''' restores everything again.
    ''' </summary>
    Private ImInitialized As Boolean = False
    ''' <summary>
    ''' Index of the last grid column, which sizes ColOrder to seven slots, 0 to 6.
    ''' </summary>
    Private Const MaxCol As Integer = 6
    ''' <summary>
    ''' Per-column sort flag. InitGrid sets it to 1 for every column except the number column, and
    ''' only when the grid has data rows.
    ''' </summary>
    Private ColOrder(MaxCol) As Integer
    Private Const NumberCol As Integer = 0
    Private Const BookCol As Integer = 1
    Private Const DateCol As Integer = 2
    Private Const PathCol As Integer = 3
    Private Const FaveCol As Integer = 4
    Private Const AutoOpenCol As Integer = 5
    Private Const CatCol As Integer = 6

    ''' <summary>
    ''' Cursor row and the far end of the selection, read from settings at startup and then clamped
    ''' to the rebuilt grid.
    ''' </summary>
    Private GridRow As Integer
    Private GridRowSel As Integer
    Public ParentWindow As Integer
    ''' <summary>
    ''' Filter used by OK2Show: "**" shows all rows, "*F" favorites, "*A" AutoOpen entries, and any
    ''' other value is compared with the entry's category.
    ''' </summary>
    Private ShowMask As String

#End Region

#Region "  Form Event Handlers "

    Sub New()
        InitializeComponent()
    End Sub

    Function Initialize() As Boolean

        If ImInitialized Then Return True

        If Not adFormInitialize(Me, False) Then Return False

        RestoreFormPosition(Me, True)

        ' ShowMask must be set before InitGrid, because OK2Show reads it for every history entry.
        ShowMask = "**"
        chkAlwaysOnTop.Checked = xlaGetSettingChecked("Settings", "WorkbookHistoryAlwaysOnTop", False)
        chkAutoShrink.Checked = xlaGetSettingChecked("Settings", "WorkbookHistoryAutoShrink", False)
        GridRow = xlaGetSetting("Settings", "WorkbookHistoryGridRow", 1, True)
        GridRowSel = xlaGetSetting("Settings", "WorkbookHistoryGridRowSel", 1, True)

        InitGrid()
        Grid.Row = 1
        Grid.Col = 0

        On Error GoTo 0

        RebuildShowCombo()
        ' Changing the index from its starting value raises cmbShow_SelectedIndexChanged, which
        ' sets the mask and runs cmdRefresh_Click, so the grid is rebuilt here a second time.
        cmbShow.SelectedIndex = 0
        ' The refresh above drops entries whose files are gone, so the saved rows are clamped
        ' to the rebuilt grid. A saved row below 1 keeps the cursor on the first row.
        If GridRow >= Grid.Rows.Count Then GridRow = Grid.Rows.Count - 1
        If GridRowSel >= Grid.Rows.Count Then GridRowSel = Grid.Rows.Count - 1
        ' Both rows must be 1 or more; on an empty grid the clamp above gives 0, and the cursor is
        ' then left where the rebuild put it.
        If GridRow >= 1 And GridRowSel >= 1 Then
            Grid.Row = GridRow
            Grid.RowSel = GridRowSel
        End If

        Grid.Select()

        ImInitialized = True
        Initializing = False
        Return True

    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Saves the window position, options, cursor rows and column widths, so Initialize and
        ' InitGrid can restore them the next time the form opens.
        SaveFormPosition(Me, True)

        xlaSaveSettingChecked("Settings", "WorkbookHistoryAlwaysOnTop", chkAlwaysOnTop.Checked)
        xlaSaveSetting("Settings", "WorkbookHistoryAutoShrink", chkAutoShrink.Checked)

        xlaSaveSetting("Settings", "WorkbookHistoryGridRow", Grid.Row)
        xlaSaveSetting("Settings", "WorkbookHistoryGridRowSel", Grid.RowSel)
        xlaSaveSetting("Settings", "WorkbookHistoryGridNumberColWidth", Grid.Cols(NumberCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridBookColWidth", Grid.Cols(BookCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridDateColWidth", Grid.Cols(DateCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridPathColWidth", Grid.Cols(PathCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridFaveColWidth", Grid.Cols(FaveCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridAutoOpenColWidth", Grid.Cols(AutoOpenCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridCatColWidth", Grid.Cols(CatCol).Width)

        ' Clears the open flag and refreshes the menu checkbox and the ribbon control, so they
        ' show the window as closed.
        bWorkbookHistoryOpen = False
        oResources.UpdateCheckboxMenus()
        oAddin.InvalidateRibbonControl("adWorkbooksHistoryCheckbox")

        ImInitialized = False

    End Sub

#End Region

#Region "  Private Sub Procedures "

    Sub InitGrid()

        Dim I As Integer
        Dim iRows As Integer

        ' Clears the cells and then removes every row except the header, so the rows are added
        ' again from row 1.
        Grid.Clear()
        While (Grid.Rows.Count > 1)
            Grid.Rows.Remove(1)
        End While

        Grid.Cols(0).TextAlign = TextAlignEnum.CenterCenter
        Grid.Cols(BookCol).TextAlign = TextAlignEnum.LeftCenter
        Grid.Cols(DateCol).TextAlign = TextAlignEnum.RightCenter
        Grid.Cols(PathCol).TextAlign = TextAlignEnum.LeftCenter
        Grid.Cols(FaveCol).TextAlign = TextAlignEnum.LeftCenter
        Grid.Cols(AutoOpenCol).TextAlign = TextAlignEnum.LeftCenter
        Grid.Cols(CatCol).TextAlign = TextAlignEnum.LeftCenter

        Grid.Cols(NumberCol).Width = xlaGetSetting("Settings", "WorkbookHistoryGridNumberColWidth", 100, True)
        Grid.Cols(BookCol).Width = xlaGetSetting("Settings", "WorkbookHistoryGridBookColWidth", 140, True)
        Grid.Cols(DateCol).Width = xlaGetSetting("Settings", "WorkbookHistoryGridDateColWidth", 100, True)
        Grid.Cols(PathCol).Width = xlaGetSetting("Settings", "WorkbookHistoryGridPathColWidth", 100, True)
        Grid.Cols(FaveCol).Width = xlaGetSetting("Settings", "WorkbookHistoryGridFaveColWidth", 100, True)
        Grid.Cols(AutoOpenCol).Width = xlaGetSetting("Settings", "WorkbookHistoryGridAutoOpenColWidth", 100, True)
        Grid.Cols(CatCol).Width = xlaGetSetting("Settings", "WorkbookHistoryGridCatColWidth", 100, True)

        Grid.Rows(0).Item(0) = "#"
        Grid.Rows(0).Item(BookCol) = aaMsg(2042, "Workbook", False)
        Grid.Rows(0).Item(DateCol) = aaMsg(2436, "Date", False)
        Grid.Rows(0).Item(PathCol) = aaMsg(2047, "Path", False)
        Grid.Rows(0).Item(FaveCol) = aaMsg(2540, "Favorite", False)
        Grid.Rows(0).Item(AutoOpenCol) = aaMsg(2541, "AutoOpen", False)
        Grid.Rows(0).Item(CatCol) = aaMsg(2542, "Category", False)

        iRows = oResources.WorkbookHistory.Count()
        Dim j As Integer = 1
        Dim IFound As Integer

        For I = 1 To iRows
            If Not OK2Show(I) Then GoTo nextI

            ' Adds a row only when j goes past the rows the grid already has.
            If j > Grid.Rows.Count - 1 Then
                Grid.AddItem("")
            End If

            Grid.Rows(j).Item(0) = j
            Grid.Rows(j).Item(BookCol) = FileNameOf(oResources.WorkbookHistory.path(I))
            Grid.Rows(j).Item(DateCol) = oResources.WorkbookHistory.dt(I)
            Grid.Rows(j).Item(PathCol) = Chop(PathOf(oResources.WorkbookHistory.path(I)))
            If oResources.WorkbookHistory.Favorite(I) <> 0 Then
                Grid.Rows(j).Item(FaveCol) = aaMsg(2543, "Yes", False)
            Else
                Grid.Rows(j).Item(FaveCol) = aaMsg(2544, "No", False)
            End If
            If oResources.WorkbookHistory.AutoOpen(I) <> 0 Then
                Grid.Rows(j).Item(AutoOpenCol) = aaMsg(2543, "Yes", False)
            Else
                Grid.Rows(j).Item(AutoOpenCol) = aaMsg(2544, "No", False)
            End If
            Grid.Rows(j).Item(CatCol) = oResources.WorkbookHistory.Category(I)

            If Not isFile(oResources.WorkbookHistory.path(I)) Then
                Grid.Row = j
                For IFound = (Grid.Cols.Count - 1) To 0 Step -1
                    Grid.Col = IFound
                Next
            End If

            j = j + 1

nextI:
        Next I

        ' The cursor is placed only when at least one entry passed the filter.
        If Grid.Rows.Count > 1 Then
            Grid.Row = 1
            Grid.Col = BookCol
            ColOrder(BookCol) = 1
            ColOrder(DateCol) = 1
            ColOrder(PathCol) = 1
            ColOrder(FaveCol) = 1
            ColOrder(AutoOpenCol) = 1
            ColOrder(CatCol) = 1
        End If

        Grid.Select()

    End Sub

    ''' <summary>
    ''' Returns whether history entry i passes the current ShowMask. The three fixed masks test the
    ''' flags; any other mask must match the category text exactly.
    ''' </summary>
    Private Function OK2Show(ByVal i As Integer) As Boolean

        Dim retval As Boolean = False

        '  common case
        Select Case ShowMask

            Case "**"
                retval = True

            Case "*F"
                retval = oResources.WorkbookHistory.Favorite(i) <> 0

            Case "*A"
                retval = oResources.WorkbookHistory.AutoOpen(i) <> 0

            Case Else

                '  not a common lookup
                ' lookup by category

                If oResources.WorkbookHistory.Category(i) = ShowMask Then retval = True

        End Select

        Return retval

    End Function

    ''' <summary>
    ''' Writes 1 to n in column 0 in the current display order, so after a sort the numbers show
    ''' position and not the old order.
    ''' </summary>
    Private Sub GridRenumber()

        For i As Integer = 1 To Grid.Rows.Count - 1
            Grid.Rows(i).Item(0) = i
        Next

    End Sub

    ''' <summary>
    ''' Runs after a category edit, the only edit Grid_BeforeEdit allows. It saves the new text into
    ''' the history entry for that row.
    ''' </summary>
    Private Sub Grid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Grid.AfterEdit

        '  remember where we are
        Dim SaveCol As Integer = Grid.Col

        UpdateCategoryColumn(Grid.Row)

        '  restore this to the right column so a click will re-edit
        Grid.Col = SaveCol

    End Sub


    Private Sub Grid_AfterSort(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles Grid.AfterSort

        GridRenumber()

    End Sub


    ''' <summary>
    ''' MouseRow is 0 on the header and negative outside the rows, so both cases are ignored. A
    ''' double-click on the Workbook column opens the selection just as the Done button does.
    ''' </summary>
    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick

        If Grid.MouseRow <= 0 Then Exit Sub

        If Grid.MouseCol = FaveCol Then

            '  toggle the favorite flag and Grid display

            ToggleFavoriteColumn(Grid.MouseRow)

        ElseIf Grid.MouseCol = AutoOpenCol Then

            '  toggle the autoopen flag and Grid display

            ToggleAutoOpenColumn(Grid.MouseRow)

        ElseIf Grid.MouseCol = CatCol Then

            '  set the category
            SetCategoryColumn(Grid.MouseRow)

        ElseIf Grid.MouseCol = BookCol Then

            cmdDone_Click(sender, e)

        End If

    End Sub


    ''' <summary>
    ''' Opens or activates each workbook in the selected row range, and first minimizes the form
    ''' when auto-shrink is on.
    ''' </summary>
    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click

        If chkAutoShrink.Checked Then Shrink()

        Dim iR1 As Integer
        Dim iR2 As Integer
        Dim iRc As Integer
        Dim Book As String
        Dim BookPath As String

        ' Puts the range in order whatever the drag direction: Row 5 with RowSel 2 gives iR1 = 2
        ' and iR2 = 5, so rows 2 to 5 are handled.
        If Grid.RowSel > Grid.Row Then
            iR1 = Grid.Row
            iR2 = Grid.RowSel
        Else
            iR2 = Grid.Row
            iR1 = Grid.RowSel
        End If
        iRc = iR2 - iR1 + 1

        '  for each workbook selected on the Grid, open it
        For I As Integer = iR1 To iR2

            Book = Grid.Rows(I).Item(BookCol)
            BookPath = Grid.Rows(I).Item(PathCol)

            ' Errors from activating or opening are suppressed, so one workbook that fails does
            ' not stop the loop from reaching the next selected row.
            On Error Resume Next
            If xlIsWorkbookOpen(Book, BookPath) Then
                AddinModule.ExcelApp.Workbooks.Item(Book).Activate()
            Else
                Err.Clear()
                ' The full file name is built from the Path and Workbook cells of the row.
                AddinModule.ExcelApp.Workbooks.Open(PathAppend(BookPath, Book, "", ""))
                If Err.Number <> 0 Then
                End If
            End If
            On Error GoTo 0

        Next I

    End Sub


    ''' <summary>
    ''' Cleans the history and saves the cursor rows and column widths before InitGrid. Because
    ''' InitGrid reads the widths back from settings, saving them first keeps any widths the user
    ''' has just dragged.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click

        oResources.WorkbookHistory.CleanUp()

        xlaSaveSetting("Settings", "WorkbookHistoryGridRow", Grid.Row)
        xlaSaveSetting("Settings", "WorkbookHistoryGridRowSel", Grid.RowSel)
        xlaSaveSetting("Settings", "WorkbookHistoryGridNumberColWidth", Grid.Cols(NumberCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridBookColWidth", Grid.Cols(BookCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridDateColWidth", Grid.Cols(DateCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridPathColWidth", Grid.Cols(PathCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridFaveColWidth", Grid.Cols(FaveCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridAutoOpenColWidth", Grid.Cols(AutoOpenCol).Width)
        xlaSaveSetting("Settings", "WorkbookHistoryGridCatColWidth", Grid.Cols(CatCol).Width)

        InitGrid()

    End Sub


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Finds the history entry by the row's full path and stores the row's Category cell in it. The
    ''' combo is then rebuilt so a new category shows up as a filter. A lookup result of 0 or less
    ''' means no entry was found, and nothing is changed.
    ''' </summary>
    Private Sub UpdateCategoryColumn(ByVal r As Integer)

        Dim sWKBpath As String
        Dim iWKB As Integer

        '  The category entry has been changed on this row, update
        '  the history with the category in the grid
        sWKBpath = PathAppend(Grid.Rows(r).Item(PathCol), Grid.Rows(r).Item(BookCol), "", "")
        iWKB = oResources.WorkbookHistory.GetItemByPath(sWKBpath)
        If iWKB > 0 Then
            oResources.WorkbookHistory.SetCategory(iWKB, Grid.Rows(r).Item(CatCol))
            RebuildShowCombo()
        End If

    End Sub

    ''' <summary>
    ''' Flips the Favorite flag by comparing the cell with the localized "Yes" text. It updates the
    ''' cell and the history entry together, storing 1 or 0.
    ''' </summary>
    Private Sub ToggleFavoriteColumn(ByVal r As Integer)

        Dim sWKBpath As String
        Dim iWKB As Integer

        sWKBpath = PathAppend(Grid.Rows(Grid.MouseRow).Item(PathCol), Grid.Rows(Grid.MouseRow).Item(BookCol), "", "")
        iWKB = oResources.WorkbookHistory.GetItemByPath(sWKBpath)
        If iWKB > 0 Then
            If Grid.Rows.Item(r).Item(FaveCol) = aaMsg(2543, "Yes", False) Then
                Grid.Rows.Item(r).Item(FaveCol) = aaMsg(2544, "No", False)
                oResources.WorkbookHistory.SetFavorite(iWKB, 0)
            Else
                Grid.Rows.Item(r).Item(FaveCol) = aaMsg(2543, "Yes", False)
                oResources.WorkbookHistory.SetFavorite(iWKB, 1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Flips the AutoOpen flag in the same way, by comparing the cell with the localized "Yes" text
    ''' and writing the new value to the cell and to the history entry.
    ''' </summary>
    Private Sub ToggleAutoOpenColumn(ByVal r As Integer)

        Dim sWKBpath As String
        Dim iWKB As Integer

        sWKBpath = PathAppend(Grid.Rows(r).Item(PathCol), Grid.Rows(r).Item(BookCol), "", "")
        iWKB = oResources.WorkbookHistory.GetItemByPath(sWKBpath)
        If iWKB > 0 Then
            If Grid.Rows.Item(r).Item(AutoOpenCol) = aaMsg(2543, "Yes", False) Then
                Grid.Rows.Item(r).Item(AutoOpenCol) = aaMsg(2544, "No", False)
                oResources.WorkbookHistory.SetAutoOpen(iWKB, 0)
            Else
                Grid.Rows.Item(r).Item(AutoOpenCol) = aaMsg(2543, "Yes", False)
                oResources.WorkbookHistory.SetAutoOpen(iWKB, 1)
            End If
        End If

    End Sub

    Private Sub Shrink()
        ' set to minimized state
        Me.WindowState = FormWindowState.Minimized

    End Sub

#End Region

#Region "  Object Event Procedures "

    Private Sub chkAutoShrink_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoShrink.CheckedChanged

        xlaSaveSettingChecked("Settings", "WorkbookHistoryAutoShrink", chkAutoShrink.Checked)

    End Sub

    Private Sub chkAlwaysOnTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlwaysOnTop.CheckedChanged

        ' Skipped during Initialize, while the saved value is being restored into the checkbox.
        If Initializing Then Exit Sub
        xlaSaveSettingChecked("Settings", "WorkbookHistoryAlwaysOnTop", chkAlwaysOnTop.Checked)

    End Sub

    ''' <summary>
    ''' Writes the grid, header included, into a worksheet chosen through wksSchema.SelectSheet. The
    ''' sheet then gets schema formatting and a column auto-fit.
    ''' </summary>
    Private Sub cmdSaveAsSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAsSheet.Click

        '  export this list to a new worksheet

        If AddinModule.ExcelApp.Workbooks.Count = 0 Then
            jwMsgBox(aaMsg(2546, "There are no workbooks open", False), True)
            Exit Sub
        End If

        Dim s As String

        s = wksSchema.SelectSheet(aaMsg(2547, "Workbook Listing", False), False, "", False)
        ' An empty name means the choice was cancelled, and focus goes back to this form.
        If s = "" Then
            Me.Select()
            Exit Sub

        End If

        With CType(AddinModule.ExcelApp.ActiveSheet, xl.Worksheet)
            ' The array is 1-based and has one array row for each grid row, so grid row r - 1 goes
            ' into array row r. Grid columns 1 to 6 are copied and the number column is left out.
            Dim Arr As Object = xlCreateRangeArray(Grid.Rows.Count, 6)
            ' Screen updating stays off while the block is written and is turned back on at the
            ' end.
            xlScreenRefresh(False, False, False)

            For r As Integer = 1 To Grid.Rows.Count
                Arr(r, 1) = Grid.Rows(r - 1).Item(1)
                Arr(r, 2) = Grid.Rows(r - 1).Item(2)
                Arr(r, 3) = Grid.Rows(r - 1).Item(3)
                Arr(r, 4) = Grid.Rows(r - 1).Item(4)
                Arr(r, 5) = Grid.Rows(r - 1).Item(5)
                Arr(r, 6) = Grid.Rows(r - 1).Item(6)
                ' Array row 1 holds the headers. Each data row's Workbook cell becomes a hyperlink
                ' formula to its full file name, in square brackets.
                If r > 1 Then
                    Dim i As String = "[" & PathAppend(Arr(r, 3), Arr(r, 1), "", "") & "]"
                    Arr(r, 1) = "=" & xlHyperlinkExpression(i, Arr(r, 1))
                End If
            Next

            ' The whole block is written in one assignment, not one cell at a time.
            .Range(xlMakeRange(1, 1, Grid.Rows.Count, 6)).Value = Arr

            s = THISAPP & " Workbook Listing" & vbLf
            s = s & "//"

            Dim oSchema As New clsWorksheetSchema
            If oSchema.Init("", "", False, True, True) Then

                oSchema.FormatSheet(1, 1, True, s, False, True, True, True, False)

                oSchema.AutoFit()
                oResources.SetCurrentSheet("")
            End If

        End With

        StatusDone()
        xlScreenRefresh(True, False, False)

    End Sub

    ''' <summary>
    ''' Rebuilds the filter list. Three fixed entries come first, at indices 0 to 2, followed by one
    ''' "Category=name" entry for each distinct non-empty category in first-seen order. Categories
    ''' A, "", B, A give the entries Category=A and Category=B.
    ''' </summary>
    Private Sub RebuildShowCombo()

        Dim I As Integer
        Dim cSelIdx As Integer
        Dim S As String
        Dim cCats As Integer
        Dim found As Boolean
        Dim found2 As Integer
        Dim Cats As Object

        cSelIdx = cmbShow.SelectedIndex

        cmbShow.Items.Clear()
        cmbShow.Items.Add(aaMsg(2550, "Show All", False))
        cmbShow.Items.Add(aaMsg(2551, "Show Favorites", False))
        cmbShow.Items.Add(aaMsg(2552, "Show AutoOpen", False))

        Cats = xlCreateRangeArray(oResources.WorkbookHistory.Count() + 1, 0)
        cCats = 0
        For I = 1 To oResources.WorkbookHistory.Count()
            S = oResources.WorkbookHistory.Category(I)
            If S = "" Then GoTo nextI

            ' keep track of what we've added so far
            found = False
            ' A linear search over the categories collected so far, so each one is added only
            ' once.
            For found2 = 1 To cCats
                If Cats(found2) = S Then
                    found = True
                    Exit For
                End If
            Next found2

            If Not found Then
                cCats = cCats + 1
                Cats(cCats) = S
            End If

nextI:
        Next I

        For found2 = 1 To cCats
            cmbShow.Items.Add(aaMsg(2542, "Category", False) & "=" & Cats(found2))
        Next found2

        ' The earlier index may no longer exist when a category has gone, and setting it would
        ' then throw. Errors are suppressed, and the selection is left as it was after the
        ' rebuild.
        On Error Resume Next
        cmbShow.SelectedIndex = cSelIdx

    End Sub

    Private Sub SetCategoryColumn(ByVal r As Integer)

        '  nothing to do here

    End Sub

    ''' <summary>
    ''' Turns the chosen entry into ShowMask. For a category entry the text after the first "="
    ''' becomes the mask, so "Category=Budget" gives "Budget". The grid is then rebuilt with the new
    ''' filter.
    ''' </summary>
    Private Sub cmbShow_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbShow.SelectedIndexChanged

        Select Case cmbShow.SelectedIndex
            Case 0 ' show all
                ShowMask = "**"
            Case 1 ' show faves
                ShowMask = "*F"
            Case 2 ' show autoopen
                ShowMask = "*A"
            Case Else ' by category
                Dim iEq As Integer
                iEq = InStr(1, cmbShow.Items(cmbShow.SelectedIndex).ToString, "=", vbTextCompare)
                If iEq > 0 Then
                    ShowMask = Mid(cmbShow.Items(cmbShow.SelectedIndex).ToString, iEq + 1)
                End If
        End Select

        cmdRefresh_Click(sender, e)

    End Sub


    ''' <summary>
    ''' Handles both Resize and Shown. It skips minimized or very small windows, where the sizes
    ''' below could turn negative. The grid box's Left is used as the margin. With a client width of
    ''' 600, a button box 100 wide and Left 8, the grid box becomes 600 - 100 - 24 = 476 wide and
    ''' the button box moves to 8 + 476 + 8 = 492.
    ''' </summary>
    Private Sub frmWKBHistory_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.Shown

        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        If Me.ClientSize.Height <= 80 Then Exit Sub
        If Me.ClientSize.Width <= 180 Then Exit Sub

        '  resize the grid to fit the form and readjust the buttons
        GroupBoxGrid.Width = ClientSize.Width - GroupBoxButtons.Width - GroupBoxGrid.Left * 3
        GroupBoxGrid.Height = ClientSize.Height - GroupBoxOptions.Height - GroupBoxGrid.Top * 3
        GroupBoxButtons.Left = GroupBoxGrid.Left + GroupBoxGrid.Width + GroupBoxGrid.Left
        GroupBoxButtons.Height = ClientSize.Height - GroupBoxButtons.Top * 2

        Grid.Width = GroupBoxGrid.Width - Grid.Left * 2
        Grid.Height = GroupBoxGrid.Height - Grid.Top * 2

        GroupBoxOptions.Top = GroupBoxGrid.Top + GroupBoxGrid.Height + GroupBoxGrid.Top
        GroupBoxOptions.Width = GroupBoxGrid.Width
        cmbShow.Width = GroupBoxOptions.Width - cmbShow.Left * 2

    End Sub

    ''' <summary>
    ''' Opens Windows Explorer on the cursor row's folder. The folder is passed as "/e," followed by
    ''' the quoted path, and the final 1 asks for a normal window.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click

        Dim sBook As String
        Dim sPath As String
        Dim sFullPath As String

        sBook = Grid.Rows(Grid.Row).Item(BookCol)
        sPath = Grid.Rows(Grid.Row).Item(PathCol)

        sFullPath = "/e,""" & sPath & """"
        x3264.ShellExecute(0, "open", "explorer.exe", sFullPath, "", 1)

    End Sub

    Private Sub Grid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.Click

        ' just here for completeness

    End Sub

    ''' <summary>
    ''' Cancels editing in any column except Category, so only the category text can be typed into.
    ''' </summary>
    Private Sub Grid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Grid.BeforeEdit

        '  we can only edit the category column
        If Grid.Col <> CatCol Then
            e.Cancel = True
        End If

    End Sub

#End Region

End Class
