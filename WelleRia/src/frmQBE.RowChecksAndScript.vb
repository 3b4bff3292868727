' Tests one cell value against the criteria set for a column (number, text or date tests) and
' writes the form's criteria and control states out as script lines. Each Perform function picks a
' value from vCellArray and runs every test switched on in wksQBE(c). When wksQBE(c).Band is set,
' all switched-on tests must pass; otherwise the first passing test decides the result. The result
' is then passed through ApplyNOT, which inverts it when chkNot is checked. The emit routines call
' the Script helpers in the order Init, lines, Finit. EmitScript raises gMacroRecord while it
' runs, and that makes EmitSettings return without writing anything.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class frmQBE
    Inherits System.Windows.Forms.Form

    '
    ' FRMQBE.FRM
    '
    ' Processing for Query By Criteria Form in ActiveAudith
    '
    '05/04/2001   Add Functionality for BLANK tests on Dates
    '20/04/2001   Dont use lazy evaluation --  was causing Regression Test Failure
    '25/08/2002   Add Case Sensitivity check boxes to testing
    '22/04/2003   Handle LCASE and UCASE functions correctly in text comparisons
    '28/11/2004   Add Supplemental Fields
    '22/08/2005   Add NOT Specifier
    '22/02/2006   Add EQ operator to date comparisons which was erroneously using LT
    '10/10/2006   Add Trailing zeros comparison
    '04/04/2007   Support Installed fonts
    '04/04/2007   Support Paste from Clipboard of values
    '18/06/2007   Enhance Text test with Punctuation check
    '10/09/2007   Re-Engineer with NEW QBE form
    '02/03/2008   Support Settings from Macro
    '03/03/2008   Support RequiredFields Parameter to Macro
    '17/04/2008   Support PivotTables
    '11/02/2009   Extend Form Glass-Top to all forms
    '17/03/2009   Add Link to currently Selected column in Stats Form

    Public WithEvents chkNot As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The tests in this file read chkFieldAnd rather than these three boxes; their Checked states
    ''' are only written into the settings script by EmitFormControls.
    ''' </summary>
    Public WithEvents chkTextAnd As System.Windows.Forms.CheckBox
    Public WithEvents chkDateAnd As System.Windows.Forms.CheckBox
    Public WithEvents chkNumberAnd As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Returns whether the chosen cell value meets the numeric criteria of column c, with the NOT
    ''' option already applied.
    ''' </summary>
    Private Function PerformNumberTests(ByVal r As Integer, ByVal c As Integer) As Boolean
        Dim l As Integer
        Dim nTests As Integer
        Dim nPasses As Integer
        Dim nZeros As Integer
        Dim bUseAnd As Boolean
        Dim vData As Object

        nPasses = 0
        nTests = 0

        ' chkFieldAnd picks the value source: for r=5 and c=3, checked reads vCellArray(1,3) and
        ' unchecked reads vCellArray(4,1).
        bUseAnd = chkFieldAnd.Checked

        If bUseAnd Then
            vData = vCellArray(1, c)
        Else
            vData = vCellArray(r - 1, 1)
        End If

        ' Stays False unless AND mode has every test passing or OR mode jumps to NotNot.
        PerformNumberTests = False

        ' Element 0 of ItemsContaining holds the item count, so items 1 to ItemsContaining(0) are
        ' tried; a count of 0 runs no items but the list still counts as one test. The whole list
        ' counts as one test: in AND mode the loop stops at the first match so nPasses rises only
        ' once.
        If wksQBE(c).bItemsContaining Then
            nTests = nTests + 1
            For l = 1 To ItemsContaining(0)
                If ItemContains(vData, ItemsContaining(l)) Then
                    nPasses = nPasses + 1
                    If wksQBE(c).Band Then
                        Exit For
                    Else
                        GoTo NotNot
                    End If
                End If
            Next l
        End If

        If wksQBE(c).bItemsEQ Then
            nTests = nTests + 1
            For l = 1 To ItemsEQ(0)
                If vData = ItemsEQ(l) Then
                    nPasses = nPasses + 1
                    If wksQBE(c).Band Then
                        Exit For
                    Else
                        GoTo NotNot
                    End If
                End If
            Next l

        End If

        ' Only the first element of ItemsGE (and of ItemsLE below) is used as the bound, and the
        ' bound is inclusive.
        If wksQBE(c).bItemsGE Then
            nTests = nTests + 1
            If vData >= ItemsGE(1) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bItemsLE Then
            nTests = nTests + 1
            If vData <= ItemsLE(1) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bItems0 Then
            nTests = nTests + 1
            If vData = 0 Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bItems0Trailing Then
            nTests = nTests + 1
            ' Val reads leading numeric text only, so a non-numeric setting gives nZeros = 0.
            nZeros = Val(wksQBE(c).Items0Trailing)
            If nTrailingZeros(vData, nZeros) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        ' Positive and negative are strict, so a value of 0 passes neither of them and only the
        ' bItems0 test.
        If wksQBE(c).bPositiveItems Then
            nTests = nTests + 1
            If vData > 0 Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bNegativeItems Then
            nTests = nTests + 1
            If vData < 0 Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        ' With GE 10 and LE 20 in AND mode, a value of 15 gives 2 tests and 2 passes (True), while
        ' 25 gives 2 tests and 1 pass (False). With no tests switched on, nTests is 0, so the
        ' result is False.
        If wksQBE(c).Band And (nTests >= 1 And nTests = nPasses) Then
            PerformNumberTests = True
        End If

        ' This also applies when no test passed or none ran, so with chkNot checked an empty
        ' criteria set yields True.
        PerformNumberTests = ApplyNOT(PerformNumberTests)

        Exit Function

