' Excel interop helpers for the add-in. They find, create, check and delete worksheets, pick row
' and column limits by Excel version, bracket screen updating and calculation mode, turn criteria
' text into Excel formula text, and handle double-clicks and sorts on report sheets. Several
' module-level fields are shared across calls: xlScreenRefresh pushes and pops WkbDirtyStack and
' CalculationModeStack, xlaMaxRowCount caches the row limit, xlFindInValue feeds xlFindIn, and
' bSortClickConfirmDialog carries the sort-confirmation answer. Work that changes many cells is
' wrapped in xlScreenRefresh(False) and xlScreenRefresh(True) so each saved calculation mode is
' restored. Criteria text passes through xlTranslateCriteria, which calls xlPreProcessAndOrs,
' xlParseExprAndOr and xlInstrEx and then replaces column names that pass
' xlCheckVariableForReplacement.
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports WelleRia.AddinModule

Module modExcelUtils
    ''' <summary>
    ''' Command bar name that xlEditMode passes to ExcelApp.CommandBars when it looks for the
    ''' control whose Enabled state reveals edit mode.
    ''' </summary>
    Public Const XL_MENUBAR As String = "Worksheet Menu Bar"
    Public Const XL_MENUBAR_FILE_CAPTION As String = "File"
    Public Const XL_MENUBAR_FILENEW_CAPTION As String = "New..."


    Public Const xlAddinMenuTag As String = "WelleRia5MenuTag"
    Public Const xlAddinMenuTagPartial As String = "WelleRia"

    Public gMenuCounter As Integer = 0

    ''' <summary>
    ''' Status codes held in xlAddinStatus, which starts at xlaStatusIdle.
    ''' </summary>
    Public Const xlaStatusIdle As Integer = 0
    Public Const xlaStatusDialog As Integer = 1
    Public Const xlaStatusProcessing As Integer = 2
    Public Const xlaStatusComplete As Integer = 3
    Public Const xlaStatusInterrupted As Integer = 4

    Public Const xlaText As Integer = 1
    Public Const xlaNumber As Integer = 2
    Public Const xlaDate As Integer = 3

    Public xlAddinStatus As Integer = xlaStatusIdle

    Public Const xlaMaxMenuCommandHistory As Integer = 8

    ''' <summary>
    ''' xlScreenRefresh saves both stacks before it changes ScreenUpdating or calculation and
    ''' restores them afterwards, so each push is matched by a pop within that routine or across a
    ''' False/True pair of calls.
    ''' </summary>
    Public WkbDirtyStack As New clsWkbDirtyStack                    ' tracks if a workbook has been dirtied
    Public CalculationModeStack As New clsCalculationModeStack      ' tracks calculation mode settings

    Public xlIndexBookErrors As String
    Public xlIndexBookErrorCount As Integer

    ''' <summary>
    ''' Column ceilings returned by xlaMaxCols. The first applies below version 12 or to .xls
    ''' workbooks, the second otherwise. xlInsertColumn refuses inserts that would reach this limit.
    ''' </summary>
    Public Const xlaMaxColsConst As Integer = 256
    Public Const xlaMaxCols2007Const As Integer = 1000
    Public Const xlaMaxSheets As Integer = 255
    Public Const xlaMaxKeys As Integer = 6
    Public Const xlaMaxKeysEx As Integer = 6

    Public xlColsSelected As Object
    Public xlColsSelectedN As Object

    Public LastExceptionMessage As String = ""
    ''' <summary>
    ''' Each criterion is a b-prefixed flag paired with the value field that follows it. The flags
    ''' for positive, negative, blank, case and punctuation tests stand alone without a value.
    ''' </summary>
    Public Structure xlWorksheetQBEType
        'QBE Field Structure
        'These are cached wks qbe structures used to restore the query that made a sheet
        'Each sheet has an entry in this array
        'When a sheet is updated, it's entry is updated
        Public bUsed As Boolean             'true if this entry is used, false if entry is empty
        Public Band As Boolean
        Public bItemsContaining As Boolean

        Public ItemsContaining As String
        Public bItemsEQ As Boolean

        Public ItemsEQ As String
        Public bItemsGE As Boolean

        Public ItemsGE As String
        Public bItemsLE As Boolean

        Public ItemsLE As String
        Public bItems0 As Boolean

        Public bItems0Trailing As Boolean

        Public Items0Trailing As String
        Public bPositiveItems As Boolean

        Public bNegativeItems As Boolean

        Public bBlankItems As Boolean
        Public bMixedCase As Boolean

        Public bLowerCase As Boolean

        Public bUpperCase As Boolean

        Public bPunctuation As Boolean

        Public bItemsOlderThan As Boolean

        Public ItemsOlderThan As Date

        Public bItemsYoungerThan As Boolean

        Public ItemsYoungerThan As Date

        Public bYearEquals As Boolean
        Public YearEquals As Integer

        Public bMonthEquals As Boolean
        Public MonthEquals As Integer

        Public bDayEquals As Boolean
        Public DayEquals As Integer

        Public bDOWEquals As Boolean
        Public DOWEquals As Integer

        Public bDatesBetween As Boolean
        Public DatesBetween1 As Date
        Public DatesBetween2 As Date

        Public bItemsOlderThanDays As Boolean
        Public ItemsOlderThanDays As Integer
        Public ItemsOlderThanDaysDate As Date

        Public bBlankDates As Boolean
    End Structure
    ''' <summary>
    ''' With an upper bound of xlaMaxSheets + 1 the array holds 257 entries, indices 0 through 256.
    ''' </summary>
    Public wksQBE(xlaMaxSheets + 1) As xlWorksheetQBEType


    ''' <summary>
    ''' -1 marks the limit as not yet computed. xlaMaxRows fills it on the first call and returns
    ''' the cached value afterwards, even if the active workbook's format changes later.
    ''' </summary>
    Public xlaMaxRowCount As Integer = -1

    Public bSortClickConfirmDialog As Boolean
    ''' <summary>
    ''' The value xlFindIn searches for. xlFindIn's own argument appears only in the prompt and the
    ''' not-found message.
    ''' </summary>
    Public xlFindInValue As Object

    ''' <summary>
    ''' Maps 0 to 4 decimal places to a thousands-separated number format passed through
    ''' xlLocaleFormat. 0 uses "##0" without a separator. Any other count, such as 5 or -1, keeps
    ''' xlGeneralNumberFormat.
    ''' </summary>
    Public Function xlNumberFormatFromDecs(ByVal iDecs As Integer) As String

        Dim fmt As String

        fmt = xlGeneralNumberFormat

        Select Case iDecs
            Case 0
                fmt = xlLocaleFormat("##0")
            Case 1
                fmt = xlLocaleFormat("#,##0.0")
            Case 2
                fmt = xlLocaleFormat("#,##0.00")
            Case 3
                fmt = xlLocaleFormat("#,##0.000")
            Case 4
                fmt = xlLocaleFormat("#,##0.0000")
        End Select
        xlNumberFormatFromDecs = fmt

    End Function

    ''' <summary>
    ''' Reads Range.Value first and falls back to Value2 only when reading Value raises. If both
    ''' fail, the error is discarded and the function returns Nothing.
    ''' </summary>
    Public Function xlGetValueOrValue2(ByVal oRange As Range) As Object

        On Error Resume Next
        xlGetValueOrValue2 = oRange.Value
        If Err.Number <> 0 Then
            Err.Clear()
            xlGetValueOrValue2 = oRange.Value2
            If Err.Number <> 0 Then
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks the user for a sheet, then searches it for xlFindInValue row by row as a whole-cell
    ''' match against formulas. The prompt shows fnd cut to 30 characters plus "..." when longer.
    ''' The chosen book and sheet are saved to settings and offered as defaults next time.
    ''' </summary>
    Public Sub xlFindIn(ByVal fnd As Object)

        Dim sht As Worksheet
        Dim prevWkb As String
        Dim prevSht As String
        Dim fndWhatSheet As String
        Dim oSht As Worksheet

        If fnd.ToString.Length > 30 Then
            fndWhatSheet = fnd.ToString.Substring(0, 30) & "..."
        Else
            fndWhatSheet = fnd.ToString
        End If

        sht = xlGetSheet()
        If sht Is Nothing Then
            Exit Sub
        End If

        ' The previous choice is read back and passed to xlSelectWorksheet as its default
        ' selection.
        prevWkb = CStr(xlaGetSetting("Settings", "lastFindInBook", ""))
        prevSht = CStr(xlaGetSetting("Settings", "lastFindInSheet", ""))

        If Not xlSelectWorksheet(aaMsg(3406, "Select sheet to search for") & " '" & fndWhatSheet & "'", , , , , , , prevWkb, prevSht) Then
            Exit Sub
        End If
        ' xlSelectWorksheet leaves the choice in xlSelectedBook and xlSelectedSheet. They are
        ' resolved here and written to settings only after the sheet is found.
        oSht = xlGetSheet(xlSelectedBook, xlSelectedSheet)
        If oSht Is Nothing Then
            Exit Sub
        End If
        xlaSaveSetting("Settings", "lastFindInBook", xlSelectedBook)
        xlaSaveSetting("Settings", "lastFindInSheet", xlSelectedSheet)
        Try
            Dim xWnd As Window

            ' Reuses another window already showing the target workbook, otherwise opens a new
            ' window. The active workbook's windows are then tiled horizontally.
            xWnd = FindWindowWithSheet(oSht)
            If xWnd Is Nothing Then
                ExcelApp.ActiveWindow.NewWindow()
            Else
                xWnd.Activate()
            End If
            oSht.Activate()
            ExcelApp.ActiveWorkbook.Windows.Arrange(XlArrangeStyle.xlArrangeStyleHorizontal)

            Dim lkat As Object
            lkat = XlLookAt.xlWhole
            ' Find returns Nothing when nothing matches, so calling Activate on it throws and the
            ' Catch reports the value as not found in the chosen sheet.
            oSht.Cells.Find(xlFindInValue, System.Reflection.Missing.Value, XlFindLookIn.xlFormulas, lkat, XlSearchOrder.xlByRows, XlSearchDirection.xlNext, False, , False).Activate()
            oSht.Activate()

        Catch ex As Exception
            jwMsgBox(fnd & " " & aaMsg(3407, "not found in") & " " & xlSelectedSheet, True)
        End Try


        Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the first window, other than the active one, whose workbook name matches the sheet's
    ''' workbook. With a single window or no match it returns Nothing. The active window is
    ''' recognised by workbook name plus WindowNumber, because one workbook can have several
    ''' windows.
    ''' </summary>
    Private Function FindWindowWithSheet(ByVal oSheet As Worksheet) As Window

        Dim i As Integer
        Dim xCurrentWindow As Window

        FindWindowWithSheet = Nothing
        If ExcelApp.Windows.Count > 1 Then
            xCurrentWindow = ExcelApp.ActiveWindow
            Dim xW As Window
            For i = 1 To ExcelApp.Windows.Count
                xW = ExcelApp.Windows.Item(i)
                If xW.Parent.name = xCurrentWindow.Parent.name And xW.WindowNumber = xCurrentWindow.WindowNumber Then
                Else
                    If xW.Parent.Name = oSheet.Parent.name Then
                        FindWindowWithSheet = xW
                        Exit For
                    End If
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Builds a 1-based Object array for exchanging values with a Range. With nCols = 0 it is
    ''' one-dimensional with nRows elements, otherwise nRows by nCols. In both branches the first
    ''' array passed to CreateInstance holds the lengths and the second the lower bounds of 1, so
    ''' (3, 2) gives indices 1..3 by 1..2.
    ''' </summary>
    Public Function xlCreateRangeArray(ByVal nRows As Integer, _
                             ByVal nCols As Integer) As System.Array

        Dim Dims(1) As Integer
        Dim ubounds(1) As Integer
        Dim lbounds(1) As Integer

        If nCols = 0 Then
            lbounds = {nRows}
            ubounds = {1}
            xlCreateRangeArray = System.Array.CreateInstance(GetType(Object), lbounds, ubounds)
        Else
            Dims = {nRows, nCols}
            ubounds = {1, 1}
            xlCreateRangeArray = System.Array.CreateInstance(GetType(Object), Dims, ubounds)
        End If

    End Function

    ''' <summary>
    ''' Same layout and bounds as xlCreateRangeArray, with String as the element type.
    ''' </summary>
    Public Function xlCreateStringRangeArray(ByVal nRows As Integer, _
                           ByVal nCols As Integer) As System.Array

        Dim Dims(1) As Integer
        Dim ubounds(1) As Integer
        Dim lbounds(1) As Integer

        If nCols = 0 Then
            lbounds = {nRows}
            ubounds = {1}
            xlCreateStringRangeArray = System.Array.CreateInstance(GetType(String), lbounds, ubounds)
        Else
            Dims = {nRows, nCols}
            ubounds = {1, 1}
            xlCreateStringRangeArray = System.Array.CreateInstance(GetType(String), Dims, ubounds)
        End If


    End Function

    ''' <summary>
    ''' Returns xlaMaxColsConst below version 12, or when the active workbook's name ends in "xls"
    ''' in any case, and xlaMaxCols2007Const otherwise. "Book1.xlsx" ends in "lsx" and gets the
    ''' larger limit.
    ''' </summary>
    Public Function xlaMaxCols() As Integer

        xlaMaxCols = xlaMaxColsConst

        If xlVersion < 12 Then
            Exit Function
        End If

        On Error Resume Next    'returns IV for both '97 and 2007
        If LCase(Right(ExcelApp.ActiveWorkbook.Name, 3)) = "xls" Then
            Exit Function
        End If
        xlaMaxCols = xlaMaxCols2007Const

    End Function

    ''' <summary>
    ''' Computes the row limit once through xlaGetMaxRows and then serves the value cached in
    ''' xlaMaxRowCount.
    ''' </summary>
    Public Function xlaMaxRows() As Integer

        If xlaMaxRowCount = -1 Then
            xlaMaxRowCount = xlaGetMaxRows()
        End If
        xlaMaxRows = xlaMaxRowCount

    End Function

    ''' <summary>
    ''' Uses the same version and extension test as xlaMaxCols: 65536 rows below version 12 or for
    ''' an .xls active workbook, otherwise 1048576. An unsaved "Book1" has no extension, so it gets
    ''' 1048576 on version 12 or later.
    ''' </summary>
    Public Function xlaGetMaxRows() As Integer

        xlaGetMaxRows = 65536

        If xlVersion < 12 Then
            Exit Function
        End If

        On Error Resume Next    'returns IV for both '97 and 2007
        If LCase(Right(ExcelApp.ActiveWorkbook.Name, 3)) = "xls" Then
            Exit Function
        End If
        xlaGetMaxRows = 1048576

    End Function

    ''' <summary>
    ''' Returns "Book!Sheet" for the active sheet, or "" when reading the active sheet throws.
    ''' </summary>
    Public Function xlActiveSheetName() As String
        xlActiveSheetName = ""
        Try
            Dim book As String
            Dim sheet As String

            sheet = ExcelApp.ActiveSheet.name
            book = ExcelApp.ActiveSheet.parent.name
            xlActiveSheetName = book & "!" & sheet
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' True when any open workbook other than the index workbook (THISAPPABBREV plus
    ''' xlIndexWorkbookName) has unsaved changes. It stops at the first such workbook.
    ''' </summary>
    Public Function xlAnySheetsDirty() As Boolean

        Dim wkb As Workbook
        xlAnySheetsDirty = False

        For Each wkb In ExcelApp.Workbooks
            If wkb.Name = THISAPPABBREV & xlIndexWorkbookName() Then
            Else
                If wkb.Saved = False Then
                    xlAnySheetsDirty = True
                    Exit Function
                End If
            End If
        Next

    End Function

    Public Function xlEditMode() As Boolean

        ' this function returns true if Excel is in edit mode, i.e. the formula bar is active.
        ' Need to know because application.ontime calls a macro and the formula bar gets focus!

        ' can test by checking a sub-menu item that is disabled when the formula bar is active,
        ' such as Tools/AutoCorrect Options ()

        Dim cb As CommandBar
        Dim cbc As CommandBarControl

        ' Starts as False, so a missing menu bar, a missing control or an exception all read as
        ' not in edit mode.
        xlEditMode = False
        Try
            cb = ExcelApp.CommandBars(XL_MENUBAR)
            If cb Is Nothing Then
                Exit Function
            End If
            ' FindControl searches the bar recursively (last argument True) for the control with
            ' that Id. Edit mode is reported as the inverse of its Enabled state.
            cbc = cb.FindControl(, 23, , , True)
            If cbc Is Nothing Then
                Exit Function
            End If
            xlEditMode = Not cbc.Enabled
        Catch ex As Exception
            Dim s As String
            s = ex.Message
        End Try

    End Function

    Public Sub xlSetFocus()
        ' set focus back to Excel
        ' Before dialog comes up Excel loses focus temporarily. 
        ' This sets focus back to Excel immediately prior to doing the work.
        On Error Resume Next
        ' AppActivate matches a window title. Any error, such as no matching window, is ignored.
        AppActivate("Microsoft Excel")
    End Sub

    ''' <summary>
    ''' Accepts "Book!Sheet" or "Book!Sheet:row" and does nothing without a "!". For
    ''' "Data.xls!Summary:25" it unhides and activates Summary in Data.xls and then goes to row 25,
    ''' column 1. Errors from a missing book or sheet are ignored, so the later steps act on
    ''' whatever sheet is active.
    ''' </summary>
    Public Sub xlShowSheet(ByVal sht As String)

        Dim j As Integer
        Dim wkb As String
        Dim row As Integer

        row = -1
        j = InStr(1, sht, "!")
        If j <= 0 Then
            Exit Sub
        End If
        wkb = Mid(sht, 1, j - 1)
        sht = Mid(sht, j + 1)
        j = InStr(1, sht, ":")
        If j > 0 Then
            ' The row suffix is converted with jwVal. A result of zero or less skips the Goto
            ' below.
            row = CInt(jwVal(Mid(sht, j + 1)))
            sht = Mid(sht, 1, j - 1)
        End If
        On Error Resume Next
        ExcelApp.Workbooks(wkb).Worksheets(sht).Visible = True
        ExcelApp.Workbooks(wkb).Worksheets(sht).Activate()
        oResources.SetCurrentSheet("")
        If row > 0 Then
            ExcelApp.Goto(xlRC(row, 1), True)
        End If
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Has three modes. With bRefresh the screen is redrawn once and ScreenUpdating returns to its
    ''' previous state, leaving calculation alone. Otherwise ScreenUpdating becomes bFlag, and
    ''' calculation follows: bCalculate saves the mode and switches to automatic, bFlag = True
    ''' restores the saved mode, and bFlag = False saves it and switches to manual. So
    ''' xlScreenRefresh(False) before work and xlScreenRefresh(True) after it form a save/restore
    ''' pair.
    ''' </summary>
    Public Sub xlScreenRefresh(Optional ByVal bFlag As Boolean = False, Optional ByVal bCalculate As Boolean = False, Optional ByVal bRefresh As Boolean = False)
        'set screenupdating on/off, 
        '   keep track of the previous state
        '   insert doevents so the screen actually gets refreshed
        'set calculation whether selection or filter is active

        Dim bScreenUpdating As Boolean

        ' While bVBIDE is set, the routine returns immediately unless bVBIDEScreenRefresh is also
        ' set.
        If bVBIDE Then
            If bVBIDEScreenRefresh Then
            Else
                Exit Sub
            End If
        End If

        On Error Resume Next    'ign errs if screen updating does not exist

        bScreenUpdating = ExcelApp.ScreenUpdating

        WkbDirtyStack.Save()    ' flip screen updating on does several optional menu refreshes that dirty the workbook!

        ExcelApp.ScreenUpdating = True 'force the redraw (otherwise doevents does not allow the screen to refresh)
        adDoEvents()

        If bRefresh Then

            ExcelApp.ScreenUpdating = bScreenUpdating

        Else
            ExcelApp.ScreenUpdating = bFlag

            'bFlag true if screen is to be resumed, false if screen updating stops
            If bCalculate Then
                CalculationModeStack.Save()
                ExcelApp.Calculation = XlCalculation.xlCalculationAutomatic
            ElseIf bFlag Then
                CalculationModeStack.Restore()
            Else
                CalculationModeStack.Save()
                ExcelApp.Calculation = XlCalculation.xlCalculationManual
            End If
        End If

        WkbDirtyStack.Restore() ' restore previous state

    End Sub


    ''' <summary>
    ''' Sets the Excel cursor and, when frm is given, that form's Cursor property through late
    ''' binding. Any failure is ignored.
    ''' </summary>
    Public Sub xlHourglass(ByVal bOnOff As Boolean, Optional ByVal frm As Object = Nothing)
        Try
            If bOnOff Then
                ExcelApp.Cursor = XlMousePointer.xlWait
            Else
                ExcelApp.Cursor = XlMousePointer.xlDefault
            End If
            If Not frm Is Nothing Then
                If bOnOff Then
                    frm.Cursor = Cursors.WaitCursor
                Else
                    frm.Cursor = Cursors.Default
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The index workbook name depends only on the Excel version. Callers prefix it with
    ''' THISAPPABBREV.
    ''' </summary>
    Public Function xlIndexWorkbookName() As String
        If xlVersion < 12 Then
            xlIndexWorkbookName = "Index.xls"
        Else
            xlIndexWorkbookName = "Index.xlsx"
        End If

    End Function

    ''' <summary>
    ''' Activates the index workbook if it is already open. Otherwise it opens the workbook from
    ''' UserFolder. When Open leaves wb as Nothing, it adds a new workbook and saves it there under
    ''' that name. A message appears only when adding the workbook fails.
    ''' </summary>
    Public Sub xlOpenIndexWorkbook()
        'opens the index sheet in append/update mode
        On Error Resume Next
        Err.Clear()
        ExcelApp.Workbooks(THISAPPABBREV & xlIndexWorkbookName()).Activate()
        If Err.Number <> 0 Then
            Err.Clear()
            Dim wb As Workbook
            wb = ExcelApp.Workbooks.Open(PathAppend(UserFolder, THISAPPABBREV & xlIndexWorkbookName(), "", ""))
            If wb Is Nothing Then
                Err.Clear()
                wb = ExcelApp.Workbooks.Add()
                If Err.Number = 0 Then
                    wb.SaveAs(PathAppend(UserFolder, THISAPPABBREV & xlIndexWorkbookName(), "", ""))
                Else
                    jwMsgBox(aaMsg(2634, "Unable to open ") & PathAppend(UserFolder, THISAPPABBREV & xlIndexWorkbookName(), "", ""), True)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the sample workbook named THISAPPABBREV plus LanguagePrefix plus ".xls". When it is
    ''' not already open, it is first copied from ProductPath into UserFolder, unless a user copy
    ''' already exists.
    ''' </summary>
    Public Sub xlOpenSampleWorkbook()
        Dim f As String
        Dim t As String
        f = PathAppend(UserFolder, THISAPPABBREV & LanguagePrefix & ".xls", "", "")
        t = PathAppend(ProductPath, THISAPPABBREV & LanguagePrefix & ".xls", "", "")

        On Error Resume Next
        ExcelApp.Workbooks(THISAPPABBREV & LanguagePrefix & ".xls").Activate()
        If Err.Number <> 0 Then
            ' copy to user folder if not there
            Err.Clear()
            If Not isFile(f) Then
                FileCopy(t, f)
            End If
            Err.Clear()
            ' The thirteenth Open argument, AddToMru, is True. An open failure is only logged
            ' through DebugPrint.
            ExcelApp.Workbooks.Open(f, , , , , , , , , , , , True)
            If Err.Number <> 0 Then DebugPrint(Err.Description)
        End If

    End Sub

    ''' <summary>
    ''' Deletes any existing file at pdf and then copies dll to pdf. Errors in either step are
    ''' swallowed, so a missing source leaves no file at pdf.
    ''' </summary>
    Public Sub xlDecryptTopAuditTests(ByVal dll As String, ByVal pdf As String)
        Try
            Kill(pdf)
        Catch ex As Exception

        End Try

        Try
            FileCopy(dll, pdf)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' When the file exists in AppPath, it creates the TempDir copy once through
    ''' xlDecryptTopAuditTests and opens that copy. Otherwise it opens the URL produced by
    ''' substituting %ebookurl% from the "main" variables. Both paths use ShellExecute with the
    ''' "open" verb, and exceptions are swallowed.
    ''' </summary>
    Public Sub xlOpenTopAuditTests()
        Try
            Dim dll As String
            Dim pdf As String
            Dim url As String

            dll = PathAppend(AppPath, "adatatat.dll", "", "")
            pdf = PathAppend(TempDir, "adatatat.pdf", "", "")
            If isFile(dll) Then
                If Not isFile(pdf) Then
                    xlDecryptTopAuditTests(dll, pdf)
                End If
                x3264.ShellExecute(0, "open", pdf, "", "", 1)
            Else
                url = oResources.Variables("main").SubstituteVariables("%ebookurl%")
                x3264.ShellExecute(0, "open", url, "", "", 1)
            End If

        Catch ex As Exception

        End Try

    End Sub

    'revert the workbook to baseline by closing and re-opening from the most recent saved version

    Public Sub xlFileRevert()

        ' Works on the active workbook. A workbook whose Path is empty has never been saved and is
        ' refused with a message. Confirmation is asked only when bWarnOnRevert is set and the
        ' workbook has unsaved changes.
        Dim wkb As Workbook

        Dim p As String
        Dim n As String
        Dim f As String

        wkb = ExcelApp.ActiveWorkbook
        p = wkb.Path
        n = wkb.Name

        If p = "" Then
            jwMsgBox(aaMsg(2970, "The current workbook has never been saved."), True)
            Exit Sub
        End If

        If bWarnOnRevert Then
            ' confirm that user really wants to do this
            If wkb.Saved = False Then
                If MsgBox(aaMsg(2633, "Are you sure you'd like to discard all changes and revert to the saved copy of the workbook?"), vbCritical + vbYesNo + vbQuestion, aaMsg(1824, "Confirm")) = vbNo Then
                    Exit Sub
                End If
            End If
        End If

        ' Marking the workbook saved lets Close run without a save prompt, which is how the
        ' unsaved changes are discarded.
        wkb.Saved = True
        wkb.Close()
        wkb = Nothing


        f = PathAppend(UserFolder, THISAPPABBREV & LanguagePrefix & ".xls", "", "")
        ' The sample workbook in UserFolder is handled differently. Its user copy is erased and
        ' xlOpenSampleWorkbook copies a fresh one from ProductPath and opens it.
        If InStr(1, p, UserFolder, vbTextCompare) > 0 Then
            If LCase(n) = LCase(THISAPPABBREV & LanguagePrefix & ".xls") Then
                EraseFile(f)
                xlOpenSampleWorkbook()
                Exit Sub
            End If
        End If
        On Error Resume Next
        ' Errors on reopening are ignored, so a file removed since its last save simply stays
        ' closed.
        ExcelApp.Workbooks.Open(PathAppend(p, n, "", ""))

    End Sub

    Public Sub xlDuplicateSheet()
        ' duplicate this sheet

        Dim rFrom As String
        Dim rTo As String
        Dim NewSheetName As String
        Dim wSheet As Worksheet
        Dim wSheetTo As Worksheet

        ' Creates a sheet named after the active one, inserted before it; xlCreateNewSheet adds
        ' "(n)" when the name is taken. It then copies a block starting at A1 with the used
        ' range's row and column counts. An empty name from xlCreateNewSheet means creation
        ' failed, and nothing is copied.
        wSheet = ExcelApp.ActiveSheet

        ' create new sheet
        NewSheetName = xlCreateNewSheet(wSheet.Name, , True)
        If NewSheetName = "" Then
            Exit Sub
        End If
        wSheetTo = ExcelApp.ActiveWorkbook.Worksheets(NewSheetName)

        ' copy the range from here to there
        rFrom = xlMakeRange(1, 1, wSheet.UsedRange.Rows.Count, wSheet.UsedRange.Columns.Count)
        rTo = "A1"

        On Error Resume Next
        wSheetTo.Activate()
        wSheet.Range(rFrom).Copy(Destination:=wSheetTo.Range(rTo))
        On Error GoTo 0

    End Sub

    Public Sub xlFormatSheet()

        ' Builds a schema for the active sheet. Only if Init succeeds is the sheet formatted,
        ' between screen-refresh off and on calls, so the calculation mode is saved before and
        ' restored after.
        Dim SchemaX As New clsWorksheetSchema

        ' format the sheet
        If SchemaX.Init("", , , True, True) = True Then
            xlScreenRefresh(False)
            SchemaX.FormatSheet(1, 1, True, , True, True, True, True)
            xlScreenRefresh(True)
            StatusDone()
        End If

    End Sub

    ''' <summary>
    ''' A valid name has no spaces, starts with a letter and continues with letters, digits, "." or
    ''' "_". "Amt_2" passes, while "2Amt" and "Net Amt" fail. Errors jump to L0, keeping the False
    ''' default.
    ''' </summary>
    Public Function xlIsValidColumnName(ByVal n As String) As Boolean

        Dim c As String
        Dim i As Integer

        xlIsValidColumnName = False
        On Error GoTo L0
        If InStr(1, n, " ", vbTextCompare) > 0 Then
            Exit Function
        End If
        c = UCase(Mid(n, 1, 1))
        If Not IsAlphabeticCharacter(c) Then
            Exit Function
        End If
        For i = 2 To Len(n)
            c = UCase(Mid(n, i, 1))
            If IsAlphaNumericCharacter(c) Or c = "." Or c = "_" Then
            Else
                Exit Function
            End If
        Next
        xlIsValidColumnName = True
