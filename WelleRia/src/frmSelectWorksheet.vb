''' <summary>
''' Lets the user pick one worksheet from the open Excel workbooks. LoadSheets fills the list box
''' with an unindented row for each book, followed by two-space-indented rows for its sheets. It
''' stores each row's bare book or sheet name in lstWBTags at the same index. SelectSheet, GetBook
''' and GetSheet rely on that parallel indexing and on the leading spaces to tell sheet rows from
''' book rows. Initialize loads the list and can preselect a sheet. The Done button checks the
''' choice, sets xlSelectedBook and xlSelectedSheet, and closes with OK, while Cancel clears both.
''' </summary>
Friend Class frmSelectWorksheet
    Public bAllowCreate As Boolean
    Public bDontActivate As Boolean
    Public bForceNew As Boolean
    Private lstWBTags As Object
    ''' <summary>
    ''' When True, Done rejects a pick whose book and sheet equal xlCurrentBook and xlCurrentSheet,
    ''' compared case-insensitively.
    ''' </summary>
    Public bForceDifferentSheet As Boolean = True
    Public sNewSheetNameTemplate As String

    Public Function Initialize(ByVal caption As String, _
                               Optional ByVal DefaultBookName As String = "", _
                               Optional ByVal DefaultSheetName As String = "" _
                               ) As Boolean
        ' If form setup fails, the list is never loaded and the caller gets False.
        If adFormInitialize(Me, False) = False Then
            Return False
        End If

        Me.Text = caption

        ' Passing an empty name skips no book, so every open workbook is listed.
        LoadSheets("")

        SelectionButtonLogic()

        ' iff we also have specified a book and sheet, select that
        If DefaultBookName <> "" And DefaultSheetName <> "" Then SelectSheet(DefaultBookName, DefaultSheetName)

        Return True
    End Function

    Public Sub SelectionButtonLogic()
    End Sub
    Public Sub LoadSheets(Optional ByVal IgnoreBook As String = "")
        Dim xlBok As Microsoft.Office.Interop.Excel.Workbook
        Dim xlWs As Microsoft.Office.Interop.Excel.Worksheet
        Dim i As Integer
        Dim bAdd As Boolean
        Dim sTG As String
        Dim sTC As String

        ' A failing COM property read skips only that statement, so a row can still be added with
        ' its tags incomplete.
        On Error Resume Next

        lstWB.Items.Clear()

        'set up a temporary array mapping the list box to the books
        i = AddinModule.ExcelApp.Workbooks.Count
        ' include every sheet in a book in the array so we have 
        ' to add max of worksheet count for every book
        For Each xlBok In AddinModule.ExcelApp.Workbooks
            ' The tag array is sized as the book count plus every book's sheet count. For example,
            ' two books with 3 and 1 sheets give 6, and ReDim(6) makes 7 slots.
            i = i + xlBok.Worksheets.Count
        Next

        ' ReDim discards the old tags so they line up with the freshly cleared list.
        ReDim lstWBTags(i)
        i = 0

        For Each xlBok In AddinModule.ExcelApp.Workbooks
            ' skip this book if required
            If xlBok.Name <> IgnoreBook Then
                ' Tags are rebuilt for each book and list unsaved changes and protection.
                sTG = ""

                ' get list of bold properties in this book
                If Not xlBok.Saved Then sTG = aaMsg(2484, "Changed", False)
                If xlBok.ProtectStructure Then
                    If sTG = "" Then
                        sTG = aaMsg(2485, "Protected", False)
                    Else
                        sTG = sTG + aaMsg(2486, ",Protected", False)
                    End If
                End If

                If xlBok.ProtectWindows Then
                    If sTG = "" Then
                        sTG = aaMsg(2485, "Protected", False)
                    ElseIf InStr(1, sTG, aaMsg(2485, "Protected", False), vbTextCompare) <= 0 Then
                        sTG = sTG + aaMsg(2486, ",Protected", False)
                    End If
                End If

                If sTG = "" Then
                    lstWB.Items.Add(xlBok.Name)
                Else
                    ' The display text can carry bracketed tags, which is why the bare name is
                    ' kept separately in lstWBTags.
                    lstWB.Items.Add(xlBok.Name + " [" + sTG + "]")
                End If

                lstWBTags(i) = xlBok.Name
                i = i + 1

                For Each xlWs In xlBok.Worksheets
                    bAdd = False
                    sTC = ""

                    ' get list of visibility properties in this sheet
                    Select Case xlWs.Visible
                        Case Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVeryHidden
                            sTC = aaMsg(2487, "VeryHidden", False) : bAdd = True
                        Case Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden
                            sTC = aaMsg(2122, "Hidden", False) : bAdd = True
                    End Select

                    ' Visibility and protection tags combine, e.g. a hidden protected sheet shows
                    ' "Hidden,Protected".
                    If xlWs.ProtectContents Then
                        If sTC = "" Then
                            sTC = aaMsg(2485, "Protected", False)
                        Else
                            sTC = sTC + aaMsg(2486, ",Protected", False)
                        End If
                    End If

                    If sTC = "" Then
                        ' The two leading spaces are what every other method uses to recognise a
                        ' sheet row.
                        lstWB.Items.Add("  " + xlWs.Name)
                    Else
                        lstWB.Items.Add("  " + xlWs.Name + " [" + sTC + "]")
                    End If

                    lstWBTags(i) = xlWs.Name
                    i = i + 1
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the first sheet row named shtName, searching from the matching book row up to the next
    ''' book row, or the whole list when wkbName is empty. If no book row matches, the search starts
    ''' past the end and nothing is selected.
    ''' </summary>
    Public Sub SelectSheet(ByVal wkbName As String, ByVal shtName As String)
        Dim i As Integer

        If wkbName <> "" Then
            Dim wb_i As Integer = 0
            For wb_i = 0 To lstWB.Items.Count - 1
                If (lstWB.Items(wb_i).ToString().StartsWith(wkbName)) Then
                    Exit For
                End If
            Next
            i = wb_i
        Else
            i = 0
        End If

        Dim l_i As Integer = 0
        For l_i = i To lstWB.Items.Count - 1
            ' Past the book row, the next unindented row means this book's sheets are exhausted.
            ' Forcing l_i to Count leaves nothing selected.
            If wkbName <> "" AndAlso l_i > i AndAlso Not lstWB.Items(l_i).ToString().StartsWith(" ") Then
                l_i = lstWB.Items.Count
                Exit For
            End If
            ' Matching uses the stored tag rather than the display text, so bracketed tags do not
            ' block a match.
            If (lstWB.Items(l_i).ToString().StartsWith("  ") AndAlso lstWBTags(l_i) = shtName) Then
                Exit For
            End If
        Next
        i = l_i

        If (i < lstWB.Items.Count) Then
            lstWB.SelectedIndex = i
        End If

    End Sub

    Private Function GetSheet(ByVal i As Integer) As String
        GetSheet = lstWBTags(i)
    End Function
    ''' <summary>
    ''' Walks back from row i to the nearest unindented row and returns its tag. For a book row that
    ''' is the row itself.
    ''' </summary>
    Private Function GetBook(ByVal i As Integer) As String
        Dim j As Integer

        ' Get index of highest previous book
        For j = i To 0 Step -1
            If lstWB.Items.Item(j).ToString.StartsWith(" ") = False Then Exit For
        Next j
        'Find the book name, it has no leading spaces
        If j <= 0 Then j = 0
        ' j is clamped at 0, so a sheet row with no book row above it resolves to the first tag.
        GetBook = lstWBTags(j)
    End Function
    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        ' Done resets xlBookSelectedOnly before validating.
        xlBookSelectedOnly = False

        If lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2523, "You have not selected anything", False), True)
            xlScreenRefresh(False, False, True)
            Exit Sub
        End If

        If lstWB.SelectedItems.Count > 1 Then
            jwMsgBox(aaMsg(2516, "You may only select one item", False), True)
            xlScreenRefresh(False, False, True)
            Exit Sub
        End If

        ' The book is resolved before the row type is checked. For a book row this yields that
        ' book, but the next check exits before any sheet is set.
        xlSelectedBook = GetBook(lstWB.SelectedIndex)

        '' alright, so the get book code can return the sheet name...
        '' v. odd. so check that things "work"
        If Not lstWB.Text.StartsWith(" ") Then
            jwMsgBox(aaMsg(2524, "Please select a worksheet. You selected a workbook.", False), True)
            xlScreenRefresh(False, False, True)
            Exit Sub
        End If

        ' The tag at this index holds the plain sheet name without indentation or bracketed tags.
        xlSelectedSheet = GetSheet(lstWB.SelectedIndex)

        If bForceDifferentSheet Then
            If LCase(xlSelectedBook) = LCase(xlCurrentBook) Then
                If LCase(xlSelectedSheet) = LCase(xlCurrentSheet) Then
                    jwMsgBox(aaMsg(2213, "You must select a different worksheet.", False), True)
                    xlScreenRefresh(False, False, True)
                    Exit Sub
                End If
            End If
        End If

        If bDontActivate = False Then
            ' The chosen sheet is activated in Excel unless bDontActivate is set; either way the
            ' dialog closes with OK.
            xlGetSheet(xlSelectedBook, xlSelectedSheet).Activate()
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Clearing both globals lets callers treat empty names as no selection.
        xlSelectedBook = ""
        xlSelectedSheet = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub lstWB_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWB.DoubleClick
        ' A double-click goes through the same checks as pressing Done.
        cmdDone_Click(sender, e)
    End Sub
End Class
