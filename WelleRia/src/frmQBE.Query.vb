Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Excel

Partial Public Class frmQBE
    Inherits System.Windows.Forms.Form

    ' Code to implement QBE for WelleRia

    Public WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Public WithEvents chkFieldAnd As System.Windows.Forms.CheckBox
    Public WithEvents lstColumns As System.Windows.Forms.CheckedListBox
    Public WithEvents txtCriteria As System.Windows.Forms.TextBox
    Public WithEvents chkCopyRows As System.Windows.Forms.CheckBox
    Public WithEvents chkHighlightRows As System.Windows.Forms.CheckBox
    Public WithEvents cmbItemsLE As System.Windows.Forms.TextBox
    Public WithEvents cmbItemsGE As System.Windows.Forms.TextBox
    Public WithEvents cmbItemsEQ As System.Windows.Forms.TextBox
    Public WithEvents cmbItemsContaining As System.Windows.Forms.TextBox
    Public WithEvents chkItems0Trailing As System.Windows.Forms.CheckBox
    Public WithEvents chkItems0 As System.Windows.Forms.CheckBox
    Private bQueryCancelled As Boolean

Public Function Initialize() As Boolean
    ReDim RequiredFields(xlaMaxCols)

    If Not adFormInitialize(Me, True) _
        Then Return False

    frameDates.Text = frameCommon.Text
    If Not wksSchema.Init("", "", bTag, False, True) Then Return False
    ' This range is selected again on the source sheet after rows are copied.
    Me.originalRange = CType(ExcelApp.Selection, Microsoft.Office.Interop.Excel.Range)
    If bTag Then
        Me.Text = aaMsg(2230, "Tag By Example", False)
        chkAppendOutputToSheet.Visible = False
        chkAppendOutputToSheet.Enabled = False
        cmdPreview.Enabled = False
        chkHighlightRows.Checked = True
    Else
        Me.Text = aaMsg(2231, "Query By Example", False)
        chkAppendOutputToSheet.Visible = True
        chkAppendOutputToSheet.Enabled = True
        chkCopyRows.Checked = True
    End If
    lstColumns.Items.Clear()
    ' All 256 slots are reset, whatever the current column count, so no criteria are left over
    ' from a wider sheet.
    For i As Integer = 1 To 256
        wksQBE(i).bUsed = False

        ' Default the toggles to "intersection"
        wksQBE(i).Band = True
    Next
    For i As Integer = 1 To wksSchema.nDataCols
        lstColumns.Items.Add(wksSchema.ColumnName(i, False))
    Next

    LoadDates()

    Frame1Top = frameCommon.Top
    Frame1Left = frameCommon.Left
    Frame2Top = frameText.Top
    Frame2Left = frameText.Left

    EnableFrames(False)

    Initializing = False
    lstColumns.SelectedIndex = 0 '20050927

    Return True
End Function

Private Sub EnableFrames(ByVal bFlag As Boolean)
    frameCommon.Enabled = bFlag
    frameText.Enabled = bFlag
    frameNumbers.Enabled = bFlag
    frameDates.Enabled = bFlag
End Sub

Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    adFormDispose(Me, True)
End Sub

Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
    DialogResult = System.Windows.Forms.DialogResult.Cancel
    Close()
End Sub

Private Sub UpdatePC(ByVal i As Integer)
    Dim pComplete As Integer = PercentCompleteValue(totCellsProcessed, totCellsToProcess)
    UpdateStatus(aaMsg(2235, "Query In Progress", False), aaMsg(1876, "Analyzing ", False) & lstColumns.Items.Item(i - 1).ToString & " (" & _
                        totCellsProcessed & aaMsg(2263, " cells processed)", False), pComplete)
End Sub

''' <summary>
''' Previewing runs the query but leaves the dialog open. bPreviewed tells the next run to delete
''' the preview sheet.
''' </summary>
Private Sub cmdPreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPreview.Click
    DoQBE()
    bPreviewed = Not chkAppendOutputToSheet.Checked
    Me.Show()
    Me.Select()