L0:

    End Function


    Public Sub xlFreezeColumnNames(Optional ByVal bFlag As Boolean = False)
        'freeze panes so that the first 2 rows are always displayed

        Dim rng As String
        ' With the selection on row 2, column 1, setting FreezePanes freezes the rows above that
        ' cell; bFlag = False unfreezes. Sheet menus are refreshed afterwards through
        ' oResources.UpdateSheetMenus.
        rng = xlMakeCellRange(2, 1)
        ExcelApp.ActiveSheet.Range(rng).Select()
        ExcelApp.ActiveWindow.FreezePanes = bFlag

        oResources.UpdateSheetMenus()

    End Sub


    ''' <summary>
    ''' Turning DisplayAlerts off stops Delete from asking for confirmation. DisplayAlerts is set
    ''' back to True whatever it was before. Errors are ignored.
    ''' </summary>
    Public Sub xlDeleteSheet(ByVal Sheet As Worksheet)
        On Error Resume Next
        ExcelApp.DisplayAlerts = False
        Sheet.Delete()
        ExcelApp.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Converts a Date to its OLE Automation serial number through late-bound ToOADate. A value
    ''' without that method is returned unchanged. xlSortArray relies on this before writing dates
    ''' to a sheet.
    ''' </summary>
    Public Function xlFormatDate(ByVal dt As Object) As Object
        Try
            xlFormatDate = dt.ToOADate
        Catch ex As Exception
            xlFormatDate = dt
        End Try
    End Function

    ''' <summary>
    ''' Keeps only letters, digits, "." and "_" in their original case, so "Unit Price ($)" becomes
    ''' "UnitPrice".
    ''' </summary>
    Public Function xlNormalizeColumnName(ByVal n As String) As String
        Dim i As Integer
        Dim c As String
        Dim lenN As Integer
        Dim nn As String

        lenN = Len(n)
        nn = ""
        For i = 1 To lenN
            c = UCase(Mid(n, i, 1))
            If IsAlphaNumericCharacter(c) Or c = "." Or c = "_" Then
                nn = nn & Mid(n, i, 1)
            End If
        Next
        xlNormalizeColumnName = nn

    End Function

    Public Function xlGetSheet(Optional ByVal wkb As String = "", Optional ByVal wks As String = "") As Worksheet


        'open a sheet in a workbook

        On Error Resume Next
        ' use either gopen or xlGetSheet, not both, or the worksheet variable loses ownership

        'NOTE: if wkb = "" then wks = name in active workbook
        'if wkb <> "" and wks = "" then oSheet = active sheet in workbook
        'open a sheet in a workbook

        If wkb = "" Then
            ' Under On Error Resume Next, a failed lookup or a sheet that cannot be cast to
            ' Worksheet leaves the result as Nothing.
            If wks = "" Then
                xlGetSheet = CType(ExcelApp.ActiveWorkbook.ActiveSheet, Worksheet)
            Else
                xlGetSheet = CType(ExcelApp.ActiveWorkbook.Worksheets(wks), Worksheet)
            End If
        Else
            If wks = "" Then
                xlGetSheet = CType(ExcelApp.Workbooks(wkb).ActiveSheet, Worksheet)
            Else
                xlGetSheet = CType(ExcelApp.Workbooks(wkb).Worksheets(wks), Worksheet)
            End If
        End If

    End Function

    ''' <summary>
    ''' Deletes every row of the used range, read from A1, whose cells are all empty or whitespace.
    ''' Values are read once into v and rows are visited bottom-up, so a deletion never shifts a row
    ''' not yet checked and v(j, ...) still matches sheet row j. With bTrailingOnly the scan stops
    ''' at the first non-blank row from the bottom. Calculation and ScreenUpdating are restored at
    ''' the end.
    ''' </summary>
    Public Sub xlRemoveBlankRows(ByVal Sheet As Worksheet, Optional ByVal bTrailingOnly As Boolean = False, Optional ByVal bGui As Boolean = False)

        Dim j As Integer
        Dim i As Integer
        Dim n As Integer
        Dim nCols As Integer
        Dim cnt As Integer
        Dim e As Integer
        Dim v As Object
        Dim r As String
        Dim rng As Range
        Dim screenUpdatingState As Boolean

        n = Sheet.UsedRange.Rows.Count
        nCols = Sheet.UsedRange.Columns.Count
        e = ExcelApp.Calculation
        ExcelApp.Calculation = XlCalculation.xlCalculationManual
        screenUpdatingState = ExcelApp.ScreenUpdating
        ExcelApp.ScreenUpdating = False

        r = xlMakeRange(1, 1, n, nCols)
        rng = Sheet.Range(r)
        v = rng.Value
        j = 0
        cnt = 0
        If bGui Then UpdateStatusPC(aaMsg(2637, "Removing Blank Rows..."), j, n)
        For j = n To 1 Step -1
            cnt = cnt + 1
            If bGui Then
                'only update the status bar once per N iterations
                If j Mod modRegistryUtils.xlaStatusFrequency(CInt(wksSchema.endRow)) = 0 Then
                    UpdateStatusPC(aaMsg(2637, "Removing Blank Rows..."), cnt, n)
                End If
                If bStatusCancel() Then Exit For
            End If

            For i = 1 To nCols
                If v(j, i) Is Nothing Then
                Else
                    If Trim(v(j, i)) <> "" Then
                        Exit For
                    End If
                End If
            Next
            ' The inner For ends with i = nCols + 1 only when no cell had content, which marks the
            ' row as blank.
            If i > nCols Then
                r = xlMakeRange(j, 1, j, nCols)
                Sheet.Range(r).EntireRow.Clear()
                Sheet.Range(r).EntireRow.Delete(XlDeleteShiftDirection.xlShiftUp)
            Else
                If bTrailingOnly Then
                    Exit For
                End If
            End If
        Next
        Sheet.UsedRange.Select()
        ExcelApp.ScreenUpdating = screenUpdatingState
        ExcelApp.Calculation = e
        If bGui Then StatusDone()

    End Sub

    ''' <summary>
    ''' Nothing counts as empty. Otherwise a sheet is empty only when its used range is a single
    ''' cell with no value, which is how a fresh sheet reports.
    ''' </summary>
    Public Function xlDestSheetIsEmpty(ByVal xSheet As Worksheet) As Boolean

        If xSheet Is Nothing Then
            xlDestSheetIsEmpty = True
        Else
            If xSheet.UsedRange.Rows.Count = 1 And xSheet.UsedRange.Columns.Count = 1 Then
                xlDestSheetIsEmpty = (xSheet.Range(xlMakeCellRange(xSheet.UsedRange.Row, xSheet.UsedRange.Column)).Value Is Nothing)
            Else
                xlDestSheetIsEmpty = False
            End If
        End If

    End Function

    Public Function xlInsertRows(ByVal Sheet As Worksheet, ByVal nRows As Integer, ByVal startRow As Integer) As Boolean


        'inserts nRows newly created blank rows starting at row startRow
        'returns true if no error occurred

        Dim r As String

        On Error Resume Next
        ' Resize turns the startRow row into one block of nRows rows, so a single Insert shifts
        ' everything down. startRow 5 with nRows 3 inserts blank rows 5 to 7.
        Sheet.Rows(startRow).Resize(nRows).Insert()
        xlInsertRows = (Err.Number = 0)

    End Function

    ''' <summary>
    ''' Adds a sheet to the active workbook, which Excel then makes the active sheet. Returns
    ''' Nothing on error.
    ''' </summary>
    Public Function xlCreateTempSheet() As Worksheet

        ' create a new temp worksheet and return a pointer to it

        On Error Resume Next
        xlCreateTempSheet = CType(ExcelApp.ActiveWorkbook.Worksheets.Add, Worksheet)
        If Err.Number <> 0 Then xlCreateTempSheet = Nothing

    End Function

    ''' <summary>
    ''' Returns the new sheet's name, or "" on failure. A taken name gets "(1)", "(2)" and so on,
    ''' appended to the original name, which is shortened so the result fits MaxNameLen. The sheet
    ''' goes before the first sheet (bBefore with bFirst), before oInsertSheet (bBefore), or after
    ''' oInsertSheet. oInsertSheet defaults to the active sheet.
    ''' </summary>
    Public Function xlCreateNewSheet(ByVal NewSheetName As String, _
                                     Optional ByVal WorkbookName As String = "", _
                                     Optional ByVal bBefore As Boolean = False, _
                                     Optional ByVal bFirst As Boolean = False, _
                                     Optional ByVal MaxNameLen As Integer = 30, _
                                     Optional ByVal oInsertSheet As Worksheet = Nothing) As String


        Dim i As Integer
        Dim j As Integer
        Dim nm As String
        Dim nm1 As String
        Dim addlLength As Integer
        Dim newLength As Integer
        Dim nbase As String
        Dim nexcess As Integer

        xlCreateNewSheet = ""
        On Error Resume Next
        If oInsertSheet Is Nothing Then
            oInsertSheet = CType(ExcelApp.ActiveSheet, Worksheet)
        End If
        If oInsertSheet Is Nothing Then
            Exit Function
        End If

        If WorkbookName = "" Then
            WorkbookName = ExcelApp.ActiveWorkbook.Name
            If Err.Number <> 0 Then
                Exit Function
            End If
        End If

        ' After this step nm holds at most the first 30 characters of NewSheetName, and it is then
        ' trimmed.
        If Len(CStr(NewSheetName) > 30) Then
            nm = Mid(NewSheetName, 1, 30)
        Else
            nm = NewSheetName
        End If

        'remove leading and trailing spaces
        nm = AllTrim(nm)

        'if sheet name already exists, add (2) to end
        nm1 = nm
        i = 1
        ' Each pass builds from nm1, the name without a suffix, so suffixes replace each other
        ' rather than stack. With "Sales" and "Sales(1)" present, the loop tries "Sales(1)" and
        ' then "Sales(2)".
        Do While xlIsSheet(nm, WorkbookName) And i <= 254
            'if adding "(n)" to end will make string exceed 30 chars, then
            '   shorten nm by the length of the appendage

            nbase = nm1
            j = (Len(nbase))
            addlLength = Len("(" & CStr(i) & ")")
            newLength = j + addlLength

            ' Example: a 30-character base with i = 1 needs 3 more characters. The new length of
            ' 33 exceeds 30 by 3, so the base is cut to 27 characters before "(1)" is added.
            If newLength > MaxNameLen Then
                nexcess = newLength - MaxNameLen
                nbase = Mid(nbase, 1, j - nexcess)
            End If

            nm = nbase & "(" & CStr(i) & ")"
            i = i + 1
        Loop

        Debug.Assert(i <= xlaMaxSheets)

        If i > xlaMaxSheets Then
            Exit Function
        End If

        On Error GoTo L0

        If bBefore Then
            If bFirst Then
                ExcelApp.Workbooks(WorkbookName).Worksheets.Add(Before:=ExcelApp.Worksheets(1))
            Else
                ExcelApp.Workbooks(WorkbookName).Worksheets.Add(Before:=oInsertSheet)
            End If
        Else    'insert after
            ExcelApp.Workbooks(WorkbookName).Worksheets.Add(After:=oInsertSheet)
        End If

        ' Worksheets.Add activates the sheet it creates, so renaming ActiveSheet names the new
        ' sheet.
        ExcelApp.ActiveSheet.name = nm
        xlCreateNewSheet = nm
        Exit Function

