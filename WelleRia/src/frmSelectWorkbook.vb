Imports Microsoft.Office.Interop

''' <summary>
''' Lists the open Excel workbooks, each followed by its worksheets indented beneath it, in one list
''' box and records the user's pick in the shared xlSelectedBook and xlSelectedSheet values.
''' Initialize must be called before the form is shown: it applies the caption, status text and
''' flags, then LoadSheets fills the list and a parallel tag array that holds the bare name for each
''' row. GetBook and GetSheet map a row index back through that array, so both work only while list
''' and array are filled in the same order. The Done, Cancel and separate-books buttons close the
''' form and set the shared values to match.
''' </summary>
Friend Class frmSelectWorkbook
    Private bOpenWkb As Boolean = True
    Private bAllowSeparateBooks As Boolean = False
    ''' <summary>
    ''' Holds one plain book or sheet name per list row, at the same index as the row, without the
    ''' indent or the bracketed status.
    ''' </summary>
    Private lstWBTags As Object

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Function Initialize(ByVal caption As String, ByVal status As String,
    ByVal bOpenWorkbook As Boolean, Optional ByVal bAllowSepar As Boolean = False) As Boolean
        Dim bOpened As Boolean = False

        ' Returns False without loading anything when the shared form setup fails.
        If Not adFormInitialize(Me, False) Then Return False

        bOpenWkb = bOpenWorkbook
        bAllowSeparateBooks = bAllowSepar
        Me.Text = caption
        Me.lblStatus.Text = status
        Call LoadSheets()
        Call SelectionButtonLogic()
        Return True
    End Function
    Public Sub SelectionButtonLogic()
        Me.cmdSeparateBooks.Visible = bAllowSeparateBooks
    End Sub

    Public Sub LoadSheets(Optional ByVal IgnoreBook As String = "")
        'populates the sheets for a workbook 
        Dim bHidden As Boolean
        Dim objBook As Microsoft.Office.Interop.Excel.Workbook
        Dim iSheetCount As Integer
        Dim sStatus As String
        Dim objSheet As Excel.Worksheet
        Dim iIndex As Integer
        Dim sStatusTmp As String
        ' Any failing Excel call is skipped, and execution goes on with the next statement.
        On Error Resume Next

        Me.lstWB.Items.Clear()
        ' Sizes the tag array as books plus sheets; ReDim takes an upper bound, so 2 books with 3
        ' sheets each gives bounds 0 to 8, leaving spare slots.
        iSheetCount = AddinModule.ExcelApp.Workbooks.Count
        For Each objBook In AddinModule.ExcelApp.Workbooks
            iSheetCount = iSheetCount + objBook.Worksheets.Count
        Next

        ReDim Me.lstWBTags(iSheetCount)

        iIndex = 0
        For Each objBook In AddinModule.ExcelApp.Workbooks
            ' A book named IgnoreBook is left out together with all its sheets, and no tags are
            ' stored for it, so tag indices still match the rows.
            If objBook.Name <> IgnoreBook Then
                sStatus = ""
                If objBook.Saved = False Then sStatus = aaMsg(2484, "Changed", False)
                If objBook.ProtectStructure = True Then
                    If sStatus = "" Then
                        sStatus = aaMsg(2485, "Protected", False) '"Protected"
                    Else
                        sStatus = sStatus & aaMsg(2486, ",Protected", False)
                    End If
                End If
                If objBook.ProtectWindows = True Then
                    If sStatus = "" Then
                        sStatus = aaMsg(2485, "Protected", False)
                    Else
                        ' Adds Protected only once, so an unsaved book with both structure and
                        ' windows protected shows [Changed,Protected].
                        If InStr(1, sStatus, aaMsg(2485, "Protected", False), CompareMethod.Text) <= 0 Then
                            sStatus = sStatus & aaMsg(2486, ",Protected", False)
                        End If
                    End If
                End If
                If sStatus = "" Then
                    Me.lstWB.Items.Add(objBook.Name)
                Else
                    Me.lstWB.Items.Add(objBook.Name & " [" & sStatus & "]")
                End If

                ' The tag is stored right after its row is added, which keeps each index in step
                ' with the list.
                Me.lstWBTags(iIndex) = objBook.Name
                iIndex = iIndex + 1

                For Each objSheet In objBook.Worksheets
                    bHidden = False
                    sStatusTmp = ""
                    Select Case objSheet.Visible
                        Case Excel.XlSheetVisibility.xlSheetVeryHidden
                            sStatusTmp = aaMsg(2487, "VeryHidden", False)
                            bHidden = True
                        Case Excel.XlSheetVisibility.xlSheetHidden
                            sStatusTmp = aaMsg(2122, "Hidden", False)
                            bHidden = True
                    End Select
                    If objSheet.ProtectContents Then
                        If sStatusTmp = "" Then
                            sStatusTmp = aaMsg(2485, "Protected", False)
                        Else
                            sStatusTmp = sStatusTmp & aaMsg(2486, ",Protected", False)
                        End If
                    End If
                    If sStatusTmp = "" Then
                        ' The two-space indent marks a sheet row; GetBook and cmdDone_Click rely
                        ' on it to tell sheets from books.
                        Me.lstWB.Items.Add("  " & objSheet.Name)
                    Else
                        Me.lstWB.Items.Add("  " & objSheet.Name & " [" & sStatusTmp & "]")
                    End If
                    Me.lstWBTags(iIndex) = objSheet.Name
                    iIndex = iIndex + 1
                Next
            End If
        Next
    End Sub


    ''' <summary>
    ''' Updates the shared selection on every click, before Done is pressed.
    ''' </summary>
    Private Sub lstWB_Click(sender As System.Object, e As System.EventArgs) Handles lstWB.Click
        If Me.lstWB.SelectedIndex < 0 Then Return
        xlSelectedSheet = GetSheet(Me.lstWB.SelectedIndex)
        xlSelectedBook = GetBook(lstWB.SelectedIndex)
    End Sub
    Private Function GetSheet(ByVal i As Integer) As String
        GetSheet = Me.lstWBTags(i)
    End Function

    Private Function GetBook(ByVal i As Integer) As String
        Dim idx As Integer
        ' Walks back from the given row to the nearest unindented row, which is the book that owns
        ' it.
        For idx = i To 0 Step -1
            If Not Me.lstWB.Items.Item(idx).ToString.StartsWith(" ") Then Exit For
        Next
        ' If no book row is found, the loop ends with idx at -1, so the index is clamped to the
        ' first row.
        If idx <= 0 Then idx = 0
        GetBook = Me.lstWBTags(idx)
    End Function

    Private Sub cmdDone_Click(sender As System.Object, e As System.EventArgs) Handles cmdDone.Click
        If Me.lstWB.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2523, "You have not selected anything", False), True)
            xlScreenRefresh(False, False, True)
            Return
        End If

        If Me.lstWB.SelectedItems.Count > 1 Then
            jwMsgBox(aaMsg(2516, "You may only select one item", False), True)
            xlScreenRefresh(False, False, True)
            Return
        End If

        xlSelectedBook = GetBook(Me.lstWB.SelectedIndex)
        xlSelectedSheet = ""

        ' A book row stands for its first sheet: the next row's tag is taken, and
        ' xlBookSelectedOnly records that only the book was chosen.
        If Me.lstWB.Text.StartsWith(" ") Then
            xlSelectedSheet = GetSheet(Me.lstWB.SelectedIndex)
        Else
            xlSelectedSheet = GetSheet(Me.lstWB.SelectedIndex + 1)
            xlBookSelectedOnly = True
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        xlSelectedBook = ""
        xlSelectedSheet = ""
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdSeparateBooks_Click(sender As System.Object, e As System.EventArgs) Handles cmdSeparateBooks.Click
        xlSeparateWorkbooksSelected = True
        ' Reuses the cancel path, so the form closes with Cancel and an empty selection while the
        ' separate-books flag stays set.
        cmdCancel_Click(sender, e)
    End Sub

End Class
