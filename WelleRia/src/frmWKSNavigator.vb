Friend Class frmWKSNavigator

    ' ************************************************************************************************
    ' frmWKSNavigator and associated procedures
    '
    ' This form is a utility tool used to jump back between sheets without navigating to each of the sheets
    ' Back gives you the sheet you were last on:  DR a b => last: a b => DR a b
    ' Forward undoes the last Back operation - jump back forward - DR a b => last x y => Back (a b => x y) => FORWARD a b => x y
    ' First selects the first sheet in the boOk
    ' Previous selects the previous sheet in the boOk
    ' Next selects the next sheet in the boOk
    ' Last selects the last sheet in the boOk
    ' Worksheets list box will list all the worksheets in all the open workbooks
    '
    ' ************************************************************************************************
    Private bInit As Boolean
    Private lastSheet As String                                                    'tracks the previous sheet opened
    Private parentBook As String                                                   'tracks the parent (calling) book
    Private parentSheet As String                                                  'tracks the parent (calling) worksheet
    Dim ttBack As New ToolTip
    Dim ttForward As New ToolTip
    Dim ttFirst As New ToolTip
    Dim ttNext As New ToolTip
    Dim ttPrevious As New ToolTip
    Dim ttLast As New ToolTip

    Public Function Initialize() As Boolean
        ' If base setup fails, stop before positioning and tooltips, and return False.
        If Not adFormInitialize(Me, False) Then Return False
        RestoreFormPosition(Me, False)

        'visual effect for toolbar

        ttBack.SetToolTip(Me.cmdBack, aaMsg(3258, "Back to last worksheet viewed", False))
        ttBack.Active = True
        ttForward.SetToolTip(Me.cmdForward, aaMsg(3259, "Forward", False))
        ttForward.Active = True
        ttFirst.SetToolTip(Me.cmdFirstSheetInWB, aaMsg(3260, "First worksheet in workbook", False))
        ttFirst.Active = True
        ttLast.SetToolTip(Me.cmdLastSheetInWB, aaMsg(3261, "Last worksheet in workbook", False))
        ttLast.Active = True
        ttNext.SetToolTip(Me.cmdNextSheetInWB, aaMsg(3262, "Next worksheet in workbook", False))
        ttNext.Active = True
        ttPrevious.SetToolTip(Me.cmdPreviousSheetInWB, aaMsg(3263, "Previous worksheet in workbook", False))
        ttPrevious.Active = True

        EnableControls()
        Return True
    End Function

    Private Sub frmWKSNavigator_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me, False)
        ' The flag is cleared before the ribbon refresh, so the checkbox reads the closed state.
        bWorksheetNavigatorOpen = False
        oResources.UpdateCheckboxMenus()                                   'update ribbon checkbox
        oAddin.InvalidateRibbonControl("adWorksheetNavigatorCheckbox")
    End Sub

    Public Sub DisableControls()
        On Error Resume Next
        ' The list is emptied too, so no stale entries stay selectable.
        Me.cmbSheets.Items.Clear()
        Me.cmbSheets.Enabled = False
        Me.cmdBack.Enabled = False
        Me.cmdForward.Enabled = False
        Me.cmdFirstSheetInWB.Enabled = False
        Me.cmdLastSheetInWB.Enabled = False
        Me.cmdPreviousSheetInWB.Enabled = False
        Me.cmdNextSheetInWB.Enabled = False
    End Sub

    Public Sub EnableControls()
        On Error Resume Next
        Dim sBook As String, sSheet As String
        Dim wkbX As Object, wksX As Object
        Dim iCtr As Integer, iNdx As Integer

        sBook = AddinModule.ExcelApp.ActiveWorkbook.Name
        sSheet = AddinModule.ExcelApp.ActiveSheet.name

        ' Keep this set until SelectedIndex is assigned, so the selection change is ignored.
        bInit = True
        Me.cmbSheets.Items.Clear()
        iCtr = 0
        iNdx = 0
        For Each wkbX In AddinModule.ExcelApp.Workbooks
            For Each wksX In wkbX.Worksheets
                Me.cmbSheets.Items.Add("[" & wkbX.name & "]" & wksX.name)
                ' The index stays 0 when the active sheet is not a worksheet in the list, so the
                ' first entry is shown.
                If wkbX.name = sBook And wksX.name = sSheet Then iNdx = iCtr
                iCtr = iCtr + 1
            Next
        Next
        ' With no entries this assignment raises. On Error Resume Next carries on, so the buttons
        ' below are still set.
        Me.cmbSheets.SelectedIndex = iNdx
        bInit = False

        ' Back and Forward are enabled only while their stacks hold entries.
        Me.cmdBack.Enabled = (SheetNavigatorPrevSheetStack.Count() > 0)
        Me.cmdForward.Enabled = (SheetNavigatorNextSheetStack.Count() > 0)
        ' Enabled only when the active sheet is not already the first one.
        Me.cmdFirstSheetInWB.Enabled = ((AddinModule.ExcelApp.ActiveWorkbook.Worksheets.Count > 0) And (AddinModule.ExcelApp.ActiveSheet.Previous IsNot Nothing))
        ' Enabled only when the active sheet is not already the last one.
        Me.cmdLastSheetInWB.Enabled = ((AddinModule.ExcelApp.ActiveWorkbook.Worksheets.Count > 1) And (AddinModule.ExcelApp.ActiveSheet.Next IsNot Nothing))
        Me.cmdPreviousSheetInWB.Enabled = (AddinModule.ExcelApp.ActiveSheet.Previous IsNot Nothing)
        Me.cmdNextSheetInWB.Enabled = (AddinModule.ExcelApp.ActiveSheet.Next IsNot Nothing)
        Me.cmbSheets.Enabled = (AddinModule.ExcelApp.ActiveWorkbook.Worksheets.Count > 0)
    End Sub

    Public Sub SetLastSheet(ByVal shName As String)
        On Error Resume Next
        lastSheet = shName
        EnableControls()
    End Sub

    Public Sub SetParentSheet(ByVal bkName As String, ByVal shName As String)
        On Error Resume Next
        parentBook = bkName
        parentSheet = shName
        EnableControls()
    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        SheetNavigatorPreviousSheet()
    End Sub

    Private Sub cmdForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdForward.Click
        SheetNavigatorNextSheet()
    End Sub

    Private Sub cmdFirstSheetInWB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFirstSheetInWB.Click
        On Error Resume Next

        ' The Worksheets collection is 1-based.
        AddinModule.ExcelApp.ActiveWorkbook.Worksheets(1).Activate()
    End Sub

    Private Sub cmdLastSheetInWB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLastSheetInWB.Click
        On Error Resume Next
        Dim ctr As Integer

        ' Because the collection is 1-based, Count is the index of the last worksheet.
        ctr = AddinModule.ExcelApp.ActiveWorkbook.Worksheets.Count
        AddinModule.ExcelApp.ActiveWorkbook.Worksheets(ctr).Activate()
    End Sub

    Private Sub cmdNextSheetInWB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNextSheetInWB.Click
        On Error Resume Next
        ' Next is Nothing on the last sheet. The error is swallowed.
        AddinModule.ExcelApp.ActiveSheet.Next.Activate()
    End Sub

    Private Sub cmdPreviousSheetInWB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreviousSheetInWB.Click
        On Error Resume Next
        AddinModule.ExcelApp.ActiveSheet.Previous.Activate()
    End Sub

    Private Sub cmbSheets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSheets.SelectedIndexChanged
        On Error Resume Next
        Dim pos As Integer, wbook As String, wsheet As String

        ' EnableControls sets SelectedIndex while refilling the list, which raises this event.
        ' Without this guard, every refresh would activate the listed sheet again.
        If bInit Then Exit Sub

        pos = InStr(1, cmbSheets.Text, "]")
        If Not pos > 0 Then Exit Sub
        ' Entries look like "[Book1.xlsx]Sheet1". Here pos is 11, so the book name is the 9
        ' characters from position 2, and the sheet name starts at position 12.
        wbook = Mid(cmbSheets.Text, 2, pos - 2)
        wsheet = Mid(cmbSheets.Text, pos + 1)

        ' Looks the sheet up by name. If the book was closed or the sheet renamed after the list
        ' was filled, the error is swallowed and nothing changes.
        AddinModule.ExcelApp.Workbooks(wbook).Worksheets(wsheet).Activate()
    End Sub

End Class