L0:
        jwMsgBox(aaMsg(3154, "Unable to create new sheet. Workbook may be full or protected."), True)
        Exit Function

    End Function

    ''' <summary>
    ''' A "Book!Sheet" name is checked by direct lookup, where any error means the sheet is missing.
    ''' Otherwise the name is compared case-insensitively with every worksheet in WorkbookName,
    ''' which defaults to the active workbook. A leading "!" at position 1 falls through to the
    ''' plain comparison.
    ''' </summary>
    Public Function xlIsSheet(ByVal SheetName As String, Optional ByVal WorkbookName As String = "") As Boolean

        Dim Count As Integer
        Dim i As Integer
        Dim n As String
        Dim x As Integer
        Dim wks As String
        Dim oSheet As Worksheet
        Dim nm As String
        Dim wkb As String

        xlIsSheet = False
        On Error GoTo L0
        i = InStr(1, SheetName, "!")
        If i > 1 Then
            nm = Mid(SheetName, i + 1)
            wkb = Mid(SheetName, 1, i - 1)
            oSheet = ExcelApp.Workbooks(wkb).Worksheets(nm)
            Return True
        End If
        If WorkbookName = "" Then WorkbookName = ExcelApp.ActiveWorkbook.Name
        Count = ExcelApp.Workbooks(WorkbookName).Worksheets.Count
        For i = 1 To Count
            If LCase(SheetName) = LCase(ExcelApp.Workbooks(WorkbookName).Worksheets(i).name) Then
                Return True
            End If
        Next