End Sub

Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
    DoQBE()

    ' A cancelled run tags and copies nothing, so the dialog stays open.
    If bQueryCancelled Then
        Me.Show()
        Me.Select()
        Exit Sub
    End If

    ' When nothing matches, the dialog stays open so the criteria can be changed.
    If Not bAnyItemsSelected Then
        jwMsgBox(aaMsg(2237, "No rows matched your criteria", False), True)
        Me.Show()
        Me.Select()
        Exit Sub
    End If

    Call EmitScript()
    oResources.SetCurrentSheet("")
    DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
End Sub

Private Sub DoQBE()
    Dim i As Integer
    Dim row As Integer
    Dim bAnyColsSelected As Integer ' number of columns that have criteria
    Dim newSheetTable As Microsoft.Office.Interop.Excel.Worksheet
    Dim nRowsSelected As Integer
    Dim SheetName As String
    Dim tRange As Microsoft.Office.Interop.Excel.Range
    Dim tagValues As Object

    ' Double check that the sheet is still active
    ' NOTE: this should never happen; but we bombed once when the
    ' user forcibly closed the schema sheet.  Also, adding this
    ' line to be consistent with other forms.
    If Not wksSchema.IsSheetOpen Then
        jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
        Exit Sub
    End If

    wksSchema.Activate()

    If lstColumns.CheckedItems.Count <= 0 Then
        jwMsgBox(aaMsg(2232, "You have not selected any columns", False), True)
        lstColumns.Select()
        Exit Sub
    End If

    If Not SaveCurrentFrame(False) Then Exit Sub

    If Not chkHighlightRows.Checked _
    And Not chkCopyRows.Checked Then
        jwMsgBox(aaMsg(2233, "You must select an option for selected rows", False), True)
        chkHighlightRows.Select()
        Exit Sub
    End If

    UpdateCriteria()

    bAnyColsSelected = 0
    For i = 1 To wksSchema.nDataCols
        If wksQBE(i).bUsed Then bAnyColsSelected += 1
    Next
    If bAnyColsSelected = 0 Then
        jwMsgBox(aaMsg(2234, "You didn't select any options", False), True)
        Exit Sub
    End If

    ' The flag is raised while the checks are set from code, so anything reading Initializing can
    ' tell these changes apart from user clicks.
    Initializing = True
    For i = 1 To wksSchema.nDataCols
        ' The checklist and the schema's column selection are both reset to the columns that
        ' actually have criteria. A checked column with no criteria ends up unchecked.
        lstColumns.SetItemChecked(i - 1, wksQBE(i).bUsed)
        wksSchema.bColSelected(i) = wksQBE(i).bUsed
    Next
    Initializing = False

    ' Save the date values in case the user switched frames after changed date option,
    ' but before going to cmdDone or cmdPreview.
    SaveDates()

    xlAddinStatus = 2
    xlScreenRefresh(False, False, False)

    ReDim bSelectList(wksSchema.endRow)
    bSelectList(1) = True
    bAnyItemsSelected = False

    ' This is an upper bound for the progress bar. For example, 3 columns with criteria and endRow
    ' 1001 give 3003, even though header rows are never counted as processed.
    totCellsToProcess = bAnyColsSelected * wksSchema.endRow
    totCellsProcessed = 0
    StatusInit(False)

    ' TAG THE ROWS (if asked to)
    '   - we are looping thru the fields here
    If chkFieldAnd.Checked Then
        ' Select the range to search
        UpdateStatusPC(aaMsg(2235, "Query In Progress", False), 0, wksSchema.endRow, "") '20050924

        ' Rows are tested one at a time and a row is kept only when every selected column passes
        ' its tests. ProcessRow stops at the first column that fails.
        For row = 2 To wksSchema.endRow
            If ProcessRow(row) Then
                bAnyItemsSelected = True
                bSelectList(row) = True
            End If
            If (row Mod xlaStatusFrequency(wksSchema.endRow)) = 0 _
            Then UpdateStatusPC(aaMsg(2235, "Query In Progress", False), row, wksSchema.endRow, "")

            If bStatusCancel Then Exit For
        Next

    Else
        ' For each field: <<process for matching criteria>>

        For i = 1 To wksSchema.nDataCols
            If Not wksSchema.bColSelected(i) Then GoTo nextCol
            UpdatePC(i)
            lstColumns.SelectedIndex = i - 1
            Call Process(i, wksSchema.FirstDataRow, wksSchema.endRow) 'DON'T search header row for data
            If bStatusCancel Then Exit For
