' Keeps the query-by-example criteria for each worksheet column in step with the form's check
' boxes, text boxes and date pickers, and shows them all as readable text in txtCriteria. Checking
' a column in lstColumns runs LoadColumnProperties, which sets Initializing, fills the controls
' for that column's type and records the column in currentFrameColumn, currentFrameType and
' currentFrameDirty. After that, each change handler sets currentFrameDirty, calls
' SaveCurrentFrame(False) and then UpdateCriteria, which rebuilds the text from wksQBE and
' wksSchema for every used column. Initializing must be True while controls are filled in code, or
' each assignment would fire a handler that saves and rebuilds mid-load. The two range buttons
' hide the form, let the user pick cells in Excel and write the cell values as a comma list into a
' criteria box; that box's TextChanged handler then saves and refreshes as usual.
#Region "Imports statements"
Imports Excel = Microsoft.Office.Interop.Excel
#End Region 'Imports

Partial Public Class frmQBE
    Inherits System.Windows.Forms.Form

#Region "Member variables"
    ' The type of the current frame

    ' Has the current frame had changes applied to it?

    ' Column which is currently selected for query

    ' For user range input - the maximum length of the search list
    ' Criteria arrays for user range input

    ' Are we currently initializing this form?
#End Region 'Member variables

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses on the handlers below receive their
    ''' CheckedChanged, TextChanged and ValueChanged events.
    ''' </summary>
    Public WithEvents chkItemsLE As System.Windows.Forms.CheckBox
    Public WithEvents chkItemsGE As System.Windows.Forms.CheckBox
    Public WithEvents chkItemsEQ As System.Windows.Forms.CheckBox
    Public WithEvents chkItemsContaining As System.Windows.Forms.CheckBox
    Public WithEvents txtItemsOlderThanDays As System.Windows.Forms.TextBox
    Public WithEvents txtDOWEquals As System.Windows.Forms.TextBox
    Public WithEvents txtDayEquals As System.Windows.Forms.TextBox
    Public WithEvents txtMonthEquals As System.Windows.Forms.TextBox
    Public WithEvents txtYearEquals As System.Windows.Forms.TextBox
    Public WithEvents dtDatesBetween2 As System.Windows.Forms.DateTimePicker
    Public WithEvents dtDatesBetween1 As System.Windows.Forms.DateTimePicker
    Public WithEvents dtItemsOlderThanDaysDate As System.Windows.Forms.DateTimePicker
    Public WithEvents dtItemsYoungerThan As System.Windows.Forms.DateTimePicker
    Public WithEvents dtItemsOlderThan As System.Windows.Forms.DateTimePicker
    Public WithEvents chkItemsOlderThanDays As System.Windows.Forms.CheckBox
    Public WithEvents chkDOWEquals As System.Windows.Forms.CheckBox
    Public WithEvents chkDatesBetween As System.Windows.Forms.CheckBox
    Public WithEvents chkDayEquals As System.Windows.Forms.CheckBox
    Public WithEvents chkMonthEquals As System.Windows.Forms.CheckBox
    Public WithEvents chkYearEquals As System.Windows.Forms.CheckBox
    Public WithEvents cmbItems0Trailing As System.Windows.Forms.TextBox


    ''' <summary>
    ''' Copies the four tests shared by number and text columns (contains, equals, &gt;=, &lt;=) for
    ''' column Col from wksQBE into the controls. Each flag sets both Checked and the Enabled state
    ''' of its input box, and for contains and equals also of the range button. This pairing matters
    ''' because the matching CheckedChanged handlers toggle on Enabled, not on Checked. Text is
    ''' copied even when the flag is off, so a disabled box still shows its stored value. Setting
    ''' Checked raises CheckedChanged, and those handlers return early only while Initializing is
    ''' True.
    ''' </summary>
    Private Sub LoadCommonColumnProperties(ByVal Col As Integer)
        If wksQBE(Col).bItemsContaining Then
            chkItemsContaining.Checked = True
            cmbItemsContaining.Enabled = True
            cmdRangeContaining.Enabled = True
        Else
            chkItemsContaining.Checked = False
            cmbItemsContaining.Enabled = False
            cmdRangeContaining.Enabled = False
        End If
        cmbItemsContaining.Text = wksQBE(Col).ItemsContaining
        If wksQBE(Col).bItemsEQ Then
            chkItemsEQ.Checked = True
            cmbItemsEQ.Enabled = True
            cmdRangeEQ.Enabled = True
        Else
            chkItemsEQ.Checked = False
            cmbItemsEQ.Enabled = False
            cmdRangeEQ.Enabled = False
        End If
        cmbItemsEQ.Text = wksQBE(Col).ItemsEQ
        If wksQBE(Col).bItemsGE Then
            chkItemsGE.Checked = True
            cmbItemsGE.Enabled = True
        Else
            cmbItemsGE.Enabled = False
            chkItemsGE.Checked = False
        End If
        cmbItemsGE.Text = wksQBE(Col).ItemsGE
        If wksQBE(Col).bItemsLE Then
            chkItemsLE.Checked = True
            cmbItemsLE.Enabled = True
        Else
            chkItemsLE.Checked = False
            cmbItemsLE.Enabled = False
        End If
        cmbItemsLE.Text = wksQBE(Col).ItemsLE
    End Sub

    Public Function ValidateText(ByVal sTxt As String, ByVal sType As Integer) As Boolean
        Dim ValidationOK As Boolean

        ValidationOK = False

        Dim sDate As String
        sDate = sTxt

        Select Case sType
            Case xlColTypeDate

            Case xlColTypeNumber

            Case xlColTypeText
        End Select
        ValidationOK = True
        Return ValidationOK
    End Function

    ''' <summary>
    ''' Rebuilds txtCriteria from scratch on every call by walking columns 1 to wksSchema.nCols, so
    ''' it reflects wksQBE as it stands and must run after any change has been saved there. Each
    ''' used column gives one line: its name, a space, the tests from the Get*Tests function for its
    ''' type, then CR LF. An unused column adds nothing. A column type other than the three cases
    ''' gets its name with no line break.
    ''' </summary>
    Private Sub UpdateCriteria()
        Dim tempfield As String
        Dim tfCrit As String

        tfCrit = ""
        ' for every control in data entry region
        For c = 1 To wksSchema.nCols
            If wksQBE(c).bUsed Then
                tempfield = wksSchema.ColumnName(c) & " "
                ' Now form name1 = value1 etc
                Select Case wksSchema.iColTypes(c)
                    Case xlColTypeNumber
                        tempfield = tempfield & GetNumberTests(c) & vbCrLf
                    Case xlColTypeDate
                        tempfield = tempfield & GetDateTests(c) & vbCrLf
                    Case xlColTypeText
                        tempfield = tempfield & GetTextTests(c) & vbCrLf
                End Select
                ' chkFieldAnd is read here directly rather than stored per column, so when it is
                ' on, an "AND" line follows every used column, including the last.
                If chkFieldAnd.Checked Then
                    tempfield = tempfield & "AND" & vbCrLf
                End If
            Else
                tempfield = ""
            End If
            tfCrit = tfCrit & tempfield
        Next c
        ' Removes the final "AND" plus CR LF, which is five characters. With two used columns,
        ' Amount with >= 10 and Name containing x, the text "Amount  >= 10 \r\nAND\r\nName
        ' Contains x \r\nAND\r\n" (using the default label texts) loses its last five characters
        ' and ends at the CR LF after Name's line. When chkFieldAnd is off, nothing matches and
        ' nothing is cut.
        If tfCrit.EndsWith("AND" & vbCrLf) Then tfCrit = Mid(tfCrit, 1, Len(tfCrit) - 5)
        txtCriteria.Text = tfCrit
        adDoEvents()
    End Sub

    ''' <summary>
    ''' Appends one phrase per enabled date test in a fixed order, so the output order never depends
    ''' on the order in which the user ticked boxes. Labels come from aaMsg, given a message number
    ''' and English text. The year, month, day and day-of-week phrases get no trailing space, so
    ''' they rely on the next label's leading space to separate them. With the default labels, &gt;=
    ''' 1/1/2020 plus year 2021 gives " &gt;= 1/1/2020  Year =  2021". An empty string is returned
    ''' when no flag is set.
    ''' </summary>
    Private Function GetDateTests(ByVal c As Integer) As String
        Dim tmpFieldCrit As String

        tmpFieldCrit = ""
        If wksQBE(c).bItemsContaining Then tmpFieldCrit = tmpFieldCrit & aaMsg(2241, " Contains ") & wksQBE(c).ItemsContaining & " "
        If wksQBE(c).bItemsEQ Then tmpFieldCrit = tmpFieldCrit & " = " & wksQBE(c).ItemsEQ & " "
        If wksQBE(c).bItemsGE Then tmpFieldCrit = tmpFieldCrit & " >= " & wksQBE(c).ItemsGE & " "
        If wksQBE(c).bItemsLE Then tmpFieldCrit = tmpFieldCrit & " <= " & wksQBE(c).ItemsLE & " "
        If wksQBE(c).bItemsOlderThan Then tmpFieldCrit = tmpFieldCrit & aaMsg(2248, " Older Than ") & wksQBE(c).ItemsOlderThan & " "
        If wksQBE(c).bItemsYoungerThan Then
            tmpFieldCrit = tmpFieldCrit & aaMsg(2249, " Younger Than ") & wksQBE(c).ItemsYoungerThan & " "
        End If
        If wksQBE(c).bBlankDates Then
            tmpFieldCrit = tmpFieldCrit & aaMsg(2250, " Is Blank ")
        End If
        If wksQBE(c).bYearEquals Then tmpFieldCrit = tmpFieldCrit & aaMsg(2251, " Year =  ") & wksQBE(c).YearEquals
        If wksQBE(c).bMonthEquals Then tmpFieldCrit = tmpFieldCrit & aaMsg(2252, " Month =  ") & wksQBE(c).MonthEquals
        If wksQBE(c).bDayEquals Then tmpFieldCrit = tmpFieldCrit & aaMsg(2253, " Day =  ") & wksQBE(c).DayEquals
        If wksQBE(c).bDOWEquals Then tmpFieldCrit = tmpFieldCrit & aaMsg(2254, " DOW =  ") & wksQBE(c).DOWEquals
        If wksQBE(c).bDatesBetween Then
            tmpFieldCrit = tmpFieldCrit & aaMsg(2255, " Between ") & wksQBE(c).datesBetween1 & aaMsg(2256,
                                                                                 " and ") & wksQBE(c).datesBetween2
        End If
        If wksQBE(c).bItemsOlderThanDays Then
            tmpFieldCrit = tmpFieldCrit & aaMsg(2248, " Older Than ") & wksQBE(c).ItemsOlderThanDays &
                           aaMsg(2257,
                                 " days from ") & wksQBE(c).ItemsOlderThanDaysDate
        End If
        GetDateTests = tmpFieldCrit
    End Function

    ''' <summary>
    ''' Builds the number-column tests in the same fixed order as the other Get*Tests functions. The
    ''' zero test adds " = 0 " independently of the equals test, so both can appear together.
    ''' </summary>
    Private Function GetNumberTests(ByVal c As Integer) As String
        Dim temp As String
        Dim i As Integer
        temp = ""
        If wksQBE(c).bItemsContaining Then temp = temp & aaMsg(2241, " Contains ") & wksQBE(c).ItemsContaining & " "
        If wksQBE(c).bItemsEQ Then temp = temp & " = " & wksQBE(c).ItemsEQ & " "
        If wksQBE(c).bItemsGE Then temp = temp & " >= " & wksQBE(c).ItemsGE & " "
        If wksQBE(c).bItemsLE Then temp = temp & " <= " & wksQBE(c).ItemsLE & " "
        If wksQBE(c).bItems0 Then temp = temp & " = 0 "
        If wksQBE(c).bItems0Trailing Then
            ' Val reads the leading number of the text and returns a Double, which is then
            ' converted to Integer. So "3abc" gives 3, an empty box gives 0, and "2.5" rounds to
            ' even, giving 2. A text beyond the Integer range raises an overflow here.
            i = Val(wksQBE(c).Items0Trailing)
            temp = temp & " " & i & " trailing zeros "
        End If
        If wksQBE(c).bPositiveItems Then temp = temp & aaMsg(2242, " +ve Items ")
        If wksQBE(c).bNegativeItems Then temp = temp & aaMsg(2243, " -ve Items ")

        GetNumberTests = temp
    End Function

    ''' <summary>
    ''' Builds the text-column tests in a fixed order. The blank test uses fixed English text, while
    ''' the case and punctuation tests go through aaMsg.
    ''' </summary>
    Private Function GetTextTests(ByVal c As Integer) As String
        Dim temp As String

        temp = ""
        If wksQBE(c).bItemsContaining Then temp = temp & aaMsg(2241, " Contains ") & wksQBE(c).ItemsContaining & " "
        If wksQBE(c).bItemsEQ Then temp = temp & " = " & wksQBE(c).ItemsEQ & " "
        If wksQBE(c).bItemsGE Then temp = temp & " >= " & wksQBE(c).ItemsGE & " "
        If wksQBE(c).bItemsLE Then temp = temp & " <= " & wksQBE(c).ItemsLE & " "
        If wksQBE(c).bBlankItems Then temp = temp & " Is Blank "
        If wksQBE(c).bMixedCase Then temp = temp & aaMsg(2244, " Is Mixed Case ")
        If wksQBE(c).bUpperCase Then temp = temp & aaMsg(2245, " Is Upper Case ")
        If wksQBE(c).bLowerCase Then temp = temp & aaMsg(2246, " Is Lower Case ")
        If wksQBE(c).bPunctuation Then temp = temp & aaMsg(2247, " Contains Punctuation ")

        GetTextTests = temp
    End Function

    ''' <summary>
    ''' Lets the user fill the contains list by selecting cells rather than typing. The form is
    ''' hidden during the pick and shown again afterwards. xlGetUserRange is given the selected list
    ''' index plus one, which is 0 when nothing is selected. A Nothing result ends the handler with
    ''' the box unchanged.
    ''' </summary>
    Private Sub cmdRangeContaining_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRangeContaining.Click
        Dim c As Excel.Range
        Dim ToRange As Excel.Range
        Dim nItems As Integer

        Me.Hide()       ' Because the user will be entering information onto another sheet, we want to hide
        c = xlGetUserRange(2, (lstColumns.SelectedIndex + 1), aaMsg(1945, "Select Range Of Values"),
                      aaMsg(1946, "Select Range"), wksSchema.Sheet)
        Me.Show()        ' Unhide the form - if we dont do this it makes the main form visible above this
        Me.Select()

        If c Is Nothing Then
            Exit Sub
        End If

        nItems = 0
        Dim CellList As String = ""
        ' Blank cells come back from Excel as Nothing and are skipped without counting. Only
        ' non-empty cells count toward xlaMaxSearchList, so at most that many values are kept. For
        ' example, with a limit of 3 and five filled cells, the first three in the range's cell
        ' order are kept. Each value is followed by a comma before the list is passed to Chop.
        For Each ToRange In c.Cells
            If ToRange.Value IsNot Nothing Then
                nItems = nItems + 1
                If nItems > xlaMaxSearchList Then Exit For
                CellList = CellList & ToRange.Value & ","
            End If
        Next
        ' Assigning Text raises cmbItemsContaining_TextChanged, which marks the frame dirty, saves
        ' and refreshes txtCriteria, so nothing more is needed here.
        cmbItemsContaining.Text = Chop(CellList)      ' The last set has finished - update
    End Sub

    ''' <summary>
    ''' Follows the same steps and limit as cmdRangeContaining_Click, but the comma list lands in
    ''' cmbItemsEQ and so feeds the equals test. A change to one handler's loop is not picked up by
    ''' the other.
    ''' </summary>
    Private Sub cmdRangeEQ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRangeEQ.Click
        Dim c As Excel.Range
        Dim ToRange As Excel.Range
        Dim nItems As Integer

        Me.Hide()       ' Because the user will be entering information onto another sheet, we want to hide
        c = xlGetUserRange(2, (lstColumns.SelectedIndex + 1), aaMsg(1945, "Select Range Of Values"),
                      aaMsg(1946, "Select Range"), wksSchema.Sheet)
        Me.Show()        ' Unhide the form - if we dont do this it makes the main form visible above this
        Me.Select()

        If c Is Nothing Then
            Exit Sub
        End If

        nItems = 0
        Dim CellList As String = ""
        For Each ToRange In c.Cells
            If ToRange.Value IsNot Nothing Then
                nItems = nItems + 1
                If nItems > xlaMaxSearchList Then Exit For
                CellList = CellList & ToRange.Value & ","
            End If
        Next
        cmbItemsEQ.Text = Chop(CellList)      ' The last set has finished - update
    End Sub

    ''' <summary>
    ''' Follows the pattern shared by the handlers below. It returns at once while Initializing so
    ''' that loading a column does not save. Otherwise it flags the frame dirty before
    ''' SaveCurrentFrame(False), and calls UpdateCriteria only after the save, because
    ''' UpdateCriteria reads wksQBE rather than the controls.
    ''' </summary>
    Private Sub chkDateAnd_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDateAnd.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkDatesBetween_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDatesBetween.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        ' The pickers follow Checked directly, and focus moves to the first date so the user can
        ' type the range start at once.
        If chkDatesBetween.Checked Then
            dtDatesBetween1.Enabled = True
            dtDatesBetween2.Enabled = True
            dtDatesBetween1.Select()
        Else
            dtDatesBetween1.Enabled = False
            dtDatesBetween2.Enabled = False
        End If
    End Sub

    Private Sub chkDayEquals_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDayEquals.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        ' Same rule as the other date-part boxes: enabled and focused when checked, disabled
        ' otherwise. The stored text is left as it is.
        If chkDayEquals.Checked Then
            txtDayEquals.Enabled = True
            txtDayEquals.Select()
        Else
            txtDayEquals.Enabled = False
        End If
    End Sub

    Private Sub chkDOWEquals_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDOWEquals.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        If chkDOWEquals.Checked Then
            txtDOWEquals.Enabled = True
            txtDOWEquals.Select()
        Else
            txtDOWEquals.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handler does not save or mark the frame dirty, because the field-level AND setting is
    ''' read straight from the check box by UpdateCriteria rather than kept per column.
    ''' </summary>
    Private Sub chkFieldAnd_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkFieldAnd.CheckedChanged
        If Initializing Then Exit Sub
        UpdateCriteria()
    End Sub

    Private Sub chkItemsOlderThanDays_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkItemsOlderThanDays.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        ' Both the day count and its reference date are switched together, since GetDateTests
        ' prints them as a single phrase.
        If chkItemsOlderThanDays.Checked Then
            txtItemsOlderThanDays.Enabled = True
            dtItemsOlderThanDaysDate.Enabled = True
            txtItemsOlderThanDays.Select()
        Else
            txtItemsOlderThanDays.Enabled = False
            dtItemsOlderThanDaysDate.Enabled = False
        End If
    End Sub

    Private Sub chkMonthEquals_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMonthEquals.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        If chkMonthEquals.Checked Then
            txtMonthEquals.Enabled = True
            txtMonthEquals.Select()
        Else
            txtMonthEquals.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The frame is saved like the other number controls, but this box is not read by
    ''' GetNumberTests or UpdateCriteria.
    ''' </summary>
    Private Sub chkNumberAnd_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkNumberAnd.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkTextAnd_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkTextAnd.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkYearEquals_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkYearEquals.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        If chkYearEquals.Checked Then
            txtYearEquals.Enabled = True
            txtYearEquals.Select()
        Else
            txtYearEquals.Enabled = False
        End If

    End Sub

    Private Sub chkItemsContaining_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkItemsContaining.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        ' This toggles on the box's current Enabled state rather than on Checked. It stays correct
        ' only while Enabled matches Checked, which LoadCommonColumnProperties sets each time a
        ' column is loaded. The same applies to the equals, >=, <=, older-than, younger-than and
        ' trailing-zero handlers.
        If cmbItemsContaining.Enabled Then
            cmbItemsContaining.Enabled = False
            cmdRangeContaining.Enabled = False
        Else
            cmbItemsContaining.Enabled = True
            cmdRangeContaining.Enabled = True
            cmbItemsContaining.Select()
        End If
    End Sub

    Private Sub chkItemsEQ_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkItemsEQ.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        If cmbItemsEQ.Enabled Then
            cmbItemsEQ.Enabled = False
            cmdRangeEQ.Enabled = False
        Else
            cmbItemsEQ.Enabled = True
            cmdRangeEQ.Enabled = True
            cmbItemsEQ.Select()
        End If
    End Sub

    Private Sub chkItemsGE_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkItemsGE.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        If cmbItemsGE.Enabled Then
            cmbItemsGE.Enabled = False
        Else
            cmbItemsGE.Enabled = True
            cmbItemsGE.Select()
        End If
    End Sub

    Private Sub chkItemsLE_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkItemsLE.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        If cmbItemsLE.Enabled Then
            cmbItemsLE.Enabled = False
        Else
            cmbItemsLE.Enabled = True
            cmbItemsLE.Select()
        End If
    End Sub

    Private Sub chkBlankItems_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkBlankItems.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkMixedCase_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMixedCase.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkLowerCase_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkLowerCase.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkUpperCase_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUpperCase.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkPunctuation_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPunctuation.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkItemsOlderThan_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkItemsOlderThan.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        ' This toggles on the picker's Enabled state, so the picker must start out matching the
        ' check box when the date frame is loaded.
        If dtItemsOlderThan.Enabled Then
            dtItemsOlderThan.Enabled = False
        Else
            dtItemsOlderThan.Enabled = True
            dtItemsOlderThan.Select()
        End If
    End Sub

    Private Sub chkItemsYoungerThan_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkItemsYoungerThan.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        If dtItemsYoungerThan.Enabled Then
            dtItemsYoungerThan.Enabled = False
        Else
            dtItemsYoungerThan.Enabled = True
            dtItemsYoungerThan.Select()
        End If
    End Sub

    Private Sub chkBlankDates_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkBlankDates.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkItems0_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkItems0.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkItems0Trailing_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkItems0Trailing.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
        ' This toggles on Enabled like the common boxes. The text it enables is read through Val
        ' in GetNumberTests, so a non-numeric entry shows as 0 trailing zeros.
        If cmbItems0Trailing.Enabled Then
            cmbItems0Trailing.Enabled = False
        Else
            cmbItems0Trailing.Enabled = True
            cmbItems0Trailing.Select()
        End If
    End Sub

    Private Sub chkPositiveItems_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPositiveItems.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub chkNegativeItems_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkNegativeItems.CheckedChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    ''' <summary>
    ''' Each keystroke saves and rebuilds the whole criteria text; the same is true of the other
    ''' TextChanged and ValueChanged handlers below.
    ''' </summary>
    Private Sub cmbItems0Trailing_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbItems0Trailing.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub txtItemsOlderThanDays_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtItemsOlderThanDays.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub dtDatesBetween2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtDatesBetween2.ValueChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub dtDatesBetween1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtDatesBetween1.ValueChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub dtItemsOlderThanDaysDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtItemsOlderThanDaysDate.ValueChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub txtDOWEquals_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDOWEquals.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub txtDayEquals_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDayEquals.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub txtMonthEquals_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMonthEquals.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub txtYearEquals_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtYearEquals.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub dtItemsYoungerThan_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtItemsYoungerThan.ValueChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub dtItemsOlderThan_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtItemsOlderThan.ValueChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub cmbItemsContaining_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItemsContaining.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub cmbItemsEQ_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItemsEQ.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub cmbItemsGE_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItemsGE.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

    Private Sub cmbItemsLE_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbItemsLE.TextChanged
        If Initializing Then Exit Sub
        currentFrameDirty = True
        SaveCurrentFrame(False)
        UpdateCriteria()
    End Sub

#Region "Setup stuff"
    ''' <summary>
    ''' ItemCheck fires before the list updates its checked state, so the new state is read from
    ''' e.NewValue, and e.Index gives the row being changed. Unchecking only disables the frames and
    ''' returns, without saving or refreshing the text.
    ''' </summary>
    Private Sub lstColumns_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstColumns.ItemCheck

        DebugPrint("lstColumns_ItemCheck: Index = " & lstColumns.SelectedIndex & " New Value = " & e.NewValue)
        If (Initializing Or e.Index = -1) Then Exit Sub
        Dim iCol As Integer

        iCol = e.Index
        If e.NewValue = CheckState.Checked Then
            EnableFrames(True)
            DebugPrint("Frame enabled")
        Else
            EnableFrames(False)
            DebugPrint("Frame disabled")
            Exit Sub
        End If
        ' This runs while currentFrameColumn still names the column loaded earlier. If it returns
        ' False, the new column is not loaded, so the form keeps showing the old one.
        If SaveCurrentFrame(True) = False Then Exit Sub        ' Something went wrong when saving - go no further
        ' wksQBE and wksSchema are indexed from 1, while list indexes start at 0, hence the plus
        ' one.
        LoadColumnProperties(iCol + 1)
        ' The newly loaded column is marked dirty and saved at once, so that it is stored even if
        ' the user changes nothing.
        currentFrameDirty = True
        SaveCurrentFrame(False)
        ' Turns the zero-based index into the column number for the R1C reference, so index 0
        ' gives "R1C1".
        iCol = iCol + 1
        ' A failure to move Excel's selection is ignored so that the criteria text is still
        ' refreshed.
        On Error Resume Next
        AddinModule.ExcelApp.Goto("R1C" & iCol)
        On Error GoTo 0
        UpdateCriteria()
    End Sub

    ''' <summary>
    ''' The order of steps matters here. Initializing is raised before any control is filled and
    ''' lowered only at the end, so the change handlers stay silent during the load. The
    ''' current-frame fields are updated last and dirty is cleared, because filling the controls is
    ''' not a user change.
    ''' </summary>
    Private Sub LoadColumnProperties(ByVal Col As Integer)

        ' Shows the frame that matches the type of column 'Col'


        HideAllFrames()
        adDoEvents()
        ' frameCommon is re-enabled only for number and text columns. A date column leaves it
        ' disabled, matching GetDateTests, which has its own tests. A column type outside the
        ' three cases enables no frame, but it is still recorded below.
        frameCommon.Enabled = False
        Initializing = True

        Select Case wksSchema.iColTypes(Col)
            Case xlColTypeNumber
                LoadNumberColumnProperties(Col)
                frameNumbers.Enabled = True
                frameCommon.Enabled = True
            Case xlColTypeText
                LoadTextColumnProperties(Col)
                frameText.Enabled = True
                frameCommon.Enabled = True
            Case xlColTypeDate
                LoadDateColumnProperties(Col)
                frameDates.Enabled = True
        End Select

        currentFrameType = wksSchema.iColTypes(Col)
        currentFrameDirty = False
        currentFrameColumn = Col
        Initializing = False
    End Sub

    ''' <summary>
    ''' Only the three type frames are disabled and hidden here. frameCommon is left for
    ''' LoadColumnProperties to switch by column type.
    ''' </summary>
    Private Sub HideAllFrames()
        frameText.Enabled = False
        frameDates.Enabled = False
        frameNumbers.Enabled = False
        frameText.Visible = False
        frameDates.Visible = False
        frameNumbers.Visible = False
    End Sub
#End Region

End Class