L0:

    End Function

    ''' <summary>
    ''' Reports whether the workbook's window layout or structure is protected. With errors ignored,
    ''' an unknown workbook gives False.
    ''' </summary>
    Public Function xlIsBookProtected(ByVal wkb As String) As Boolean

        On Error Resume Next
        Dim r As String

        xlIsBookProtected = False
        'sheet not openable if workbook, windows or sheet is protected
        If ExcelApp.Workbooks(wkb).ProtectWindows Or ExcelApp.Workbooks(wkb).ProtectStructure Then
            xlIsBookProtected = True
        End If

    End Function

    ''' <summary>
    ''' The checks run in order: matching names first, then workbook window or structure protection,
    ''' then the sheet's own content protection.
    ''' </summary>
    Public Function xlIsSheetProtected(ByVal wkb As String, ByVal wks As String) As Boolean

        xlIsSheetProtected = False

        'sheet not openable if workbook or the sheet is protected
        If LCase(wkb) = LCase(wks) Then
            'This is the Index master sheet. Ignore.
        ElseIf ExcelApp.Workbooks(wkb).ProtectWindows Or ExcelApp.Workbooks(wkb).ProtectStructure Then
            xlIsSheetProtected = True
        ElseIf ExcelApp.Workbooks(wkb).Worksheets(wks).ProtectContents Then
            xlIsSheetProtected = True

        End If

    End Function

    ''' <summary>
    ''' Hidden covers both the normal hidden state, which equals False, and very hidden. As in
    ''' xlIsSheetProtected, wkb equal to wks counts as not hidden.
    ''' </summary>
    Public Function xlIsSheetHidden(ByVal wkb As String, ByVal wks As String) As Boolean


        xlIsSheetHidden = False

        If LCase(wkb) = LCase(wks) Then
        ElseIf ExcelApp.Workbooks(wkb).Worksheets(wks).Visible = False Or ExcelApp.Workbooks(wkb).Worksheets(wks).Visible = XlSheetVisibility.xlSheetVeryHidden Then
            xlIsSheetHidden = True
        End If

    End Function

    Public Function xlAnySheetsOpenOld() As Boolean
        ' True when the active workbook has an active sheet. If the lookup raises, for example
        ' with no workbook open, the function jumps to L0 and keeps False.
        On Error GoTo L0
        xlAnySheetsOpenOld = False
        If ExcelApp.ActiveWorkbook.ActiveSheet Is Nothing Then Exit Function
        xlAnySheetsOpenOld = True
