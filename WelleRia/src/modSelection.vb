Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports WelleRia.AddinModule

''' <summary>
''' The pickers for workbooks, worksheets and columns, which leave their answer in the
''' xlSelected... globals, and the Back and Forward history of the worksheet navigator.
''' </summary>
Module modSelection

    Public xlSelectedBook As String = ""
    Public xlSelectedSheet As String = ""
    ''' <summary>
    ''' The column picked with xlSelectColumn, or the first one ticked with xlSelectColumns.
    ''' </summary>
    Public xlSelectedColumn As Integer
    ''' <summary>
    ''' The ticks of xlSelectColumns by column number. Sized by InitializeExcelCulture.
    ''' </summary>
    Public xlSelectedColumns() As Boolean
    Public xlSelectedColumnsCount As Integer
    ''' <summary>
    ''' The sheet a command works on, which the worksheet picker refuses when it forces a different
    ''' sheet.
    ''' </summary>
    Public xlCurrentBook As String = ""
    Public xlCurrentSheet As String = ""
    ''' <summary>
    ''' Set by the workbook picker when a book row rather than a sheet was picked.
    ''' </summary>
    Public xlBookSelectedOnly As Boolean
    Public xlSeparateWorkbooksSelected As Boolean
    ''' <summary>
    ''' True while the worksheet picker is open.
    ''' </summary>
    Public bSelectingWorksheet As Boolean

    ''' <summary>
    ''' The most sheets listed for one workbook in the sheet menus.
    ''' </summary>
    Public MaxWorksheetShortcuts As Integer = 50

    ''' <summary>
    ''' The sheets, as "[Book]Sheet", that the navigator's Back and Forward buttons go to.
    ''' </summary>
    Public SheetNavigatorPrevSheetStack As New Stack(Of String)
    Public SheetNavigatorNextSheetStack As New Stack(Of String)
    Private SheetNavigatorCurrent As String = ""
    Private bSheetNavigatorMoving As Boolean

    ''' <summary>
    ''' Lets the user pick a sheet, and leaves it in xlSelectedBook and xlSelectedSheet. With
    ''' bForceNew no list is shown: a new sheet named sNewSheetName is made in the active workbook.
    ''' The sheet of oSchema, or the active sheet, is the current one, which bForceDifferentSheet
    ''' refuses. bActivate activates the picked sheet. Returns False when cancelled or when no sheet
    ''' could be made.
    ''' </summary>
    Public Function xlSelectWorksheet(ByVal sPrompt As String, Optional ByVal oSchema As clsWorksheetSchema = Nothing, Optional ByVal sNewSheetName As String = "", Optional ByVal bForceNew As Boolean = False, Optional ByVal bActivate As Boolean = True, Optional ByVal bAllowCreate As Boolean = False, Optional ByVal bForceDifferentSheet As Boolean = True, Optional ByVal sDefaultBook As String = "", Optional ByVal sDefaultSheet As String = "") As Boolean
        Dim frm As frmSelectWorksheet
        xlSelectWorksheet = False
        If oSchema Is Nothing Then
            xlCurrentBook = ExcelApp.ActiveWorkbook.Name
            xlCurrentSheet = ExcelApp.ActiveSheet.Name
        Else
            xlCurrentBook = oSchema.sBookName
            xlCurrentSheet = oSchema.sSheetName
        End If
        If bForceNew Then
            xlSelectedSheet = xlCreateNewSheet(sNewSheetName, "", False, False, 30, Nothing)
            xlSelectedBook = ExcelApp.ActiveWorkbook.Name
            Return xlSelectedSheet <> ""
        End If
        bSelectingWorksheet = True
        Try
            frm = New frmSelectWorksheet
            frm.bAllowCreate = bAllowCreate
            frm.bDontActivate = Not bActivate
            frm.bForceDifferentSheet = bForceDifferentSheet
            frm.sNewSheetNameTemplate = sNewSheetName
            If frm.Initialize(sPrompt, sDefaultBook, sDefaultSheet) Then
                xlSelectWorksheet = (frm.ShowDialog() = System.Windows.Forms.DialogResult.OK)
            End If
        Finally
            bSelectingWorksheet = False
        End Try
    End Function

    ''' <summary>
    ''' Lets the user pick a workbook or one of its sheets (see xlBookSelectedOnly). With
    ''' bAllowSeparate the picker also offers separate new workbooks, which sets
    ''' xlSeparateWorkbooksSelected and returns False.
    ''' </summary>
    Public Function xlSelectWorkBook(ByVal sCaption As String, ByVal sStatus As String, Optional ByVal bAllowSeparate As Boolean = False) As Boolean
        Dim frm As New frmSelectWorkbook
        xlBookSelectedOnly = False
        xlSeparateWorkbooksSelected = False
        Return frm.Initialize(sCaption, sStatus, True, bAllowSeparate) AndAlso frm.ShowDialog() = System.Windows.Forms.DialogResult.OK
    End Function

    ''' <summary>
    ''' Lets the user pick one of Cols(1 to n) and returns its number, or 0 when cancelled.
    ''' </summary>
    Public Function xlSelectColumn(ByVal Cols() As String, ByVal sTitle As String, ByVal sFrameTitle As String) As Integer
        Dim frm As New frmSelectColumns
        If frm.Initialize(Cols) AndAlso xlShowColumnPicker(frm, sTitle, sFrameTitle) Then Return xlSelectedColumn
        Return 0
    End Function

    ''' <summary>
    ''' Lets the user tick columns of Cols(1 to n), starting from the ticks in bSelected, which then
    ''' gets the new ticks. Returns the number ticked, or 0 when cancelled.
    ''' </summary>
    Public Function xlSelectColumns(ByVal Cols() As String, ByVal bSelected() As Boolean, ByVal sTitle As String, ByVal sFrameTitle As String) As Integer
        Dim frm As New frmSelectColumns
        Dim i As Integer
        frm.bMultiSelect = True
        If Not (frm.InitializeMultiSelect(Cols, bSelected) AndAlso xlShowColumnPicker(frm, sTitle, sFrameTitle)) Then Return 0
        For i = 1 To UBound(Cols)
            bSelected(i) = xlSelectedColumns(i)
        Next i
        Return xlSelectedColumnsCount
    End Function

    Private Function xlShowColumnPicker(ByVal frm As frmSelectColumns, ByVal sTitle As String, ByVal sFrameTitle As String) As Boolean
        frm.Text = sTitle
        frm.Frame1.Text = sFrameTitle
        Return frm.ShowDialog() = System.Windows.Forms.DialogResult.OK
    End Function

    Private Function SheetNavigatorKey(ByVal sh As Object) As String
        Return "[" & sh.Parent.Name & "]" & sh.Name
    End Function

    Private Sub SheetNavigatorRefresh()
        If bWorksheetNavigatorOpen Then frmWKSNav.EnableControls()
    End Sub

    ''' <summary>
    ''' Records a sheet change: the sheet left goes on the Back stack and the Forward stack is
    ''' emptied, unless the change is a Back or Forward itself.
    ''' </summary>
    Public Sub SheetNavigatorSheetActivate(ByVal sh As Object)
        Dim s As String
        On Error Resume Next
        s = SheetNavigatorKey(sh)
        If s = SheetNavigatorCurrent Then Exit Sub
        If Not bSheetNavigatorMoving Then
            If SheetNavigatorCurrent <> "" Then SheetNavigatorPrevSheetStack.Push(SheetNavigatorCurrent)
            SheetNavigatorNextSheetStack.Clear()
        End If
        SheetNavigatorCurrent = s
        SheetNavigatorRefresh()
    End Sub

    ''' <summary>
    ''' Back: goes to the last sheet on the Back stack and puts the active sheet on the Forward
    ''' stack. Sheets that are gone are skipped.
    ''' </summary>
    Public Sub SheetNavigatorPreviousSheet()
        SheetNavigatorGo(SheetNavigatorPrevSheetStack, SheetNavigatorNextSheetStack)
    End Sub

    ''' <summary>
    ''' Forward: undoes the last Back.
    ''' </summary>
    Public Sub SheetNavigatorNextSheet()
        SheetNavigatorGo(SheetNavigatorNextSheetStack, SheetNavigatorPrevSheetStack)
    End Sub

    Private Sub SheetNavigatorGo(ByVal oFrom As Stack(Of String), ByVal oTo As Stack(Of String))
        Dim sFrom As String
        Dim s As String
        Dim pos As Integer
        On Error Resume Next
        sFrom = SheetNavigatorKey(ExcelApp.ActiveSheet)
        Do While oFrom.Count > 0
            s = oFrom.Pop()
            pos = InStr(s, "]")
            Err.Clear()
            bSheetNavigatorMoving = True
            ExcelApp.Workbooks(Mid(s, 2, pos - 2)).Worksheets(Mid(s, pos + 1)).Activate()
            bSheetNavigatorMoving = False
            If Err.Number = 0 Then
                oTo.Push(sFrom)
                SheetNavigatorCurrent = s
                Exit Do
            End If
        Loop
        SheetNavigatorRefresh()
    End Sub

    ''' <summary>
    ''' Drops from both stacks the sheets of workbook sBook, by name or full name, and the sheets
    ''' no longer open.
    ''' </summary>
    Public Sub SheetNavigatorUpdate(ByVal sBook As String)
        SheetNavigatorPrune(SheetNavigatorPrevSheetStack, sBook)
        SheetNavigatorPrune(SheetNavigatorNextSheetStack, sBook)
        SheetNavigatorRefresh()
    End Sub

    Private Sub SheetNavigatorPrune(ByVal oStack As Stack(Of String), ByVal sBook As String)
        Dim aSheets() As String = oStack.ToArray()
        Dim sName As String
        Dim pos As Integer
        Dim i As Integer
        oStack.Clear()
        ' ToArray lists the top first, so the stack is rebuilt from the bottom.
        For i = UBound(aSheets) To 0 Step -1
            pos = InStr(aSheets(i), "]")
            sName = Mid(aSheets(i), 2, pos - 2)
            If LCase(sName) <> LCase(sBook) And LCase(sName) <> LCase(FileNameOf(sBook)) And xlIsSheet(sName & "!" & Mid(aSheets(i), pos + 1)) Then
                oStack.Push(aSheets(i))
            End If
        Next i
    End Sub

End Module