nextCol:
        Next i
    End If

    If Not bStatusCancel _
    And chkHighlightRows.Checked _
    And bAnyItemsSelected Then
        ' Apply the Tags
        '-------------------------------
        UpdateStatusPC(aaMsg(2236, "Tagging Selected Rows", False), wksSchema.endRow, wksSchema.endRow, "")

        ' Only matched rows are written. Rows that do not match keep whatever tag values they
        ' already had.
        tagValues = wksSchema.TagValues()
        For i = 2 To wksSchema.endRow
            If bSelectList(i) Then
                tagValues(i, 1) = xlaTagColumnIndicator()
            End If
        Next i
        wksSchema.SetTagValues(tagValues)
        ' Highlight Rows
        '----------------------------
        tRange = ExcelApp.Selection
        wksSchema.ConditionalFormat(False)
        tRange.Select()     ' just so the user sees the selected rows
    End If

    If Not bStatusCancel _
    And chkCopyRows.Checked _
    And bAnyItemsSelected Then
        ' Copy Rows
        '----------
        nRowsSelected = 1

        ' For database style output, then include all columns regardless 
        tagValues = xlCreateRangeArray(wksSchema.nRows, 1)

        For i = 2 To wksSchema.endRow
            ' Note that we have to revisit the schema's tag by example.  We
            ' cannot simply use the same ranges, since we aren't doing the search anymore.
            If bSelectList(i) Then
                tagValues(i, 1) = xlaTagColumnIndicator()
                nRowsSelected += 1
            End If
        Next

        Dim bAppendToSheet As Boolean = Me.chkAppendOutputToSheet.Checked
        ' A sheet made by an earlier preview is deleted first, so repeated previews do not pile up
        ' extra sheets.
        If bPreviewed Then
            xlDeleteSheet(xlGetSheet(PreviewedBookName, PreviewedSheetName))
        End If
        SheetName = wksSchema.SelectSheet(aaMsg(2238, "Query From", False), bAppendToSheet, "", False)
        If SheetName <> "" Then
            Call xlActivateSelectedSheet("", "")
            newSheetTable = ExcelApp.ActiveSheet
            ' The book and sheet names are kept so a later run can find and delete this sheet if
            ' it was only a preview.
            PreviewedBookName = newSheetTable.Parent.name
            PreviewedSheetName = newSheetTable.Name

            Call wksSchema.CopyTaggedRows(newSheetTable, True, tagValues, True) ' 20050924

            ' Add the QBE context comment
            wksSchema.Sheet.Activate()
            originalRange.Select()
            newSheetTable.Activate()

            Dim qbeComment As String
            qbeComment = THISAPP & aaMsg(2239, " Query By Example", False) & vbLf
            qbeComment = qbeComment & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
            ' Line breaks are reduced to LF to match the other lines of the cell note.
            qbeComment = qbeComment & aaMsg(2240, "Criteria", False) & vbLf & Replace(Me.txtCriteria.Text, vbCrLf, vbLf) & vbLf
            qbeComment = qbeComment & aaMsg(1796, "# Rows: ", False) & nRowsSelected & vbLf

            qbeComment = qbeComment & "//"
            xlDeleteComment(newSheetTable, "A1")
            xlAddComment(newSheetTable, "A1", qbeComment, True)

            ' This scrolls to the top-left corner. Selecting A2 before freezing panes keeps row 1,
            ' the header, fixed in view.
            ExcelApp.Goto("R1C1", True)
            newSheetTable.Range("A2").Select()
            ExcelApp.ActiveWindow.FreezePanes = True
        End If
    End If

        bQueryCancelled = bStatusCancel
        xlScreenRefresh(True, False, False)

        StatusDone()
        xlAddinStatus = 3

