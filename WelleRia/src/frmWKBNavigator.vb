' Shows a navigator window that lists every open Excel workbook with its worksheets. From it the
' user can activate, create, rename, hide, protect, copy, move, combine, delete, print, open, save
' and close them. LoadSheets rebuilds two parallel structures on each refresh. One is the lstWB
' listbox, where book rows are unindented and sheet rows start with two spaces. The other is the
' lstWBTags array, which holds the bare book or sheet name at the same index; a grid of sheet
' details is filled alongside. GetBook and GetSheet turn a listbox index back into names, and most
' command handlers finish by calling LoadSheets and SelectSheet to redraw and reselect. The
' Initializing flag keeps the selection handlers from activating sheets while the list is filled,
' and globals such as xlSelectedBook and xlSelectedSheet carry the chosen sheet out to callers.
Option Strict Off
Option Explicit On
Imports Excel = Microsoft.Office.Interop.Excel
Friend Class frmWKBNavigator
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Key passed to ScriptEmitFormSettings and ShowSettingsMenu to identify this form's settings.
    ''' </summary>
    Const SettingsType As String = "frmWKBNavigator"
    ''' <summary>
    ''' The value "@" makes cmdNewSheet create a temporary sheet without prompting and makes
    ''' LoadSheets list the current sheet; any other value is the default text of the new-sheet
    ''' prompt and makes LoadSheets omit the current sheet.
    ''' </summary>
    Public sNewSheetNameTemplate As String
    ''' <summary>
    ''' When either select flag is set, FormClosing skips saving the always-on-top setting and the
    ''' window position.
    ''' </summary>
    Public bSelectWks As Boolean
    Public bSelectWkb As Boolean
    Public bAllowOpenBook As Boolean
    Public bAllowCreate As Boolean
    ''' <summary>
    ''' When True, the selection handlers still record xlSelectedBook and xlSelectedSheet but do not
    ''' activate the sheet in Excel.
    ''' </summary>
    Public bDontActivate As Boolean

    ''' <summary>
    ''' Full size is recorded at the end of Initialize and restored by GroupBox1_MouseDown and the
    ''' form's Click handler.
    ''' </summary>
    Private fullSizeHeight As Integer
    Private fullSizeWidth As Integer
    ''' <summary>
    ''' Minimum size (40 by 200, set in Initialize) is applied by the shrink button.
    ''' </summary>
    Private minSizeHeight As Integer
    Private minSizeWidth As Integer
    Private origTop As Integer
    Private origLeft As Integer
    Private shrinkTop As Integer
    Private shrinkLeft As Integer
    Public ParentWindow As Integer
    ''' <summary>
    ''' True only while cmdCombine's call to CopyMoveSheet runs; it switches that method to append
    ''' mode and a different destination prompt, and stops cmdNewSheet from reloading the list.
    ''' </summary>
    Private bCombine As Boolean
    ''' <summary>
    ''' Reset to "" at the start of each cmdNewSheet attempt, so it stays empty when the user
    ''' cancels or creation fails.
    ''' </summary>
    Private NewSheetCreated As String
    ''' <summary>
    ''' Holds, at the same index as each lstWB row, the bare book name for a book row or the bare
    ''' sheet name for a sheet row, without indentation or the " [..]" property suffix.
    ''' </summary>
    Private lstWBTags As Object
    ''' <summary>
    ''' True from the constructor until the end of Initialize, and briefly around the reload in
    ''' lstWB_SelectedIndexChanged; the selection handlers return at once while it is set.
    ''' </summary>
    Private Initializing As Boolean
    '
    Const colBookName = 1
    Const colSheetName = 2
    Const colSheetProperties = 3
    Const colSheetRows = 4
    Const colSheetCols = 5

    Public Sub New()
        MyBase.New()
        ' Set before InitializeComponent so that events raised while the controls are being built
        ' are ignored by the selection handlers.
        Initializing = True
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Returns False without filling anything if adFormInitialize fails. Otherwise it fills the
    ''' list, preselects the active sheet and records the sizes. Because Initializing stays True
    ''' throughout, SelectSheet here only highlights a row and neither activates a sheet nor sets
    ''' the selection globals.
    ''' </summary>
    Public Function Initialize() As Boolean
        Dim i As Integer
        '
        ' Initialization
        '
        Initialize = adFormInitialize(Me, False)
        If Not Initialize Then Exit Function
        'Position the form
        RestoreFormPosition(Me, False)
        '
        'Populate selected book
        LoadSheets()
        ' With no workbook or no active sheet the assignments fail and are skipped, leaving the
        ' earlier values of xlCurrentBook and xlCurrentSheet in place.
        On Error Resume Next
        xlCurrentBook = AddinModule.ExcelApp.ActiveWorkbook.Name
        xlCurrentSheet = AddinModule.ExcelApp.ActiveSheet.name
        On Error GoTo 0
        SelectSheet(xlCurrentBook, xlCurrentSheet)

        ' If this changes Checked, chkAlwaysOnTop_CheckedChanged fires and writes the same value
        ' straight back to the settings.
        chkAlwaysOnTop.Checked = xlaGetSettingChecked("Settings", "NavigatorAlwaysOnTop", True)
        '
        ' Initialize dialog box variables
        '
        fullSizeHeight = Me.Height
        fullSizeWidth = Me.Width
        minSizeHeight = 40
        minSizeWidth = 200
        '
        origTop = Me.Top
        origLeft = Me.Left
        '
        xlSelectedBook = ""
        xlSelectedSheet = ""
        Initializing = False

        Initialize = True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Settings and position are persisted only when the form is used as a free navigator, not
        ' as a book or sheet picker.
        If Not bSelectWks And Not bSelectWkb Then
            xlaSaveSettingChecked("Settings", "NavigatorAlwaysOnTop", Me.chkAlwaysOnTop.Checked)
            SaveFormPosition(Me, False)
        End If
        '
        bWorkbookNavigatorOpen = False
        oResources.UpdateCheckboxMenus()
        oAddin.InvalidateRibbonControl("adWorkbooksNavigatorCheckbox")
        ' Only a user-initiated close clears the selection globals; other close reasons leave them
        ' for the caller to read.
        If e.CloseReason = CloseReason.UserClosing Then
            xlSelectedBook = ""
            xlSelectedSheet = ""
        End If
    End Sub
    Private Sub GridInitialize()
        ' Errors are ignored, so with only the header row present RemoveRange(1, 0) removes
        ' nothing and the header texts are still rewritten.
        On Error Resume Next
        ' Keeps row 0, which holds the column captions, and removes every data row.
        Grid.Rows.RemoveRange(1, Grid.Rows.Count - 1)
        Grid.Cols.Count = 6
        '
        Grid.Rows(0).Item(colBookName) = aaMsg(2042, "Workbook", False)
        Grid.Rows(0).Item(colSheetName) = aaMsg(2043, "Worksheet", False)
        Grid.Rows(0).Item(colSheetProperties) = aaMsg(3249, "Properties", False)
        Grid.Rows(0).Item(colSheetRows) = aaMsg(3250, "Rows", False)
        Grid.Rows(0).Item(colSheetCols) = aaMsg(2958, "Columns", False)
    End Sub
    ''' <summary>
    ''' Appends one grid row per listed sheet; any exception is swallowed so a failing row does not
    ''' stop LoadSheets.
    ''' </summary>
    Private Sub GridAddRow(ByVal book As String, ByVal sheet As String, ByVal props As String, _
                           ByVal nRows As Integer, ByVal ncols As Integer)
        Dim gRow As C1.Win.C1FlexGrid.Row
        '
        Try
            gRow = Grid.Rows.Add
            gRow.Item(colBookName) = book
            gRow.Item(colSheetName) = sheet
            gRow.Item(colSheetProperties) = props
            gRow.Item(colSheetRows) = nRows
            gRow.Item(colSheetCols) = ncols
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' A book whose name equals IgnoreBook gets no list row, no tag and no grid rows.
    ''' </summary>
    Public Sub LoadSheets(Optional ByVal IgnoreBook As String = "")
        Dim book As Excel.Workbook
        Dim sheet As Excel.Worksheet
        Dim itemCount As Integer
        Dim sProps As String
        Dim bookProperties As String
        Dim thisBook As String
        Dim NewSheetCurrentBook As Integer
        '
        ' Load combobox with sheet names that we want to see
        '
        On Error Resume Next
        GridInitialize()
        lstWB.Items.Clear()
        '
        ' Get a count of all sheets in all books for lstWB tags array
        '
        itemCount = AddinModule.ExcelApp.Workbooks.Count
        For Each book In AddinModule.ExcelApp.Workbooks
            itemCount = itemCount + book.Worksheets.Count
        Next
        ' New Object(n) creates slots 0 to n; with two books of 3 and 1 sheets, itemCount is 2+3+1
        ' = 6 and the array has 7 slots.
        lstWBTags = New Object(itemCount) {}
        ' From here itemCount is the index of the next row added to lstWB, which keeps each tag
        ' aligned with its row.
        itemCount = 0
        '
        ' Now populate the workbook list
        '
        For Each book In AddinModule.ExcelApp.Workbooks
            If book.Name = IgnoreBook Then GoTo NextBook
            bookProperties = ""
            '
            If book.Saved = False Then bookProperties = aaMsg(2484, "Changed", False)
            If book.ProtectStructure Then
                If bookProperties = "" Then
                    bookProperties = aaMsg(2485, "Protected", False)
                Else
                    bookProperties = bookProperties & aaMsg(2486, ",Protected", False)
                End If
            End If
            If book.ProtectWindows Then
                If bookProperties = "" Then
                    bookProperties = aaMsg(2485, "Protected", False)
                Else
                    ' Structure and window protection both map to the same "Protected" text, so a
                    ' case-insensitive search prevents it from being added twice.
                    If InStr(1, bookProperties, aaMsg(2485, "Protected", False), CompareMethod.Text) > 0 Then
                        '
                        'already marked as protected
                    Else
                        bookProperties = bookProperties & aaMsg(2486, ",Protected", False)
                    End If
                End If
            End If
            ' Book rows are never indented; SelectSheet strips the " [" suffix again when matching
            ' book names.
            If bookProperties = "" Then
                lstWB.Items.Add(book.Name)
            Else
                lstWB.Items.Add(book.Name & " [" & bookProperties & "]")
            End If
            ' The tag of a book row is the book name, so GetSheet and GetBook agree on book rows.
            ' Handlers compare them to tell books from sheets, and a sheet with its book's exact
            ' name is treated the same way.
            lstWBTags(itemCount) = book.Name
            itemCount += 1
            ' The book name goes to GridAddRow only until the first sheet has been processed,
            ' after which it is cleared. If that first sheet is the omitted current sheet, no grid
            ' row of the book carries the name.
            thisBook = book.Name
            For Each sheet In book.Worksheets
                Dim bProtected As Boolean
                '
                bProtected = False
                sProps = ""
                ' Very hidden and hidden sheets get their own property text, and protected
                ' contents are appended after it.
                Select Case sheet.Visible
                    Case Excel.XlSheetVisibility.xlSheetVeryHidden
                        sProps = aaMsg(2487, "VeryHidden", False)
                        bProtected = True
                    Case Excel.XlSheetVisibility.xlSheetHidden
                        sProps = aaMsg(2122, "Hidden", False)
                        bProtected = True
                End Select
                If sheet.ProtectContents Then
                    If sProps = "" Then
                        sProps = aaMsg(2485, "Protected", False)
                    Else
                        sProps = sProps & aaMsg(2486, ",Protected", False)
                    End If
                End If
                ' The comparison is case-insensitive. A matching sheet gets no list row, no tag
                ' and no grid row, except when the template is "@".
                If (sNewSheetNameTemplate <> "@" And _
                    LCase(book.Name) = LCase(xlCurrentBook) And _
                    LCase(sheet.Name) = LCase(xlCurrentSheet)) Then
                    '
                    ' Don't display the current worksheet - you cant hide or delete it!
                    '
                    NewSheetCurrentBook = 1
                Else
                    If sProps = "" Then
                        ' The two-space prefix is the only marker of a sheet row; every
                        ' sheet-versus-book test in this form checks for a leading space.
                        lstWB.Items.Add("  " & sheet.Name)
                    Else
                        lstWB.Items.Add("  " & sheet.Name & " [" & sProps & "]")
                    End If

                    ' Stored at the same index as the row just added, so GetSheet(index) returns
                    ' the bare sheet name.
                    lstWBTags(itemCount) = sheet.Name
                    itemCount += 1
                    GridAddRow(thisBook, sheet.Name, sProps, sheet.Rows.Count, sheet.Columns.Count)
                End If
                thisBook = ""
            Next

