Imports Microsoft.Office.Interop

''' <summary>
''' Dialog that lists files or folders under a path into a worksheet, one row per item.
''' </summary>
Public Class frmImportFileAndFolderListings
    Private Const SettingsType As String = "ImportFileFolderListings"

    ''' <summary>
    ''' OutputRow is the next sheet row to write, shared across all recursive Process calls.
    ''' </summary>
    Private OutputRow As Integer
    Private FolderFileCount As Integer
    Private FolderFileSize As Long
    Private FolderCount As Integer
    Private BaseFolderLevel As Integer

    'maps indices in the combo to SpecialFolder constants
    Private SpecialIDL(128) As Integer
    Private Initializing As Boolean = True
    ''' <summary>
    ''' Returns False without filling the combo or loading settings when adFormInitialize fails.
    ''' </summary>
    Public Function Initialize() As Boolean
        Const PROC = "Initialize"

        If Not adFormInitialize(Me, True) Then
            Initialize = False
            Exit Function
        End If

        ' Starts at 1 because combo item 0 is the "Special Folders" caption.
        Dim i As Integer = 1

        'set up special folders combo (not a real control array in .NET and it's awkward to make one)
        cmbSpecial.Items.Add(aaMsg(2087, "Special Folders", False))
        cmbSpecial.Items.Add(aaMsg(2088, "Application Data (User's profile)", False))
        SpecialIDL(i) = 26
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2089, "Cookies", False))
        SpecialIDL(i) = 33
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2090, "Desktop", False))
        SpecialIDL(i) = 0
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2091, "Desktop folder ('All Users')", False))
        SpecialIDL(i) = 25
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2092, "Desktop folder (User's profile)", False))
        SpecialIDL(i) = 16
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2093, "Favorites folder (All Users)", False))
        SpecialIDL(i) = 31
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2094, "Favorites folder (User's profile)", False))
        SpecialIDL(i) = 6
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2095, "Fonts", False))
        SpecialIDL(i) = 20
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2096, "History", False))
        SpecialIDL(i) = 34
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2097, "Internet Cache", False))
        SpecialIDL(i) = 32
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2098, "My Documents", False))
        SpecialIDL(i) = 5
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2099, "Network Neighborhood", False))
        SpecialIDL(i) = 19
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2100, "PrintHood", False))
        SpecialIDL(i) = 27
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2101, "Programs Folder (under Start Menu in 'All Users' Profile)", False))
        SpecialIDL(i) = 23
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2102, "Programs Folder (under Start Menu in User's Profile)", False))
        SpecialIDL(i) = 2
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2103, "Recent", False))
        SpecialIDL(i) = 8
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2104, "SendTo", False))
        SpecialIDL(i) = 9
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2105, "Start Menu ('All Users' profile)", False))
        SpecialIDL(i) = 22
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2106, "Start Menu (User's profile)", False))
        SpecialIDL(i) = 11
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2107, "Startup Folder ('All Users' profile)", False))
        SpecialIDL(i) = 24
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2108, "Startup Folder (User's profile)", False))
        SpecialIDL(i) = 7
        i = i + 1
        cmbSpecial.Items.Add(aaMsg(2109, "Templates Folder", False))
        SpecialIDL(i) = 21
        i = i + 1

        cmbSpecial.SelectedIndex = 0

        ' The last saved values replace the designer defaults. "C:\" and "*.*" are used when
        ' nothing has been saved.
        txtPath.Text = xlaGetSetting("Settings", "LastFolderListPath", "C:\", False)
        txtMask.Text = xlaGetSetting("Settings", "LastFolderListMask", "*.*", False)
        chkFoldersOnly.Checked = xlaGetSettingChecked("Settings", "LastFolderListFoldersOnly", False)
        chkIncludeSubFolders.Checked = xlaGetSettingChecked("Settings", "LastFolderListIncludeSubFolders", False)
        chkAppendOutputToSheet.Checked = xlaGetSettingChecked("Settings", "LastFolderListAppendOutputToSheet", False)
        chkTabular.Checked = xlaGetSettingChecked("Settings", "LastFolderListTabular", False)

        Initializing = False

        Initialize = True
    End Function
    Private Sub Handle_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Const PROC As String = "Handle_FormClosing"

        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Public Sub cmdDone_Click(sender As Object, e As System.EventArgs) Handles cmdDone.Click
        Dim mask As String

        ' Settings are saved before the path check, so a path that does not exist is still
        ' remembered for next time.
        xlaSaveSetting("Settings", "LastFolderListPath", txtPath.Text)
        xlaSaveSetting("Settings", "LastFolderListMask", txtMask.Text)
        xlaSaveSettingChecked("Settings", "LastFolderListFoldersOnly", chkFoldersOnly.Checked)
        xlaSaveSettingChecked("Settings", "LastFolderListIncludeSubFolders", chkIncludeSubFolders.Checked)
        xlaSaveSettingChecked("Settings", "LastFolderListAppendOutputToSheet", chkAppendOutputToSheet.Checked)
        xlaSaveSettingChecked("Settings", "LastFolderListTabular", chkTabular.Checked)

        If Not isFolder(txtPath.Text) Then
            jwMsgBox(aaMsg(2027, "Unable to find folder ", False) & txtPath.Text, True)
            Exit Sub
        End If

        ' An empty mask is treated as "*.*" and written back, so the saved script and sheet title
        ' show the mask actually used.
        If txtMask.Text = sSTR_EMPTY Then txtMask.Text = "*.*"

        Dim bAppendOutputToSheet As Boolean : If chkAppendOutputToSheet.Checked Then bAppendOutputToSheet = True
        Dim c As clsWorksheetSchema
        Dim cht As Excel.Worksheet

        ' The dialog is hidden while the sheet is chosen. If no sheet is chosen, it is shown again
        ' with screen refresh restored.
        Me.Hide()
        xlScreenRefresh(False, False, False)
        Dim wksName As String = wksSchema.SelectSheet(aaMsg(2110, "Folder Listing", False), bAppendOutputToSheet, "", False)
        If wksName = sSTR_EMPTY Then
            Me.Show()
            xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If

        xlActivateSelectedSheet("", "")

        cht = Nothing
        Dim outputSheet As Excel.Worksheet
        ' When appending, rows go to a temporary sheet that is later copied onto the sheet active
        ' now (cht).
        If bAppendOutputToSheet Then
            cht = AddinModule.ExcelApp.ActiveSheet
            outputSheet = xlCreateTempSheet()
        Else
            outputSheet = AddinModule.ExcelApp.ActiveSheet
        End If

        xlAddinStatus = 2

        ' 21 columns leaves room for the 19 folder columns or the 17 file columns.
        Dim cells As Object = xlCreateRangeArray(1, 21)

        cells(1, 1) = aaMsg(2047, "Path", False)
        cells(1, 2) = aaMsg(2111, "Name", False)
        If chkFoldersOnly.Checked Then
            ' for folder lines, I'd like to show a file count, a byte count, size, and attributes
            cells(1, 3) = aaMsg(2112, "FileCount", False)
            cells(1, 4) = aaMsg(2113, "FolderCount", False)
            cells(1, 5) = aaMsg(2114, "Size", False)
            cells(1, 6) = aaMsg(2115, "SizeMB", False)
            cells(1, 7) = aaMsg(2116, "DateCreated", False)
            cells(1, 8) = aaMsg(2117, "DateLastAccessed", False)
            cells(1, 9) = aaMsg(2118, "DateLastModified", False)
            cells(1, 10) = aaMsg(2119, "Type", False)
            cells(1, 11) = aaMsg(2120, "Normal", False)
            cells(1, 12) = aaMsg(2121, "ReadOnly", False)
            cells(1, 13) = aaMsg(2122, "Hidden", False)
            cells(1, 14) = aaMsg(2123, "System", False)
            cells(1, 15) = aaMsg(2124, "Directory", False)
            cells(1, 16) = aaMsg(2125, "Archive", False)
            cells(1, 17) = aaMsg(2126, "Alias", False)
            cells(1, 18) = aaMsg(2127, "Compressed", False)
            cells(1, 19) = aaMsg(2128, "Level", False)
        Else
            ' for file lines, a size and attributes
            cells(1, 3) = aaMsg(2114, "Size", False)
            cells(1, 4) = aaMsg(2115, "SizeMB", False)
            cells(1, 5) = aaMsg(2116, "DateCreated", False)
            cells(1, 6) = aaMsg(2117, "DateLastAccessed", False)
            cells(1, 7) = aaMsg(2118, "DateLastModified", False)
            cells(1, 8) = aaMsg(2119, "Type", False)
            cells(1, 9) = aaMsg(2120, "Normal", False)
            cells(1, 10) = aaMsg(2121, "ReadOnly", False)
            cells(1, 11) = aaMsg(2122, "Hidden", False)
            cells(1, 12) = aaMsg(2123, "System", False)
            cells(1, 13) = aaMsg(2124, "Directory", False)
            cells(1, 14) = aaMsg(2125, "Archive", False)
            cells(1, 15) = aaMsg(2126, "Alias", False)
            cells(1, 16) = aaMsg(2127, "Compressed", False)
            cells(1, 17) = aaMsg(2129, "FolderLevel", False)
        End If

        Dim w As New clsExcelWriter
        w.Init(1000, 21, outputSheet, 1, 1)

        If chkFoldersOnly.Checked Then
            w.WriteRowFromCells(1, 1, cells, 19)
        Else
            w.WriteRowFromCells(1, 1, cells, 17)
        End If

        ' Row 1 holds the headers.
        OutputRow = 2

        StatusInit(False)

        ' Recorded once so Process can tell the starting folder's level from deeper ones.
        BaseFolderLevel = FolderLevel(txtPath.Text)
        Process(txtPath.Text, txtMask.Text, w)

        w.Finish()

        ' OutputRow still at 2 means no item rows were written. outputSheet, which is the
        ' temporary sheet when appending, is deleted and the dialog comes back.
        If OutputRow = 2 Then
            xlDeleteSheet(outputSheet)
            xlScreenRefresh(True, False, False)
            StatusDone()

            jwMsgBox(aaMsg(2130, "No items were found in ", False) & txtPath.Text, True)

            Me.Show()
            Exit Sub
        End If

        xlScreenRefresh(False, False, False)

        mask = THISAPP & aaMsg(2131, " Folder Listing", False) & vbLf
        mask = mask & aaMsg(2132, "For ", False) & PathAppend(txtPath.Text, txtMask.Text, "", "") & vbLf
        If chkFoldersOnly.Checked Then mask = mask & aaMsg(2133, "Folder Names Only", False) & vbLf
        If chkIncludeSubFolders.Checked Then mask = mask & aaMsg(2013, "Include Sub Folders", False) & vbLf
        mask = mask & "//"

        c = New clsWorksheetSchema
        If c.Init("", "", False, True, True) Then
            If chkFoldersOnly.Checked Then
                ' Folder listings have FileCount and FolderCount before Size, so the size and date
                ' columns sit two places further right than in file listings.
                c.FormatColumn(3, xlLocaleFormat("#,##0"))
                c.FormatColumn(4, xlLocaleFormat("#,##0"))
                c.FormatColumn(5, xlLocaleFormat("#,##0"))
                c.FormatColumn(6, xlLocaleFormat("#,##0.00"))
                c.FormatColumn(7, LocaleShortDate & " " & xlLocaleShortTime)
                c.FormatColumn(8, LocaleShortDate & " " & xlLocaleShortTime)
                c.FormatColumn(9, LocaleShortDate & " " & xlLocaleShortTime)
            Else
                c.FormatColumn(3, xlLocaleFormat("#,##0"))
                c.FormatColumn(4, xlLocaleFormat("#,##0.00"))
                c.FormatColumn(5, xlLocaleShortDate & " " & xlLocaleShortTime)
                c.FormatColumn(6, xlLocaleShortDate & " " & xlLocaleShortTime)
                c.FormatColumn(7, xlLocaleShortDate & " " & xlLocaleShortTime)
            End If
            If bAppendOutputToSheet Then
                c.FormatSheet(1, 1, False, mask, False, True, True, True, False)
            Else
                c.FormatSheet(1, 1, True, mask, False, True, True, True, False)
                c.AutoFit()
            End If
            If bAppendOutputToSheet Then
                c.CopySheet(cht, True, True, True, True, True)
            Else
                c.Range("A1").ColumnWidth = 32
            End If
            oResources.SetCurrentSheet("")
        End If

        Dim sortCols As New clsSortColumns
        sortCols.Add(1, 1, "", "")
        sortCols.Add(2, 1, "", "")
        ' Only folder listings are sorted. File rows in non-tabular mode have no path and depend
        ' on following their directory row, so sorting by column 1 then column 2 would separate
        ' them.
        If chkFoldersOnly.Checked Then
            If c.Init("", "", False, True, True) Then c.Sort(sortCols, False, Nothing, False)
        End If

        xlScreenRefresh(True, False, False)

        StatusDone()
        EmitScript()

        oResources.SetCurrentSheet("")

        xlAddinStatus = 3

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Function AddDotIfMissing(fileName As String) As String
        ' Names with no dot get a trailing dot so masks that need one still match them. Example:
        ' "README" becomes "README.", which matches "*.*" (".*\..*").
        If InStr(1, fileName, ".", vbTextCompare) = 0 Then fileName = fileName & "."
        AddDotIfMissing = fileName
    End Function

    Private Function TestFileMask(sFileName As String, fileMaskRegex As System.Text.RegularExpressions.Regex) As Boolean
        TestFileMask = False
        ' Names starting with "~$" are never listed, whatever the mask.
        If fileMaskRegex.IsMatch(AddDotIfMissing(sFileName)) AndAlso Not sFileName.StartsWith("~$") Then
            TestFileMask = True
        End If
    End Function

    ''' <summary>
    ''' Writes this folder's rows and recurses into subfolders when chkIncludeSubFolders is checked.
    ''' Errors are skipped under Resume Next.
    ''' </summary>
    Private Sub Process(sFolder As String, sMask As String, xlWriter As clsExcelWriter)
        Const PROC = "Process(folder)"

        Dim cells As Object
        Dim fileCount As Integer
        Dim fileMaskRegex As System.Text.RegularExpressions.Regex
        Dim fld As System.IO.DirectoryInfo
        Dim fldrCount As Integer
        Dim mask As String
        Dim totSize As Long
        Dim sStatusText As String

        ' The text is cut at 64 characters before " ..." is added, so long paths are truncated.
        sStatusText = Mid(aaMsg(2036, "Scanning ", False) & sFolder, 1, 64) & " ..."
        UpdateStatusPC(sStatusText, -1, -1, "")
        ' Checked on entry to each folder, so cancelling also stops further recursion.
        If bStatusCancel() Then Exit Sub

        On Error Resume Next

        ' One array per call, reused for every row this call writes.
        cells = xlCreateRangeArray(1, 21)

        ' A mask enclosed in slashes is used as a regular expression as it stands once the slashes
        ' are stripped. Example: "/^a.*x$/" gives "^a.*x$".
        If sMask.StartsWith("/") And sMask.EndsWith("/") Then
            mask = Mid(sMask, 2, Len(sMask) - 2)
            fileMaskRegex = New System.Text.RegularExpressions.Regex(mask)
        Else
            ' Dots are escaped before "*" is expanded; in the other order the "." that "*" turns
            ' into would be escaped too. Example: "*.xls" becomes "*\.xls" and then ".*\.xls".
            ' This pattern has no ^ or $, so it matches anywhere in the name, unlike the one built
            ' in CountFolderFiles.
            mask = Replace(Replace(Replace(sMask, ".", "\."), "*", ".*"), "?", ".")
            fileMaskRegex = New System.Text.RegularExpressions.Regex(mask)
        End If

        ' If the file mask is a grep regular expression enclosed in /'s, then we simply use it
        ' Circumflex and dollar are not supposed to be implicitly at the beginning and end.

        Dim di = New System.IO.DirectoryInfo(sFolder)
        If di Is Nothing Then GoTo exit_sub
        ' two kinds of scan, depending on whether the user just wants folder names
        If chkFoldersOnly.Checked Then
            ' for folders only, a different query
            If FolderLevel(PathOf(di.FullName)) = BaseFolderLevel Then
                ' An error occurs if we try to count the contents of system folders such as
                ' Documents & Settings, HP, Internet, etc.  Thus the On Error Resume Next
                Dim dirSize As Long
                Dim fileCountInFolder As Integer
                Dim fldrCountInFolder As Integer
                dirSize = 0
                fileCountInFolder = 0
                fldrCountInFolder = 0
                ' Without subfolders this is the folder's only row, so CountFolderFiles totals the
                ' whole subtree. With subfolders, each subfolder later gets its own row, so only
                ' the files directly inside are counted. Size and FileCount therefore mean
                ' different things in the two modes.
                If Not chkIncludeSubFolders.Checked Then
                    ' The very simple case.  We just get the non-folder children in the folder and add it
                    ' up.  And for this case we'll put the folder count in its own cell.  (Note that this
                    ' seriously differs from the other cases in our accounting and display.)
                    ' first query the contents.
                    ' file count, directory attributes, size
                    FolderFileCount = 0
                    FolderFileSize = 0
                    FolderCount = 0
                    CountFolderFiles(di.FullName, sMask) ' recursive, just to get counts
                    dirSize = FolderFileSize
                    ' folder stats
                    fileCountInFolder = FolderFileCount
                    fldrCountInFolder = FolderCount
                Else
                    ' Particularly for recursive folder listings, I don't want to recurse both
                    ' from the CountFolderFiles function and from the main Process loop.
                    ' folder attributes
                    Dim attributes = di.Attributes
                    ' file stats
                    For Each file In di.GetFiles()
                        If TestFileMask(file.Name, fileMaskRegex) Then
                            dirSize += file.Length
                            fileCountInFolder += 1
                        End If
                        ' Lets a cancel stop the scan in the middle of a large folder.
                        If bStatusCancel() Then Exit Sub
                    Next

                    ' folder stats
                    fldrCountInFolder = di.GetDirectories().Length
                End If
                ' write the cells so far into the spreadsheet even though there may be an error later
                WriteFolderCells(xlWriter, OutputRow, cells, di, fileCountInFolder, fldrCountInFolder, dirSize)
                OutputRow = OutputRow + 1
                If OutputRow > xlaMaxRows() Then GoTo MaxRows
            End If
        End If ' just folder names

        If Not chkFoldersOnly.Checked Then
            ' write files to .wks command
            If Not chkTabular.Checked Then
                ' write directory name per line
                WriteFileCellsHeader(xlWriter, OutputRow, cells, di)
                OutputRow = OutputRow + 1
                If OutputRow > xlaMaxRows() Then GoTo MaxRows
            End If ' tabular vs directory row
            For Each file In di.GetFiles()
                If TestFileMask(file.Name, fileMaskRegex) Then
                    WriteFileCells(xlWriter, OutputRow, cells, file)
                    OutputRow = OutputRow + 1
                    If OutputRow > xlaMaxRows() Then GoTo MaxRows
                End If
                If bStatusCancel() Then Exit Sub
            Next
        End If ' folders only

        ' Runs in both modes; in file mode it only drives the recursion.
        For Each dir As System.IO.DirectoryInfo In di.GetDirectories()
            ' Clear per subfolder so an error from the previous folder does not suppress this
            ' folder's row at the check below.
            Err.Clear()
            If chkFoldersOnly.Checked Then
                ' The inner loop code was calling CountFolderFiles every time.  GetFileSystemEntries returns
                ' first files then folders.  So this below could have resulted in a totally inefficient 1/2
                ' N-squared algorithm--(N/2) * N?  Holy smoke.  No problem for my directory tree, but seriously
                ' inefficient causing unacceptably slow running on a moderately laiden directory.  In response
                ' to my blog entries, a subscriber suggested developing
                ' a table of folders and sizes and then just summing them at the end, which would wind up being
                ' N*log(N) or something since the table of folders would be log(N)^2.  But it just has not been
                ' my style to use recursion if I can run a loop.  So let's get down to writing something just
                ' as fast but a bit (I hope) more traditional.

                ' An error occurs if we try to count the contents of system folders such as
                ' Documents & Settings, HP, Internet, etc.  Thus the On Error Resume Next
                ' determine size
                Dim dirSize As Long
                Dim fileCountInFolder As Integer
                Dim fldrCountInFolder As Integer
                dirSize = 0
                fileCountInFolder = 0
                fldrCountInFolder = 0
                If Not chkIncludeSubFolders.Checked Then
                    ' The very simple case.  We just get the non-folder children in the folder and add it
                    ' up.  And for this case we'll put the folder count in its own cell.  (Note that this
                    ' seriously differs from the other cases in our accounting and display.)
                    ' first query the contents.
                    ' file count, directory attributes, size
                    FolderFileCount = 0
                    FolderFileSize = 0
                    FolderCount = 0
                    CountFolderFiles(dir.FullName, sMask) ' recursive, just to get counts
                    dirSize = FolderFileSize
                    ' folder stats
                    fileCountInFolder = FolderFileCount
                    fldrCountInFolder = FolderCount
                Else
                    ' Particularly for recursive folder listings, I don't want to recurse both
                    ' from the CountFolderFiles function and from the main Process loop.
                    ' Plus it turns out that I can write this more efficiently if I need all the results.
                    ' In the simple case, the GetFiles() filter pattern does all the work.  But because the
                    ' CountFolderFiles test applies the regular expression to the stub ("." added to the
                    ' file name in order to support the Unix x.* notation), we can't use file mask here.
                    On Error Resume Next
                    Err.Clear()
                    ' first query the file in the folder
                    ' file stats
                    Dim files = dir.GetFiles()
                    For Each file In files
                        If Err.Number <> Nothing Then Exit For
                        If TestFileMask(file.Name, fileMaskRegex) Then
                            dirSize += file.Length
                            fileCountInFolder += 1
                        End If
                        If bStatusCancel() Then Exit Sub
                    Next
                    ' folder stats
                    fldrCountInFolder = dir.GetDirectories().Length
                End If
                ' write the cells so far into the spreadsheet even though there may be an error later
                If Err.Number = Nothing Then
                    WriteFolderCells(xlWriter, OutputRow, cells, dir, fileCountInFolder, fldrCountInFolder, dirSize)
                    OutputRow = OutputRow + 1
                    If OutputRow > xlaMaxRows() Then GoTo MaxRows
                End If
            End If

            On Error Resume Next
            If bStatusCancel() Then Exit Sub

            ' In folders-only mode without subfolders there is no recursion, because
            ' CountFolderFiles already covered the subtree.
            If chkIncludeSubFolders.Checked Then
                Process(dir.FullName, sMask, xlWriter)
                If OutputRow > xlaMaxRows() Then Exit Sub
            End If
        Next

exit_sub:
        Exit Sub

MaxRows:
        jwMsgBox(aaMsg(2037, "Maximum number of rows (", False) & xlaMaxRows() & aaMsg(2038, ") exceeded.", False), True)
        GoTo exit_sub

Err_:
        MsgBoxDebugPrint(aaMsg(2039, "An error occurred analyzing the contents of:", False) & vbLf _
            & sFolder & vbLf _
            & aaMsg(2040, "Error: ", False) & Err.Description & " (" & Err.Number & ")" & vbLf _
            & aaMsg(2134, "The remaining items in the folder will not be imported.", False), vbExclamation + vbOKOnly, Nothing)
        Resume exit_sub
    End Sub
    ''' <summary>
    ''' Adds file count, matched size and nested folder count for a whole subtree into the class
    ''' fields. The caller must zero them first.
    ''' </summary>
    Private Sub CountFolderFiles(sFolder As String, mask As String)
        Const PROC = "CountFolderFiles"

        Dim fld As System.IO.DirectoryInfo
        Dim sStatusText As String
        Dim fileMaskRegex As System.Text.RegularExpressions.Regex

        sStatusText = Mid(aaMsg(2036, "Scanning ", False) & sFolder, 1, 64) & " ..."
        UpdateStatusPC(sStatusText, -1, -1, "")
        ' Checked once per folder only, not per file.
        If bStatusCancel() Then Exit Sub

        On Error Resume Next

        ' Other file masks get mapped to regular expressions: dot is real dot, asterisk is zero or more any
        ' characters, question mark is a single character.  Since we have to wrap it with ^ and $ to guarantee
        ' a complete match, we can't simply use grep with both a directory option and a file mask option.
        fileMaskRegex = New System.Text.RegularExpressions.Regex( _
                "^" _
              & Replace(Replace(Replace(mask, ".", "\."), "*", ".*"), "?", ".") _
              & "$")

        Err.Clear()
        Dim di = New System.IO.DirectoryInfo(sFolder)
        ' stats for the files (and directories) immediately contained in the folder
        For Each file In di.GetFiles()
            If Err.Number <> Nothing Then
                FolderFileCount += 1
            ElseIf TestFileMask(file.Name, fileMaskRegex) Then
                FolderFileCount += 1
                FolderFileSize += file.Length
            End If
        Next
        ' Subfolders are recursed only if reading this folder's files raised no error.
        If Err.Number = Nothing Then
            ' stats for the folders (and all recursively)
            For Each dir As System.IO.DirectoryInfo In di.GetDirectories()
                CountFolderFiles(dir.FullName, mask)   ' recurse
                ' Counts every folder in the subtree, not just direct children. Example: A holding
                ' B, with B holding C, gives 2 for A.
                FolderCount += 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' OutputRow here is a ByVal parameter that hides the field; the caller advances the field.
    ''' </summary>
    Private Sub WriteFolderCells(xlWriter As clsExcelWriter, OutputRow As Integer, cells As Object, fld As System.IO.DirectoryInfo, fileCount As Integer, fldrCount As Integer, totSize As Long)
        Dim i As Integer

        On Error Resume Next

        ' The cells array is reused for every row, so all 19 slots are cleared first. Without
        ' this, a value skipped by an error would keep the previous row's value.
        For i = 1 To 19
            cells(1, i) = sSTR_EMPTY
        Next i

        ' Path
        cells(1, 1) = PathOf(fld.FullName)
        'Name
        If bExcelNonEnglishFunctions Then
            cells(1, 2) = fld.Name
        Else
            cells(1, 2) = "=" & xlHyperlinkExpression(fld.FullName, fld.Name)
        End If
        ' FileCount
        cells(1, 3) = Format(fileCount)
        ' FolderCount
        cells(1, 4) = Format(fldrCount)
        ' Size
        cells(1, 5) = Format(totSize)
        ' SizeMB
        cells(1, 6) = Format(totSize / 2 ^ 20)
        ' DateCreated
        cells(1, 7) = CStr(fld.CreationTime)
        ' DateLastAccessed
        cells(1, 8) = CStr(fld.LastAccessTime)
        ' DateLastModified
        cells(1, 9) = CStr(fld.LastWriteTime)
        ' Type
        cells(1, 10) = sSTR_EMPTY
        ' Normal
        cells(1, 11) = AttribMask(128, fld.Attributes)
        ' ReadOnly
        cells(1, 12) = AttribMask(1, fld.Attributes)
        ' Hidden
        cells(1, 13) = AttribMask(2, fld.Attributes)
        ' System
        cells(1, 14) = AttribMask(4, fld.Attributes)
        ' Directory
        cells(1, 15) = AttribMask(16, fld.Attributes)
        ' Archive
        cells(1, 16) = AttribMask(32, fld.Attributes)
        ' Alias
        cells(1, 17) = AttribMask(1024, fld.Attributes)
        ' Compressed
        cells(1, 18) = AttribMask(2048, fld.Attributes)
        ' Level
        cells(1, 19) = FolderLevel(PathOf(fld.FullName))

        ' Errors while filling cells are ignored and leave that cell blank. From here on, an error
        ' in the write is not covered by this procedure's Resume Next.
        On Error GoTo 0

        xlWriter.WriteRowFromCells(OutputRow, 1, cells, 19)

    End Sub
    ''' <summary>
    ''' Writes one 17-column file row. Path is filled only in tabular mode.
    ''' </summary>
    Private Sub WriteFileCells(xlWriter As clsExcelWriter, OutputRow As Integer, cells As Object, sFile As System.IO.FileInfo)
        Dim i As Integer

        On Error Resume Next

        For i = 1 To 17
            cells(1, i) = sSTR_EMPTY
        Next i

        ' Path
        If chkTabular.Checked Then
            cells(1, 1) = PathOf(sFile.FullName)
        Else
            cells(1, 1) = sSTR_EMPTY ' it's elsewhere in the tree
        End If
        'Name
        cells(1, 2) = "=" & xlHyperlinkExpression(sFile.FullName, sFile.Name)
        ' Size
        cells(1, 3) = Format(sFile.Length)
        ' SizeMB
        cells(1, 4) = Format(sFile.Length / 2 ^ 20)
        ' DateCreated
        cells(1, 5) = CStr(sFile.CreationTime)
        ' DateLastAccessed
        cells(1, 6) = CStr(sFile.LastAccessTime)
        ' DateLastModified
        cells(1, 7) = CStr(sFile.LastWriteTime)
        ' Type
        cells(1, 8) = sSTR_EMPTY
        ' Normal
        cells(1, 9) = AttribMask(128, sFile.Attributes)
        ' ReadOnly
        cells(1, 10) = AttribMask(1, sFile.Attributes)
        ' Hidden
        cells(1, 11) = AttribMask(2, sFile.Attributes)
        ' System
        cells(1, 12) = AttribMask(4, sFile.Attributes)
        ' Directory
        cells(1, 13) = AttribMask(16, sFile.Attributes)
        ' Archive
        cells(1, 14) = AttribMask(32, sFile.Attributes)
        ' Alias
        cells(1, 15) = AttribMask(1024, sFile.Attributes)
        ' Compressed
        cells(1, 16) = AttribMask(2048, sFile.Attributes)
        ' Level
        cells(1, 17) = FolderLevel(PathOf(sFile.FullName))

        On Error GoTo 0

        xlWriter.WriteRowFromCells(OutputRow, 1, cells, 17)

    End Sub
    ''' <summary>
    ''' Writes the directory row that comes before a folder's files in non-tabular mode. The
    ''' hyperlinked full path goes in column 1 and the name and size columns stay blank.
    ''' </summary>
    Private Sub WriteFileCellsHeader(xlWriter As clsExcelWriter, OutputRow As Integer, cells As Object, fld As System.IO.DirectoryInfo)
        Dim i As Integer

        ' The array is shared with file rows, so it is cleared before the new values are written.
        For i = 1 To 17
            cells(1, i) = sSTR_EMPTY
        Next i
        On Error Resume Next
        ' Path
        cells(1, 1) = "=" & xlHyperlinkExpression(fld.FullName, fld.FullName)
        ' Name
        cells(1, 2) = sSTR_EMPTY
        ' Size
        cells(1, 3) = sSTR_EMPTY
        ' SizeMB
        cells(1, 4) = sSTR_EMPTY
        ' DateCreated
        cells(1, 5) = CStr(fld.CreationTime)
        ' DateLastAccessed
        cells(1, 6) = CStr(fld.LastAccessTime)
        ' DateLastModified
        cells(1, 7) = CStr(fld.LastWriteTime)
        ' Type
        cells(1, 8) = sSTR_EMPTY
        ' Normal
        cells(1, 9) = AttribMask(128, fld.Attributes)
        ' ReadOnly
        cells(1, 10) = AttribMask(1, fld.Attributes)
        ' Hidden
        cells(1, 11) = AttribMask(2, fld.Attributes)
        ' System
        cells(1, 12) = AttribMask(4, fld.Attributes)
        ' Directory
        cells(1, 13) = AttribMask(16, fld.Attributes)
        ' Archive
        cells(1, 14) = AttribMask(32, fld.Attributes)
        ' Alias
        cells(1, 15) = AttribMask(1024, fld.Attributes)
        ' Compressed
        cells(1, 16) = AttribMask(2048, fld.Attributes)
        ' Level
        cells(1, 17) = FolderLevel(PathOf(fld.FullName))

        On Error GoTo 0

        xlWriter.WriteRowFromCells(OutputRow, 1, cells, 17)

    End Sub
    Private Sub cmdSettings_Click(sender As System.Object, e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub
    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "cmbSpecial", True)
    End Sub
    ''' <summary>
    ''' Records form load, control values and a Done click, so that replaying the script repeats
    ''' this import. gMacroRecord is on only while the steps are emitted.
    ''' </summary>
    Private Sub EmitScript()
        gMacroRecord = True
        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")
        Dim controlNames As String = "cmbSpecial"
        ScriptEmitFormControls(Me, controlNames, False)
        ScriptEmitButtonClick("Done")

        gMacroRecord = False
        ScriptEmitFinit("", False)
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub

    ''' <summary>
    ''' Folder-only and tabular output exclude each other. Clearing chkTabular fires its handler,
    ''' which only re-enables this box, so the two handlers do not loop.
    ''' </summary>
    Private Sub chkFoldersOnly_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkFoldersOnly.CheckedChanged
        If chkFoldersOnly.Checked Then
            chkTabular.Checked = False
            chkTabular.Enabled = False
        Else
            chkTabular.Enabled = True
        End If
    End Sub

    Private Sub cmbSpecial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSpecial.SelectedIndexChanged
        ' Index 0 is the caption, so choosing it leaves the path alone.
        If cmbSpecial.SelectedIndex > 0 Then
            txtPath.Text = GetSpecialFolder(SpecialIDL(cmbSpecial.SelectedIndex))
        End If
    End Sub

    Private Sub cmdBrowseForFolder_Click(sender As Object, e As EventArgs) Handles cmdBrowseForFolder.Click
        Dim sFolder As String = SelectFolder(txtPath.Text, "")
        If sFolder <> sSTR_EMPTY Then txtPath.Text = sFolder
    End Sub

    ' check for the specified attribute and return 1 (true) for success
    Private Function AttribMask(mask As Integer, Attributes As Integer) As Integer
        AttribMask = 0
        If mask = 0 Then
            If Attributes = 0 Then AttribMask = 1
        ElseIf (Attributes And mask) <> 0 Then
            AttribMask = 1
        End If
    End Function

    ''' <summary>
    ''' Mirror of chkFoldersOnly_CheckedChanged; each box clears and disables the other.
    ''' </summary>
    Private Sub chkTabular_CheckedChanged(sender As Object, e As EventArgs) Handles chkTabular.CheckedChanged
        If chkTabular.Checked Then
            chkFoldersOnly.Checked = False
            chkFoldersOnly.Enabled = False
        Else
            chkFoldersOnly.Enabled = True
        End If
    End Sub
End Class