L0:
    End Function

    ''' <summary>
    ''' True when ExcelApp.ActiveSheet returns an object. If reading it throws, details go to
    ''' DebugPrint and the function returns its default, False.
    ''' </summary>
    Public Function xlIsASheetOpen() As Boolean
        Try
            xlIsASheetOpen = ExcelApp.ActiveSheet Is Nothing = False
        Catch ex As Exception
            DebugPrint("xlIsASheetOpen Exception: " & ex.Message)
            DebugPrint("xlIsASheetOpen StackTrace: " & ex.StackTrace)
            If ExcelApp.ActiveSheet Is Nothing Then
                DebugPrint("xlIsASheetOpen ActiveSheet Is Nothing")
            End If

        End Try
    End Function

    Public Function xlIsWorkbookOpen(ByVal wkb As String, ByVal path As String) As Boolean

        'returns true if workbook is open and in the same path as requested (path includes trailing "\")

        Dim oWkb As Workbook

        'close any other sheet with the same name in a different path
        '   makes things sensible from the user point of view and
        '   solves many problems with readFile

        xlIsWorkbookOpen = False
        ' The open workbook's Path is compared with Chomp(path). A workbook of that name open from
        ' another folder is closed, and False is returned.
        On Error Resume Next
        oWkb = ExcelApp.Workbooks(wkb)
        If Err.Number <> 0 Then
            Exit Function
        End If
        If oWkb.Path <> Chomp(path) Then
            oWkb.Close()
            Exit Function
        End If
        xlIsWorkbookOpen = True

    End Function

    Public Sub xlActivateSelectedSheet(Optional ByVal wkb As String = "", Optional ByVal wks As String = "")

        On Error Resume Next
        'just get a pointer to the sheet
        If wkb = "" Or wks = "" Then
            ' With either argument empty, the sheet last chosen through xlSelectWorksheet is
            ' activated.
            xlGetSheet(xlSelectedBook, xlSelectedSheet).Activate()
        Else
            xlGetSheet(wks, wkb).Activate()
        End If

    End Sub

    ''' <summary>
    ''' Returns "Book!Sheet" for the active sheet, in the same form as xlActiveSheetName, or "" on
    ''' error.
    ''' </summary>
    Public Function xlActiveSheet() As String

        Dim sht As String  ' fully qualified Workbook!Worksheet name
        Dim wks As String
        Dim wkb As String

        On Error GoTo L0
        wks = ExcelApp.ActiveSheet.name
        wkb = ExcelApp.ActiveSheet.parent.name
        On Error GoTo 0

        Return wkb & "!" & wks

L0:
        Return ""

    End Function
    Public Sub xlGoto(ByVal r As Integer, _
                    ByVal c As Integer, _
                    Optional ByVal bSetFocus As Boolean = False,
                    Optional ByVal bCenter As Boolean = False)

        Dim col As Integer
        Dim row As Integer
        Dim cel As Range

        ' 0 means the current selection's row or column, and -1 the used range's last one.
        If r = 0 Then
            row = CInt(ExcelApp.Selection.Row)
        ElseIf r = -1 Then
            ' For a used range of B3:D10: 8 rows + first row 3 - 1 = row 10.
            row = CInt(ExcelApp.ActiveSheet.UsedRange.Rows.Count + ExcelApp.ActiveSheet.UsedRange.Row - 1)
        Else
            row = r
        End If

        If c = 0 Then
            col = CInt(ExcelApp.Selection.Column)
        ElseIf c = -1 Then
            col = CInt(ExcelApp.ActiveSheet.UsedRange.Columns.Count + ExcelApp.ActiveSheet.UsedRange.Column - 1)
        Else
            col = c
        End If

        On Error GoTo L0
        ExcelApp.Goto(xlRC(row, col), True) ' causes ppcap error if wksp locked or not there
        If bCenter Then
            cel = ExcelApp.ActiveCell
            ' Goto first brings the target to the top-left. Going to the cell five rows above it
            ' and reselecting the target leaves the target about five rows below the top of the
            ' window. Near row 1 the negative offset raises an error that jumps to L0 and skips
            ' xlSetFocus.
            ExcelApp.Goto(ExcelApp.ActiveWindow.VisibleRange.Cells(1, 1).Offset(-5, 0), True)
            cel.Select()
        End If
        If bSetFocus Then xlSetFocus()
