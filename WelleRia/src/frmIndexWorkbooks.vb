' Indexes every Excel workbook under a chosen folder into a new sheet of an index workbook. Each
' sheet gets one row with its audit values and document properties, and optional totals rows and
' an optional sheet listing VBA references, components and procedure lines are added.
' cmdDone_Click drives the run: it saves the dialog settings, walks the folder tree once with
' CountProcess to get a file count for the progress bar, then walks it again with Process, which
' calls IndexWorkbook and IndexBook for each file. Rows collect in the shared Cells array, which
' grows in 4000-row chunks, and in the running-total fields, while VBA text collects in vbOutText;
' both are written to sheets only after the walk ends. The two walks apply the same filters so the
' percentage stays in step.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Text.RegularExpressions
Public Class frmIndexWorkbooks
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Key under which this form's script and settings are emitted and loaded; used by EmitScript,
    ''' cmdSettings_Click and EmitSettings.
    ''' </summary>
    Const SettingsType As String = "IndexWorkbooks"
    ''' <summary>
    ''' Next row of Cells to fill; it starts at 2 below the headings and ends one past the last data
    ''' row, so a value of 2 after the walk means nothing was indexed.
    ''' </summary>
    Private OutputRow As Integer
    Private FolderFileCount As Integer
    Private FolderFileSize As Long
    Private FolderCount As Integer
    Private BaseFolderLevel As Integer
    ''' <summary>
    ''' Wildcard mask for file names; Initialize sets "*.xls?", but cmdDone_Click replaces it
    ''' according to the Excel version before the walk, and both summary comments print it.
    ''' </summary>
    Private txtMask As String
    ''' <summary>
    ''' Cells is the two-dimensional output array for the index sheet and nRows its current row
    ''' capacity; nRows, nBooks, nSheets and totRows are all Integer. The counters and tot fields
    ''' are reset at each run and reported in the sheet comment.
    ''' </summary>
    Private Cells As Object, nRows, nBooks, nSheets, totRows As Integer, totCols As Long, totCells As Double, totFileSize As Double
    Private oAuditSheet As clsWorksheetIndex
    ''' <summary>
    ''' Row growth step for Cells: capacity starts at this size and grows by it whenever OutputRow
    ''' passes nRows.
    ''' </summary>
    Const nChunkSize = 4000
    ''' <summary>
    ''' Stays True until Initialize has loaded the saved settings into the controls.
    ''' </summary>
    Dim Initializing As Boolean = True

    ''' <summary>
    ''' File count from CountProcess and the number reached so far in Process; their ratio gives the
    ''' progress percentage.
    ''' </summary>
    Private totalFileCount As Integer
    Private totalFilesProcessed As Integer

    ''' <summary>
    ''' Line count and accumulated tab-separated text of the VBA index; SaveVBAProjectIndex writes
    ''' nothing while the count is 0.
    ''' </summary>
    Dim vbOutRow As Integer = 0
    Dim vbOutText As String = ""

    ''' <summary>
    ''' Prepares the form and loads the last folder, subfolder option and VBA option from saved
    ''' settings; returns False without loading them if adFormInitialize fails.
    ''' </summary>
    Function Initialize() As Boolean
        If Not adFormInitialize(Me) Then Return False

        txtPath.Text = xlaGetSetting("Settings", "LastFolderListPath", "C:\")
        txtMask = "*.xls?"
        chkIncludeSubFolders.Checked = xlaGetSettingChecked("Settings", "LastFolderListIncludeSubFolders", False)
        chkIndexVBAProjects.Checked = xlaGetSettingChecked("Settings", "IndexVBAProjects", False)

        Initializing = False

        Return True
    End Function

    ''' <summary>
    ''' Releases form resources through adFormDispose whenever the form closes, whether after
    ''' Cancel, a failed sheet creation or a finished run.
    ''' </summary>
    Private Sub Handle_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        adFormDispose(Me)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub
    ''' <summary>
    ''' Runs the whole indexing job. Settings are saved before the folder check, so even a bad path
    ''' is remembered. After both folder walks, an empty result reopens the dialog. Otherwise the
    ''' rows go to a new "Workbook Index" sheet, totals and formats are applied and the workbook is
    ''' saved. The optional VBA sheet is then added, open failures are written to a text file, and a
    ''' script of the run is emitted.
    ''' </summary>
    Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click

        Dim sMask As String
        Dim sFolder As String

        xlaSaveSetting("Settings", "LastFolderListPath", txtPath.Text)
        xlaSaveSettingChecked("Settings", "LastFolderListIncludeSubFolders", chkIncludeSubFolders.Checked)
        xlaSaveSettingChecked("Settings", "IndexVBAProjects", chkIndexVBAProjects.Checked)

        If Not isFolder(txtPath.Text) Then
            jwMsgBox(aaMsg(2027, "Unable to find folder ") & txtPath.Text)
            Exit Sub
        End If

        ' Version 12 and later also handle xlsx and xlsm, so the trailing star lets the mask reach
        ' those extensions; after the regex translation in CountProcess, "*.xls*" becomes
        ' ".*\.xls.*".
        If xlVersion >= 12 Then txtMask = "*.xls*" Else txtMask = "*.xls"

        ' The dialog is hidden during the run and shown again only when nothing was found.
        Me.Hide()

        bVBIDEScreenRefresh = True
        xlScreenRefresh()

        xlAddinStatus = 2

        oAuditSheet = New clsWorksheetIndex

        ' The width is nItems + 9: columns 1 and 2 for workbook link and path, nItems audit
        ' columns from column 3, then seven property columns. With nItems = 10, the properties
        ' fill columns 13 to 19.
        Cells = xlCreateRangeArray(nChunkSize, oAuditSheet.nItems + 9)
        nRows = nChunkSize

        '   Set the column headings
        Cells(1, 1) = aaMsg(2042, "Workbook")
        Cells(1, 2) = aaMsg(2047, "Path")

        oAuditSheet.ItemsHeaders(Cells, 1, 3)

        Cells(1, oAuditSheet.nItems + 3) = aaMsg(2157, "FileSize")
        Cells(1, oAuditSheet.nItems + 4) = aaMsg(2158, "Author")
        Cells(1, oAuditSheet.nItems + 5) = aaMsg(2159, "LastAuthor")
        Cells(1, oAuditSheet.nItems + 6) = aaMsg(2160, "CreationDate")
        Cells(1, oAuditSheet.nItems + 7) = aaMsg(2161, "LastSaved")
        Cells(1, oAuditSheet.nItems + 8) = aaMsg(2162, "Security")
        Cells(1, oAuditSheet.nItems + 9) = aaMsg(2163, "Company")

        ' Row 1 holds the headings, so data starts at row 2.
        OutputRow = 2

        StatusInit()
        BaseFolderLevel = FolderLevel(txtPath.Text)

        ' The taskbar setting is kept so it can be restored after the walk; alerts and extra
        ' taskbar windows are turned off so opening many workbooks runs without prompts.
        Dim bShowWinInTaskBar As Boolean = ExcelApp.ShowWindowsInTaskbar
        ExcelApp.ShowWindowsInTaskbar = False
        ExcelApp.DisplayAlerts = False

        ' The totals are reset here because the fields persist between runs of the same form
        ' instance.
        nBooks = 0
        nSheets = 0
        totRows = 0
        totCols = 0
        totCells = 0
        totFileSize = 0
        xlIndexBookErrors = ""
        xlIndexBookErrorCount = 0

        totalFileCount = 0
        totalFilesProcessed = 0
        vbOutRow = 0
        vbOutText = ""

        Dim bVBAProjects As Boolean = chkIndexVBAProjects.Checked

        ' The first pass only counts files so Process can report a percentage; it must run first
        ' because Process divides by totalFileCount.
        CountProcess(txtPath.Text, txtMask)
        ' bVBAProjects is passed ByRef down through Process, IndexWorkbook and IndexBook. If VBA
        ' project access is refused, IndexBook clears it, which stops VBA indexing for the
        ' remaining files and skips SaveVBAProjectIndex below.
        Process(txtPath.Text, txtMask, bVBAProjects)

        ExcelApp.DisplayAlerts = True
        ExcelApp.ShowWindowsInTaskbar = bShowWinInTaskBar

        ' An OutputRow of 2 means no sheet row was added, so no index sheet is created and the
        ' dialog comes back for another try.
        If OutputRow = 2 Then
            xlScreenRefresh(True)
            StatusDone()
            jwMsgBox(aaMsg(2130, "No items were found in ") & txtPath.Text)
            Me.Show()
            Exit Sub
        End If

        xlOpenIndexWorkbook()
        '   Make the new sheet active
        '   Or use Activate method instead
        If xlCreateNewSheet(aaMsg(2164, "Workbook Index")) = "" Then
            oAuditSheet = Nothing
            xlScreenRefresh(True)
            StatusDone()
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If
        '   Hide the "Sheet..." names
        On Error Resume Next
        xlDeleteSheet(ExcelApp.ActiveWorkbook.Worksheets("Sheet1"))
        xlDeleteSheet(ExcelApp.ActiveWorkbook.Worksheets("Sheet2"))
        xlDeleteSheet(ExcelApp.ActiveWorkbook.Worksheets("Sheet3"))
        On Error GoTo 0

        Dim sheet As Excel.Worksheet = ExcelApp.ActiveSheet

        '   Output the values
        sheet.Range(xlMakeRange(1, 1, OutputRow, oAuditSheet.nItems + 9)).Value = Cells

        Dim i, j, f As Integer
        ' f is one past the last data row; the four summary rows go in rows f+1 to f+4, with their
        ' labels in column 4.
        f = OutputRow

        Dim rngCell As String

        If oAuditSheet.bExtra Then
            rngCell = xlMakeCellRange(f + 1, 4)
            sheet.Range(rngCell).Value = aaMsg(2165, "Total")
            rngCell = xlMakeCellRange(f + 2, 4)
            sheet.Range(rngCell).Value = aaMsg(2166, "Average")
            rngCell = xlMakeCellRange(f + 3, 4)
            sheet.Range(rngCell).Value = aaMsg(2167, "Max")
            rngCell = xlMakeCellRange(f + 4, 4)
            sheet.Range(rngCell).Value = aaMsg(2168, "Min")

            ' Summary formulas start at column 5 and end at nItems + 3, the FileSize column, and
            ' each covers rows 2 to f. Example: with f = 50 and j = 5, the Total row gets the sum
            ' of rows 2 to 50 of column 5.
            For j = 5 To oAuditSheet.nItems + 3
                rngCell = xlMakeRange(f + 1, j, f + 1, j)
                sheet.Range(rngCell).Formula = "=" & xlSumExpression(xlMakeRange(2, j, f, j))
                rngCell = xlMakeRange(f + 2, j, f + 2, j)
                Dim sAverage As String = xlAverageExpression(xlMakeRange(2, j, f, j))
                ' The average is wrapped in an integer expression, so the row shows whole numbers.
                sheet.Range(rngCell).Formula = "=" & xlIntExpression(sAverage)
                rngCell = xlMakeRange(f + 3, j, f + 3, j)
                sheet.Range(rngCell).Formula = "=" & xlMaxExpression(xlMakeRange(2, j, f, j))
                rngCell = xlMakeRange(f + 4, j, f + 4, j)
                sheet.Range(rngCell).Formula = "=" & xlMinExpression(xlMakeRange(2, j, f, j))

                rngCell = xlMakeRange(1, j, f + 4, j)
                sheet.Range(rngCell).NumberFormat = xlLocaleFormat("#,##0")
            Next
            rngCell = xlMakeRange(f + 1, 5, f + 4, oAuditSheet.nItems + 3)
            ' Reassigning the value replaces the summary formulas with their results, so the
            ' totals no longer follow edits to the rows above.
            sheet.Range(rngCell).Value = sheet.Range(rngCell).Value
            rngCell = xlMakeRange(f + 1, 4, f + 4, oAuditSheet.nItems + 3)

            On Error Resume Next
            sheet.Range(rngCell).Font.Bold = True
            On Error GoTo 0

            ' The CreationDate and LastSaved columns get a date-and-time format built from the
            ' locale settings.
            rngCell = xlMakeRange(2, oAuditSheet.nItems + 6, f, oAuditSheet.nItems + 6)
            sheet.Range(rngCell).NumberFormat = LocaleShortDate & " " & xlLocaleShortTime
            rngCell = xlMakeRange(2, oAuditSheet.nItems + 7, f, oAuditSheet.nItems + 7)
            sheet.Range(rngCell).NumberFormat = LocaleShortDate & " " & xlLocaleShortTime
        End If
        Dim adComment As String
        adComment = ""
        ' Builds the sheet comment: title, folder and mask, subfolder flag, counts, failure count
        ' and elapsed time, closed by "//".
        adComment = THISAPP & aaMsg(2169, " Workbook Index") & vbLf
        adComment = adComment & aaMsg(2132, "For ") & PathAppend(txtPath.Text, txtMask, "") & vbLf
        If chkIncludeSubFolders.Checked Then adComment = adComment & aaMsg(2013, "Include Sub Folders") & vbLf
        adComment = adComment & aaMsg(2170, "# Workbooks = ") & Format(nBooks, xlLocaleFormat("#,##0")) & vbLf
        If xlIndexBookErrors <> "" Then adComment = adComment & xlIndexBookErrorCount & " " & _
            aaMsg(3331, "workbooks could not be opened") & vbLf
        adComment = adComment & aaMsg(2171, "Total File Size = ") & Format(totFileSize, xlLocaleFormat("#,##0")) & vbLf
        adComment = adComment & aaMsg(2172, "# Worksheets = ") & Format(nSheets, xlLocaleFormat("#,##0")) & vbLf
        adComment = adComment & aaMsg(2173, "# Rows = ") & Format(totRows, xlLocaleFormat("#,##0")) & vbLf
        adComment = adComment & aaMsg(2174, "# Columns = ") & Format(totCols, xlLocaleFormat("#,##0")) & vbLf
        adComment = adComment & aaMsg(2175, "# Cells = ") & Format(totCells, xlLocaleFormat("#,##0")) & vbLf
        adComment = adComment & formStatus.lblElapsed.Text & vbLf
        adComment = adComment & "//"

        Dim wsSchema As clsWorksheetSchema = New clsWorksheetSchema

        ' The sheet is formatted and the workbook saved only when Init succeeds.
        If wsSchema.Init("", , , , True) Then
            wsSchema.AutoFit()
            wsSchema.FormatSheet(, , , adComment)
            wsSchema.Range("B1").ColumnWidth = 20
            oResources.SetCurrentSheet("")
            ExcelApp.ActiveWorkbook.Save()
        End If

        ' Runs after the main sheet is saved; SaveVBAProjectIndex itself returns early when no VBA
        ' text was gathered.
        If bVBAProjects Then SaveVBAProjectIndex()

        wsSchema.Activate()

        xlScreenRefresh(True)

        StatusDone()

        oAuditSheet = Nothing

        ' Failures collected by IndexBook are saved to a text file in the user folder and opened
        ' with the shell "open" verb.
        If xlIndexBookErrors <> "" Then

            SaveTextFile(PathAppend(UserFolder(), THISAPPABBREV & "IndexErrors.txt", ""), xlIndexBookErrors)

            Call ShellExecute(0, "open", PathAppend(UserFolder(), THISAPPABBREV & "IndexErrors.txt"), "", "", 1)
        End If

        ' Records the run as a script once the results are in place.
        EmitScript()

        xlAddinStatus = 3

        wsSchema.Activate()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    ''' <summary>
    ''' Example: "README" becomes "README." while "Book1.xls" comes back unchanged; TestFileMask
    ''' calls this so a name without an extension still has a dot for the mask to test.
    ''' </summary>
    Private Function AddDotIfMissing(fileName As String) As String
        'takes a filename and returns it with a "." suffix
        'if it doesn't already have one
        If InStr(1, fileName, ".", Microsoft.VisualBasic.CompareMethod.Text) = 0 Then
            fileName = fileName & "."
        End If

        Return fileName

    End Function
    ''' <summary>
    ''' Mirrors Process but only counts matching files into totalFileCount, without opening them.
    ''' Its file filter and folder exclusions match those of Process, so the count equals the number
    ''' of files Process reaches.
    ''' </summary>
    Private Sub CountProcess(ByVal sFolder As String, ByVal sMask As String)

        Dim sStatus As String
        Dim di As DirectoryInfo
        Dim fi As FileInfo
        Dim diChild As DirectoryInfo

        Dim regexFileFilter As Regex
        Dim vbRegexMask As String
        Dim fileMask As String

        sStatus = Mid(aaMsg(2036, "Scanning ") & sFolder, 1, 64) & " ..."

        adDoEvents(-1)

        If bStatusCancel() Then Exit Sub

        ' A mask wrapped in slashes is used as a regular expression with the slashes removed.
        If sMask.StartsWith("/") And sMask.EndsWith("/") Then
            vbRegexMask = Mid(sMask, 2, Len(sMask) - 2)
            regexFileFilter = New Regex(vbRegexMask)
        Else
            ' Wildcards become a regex with dots escaped first, so the dots added for stars and
            ' question marks stay unescaped. Example: "*.xls?" becomes "*\.xls?", then ".*\.xls?",
            ' then ".*\.xls.". The pattern has no anchors, so it can match anywhere in the name.
            vbRegexMask = Replace(Replace(Replace(sMask, ".", "\."), "*", ".*"), "?", ".")
            regexFileFilter = New Regex(vbRegexMask)
        End If

        di = New DirectoryInfo(sFolder)

        If di Is Nothing Then Exit Sub

        For Each fi In di.GetFiles
            If TestFileMask(fi.Name, regexFileFilter) Then
                ' Skips the application's own template, localized template and index workbooks;
                ' the test is a case-insensitive substring of the full path, so any path
                ' containing these names is left out.
                If InStr(1, fi.FullName, THISAPPABBREV & "Templates.xls", _
                    Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                If InStr(1, fi.FullName, THISAPPABBREV & LanguagePrefix & "Templates.xls", _
                    Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                If InStr(1, fi.FullName, THISAPPABBREV & "Index.xls", _
                    Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                If InStr(1, fi.FullName, THISAPPABBREV & "Index.xlsx", _
                    Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                If InStr(1, fi.FullName, THISAPPABBREV & ".xls", _
                    Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                If InStr(1, fi.FullName, THISAPPABBREV & ".xlsx", _
                    Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                totalFileCount = totalFileCount + 1
            End If
' This label is reached after both counted and skipped files, so cancel is checked on every file.
done:
            If bStatusCancel() Then Exit Sub
        Next

        adDoEvents(-1)

        ' Subfolders are walked only when the option is set; recycle bin, temporary internet files
        ' and system volume information folders are passed over by name.
        If chkIncludeSubFolders.Checked Then
            For Each diChild In di.GetDirectories
                If bStatusCancel() Then Exit For

                If LCase(diChild.Name) = "recycler" Or LCase(diChild.Name) = "recycled" Or
                    InStr(1, diChild.Name, "temporary internet files", Microsoft.VisualBasic.CompareMethod.Text) Or
                    InStr(1, diChild.Name, "system volume information", Microsoft.VisualBasic.CompareMethod.Text) Then GoTo nextchild

                CountProcess(diChild.FullName, sMask)
nextchild:
            Next
        End If

    End Sub
    ''' <summary>
    ''' Second pass: updates the status with the folder name and percentage, indexes each matching
    ''' file through IndexWorkbook, and recurses into subfolders with the same exclusions as
    ''' CountProcess.
    ''' </summary>
    Private Sub Process(ByVal sFolder As String, ByVal sMask As String, ByRef bVBAProjects As Boolean)

        Dim sStatus, fileMask As String
        Dim di As DirectoryInfo
        Dim fi As FileInfo
        Dim diChild As DirectoryInfo
        Dim nProgress As Integer

        Dim regexFileFilter As Regex
        Dim vbRegexMask As String

        sStatus = aaMsg(2036, "Scanning ") & sFolder & " ..."

        ' Example: 30 of 120 files done gives Int(30 / 120 * 100) = 25; with a count of 0 the
        ' value stays 0.
        If totalFileCount > 0 Then nProgress = Int(totalFilesProcessed / totalFileCount * 100)

        StatusUpdateElapsed(sStatus, "", nProgress)

        If bStatusCancel() Then Exit Sub

        If sMask.StartsWith("/") And sMask.EndsWith("/") Then
            vbRegexMask = Mid(sMask, 2, Len(sMask) - 2)
            regexFileFilter = New Regex(vbRegexMask)
        Else
            vbRegexMask = Replace(Replace(Replace(sMask, ".", "\."), "*", ".*"), "?", ".")
            regexFileFilter = New Regex(vbRegexMask)
        End If

        di = New DirectoryInfo(sFolder)

        If Not (di Is Nothing) Then

            For Each fi In di.GetFiles
                If TestFileMask(fi.Name, regexFileFilter) Then
                    If InStr(1, fi.FullName, THISAPPABBREV & "Templates.xls", _
                        Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                    If InStr(1, fi.FullName, THISAPPABBREV & LanguagePrefix & "Templates.xls", _
                        Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                    If InStr(1, fi.FullName, THISAPPABBREV & "Index.xls", _
                        Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                    If InStr(1, fi.FullName, THISAPPABBREV & "Index.xlsx", _
                        Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                    If InStr(1, fi.FullName, THISAPPABBREV & ".xls", _
                        Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                    If InStr(1, fi.FullName, THISAPPABBREV & ".xlsx", _
                        Microsoft.VisualBasic.CompareMethod.Text) Then GoTo done
                    ' Counted before IndexWorkbook, so its percentage includes the current file; a
                    ' workbook that fails to open still counts.
                    totalFilesProcessed = totalFilesProcessed + 1
                    IndexWorkbook(fi.FullName, bVBAProjects)
                End If
done:
                If bStatusCancel() Then Exit Sub
            Next

            'Recursion for sub-directories.
            If chkIncludeSubFolders.Checked Then
                For Each diChild In di.GetDirectories
                    If bStatusCancel() Then Exit For

                    If LCase(diChild.Name) = "recycler" Or LCase(diChild.Name) = "recycled" Or
                    InStr(1, diChild.Name, "temporary internet files", Microsoft.VisualBasic.CompareMethod.Text) Or
                    InStr(1, diChild.Name, "system volume information", Microsoft.VisualBasic.CompareMethod.Text) Then GoTo nextchild

                    Process(diChild.FullName, sMask, bVBAProjects)
nextchild:
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Indexes one file through IndexBook, then copies its rows into Cells. Only the first row of a
    ''' workbook updates the book count, file size and row, column and cell totals, because
    ''' IndexBook puts the file size only in that row and the per-book totals apply once.
    ''' </summary>
    Private Sub IndexWorkbook(ByVal sFile As String, ByRef bVBAProjects As Boolean)

        Dim wkbCells As Object
        Dim nRowIn, nColIn, nCellIn As Integer
        Dim i, j, k, nBookIn As Integer
        Dim nProgress As Integer

        nRowIn = 0
        nColIn = 0
        nCellIn = 0

        ' Example: with 4 of 8 files processed this is 50, passed to IndexBook for its status
        ' line.
        nProgress = Int(totalFilesProcessed / totalFileCount * 100)

        '   Index the sheets in the workbook
        nBookIn = IndexBook(oAuditSheet, sFile, wkbCells, nRowIn, nColIn, nCellIn, nProgress, bVBAProjects)

        For j = 1 To nBookIn

            If j = 1 Then
                nBooks = nBooks + 1
                totFileSize = totFileSize + wkbCells(j, oAuditSheet.nItems + 3)
                totRows = totRows + nRowIn
                totCols = totCols + nColIn
                totCells = totCells + nCellIn
            End If

            nSheets = nSheets + 1
            ' When OutputRow passes capacity, a larger array is made and rows 1 to the old
            ' capacity are copied over. Example: capacity 4000 and OutputRow 4001 give 8000 rows,
            ' with the first 4000 carried over.
            If OutputRow > nRows Then

                Dim oldCells As Object
                oldCells = Cells
                i = nRows
                nRows = nRows + nChunkSize
                Cells = xlCreateRangeArray(nRows, oAuditSheet.nItems + 9)

                For k = 1 To i
                    For l = 1 To oAuditSheet.nItems + 9
                        Cells(k, l) = oldCells(k, l)
                    Next
                Next
            End If

            '   Copy the sheet data into the output array
            For k = 1 To oAuditSheet.nItems + 9
                Cells(OutputRow, k) = wkbCells(j, k)
            Next

            OutputRow = OutputRow + 1

        Next

    End Sub
    ''' <summary>
    ''' Opens a workbook read-only unless it is already open, writes one row per sheet into cells,
    ''' and returns the row count. totRows, totCols and totCells are ByRef parameters that hide the
    ''' class fields of the same names, so the sums made here go to the caller's per-book counters.
    ''' A failed open is logged to xlIndexBookErrors and returns 0.
    ''' </summary>
    Private Function IndexBook(ByVal oAuditSheet As clsWorksheetIndex, _
        ByVal wkbPath As String, ByRef cells As Object, ByRef totRows As Integer, _
        ByRef totCols As Integer, ByRef totCells As Integer, _
        ByVal pc As Integer, ByRef bVBAProjects As Boolean) As Integer
        '   Open a workbook and call a function to assemble
        '   audit info for each sheet
        '   wkbPath is the path to the workbook to be examined
        '   oAuditSheet identifies the object to which the action is to be taken
        '   cells is the array in which to write individual bits of audit info
        Dim sStatus As String
        Dim i, nSheetsIn As Integer
        Dim sheet As Excel.Worksheet
        Dim wkbName, sheetName, sheetOld, objtype As String
        Dim wasOpen As Boolean
        Dim sPath As String
        Dim chartsCount As Integer
        Dim chart As Excel.Chart
        Dim rngObject As Object
        Dim xlCell As String
        Dim n As Integer
        Dim sngDoc As String

        'get file and path
        wkbName = FileNameOf(wkbPath)
        sPath = PathOf(wkbPath)

        ExcelApp.ScreenUpdating = False

        i = 0
        sStatus = aaMsg(2636, "Processing ") & wkbPath
        StatusUpdateElapsed("", sStatus, pc)

        DebugPrint("Opening: " & wkbPath)

        ' An already-open workbook is only activated; wasOpen is set True only when this method
        ' opens the file, and only then is the workbook closed at the end.
        If xlIsWorkbookOpen(wkbName, sPath) Then
            wasOpen = False
            ExcelApp.Workbooks(wkbName).Activate()
        Else
            ' Events are off while opening, so the workbook's own open code does not run during
            ' the scan.
            ExcelApp.EnableEvents = False

            On Error Resume Next
            ExcelApp.Workbooks.Open(wkbPath, 0, True, , "password")

            ' On failure, the error text is appended with the path, the failure count is raised,
            ' and events are restored before returning 0.
            If Err.Number Then
                xlIndexBookErrors = xlIndexBookErrors & aaMsg(2634, "Unable to open ") & _
                    wkbPath & ":" & Err.Description & vbCrLf
                xlIndexBookErrorCount = xlIndexBookErrorCount + 1
                ExcelApp.EnableEvents = True
                Exit Function
            End If
            On Error GoTo 0

            ExcelApp.EnableEvents = True
            wasOpen = True
        End If

        sngDoc = ExcelApp.ActiveWorkbook.Name
        Dim wb As Excel.Workbook = ExcelApp.ActiveWorkbook

        nSheetsIn = ExcelApp.ActiveWorkbook.Sheets.Count
        chartsCount = ExcelApp.ActiveWorkbook.Charts.Count

        ' The array is sized to the sheet and chart counts plus spare rows; each loop pass fills
        ' one row.
        cells = xlCreateRangeArray(nSheetsIn + chartsCount + 100, oAuditSheet.nItems + 9)

        i = 0
        sheetOld = ""

        '   For each sheet in a workbook, assemble and save
        '       audit info

        DebugPrint("Processing " & nSheetsIn & " sheets")

        'Index Sheets
        For n = 1 To nSheetsIn
            i = i + 1

            ' The hyperlink target is the workbook path in brackets, shown under the file name.
            xlCell = "[" & wkbPath & "]"

            cells(i, 1) = "=" & xlHyperlinkExpression(xlCell, wkbName)
            cells(i, 2) = sPath

            ' A property read that fails leaves its cell empty under Resume Next.
            On Error Resume Next

            If Err.Number = 0 Then
                ' The file size goes only in the first row, which IndexWorkbook reads for
                ' totFileSize.
                If i = 1 Then cells(i, oAuditSheet.nItems + 3) = FileLen(PathAppend(ExcelApp.ActiveWorkbook.Path, ExcelApp.ActiveWorkbook.Name))
                cells(i, oAuditSheet.nItems + 4) = ExcelApp.ActiveWorkbook.BuiltinDocumentProperties("Author").Value
                cells(i, oAuditSheet.nItems + 5) = ExcelApp.ActiveWorkbook.BuiltinDocumentProperties("Last author").Value
                cells(i, oAuditSheet.nItems + 6) = xlFormatDate(ExcelApp.ActiveWorkbook.BuiltinDocumentProperties("Creation date")).Value
                cells(i, oAuditSheet.nItems + 7) = xlFormatDate(ExcelApp.ActiveWorkbook.BuiltinDocumentProperties("Last save time")).Value
                cells(i, oAuditSheet.nItems + 8) = ExcelApp.ActiveWorkbook.BuiltinDocumentProperties("Security").Value
                cells(i, oAuditSheet.nItems + 9) = ExcelApp.ActiveWorkbook.BuiltinDocumentProperties("Company").Value
            End If

            On Error GoTo 0

            ' Sheets covers worksheets, chart sheets and other sheet kinds; TypeName picks the
            ' branch.
            rngObject = ExcelApp.ActiveWorkbook.Sheets(n)
            objtype = TypeName(rngObject)

            Select Case objtype

                Case "Worksheet"

                    sheet = ExcelApp.ActiveWorkbook.Sheets(n)
                    sheetName = sheet.Name
                    sStatus = aaMsg(2636, "Processing ") & "[" & ExcelApp.ActiveWorkbook.Name _
                        & "]'" & sheet.Name & " (" & Format(sheet.UsedRange.Rows.Count, xlLocaleFormat("#,###")) _
                        & " " & aaMsg(3250, "Rows") & " x " & Format(sheet.UsedRange.Columns.Count, _
                        xlLocaleFormat("#,###")) & " " & aaMsg(2958, "Columns") & ")"

                    DebugPrint("Processing Sheet " & sheet.Name)
                    StatusUpdateElapsed("", sStatus, pc)

                    'Names of real sheets should be unique
                    'Otherwise it's the same sheet, just repeated
                    '               Like "Index", should never process the Index sheet
                    '              Otherwise, registers a duplicate if there was already an Index
                    'Check that it is not a repeated sheet name

                    If sheetName <> aaMsg(2727, "Index") And sheetName <> sheetOld Then

                        ' xlAuditSheet gathers the sheet's values and ItemsValues writes them into
                        ' row i from column 3, matching the headings from ItemsHeaders.
                        oAuditSheet.xlAuditSheet(sheet, , pc)
                        oAuditSheet.ItemsValues(cells, i, 3)
                        totRows = totRows + sheet.UsedRange.Rows.Count
                        totCols = totCols + sheet.UsedRange.Columns.Count
                        totCells = totCells + sheet.UsedRange.Cells.Count
                        sheetOld = sheetName


                    End If

                ' Chart sheets get only their name and type, in columns 3 and 4.
                Case "Chart"
                    chart = rngObject
                    sheetName = chart.Name

                    sStatus = aaMsg(2636, "Processing ") & "[" & ExcelApp.ActiveWorkbook.Name & "]'" & sheetName
                    DebugPrint("Processing Chart " & sheetName)
                    StatusUpdateElapsed("", sStatus, pc)

                    xlCell = "[" & wkbPath & "]'" & sheetName & "'!A1"
                    cells(i, 3) = sheetName
                    cells(i, 4) = objtype

                    sheetOld = sheetName

                ' For other sheet types, the name is read under Resume Next, so an object without
                ' a name leaves it empty.
                Case Else
                    sheetName = ""
                    On Error Resume Next
                    sheetName = rngObject.name
                    On Error GoTo 0
                    DebugPrint("Processing " & objtype & " " & sheetName)

                    cells(i, 3) = sheetName 'Name
                    cells(i, 4) = objtype 'Type
                    sheetOld = sheetName

            End Select
            ' Cancel stops the sheet loop, but the workbook is still closed below.
            If bStatusCancel() Then Exit For
        Next

        'IndexVBAProjects?
        If bVBAProjects Then
            If Not TrustAccessToVBAProject(wb) Then
                jwMsgBox(aaMsg(3400, "You need to have the 'Trust access to the VBA project object model' option checked in the Macro Settings section of the Trust Center"))
                bVBAProjects = False
            Else
                'Scan VBA in Workbook
                IndexWorkbookVBA(wb)
            End If
        End If

        IndexBook = i

        ' Saved is set True so closing does not prompt about changes made while auditing; events
        ' stay off during the close.
        If wasOpen Then
            '   If the workbook was closed
            '   it may have become dirty because
            '   of cell formatting resulting from
            '   cell-level Select or counting
            If Not wb.Saved Then wb.Saved = True
            ExcelApp.EnableEvents = False
            wb.Close()
            ExcelApp.EnableEvents = True
        End If

    End Function
#Region "Index VBA"
    ''' <summary>
    ''' Among names the masks can reach, only .xls and .xlsm workbooks can hold VBA code, and
    ''' workbooks with no code lines are skipped. Output is a "+" line with the name, two tabs and
    ''' the full path, then a blank line, then references, then components.
    ''' </summary>
    Private Sub IndexWorkbookVBA(ByVal Workbook As Excel.Workbook)

        'Index the references and code modules in the Workbook
        Dim wbkname As String = Workbook.Name
        If wbkname.ToLower().EndsWith(".xls") Or wbkname.ToLower().EndsWith(".xlsm") Then

            If ContainsVBA(Workbook) Then

                addVbOutRow("+" & Workbook.Name & vbTab & vbTab & Workbook.FullName)
                addVbOutRow("")

                'Index References
                IndexWorkbookVBAReferences(Workbook)

                'Index Components
                IndexWorkbookVBAComponents(Workbook)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Each call adds one CRLF-terminated line; lines starting with "+" become bold rows when
    ''' written to the sheet.
    ''' </summary>
    Private Sub addVbOutRow(ByVal txt As String)
        vbOutText = vbOutText & txt & vbCrLf
        vbOutRow += 1
    End Sub
    ''' <summary>
    ''' Reading VBProject throws when the trust setting is off, so reaching the assignment means
    ''' access is allowed.
    ''' </summary>
    Private Function TrustAccessToVBAProject(ByVal Workbook As Excel.Workbook) As Boolean
        'in order to run this sub
        'Microsoft excel 2003 add "Trust access to the VBA project object model" in
        'tools-> macro-> security-> trusted publishers tab
        'Microsoft Excel 2007 add "Trust access to the VBA project object model" in
        'MS button->Excel Options-> Trust Center-> Trust Center Settings->
        'Macro Settings-> "Trust access to the VBA project object model"

        Dim bRet As Boolean = False
        Try
            Dim proj As Microsoft.Vbe.Interop.VBProject = Workbook.VBProject
            bRet = True
        Catch ex As Exception
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' True as soon as any component has at least one code line; an error under Resume Next leaves
    ''' the result False.
    ''' </summary>
    Private Function ContainsVBA(ByVal Workbook As Excel.Workbook) As Boolean
        On Error Resume Next
        ContainsVBA = False
        Dim i As Integer = Workbook.VBProject.VBComponents.Count
        If i = 0 Then
            Exit Function
        End If
        For Each com As Microsoft.Vbe.Interop.VBComponent In Workbook.VBProject.VBComponents
            If com.CodeModule IsNot Nothing Then
                Dim [Mod] As Microsoft.Vbe.Interop.CodeModule = com.CodeModule
                If [Mod].CountOfLines > 0 Then
                    ContainsVBA = True
                    Exit Function
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Writes a header row, then one row per component that has code: name, friendly type, an empty
    ''' Public column, total lines and declaration lines, followed by its procedure lines.
    ''' Components with zero lines are left out.
    ''' </summary>
    Private Sub IndexWorkbookVBAComponents(ByVal Workbook As Excel.Workbook)

        'Index the Modules in the Workbook: Modules, Classes...
        On Error Resume Next

        DebugPrint("Indexing VBA Components")
        Dim i As Integer = Workbook.VBProject.VBComponents.Count
        If i = 0 Then
            Return
        End If
        Dim sRow As String = "+"
        sRow = sRow & "Component" & vbTab
        sRow = sRow & "Type" & vbTab
        sRow = sRow & "Public" & vbTab
        sRow = sRow & "LinesOfCode" & vbTab
        sRow = sRow & "Declarations" & vbTab
        addVbOutRow(sRow)

        For Each COM As Microsoft.Vbe.Interop.VBComponent In Workbook.VBProject.VBComponents
            If COM IsNot Nothing Then
                Dim [Mod] As Microsoft.Vbe.Interop.CodeModule = COM.CodeModule
                sRow = ""
                sRow = sRow & COM.Name & vbTab
                sRow = sRow & ComponentTypeFriendly(COM) & vbTab
                sRow = sRow & vbTab
                sRow = sRow & [Mod].CountOfLines & vbTab
                sRow = sRow & [Mod].CountOfDeclarationLines & vbTab

                If [Mod].CountOfLines > 0 Then
                    DebugPrint(sRow)
                    addVbOutRow(sRow)

                    'Index the Sub|Function declarations in the VBComp
                    IndexWorkbookVBACodeModule(COM)
                End If
            End If
        Next

        addVbOutRow("")

    End Sub
    ''' <summary>
    ''' Document components whose names start with "this" are labelled Workbook and other documents
    ''' Worksheet; unknown types give an empty string.
    ''' </summary>
    Private Function ComponentTypeFriendly(ByVal com As Microsoft.Vbe.Interop.VBComponent) As String
        Dim sType As String = ""
        Select Case com.Type
            Case Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule
                sType = "Module"
            Case Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_ClassModule
                sType = "ClassModule"
            Case Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_MSForm
                sType = "Form"
            Case Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_Document
                'sheet or workbook
                If com.Name.ToLower().StartsWith("this") Then
                    sType = "Workbook"
                Else
                    sType = "Worksheet"
                End If
            Case Else
        End Select
        Return sType
    End Function
    ''' <summary>
    ''' Lists procedure header lines. Example: "  Private Sub Foo()" lowercases to "private sub
    ''' foo()", where " sub " is found at index 7, so it is written with two leading tabs; "Sub
    ''' Main()" is written with one tab. Lines starting with other words, such as "Friend" or
    ''' "Static", are not listed.
    ''' </summary>
    Private Sub IndexWorkbookVBACodeModule(ByVal com As Microsoft.Vbe.Interop.VBComponent)
        On Error Resume Next
        Dim whitespace() As Char = {" "c, vbTab}

        'Index the Sub|Function declarations in the VBComp
        Dim [Mod] As Microsoft.Vbe.Interop.CodeModule = com.CodeModule
        Dim cantLines As Integer = [Mod].CountOfLines
        Dim i As Integer
        Dim line As String
        For i = 1 To cantLines
            line = [Mod].Lines(i, 1)
            line = line.ToLower.TrimStart(whitespace)
            If line.StartsWith("public ") Or line.StartsWith("private ") Then
                ' Public and Private Function, Sub definitions
                If line.IndexOf(" function ") > 1 Or line.IndexOf(" sub ") > 1 Then
                    addVbOutRow(vbTab & vbTab & [Mod].Lines(i, 1).Trim(whitespace))
                End If
            ElseIf line.StartsWith("sub ") Or line.StartsWith("function ") Then
                'Standard definition line
                addVbOutRow(vbTab & [Mod].Lines(i, 1).Trim(whitespace))
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes a reference header and one row per reference; an exception reading one reference
    ''' writes an "Exception:" row instead, so the rest are still listed.
    ''' </summary>
    Private Sub IndexWorkbookVBAReferences(ByVal Workbook As Excel.Workbook)
        DebugPrint("Indexing VBA References")
        Dim i As Integer = Workbook.VBProject.References.Count
        If i = 0 Then
            Return
        End If

        Dim sRow As String = "+"
        sRow = sRow & "Reference" & vbTab
        sRow = sRow & "Description" & vbTab
        sRow = sRow & "GUID" & vbTab
        sRow = sRow & "Major" & vbTab
        sRow = sRow & "Minor" & vbTab
        sRow = sRow & "IsBroken" & vbTab
        sRow = sRow & "BuiltIn" & vbTab
        sRow = sRow & "FullPath"
        addVbOutRow(sRow)

        For Each objRef As Microsoft.Vbe.Interop.Reference In Workbook.VBProject.References
            Try
                sRow = ""
                sRow = sRow & objRef.Name & vbTab
                sRow = sRow & objRef.Description & vbTab
                sRow = sRow & objRef.Guid & vbTab
                sRow = sRow & objRef.Major & vbTab
                sRow = sRow & objRef.Minor & vbTab
                sRow = sRow & objRef.IsBroken & vbTab
                sRow = sRow & objRef.BuiltIn & vbTab
                sRow = sRow & objRef.FullPath
                DebugPrint(sRow)
                addVbOutRow(sRow)
            Catch ex As Exception
                DebugPrint("Exception: " & ex.Message)
                addVbOutRow("Exception: " & vbTab & ex.Message)
            End Try
        Next
        addVbOutRow("")

    End Sub
    ''' <summary>
    ''' Adds a "VBA Index" sheet from vbOutText, then its comment, and saves the workbook; nothing
    ''' happens if no lines were gathered or the sheet cannot be created.
    ''' </summary>
    Private Sub SaveVBAProjectIndex()
        If vbOutRow = 0 Then
            Exit Sub
        End If
        If xlCreateNewSheet(aaMsg(3395, "VBA Index")) = "" Then Exit Sub

        Dim sheet As Excel.Worksheet = ExcelApp.ActiveSheet

        SaveVBAProjectIndexToSheet(sheet)

        Dim adComment As String = ""
        adComment = THISAPP & " " & aaMsg(3395, "VBA Index") & vbLf
        adComment = adComment & aaMsg(2132, "For ") & PathAppend(txtPath.Text, txtMask, "") & vbLf
        If chkIncludeSubFolders.Checked Then
            adComment = adComment & aaMsg(2013, "Include Sub Folders") & vbLf
        End If
        adComment = adComment & formStatus.lblElapsed.Text & vbLf
        adComment = adComment & "//"

        Dim wsSchema As clsWorksheetSchema = New clsWorksheetSchema

        If wsSchema.Init("", , , , False) Then
            wsSchema.AutoFit()
            wsSchema.FormatSheet(, , False, adComment, , False)
            oResources.SetCurrentSheet("")
            ExcelApp.ActiveWorkbook.Save()
        End If


    End Sub
    Private Sub SaveVBAProjectIndexToSheet(ByVal oSheet As Excel.Worksheet)
        On Error Resume Next


        ' Each line is split on tabs into at most 16 fields; the code uses element 0 as the field
        ' count and the fields from 1. A first field starting with "+" loses the "+", and its row
        ' is bolded across ncols columns. Example: the eight-field reference header makes columns
        ' 1 to 8 bold.
        Dim rows() As String = TextToArray(vbOutText)
        Dim rowCount As Integer = rows.GetUpperBound(0) + 1

        For row As Integer = 1 To rowCount
            Dim thisLine As String = rows(row - 1)
            Dim cols() As String = ParseString(thisLine, vbTab, 16)
            Dim ncols As Integer = jwIntVal(cols(0))
            If cols(1).StartsWith("+") Then
                cols(1) = Mid(cols(1), 2)
                oSheet.Range(xlMakeRange(row, 1, row, ncols)).Font.Bold = True
            End If
            For col As Integer = 1 To ncols
                oSheet.Cells(row, col) = cols(col)
            Next
        Next

    End Sub
#End Region
    ''' <summary>
    ''' Emits the script for this run in order: init, form load, control values, Done click, finish;
    ''' gMacroRecord is True only around the middle steps.
    ''' </summary>
    Private Sub EmitScript()
        gMacroRecord = True

        '   Emit the init statements
        ScriptEmitInit(SettingsType)

        ScriptEmitFormLoad(SettingsType)

        Dim sControls As String = ""
        ScriptEmitFormControls(Me, sControls)

        ScriptEmitButtonClick("Done")

        gMacroRecord = False

        '   Emit the completion and termintion statements
        ScriptEmitFinit()

    End Sub
    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click

        '   If settings file doesn't exist, create it from Init macro
        ShowSettingsMenu(Me, SettingsType)

    End Sub
    ''' <summary>
    ''' Called from outside to write this form's control settings to fil under SettingsType.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)

        ScriptEmitFormSettings(Me, SettingsType, fil)

    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        DisplayHelpTopic()

    End Sub
    ''' <summary>
    ''' A cancelled folder picker returns an empty string, which leaves the path unchanged.
    ''' </summary>
    Private Sub cmdBrowseForFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseForFolder.Click
        Dim sFolder As String

        sFolder = SelectFolder(txtPath.Text)
        If Not sFolder = "" Then txtPath.Text = sFolder

    End Sub
    ''' <summary>
    ''' Returns True when the name matches the regex and is not a "~$" lock file. The match search
    ''' starts at character index 1. Example: with ".*\.xls.*", "Book1.xlsx" matches while
    ''' "Notes.txt" does not.
    ''' </summary>
    Private Function TestFileMask(ByVal sFileName As String, _
    ByVal fileMaskRegex As Regex) As Boolean
        'takes a lowercase filename, and returns
        'True if it passes the wildcard test


        Dim test As String
        Dim bRet As Boolean = False

        test = AddDotIfMissing(sFileName)

        'test it
        If fileMaskRegex.IsMatch(test, 1) Then

            If Not sFileName.StartsWith("~$") Then
                bRet = True
            Else
                'Document name prefixed with ~$ are open
            End If

        End If

        Return bRet

    End Function

End Class