NextBook:
        Next

    End Sub
    ''' <summary>
    ''' Selects the list row for a book and sheet. With Sheet "", it selects the book row. With
    ''' Sheet "?", it selects the row after the book row, normally that book's first sheet. With
    ''' book "", it selects row 1 on the first pass. Otherwise it selects the row whose tag equals
    ''' Sheet within that book. With no match it selects row 0.
    ''' </summary>
    Private Sub SelectSheet(ByVal book As String, ByVal Sheet As String, Optional ByVal bSetFocus As Boolean = False)
        Dim thisBook As String
        Dim nl As Integer
        '
        thisBook = ""
        For i As Integer = 0 To lstWB.Items.Count - 1
            ' thisBook tracks the last book row passed; its suffix is cut at " [", so "Book1.xlsx
            ' [Changed]" becomes "Book1.xlsx".
            If Not lstWB.Items(i).ToString.StartsWith(" ") Then
                thisBook = lstWB.Items(i).ToString()
                nl = InStr(1, thisBook, " [", CompareMethod.Text)
                If (nl > 0) Then
                    thisBook = Mid(thisBook, 1, nl - 1)
                End If
            End If
            If Sheet = "" And thisBook = book Then
                SelectWBItem(i)
                If bSetFocus Then
                    'to allow return key for OK if desired
                    'place focus in list box
                    On Error Resume Next
                    lstWB.Select()
                End If
                Exit Sub
            ElseIf Sheet = "?" And thisBook = book Or book = "" Then
                On Error Resume Next
                ' If i + 1 is past the last row, SelectWBItem catches the resulting exception and
                ' nothing ends up selected.
                SelectWBItem(i + 1)
                If bSetFocus Then
                    'to allow return key for OK if desired
                    'place focus in list box
                    lstWB.Select()
                End If
                On Error GoTo 0
                Exit Sub
            ElseIf GetSheet(i) = Sheet And thisBook = book Then
                SelectWBItem(i)
                If bSetFocus Then
                    'to allow return key for OK if desired
                    'place focus in list box
                    On Error Resume Next
                    lstWB.Select()
                End If
                Exit Sub
            End If
        Next

        On Error Resume Next
        ' Fallback when no row matched, for example when the requested sheet is not listed.
        SelectWBItem(0)
        If bSetFocus Then
            'to allow return key for OK if desired
            'place focus in list box
            lstWB.Select()
        End If
    End Sub
    ''' <summary>
    ''' Returns the tag at the row index: a sheet name on a sheet row, the book name on a book row.
    ''' </summary>
    Private Function GetSheet(ByVal i As Integer) As String
        GetSheet = lstWBTags(i)
    End Function
    ''' <summary>
    ''' Walks upward from row i to the nearest unindented row and returns its tag. With rows
    ''' "Book1", "  A", "  B", "Book2", "  C", GetBook(2) stops at row 0 and GetBook(4) at row 3.
    ''' </summary>
    Private Function GetBook(ByVal i As Integer) As String
        Dim nl As Integer
        '
        For nl = i To 0 Step -1
            If (Not lstWB.Items(nl).ToString.StartsWith(" ")) Then
                Exit For
            End If
        Next nl
        ' With i = -1 (no selection) the loop body never runs and nl stays -1, so the result is
        ' clamped to row 0, the first book.
        If (nl <= 0) Then
            nl = 0
        End If
        GetBook = lstWBTags(nl)
    End Function
    ''' <summary>
    ''' Shared by copy, move and combine. It first validates the selection and then asks for the
    ''' destination. Each selected sheet row is then copied or moved into it, optionally one new
    ''' saved workbook per sheet. Finally the list is reloaded.
    ''' </summary>
    Private Sub CopyMoveSheet(ByVal nType As Integer)
        Dim sdstBook As String
        Dim sdstSheet As String
        Dim snewSheet As String
        Dim bInserting As Boolean
        Dim li As Integer
        Dim ns As Integer
        Dim ncs As Integer
        '
        'nType 1 means Copy, otherwise Move
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'You must have a book selected
        If lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2489, "You have not selected a worksheet", False), True)
            Exit Sub
        End If
        ' lstWB.Text reflects only the first selected row; book rows later in a multi-selection
        ' are skipped by the m_book <> m_sheet tests below. In combine mode cmdCombine has already
        ' checked every row.
        If (Mid(lstWB.Text, 1, 1) <> " ") And Not bCombine Then
            jwMsgBox(aaMsg(2490, "You may only copy/move a worksheet.", False), True)
            Exit Sub
        End If
        ' Every selected row is checked before anything changes, so one hidden or protected sheet
        ' cancels the whole operation.
        For Each li In lstWB.SelectedIndices
            Dim m_book As String
            Dim m_sheet As String
            '
            m_book = GetBook(li)
            m_sheet = GetSheet(li)
            If xlIsSheetHidden(m_book, m_sheet) Or xlIsSheetProtected(m_book, m_sheet) Then
                jwMsgBox(aaMsg(2491, "This operation cannot be performed on hidden or protected worksheets", False), True)
                Exit Sub
            End If
        Next
        sdstBook = ""
        snewSheet = ""
        sdstSheet = ""
        '
        'Select the dst book
        If bCombine Then
            If Not xlSelectWorkBook(aaMsg(2492, "Select Destination", False), aaMsg(3252, "Sheets will be appended to the selected worksheet", False), False) Then Exit Sub
        Else
            If Not xlSelectWorkBook(aaMsg(2492, "Select Destination", False), aaMsg(2493, "Sheets will be inserted after your selection", False), True) Then
                If Not xlSeparateWorkbooksSelected Then Exit Sub
            End If
        End If
        Dim destinationPath As String
        Dim destinationName As String
        On Error Resume Next
        destinationName = ""
        destinationPath = ""
        ' Separate-workbooks mode asks for a folder, starting from the active workbook's folder,
        ' and an empty choice cancels.
        If (xlSeparateWorkbooksSelected) Then
            destinationPath = PathOf(AddinModule.ExcelApp.ActiveWorkbook.FullName)
            destinationPath = SelectFolder(destinationPath, aaMsg(3253, "Select the destination folder for the separate workbooks", False))
            If (destinationPath = "") Then
                Exit Sub
            End If
            '
            ' OK, got a directory. Now get the workbook's name
            '
            destinationName = " "
            While True
                destinationName = InputBox(aaMsg(3254, "Workbook names will be derived from the selected sheet names. Enter an optional prefix for the workbook names.", False), aaMsg(3255, "Enter Workbook Prefix", False), destinationName)
                If (destinationName = "") Then
                    Exit Sub
                End If
                destinationName = destinationName.Trim()
                If (isValidFileName(destinationName)) Then
                    Exit While
                End If
                jwMsgBox(aaMsg(3256, "You have specified invalid filename characters in the prefix", False), True)
            End While
        End If
        sdstBook = xlSelectedBook
        sdstSheet = xlSelectedSheet
        ' Combining means appending into the destination sheet; the same flag triggers the column
        ' autofit after the loop.
        bInserting = bCombine
        ' ns counts only sheet rows (book rows have equal book and sheet names) and starts at 0;
        ' it is the total shown in the progress text.
        For Each li In lstWB.SelectedIndices
            Dim m_book As String
            Dim m_sheet As String
            '
            m_book = GetBook(li)
            m_sheet = GetSheet(li)
            If m_book <> m_sheet Then ns = ns + 1
        Next
        '
        'Copy or Move selected sheets
        xlScreenRefresh(False, False, False)
        ' Progress counter is 1-based: with three sheets the status shows 1 of 3, 2 of 3, then 3
        ' of 3.
        ncs = 1
        xlAddinStatus = 2
        Dim separateBook As Excel.Workbook = Nothing  ' used for writing to separate books
        Dim sheetCount As Integer = 0   ' used for separate books
        For Each li In lstWB.SelectedIndices
            Dim m_book As String
            Dim m_sheet As String
            '
            m_book = GetBook(li)
            m_sheet = GetSheet(li)
            If m_book <> m_sheet Then
                '
                'Move or Copy selected sheets
                UpdateStatusPC(aaMsg(2494, "Copying ", False) & m_sheet, ncs, ns, "")
                ncs = ncs + 1
                snewSheet = m_sheet
                If (xlSeparateWorkbooksSelected) Then
                    ' In separate mode each sheet gets a fresh workbook whose first sheet is the
                    ' anchor; sheetCount is taken before the copy adds one more sheet.
                    separateBook = AddinModule.ExcelApp.Workbooks.Add()
                    sdstBook = separateBook.Name
                    sdstSheet = separateBook.Worksheets(1).name
                    sheetCount = separateBook.Worksheets.Count
                End If
                ' Only CopySheet receives bInserting; MoveSheet always creates a new sheet in the
                ' destination.
                If nType = 1 Then
                    CopySheet(m_book, m_sheet, sdstBook, snewSheet, sdstSheet, bInserting)
                Else
                    MoveSheet(m_book, m_sheet, sdstBook, snewSheet, sdstSheet)
                End If
                ' Deleting sheet 2 sheetCount times leaves exactly one sheet, the one at position
                ' 1. A new book with 3 sheets has 4 after the copy, and three deletions of index 2
                ' leave the first, so this keeps the copy only if it occupies position 1.
                If (xlSeparateWorkbooksSelected) Then
                    Dim j As Integer
                    For j = 1 To sheetCount
                        separateBook.Worksheets(2).Delete()
                    Next
                    ' File name is the destination folder plus the prefix, the source sheet name
                    ' and the extension taken from the new book's FullName; Close(False) then
                    ' skips the save prompt.
                    separateBook.SaveAs(PathAppend(destinationPath, destinationName & m_sheet & FileExtensionOf(separateBook.FullName), "", ""))
                    separateBook.Close(False)
                    separateBook = Nothing
                End If
            End If
        Next
        ' After all sheets are appended, the destination sheet's used columns are autofitted once.
        If bInserting Then
            snewSheet = sdstSheet
            AddinModule.ExcelApp.Workbooks.Item(sdstBook).Worksheets(snewSheet).UsedRange.Columns().autofit()
        End If
        xlAddinStatus = 0

        ' The form is shown again before the list is reloaded and the destination reselected.
        Show()

        'restore selected book and sheet
        LoadSheets()
        ' snewSheet holds the last source sheet name, or the destination sheet when combining.
        ' CopySheet receives the name ByVal, so any name xlCreateNewSheet chose is not seen here;
        ' when no row matches, SelectSheet falls back to row 0.
        SelectSheet(sdstBook, snewSheet)

        xlScreenRefresh(True, False, False)
        StatusDone()
        xlAddinStatus = 3
        If (xlSeparateWorkbooksSelected) Then
            jwMsgBox(aaMsg(3257, "Workbooks saved in", False) & vbLf & vbLf & destinationPath, True)
        End If

        Show()
        Me.Select()
    End Sub

    ''' <summary>
    ''' Copies the used area of the source sheet, from A1 to its last used cell. In append mode the
    ''' target is the anchor sheet, below its used area. Otherwise the target is a new sheet created
    ''' in dstBook, pasted at A1.
    ''' </summary>
    Private Sub CopySheet(ByVal srcBook As String, _
                          ByVal srcSheet As String, _
                          ByVal dstBook As String, _
                          ByVal dstSheet As String, _
                          ByVal dstSheetAnchor As String, _
                          Optional ByVal bAppend As Boolean = False)
        Dim dstRange As String
        Dim wksSrcSheet As Excel.Worksheet
        Dim wksDstSheet As Excel.Worksheet
        Dim srcRange As String
        '
        'set the source sheet
        wksSrcSheet = AddinModule.ExcelApp.Workbooks.Item(srcBook).Worksheets.Item(srcSheet)
        'select the dst sheet
        AddinModule.ExcelApp.Workbooks.Item(dstBook).Worksheets.Item(dstSheetAnchor).Activate()
        '
        ' Create a new sheet
        '
        If bAppend Then
            dstSheet = dstSheetAnchor
        Else
            If (xlBookSelectedOnly Or xlSeparateWorkbooksSelected) Then
                dstSheet = xlCreateNewSheet(dstSheet, dstBook, True, False, 30, Nothing)
            Else
                dstSheet = xlCreateNewSheet(dstSheet, dstBook, False, False, 30, Nothing)
            End If
        End If
        ' An empty name from xlCreateNewSheet means no sheet was made. Nothing is then copied, and
        ' MoveSheet sees an unchanged sheet count and keeps the source.
        If (dstSheet = "") Then Exit Sub
        wksDstSheet = AddinModule.ExcelApp.Workbooks.Item(dstBook).Worksheets.Item(dstSheet)
        '
        'Determine the ranges to be copied
        srcRange = xlMakeRange(1, 1, wksSrcSheet.UsedRange.Rows().Count + wksSrcSheet.UsedRange.Row - 1, wksSrcSheet.UsedRange.Columns().Count + wksSrcSheet.UsedRange.Column - 1)
        'copy the range

        If (bAppend) Then
            ' A one-cell used range counts as empty and the paste goes to A1. Otherwise it goes to
            ' column A of the row below the used range: used A1:F20 gives 20 + 1 = 21.
            If wksDstSheet.UsedRange.Rows.Count = 1 And wksDstSheet.UsedRange.Columns().Count = 1 Then
                dstRange = "A1"
            Else
                dstRange = xlMakeCellRange(wksDstSheet.UsedRange.Rows().Count + wksDstSheet.UsedRange.Row, 1)
            End If
        Else
            dstRange = "A1"
        End If
        ' Paste errors are ignored, so a failed copy leaves an empty new sheet without a message.
        On Error Resume Next
        wksDstSheet.Activate()
        wksSrcSheet.Range(srcRange).Copy(wksDstSheet.Range(dstRange))
        ' Autofit uses the source address on the new sheet and is skipped in append mode, where
        ' CopyMoveSheet autofits once at the end.
        If Not bAppend Then
            wksDstSheet.Range(srcRange).Columns.AutoFit()
        End If
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Moves by copying into a new sheet and then deleting the source. The delete happens only when
    ''' the destination book's sheet count grew, so a failed creation never loses data.
    ''' </summary>
    Private Sub MoveSheet(ByVal srcBook As String, _
                          ByVal srcSheet As String, _
                          ByVal dstBook As String, _
                          ByVal dstSheet As String, _
                          ByVal dstSheetAnchor As String)
        '
        Dim nSheets As Integer
        nSheets = AddinModule.ExcelApp.Workbooks.Item(dstBook).Worksheets.Count
        CopySheet(srcBook, srcSheet, dstBook, dstSheet, dstSheetAnchor)
        If AddinModule.ExcelApp.Workbooks.Item(dstBook).Worksheets.Count = nSheets Then Exit Sub
        '
        ' Now delete the original
        '
        AddinModule.ExcelApp.DisplayAlerts = False
        On Error Resume Next
        AddinModule.ExcelApp.Workbooks.Item(srcBook).Worksheets.Item(srcSheet).Delete()
        If Err.Number <> 0 Then
            jwMsgBox(aaMsg(2500, "Unable to delete sheet. Workbook may be protected.", False), True)
        End If
        AddinModule.ExcelApp.DisplayAlerts = True
    End Sub
    Public Sub EmitSettings(ByVal fil As String)

        ' Writes this form's settings, under SettingsType, to the given file.
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub


#Region "Form Event Handlers"
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Set dialog result for consistency with other dialog boxes
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Handles the shrink button: the current position is stored and the form drops to the minimum
    ''' size; clicking the form or GroupBox1 restores it.
    ''' </summary>
    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShrink.Click
        '
        'Make the form as small as possible
        '
        Me.origTop = Me.Top
        Me.origLeft = Me.Left
        Me.Height = minSizeHeight
        Me.Width = minSizeWidth
    End Sub
    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowSettingsMenu(Me, SettingsType)
    End Sub
    ''' <summary>
    ''' Creates a worksheet in the book of the selected row, or of the first book when nothing is
    ''' selected. The user's active sheet is kept, and the new sheet is selected in the list.
    ''' </summary>
    Private Sub cmdNewSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewSheet.Click
        Dim OldSheet As Excel.Worksheet
        Dim newSheet As String
        Dim Book As String
        Dim ScreenUpdating As Boolean
        '
        'Add a new sheet to a book
        'you can add sheets to any book without changing the selected book
        '
        NewSheetCreated = ""
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'Remember the active sheet
        On Error Resume Next
        OldSheet = AddinModule.ExcelApp.ActiveSheet
        On Error GoTo 0
        '
        'You must have one or more sheets
        If lstWB.Items.Count <= 0 Then
            Beep()
            Exit Sub
        End If
        '
        'Determine the book to add the sheet to
        Book = GetBook(lstWB.SelectedIndex)
        If xlIsBookProtected(Book) Then
            jwMsgBox(aaMsg(2491, "This operation cannot be performed on hidden or protected worksheets", False), True)
            Exit Sub
        End If
        On Error Resume Next
        ' Book is not passed to the xlCreateNewSheet call below, so activating it here is the only
        ' link between the chosen book and the creation.
        AddinModule.ExcelApp.Workbooks.Item(Book).Activate()
        'Get the name for the new sheet
        On Error GoTo 0
        newSheet = "Sheet" & CStr((AddinModule.ExcelApp.Workbooks.Item(Book).Worksheets.Count + 1))
        ' With "@" the prompt is skipped entirely; otherwise the template becomes the default text
        ' of the prompt.
        If (sNewSheetNameTemplate <> "@") Then
            newSheet = sNewSheetNameTemplate
        Else
            GoTo NoAsk
        End If
AskForName:
        newSheet = InputBox(aaMsg(2506, "Enter a name for the new worksheet", False), aaMsg(2507, "New Worksheet", False), newSheet)
        If newSheet = "" Then Exit Sub
        ' Names over 30 characters are rejected and the prompt reopens with the rejected text.
        If Len(newSheet) > 30 Then
            jwMsgBox(aaMsg(2508, "Worksheet names may be no longer than 30 characters.", False), True)
            GoTo AskForName
        End If
NoAsk:
        ''
        'Add the new sheet
        'After the current sheet
        If (sNewSheetNameTemplate = "@") Then
            Dim sheet As Excel.Worksheet
            sheet = xlCreateTempSheet()
            If sheet Is Nothing Then Exit Sub
            newSheet = sheet.Name
        Else
            newSheet = xlCreateNewSheet(newSheet, "", False, False, 30, Nothing)
            If newSheet = "" Then
                Exit Sub
            End If
        End If
        ''
        'Remember the new sheet
        NewSheetCreated = newSheet
        ''
        'Load up the new sheet
        ScreenUpdating = AddinModule.ExcelApp.ScreenUpdating
        If ScreenUpdating Then
            xlScreenRefresh(False, False, False)
        End If
        If OldSheet IsNot Nothing Then
            OldSheet.Activate()
        End If
        ' While combining, the list is not reloaded.
        If Not bCombine Then
            LoadSheets()
        End If
        ' Focus goes to the list so the Return key can act on the new selection.
        SelectSheet(Book, newSheet, True)
        If ScreenUpdating Then
            xlScreenRefresh(True, False, False)
        End If

    End Sub
    ''' <summary>
    ''' Toggles visibility of every selected sheet row and reports sheets that could not be changed.
    ''' It then reloads the list and reselects the originally selected index.
    ''' </summary>
    Private Sub cmdHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHide.Click
        Dim i As Integer
        Dim thisSheet As String
        Dim thisBook As String
        Dim li As Integer
        '
        'Toggle the selected worksheet(s) between hidden and visible
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'Must select a sheet
        If lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2495, "You have not selected anything to hide", False), True)
            Exit Sub
        End If
        '
        'Only a sheet can be hidden
        If Mid(lstWB.Text, 1, 1) <> " " Then
            jwMsgBox(aaMsg(2496, "You may only hide a worksheet.", False), True)
            Exit Sub
        End If
        '
        'Hide books/sheets of selection
        i = lstWB.SelectedIndex
        xlAddinStatus = 2
        For Each li In lstWB.SelectedIndices
            thisSheet = GetSheet(li)
            thisBook = GetBook(li)
            If (thisSheet <> thisBook) Then
                On Error Resume Next
                ' A sheet whose Visible reads as xlCorner or False is made visible; any other
                ' state is hidden.
                If (AddinModule.ExcelApp.Workbooks.Item(thisBook).Worksheets.Item(thisSheet).Visible = Excel.Constants.xlCorner _
                Or AddinModule.ExcelApp.Workbooks.Item(thisBook).Worksheets.Item(thisSheet).Visible = False _
                ) Then
                    AddinModule.ExcelApp.Workbooks.Item(thisBook).Worksheets.Item(thisSheet).Visible = True
                Else
                    AddinModule.ExcelApp.Workbooks.Item(thisBook).Worksheets.Item(thisSheet).Visible = False
                End If
                ' One warning per failing sheet, and the loop continues with the rest.
                If (Err.Number <> 0) Then
                    jwMsgBox(aaMsg(2497, "Warning: Unable to hide ", False) & thisSheet & aaMsg(2499, ". The workbook may be protected or it's the only visible worksheet in ", False) & thisBook, True)
                End If
                On Error GoTo 0
            End If
        Next
        xlAddinStatus = 0
        LoadSheets()
        SelectWBItem(i)

    End Sub
    Private Sub cmdCopySheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopySheet.Click
        CopyMoveSheet(1)
    End Sub
    ''' <summary>
    ''' Renames a single selected, visible, unprotected sheet. It prompts until Excel accepts the
    ''' name or the user cancels, then updates the row in place without reloading.
    ''' </summary>
    Private Sub cmdRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRename.Click
        Dim newName As String
        Dim li As Integer
        Dim sheet As String
        Dim Book As String
        Dim ThisSheet As Excel.Worksheet
        '
        'Rename the selected worksheet
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'You must have a selection
        If lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2515, "You have not selected anything to rename", False), True)
            Exit Sub
        End If
        If lstWB.SelectedItems.Count > 1 Then
            jwMsgBox(aaMsg(2516, "You may only select one item", False), True)
            Exit Sub
        End If
        If Mid(lstWB.Text, 1, 1) <> " " Then
            jwMsgBox(aaMsg(2517, "You may only rename a worksheet.", False), True)
            Exit Sub
        End If
        sheet = GetSheet(lstWB.SelectedIndex)
        Book = GetBook(lstWB.SelectedIndex)
        If xlIsSheetHidden(Book, sheet) Or xlIsSheetProtected(Book, sheet) Then
            jwMsgBox(aaMsg(2491, "This operation cannot be performed on hidden or protected worksheets", False), True)
            Exit Sub
        End If
        If (sheet = Book) Then
            jwMsgBox(aaMsg(2518, "You may only rename a worksheet", False), True)
            Exit Sub
        End If
        ThisSheet = xlGetSheet(Book, sheet)
        ' The prompt starts with the current name; after a rejected attempt it reopens with the
        ' rejected text.
        newName = GetSheet(lstWB.SelectedIndex)
AskForName:
        newName = InputBox(aaMsg(2519, "Enter a new name for ", False) & GetSheet(lstWB.SelectedIndex), aaMsg(2520, "Rename", False), newName)
        If newName = "" Then Exit Sub
        '
        'check for leading spaces. We require that sheet names in the navigator not begin
        'with a space only so we can determine if a name is sheet name or a book name when
        'we look at the lstWB.Text property
        If Mid(newName, 1, 1) = " " Then
            jwMsgBox(aaMsg(2978, "Worksheet names in the navigator may not begin with a space.", False), True)
            GoTo AskForName
        End If
        If Len(newName) > 30 Then
            jwMsgBox(aaMsg(2508, "Worksheet names may be no longer than 30 characters.", False), True)
            GoTo AskForName
        End If
        'Rename the sheet
        On Error Resume Next
        ' When Excel refuses the name, its error description is shown and the prompt reopens.
        AddinModule.ExcelApp.Workbooks.Item(Book).Worksheets.Item(sheet).name = newName
        If Err.Number <> 0 Then
            MsgBoxDebugPrint(Err.Description, 48, Nothing)
            GoTo AskForName
        End If
        On Error GoTo 0
        'If rename was successful, update the sheet list
        li = lstWB.SelectedIndex
        ' The row text loses any " [..]" property suffix until the next LoadSheets; the tag is
        ' updated so GetSheet returns the new name.
        lstWB.Items.Item(li) = "  " & newName
        SelectWBItem(li)
        lstWBTags(li) = newName

        '
        ' Update status label at bottom of form
        '
        UpdateStatusLabel()

    End Sub
    ''' <summary>
    ''' Appends two or more selected sheets into one destination sheet by running CopyMoveSheet in
    ''' copy mode with bCombine set.
    ''' </summary>
    Private Sub cmdCombine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCombine.Click
        Dim li As Integer
        '
        'Make sure selection is not a workbook
        If lstWB.Items.Count = 0 Then Exit Sub
        If lstWB.SelectedItems.Count <= 1 Then
            jwMsgBox(aaMsg(2850, "You must select 2 or more sheets", False), True)
            Exit Sub
        End If
        ' Every selected row must be a sheet, which lets CopyMoveSheet skip its own first-row
        ' check in combine mode.
        For Each li In lstWB.SelectedIndices
            If Not lstWB.Items.Item(li).ToString().StartsWith(" ") Then
                jwMsgBox(aaMsg(2524, "Please select a worksheet. You selected a workbook.", False), True)
                Exit Sub
            End If
        Next
        'start combining the sheets
        bCombine = True
        CopyMoveSheet(1)
        'reset the combine switch
        bCombine = False
    End Sub
    ''' <summary>
    ''' Deletes the selected sheet rows after confirmation. Book rows are skipped and the user is
    ''' told. Then the list is reloaded and a nearby row is selected.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim i As Integer
        Dim bBookSkipped As Boolean
        Dim thisSheet As String
        Dim thisBook As String
        Dim li As Integer
        '
        'Delete the selected worksheets
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'You must have an entry selected
        If lstWB.SelectedIndex < 0 Or lstWB.SelectedItems.Count < 1 Then
            jwMsgBox(aaMsg(2501, "You have not selected anything to delete", False), True)
            Exit Sub
        End If
        ' Every row is checked before deletion, so one hidden or protected sheet cancels the whole
        ' delete.
        For Each li In lstWB.SelectedIndices
            thisBook = GetBook(li)
            thisSheet = GetSheet(li)
            If xlIsSheetHidden(thisBook, thisSheet) Or xlIsSheetProtected(thisBook, thisSheet) Then
                jwMsgBox(aaMsg(2491, "This operation cannot be performed on hidden or protected worksheets", False), True)
                Exit Sub
            End If
        Next
        '
        'Make sure that's what we want
        If MsgBox(aaMsg(1823, "Are you sure?", False), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, aaMsg(1824, "Confirm", False)) <> MsgBoxResult.Yes Then Exit Sub
        '
        'Delete the selected worksheets
        '
        i = lstWB.SelectedIndex
        bBookSkipped = False
        ' Alerts are off so Excel's own delete confirmation does not appear after the form's
        ' confirmation.
        AddinModule.ExcelApp.DisplayAlerts = False
        xlAddinStatus = 2
        For Each li In lstWB.SelectedIndices
            thisSheet = GetSheet(li)
            thisBook = GetBook(li)
            If thisSheet = thisBook Then
                '
                'Books are not deleted
                bBookSkipped = True
            Else
                '
                'sheets handled here
                On Error Resume Next
                ' Each failure is reported with Excel's description and the loop continues.
                AddinModule.ExcelApp.Workbooks(thisBook).Worksheets(thisSheet).Delete()
                If Err.Number <> 0 Then
                    jwMsgBox(Err.Description & " " & aaMsg(2976, "Sheet may be shared or protected.", False), True)
                End If
                On Error GoTo 0

            End If
        Next
        xlAddinStatus = 0
        AddinModule.ExcelApp.DisplayAlerts = True
        '
        'Inform the user if any book selected skipped
        If bBookSkipped Then
            jwMsgBox(aaMsg(2505, "Please note that this function only deletes worksheets.", False), True)
        End If

        'Reload the sheet navigator
        LoadSheets()

        ' The old index is clamped to the new list: if row 4 of 5 was selected and the list now
        ' has 4 rows, row 3 is selected.
        If i >= lstWB.Items.Count Then
            SelectWBItem(lstWB.Items.Count - 1)
        Else
            SelectWBItem(i)
        End If

    End Sub
    ''' <summary>
    ''' Three paths: preview a single sheet, open the print dialog for a single sheet, or print
    ''' every selected sheet after confirmation.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Dim thisSheet As String
        Dim thisBook As String
        Dim li As Integer
        '
        'Print the selected worksheet(s)
        'Print only works on selected sheets
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'Must have something selected
        If (lstWB.SelectedIndex < 0 Or lstWB.SelectedItems.Count <= 0) Then
            jwMsgBox(aaMsg(2509, "You have not selected anything to print", False), True)
            Exit Sub
        End If
        If chkPrintPreview.Checked Then
            'You can preview only 1 sheet
            If lstWB.SelectedItems.Count > 1 Then
                jwMsgBox(aaMsg(2510, "You can only preview a single worksheet.", False), True)
                Exit Sub
            End If
            If Mid(lstWB.Text, 1, 1) <> " " Then
                jwMsgBox(aaMsg(2511, "You may not preview a workbook. You should select a worksheet.", False), True)
                Exit Sub
            End If
            thisSheet = GetSheet(lstWB.SelectedIndex)
            thisBook = GetBook(lstWB.SelectedIndex)
            'protected sheets cannot be printed
            If xlIsSheetProtected(thisBook, thisSheet) Or xlIsSheetHidden(thisBook, thisSheet) Then
                jwMsgBox(aaMsg(2491, "This operation cannot be performed on hidden or protected worksheets", False), True)
                Exit Sub
            End If
            Me.Hide()
            xlScreenRefresh(True, False, False)
            ' The preview covers the sheets selected in Excel's active window; the list selection
            ' reaches Excel only through the activation done by the selection handlers.
            AddinModule.ExcelApp.ActiveWindow.SelectedSheets.PrintPreview()
            xlScreenRefresh(True, False, False)
            Show()
            Me.Select()
            Exit Sub
        End If

        ' Single-item path: empty sheets are refused before the protection check and before
        ' Excel's print dialog is shown.
        If lstWB.SelectedItems.Count = 1 Then
            '
            'one sheet
            'Must have only sheets in selection
            If Mid(lstWB.Text, 1, 1) <> " " Then
                jwMsgBox(aaMsg(2511, "You may not preview a workbook. You should select a worksheet.", False), True)
                Exit Sub
            End If
            thisSheet = GetSheet(lstWB.SelectedIndex)
            thisBook = GetBook(lstWB.SelectedIndex)
            '
            'empty sheets are not printed
            If xlDestSheetIsEmpty(xlGetSheet(thisBook, thisSheet)) Then
                jwMsgBox(thisSheet & " " & aaMsg(2491, "is empty. Nothing to print.", False), True)
                Exit Sub
            End If
            'protected sheets cannot be printed
            If xlIsSheetProtected(thisBook, thisSheet) Or xlIsSheetHidden(thisBook, thisSheet) Then
                jwMsgBox(aaMsg(2491, "This operation cannot be performed on hidden or protected worksheets", False), True)
                Exit Sub
            End If
            Me.Hide()
            xlScreenRefresh(True, False, False)
            On Error Resume Next
            AddinModule.ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogPrint).Show()
            If Err.Number <> 0 Then
                jwMsgBox(Err.Description, True)
            End If
            On Error GoTo 0
            xlScreenRefresh(True, False, False)
            Show()
            Me.Select()
            Exit Sub
        End If
        '
        'Multiple selected items, print all
        'Must have only sheets in selection
        For Each li In lstWB.SelectedIndices
            thisSheet = GetSheet(li)
            thisBook = GetBook(li)
            If thisSheet <> thisBook Then
                'protected sheets cannot be printed
                If xlIsSheetProtected(thisBook, thisSheet) Or xlIsSheetHidden(thisBook, thisSheet) Then
                    jwMsgBox(aaMsg(2491, "This operation cannot be performed on hidden or protected worksheets", False), True)
                    Exit Sub
                End If
            Else
                'No books in selection
                jwMsgBox(aaMsg(2524, "Please select a worksheet. You selected a workbook.", False), True)
                Exit Sub
            End If
        Next
        '
        'Ensure that they really want to print this many sheets
        If Not (MsgBox(aaMsg(2512, "Are you sure that you would like to print out all ", False) & lstWB.SelectedItems.Count & aaMsg(2513, " worksheets?", False), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, aaMsg(1824, "Confirm", False)) = MsgBoxResult.Yes) Then Exit Sub
        Me.Hide()
        xlScreenRefresh(True, False, False)
        ' Empty sheets are reported and skipped, and the first sheet that PrintSheet fails to
        ' print stops the rest.
        For Each li In lstWB.SelectedIndices
            thisSheet = GetSheet(li)
            thisBook = GetBook(li)
            If thisSheet <> thisBook Then
                'Print the sheet
                If xlDestSheetIsEmpty(xlGetSheet(thisBook, thisSheet)) Then
                    jwMsgBox(thisSheet & " " & aaMsg(2491, "is empty. Nothing to print.", False), True)

                Else
                    UpdateStatusPC(aaMsg(2514, "Printing ", False) & thisSheet, -1, -1, "")
                    If Not PrintSheet(thisBook, thisSheet) Then Exit For
                End If
            End If
        Next
        xlScreenRefresh(True, False, False)
        StatusDone()
        '
        'Restore form
        Show()
        Me.Select()
    End Sub
    ''' <summary>
    ''' Activates and prints one sheet. On any error it jumps to PrintError, where no return value
    ''' is set, so the result is the Boolean default False. xlAddinStatus is reset on both paths.
    ''' </summary>
    Private Function PrintSheet(ByVal book As String, ByVal Sheet As String) As Boolean
        Dim ThisSheet As Excel.Worksheet

        '
        ' Returns false if the sheet could not be printed
        '
        On Error GoTo PrintError
        ThisSheet = xlGetSheet(book, Sheet)
        xlAddinStatus = 2
        ThisSheet.Activate()
        ThisSheet.PrintOut()
        xlAddinStatus = 0
        Return True
        '
PrintError:
        xlAddinStatus = 0
    End Function
    ''' <summary>
    ''' Toggles content protection on one selected sheet, without a password, then reloads and
    ''' reselects that sheet.
    ''' </summary>
    Private Sub cmdWksProtect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWksProtect.Click
        Dim Book As String
        Dim i As Integer
        Dim ThisSheet As Excel.Worksheet
        Dim Sheet As String
        '
        'Toggle the selected worksheet's protected property
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'One worksheet must be selected
        If lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2528, "You must select a worksheet", False), True)
            Exit Sub
        End If
        i = lstWB.SelectedIndex
        If lstWB.SelectedItems.Count > 1 Then
            jwMsgBox(aaMsg(2516, "You may only select one item", False), True)
            Exit Sub
        End If
        Sheet = GetSheet(lstWB.SelectedIndex)
        Book = GetBook(lstWB.SelectedIndex)
        If Sheet = Book Then
            jwMsgBox(aaMsg(2528, "You must select a worksheet", False), True)
            Exit Sub
        End If
        On Error Resume Next
        ThisSheet = xlGetSheet(Book, Sheet)
        ' Unprotect is called without a password, so a password-protected sheet fails and the
        ' message is shown; Protect sets drawing-object and contents protection.
        If ThisSheet.ProtectContents Then
            ThisSheet.Unprotect()
            If Err.Number Then
                jwMsgBox(aaMsg(2529, "Unable to disable protection for the specified worksheet. It may require a password.", False), True)
            End If
        Else
            ThisSheet.Protect(DrawingObjects:=True, Contents:=True)
            If Err.Number Then
                jwMsgBox(aaMsg(2530, "Unable to protect the specified worksheet.", False), True)
            End If
        End If
        'Restore the sheet list and exit
        LoadSheets()
        SelectSheet(Book, Sheet)
        lstWB.Select()

    End Sub
    ''' <summary>
    ''' Shows Excel's Open dialog with the form hidden. After a successful open it reloads the list,
    ''' selects row 1 and reactivates the sheet that was active before.
    ''' </summary>
    Private Sub cmdOpenBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenBook.Click
        Dim libook As Excel.Worksheet
        Dim ri As Boolean
        '
        'Open a workbook
        On Error Resume Next
        libook = AddinModule.ExcelApp.ActiveSheet
        On Error GoTo 0
        '
        'Expose the open dialog
        Me.Hide()
        xlSetFocus()
        On Error Resume Next
        ' Show returns True when the user opened a file; errors are shown only when bVBIDE is set.
        ri = AddinModule.ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogOpen).Show()
        If Err.Number <> 0 Then
            If bVBIDE Then
                jwMsgBox(Err.Description, True)
            End If
        ElseIf ri Then
            'Expose the navigator
            LoadSheets()
            SelectSheet("", "?")
            If libook IsNot Nothing Then
                On Error Resume Next
                libook.Activate()
                On Error GoTo 0
            End If
        End If

        Show()
        Me.Select()

    End Sub
    ''' <summary>
    ''' Closes each selected book row and ignores sheet rows. The list is rebuilt only after the
    ''' loop, so the selected indices stay valid while books close.
    ''' </summary>
    Private Sub cmdCloseBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCloseBook.Click
        Dim thisSheet As String
        Dim thisBook As String
        Dim li As Integer
        '
        'close all selected books
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'You must have a selection
        If lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2488, "You have not selected a book to close", False), True)
            Exit Sub
        End If
        Me.Hide()
        xlSetFocus()
        On Error Resume Next
        For Each li In lstWB.SelectedIndices
            thisSheet = GetSheet(li)
            thisBook = GetBook(li)
            If thisSheet = thisBook Then
                'close book selected
                AddinModule.ExcelApp.Workbooks(GetBook(li)).Close()
            End If
        Next
        'refresh form
        LoadSheets()
        SelectSheet("", "?")
        Show()
        Me.Select()

    End Sub
    ''' <summary>
    ''' Adds a workbook and takes the last item of the Workbooks collection as its name. It restores
    ''' the previously active sheet and selects the new book's "Sheet1" row, falling back to row 0
    ''' if there is none.
    ''' </summary>
    Private Sub cmdNewBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewBook.Click
        Dim newbook As String
        Dim OldSheet As Excel.Worksheet
        '
        'Add a new book to excel
        '
        'Record the current sheet for later activation
        On Error Resume Next
        OldSheet = AddinModule.ExcelApp.ActiveSheet
        On Error GoTo 0
        xlScreenRefresh(False, False, False)
        AddinModule.ExcelApp.Workbooks.Add()
        newbook = AddinModule.ExcelApp.Workbooks.Item(AddinModule.ExcelApp.Workbooks.Count).Name
        '
        'Restore the old sheet if there was one
        If OldSheet IsNot Nothing Then
            OldSheet.Activate()
        End If
        '
        'Repopulate books and sheets
        'Make the new book the currently selected book
        LoadSheets()
        SelectSheet(newbook, "Sheet1")
        xlScreenRefresh(True, False, False)
    End Sub
    Private Sub cmdCloseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCloseAll.Click
        Dim OldBook As String
        '
        'Close all workbooks
        Me.Hide()
        xlSetFocus()
        On Error Resume Next
        ' Always closes the first book. If a close is cancelled, the first book's name is
        ' unchanged and the loop stops instead of repeating.
        While AddinModule.ExcelApp.Workbooks.Count > 0
            OldBook = AddinModule.ExcelApp.Workbooks.Item(1).Name
            AddinModule.ExcelApp.Workbooks.Item(1).Close()
            If Err.Number <> 0 Then Exit While
            If OldBook = AddinModule.ExcelApp.Workbooks.Item(1).Name Then Exit While
        End While
        LoadSheets()
        SelectSheet("", "?")
        Show()
        Me.Select()

    End Sub
    ''' <summary>
    ''' Saves the book containing the selected row, so a sheet row saves its parent book; the reload
    ''' afterwards drops the "Changed" marker.
    ''' </summary>
    Private Sub cmdSaveBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveBook.Click
        '
        'Save the selected workbook
        '
        If lstWB.Items.Count = 0 Then Exit Sub
        If lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2522, "You have not selected anything to save", False), True)
            Exit Sub
        End If
        Me.Hide()
        xlSetFocus()
        On Error Resume Next
        AddinModule.ExcelApp.Workbooks.Item(GetBook(lstWB.SelectedIndex)).Save()
        Show()
        Me.Select()
        LoadSheets()
    End Sub
    Private Sub cmdSaveBookAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveBookAs.Click
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'Save the selected workbook with a different name
        '
        'Make sure there's a workbook selected
        If lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2522, "You have not selected anything to save", False), True)
            Exit Sub
        End If
        Me.Hide()
        xlSetFocus()
        ' The built-in Save As dialog works on Excel's active workbook; the list selection only
        ' decides whether the dialog opens.
        AddinModule.ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogSaveAs).Show()
        LoadSheets()
        SelectSheet("", "?")
        Show()
        Me.Select()

    End Sub
    ''' <summary>
    ''' Toggles protection on the book of the selected row. The current state is read from
    ''' ProtectStructure only, and protecting sets both structure and windows without a password.
    ''' </summary>
    Private Sub cmdWkbProtect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWkbProtect.Click
        Dim Book As Excel.Workbook
        '
        'Toggle the selected book's protected property
        If lstWB.Items.Count = 0 Then Exit Sub
        '
        'A book must be selected
        If lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2525, "You have not selected a book to protect", False), True)
            Exit Sub
        End If
        If lstWB.SelectedItems.Count > 1 Then
            jwMsgBox(aaMsg(2516, "You may only select one item", False), True)
            Exit Sub
        End If
        Book = Nothing
        On Error Resume Next
        Book = AddinModule.ExcelApp.Workbooks.Item(GetBook(lstWB.SelectedIndex))
        On Error GoTo 0

        On Error Resume Next
        If Book.ProtectStructure Then
            Book.Unprotect()
            If Err.Number Then
                jwMsgBox(aaMsg(2526, "Unable to disable protection for the specified workbook. It may require a password.", False), True)
            End If
        Else
            Book.Protect(Structure:=True, Windows:=True)
            If Err.Number Then
                jwMsgBox(aaMsg(2527, "Unable to protect the specified workbook.", False), True)
            End If
        End If
        'Restore the sheet list and exit
        LoadSheets()
        ' "?" selects the row after the book row, normally the book's first sheet.
        SelectSheet(Book.Name, "?")
        lstWB.Select()

    End Sub
    Private Sub cmdHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHistory.Click
        xlAddinDispatch("WorkbookHistory", "Workbook History/Favorites", False, False)
    End Sub
    ''' <summary>
    ''' Shows file properties for the book containing the selected row.
    ''' </summary>
    Private Sub cmdProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProperties.Click
        Dim Book As Excel.Workbook
        '
        If (lstWB.Items.Count = 0) Then Exit Sub
        '
        If (lstWB.SelectedIndex < 0) Then
            jwMsgBox(aaMsg(2977, "You have not selected a book", False), True)
            Exit Sub
        End If
        If lstWB.SelectedItems.Count > 1 Then
            jwMsgBox(aaMsg(2516, "You may only select one item", False), True)
            Exit Sub
        End If
        On Error Resume Next
        Book = AddinModule.ExcelApp.Workbooks.Item(GetBook(lstWB.SelectedIndex))
        If Err.Number <> 0 Then
            jwMsgBox(Err.Description, True)
            Exit Sub
        End If
        On Error GoTo 0

        DisplayFileProperties(Book.FullName)
    End Sub
    Private Sub chkAlwaysOnTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlwaysOnTop.CheckedChanged
        ' Saves the setting as soon as it changes, independent of the save made in FormClosing.
        xlaSaveSettingChecked("Settings", "NavigatorAlwaysOnTop", Me.chkAlwaysOnTop.Checked)
    End Sub
    ''' <summary>
    ''' Same steps as lstWB_SelectedIndexChanged: skip book and hidden rows, record the selection
    ''' globals, and activate the sheet unless bDontActivate is set.
    ''' </summary>
    Private Sub lstWB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWB.Click
        Dim index As Integer
        '
        ' Just a click - seems to be necessary to make double-click work as well
        '
        If Initializing Then Exit Sub
        On Error Resume Next
        index = lstWB.SelectedIndex
        UpdateStatusLabel()
        If Not lstWB.Text.StartsWith(" ") Then Exit Sub   ' don't navigate to books
        ' With the default texts "VeryHidden" also contains "Hidden", so very hidden sheets are
        ' skipped as well.
        If (InStr(1, lstWB.Text, aaMsg(2122, "Hidden", False), CompareMethod.Text) <> 0) Then Exit Sub   ' don't navigate to hidden
        xlSelectedSheet = GetSheet(lstWB.SelectedIndex)
        xlSelectedBook = GetBook(lstWB.SelectedIndex)
        cmdHide.Enabled = True
        cmdRename.Enabled = True
        cmdDelete.Enabled = True
        If Not bDontActivate Then
            xlAddinStatus = 2
            xlGetSheet(xlSelectedBook, xlSelectedSheet).Activate()
            xlAddinStatus = 0
        End If
        ' Any failure while resolving or activating the sheet triggers a reload; unlike the
        ' SelectedIndexChanged handler, Initializing is not set around it.
        If Err.Number <> 0 Then
            Err.Clear()
            LoadSheets()
        End If

    End Sub


    Private Sub lstWB_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWB.DoubleClick
        'This done just in case your using double clicks on listbox selection
    End Sub
    ''' <summary>
    ''' Writes the selected book's full path and either the sheet's used row and column counts or
    ''' the book's worksheet count. The label is cleared first, so a failure part-way leaves it
    ''' blank.
    ''' </summary>
    Private Sub UpdateStatusLabel()
        Dim Book As String
        Dim Msg As String
        '
        'Set the label text to the properties of the selected object
        On Error Resume Next
        lblStatus.Text = ""
        If (lstWB.SelectedIndex < 0 Or lstWB.Items.Count <= 0) Then Exit Sub
        '
        'The name of the workbook where the worksheet resides
        '
        If (lstWB.Text.StartsWith(" ")) Then
            Book = GetBook(lstWB.SelectedIndex)
            Dim sSheet As String
            sSheet = GetSheet(lstWB.SelectedIndex)
            Msg = aaMsg(2534, "Workbook: ", False) & PathAppend(AddinModule.ExcelApp.Workbooks.Item(Book).Path, Book, "", "") & vbCrLf
            '
            'The number of rows/columns in the sheet
            Msg = Msg & aaMsg(2535, "Sheet: ", False) & sSheet & aaMsg(2241, " Contains ", False)
            Msg = Msg & xlGetSheet(Book, sSheet).UsedRange.Rows().Count & aaMsg(2536, " Rows, ", False)
            Msg = Msg & xlGetSheet(Book, sSheet).UsedRange.Columns().Count & aaMsg(2537, " Cols", False)
        Else
            Book = GetBook(lstWB.SelectedIndex)
            Msg = aaMsg(2534, "Workbook: ", False) & PathAppend(AddinModule.ExcelApp.Workbooks.Item(Book).Path, Book, "", "") & vbCrLf
            '
            ' Number of worksheets
            Msg = Msg & aaMsg(2538, "Contains ", False) & AddinModule.ExcelApp.Workbooks.Item(Book).Worksheets.Count & aaMsg(2539, " sheets", False)
        End If
        lblStatus.Text = Msg
    End Sub
    ''' <summary>
    ''' Runs for every selection change, including those made by SelectWBItem, so programmatic
    ''' selections activate the sheet too once Initializing is False.
    ''' </summary>
    Private Sub lstWB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWB.SelectedIndexChanged
        '
        'If selection is a sheet then activate it
        Dim i As Integer
        '
        If Initializing Then Exit Sub
        i = lstWB.SelectedIndex
        UpdateStatusLabel()
        If Not lstWB.Text.StartsWith(" ") Then Exit Sub   ' don't navigate to books
        If (InStr(1, lstWB.Text, aaMsg(2122, "Hidden", False), CompareMethod.Text) <> 0) Then Exit Sub   ' don't navigate to hidden
        xlSelectedSheet = GetSheet(lstWB.SelectedIndex)
        xlSelectedBook = GetBook(lstWB.SelectedIndex)
        cmdHide.Enabled = True
        cmdRename.Enabled = True
        cmdDelete.Enabled = True
        On Error Resume Next
        If Not bDontActivate Then
            xlAddinStatus = 2
            xlGetSheet(xlSelectedBook, xlSelectedSheet).Activate()
            xlAddinStatus = 0
        End If
        If Err.Number <> 0 Then
            Err.Clear()
            'sheet not found, sheet name changed, possibly worksheet deleted
            Initializing = True
            LoadSheets()
            Initializing = False
        End If
    End Sub
#End Region
    Private Sub GroupBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox1.MouseDown
        ' A click restores the full size only when the form has been shrunk.
        If Me.Height <> fullSizeHeight Then
            shrinkTop = Me.Top
            shrinkLeft = Me.Left
            Me.Height = fullSizeHeight
            Me.Width = fullSizeWidth
        End If
    End Sub
    Private Sub frmWKBNavigator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        If Me.Height <> fullSizeHeight Then
            shrinkTop = Me.Top
            shrinkLeft = Me.Left
            Me.Height = fullSizeHeight
            Me.Width = fullSizeWidth
        End If
    End Sub
    ''' <summary>
    ''' Clears any multi-selection and selects row li. An out-of-range index throws, the exception
    ''' is swallowed, and nothing is selected. Setting the index raises SelectedIndexChanged, which
    ''' can activate the sheet.
    ''' </summary>
    Private Sub SelectWBItem(ByVal li As Integer)
        '
        'select the specified item
        Try
            lstWB.SelectedItems.Clear()
            lstWB.SelectedIndex = li
            lstWB.Select()
        Catch ex As Exception

        End Try
    End Sub
End Class