End Sub

''' <summary>
''' For example, "a,b,c" with nArgs 150 fills args(1..3) and sets args(0) = 3. Values beyond nArgs
''' are dropped.
''' </summary>
Public Sub ParseVariantCSV(ByVal lin As String, ByRef args As Object, ByVal nArgs As Integer, Optional ByVal seper As String = ",", Optional ByVal bNumeric As Boolean = False)
    ' Parse out separated values from a string variable
    ' lin - a string containing the separated values
    ' args - an array where the values are put
    ' nArgs - number of values (a cap to the # of values)
    ' seper - the characters that separate the values (defaults to a comma)
    ' The number of values found is put in args(0).

    Dim x As Integer
    Dim p As Integer

    If bNumeric Then
        For x = 1 To nArgs
            args(x) = 0
        Next x
    Else
        For x = 1 To nArgs
            ' Slots are cleared first so values from an earlier call do not survive when fewer
            ' values are found this time.
            args(x) = "" ' zero
        Next x
    End If

    ' An empty line yields a count of 0, and every slot keeps its blank or zero value.
    If lin = "" Then
        x = 0
    Else
        For x = 1 To nArgs
            p = InStr(lin, seper)
            If p = 0 Then
                If bNumeric Then '20050927
                    args(x) = jwVal(lin)
                Else
                    args(x) = lin
                End If
                Exit For
            End If
            If bNumeric Then '20050927
                ' Every value except the last is converted with CDec after jwVal, like the last
                ' value.
                args(x) = CDec(jwVal(VB.Left(lin, p - 1))) 'ensure like-numbers are the same numeric type: currency
            Else
                args(x) = VB.Left(lin, p - 1)
            End If

            ' stop when the separator is the last character
            If p = Len(lin) Then
                Exit For
            Else
                lin = Mid(lin, p + 1)
            End If
        Next x
    End If
    If x > nArgs Then x = nArgs
    args(0) = x
End Sub