' Reached only in OR mode, on the first passing test; every later test is skipped.
NotNot:
        PerformNumberTests = True
        PerformNumberTests = ApplyNOT(PerformNumberTests)

    End Function

    ''' <summary>
    ''' Same pass counting and AND/OR handling as PerformNumberTests, with text-specific tests in
    ''' place of the numeric ones.
    ''' </summary>
    Private Function PerformTextTests(ByVal r As Integer, ByVal c As Integer) As Boolean
        Dim l As Integer
        Dim nTests As Integer
        Dim nPasses As Integer
        Dim bUseAnd As Boolean
        Dim vData As Object

        nPasses = 0
        nTests = 0

        bUseAnd = chkFieldAnd.Checked

        If bUseAnd Then
            vData = vCellArray(1, c)
        Else
            vData = vCellArray(r - 1, 1)
        End If

        PerformTextTests = False

        If wksQBE(c).bItemsContaining Then
            nTests = nTests + 1
            For l = 1 To ItemsContaining(0)
                ' CompareMethod.Text makes this match ignore case, so "abc" is found in "xABCx".
                If InStr(1, vData, ItemsContaining(l), CompareMethod.Text) > 0 Then
                    nPasses = nPasses + 1
                    If wksQBE(c).Band Then
                        Exit For
                    Else
                        GoTo NotNot
                    End If
                End If
            Next l
        End If

        If wksQBE(c).bItemsEQ Then
            nTests = nTests + 1
            For l = 1 To ItemsEQ(0)
                If vData = ItemsEQ(l) Then
                    nPasses = nPasses + 1
                    If wksQBE(c).Band Then
                        Exit For
                    Else
                        GoTo NotNot
                    End If
                End If
            Next l
        End If

        If wksQBE(c).bItemsGE Then
            nTests = nTests + 1
            If vData >= ItemsGE(1) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bItemsLE Then
            nTests = nTests + 1
            If vData <= ItemsLE(1) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bBlankItems Then
            nTests = nTests + 1
            ' In OR mode a blank value can pass here even though it failed every earlier test.
            If vData = "" Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bMixedCase Then
            nTests = nTests + 1
            If isMixedCase(vData) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bUpperCase Then
            nTests = nTests + 1
            ' StrComp defaults to a binary comparison, so case matters here. Text with no letters,
            ' such as "123" or "", is unchanged by both UCase and LCase and so passes both the
            ' upper-case and lower-case tests.
            If StrComp(UCase(vData), vData) = 0 Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bLowerCase Then
            nTests = nTests + 1
            If StrComp(LCase(vData), vData) = 0 Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bPunctuation Then
            nTests = nTests + 1
            If isPunctuation(vData) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If


        ' Every switched-on test must have passed; an OR-mode pass has already left through
        ' NotNot.
        If wksQBE(c).Band And (nTests >= 1 And nTests = nPasses) Then
            PerformTextTests = True
        End If

        PerformTextTests = ApplyNOT(PerformTextTests)

        Exit Function