L0:
    End Sub

    ''' <summary>
    ''' Rewrites criteria text into Excel formula text. And/or chains become nested and()/or()
    ''' calls, and bare column names become the column letter plus row 2. Names in square brackets
    ''' or inside quotes stay as written, and a leading "=" is dropped. Each replaced name is added
    ''' to RequiredFields from index 1 upward, and nRequiredFields counts them. RequiredFields is
    ''' not resized here.
    ''' </summary>
    Public Function xlTranslateCriteria(ByVal txt As String, ByVal Schema As clsWorksheetSchema, ByRef nRequiredFields As Integer, ByRef RequiredFields As Object, Optional ByVal bUseTableNomenclature As Boolean = False) As String

        Dim i As Integer
        Dim cnt As Integer
        Dim fld As String
        Dim p As Integer

        Dim v(0 To Schema.nDataCols) As Object
        Dim s() As Object
        Dim sv() As Object
        Dim s1 As String
        Dim S2 As String
        Dim n As String

        'clean up text to become excel calculatable
        xlTranslateCriteria = xlPreProcessAndOrs(txt)

        'convert col names to col numbers
        'Row() must not get rewritten as [row]()
        xlTranslateCriteria = Replace(xlTranslateCriteria, "Row()", "__ROW__")

        nRequiredFields = 0

        'treat the txt as though it has column references
        'if a column reference is found in the text and it is NOT
        '   enclosed in square brackets, convert it to Col!2

        For i = 1 To Schema.nDataCols
            ' Each entry is the zero-padded name length, "=", and the column number. Column 3
            ' named "Amount" gives "006=3", so sorting the strings orders columns by name length.
            v(i) = Format(Len(Schema.ColumnName(i)), "00#") & "=" & i
        Next

        'sort in descending sequence
        'cannot user jwbubble sort because it jjeses up the index
        'which is used later
        BubbleSortString(v, Schema.nDataCols)

        'unpack the name-value pair
        '   sortedVal = original col no
        '   sortedName = col name

        ReDim s(0 To Schema.nDataCols)
        ReDim sv(0 To Schema.nDataCols)
        cnt = 1

        ' cnt walks the sorted entries forward while i walks backward, so s(1) receives the last
        ' sorted entry and s(nDataCols) the first. s holds column numbers and sv their names.
        For i = (Schema.nDataCols) To 1 Step -1
            s1 = ""
            S2 = ""
            SplitNVP(v(cnt), "=", s1, S2)
            s(i) = jwVal(S2)
            sv(i) = Schema.ColumnName(CInt(s(i)))
            cnt = cnt + 1

        Next


        If Not bUseTableNomenclature Then

            For i = 1 To Schema.nDataCols
                'convert schema column references to rc coords
                fld = Schema.ColumnName(CInt(s(i)))
                p = InStr(1, xlTranslateCriteria, fld, vbTextCompare)
                If p > 0 Then
                    If xlCheckVariableForReplacement(xlTranslateCriteria, p, fld) Then
                        ' for excel compatibility need to convert the first reference to row 2
                        ' because row 1 is the header row. 
                        ' not necessary, but makes result sensible to user (dim references)
                        xlTranslateCriteria = Replace(xlTranslateCriteria, "[" & fld & "]", "[___]")
                        n = xlColumnLetter(CInt(s(i))) & "2"
                        xlTranslateCriteria = Replace(xlTranslateCriteria, fld, n)
                        nRequiredFields = nRequiredFields + 1
                        RequiredFields(nRequiredFields) = Schema.ColumnName(CInt(s(i)))
                        xlTranslateCriteria = Replace(xlTranslateCriteria, "[___]", "[" & fld & "]")
                    End If
                End If
            Next

        End If

        ' Puts back the Row() calls that were masked before column substitution.
        xlTranslateCriteria = Replace(xlTranslateCriteria, "__ROW__", "Row()")

        'remove multiple spaces
        For i = 1 To 4
            xlTranslateCriteria = Replace(xlTranslateCriteria, " (", "(")
            xlTranslateCriteria = Replace(xlTranslateCriteria, " )", ")")
            xlTranslateCriteria = Replace(xlTranslateCriteria, " ,", ",")
            xlTranslateCriteria = Replace(xlTranslateCriteria, ", ", ",")
        Next

        If Left(xlTranslateCriteria, 1) = "=" Then
            xlTranslateCriteria = Mid(xlTranslateCriteria, 2)
        End If

    End Function

    ''' <summary>
    ''' Flips the result at each qChar from position 1 through pos inclusive, so an odd number of
    ''' quotes means pos is inside a quoted string. In Name = "Amount", the A at position 9 follows
    ''' one quote and gives True.
    ''' </summary>
    Public Function IsPosWithinQuotes(ByVal pos As Integer, ByVal txt As String, Optional ByVal qChar As String = """") As Boolean

        Dim n As Integer
        Dim p As Integer
        Dim c As String

        n = Len(txt)
        'determine if the previous character was a "
        '   if so, then this function was found in quotes and should
        '   not be executed.
        IsPosWithinQuotes = False
        For p = 1 To pos
            c = Mid(txt, p, 1)
            If c = qChar Then IsPosWithinQuotes = Not IsPosWithinQuotes
        Next

    End Function

    '--------------------------------------------------------------------------------------


    Private Function xlCheckVariableForReplacement(ByVal myTxt As String, ByVal p As Integer, ByVal fld As String) As Boolean

        Dim k As String

        ' A match at p is accepted only when it lies outside double quotes and the characters just
        ' before and just after it are not lowercase letters, digits or "_". With field "Amount",
        ' the text "Amount2" is rejected because of the following "2".
        xlCheckVariableForReplacement = False
        'is the field within a quote?
        If IsPosWithinQuotes(p, myTxt) Then Exit Function
        'check if the previous character is a-z, or _
        '   indicating that the found item is actually part of a larger field name
        If p > 1 Then
            k = Mid(myTxt, p - 1, 1)
            If k >= "a" And k <= "z" Then Exit Function
            If k >= "0" And k <= "9" Then Exit Function
            If k = "_" Then Exit Function
        End If
        p = p + Len(fld)
        'check if the postion after the found item is a-z, 0-9
        '   indicating that the found item is actually part of a larger field name
        If p <= Len(myTxt) Then
            k = Mid(myTxt, p, 1)
            If k >= "a" And k <= "z" Then Exit Function
            If k >= "0" And k <= "9" Then Exit Function
            If k = "_" Then Exit Function
        End If
        Return True

    End Function

    ''' <summary>
    ''' Only the first "(" group gets special handling. Its contents are processed recursively and
    ''' spliced back without the parentheses when the result starts with OR( or AND(. The remaining
    ''' text is split on and/or and folded left to right without precedence, keeping each operator
    ''' word as typed: "A=1 and B=2 or C=3" becomes "or(and(A=1,B=2),C=3)".
    ''' </summary>
    Public Function xlPreProcessAndOrs(ByVal Text As String) As String

        'PreProcessAndOrs(Text) parses a string containing more than one comparative
        'expression separated by ands and ors.

        Dim pStart As Integer
        Dim pEnd As Integer
        Dim SubText As String
        Dim nNodes As Integer
        Dim DescNode As Integer
        Dim Count As Integer
        Dim i As Integer
        Dim Opers As Object
        Dim Operands As Object

        'remove enclosing parens from text
        '    A = B and (C and E or Y) or R = 4
        '            ->
        '    A = B and C and E or Y or R = 4

        pStart = InStr(1, Text, "(", vbTextCompare)
        ' Example: "A = B and (C and E) or R" first becomes "A = B and and(C,E) or R" and then
        ' "or(and(A = B,and(C,E)),R)".
        If pStart > 0 Then
            pEnd = xlGetMatchingParen(Text, pStart)
            If pEnd > pStart Then
                SubText = Mid(Text, pStart + 1, pEnd - pStart - 1)
                SubText = xlPreProcessAndOrs(SubText)
                If pStart >= 1 Then
                    If InStr(1, SubText, "OR(", vbTextCompare) = 1 Or InStr(1, SubText, "AND(", vbTextCompare) = 1 Then
                        Text = Mid(Text, 1, pStart - 1) & SubText & Mid(Text, pEnd + 1)
                    End If
                Else
                    Text = SubText & Mid(Text, pEnd + 1)
                End If
            End If
        End If

        'extract operands and operators

        Opers = Nothing
        Operands = Nothing

        xlParseExprAndOr(Text, Opers, Operands)

        nNodes = UBound(Operands)
        ' Opers stays Nothing when xlParseExprAndOr finds no operator, and the single operand is
        ' returned as it is.
        If Opers Is Nothing Then
            Count = 0
            xlPreProcessAndOrs = Operands(1)
        Else
            'nest the and comparisons
            Count = UBound(Opers)
            xlPreProcessAndOrs = ""
            For i = 1 To Count
                If i = 1 Then
                    xlPreProcessAndOrs = Trim(Opers(i)) & "(" _
                                       & Operands(i) & "," _
                                       & Operands(i + 1) & ")"
                Else
                    xlPreProcessAndOrs = Trim(Opers(i)) & "(" _
                                       & xlPreProcessAndOrs & "," _
                                       & Operands(i + 1) & ")"
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Scans from after the "(" at p, counting nested parentheses, and returns the position of the
    ''' ")" that closes it, or 0 when the text is unbalanced. For "f(a(b)c)" with p = 2 it returns
    ''' 8.
    ''' </summary>
    Private Function xlGetMatchingParen(ByVal Text As String, ByVal p As Integer) As Integer

        Dim i As Integer
        Dim n As Integer
        Dim Count As Integer
        Dim c As String

        n = Len(Text)
        Count = 0
        For i = p + 1 To n
            c = Mid(Text, i, 1)
            If c = "(" Then
                Count = Count + 1
            ElseIf c = ")" Then
                If Count > 0 Then
                    Count = Count - 1
                Else
                    xlGetMatchingParen = i
                    Exit Function
                End If
            End If
        Next
        xlGetMatchingParen = 0

    End Function

    ''' <summary>
    ''' Counts occurrences of " and " and " or " (space-delimited, any case) to size Operands with
    ''' Count + 1 slots and Opers with Count. It then repeatedly cuts the expression at the nearest
    ''' operator. Both arrays are used from index 1.
    ''' </summary>
    Private Sub xlParseExprAndOr(ByVal expression As String, ByRef Opers As Object, ByRef Operands As Object)

        'xlParseExpr parses a string containing multiple comparative
        'expressions connected by "and" and "or"

        Dim WorkingExpr As String
        Dim p As Integer
        Dim Length As Integer
        Dim Count As Integer
        Dim i As Integer
        Dim v() As String

        WorkingExpr = expression

        p = InStr(1, WorkingExpr, " and ", vbTextCompare)
        Count = 0
        Do While p > 0
            ' Stepping one past the match lets the next InStr find the following occurrence.
            p = p + 1
            Count = Count + 1
            p = InStr(p, WorkingExpr, " and ", vbTextCompare)
        Loop
        p = InStr(1, WorkingExpr, " or ", vbTextCompare)
        Do While p > 0
            p = p + 1
            Count = Count + 1
            p = InStr(p, WorkingExpr, " or ", vbTextCompare)
        Loop

        ReDim Operands(Count + 1)

        If Count = 0 Then
            'No Operators found, (1 operand only)
            Operands(1) = WorkingExpr
            Exit Sub
        Else
            ReDim Opers(Count)
            'Else Packages with more than 1 Operator
            Count = 0
            p = 0
            ReDim v(0 To 2)

            v(0) = ""
            v(1) = " Or "
            v(2) = " And "

            ' With n = 2, only v(1) and v(2) are searched. Length receives 4 or 5, the length of
            ' the matched " Or " or " And ".
            p = xlInstrEx(1, WorkingExpr, v, 2, Length)
            Do While p > 0
                Count = Count + 1
                Operands(Count) = Mid(WorkingExpr, 1, p - 1)
                Opers(Count) = Mid(WorkingExpr, p, Length)
                WorkingExpr = Mid(WorkingExpr, p + Length)
                p = xlInstrEx(1, WorkingExpr, v, 2, Length)
            Loop
            Count = Count + 1
            Operands(Count) = WorkingExpr

            Exit Sub

        End If

    End Sub


    ''' <summary>
    ''' Returns the smallest position at which any of find(1) to find(n) occurs and sets outLength
    ''' to that match's length. When nothing is found it returns 0 and leaves outLength unchanged. x
    ''' is bounded 0 To 3, so n can be at most 3. bignum is a sentinel larger than any real
    ''' position.
    ''' </summary>
    Private Function xlInstrEx(ByVal Start As Integer, ByVal Expr As String, ByVal find As Object, ByVal n As Integer, ByRef outLength As Integer) As Integer

        'xlInstrEx returns the position of a variable length string within another string.

        Dim i As Integer
        Dim x(0 To 3) As Object
        Const bignum As Integer = 1234567

        xlInstrEx = bignum
        For i = 1 To n
            x(i) = InStr(Start, Expr, find(i), vbTextCompare)
            If x(i) > 0 Then
                If x(i) < xlInstrEx Then
                    xlInstrEx = x(i)
                    outLength = Len(find(i))
                End If
            End If
        Next
        If xlInstrEx = 1234567 Then xlInstrEx = 0

    End Function

    ''' <summary>
    ''' Inserts nCols columns by inserting at Col nCols times, each insert pushing the earlier ones
    ''' right. The block from row 1 to nRows and column Col to Col + nCols - 1 then receives
    ''' OutCells, is autofitted and gets fmt as its NumberFormatLocal. When the used width plus
    ''' nCols would reach xlaMaxCols, it returns False with no changes: 250 used columns plus 6 is
    ''' refused under a 256 limit.
    ''' </summary>
    Public Function xlInsertColumn(ByVal Sheet As Worksheet, _
                              ByVal Col As Integer, _
                              ByVal nCols As Integer, _
                              ByVal nRows As Long, _
                              Optional ByVal OutCells As Object = Nothing, _
                              Optional ByVal fmt As String = "") As Boolean

        'inserts nCols newly created blank columns starting at column Col 
        'if OutCells is passed, the contents of OutCells are inserted into the new column cells 

        Dim c As String
        Dim j As Integer

        On Error Resume Next

        If fmt = "" Then fmt = xlGeneralNumberFormat

        xlInsertColumn = False

        If Sheet.UsedRange.Columns.Count + nCols >= xlaMaxCols() Then
            Exit Function
        End If

        For j = 1 To nCols
            c = xlMakeColumnRange(Col, 1, 1)
            Sheet.Range(c).EntireColumn.Insert(, )
            Sheet.Range(c).Font.Bold = True
        Next
        c = xlMakeRange(1, Col, nRows, Col + nCols - 1)
        If OutCells IsNot Nothing Then
            Sheet.Range(c).Value = OutCells
        End If
        Sheet.Range(c).Columns.AutoFit()
        Sheet.Range(c).Columns.NumberFormatLocal = fmt


        xlInsertColumn = True

    End Function

    Public Function xlIsEmbedded(ByVal sh As Object) As Boolean

        'returns true if this sheet is embedded in Internet Explorer or a Web Browser

        Dim wkb As Workbook

        ' A container named "Microsoft Web Browser Control" leaves False. Any other container
        ' gives the workbook's IsInplace value. If the parent workbook cannot be read, the result
        ' stays False.
        xlIsEmbedded = False

        On Error Resume Next
        wkb = sh.parent
        If Err.Number = 0 Then
            DebugPrint("Container: " & wkb.Container.name)
            If wkb.Container.name = "Microsoft Web Browser Control" Then

            Else
                xlIsEmbedded = wkb.IsInplace
            End If
        End If

        wkb = Nothing
        DebugPrint("isEmbedded: " & CStr(xlIsEmbedded))

    End Function

    Public Function xlIsPivotTable(ByVal sh As Object, ByVal Target As Range) As Boolean

        'returns true if this sheet is a pivot table

        ' this is tricky. 
        ' the cell indicates that there is more than one pivot table on the page (Whoopie!)
        ' for now the logic is: if there are any pivot tables on this sheet then disable.

        Dim oSheet As Worksheet
        Dim PivotCount As Integer

        ' True when the sheet has at least one pivot table anywhere. If sh cannot be cast, the
        ' error leaves False.
        On Error Resume Next

        oSheet = CType(sh, Worksheet)

        PivotCount = CInt(oSheet.PivotTables().Count)
        xlIsPivotTable = PivotCount > 0

    End Function


    ''' <summary>
    ''' Reads the comment in column A of the clicked row. Returns True when it contains both THISAPP
    ''' followed by a space and the localized "From " marker, which is how the QuickView title
    ''' written by xlStratifyExtract begins.
    ''' </summary>
    Public Function xlIsADAuditTrailComment(ByVal sh As Object, ByVal Target As Range) As Boolean
        Dim cmt As String
        xlIsADAuditTrailComment = False
        cmt = xlComment(CType(sh, Worksheet), xlMakeCellRange(Target.Row, 1))
        If InStr(1, cmt, THISAPP & " ", vbTextCompare) <> 0 And InStr(1, cmt, aaMsg(1789, "From "), vbTextCompare) <> 0 Then
            xlIsADAuditTrailComment = True
        End If

    End Function

    ''' <summary>
    ''' Dispatches a double-click on a report cell using values that xlAddinComment extracts from
    ''' the cell comment: the THISAPP entry names the command and the "From" entry gives the source
    ''' "Book!Sheet". QuickView activates the source sheet. The row-based reports treat the clicked
    ''' cell as a source row number and go to it. Stratification rebuilds a band's filter and
    ''' extracts the matching rows. oResources.SetCurrentSheet runs after every branch.
    ''' </summary>
    Public Sub xlAddinDoubleClick(ByVal sh As Object, ByVal r As Integer, ByVal c As Integer, ByVal Comment As String)

        Dim Command As String
        Dim sWkb As String
        Dim sShe As String
        Dim melrilix As String


        Command = xlAddinComment(THISAPP, Comment)
        melrilix = xlAddinComment(aaMsg(2600, "From"), Comment)
        sWkb = ""
        sShe = ""
        SplitNVP(melrilix, "!", sWkb, sShe)
        ' A quoted book name such as 'My Book.xls'!Data loses its first and last characters,
        ' leaving My Book.xls.
        If Left(melrilix, 1) = "'" Then
            sWkb = Mid(sWkb, 2, Len(sWkb) - 2)
        End If
        Select Case Command
            Case "QuickView"
                On Error Resume Next
                ExcelApp.Workbooks(sWkb).Worksheets(sShe).Activate()
                On Error GoTo 0
            Case aaMsg(2289, "OriginalRow"), "Duplicates", "Random Sample", "Stratification", "Sort", "Monetary Unit Sample"
                Dim rValue As Object
                Dim rBand As Object
                Dim bandName As String
                Dim nBands As Integer
                Dim nGroupColumns As Integer
                Dim groupColumn() As Object
                Dim countColumn As String
                Dim aCriteria() As Object
                Dim nc As Integer
                Dim i As Integer
                Dim k As Integer
                Dim s1 As String
                Dim S2 As String

                If Command = "Duplicates" Or Command = "Random Sample" Or Command = "Sort" Or Command = "Monetary Unit Sample" Or Command = aaMsg(2289, "OriginalRow") Then
                    On Error Resume Next
                    rValue = sh.Range(xlMakeCellRange(r, c)).Value
                    ExcelApp.Workbooks(sWkb).Worksheets(sShe).Activate()
                    ' The clicked cell holds a source row number, and xlGoto with column 1 selects
                    ' that row's first cell in the source sheet.
                    xlGoto(CInt(rValue), 1)
                    On Error GoTo 0
                ElseIf Command = "Stratification" Then

                    bandName = xlAddinComment("Column", Comment)
                    nBands = CInt(jwVal(xlAddinComment("Bands", Comment)))
                    nGroupColumns = CInt(jwVal(xlAddinComment("GroupColumns", Comment)))
                    ReDim groupColumn(6)
                    For k = 1 To 3
                        groupColumn(k) = xlAddinComment("GroupColumn" & CStr(k), Comment)
                    Next
                    countColumn = xlAddinComment("CountColumn", Comment)
                    'find last totals row
                    i = r
                    Do While i > 2
                        rValue = sh.Range(xlMakeRange(i, 1, i, 8)).Value
                        'if cell is present and a number and value is 1, then this is the location of the last data row. exit
                        If rValue(1, countColumn - 3) = 1 Then
                            Exit Do
                        End If
                        i = i - 1
                    Loop
                    'rValue is the totals row containing the band values
                    ReDim aCriteria(6)
                    rValue = sh.Range(xlMakeRange(i - 1, 1, i - 1, 8)).Value
                    ' A group header row holds "name=value" cells. jwVarType types each value as a
                    ' Date, a Number, or a string wrapped in literal double quotes. When the
                    ' header's first cell has no "=", the group values come straight from the
                    ' clicked row's first columns.
                    If InStr(1, rValue(1, 1), "=", vbTextCompare) > 0 Then
                        For nc = 1 To nGroupColumns
                            s1 = ""
                            S2 = ""
                            Call SplitNVP(rValue(1, nc), "=", s1, S2)
                            Select Case jwVarType(S2)
                                Case "Date"
                                    aCriteria(nc) = CDate(S2)
                                Case "Number"
                                    aCriteria(nc) = CDbl(S2)
                                Case Else
                                    aCriteria(nc) = """" & S2 & """"
                            End Select
                        Next
                    Else
                        rValue = sh.Range(xlMakeRange(r, 1, r, 8)).Value
                        For nc = 1 To nGroupColumns
                            aCriteria(nc) = rValue(1, nc)
                        Next
                    End If
                    rValue = sh.Range(xlMakeRange(r, 1, r, 8)).Value
                    'is this a band row?
                    If rValue(1, countColumn) = 0 Then
                        Exit Sub
                    End If

                    Dim bandLowerLimit As Object
                    Dim bandUpperLimit As Object
                    Dim op As String

                    bandLowerLimit = Nothing
                    bandUpperLimit = Nothing
                    ' An empty lower-limit cell marks an overflow band. "<" uses row i's lower
                    ' limit as the bound for smaller values, and ">" uses the upper limit of the
                    ' last band row, i + nBands - 1, for larger ones. Otherwise the clicked row's
                    ' own lower and upper limits are used with "><".
                    If rValue(1, countColumn - 2) Is Nothing Then
                        'band criteria
                        'is the band just below the lower limit?
                        If InStr(1, rValue(1, countColumn - 3), "<", vbTextCompare) > 0 Then
                            rBand = sh.Range(xlMakeRange(i, 1, i, 8)).Value
                            bandLowerLimit = rBand(1, countColumn - 2)
                            op = "<"
                        ElseIf InStr(1, rValue(1, countColumn - 3), ">", vbTextCompare) > 0 Then
                            rBand = sh.Range(xlMakeRange(i + nBands - 1, 1, i + nBands - 1, 8)).Value
                            bandLowerLimit = rBand(1, countColumn - 1)
                            op = ">"
                        Else
                            Exit Sub
                        End If
                    Else
                        rBand = sh.Range(xlMakeRange(r, 1, r, 8)).Value
                        bandLowerLimit = rBand(1, countColumn - 2)
                        bandUpperLimit = rBand(1, countColumn - 1)
                        op = "><"
                    End If
                    ' Screen updating and calculation are suspended around the extract and
                    ' restored once it finishes.
                    xlScreenRefresh(False)
                    xlStratifyExtract(sWkb, sShe, bandName, bandLowerLimit, bandUpperLimit, op, nGroupColumns, groupColumn, aCriteria)
                    xlScreenRefresh(True)
                End If
            Case Else
        End Select
        oResources.SetCurrentSheet()
    End Sub

    ''' <summary>
    ''' Copies the header and every source row that matches all key values and the band test into a
    ''' QuickView sheet. The band test on Column works as follows: "&lt;" keeps values below v1,
    ''' "&gt;" keeps values above v1, "&gt;&lt;" keeps v1 &lt;= x &lt; v2, and any other op keeps
    ''' every key-matching row. With v1 = 100, v2 = 500 and "&gt;&lt;", the values 100 and 499.99
    ''' are kept and 500 is not. Date cells are written as formatted text.
    ''' </summary>
    Public Sub xlStratifyExtract(ByVal pBook As String, ByVal pSheet As String, ByVal Column As String, ByVal v1 As Object, ByVal v2 As Object, ByVal op As String, ByVal nKeys As Integer, ByVal Keys As Object(), ByVal kValues As Object())

        Dim destDataArray As Object
        Dim srcDataArray As Object
        Dim destRowCount As Integer
        Dim row As Integer
        Dim Col As Integer
        Dim includeRow As Boolean
        Dim key As Integer
        Dim columnColNo(xlaMaxCols()) As Object
        Dim columnSourceColNo As Object
        Dim rng As String
        Dim srcBook As Workbook
        Dim srcSheet As Worksheet
        Dim destSheet As Worksheet
        Dim Title As String
        Dim Wkb As Workbook
        Dim Sheet As Worksheet
        Dim UsedColumns As Integer
        Dim UsedRows As Integer

        'defined using predefined structures
        'comment has number of bands and bounds
        'source sheet may be from filter sheet ("" for local sheet)
        'column to extract bands from
        'key fields
        'goes through destination sheet checking if row passes criteria test by stratifying
        'moves rows to extract sheet

        Dim wksSchema As clsWorksheetSchema

        ' Captured before any sheet changes, so the QuickView title names the workbook and sheet
        ' that were active when the extract started.
        Wkb = ExcelApp.ActiveWorkbook
        Sheet = CType(ExcelApp.ActiveSheet, Worksheet)

        On Error Resume Next
        srcBook = ExcelApp.Workbooks(pBook)
        If Err.Number <> 0 Then
            jwMsgBox(aaMsg(2617, "The original workbook (") & pBook & aaMsg(2618, ") is not open"), True)
            Exit Sub
        End If

        srcSheet = CType(srcBook.Worksheets(pSheet), Worksheet)
        If Err.Number <> 0 Then
            jwMsgBox(aaMsg(2619, "Can't locate the original worksheet (") & pSheet & aaMsg(2620, ") in ") & pBook, True)
            Exit Sub
        End If
        On Error GoTo 0


        ' setup schema of original worksheet
        wksSchema = New clsWorksheetSchema
        If wksSchema.Init(pBook, pSheet, , True, True) = False Then
            jwMsgBox(aaMsg(2621, "The original worksheet (") & pSheet & aaMsg(2620, ") in ") & pBook & aaMsg(2622, " is not in a format that ") & THISAPP & aaMsg(2623, " can understand."), True)
            Exit Sub
        End If

        'find col group columns
        For key = 1 To nKeys
            ' Keys and kValues are read from index 1 upward.
            columnColNo(key) = wksSchema.ColumnNumber(Keys(key), True)
        Next

        columnSourceColNo = wksSchema.ColumnNumber(Column, True)

        'read the data
        UsedRows = srcSheet.UsedRange.Rows.Count
        UsedColumns = srcSheet.UsedRange.Columns.Count
        rng = xlMakeRange(1, 1, UsedRows, UsedColumns)      'read to the end

        srcDataArray = srcSheet.Range(rng).Value
        ' destDataArray is sized for every source row, but only the first destRowCount rows are
        ' written to the sheet.
        destDataArray = xlCreateRangeArray(UsedRows, UsedColumns)

        'copy the header
        destRowCount = 1


        For Col = 1 To UsedColumns
            destDataArray(destRowCount, Col) = srcDataArray(1, Col)
        Next

        For row = 2 To UsedRows
            includeRow = True
            If nKeys > 0 Then
                For key = 1 To nKeys
                    ' key stays at or below nKeys only when the loop leaves early on a mismatch. A
                    ' full match ends with key = nKeys + 1.
                    If srcDataArray(row, columnColNo(key)) <> kValues(key) Then
                        Exit For
                    End If
                Next
                If key <= nKeys Then
                    includeRow = False
                End If
            End If
            If includeRow Then
                Select Case op
                    Case "<"
                        If srcDataArray(row, columnSourceColNo) >= v1 Then
                            includeRow = False
                        End If
                    Case ">"
                        If srcDataArray(row, columnSourceColNo) <= v1 Then
                            includeRow = False
                        End If
                    Case "><"
                        If srcDataArray(row, columnSourceColNo) >= v1 And _
                        srcDataArray(row, columnSourceColNo) < v2 Then
                        Else
                            includeRow = False
                        End If
                    Case Else
                End Select
                If includeRow Then
                    destRowCount = destRowCount + 1
                    For Col = 1 To UsedColumns
                        If IsDate(srcDataArray(row, Col)) Then
                            destDataArray(destRowCount, Col) = Format(srcDataArray(row, Col))
                        Else
                            destDataArray(destRowCount, Col) = srcDataArray(row, Col)
                        End If
                    Next
                End If
            End If
        Next

        'using a destination workbook and worksheet, dump
        'all rows from the selection into the spreadsheet

        rng = xlMakeRange(1, 1, destRowCount, UsedColumns)

        On Error Resume Next
        ' An existing QuickView sheet in the source workbook is cleared and reused. Otherwise a
        ' new sheet is added to the active workbook and named QuickView.
        destSheet = CType(srcBook.Worksheets("QuickView"), Worksheet)
        If Err.Number <> 0 Or destSheet Is Nothing Then
            destSheet = xlCreateTempSheet()
            destSheet.Name = "QuickView"
        Else
            ExcelApp.DisplayAlerts = False
            destSheet.Cells.Delete()
            ExcelApp.DisplayAlerts = True
            destSheet.Activate()
        End If


        destSheet.Range(rng).Value = destDataArray
        ' The A1 comment begins with THISAPP and "From ", which is what xlIsADAuditTrailComment
        ' checks for.
        Title = THISAPP & " QuickView" & vbLf
        Title = Title & aaMsg(1789, "From ") & Wkb.Name & "!" & Sheet.Name & vbLf
        Title = Title & "//"
        xlAddComment(destSheet, "A1", Title)

        'format the sheet
        wksSchema.nCols = 0

        ' format the sheet
        wksSchema.FormatSheet(1, 1, True, , True, True, True, True)

    End Sub

    ''' <summary>
    ''' Shows the can't-undo confirmation only when bConfirmCantUndo is set and returns True only on
    ''' OK. With the setting off it returns True without asking.
    ''' </summary>
    Public Function ConfirmCantUndo() As Boolean

        Dim f As frmConfirmCantUndo

        ConfirmCantUndo = False
        If bConfirmCantUndo Then
            f = New frmConfirmCantUndo
            ConfirmCantUndo = (f.ShowDialog() = DialogResult.OK)
        Else
            ConfirmCantUndo = True
        End If

    End Function
    ''' <summary>
    ''' Returns False when double-click sorting is off in settings, True without asking when
    ''' confirmation is off, and otherwise the dialog's answer. Both settings default to checked.
    ''' </summary>
    Public Function xlSortClickConfirm(ByVal Col As Integer, ByVal jwVal As String) As Boolean

        xlSortClickConfirm = False

        If xlaGetSettingChecked("Settings", "DoubleClickSorts", True) Then
            If xlaGetSettingChecked("Settings", "DoubleClickSortsConfirm", True) Then
                If xlSortClickConfirmDialog(Col, jwVal) Then
                    xlSortClickConfirm = True
                End If
            Else
                xlSortClickConfirm = True
            End If
        End If

    End Function

    ''' <summary>
    ''' The answer is read from bSortClickConfirmDialog after ShowDialog returns. The field is reset
    ''' to False first, so unless it is set during the dialog the result is False. The label
    ''' combines the column letter with the clicked value in parentheses.
    ''' </summary>
    Public Function xlSortClickConfirmDialog(ByVal Col As Integer, ByVal jwVal As String) As Boolean

        Dim f As frmDoubleClickSortsConfirm
        Dim lbl As String

        bSortClickConfirmDialog = False

        lbl = xlColumnLetterEX(Col) & " (" & jwVal & ")"
        f = New frmDoubleClickSortsConfirm(lbl)
        f.ShowDialog()
        xlSortClickConfirmDialog = bSortClickConfirmDialog

    End Function

    ''' <summary>
    ''' Sorts the block under the clicked header cell by that column and toggles the direction:
    ''' values already in ascending order are sorted descending, anything else ascending. On a
    ''' DrillDown sheet the block runs from the header row to the row before the next audit-trail
    ''' comment; otherwise it spans as many rows as the used range has. All used columns are
    ''' included, and the header row stays in place.
    ''' </summary>
    Public Sub xlSortClick(ByVal sh As Object, ByVal Target As Range)

        Dim l As Integer
        Dim rowEndData As Integer
        Dim aValues As Object
        Dim iDataOrder As Integer
        Dim nColumns As Integer
        Dim rng As String
        Dim allCells As String
        Dim j As Integer

        l = xlSearchForNextADAuditTrailComment(sh, Target)
        If l = 0 Then
            l = CInt(sh.UsedRange.Rows.Count)
        End If
        nColumns = CInt(sh.UsedRange.Columns.Count)
        If l < 3 Then Exit Sub

        rowEndData = Target.Row + l - 1        'last row to sort

        'find the end of the group
        On Error Resume Next
        rng = xlMakeRange(Target.Row + 1, Target.Column, rowEndData, Target.Column)
        aValues = sh.Range(rng).Value
        ' aValues holds l - 1 data rows below the header, so l is reduced to index its last entry.
        ' Trailing empty cells are then skipped, and if only one value remains nothing is sorted.
        l = l - 1

        Do While aValues(l, 1) Is Nothing
            l = l - 1
            If l = 1 Then Exit Sub
        Loop

        For j = 1 To l - 1
            Select Case xlSortCompare(aValues(j, 1), aValues(j + 1, 1))
                Case 1
                    Exit For
                Case Else
            End Select
        Next
        ' The For loop leaves j = l only when no adjacent pair was descending. 2 and 1 are Excel's
        ' xlDescending and xlAscending, so values 1, 2, 2, 5 are sorted descending.
        If j = l Then
            iDataOrder = 2
        Else
            iDataOrder = 1
        End If

        allCells = xlMakeRange(Target.Row, 1, rowEndData, nColumns)
        sh.Range(allCells).Sort(Key1:=sh.Range(xlMakeCellRange(Target.Row, Target.Column)), Order1:=iDataOrder, Header:=XlYesNoGuess.xlYes, OrderCustom:=1, MatchCase:=False, Orientation:=Microsoft.Office.Interop.Excel.Constants.xlTopToBottom)

        ' Because On Error Resume Next is active, a failed Sort shows Excel's message and error
        ' number.
        If Err.Number <> 0 Then

            jwMsgBox(Err.Description & " (" & CStr(Err.Number) & ")" & vbLf & vbLf & aaMsg(3154, "This may be related to formulas getting confused by the new order or merged cells interfering with the sort"), True)

        End If

    End Sub

    ''' <summary>
    ''' Two strings are compared case-insensitively with StrComp. Other pairs use late-bound &gt;
    ''' and &lt;. The result is 1, -1 or 0.
    ''' </summary>
    Private Function xlSortCompare(ByVal v1 As Object, ByVal v2 As Object) As Integer
        On Error Resume Next
        Dim tn1 As String
        Dim tn2 As String

        tn1 = TypeName(v1)
        tn2 = TypeName(v2)

        If tn1 = "String" And tn2 = "String" Then
            xlSortCompare = StrComp(CStr(v1), CStr(v2), vbTextCompare)
        ElseIf v1 > v2 Then
            xlSortCompare = 1
        ElseIf v1 < v2 Then
            xlSortCompare = -1
        Else
            xlSortCompare = 0
        End If
        On Error GoTo 0
    End Function
    ''' <summary>
    ''' Sorts a 1-based cells array by writing it to a temporary sheet, running Excel's Sort,
    ''' reading the values back into cells and deleting the sheet. Keys(n) supplies the order for
    ''' key n and Keys.ColumnNo(n) its column. Up to three keys are passed to Sort; with 4 to 6 keys
    ''' only the first three are used, and with none the values just make the round trip.
    ''' </summary>
    Public Sub xlSortArray(ByRef cells As Object, ByVal nRows As Integer, ByVal nCols As Integer, ByVal Keys As clsSortColumns)
        ' sort an array as if it were a range

        Dim row As Integer
        Dim Col As Integer
        Dim Sheet As Worksheet
        Dim sht As clsWorksheet
        Dim rng As String
        Dim v As Object
        Dim cols(6) As Object

        Sheet = xlCreateTempSheet()
        sht = New clsWorksheet
        sht.Attach(Sheet)

        rng = xlMakeRange(1, 1, nRows, nCols)

        'write cells to temporary array so that the dates look like dates
        For row = 1 To nRows
            For Col = 1 To nCols
                v = cells(row, Col)
                If Not v Is Nothing Then
                    If TypeName(v) = "Date" Then
                        ' Dates in cells are replaced by their serial numbers before writing, so
                        ' the caller's array is changed even before the sorted values are copied
                        ' back.
                        cells(row, Col) = xlFormatDate(v)
                    End If
                End If
            Next
        Next

        sht.Range(rng).Value = cells


        'write out cells to allow sort to obey group, detail, key sequence

        For Col = 1 To Keys.nKeys
            ' Each key cell is in row 1 of its key column.
            cols(Col) = xlColumnLetter(Keys.ColumnNo(Col)) & "1"
        Next


        ' sort it
        'NOTE: Sometimes Sort fails with a phantom error E_FAIL (80004,eb), unclear why. Retry in that case.
        If Keys.nKeys > 0 Then 'if no keys, nothing to sort on

            Select Case Keys.nKeys
                Case 1
                    sht.Range(rng).Sort(key1:=sht.Range(cols(1)), Order1:=Keys(1))
                Case 2
                    sht.Range(rng).Sort(key1:=sht.Range(cols(1)), Order1:=Keys(1), key2:=sht.Range(cols(2)), Order2:=Keys(2))
                Case 3, 4, 5, 6
                    sht.Range(rng).Sort(key1:=sht.Range(cols(1)), Order1:=Keys(1), key2:=sht.Range(cols(2)), Order2:=Keys(2), key3:=sht.Range(cols(3)), Order3:=Keys(3))
                Case Else

            End Select

        End If


        cells = sht.Range(rng).Value
        xlDeleteSheet(Sheet)

    End Sub

    ''' <summary>
    ''' Works only on a sheet whose name equals the localized "DrillDown" caption. It finds the next
    ''' comment containing "welleria" after the active cell and returns how many rows below Target
    ''' that comment lies. It returns 0 when the sheet differs, no comment is found, or Find wraps
    ''' to a row at or above Target. Target on row 10 with a comment on row 25 gives 15.
    ''' </summary>
    Public Function xlSearchForNextADAuditTrailComment(ByVal sh As Object, ByVal Target As Range) As Integer

        Dim n As Integer
        Dim cel As Range

        n = 0
        If Not sh.name = aaMsg(2966, "DrillDown") Then Exit Function
        cel = sh.cells.find(What:="welleria", after:=ExcelApp.ActiveCell, LookIn:=XlFindLookIn.xlComments, LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False)
        If cel Is Nothing Then Exit Function
        If cel.Row > Target.Row Then
            n = cel.Row - Target.Row
        End If
        Return n

    End Function

    ''' <summary>
    ''' Keeps characters with code 32 or above, except the listed punctuation; spaces survive. "Q1:
    ''' Sales/Cost.xls" becomes "Q1 SalesCostxls".
    ''' </summary>
    Public Function xlNormalizeName(ByVal nm As String) As String
        ' strip out illegal filename characters
        Dim t As Integer
        Dim i As Integer
        Dim c As String
        Dim ct As Integer

        xlNormalizeName = ""

        t = Len(nm)

        For i = 1 To t
            c = Mid(nm, i, 1)
            ct = AscW(c)
            If ct >= 32 Then
                Select Case c
                    Case "~", "`", "!", "@", "#", "$", "%", "^", "&", "*", "(", ")", "+", "=", "\", "|", "{", "}", "[", "]", "'", """", ":", ";", ".", ",", "?", "/", "<", ">"
                    Case Else
                        xlNormalizeName = xlNormalizeName & c
                End Select

            End If
        Next
    End Function


End Module
