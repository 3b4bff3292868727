''' <summary>
''' Shared helpers for the add-in's forms: they force garbage collection, look up localized messages
''' with a fallback, write indented debug logs, check admin rights and swap in a staged updater.
''' They also turn six group/sort combo boxes into a sort-key object and remember each list or combo
''' box's last choice. The remember helpers store a control's text under a "ColumnsMRU" setting
''' keyed by form and control name, and the Get functions map that text back to an item index.
''' GetMostRecentGroupComboboxIndices fills the same six combo boxes that CheckAndSetGroupFields
''' later validates. DebugPrint keeps DebugPrintLevel and LastDebugPrint across calls so nested
''' "Begin:"/"End:" messages indent.
''' </summary>
Module modUtils
    ''' <summary>
    ''' Current indent depth for DebugPrint. It rises after any message containing "Begin:", falls
    ''' before any containing "End:", and is clamped at zero.
    ''' </summary>
    Public DebugPrintLevel As Integer = 0

    ''' <summary>
    ''' Runs two collect-and-wait passes, so objects released by finalizers in the first pass can be
    ''' reclaimed in the second. Any exception is shown in a message box rather than raised.
    ''' </summary>
    Public Sub jwGC()
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            MsgBox("Exception in jwGC(): " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' An ID of -1 skips the lookup and returns dfltMsg as is.
    ''' </summary>
    Public Function aaMsg(ByVal msgID As Integer, Optional ByVal dfltMsg As String = "", Optional ByVal bForceLookup As Boolean = False) As String
        If msgID = -1 Then
            aaMsg = dfltMsg
            Exit Function
        End If

        ' Lookup errors are suppressed and leave the result empty, so the empty check below
        ' supplies dfltMsg instead.
        On Error Resume Next
        aaMsg = oLanguage.MessageText(CStr(msgID))
        On Error GoTo 0
        If aaMsg = "" Then
            aaMsg = dfltMsg
        End If
    End Function

    ''' <summary>
    ''' Whole-second Timer value taken at the last DebugPrint; zero means no message has been
    ''' printed yet.
    ''' </summary>
    Private LastDebugPrint As Integer

    Public Sub DebugPrintVBIDE(ByVal msg As String)
        If bVBIDE Then
            DebugPrint(msg)
        End If
    End Sub
    ''' <summary>
    ''' Writes a timestamped, indented line to DebugLogFile, opening it in append mode and closing
    ''' it on every call so each line reaches disk. It does nothing unless bDebugPrint is set.
    ''' </summary>
    Sub DebugPrint(ByVal msg As String)
        If bDebugPrint = False Then
            Exit Sub
        End If

        Dim bLogToFile As Boolean
        Dim s As String
        Dim sIndent As String

        Dim theFile As IO.StreamWriter = Nothing
        ' If the log file cannot be opened, the sub exits before touching DebugPrintLevel, so
        ' Begin/End nesting is not counted for that message.
        On Error Resume Next
        If DebugLogFile <> "" Then
            bLogToFile = True
            theFile = New IO.StreamWriter(DebugLogFile, True)

            If Err.Number Then
                Exit Sub
            End If
        End If
        Dim elapsedTimeInSeconds As Integer
        If LastDebugPrint = 0 Then
            elapsedTimeInSeconds = 0
        Else
            elapsedTimeInSeconds = Timer - LastDebugPrint
        End If
        LastDebugPrint = Timer
        ' General date format for Now, followed by seconds since midnight to four decimals.
        s = Format(Now, "") & " " & Format(Timer, "#.0000")
        ' Decrementing before the line is built puts an "End:" line at the same indent as its
        ' "Begin:" line. For example, "Begin: X" prints at level 0 and raises the level to 1;
        ' "End: X" drops it back to 0 before printing.
        If InStr(1, msg, "End:", CompareMethod.Text) Then
            DebugPrintLevel = DebugPrintLevel - 1
            If DebugPrintLevel < 0 Then
                DebugPrintLevel = 0
            End If
        End If

        If DebugPrintLevel > 0 Then
            ' Two spaces per level, so level 3 gives six spaces.
            sIndent = Space(DebugPrintLevel * 2)
            s = s & " " & sIndent & msg

        Else
            s = s & " " & msg
        End If


        If bLogToFile Then
            theFile.WriteLine(THISAPPABBREV & ":" & s)
        End If

        ' Incrementing after the write keeps the "Begin:" line itself at the outer level and
        ' indents only what follows.
        If InStr(1, msg, "Begin:", CompareMethod.Text) Then
            DebugPrintLevel = DebugPrintLevel + 1
        End If

        If bLogToFile Then
            theFile.Close()
        End If

    End Sub

    ''' <summary>
    ''' Starts at True, so if the native call throws, the caller is told the user is an admin.
    ''' </summary>
    Public Function IsAdmin() As Boolean
        Dim ret As Boolean = True
        Try
            ret = (x3264.IsUserAnAdmin() = 1)
        Catch ex As Exception
        End Try
        IsAdmin = ret
    End Function

    Public Sub UpdateUpdateExe()
        Dim fnUpdate As String
        Dim fSource As String
        Dim sffnDir As String
        fSource = PathAppend(AppPath, "temp\update.exe", "", "")
        sffnDir = PathAppend(AppPath, "temp", "", "")
        fnUpdate = PathAppend(AppPath, "update.exe", "", "")
        If isFile(fSource) Then
            Try
                FileCopy(fSource, fnUpdate)
                Kill(fSource)
                RmDir(sffnDir)
                xlAddinReset()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads up to six group columns and their descending options from a late-bound form and loads
    ''' them into Keys. It returns True only when the selection passes every check; on any rejection
    ''' a message is shown, False is returned and Keys.nKeys still holds the leading count.
    ''' </summary>
    Public Function CheckAndSetGroupFields(ByVal frm As Object, ByRef Keys As clsSortColumns, ByRef wksSchema As clsWorksheetSchema, _
                                           Optional ByVal bAllowGaps As Boolean = False, Optional ByVal bCountOnly As Boolean = False) As Boolean
        Dim ret As Boolean = False
        Dim bFoundGap As Boolean = False
        Dim i, j, ng As Integer
        ' Index 0 is unused; levels are 1 to 6.
        Dim sortCols(6) As String
        ng = 0
        Keys.nKeys = ng
        sortCols(1) = frm.cmbPSortCol.Text
        ' Forms with fewer than six levels throw here; the unread entries stay Nothing, which VB
        ' compares equal to "", so they count as empty.
        Try
            sortCols(2) = frm.cmbSSortCol.Text
            sortCols(3) = frm.cmbTSortCol.Text
            sortCols(4) = frm.cmb4SortCol.Text
            sortCols(5) = frm.cmb5SortCol.Text
            sortCols(6) = frm.cmb6SortCol.Text
        Catch ex As Exception
        End Try
        For i = 1 To 6
            ' The localized "None" entry is treated the same as no selection.
            If sortCols(i) = aaMsg(1771, "None") Then
                sortCols(i) = ""
            End If
        Next
        For i = 1 To 6
            If sortCols(i) = "" Then
                Exit For
            End If
        Next
        ' ng counts only the leading non-empty levels. With P and S set and T empty, the loop
        ' stops at i=3, giving ng=2; with all six set it ends at i=7, giving 6.
        ng = i - 1
        Keys.nKeys = ng
        ' Count-only callers get Keys.nKeys set and a False return without any validation.
        If bCountOnly Then
            'leave here
            GoTo CleanUp
        ElseIf bAllowGaps Then
            For i = 1 To 6
                If sortCols(i) <> "" Then
                    Exit For
                End If
            Next
            If i > 6 Then  'never found any group selectors
                jwMsgBox(aaMsg(2576, "You must select at least one group column."), True)
                GoTo CleanUp
            End If
        ElseIf sortCols(1) = "" Then 'make sure there is a first group
            jwMsgBox(aaMsg(2364, "You have not selected a primary group column."), True)
            GoTo CleanUp
        End If
        ' Empty levels are skipped, so several blanks do not count as duplicates.
        For i = 1 To 6
            If sortCols(i) <> "" Then
                For j = 1 To 6
                    If ((j <> i) And (sortCols(i) = sortCols(j))) Then
                        jwMsgBox(aaMsg(2366, "You must choose a different column for each group level."), True)
                        GoTo CleanUp
                    End If
                Next
            End If
        Next
        ' Finds the first empty level among 1 to 5 and rejects any later filled one. With levels 1
        ' and 2 set, 3 empty and 4 set, i=3 and j=4 triggers the message. If levels 1 to 5 are all
        ' set, i reaches 6 and there is nothing to check.
        If bAllowGaps = False Then  'make sure there are no gaps
            For i = 1 To 5
                If sortCols(i) = "" Then Exit For
            Next
            If i < 6 Then
                For j = i To 6
                    If sortCols(j) <> "" Then
                        jwMsgBox(aaMsg(2577, "You must select a contiguous set of group columns."), True)
                        GoTo CleanUp
                    End If
                Next
            End If

        End If
        ' Every level's order value starts at 1; it is set to 2 below when that level's ...SortD
        ' option is checked.
        For i = 1 To 6
            Keys(i) = 1
        Next
        For j = 1 To ng
            Keys.KeyNames(j) = sortCols(j)
            Keys.ColumnNo(j) = wksSchema.ColumnNumber(sortCols(j), True)
            Keys(j) = 1
        Next
        ' A missing option control stops the remaining order settings here, but the function still
        ' returns True.
        Try
            If frm.optPSortD.Checked = True Then
                Keys(1) = 2
            End If
            If ng >= 2 Then
                If frm.optSSortD.Checked = True Then
                    Keys(2) = 2
                End If
            End If
            If ng >= 3 Then
                If frm.optTSortD.Checked = True Then
                    Keys(3) = 2
                End If
            End If
            If ng >= 4 Then
                If frm.opt4SortD.Checked = True Then
                    Keys(4) = 2
                End If
            End If
            If ng >= 5 Then
                If frm.opt5SortD.Checked = True Then
                    Keys(5) = 2
                End If
            End If
            If ng >= 6 Then
                If frm.opt6SortD.Checked = True Then
                    Keys(6) = 2
                End If
            End If

        Catch ex As Exception
        End Try
        ret = True
CleanUp:
        CheckAndSetGroupFields = ret

    End Function

    ''' <summary>
    ''' Returns the zero-based index of the item whose text matches the saved text. It returns 0
    ''' when nothing is saved, nothing matches or an error occurs, so the first item is the default.
    ''' </summary>
    Public Function GetMostRecentListboxIndex(ByVal frm As Object, ByVal lb As System.Windows.Forms.ListBox) As Integer
        Dim ret As Integer = 0
        Dim s As String
        Dim i As Integer
        Try
            s = xlaGetSetting("ColumnsMRU", frm.Name & "_" & lb.Name, "", False)
            If s = "" Then
                GoTo CleanUp
            End If
            ' Counts from 1 but indexes with i - 1, because Items is zero-based.
            For i = 1 To lb.Items.Count
                If lb.Items(i - 1).ToString = s Then
                    ret = i - 1
                    GoTo CleanUp
                End If
            Next
        Catch ex As Exception
        End Try
CleanUp:
        GetMostRecentListboxIndex = ret
    End Function

    ''' <summary>
    ''' Stores the current text rather than the index, so the saved choice still matches if the item
    ''' order changes.
    ''' </summary>
    Public Sub SaveMostRecentListboxIndex(ByVal frm As Object, ByVal lb As System.Windows.Forms.ListBox)
        Try
            xlaSaveSetting("ColumnsMRU", frm.Name & "_" & lb.Name, lb.Text)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets all six boxes to their first item, then restores each level only while the level
    ''' before it was restored to an index above 0. A level left on its first item therefore leaves
    ''' all later levels on their first item.
    ''' </summary>
    Public Sub GetMostRecentGroupComboboxIndices(ByVal frm As Object)
        ' Errors are ignored so forms with fewer than six group boxes skip the missing ones.
        On Error Resume Next
        frm.cmbPSortCol.SelectedIndex = 0
        frm.cmbSSortCol.SelectedIndex = 0
        frm.cmbTSortCol.SelectedIndex = 0
        frm.cmb4SortCol.SelectedIndex = 0
        frm.cmb5SortCol.SelectedIndex = 0
        frm.cmb6SortCol.SelectedIndex = 0
        frm.cmbPSortCol.SelectedIndex = GetMostRecentComboboxIndex(frm, frm.cmbPSortCol)
        If frm.cmbPSortCol.SelectedIndex > 0 Then
            frm.cmbSSortCol.SelectedIndex = GetMostRecentComboboxIndex(frm, frm.cmbSSortCol)
            If frm.cmbSSortCol.SelectedIndex > 0 Then
                frm.cmbTSortCol.SelectedIndex = GetMostRecentComboboxIndex(frm, frm.cmbTSortCol)
                If frm.cmbTSortCol.SelectedIndex > 0 Then
                    frm.cmb4SortCol.SelectedIndex = GetMostRecentComboboxIndex(frm, frm.cmb4SortCol)
                    If frm.cmb4SortCol.SelectedIndex > 0 Then
                        frm.cmb5SortCol.SelectedIndex = GetMostRecentComboboxIndex(frm, frm.cmb5SortCol)
                        If frm.cmb5SortCol.SelectedIndex > 0 Then
                            frm.cmb6SortCol.SelectedIndex = GetMostRecentComboboxIndex(frm, frm.cmb6SortCol)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Errors are ignored, so a form without all six combo boxes simply saves the ones it has.
    ''' </summary>
    Public Sub SaveMostRecentGroupComboboxIndices(ByVal frm As Object)
        On Error Resume Next
        SaveMostRecentComboboxIndex(frm, frm.cmbPSortCol)
        SaveMostRecentComboboxIndex(frm, frm.cmbSSortCol)
        SaveMostRecentComboboxIndex(frm, frm.cmbTSortCol)
        SaveMostRecentComboboxIndex(frm, frm.cmb4SortCol)
        SaveMostRecentComboboxIndex(frm, frm.cmb5SortCol)
        SaveMostRecentComboboxIndex(frm, frm.cmb6SortCol)
    End Sub

    ''' <summary>
    ''' Works like GetMostRecentListboxIndex, using the same "ColumnsMRU" form_control key.
    ''' </summary>
    Public Function GetMostRecentComboboxIndex(ByVal frm As Object, ByVal lb As System.Windows.Forms.ComboBox) As Integer
        Dim ret As Integer = 0
        Dim s As String
        Dim i As Integer
        Try
            s = xlaGetSetting("ColumnsMRU", frm.Name & "_" & lb.Name, "", False)
            If s = "" Then
                GoTo CleanUp
            End If
            For i = 1 To lb.Items.Count
                If lb.Items(i - 1).ToString = s Then
                    ret = i - 1
                    GoTo CleanUp
                End If
            Next
        Catch ex As Exception
        End Try
CleanUp:
        GetMostRecentComboboxIndex = ret
    End Function

    ''' <summary>
    ''' Saves the combo box's current text under the key GetMostRecentComboboxIndex reads.
    ''' </summary>
    Public Sub SaveMostRecentComboboxIndex(ByVal frm As Object, ByVal lb As System.Windows.Forms.ComboBox)
        Try
            xlaSaveSetting("ColumnsMRU", frm.Name & "_" & lb.Name, lb.Text)
        Catch ex As Exception
        End Try
    End Sub

End Module
