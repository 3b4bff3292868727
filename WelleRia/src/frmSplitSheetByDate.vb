Imports Microsoft.Office.Interop

Public Class frmSplitSheetByDate
    '---------------------------------------------------------------------------------------
    ' Module    : frmSplitSheetByDate
    ' Type      : Form
    ' Purpose   : Split the active sheet into separate sheets by the values of a date column
    '---------------------------------------------------------------------------------------
    '
    Const SettingsType As String = "SplitSheetByDate"
    ''
    ' sort column info - pass by value
    '--------------------------------------------------------------------------------------------
    Dim SplitKeys As New clsSortColumns
    Dim Initializing As Boolean = True
    Dim SplitDateOption As Integer
    Private Const SplitByYear As Integer = 0
    Private Const SplitByMonth As Integer = 1
    Private Const SplitByDay As Integer = 2
    Private Const SplitByDayOfWeek As Integer = 3
    Private Const SplitByWeek As Integer = 4
    Dim SplitDateColumn As Integer

    Dim cells
    Dim tmpSheet As Excel.Worksheet
    Dim nRequiredFields As Integer
    Dim RequiredFields
    '--------------------------------------------------------------------------------------------'
    ' Procedure:      Initialize
    ' Description:    Loads the date columns of the active sheet and the saved options
    '--------------------------------------------------------------------------------------------
    Public Function Initialize() As Boolean
        ' These return False without a message of their own.
        If Not adFormInitialize(Me) Then Return False
        If Not wksSchema.Init() Then Return False

        ' load columns into listbox
        ReDim RequiredFields(xlaMaxCols)
        lstColumns.Items.Clear()
        For iColumn As Integer = 1 To wksSchema.nDataCols
            ' date column
            If wksSchema.iColTypes(iColumn) = 3 Then
                ' Only names are listed. SplitByDate maps the selected name back to a column
                ' number on the temporary copy.
                lstColumns.Items.Add(wksSchema.ColumnName(iColumn))
            End If
        Next
        ' Returning False here tells the caller not to show the dialog.
        If lstColumns.Items.Count = 0 Then
            jwMsgBox(aaMsg(2345, "There are no date columns in the active worksheet."), True)
            Return False
        End If
        ' Setting a radio button to checked unchecks its siblings, so if several saved settings
        ' are true, the last one loaded wins. With nothing saved, Month is the one left checked.
        lstColumns.SelectedIndex = GetMostRecentListboxIndex(Me, lstColumns)
        optYear.Checked = xlaGetSettingChecked("SplitSheets", "SplitByYear", False)
        optMonth.Checked = xlaGetSettingChecked("SplitSheets", "SplitByMonth", True)
        optDay.Checked = xlaGetSettingChecked("SplitSheets", "SplitByDay", False)
        optDOW.Checked = xlaGetSettingChecked("SplitSheets", "SplitByDOW", False)
        optWeek.Checked = xlaGetSettingChecked("SplitSheets", "SplitByWeek", False)

        ' Set only once loading has succeeded; every early return leaves it True.
        Initializing = False
        Return True
    End Function
    '--------------------------------------------------------------------------------------------''
    ' Procedure:      Handle_FormClosing
    '--------------------------------------------------------------------------------------------''
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        adFormDispose(Me)
    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure : cmdCancel_Click
    ' Purpose   : Cancel key for the form.  Closes the form without saving anything
    '---------------------------------------------------------------------------------------
    '
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    '--------------------------------------------------------------------------------------------'
    ' Procedure:       cmdDone_Click
    ' Description:     Splits the sheet, emits the macro script and saves the settings
    '--------------------------------------------------------------------------------------------'
    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        ' wksSchema was filled in Initialize, and its sheet may have been closed since.
        If Not wksSchema.IsSheetOpen Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed"), True)
            Exit Sub
        End If
        If lstColumns.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2346, "You have not selected a date column."), True)
            Exit Sub
        End If
        ' Hidden before the split so the dialog does not sit over the sheets being created.
        Me.Hide()
        xlScreenRefresh(False)
        xlAddinStatus = 2
        SplitByDate()
        EmitScript()
        ' Settings are saved even when SplitByDate left early because of the sheet limit or a
        ' cancelled sheet selection.
        SaveMostRecentListboxIndex(Me, lstColumns)
        xlaSaveSettingChecked("SplitSheets", "SplitByYear", optYear.Checked)
        xlaSaveSettingChecked("SplitSheets", "SplitByMonth", optMonth.Checked)
        xlaSaveSettingChecked("SplitSheets", "SplitByDay", optDay.Checked)
        xlaSaveSettingChecked("SplitSheets", "SplitByDOW", optDOW.Checked)
        xlaSaveSettingChecked("SplitSheets", "SplitByWeek", optWeek.Checked)
        ' New sheets were added and activated, so the current sheet is marked as unknown.
        oResources.SetCurrentSheet("")      'set for unknown sheet change
        xlAddinStatus = 3
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    '---------------------------------------------------------------------------------------
    Private Sub SplitByDate()
        '---------------------------------------------------------------------------------------
        ' Purpose   : Splits the data for a sheet
        '---------------------------------------------------------------------------------------
        '
        StatusInit(False)
        UpdateStatus(aaMsg(2327, "Splitting ") & wksSchema.sSheetName, aaMsg(1811, "Group # ") & 1)
        tmpSheet = xlCreateTempSheet()
        ' The sort and the added key column work through wksTmpSchema, so the source sheet's rows
        ' and columns stay as they were.
        wksSchema.CopySheet(tmpSheet, False, True)

        Dim sKeyName As String
        Dim sComment As String
        Dim sSplitCol As String
        Dim date1 As Date
        Dim s
        Dim selectSheet As Excel.Worksheet
        Dim groupBy As clsGroupBy
        Dim iKeyCol As Integer
        Dim sCell As String
        Dim groupPrefix As String
        Dim groups As Integer
        Dim group As Integer
        Dim wksTmpSchema As New clsWorksheetSchema
        Call wksTmpSchema.Init(, , , True)

        'Find the date column used to split the sheet
        SplitDateColumn = wksTmpSchema.ColumnNumber(lstColumns.Items(lstColumns.SelectedIndex).ToString, True)

        'Find the sheetname of the worksheet to be split - convention is to append text to original sheetname
        sComment = ""
        sSplitCol = ""
        groupPrefix = ""
        sKeyName = ""

        'Find column to be split
        If (optYear.Checked = True) Then
            SplitDateOption = SplitByYear
            sSplitCol = aaMsg(2352, "Year = ")

            'Find the sheetname extension
            groupPrefix = wksSchema.sSheetName & "-Year" & "-"
            sKeyName = "Year"
        Else
            If (optMonth.Checked = True) Then
                SplitDateOption = SplitByMonth
                sSplitCol = aaMsg(2353, "Month = ")
                groupPrefix = wksSchema.sSheetName & "-"
                sKeyName = "Month"
            ElseIf (optDay.Checked = True) Then
                SplitDateOption = SplitByDay
                sSplitCol = aaMsg(2354, "Day = ")
                groupPrefix = wksSchema.sSheetName & "-Day-"
                sKeyName = "Day"
            ElseIf (optDOW.Checked = True) Then
                SplitDateOption = SplitByDayOfWeek
                sSplitCol = aaMsg(2355, "Day of Week = ")
                groupPrefix = wksSchema.sSheetName & "-"
                sKeyName = "DOW"
            ElseIf (optWeek.Checked = True) Then
                SplitDateOption = SplitByWeek
                sKeyName = "Week"
                groupPrefix = wksSchema.sSheetName & "-Week-"
                sSplitCol = aaMsg(2356, "Week = ")
            End If
        End If
        s = wksTmpSchema.ColumnValues(SplitDateColumn)
        ' One value per row of the copy, so the array lines up row for row with the column values.
        Dim dateVal As Object = xlCreateRangeArray(CInt(wksTmpSchema.endRow), 1)
        Dim iDateKey As Integer
        ' Row 1 holds the header for the new key column, so the loop starts at row 2.
        dateVal(1, 1) = sKeyName
        ' a blank cell makes the date conversion fail
        For iLoop As Integer = 2 To wksTmpSchema.endRow
            ' a row without a valid date is given a blank key
            Try
                If s(iLoop, 1) Is Nothing Then Throw New InvalidCastException()
                date1 = DateTime.FromOADate(CDbl(s(iLoop, 1)))
            Catch ex As Exception
                dateVal(iLoop, 1) = ""
                Continue For
            End Try
            Select Case SplitDateOption
                Case SplitByYear
                    iDateKey = Year(date1)
                Case SplitByMonth
                    iDateKey = Month(date1)
                Case SplitByDay
                    iDateKey = Day(date1)
                Case SplitByDayOfWeek
                    iDateKey = Weekday(date1)
                Case SplitByWeek
                    ' The key holds no year, so early-January days that fall in the prior year's
                    ' last week share a sheet with late-December rows. The same applies to Month,
                    ' Day and DOW keys across years.
                    iDateKey = Week(date1)
            End Select
            dateVal(iLoop, 1) = iDateKey
        Next
        ' The "###0" format shows keys such as years without a thousands separator.
        iKeyCol = wksTmpSchema.CreateColumn(sKeyName, SplitDateColumn, "", dateVal, "###0")
        SplitKeys.Add(iKeyCol, 1)
        ' GroupRange is copied as one block below, so the sort must make each key's rows adjacent
        ' before grouping.
        wksTmpSchema.Sort(SplitKeys)
        groupBy = New clsGroupBy
        groupBy.Init(wksTmpSchema, SplitKeys)
        groups = groupBy.nGroups
        'count for the number of output sheets
        If groups + AddinModule.ExcelApp.ActiveWorkbook.Worksheets.Count > 254 Then
            xlDeleteSheet(tmpSheet)
            StatusDone()
            Call jwMsgBox(aaMsg(2347, "There are ") & groups & aaMsg(2348, " different sets of data.") & vbLf & vbLf & _
            aaMsg(2349, "You only have room for ") & 254 - AddinModule.ExcelApp.ActiveWorkbook.Worksheets.Count & aaMsg(2350, " sets"), True)
            Exit Sub
        End If
        sCell = ""
        For group = 1 To groups
            ' For example, group 1 of 4 gives Int(25)+1 = 26.
            UpdateStatus(aaMsg(2327, "Splitting ") & wksSchema.sSheetName, aaMsg(1811, "Group # ") & group, Int(group * 100 / groups) + 1)
            If CStr(groupBy.GroupKey(group)) = "" Then
                sCell = groupPrefix & aaMsg(3283, "blank")
            ElseIf SplitDateOption = SplitByMonth Then
                ' Month key is 1-12, shown as the month name.
                sCell = groupPrefix & MonthName(Val(groupBy.GroupKey(group)))
            ElseIf SplitDateOption = SplitByDayOfWeek Then
                ' Abbreviated day name built from the Weekday() key.
                sCell = groupPrefix & WeekdayName(groupBy.GroupKey(group), True)
            Else
                sCell = groupPrefix & groupBy.GroupKey(group)
            End If
            If sCell = "" Then
                sCell = aaMsg(3283, "blank")
            End If
            ' Returning False stops the loop. Groups already written stay, and the temporary copy
            ' is still deleted below.
            If xlSelectWorksheet(aaMsg(1961, "Select Output Sheet"), wksSchema, sCell, True) Then
                selectSheet = AddinModule.ExcelApp.ActiveSheet
            Else
                Exit For
            End If
            wksTmpSchema.Range(xlMakeRange(1, 1, 1, wksTmpSchema.nCols)).Copy(selectSheet.Range("A1"))        'headers
            wksTmpSchema.Range(groupBy.GroupRange(group)).Copy(selectSheet.Range("A2"))       'data rows
            ' Range.Copy does not carry column widths, so each width is set column by column.
            For col As Integer = 1 To wksTmpSchema.nCols
                selectSheet.Range(xlMakeCellRange(1, col)).ColumnWidth = wksTmpSchema.Range(xlMakeCellRange(1, col)).ColumnWidth
            Next
            sComment = THISAPP & aaMsg(2357, " Split Sheet") & vbLf
            sComment = sComment & aaMsg(1789, "From ") & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
            sComment = sComment & aaMsg(2358, "DateColumn ") & lstColumns.Items(lstColumns.SelectedIndex).ToString & vbLf
            sComment = sComment & sSplitCol & groupBy.GroupKey(group) & vbLf
            sComment = sComment & "//"
            ' Excel cannot add a comment to a cell that already has one, so a comment on a reused
            ' output sheet is removed first.
            xlDeleteComment(selectSheet, "A1")
            xlAddComment(selectSheet, "A1", sComment)
            ' Scrolling to the top left first makes the freeze at A2 hold exactly the header row.
            ' FreezePanes acts on the active window, which shows selectSheet because it was taken
            ' from ActiveSheet.
            AddinModule.ExcelApp.Goto("R1C1", True)
            selectSheet.Range("A2").Select()
            AddinModule.ExcelApp.ActiveWindow.FreezePanes = True
            If bStatusCancel() Then Exit For
        Next
        ''
        ' clean up ''
        xlDeleteSheet(tmpSheet)
        StatusDone()
    End Sub
    '--------------------------------------------------------------------------------------------'
    ' Procedure:       cmdSettings_Click
    ' Description:     Shows the settings menu for the form
    '--------------------------------------------------------------------------------------------'
    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure : EmitSettings
    ' Purpose   : This macro is used to save the form settings
    '---------------------------------------------------------------------------------------
    '
    Sub EmitSettings(ByVal fil As String)
        '
        ScriptEmitFormSettings(Me, SettingsType, fil)
    End Sub
    '--------------------------------------------------------------------------------------------'
    ' Procedure:       EmitScript
    ' Description:     Records the form's controls and the Done click as macro script
    '--------------------------------------------------------------------------------------------'
    Private Sub EmitScript()
        ' Recording is on only while the form's controls and the Done click are emitted, and it is
        ' off again before ScriptEmitFinit.
        gMacroRecord = True
        ScriptEmitInit(SettingsType)
        ScriptEmitFormLoad(SettingsType)
        Dim sRange As String
        sRange = ""
        ScriptEmitFormControls(Me, sRange)
        ScriptEmitButtonClick("Done")
        gMacroRecord = False
        ScriptEmitFinit()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic()
    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure : Week
    ' Purpose   : Week numbering based on the first Monday of the year.  Any incomplete
    '             weeks at the start of the year are included in the last week of the prior
    '             year.
    '             Returned value is a serial integer representing the week that contains
    '             the date passed into the function.  It is not a date.
    ' Parameters: dteValue - Date argument used to identify the week.
    '---------------------------------------------------------------------------------------
    '
    Private Function Week(ByVal dteValue As Date) As Integer
        Dim dteWeekStart As Integer     'Start of week (serial date value)
        Dim iWeek As Integer            'Week counter
        Dim iYear As Integer            'Calendar year working with
        Dim vReturnVal As Integer       'Return value

        iYear = Year(dteValue)
        'If First day of year is in a complete week (one with 4 days or more),
        'then start counting weeks with beginning of that week.  Otherwise, roll
        'on to following week to start counting from.  (Monday is 1, Sunday is 7,
        'per vbMonday constant.)
        If (Weekday("01/01/" & iYear, vbMonday) <= 4) Then
            iWeek = 1
        Else
            iWeek = 0
        End If
        'Now calculate the first Monday of the year and work from that point
        dteWeekStart = CDate("01/01/" & iYear).ToOADate
        ' Adds 8 minus the weekday, so this is the first Monday strictly after Jan 1. For example,
        ' if Jan 1 is a Monday (1) it moves to Jan 8; if Jan 1 is a Wednesday (3) it moves to Jan
        ' 6.
        dteWeekStart = dteWeekStart + (8 - Weekday("01/01/" & iYear, vbMonday))
        ' Each Monday on or before the date adds one week. For example, with Jan 1 a Wednesday,
        ' iWeek starts at 1, Jan 1-5 stay week 1 and Jan 10 becomes week 2.
        While (dteWeekStart <= dteValue.ToOADate)
            iWeek = iWeek + 1
            dteWeekStart = dteWeekStart + 7
        End While
        'For any handful of days at year start, roll to last week of prior year and
        'recall self to calculate that return value
        If (iWeek = 0) Then _
            iWeek = Week(DateSerial(iYear - 1, 12, 31))

        vReturnVal = iWeek
        Week = vReturnVal
    End Function
    '---------------------------------------------------------------------------------------
    ' Procedure : Week1
    ' Purpose   : Week by integer value from start of year.  Week 1 is not necessarily
    '             a full week if the year starts mid-week.
    '---------------------------------------------------------------------------------------
    '
    Private Function Week1(ByVal d As Date) As Integer
        Dim Jan1 As Date
        Dim DayDiff As Integer
        Dim tsDiff As TimeSpan
        Dim y As Integer

        'Extract the year, get Jan 1, and use difference from Jan 1 plus 1.  (Need to
        'add 1 to convert from base of 0 to base of 1, as the difference is 0 for Jan 1
        'but it is first week of the year.)
        y = Year(d)
        Jan1 = DateSerial(y, 1, 1)
        tsDiff = d - Jan1
        DayDiff = tsDiff.Days + 1
        If (DayDiff <= 7) Then
            Week1 = 1
        Else
            Week1 = Int(DayDiff / 7) + 1
        End If
    End Function
End Class
