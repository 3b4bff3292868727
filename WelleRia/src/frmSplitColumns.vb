' Derives new worksheet columns from selected existing ones: leading, trailing or middle
' characters with optional remainders, the year, month, day or weekday of dates, debit and credit
' columns from signed amounts, and words split on a chosen delimiter. Initialize loads the column
' list from wksSchema and fills the delimiter combos. cmdDone_Click validates the checked options
' through the Check functions, which also count the options and set the word delimiters, and then
' runs Spliterate once per checked column. Spliterate reads the source column into the shared
' InCells array and dispatches to the Do routines by the schema's column type; each Do routine
' builds an output array with its header in row 1, inserts it right after the source column,
' raises wksSchema.endCol and puts a note on the new header cells. A failed insert sets bError,
' which stops both Spliterate and the column loop, and EmitScript then records the chosen controls
' and the Done click as a script.
Option Explicit On

Public Class frmSplitColumns

    ''' <summary>
    ''' Key shared by the settings menu, EmitSettings and EmitScript, so saved settings and recorded
    ''' scripts address this dialog.
    ''' </summary>
    Private Const SettingsType As String = "SplitColumn"

    ''' <summary>
    ''' Count of checked split options. cmdDone_Click resets it and each Check function whose option
    ''' is checked raises it; if it is still zero after validation, the run is refused.
    ''' </summary>
    Private nOptionsSelected As Integer

    ''' <summary>
    ''' Set by CheckWords from the combo text and read by DoWords, so CheckWords must run before any
    ''' split; WordDelimiterAlt holds an empty string when the alternate combo shows None.
    ''' </summary>
    Private WordDelimiter As Object
    Private WordDelimiterAlt As Object

    '   Columns being split
    Private SplitCols As Object
    ''' <summary>
    ''' SplitCols is 1-based and is rebuilt on every column pass; nSplitCols is the number of
    ''' checked list items.
    ''' </summary>
    Private nSplitCols As Integer

    ''' <summary>
    ''' Two-dimensional block of the source column as read from Range.Value, indexed (row, 1) with
    ''' the header in row 1; InCellsText holds the displayed text of the same cells when needed.
    ''' Both are cleared at the end of each Spliterate call.
    ''' </summary>
    Private InCells As Object
    Private InCellsText As Object
    Private OutCells As Object
    ''' <summary>
    ''' Set by a Do routine when a column insert fails; Spliterate then skips its remaining options
    ''' and cmdDone_Click stops looping over columns.
    ''' </summary>
    Private bError As Boolean

    Private nRequiredFields As Integer
    Private RequiredFields As Object

    Private Initializing As Boolean = True

    Public Function Initialize() As Boolean

        '
        '   Resize the column array to the maximum number of worksheet columns.
        '
        ReDim SplitCols(xlaMaxCols)

        ' Both adFormInitialize and wksSchema.Init must succeed; wksSchema supplies the data
        ' columns, endRow and column types used by every later step.
        If Not adFormInitialize(Me, True) Then Return False
        If Not wksSchema.Init("", "", False, False, True) Then Return False

        bError = False

        lstColumns.Items.Clear()

        Dim i As Integer

        ' The list is only for display and selection, because cmdDone_Click maps checked items
        ' back to column numbers by name through ColumnNumber.
        For i = 1 To wksSchema.nDataCols
            lstColumns.Items.Add(wksSchema.ColumnName(i, False))
        Next

        ' All option inputs start disabled; the CheckedChanged handlers enable each group while
        ' its checkbox is ticked.
        EnableLeft(False)
        EnableRight(False)
        EnableMid(False)
        EnableYear(False)
        EnableMonth(False)
        EnableDay(False)
        EnableDow(False)
        EnableWords(False)
        EnableDebitCredit(False)

        ' Named entries come first, then one Chr(n) entry for every code from 1 to 255; CheckWords
        ' turns the selected text back into a character.
        cmbWordDelim.Items.Clear()
        cmbWordDelim.Items.Add("Space")
        cmbWordDelim.Items.Add(",")
        cmbWordDelim.Items.Add(".")
        cmbWordDelim.Items.Add("/")
        cmbWordDelim.Items.Add("\")
        cmbWordDelim.Items.Add("|")
        cmbWordDelim.Items.Add("?")
        cmbWordDelim.Items.Add("@")
        cmbWordDelim.Items.Add("!")
        cmbWordDelim.Items.Add("~")
        cmbWordDelim.Items.Add("'")
        cmbWordDelim.Items.Add("`")
        cmbWordDelim.Items.Add("#")
        cmbWordDelim.Items.Add("$")
        cmbWordDelim.Items.Add("%")
        cmbWordDelim.Items.Add("^")
        cmbWordDelim.Items.Add("&")
        cmbWordDelim.Items.Add("*")
        cmbWordDelim.Items.Add(":")
        cmbWordDelim.Items.Add(";")
        cmbWordDelim.Items.Add(">")
        cmbWordDelim.Items.Add("<")
        cmbWordDelim.Items.Add("=")
        cmbWordDelim.Items.Add("-")
        cmbWordDelim.Items.Add("_")

        For i = 1 To 255
            cmbWordDelim.Items.Add("Chr(" & i & ")")
        Next i

        cmbWordDelim.SelectedIndex = 0

        cmbWordDelimAlt.Items.Clear()
        '       Indicates that no alternate delimiter is to be used
        cmbWordDelimAlt.Items.Add(aaMsg(1771, "None", False))
        ' The alternate list repeats every primary entry after its None entry, so its indexes run
        ' one higher than the primary list's.
        For i = 0 To cmbWordDelim.Items.Count - 1
            cmbWordDelimAlt.Items.Add(cmbWordDelim.Items.Item(i).ToString)
        Next
        cmbWordDelimAlt.SelectedIndex = 0

        nOptionsSelected = 0

        Initializing = False
        Return True
    End Function

    ''' <summary>
    ''' Cancel and Done both close the form, so both reach adFormDispose here.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the whole split: guards, validation, the per-column work, moving the cursor and
    ''' recording the script, then closes with OK.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim i As Integer
        Dim j As Integer
        Dim jwLoopVar1 As Integer

        If Not wksSchema.IsSheetOpen() Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If

        If lstColumns.CheckedItems.Count <= 0 Then
            jwMsgBox(aaMsg(2325, "You have not selected any columns.", False), True)
            Exit Sub
        End If

        ' Reset before the checks so that pressing Done again after a failed check does not count
        ' the options twice.
        nOptionsSelected = 0

        If Not CheckLeft() Then Exit Sub
        If Not CheckRight() Then Exit Sub
        If Not CheckMid() Then Exit Sub
        If Not CheckDebits() Then Exit Sub
        If Not CheckYear() Then Exit Sub
        If Not CheckMonth() Then Exit Sub
        If Not CheckDay() Then Exit Sub
        If Not CheckDow() Then Exit Sub
        ' CheckWords must pass before Spliterate runs, since it is what sets WordDelimiter and
        ' WordDelimiterAlt.
        If Not CheckWords() Then Exit Sub

        If nOptionsSelected = 0 Then
            jwMsgBox(aaMsg(2326, "You have not checked any split options.", False), True)
            Exit Sub
        End If

        nSplitCols = lstColumns.CheckedItems.Count
        ' The dialog is hidden and screen refresh turned off while columns are inserted;
        ' xlAddinStatus is 2 during the work and 3 after it.
        Me.Hide()
        xlScreenRefresh(False, False, False)
        xlAddinStatus = 2

        For i = 1 To nSplitCols
            j = 0
            ' SplitCols is rebuilt by name on each pass because the previous pass inserted columns
            ' and wksSchema.Init renumbered them; numbers taken once before the loop would point
            ' at the wrong columns after the first split. Only SplitCols(i) is used in the pass.
            For jwLoopVar1 = 0 To lstColumns.Items.Count - 1
                If lstColumns.GetItemChecked(jwLoopVar1) Then
                    j = j + 1
                    SplitCols(j) = wksSchema.ColumnNumber(lstColumns.Items.Item(jwLoopVar1).ToString, True)
                End If
            Next
            ' Progress is Int(i * 100 / nSplitCols) + 1, so with two columns the passes report 51
            ' and 101.
            UpdateStatus(aaMsg(2327, "Splitting ", False) & wksSchema.sSheetName, aaMsg(2327, "Splitting ", False) & wksSchema.ColumnName(SplitCols(i), False), Int(i * 100 / nSplitCols) + 1)
            Spliterate(i)
            ' Re-reading the schema picks up the inserted columns and the new endCol before the
            ' next pass; a failed re-read ends the loop just as bError does.
            If Not wksSchema.Init("", "", False, False, True) Then Exit For
            If bError Then Exit For
        Next

        ' Selects row 1 of the first split column, using its number as rebuilt in the last pass.
        AddinModule.ExcelApp.Goto("R1C" & SplitCols(1), True)

        ' The script is recorded even when a pass stopped on bError.
        EmitScript()

        xlAddinStatus = 3
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    ''' <summary>
    ''' Writes this dialog's current settings to the given file under SettingsType.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub

    ''' <summary>
    ''' Processes one column, SplitCols(i), against every checked option. Date columns (type 3) take
    ''' only the date options; every other type takes Left, Right, Mid and Debits, and type 1 also
    ''' takes Words. On Error Resume Next lets a failing step fall through to the next one.
    ''' </summary>
    Private Sub Spliterate(ByVal i As Integer)

        On Error Resume Next

        Dim Target As Microsoft.Office.Interop.Excel.Range
        Dim sTargetRange As String
        Dim v As Object
        Dim nRowsPerStatus As Integer
        Dim nRow As Integer

        '   Set up the input and output arrays
        sTargetRange = xlMakeColumnRange(SplitCols(i), 1, wksSchema.endRow)
        InCells = wksSchema.Sheet.Range(sTargetRange).Value

        ' xlaStatusFrequency sets how many rows pass between progress updates in the text copy
        ' below.
        nRowsPerStatus = xlaStatusFrequency(wksSchema.endRow)

        ' For type 2 columns the character options work on what Excel displays: each cell's Text
        ' is copied, so a formatted value is cut as shown rather than as its stored value.
        If wksSchema.iColTypes(SplitCols(i)) = 2 Then
            If chkLeft.Checked Or chkRight.Checked Or chkMid.Checked Then
                Target = wksSchema.Sheet.Range(sTargetRange)
                v = xlCreateRangeArray(wksSchema.endRow, 1)
                UpdateStatusPC(aaMsg(2327, "Splitting ", False) & wksSchema.sSheetName & " / " & wksSchema.ColumnName(SplitCols(i), False), 0, wksSchema.endRow, aaMsg(3010, " cells processed", False))
                For nRow = 2 To wksSchema.endRow
                    v(nRow, 1) = Target.Cells(nRow, 1).Text
                    If (nRow Mod nRowsPerStatus = 0) Then
                        UpdateStatusPC(aaMsg(2327, "Splitting ", False) & wksSchema.sSheetName & " / " & wksSchema.ColumnName(SplitCols(i), False), nRow, wksSchema.endRow, aaMsg(3010, " cells processed", False))
                    End If
                Next
                Target = Nothing
                ' Row 1 keeps the raw header, so the messages built from InCells(1, 1) are the
                ' same whichever array is in use.
                v(1, 1) = InCells(1, 1)
                InCellsText = v
            End If
        End If

        ' Date columns run the four date options in order and then jump past the text and debit
        ' options; the type 1 test at SplitExit is false for them, so Words is skipped too.
        If wksSchema.iColTypes(SplitCols(i)) = 3 Then
            If chkYear.Checked Then DoYear(i)
            If bError Then GoTo SplitDone
            If chkMonth.Checked Then DoMonth(i)
            If bError Then GoTo SplitDone
            If chkDay.Checked Then DoDay(i)
            If bError Then GoTo SplitDone
            If chkDow.Checked Then DoDow(i)
            If bError Then GoTo SplitDone
            GoTo SplitExit
        End If

        ' For the character options InCells points at the displayed text while v keeps the raw
        ' values; the raw values are put back before DoDebits, so debits and credits use the
        ' stored numbers.
        If InCellsText IsNot Nothing Then
            v = InCells
            InCells = InCellsText
        End If
        ' Each option inserts at the column right after the source, so a later option's output
        ' lands between the source and an earlier option's output; with Left and Right both
        ' checked, Right ends up first.
        If chkLeft.Checked Then DoLeft(i, chkLeftRemainder.Checked)
        If bError Then GoTo SplitDone
        If chkRight.Checked Then DoRight(i, chkRightRemainder.Checked)
        If bError Then GoTo SplitDone
        If chkMid.Checked Then DoMid(i)
        If bError Then GoTo SplitDone
        If InCellsText IsNot Nothing Then InCells = v
        ' DoDebits runs for every column type except dates.
        If chkDebits.Checked Then DoDebits(i)
        If bError Then GoTo SplitDone

SplitExit:

        If wksSchema.iColTypes(SplitCols(i)) = 1 Then
            If chkWords.Checked Then DoWords(i)
            If bError Then GoTo SplitDone
        End If

SplitDone:

        ' Clearing both arrays keeps the next pass from seeing this column's text copy, since the
        ' swap above depends on InCellsText being set.
        InCells = Nothing
        InCellsText = Nothing

    End Sub

    ''' <summary>
    ''' Builds one column of the first characters of each cell and, when bRemainder is set, a second
    ''' column of what follows them. A negative count, which CheckLeft lets through, means all but
    ''' that many trailing characters.
    ''' </summary>
    Private Sub DoLeft(ByVal i As Integer, ByVal bRemainder As Boolean)
        Dim v As Object
        Dim vRemainder As Object = Nothing
        Dim sMsg As String
        Dim nCtr As Long
        Dim n As Integer
        Dim nSplitChars As Integer

        v = xlCreateRangeArray(wksSchema.endRow, 1)

        If bRemainder Then vRemainder = xlCreateRangeArray(wksSchema.endRow, 1)
        nSplitChars = jwIntVal(txtLeftN.Text)

        ' The header is the source column's name, a dot and the entered suffix.
        v(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtLeft.Text)
        If bRemainder Then vRemainder(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & aaMsg(3160, "Remainder", False)

        On Error Resume Next

        ' With ABCDEF and a count of -2, n is 6 - 2 = 4, so the column gets ABCD and the
        ' remainder, from position 5, gets EF; with a count of 2 they get AB and CDEF.
        For nCtr = 2 To wksSchema.endRow
            If nSplitChars < 0 Then
                n = Len(InCells(nCtr, 1)) + nSplitChars
            Else
                n = nSplitChars
            End If
            ' The leading apostrophe makes Excel store the piece as text, so digits such as 007
            ' keep their zeros and a piece starting with = is not taken as a formula.
            v(nCtr, 1) = "'" & Strings.Left(InCells(nCtr, 1), n)
            If bRemainder Then vRemainder(nCtr, 1) = "'" & Mid(InCells(nCtr, 1), n + 1)
        Next

        ' The main column goes at SplitCols(i) + 1 and the remainder right after it at + 2; endCol
        ' is raised only for an insert that succeeds.
        If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 1, 1, wksSchema.endRow, v, "") Then
            bError = True
            jwMsgBox(aaMsg(2328, "Worksheet column count exceeded.", False), True)
        Else
            wksSchema.endCol = wksSchema.endCol + 1
        End If

        If bRemainder Then
            If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 2, 1, wksSchema.endRow, vRemainder, "") Then
                bError = True
                jwMsgBox(aaMsg(2328, "Worksheet column count exceeded.", False), True)
            Else
                wksSchema.endCol = wksSchema.endCol + 1
            End If
        End If

        sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
        ' The note records the entered count, not the per-row n, and InCells(1, 1) supplies the
        ' source header.
        sMsg = sMsg & aaMsg(2330, "Left ", False) & nSplitChars & aaMsg(2331, " characters of ", False) & InCells(1, 1) & vbLf
        sMsg = sMsg & "//"
        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 1), sMsg, True)

        If bRemainder Then
            sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
            sMsg = sMsg & aaMsg(3161, "Remainder of Left ", False) & nSplitChars & aaMsg(2331, " characters of ", False) & InCells(1, 1) & vbLf
            sMsg = sMsg & "//"
            xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 2), sMsg, True)
        End If

        v = Nothing
        Exit Sub

    End Sub

    ''' <summary>
    ''' Mirrors DoLeft from the end of each cell; CheckRight keeps the count between 1 and 250.
    ''' </summary>
    Private Sub DoRight(ByVal i As Integer, ByVal bRemainder As Boolean)
        Dim v As Object
        Dim nCtr As Long
        Dim vRemainder As Object = Nothing
        Dim sMsg As String
        Dim n As Integer

        v = xlCreateRangeArray(wksSchema.endRow, 1)

        If bRemainder Then vRemainder = xlCreateRangeArray(wksSchema.endRow, 1)
        n = jwIntVal(txtRightN.Text)

        v(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtRight.Text)
        If bRemainder Then vRemainder(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & aaMsg(3160, "Remainder", False)

        On Error Resume Next

        For nCtr = 2 To wksSchema.endRow
            ' With ABCDEF and n = 2, the column gets EF and the remainder Mid(1, 6 - 2) gives
            ' ABCD. A cell shorter than n makes that length negative, Mid raises an error, and On
            ' Error Resume Next leaves that remainder cell unwritten.
            v(nCtr, 1) = "'" & Strings.Right(InCells(nCtr, 1), n)
            If bRemainder Then vRemainder(nCtr, 1) = "'" & Mid(InCells(nCtr, 1), 1, Len(InCells(nCtr, 1)) - n)
        Next

        If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 1, 1, wksSchema.endRow, v, "") Then
            bError = True
            jwMsgBox(aaMsg(2328, "Worksheet column count exceeded.", False), True)
        Else
            wksSchema.endCol = wksSchema.endCol + 1
        End If

        If bRemainder Then
            If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 2, 1, wksSchema.endRow, vRemainder, "") Then
                bError = True
                jwMsgBox(aaMsg(2328, "Worksheet column count exceeded.", False), True)
            Else
                wksSchema.endCol = wksSchema.endCol + 1
            End If
        End If

        sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
        sMsg = sMsg & aaMsg(2332, "Right ", False) & n & aaMsg(2331, " characters of ", False) & InCells(1, 1) & vbLf
        sMsg = sMsg & "//"
        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 1), sMsg, True)

        If bRemainder Then
            sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
            sMsg = sMsg & aaMsg(3162, "Remainder of Right ", False) & n & aaMsg(2331, " characters of ", False) & InCells(1, 1) & vbLf
            sMsg = sMsg & "//"
            xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 2), sMsg, True)
        End If

        v = Nothing
        Exit Sub
    End Sub

    ''' <summary>
    ''' Extracts a fixed run of characters from a start position in each cell; unlike DoLeft and
    ''' DoRight it adds an apostrophe only when the piece begins with =, and other pieces are
    ''' written as they are.
    ''' </summary>
    Private Sub DoMid(ByVal i As Integer)
        Dim v As Object
        Dim sMsg As String
        Dim n As Integer
        Dim nStartChar As Integer
        Dim nCtr As Integer
        Dim n2 As Integer

        v = xlCreateRangeArray(wksSchema.endRow, 1)

        n = jwIntVal(txtMidN.Text)
        nStartChar = jwIntVal(txtMidStart.Text)

        v(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtMid.Text)

        ' With ABCDEF, start 2 and count 3, Mid$ returns BCD; a start past the end of the cell
        ' gives an empty string.
        For nCtr = 2 To wksSchema.endRow
            If n < 0 Then
                n2 = Len(InCells(nCtr, 1)) + n
            Else
                n2 = n
            End If
            v(nCtr, 1) = Mid$(InCells(nCtr, 1), nStartChar, n2)
            If Strings.Left(v(nCtr, 1), 1) = "=" Then v(nCtr, 1) = "'" & v(nCtr, 1)
        Next

        If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 1, 1, wksSchema.endRow, v, "") Then
            bError = True
            jwMsgBox(aaMsg(2328, "Worksheet cannot exceed 255 columns.", False), True)
        Else
            wksSchema.endCol = wksSchema.endCol + 1
        End If

        v = Nothing

        ' The note gives the count and the start position as entered.
        sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
        sMsg = sMsg & aaMsg(2333, "Middle ", False) & n & aaMsg(2331, " characters of ", False) & InCells(1, 1)
        sMsg = sMsg & aaMsg(2334, " starting at position ", False) & nStartChar & vbLf
        sMsg = sMsg & "//"
        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 1), sMsg, True)

        Exit Sub

    End Sub

    ''' <summary>
    ''' Writes the year of each data cell as a number. jwToDate reports a failed conversion through
    ''' the shared flag bjwToDateConversionError, which becomes -1 in the output.
    ''' </summary>
    Private Sub DoYear(ByVal i As Integer)
        Dim v As Object
        Dim nCtr As Integer
        Dim d As Date
        Dim er As Exception
        Dim sMsg As String

        v = xlCreateRangeArray(wksSchema.endRow, 1)

        v(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtYear.Text)

        For nCtr = 2 To wksSchema.endRow
            Try
                d = jwToDate(InCells(nCtr, 1))
                ' An exception in the loop is caught per row, so one bad cell leaves only that row
                ' unwritten and the loop continues.
                If bjwToDateConversionError Then
                    v(nCtr, 1) = -1
                Else
                    v(nCtr, 1) = Year(d)
                End If
            Catch er
            End Try
        Next

        If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 1, 1, wksSchema.endRow, v, "") Then
            bError = True
            jwMsgBox(aaMsg(2328, "Worksheet cannot exceed 255 columns.", False), True)
        Else
            wksSchema.endCol = wksSchema.endCol + 1
        End If
        v = Nothing

        sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
        sMsg = sMsg & aaMsg(2335, "Year of ", False) & InCells(1, 1) & vbLf
        sMsg = sMsg & "//"
        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 1), sMsg, True)

    End Sub

    ''' <summary>
    ''' Same steps as DoYear but writes the month, 1 to 12, with -1 for cells jwToDate cannot
    ''' convert.
    ''' </summary>
    Private Sub DoMonth(ByVal i As Integer)
        Dim v As Object
        Dim sMsg As String
        Dim nCtr As Integer
        Dim d As Date
        Dim er As Exception

        v = xlCreateRangeArray(wksSchema.endRow, 1)

        v(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtMonth.Text)

        For nCtr = 2 To wksSchema.endRow
            Try
                d = jwToDate(InCells(nCtr, 1))
                If bjwToDateConversionError Then
                    v(nCtr, 1) = -1
                Else
                    v(nCtr, 1) = Month(d)
                End If
            Catch er
            End Try
        Next

        If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 1, 1, wksSchema.endRow, v, "") Then
            bError = True
            jwMsgBox(aaMsg(2328, "Worksheet cannot exceed 255 columns.", False), True)
        Else
            wksSchema.endCol = wksSchema.endCol + 1
        End If
        v = Nothing

        sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
        sMsg = sMsg & aaMsg(2336, "Month of ", False) & InCells(1, 1) & vbLf
        sMsg = sMsg & "//"
        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 1), sMsg, True)

    End Sub

    ''' <summary>
    ''' Same steps as DoYear but writes the day of the month, 1 to 31, with -1 for cells jwToDate
    ''' cannot convert.
    ''' </summary>
    Private Sub DoDay(ByVal i As Integer)
        Dim v As Object
        Dim sMsg As String
        Dim nCtr As Integer
        Dim d As Date
        Dim er As Exception

        v = xlCreateRangeArray(wksSchema.endRow, 1)

        v(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtDay.Text)

        For nCtr = 2 To wksSchema.endRow
            Try
                d = jwToDate(InCells(nCtr, 1))
                If bjwToDateConversionError Then
                    v(nCtr, 1) = -1
                Else
                    v(nCtr, 1) = Day(d)
                End If
            Catch er
            End Try
        Next

        If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 1, 1, wksSchema.endRow, v, "") Then
            bError = True
            jwMsgBox(aaMsg(2328, "Worksheet cannot exceed 255 columns.", False), True)
        Else
            wksSchema.endCol = wksSchema.endCol + 1
        End If
        v = Nothing

        sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
        sMsg = sMsg & aaMsg(2337, "Day of ", False) & InCells(1, 1) & vbLf
        sMsg = sMsg & "//"
        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 1), sMsg, True)

    End Sub

    ''' <summary>
    ''' Weekday with Sunday as the first day gives 1 for Sunday through 7 for Saturday. Same
    ''' conversion rules as DoYear.
    ''' </summary>
    Private Sub DoDow(ByVal i As Integer)
        Dim v As Object
        Dim sMsg As String
        Dim nCtr As Integer
        Dim d As Date
        Dim er As Exception

        v = xlCreateRangeArray(wksSchema.endRow, 1)

        v(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtDow.Text)

        For nCtr = 2 To wksSchema.endRow
            Try
                d = jwToDate(InCells(nCtr, 1))
                If bjwToDateConversionError Then
                    v(nCtr, 1) = -1
                Else
                    ' Passing FirstDayOfWeek.Sunday fixes the numbering whatever the system
                    ' settings are, so a Wednesday gives 4.
                    v(nCtr, 1) = Weekday(d, FirstDayOfWeek.Sunday)
                End If
            Catch er
            End Try
        Next

        If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 1, 1, wksSchema.endRow, v, "") Then
            bError = True
            jwMsgBox(aaMsg(2328, "Worksheet cannot exceed 255 columns.", False), True)
        Else
            wksSchema.endCol = wksSchema.endCol + 1
        End If
        v = Nothing

        sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
        sMsg = sMsg & aaMsg(2338, "Day of tthe week of ", False) & InCells(1, 1) & vbLf
        sMsg = sMsg & "//"
        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 1), sMsg, True)

    End Sub

    ''' <summary>
    ''' Splits each cell into at most nWordSplit pieces, placed in nWordSplit new columns after the
    ''' source.
    ''' </summary>
    Private Sub DoWords(ByVal i As Integer)
        Dim v As Object
        Dim sMsg As String
        Dim nWordSplit As Integer
        Dim sTheCells As String
        Dim vtSplit As Object
        Dim nCtr As Long
        Dim nCol As Integer

        '   How many words are we splitting into?
        nWordSplit = jwIntVal(txtWordMax.Text)
        ' The output array has one column per word; its headers are the source name, the suffix
        ' and the word number, such as Name.Word.1 and Name.Word.2.
        v = xlCreateRangeArray(wksSchema.endRow, nWordSplit)

        For nCol = 1 To nWordSplit
            v(1, nCol) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtWord.Text) & "." & nCol
        Next nCol

        For nCtr = 2 To wksSchema.endRow
            ' WordDelimiterAlt is empty only when None was chosen in CheckWords.
            If WordDelimiterAlt = "" Then
                '   Split using WordDelimiter
                vtSplit = Split(InCells(nCtr, 1), WordDelimiter, nWordSplit, vbTextCompare)
            Else
                '   Replace WordDelimiterAlt with WordDelimiter, and split using WordDelimiter
                sTheCells = Replace(InCells(nCtr, 1), WordDelimiterAlt, WordDelimiter)
                ' Split's limit puts everything after the last allowed delimiter into the final
                ' piece: a b c d split on a space with a limit of 3 gives a, b and "c d".
                ' vbTextCompare makes a letter delimiter match either case.
                vtSplit = Split(sTheCells, WordDelimiter, nWordSplit, vbTextCompare)
            End If

            ' A cell with fewer pieces than columns raises an index error at vtSplit(nCol - 1);
            ' Resume Next skips those writes so the extra columns stay blank, and On Error GoTo 0
            ' restores normal handling after each row.
            On Error Resume Next
            For nCol = 1 To nWordSplit
                v(nCtr, nCol) = vtSplit(nCol - 1)
            Next nCol
            On Error GoTo 0
        Next nCtr

        If Not (xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 1, nWordSplit, wksSchema.endRow, v, "")) Then
            bError = True
            jwMsgBox(aaMsg(2328, "Worksheet cannot exceed 255 columns.", False), True)
        Else
            ' endCol grows by the full word count, even when many rows fill fewer columns.
            wksSchema.endCol = wksSchema.endCol + nWordSplit
        End If
        v = Nothing

        ' Notes go on columns SplitCols(i) + 1 through SplitCols(i) + nWordSplit, one per word.
        For nCtr = 1 To nWordSplit
            sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
            sMsg = sMsg & aaMsg(2339, "Word ", False) & nCtr & aaMsg(2340, " from ", False) & InCells(1, 1) & vbLf
            sMsg = sMsg & "//"
            xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, nCtr + SplitCols(i)), sMsg, True)
        Next nCtr

    End Sub

    ''' <summary>
    ''' Splits signed amounts: positive values go to the first new column unchanged, negative values
    ''' go to the second as their absolute value, and zero fills neither. So 120 lands in the debit
    ''' column, and -45 lands as 45 in the credit column.
    ''' </summary>
    Private Sub DoDebits(ByVal i As Integer)
        Dim v As Object
        Dim sMsg As String
        Dim nCtr As Integer
        Dim nColumnsToAdd As Integer = 2
        Dim nColType As Object
        Dim sNumberFormat As String

        v = xlCreateRangeArray(wksSchema.endRow, nColumnsToAdd)

        '   Set up the column names
        v(1, 1) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtDebit.Text)
        v(1, 2) = wksSchema.ColumnName(SplitCols(i), False) & "." & AllTrim(txtCredit.Text)

        For nCtr = 2 To wksSchema.endRow
            nColType = InCells(nCtr, 1)
            If nColType > 0 Then
                v(nCtr, 1) = InCells(nCtr, 1)
            ElseIf nColType < 0 Then
                v(nCtr, 2) = Math.Abs(InCells(nCtr, 1))
            End If
        Next

        '   Determine the number format of the original column
        sNumberFormat = wksSchema.sNumberFormat(SplitCols(i))

        ' Both new columns receive the source column's number format through xlInsertColumn.
        If Not xlInsertColumn(wksSchema.Sheet, SplitCols(i) + 1, nColumnsToAdd, wksSchema.endRow, v, sNumberFormat) Then
            bError = True
            jwMsgBox(aaMsg(2328, "Worksheet cannot exceed 255 columns.", False), True)
        Else
            wksSchema.endCol = wksSchema.endCol + nColumnsToAdd
        End If
        v = Nothing

        '   Debit column
        sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
        ' The debit note goes on SplitCols(i) + 1 and the credit note on + 2, matching the two
        ' array columns.
        sMsg = sMsg & aaMsg(3163, "Debits", False) & aaMsg(2340, " from ", False) & InCells(1, 1) & vbLf
        sMsg = sMsg & "//"
        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 1), sMsg, True)

        '   Credit column
        sMsg = THISAPP & aaMsg(2329, " Split Column", False) & vbLf
        sMsg = sMsg & aaMsg(3164, "Credits", False) & aaMsg(2340, " from ", False) & InCells(1, 1) & vbLf
        sMsg = sMsg & "//"
        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, SplitCols(i) + 2), sMsg, True)

    End Sub

    ''' <summary>
    ''' Each Enable routine toggles only the inputs of its own option group; Initialize disables all
    ''' of them and the CheckedChanged handlers re-enable them.
    ''' </summary>
    Private Sub EnableLeft(ByVal bFlag As Boolean)
        txtLeft.Enabled = bFlag
        txtLeftN.Enabled = bFlag
        chkLeftRemainder.Enabled = bFlag
    End Sub

    Private Sub EnableRight(ByVal bFlag As Boolean)
        txtRight.Enabled = bFlag
        txtRightN.Enabled = bFlag
        chkRightRemainder.Enabled = bFlag
    End Sub

    Private Sub EnableMid(ByVal bFlag As Boolean)
        txtMid.Enabled = bFlag
        txtMidStart.Enabled = bFlag
        txtMidN.Enabled = bFlag
    End Sub

    Private Sub EnableYear(ByVal bFlag As Boolean)
        txtYear.Enabled = bFlag
    End Sub

    Private Sub EnableMonth(ByVal bFlag As Boolean)
        txtMonth.Enabled = bFlag
    End Sub

    Private Sub EnableDay(ByVal bFlag As Boolean)
        txtDay.Enabled = bFlag
    End Sub

    Private Sub EnableDow(ByVal bFlag As Boolean)
        txtDow.Enabled = bFlag
    End Sub

    Private Sub EnableDebitCredit(ByVal bFlag As Boolean)
        txtDebit.Enabled = bFlag
        txtCredit.Enabled = bFlag
    End Sub

    Private Sub EnableWords(ByVal bFlag As Boolean)
        cmbWordDelim.Enabled = bFlag
        cmbWordDelimAlt.Enabled = bFlag
        txtWordMax.Enabled = bFlag
        txtWord.Enabled = bFlag
    End Sub

    ''' <summary>
    ''' Each checkbox handler keeps its inputs enabled exactly while the box is ticked.
    ''' </summary>
    Private Sub chkDebits_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDebits.CheckedChanged
        EnableDebitCredit(chkDebits.Checked)
    End Sub

    Private Sub chkLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLeft.CheckedChanged
        EnableLeft(chkLeft.Checked)
    End Sub

    Private Sub chkRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRight.CheckedChanged
        EnableRight(chkRight.Checked)
    End Sub

    Private Sub chkMid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMid.CheckedChanged
        EnableMid(chkMid.Checked)
    End Sub

    Private Sub chkWords_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWords.CheckedChanged
        EnableWords(chkWords.Checked)
    End Sub

    Private Sub chkYear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkYear.CheckedChanged
        EnableYear(chkYear.Checked)
    End Sub

    Private Sub chkMonth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMonth.CheckedChanged
        EnableMonth(chkMonth.Checked)
    End Sub

    Private Sub chkDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDay.CheckedChanged
        EnableDay(chkDay.Checked)
    End Sub

    Private Sub chkDow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDow.CheckedChanged
        EnableDow(chkDow.Checked)
    End Sub

    ''' <summary>
    ''' Returns True when Left is unticked; otherwise it counts the option and validates its suffix
    ''' and count. The count test rejects only 0 and values over 250, so a negative count passes and
    ''' DoLeft reads it as all but the last that many characters.
    ''' </summary>
    Private Function CheckLeft() As Boolean
        Dim RetVal As Boolean = True
        Dim n As Integer

        If chkLeft.Checked Then
            nOptionsSelected = nOptionsSelected + 1
            ' The suffix must be a valid column name because it becomes part of the new header.
            If Not xlIsValidColumnName(txtLeft.Text) Then
                jwMsgBox(aaMsg(2341, "Column names should start with a letter and contain no spaces", False), True)
                RetVal = False
                txtLeft.Select()
                Exit Function
            End If
            n = jwIntVal(txtLeftN.Text)
            If n = 0 Or n > 250 Then
                jwMsgBox(aaMsg(2342, "The number of characters should be between 1 and 250", False), True)
                RetVal = False
                txtLeftN.Select()
                Exit Function
            End If
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Same checks as CheckLeft, but here the count must be 1 to 250.
    ''' </summary>
    Private Function CheckRight() As Boolean

        Dim RetVal As Boolean = True
        Dim n As Integer

        If chkRight.Checked Then
            nOptionsSelected = nOptionsSelected + 1
            If Not xlIsValidColumnName(txtRight.Text) Then
                jwMsgBox(aaMsg(2341, "Column names should start with a letter and contain no spaces", False), True)
                RetVal = False
                txtRight.Select()
                Exit Function
            End If
            n = jwIntVal(txtRightN.Text)
            If n < 1 Or n > 250 Then
                jwMsgBox(aaMsg(2342, "The number of characters should be between 1 and 250", False), True)
                RetVal = False
                txtRightN.Select()
                Exit Function
            End If
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Validates the suffix, then the start, then the count, stopping at the first failure with
    ''' that field selected.
    ''' </summary>
    Private Function CheckMid() As Boolean

        Dim RetVal As Boolean = True
        Dim n As Integer
        Dim nStart As Integer

        If chkMid.Checked Then
            nOptionsSelected = nOptionsSelected + 1
            If Not xlIsValidColumnName(txtMid.Text) Then
                jwMsgBox(aaMsg(2341, "Column names should start with a letter and contain no spaces", False), True)
                RetVal = False
                txtMid.Select()
                Exit Function
            End If
            nStart = jwIntVal(txtMidStart.Text)
            ' The start and the count below must both be 1 to 250.
            If (nStart < 1) Or (nStart > 250) Then
                jwMsgBox(aaMsg(2343, "The start position should be between 1 and 250", False), True)
                RetVal = False
                txtMidStart.Select()
                Exit Function
            End If
            n = jwIntVal(txtMidN.Text)
            If n < 1 Or n > 250 Then
                jwMsgBox(aaMsg(2342, "The number of characters should be between 1 and 250", False), True)
                RetVal = False
                txtMidN.Select()
                Exit Function
            End If
        End If

        Return RetVal

    End Function

    Private Function CheckDebits() As Boolean

        Dim RetVal As Boolean = True

        If chkDebits.Checked Then
            nOptionsSelected = nOptionsSelected + 1
            ' Both suffixes are tested together; on failure the debit field gets the focus even
            ' when only the credit name is wrong.
            If (Not xlIsValidColumnName(txtDebit.Text)) Or (Not xlIsValidColumnName(txtCredit.Text)) Then
                jwMsgBox(aaMsg(2341, "Column names should start with a letter and contain no spaces", False), True)
                RetVal = False
                txtDebit.Select()
                Exit Function
            End If
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' CheckYear, CheckMonth, CheckDay and CheckDow validate only the suffix, since the date
    ''' options take no other input.
    ''' </summary>
    Private Function CheckYear() As Boolean

        Dim RetVal As Boolean = True

        If chkYear.Checked Then
            nOptionsSelected = nOptionsSelected + 1
            If Not xlIsValidColumnName(txtYear.Text) Then
                jwMsgBox(aaMsg(2341, "Column names should start with a letter and contain no spaces", False), True)
                RetVal = False
                txtYear.Select()
                Exit Function
            End If
        End If

        Return RetVal

    End Function

    Private Function CheckMonth() As Boolean

        Dim RetVal As Boolean = True

        If chkMonth.Checked Then
            nOptionsSelected = nOptionsSelected + 1
            If Not xlIsValidColumnName(txtMonth.Text) Then
                jwMsgBox(aaMsg(2341, "Column names should start with a letter and contain no spaces", False), True)
                RetVal = False
                txtMonth.Select()
                Exit Function
            End If
        End If

        Return RetVal

    End Function

    Private Function CheckDay() As Boolean

        Dim RetVal As Boolean = True

        If chkDay.Checked Then
            nOptionsSelected = nOptionsSelected + 1
            If Not xlIsValidColumnName(txtDay.Text) Then
                jwMsgBox(aaMsg(2341, "Column names should start with a letter and contain no spaces", False), True)
                RetVal = False
                txtDay.Select()
                Exit Function
            End If
        End If

        Return RetVal

    End Function

    Private Function CheckDow() As Boolean

        Dim RetVal As Boolean = True

        If chkDow.Checked Then
            nOptionsSelected = nOptionsSelected + 1
            If Not xlIsValidColumnName(txtDow.Text) Then
                jwMsgBox(aaMsg(2341, "Column names should start with a letter and contain no spaces", False), True)
                RetVal = False
                txtDow.Select()
                Exit Function
            End If
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Unlike the other checks, RetVal turns False once Words is checked and becomes True only
    ''' after every test passes and both delimiters are set.
    ''' </summary>
    Private Function CheckWords() As Boolean
        Dim n As Integer
        Dim Result As String
        Dim RetVal As Boolean

        RetVal = True
        If Not chkWords.Checked Then
            '   No action
        Else
            RetVal = False
            nOptionsSelected = nOptionsSelected + 1
            If Not xlIsValidColumnName(txtWord.Text) Then
                jwMsgBox(aaMsg(2341, "Column names should start with a letter and contain no spaces", False), True)
                txtWord.Select()
            Else
                ' The word count must be 2 to 250; it becomes the number of new columns.
                n = jwIntVal(txtWordMax.Text)

                If n < 2 Or n > 250 Then
                    jwMsgBox(aaMsg(2344, "The maximum number of words should be between 2 and 250", False), True)
                    txtWordMax.Select()
                Else
                    Result = cmbWordDelim.Text
                    ' Chr(n) entries are turned back into a character: Mid$ from position 5 drops
                    ' the leading Chr( text, Chop is applied to the rest, and Chr gives the
                    ' character.
                    If InStr(1, Result, "Chr(", CompareMethod.Text) = 1 Then
                        WordDelimiter = Chr(Chop(Mid$(Result, 5)))
                    Else
                        Select Case Result
                            ' Space is the only named entry whose text is not itself the delimiter
                            ' character.
                            Case "Space"
                                WordDelimiter = " "
                            Case Else
                                WordDelimiter = Result
                        End Select
                    End If

                    Result = cmbWordDelimAlt.Text
                    If InStr(1, Result, "Chr(", CompareMethod.Text) = 1 Then
                        WordDelimiterAlt = Chr(Chop(Mid$(Result, 5)))
                    Else
                        Select Case Result
                            ' None maps to an empty string, which DoWords reads as no alternate
                            ' delimiter.
                            Case "None"
                                WordDelimiterAlt = ""
                            Case "Space"
                                WordDelimiterAlt = " "
                            Case Else
                                WordDelimiterAlt = Result
                        End Select
                    End If

                    RetVal = True
                End If
            End If
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Records the run as a script: a form load, the values of only the controls that matter for
    ''' the checked options, and a Done click, with gMacroRecord set to True around the emitting.
    ''' </summary>
    Private Sub EmitScript()

        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")

        '   Start with the form controls.  Then do each of the command_clicks.
        Dim CmdButtonPushes As String = ""
        Dim Omit As String
        ' Include collects control names, each followed by a comma; lstColumns is always included
        ' so the replay checks the same columns.
        Dim Include As String = "lstColumns,"

        If chkLeft.Checked Then
            Include = Include & "chkLeft,txtLeft,txtLeftN,"
            ' A remainder box is listed only when it is ticked, so an unticked one is left out of
            ' the script.
            If chkLeftRemainder.Checked = True Then Include = Include & "chkLeftRemainder,"
        End If

        If chkRight.Checked Then
            Include = Include & "chkRight,txtRight,txtRightN,"
            If chkRightRemainder.Checked = True Then Include = Include & "chkRightRemainder,"
        End If

        If chkMid.Checked Then Include = Include & "chkMid,txtMid,txtMidStart,txtMidN,"

        '   Number fields
        If chkDebits.Checked = True Then
            Include = Include & "chkDebits,txtDebit,txtCredit,"
        End If

        If chkWords.Checked Then Include = Include & "chkWords,cmbWordDelim,cmbWordDelimAlt,txtWordMax,txtWord,"

        If chkYear.Checked Then Include = Include & "chkYear,txtYear,"
        If chkMonth.Checked Then Include = Include & "chkMonth,txtMonth,"
        If chkDay.Checked Then Include = Include & "chkDay,txtDay,"
        If chkDow.Checked Then Include = Include & "chkDow,txtDow,"

        ' Chop is applied to the list, which always ends with a comma, before
        ' ScriptOmitListAllExcept turns it into the list of every other control to leave out.
        Omit = ScriptOmitListAllExcept(Me, Chop(Include))
        ScriptEmitFormControls(Me, Omit, False)
        ' The recorded Done click replays cmdDone_Click with the emitted control values.
        ScriptEmitButtonClick("Done")

        gMacroRecord = False
        ScriptEmitFinit("", False)

    End Sub

End Class