NotNot:
        PerformTextTests = True
        PerformTextTests = ApplyNOT(PerformTextTests)

    End Function
    ''' <summary>
    ''' Date version of the same scheme, adding age, blank, date-part and range tests.
    ''' </summary>
    Private Function PerformDateTests(ByVal r As Integer, ByVal c As Integer) As Boolean
        Dim l As Integer
        Dim nTests As Integer
        Dim nPasses As Integer
        Dim bUseAnd As Boolean
        Dim vData As Object

        nPasses = 0
        nTests = 0

        bUseAnd = chkFieldAnd.Checked

        If bUseAnd Then
            vData = vCellArray(1, c)
        Else
            vData = vCellArray(r - 1, 1)
        End If

        PerformDateTests = False

        ' A comparison or conversion that raises an error does not end the function; execution
        ' resumes at the following statement.
        On Error Resume Next

        If wksQBE(c).bItemsContaining Then
            nTests = nTests + 1
            For l = 1 To ItemsContaining(0)
                ' No compare method is given here, so this match is case-sensitive on the value's
                ' text form, unlike the text test.
                If InStr(1, vData, ItemsContaining(l)) > 0 Then
                    nPasses = nPasses + 1
                    If Not wksQBE(c).Band Then
                        GoTo NotNot
                    Else
                        Exit For
                    End If
                End If
            Next l
        End If

        If wksQBE(c).bItemsEQ Then
            nTests = nTests + 1
            For l = 1 To ItemsEQ(0)
                If vData = ItemsEQ(l) Then
                    nPasses = nPasses + 1
                    If Not wksQBE(c).Band Then
                        GoTo NotNot
                    Else
                        Exit For
                    End If
                End If
            Next l
        End If

        If wksQBE(c).bItemsGE Then
            nTests = nTests + 1
            If vData >= ItemsGE(1) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bItemsLE Then
            nTests = nTests + 1
            If vData <= ItemsLE(1) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bItemsOlderThan Then
            nTests = nTests + 1
            ' Older means strictly earlier than ItemsOlderThan; younger, below, means strictly
            ' later than ItemsYoungerThan; an equal date passes neither.
            If vData < wksQBE(c).ItemsOlderThan Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bItemsYoungerThan Then
            nTests = nTests + 1
            If vData > wksQBE(c).ItemsYoungerThan Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bBlankDates Then
            nTests = nTests + 1
            ' Convert.ToString returns an empty string for Nothing, so both a missing value and an
            ' empty one count as blank.
            If (vData Is Nothing) Or Convert.ToString(vData) = "" Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bYearEquals Then
            nTests = nTests + 1
            ' AndAlso keeps CDate from running on values IsDate rejects; such values fail this
            ' test and each date-part test below.
            If IsDate(vData) AndAlso VB.Year(CDate(vData)) = wksQBE(c).YearEquals Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bMonthEquals Then
            nTests = nTests + 1
            If IsDate(vData) AndAlso VB.Month(CDate(vData)) = wksQBE(c).MonthEquals Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bDayEquals Then
            nTests = nTests + 1
            If IsDate(vData) AndAlso VB.Day(CDate(vData)) = wksQBE(c).DayEquals Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bDOWEquals Then
            nTests = nTests + 1
            ' With vbSunday as the first day, Sunday is 1 and Saturday is 7, so a Wednesday must
            ' match a DOWEquals of 4.
            If IsDate(vData) AndAlso Weekday(CDate(vData), vbSunday) = wksQBE(c).DOWEquals Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        If wksQBE(c).bDatesBetween Then
            nTests = nTests + 1
            ' Both ends are inclusive: with DatesBetween1 = 1 March and DatesBetween2 = 31 March,
            ' both 1 March and 31 March pass. If DatesBetween1 is later than DatesBetween2, no
            ' value passes.
            If ((vData >= wksQBE(c).DatesBetween1) And (vData <= wksQBE(c).DatesBetween2)) Then
                nPasses = nPasses + 1
                If Not wksQBE(c).Band Then
                    GoTo NotNot
                End If
            End If
        End If

        ' Same rule as the other two tests, written as nested checks: AND mode, at least one test,
        ' and every test passed.
        If wksQBE(c).Band And (nTests >= 1) Then
            If nTests = nPasses Then
                PerformDateTests = True
            End If
        End If

        PerformDateTests = ApplyNOT(PerformDateTests)

        Exit Function

NotNot:
        PerformDateTests = True
        PerformDateTests = ApplyNOT(PerformDateTests)

    End Function

    ''' <summary>
    ''' Each Perform function calls this once at each exit, so chkNot inverts the combined result of
    ''' a column's tests, not each test.
    ''' </summary>
    Private Function ApplyNOT(ByVal bBool As Boolean) As Boolean

        '
        ' apply NOT to the incoming boolean if chkNOT is checked
        '
        If chkNot.Checked Then
            ApplyNOT = Not (bBool)
        Else
            ApplyNOT = bBool
        End If
    End Function

    ''' <summary>
    ''' Hands this form and its SettingsType to the shared settings menu.
    ''' </summary>
    Private Sub cmdSettings_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    ''' <summary>
    ''' Writes the current criteria and control states as a settings script, finished against the
    ''' file name fil.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)
        ' Set only while EmitScript runs, so a settings save is skipped during macro recording.
        If gMacroRecord Then Exit Sub

        ScriptEmitInit("", False)
        ScriptEmitLine("' ----- " & THISAPP & " Settings: QBE")
        ScriptEmitGetForm(Me.Name, True)

        ' Criteria go out before control states, in the same order EmitScript uses.
        EmitQBEData()
        EmitFormControls()

        ScriptEmitFinit(fil, True)
    End Sub

    ''' <summary>
    ''' Control lines are addressed through the cleaned application name followed by "Form.".
    ''' </summary>
    Private Sub EmitFormControls()

        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.chkCopyRows.Checked = " & chkCopyRows.Checked)
        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.chkHighlightRows.Checked = " & chkHighlightRows.Checked)
        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.chkTextAnd.Checked = " & chkTextAnd.Checked)
        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.chkDateAnd.Checked = " & chkDateAnd.Checked)
        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.chkNumberAnd.Checked = " & chkNumberAnd.Checked)

        Dim firstUsed As Integer
        ' Left at -1 when no column is in use, so the script then sets SelectedIndex to -1.
        firstUsed = -1

        Dim c As Integer
        ' Schema column c maps to list index c - 1: with columns 3 and 5 in use, indexes 2 and 4
        ' are checked and SelectedIndex is set to 2.
        For c = 1 To wksSchema.endCol - 1
            If wksQBE(c).bUsed Then
                If firstUsed = -1 Then
                    firstUsed = c - 1
                End If
                ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.lstColumns.SetItemChecked (" & c - 1 & ", True)")
            End If
        Next c
        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.lstColumns.SelectedIndex = " & firstUsed)
        ' A blank line separates this block from whatever Finit adds.
        ScriptEmitLine("")
    End Sub

    ''' <summary>
    ''' Records a macro that loads this form with the current criteria and presses Done.
    ''' </summary>
    Private Sub EmitScript()

        Dim c As Integer

        ' Add Required Columns

        For c = 1 To wksSchema.nDataCols()
            ' Selected columns are added after the entries already counted in nRequiredFields.
            If wksSchema.bColSelected(c) Then
                nRequiredFields = nRequiredFields + 1
                RequiredFields(nRequiredFields) = wksSchema.ColumnName(c, False)
            End If
        Next c

        ' Set for the duration of recording so EmitSettings returns early until it is reset below.
        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)

        ' Emit Required Fields Code
        Dim nElements(1) As Integer
        ' Writes the required-field names gathered above, so the macro names the columns it
        ' depends on.
        ScriptEmitRequiredFields(nRequiredFields, RequiredFields, 0, nElements, wksSchema)

        ScriptEmitFormLoad(SettingsType, "")
        ' The criteria and control states are set between Initializing = True and Initializing =
        ' False.
        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.Initializing = True")

        EmitQBEData()

        Dim ctrlName As String
        ctrlName = ""
        ScriptEmitFormControls(Me, ctrlName, False)

        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.Initializing = False")
        ' The recorded macro ends by clicking Done, after all criteria and controls are set.
        ScriptEmitButtonClick("Done")

        ' Reset before Finit closes the script.
        gMacroRecord = False
        ScriptEmitFinit("", False)

    End Sub

    ''' <summary>
    ''' Writes the stored criteria of each column in use, over columns 1 to endCol - 1, which is the
    ''' same range EmitFormControls checks in the list.
    ''' </summary>
    Public Sub EmitQBEData()
        Dim c As Integer
        For c = 1 To wksSchema.endCol - 1
            If wksQBE(c).bUsed Then
                EmitQBEItem(c)
            End If
        Next c
    End Sub
End Class