Private Sub Process(ByVal Col As Integer, ByVal startRow As Integer, ByVal endRow As Integer)
    ' Search a column for the selected items
    ' Start row and end row are given so as to not search the header row

    ' (called once for each column)

    Dim rowsSelected As Integer
    Dim i As Integer
    Dim r As String
    Dim rr As Microsoft.Office.Interop.Excel.Range

    ' Get the entire column from the schema
    r = xlMakeColumnRange(Col, startRow, endRow)
    rr = wksSchema.Sheet.Range(r)
    vCellArray = rr.Value

    ' Select the range to search
    r = xlMakeColumnRange(Col, startRow, startRow)
    ' Only the first cell of the column is selected, so the user sees which column is being
    ' searched.
    wksSchema.Sheet.Range(r).Select()


    rowsSelected = 0
    Select Case wksSchema.iColTypes(Col)

        Case 2 ' number
            ParseVariantCSV(wksQBE(Col).ItemsContaining, ItemsContaining, xlaMaxSearchList)
            ParseVariantCSV(wksQBE(Col).ItemsEQ, ItemsEQ, xlaMaxSearchList, , True)
            ' Greater-or-equal and less-or-equal take a single bound each, so only the first value
            ' is kept.
            ParseVariantCSV(wksQBE(Col).ItemsGE, ItemsGE, 1, , True)
            ParseVariantCSV(wksQBE(Col).ItemsLE, ItemsLE, 1, , True)

            ' analyze each cell, making sure enough have been processed
            For i = startRow To endRow
                ' The header row is skipped even when the start row passed in is 1.
                If i <= 1 Then Continue For ' TOP ROW IS FIELD NAMES
                If PerformNumberTests(i, Col) Then
                    bSelectList(i) = True
                    rowsSelected = rowsSelected + 1
                End If
                totCellsProcessed = totCellsProcessed + 1
                If (totCellsProcessed Mod xlaStatusFrequency(0)) = 0 Then Call UpdatePC(Col)
                If bStatusCancel() Then Exit For
            Next i
            Call UpdatePC(Col)

        Case 1 ' text
            ParseVariantCSV(wksQBE(Col).ItemsContaining, ItemsContaining, xlaMaxSearchList)
            ParseVariantCSV(wksQBE(Col).ItemsEQ, ItemsEQ, xlaMaxSearchList)
            ParseVariantCSV(wksQBE(Col).ItemsGE, ItemsGE, 1)
            ParseVariantCSV(wksQBE(Col).ItemsLE, ItemsLE, 1)

            For i = startRow To endRow
                If i <= 1 Then Continue For ' TOP ROW IS FIELD NAMES
                '20050928
                If PerformTextTests(i, Col) Then
                    bSelectList(i) = True
                    rowsSelected = rowsSelected + 1
                End If

                totCellsProcessed = totCellsProcessed + 1
                If (totCellsProcessed Mod xlaStatusFrequency(0)) = 0 Then
                    Call UpdatePC(Col)
                End If

                If bStatusCancel() Then Exit For
            Next i
            Call UpdatePC(Col)

        Case 3 ' date
            ParseVariantCSV(wksQBE(Col).ItemsContaining, ItemsContaining, xlaMaxSearchList)
            ParseVariantCSV(wksQBE(Col).ItemsEQ, ItemsEQ, xlaMaxSearchList)
            ParseVariantCSV(wksQBE(Col).ItemsGE, ItemsGE, 1)
            ParseVariantCSV(wksQBE(Col).ItemsLE, ItemsLE, 1)

            For i = startRow To endRow
                If i <= 1 Then Continue For ' TOP ROW IS FIELD NAMES
                If PerformDateTests(i, Col) Then
                    bSelectList(i) = True
                    rowsSelected = rowsSelected + 1
                End If
                totCellsProcessed = totCellsProcessed + 1
                If (totCellsProcessed Mod xlaStatusFrequency(0)) = 0 Then Call UpdatePC(Col)

                If bStatusCancel() Then Exit For
            Next i
            Call UpdatePC(Col)

    End Select

    If rowsSelected > 0 Then bAnyItemsSelected = True

    vCellArray = Nothing

End Sub

Private Function ProcessRow(ByVal Row As Integer) As Boolean
    ProcessRow = False

    Dim rr As Microsoft.Office.Interop.Excel.Range
    Dim rowsSelected As Integer
    Dim Col As Integer

    ' Get the entire row from the schema
    rr = wksSchema.Sheet.Range(xlMakeRange(Row, 1, Row, wksSchema.endCol))
    vCellArray = rr.Value

    rowsSelected = 0
    For Col = 1 To wksSchema.nDataCols
        ' Select the range to search
        If Not wksSchema.bColSelected(Col) Then GoTo nextcol
        Select Case wksSchema.iColTypes(Col)
            Case 2 ' number
                ' Criteria come from each column's saved wksQBE entry, so every selected column is
                ' tested against its own values.
                ParseVariantCSV(wksQBE(Col).ItemsContaining, ItemsContaining, xlaMaxSearchList)
                ParseVariantCSV(wksQBE(Col).ItemsEQ, ItemsEQ, xlaMaxSearchList, , True)
                ParseVariantCSV(wksQBE(Col).ItemsGE, ItemsGE, 1, , True)
                ParseVariantCSV(wksQBE(Col).ItemsLE, ItemsLE, 1, , True)
                If Not PerformNumberTests(Row, Col) Then Exit Function

            Case 1 ' text
                ParseVariantCSV(wksQBE(Col).ItemsContaining, ItemsContaining, xlaMaxSearchList)
                ParseVariantCSV(wksQBE(Col).ItemsEQ, ItemsEQ, xlaMaxSearchList)
                ParseVariantCSV(wksQBE(Col).ItemsGE, ItemsGE, 1)
                ParseVariantCSV(wksQBE(Col).ItemsLE, ItemsLE, 1)

                If Not PerformTextTests(Row, Col) Then Exit Function

            Case 3 ' date
                ParseVariantCSV(wksQBE(Col).ItemsContaining, ItemsContaining, xlaMaxSearchList)
                ParseVariantCSV(wksQBE(Col).ItemsEQ, ItemsEQ, xlaMaxSearchList)
                ParseVariantCSV(wksQBE(Col).ItemsGE, ItemsGE, 1)
                ParseVariantCSV(wksQBE(Col).ItemsLE, ItemsLE, 1)
                If Not PerformDateTests(Row, Col) Then Exit Function
        End Select
nextCol:
    Next Col

    ProcessRow = True '20051001

    vCellArray = Nothing

End Function

    Private Function isMixedCase(ByVal v As String) As Boolean
        ' Return True if the string contains both upper and lower case characters
        Dim i As Integer
        Dim L As Integer
        Dim c As String
        Dim bUpper As Boolean
        Dim bLower As Boolean

        L = Len(v)
        bUpper = False
        bLower = False
        isMixedCase = True

        ' Only ASCII letters count, so accented letters never make a string mixed case. An empty
        ' string returns False.
        For i = 1 To L
            c = Mid(v, i, 1)
            If c >= "a" And c <= "z" Then bLower = True
            If c >= "A" And c <= "Z" Then bUpper = True
            If bUpper And bLower Then Exit Function
        Next
        isMixedCase = False
    End Function

    Private Function isPunctuation(ByVal v As String) As Boolean
        ' Return True if the string contains a punctuation character
        Dim i As Integer
        Dim L As Integer
        Dim c As String

        L = Len(v)
        isPunctuation = True

        For i = 1 To L
            c = Mid(v, i, 1)
            Select Case c
                ' Only the characters listed here count. For example, "-" and "/" do not make the
                ' string punctuation.
                Case "!", "@", "#", "$", "%", "^", "&", "*", "'", ",", ".", "?", ":", ";", Chr(34), "`", "~"
                    Exit Function
            End Select
        Next
        isPunctuation = False
    End Function

Private Function nTrailingZeros(ByVal v As Object, ByVal n As Integer) As Boolean
    'Return True if the string ends in the indicated # of zeros
    Dim s As String
    s = CType(v, String)
    ' The decimal point is removed before the last n characters are read. For example, "12.00"
    ' with n=2 gives "1200", its tail "00" has value 0, and the result is True. "1.5" with n=2
    ' gives "15" and the result is False.
    s = Replace(s, ".", "")
    On Error GoTo ErrorHandler
    If Val(VB.Right(s, n)) = 0 Then
        nTrailingZeros = True
    Else
        nTrailingZeros = False
    End If
' When an error jumps here, the function returns its default of False.
ErrorHandler:
End Function

Private Function ItemContains(ByVal v As Object, ByVal Item As String) As Boolean
    ' Return True if "Item" is in s
    Dim s As String
    s = CType(v, String)
    ' The match ignores case. An empty Item always matches, because InStr returns the start
    ' position for an empty search string.
    If InStr(1, s, Item, vbTextCompare) > 0 Then
        ItemContains = True
    Else
        ItemContains = False
    End If
End Function

End Class
