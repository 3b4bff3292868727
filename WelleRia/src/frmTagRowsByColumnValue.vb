' Tags, or untags, rows of the schema sheet whose value in one chosen column, or in any column,
' meets a test. The test compares against a typed or saved value, the same row of another column,
' the row above, or a numeric, text or blank check. Initialize must run first: it records the
' selected cell and fills the three combo boxes from the sheet's column names and saved settings.
' cmdDone_Click then reads the combos and scans rows 2 to endRow into a one-column result array.
' It writes that array to the tag range, reselects the original cell, records a macro script and
' saves the choices for the next Initialize.
Option Explicit On

Imports Microsoft.Office.Interop
Public Class frmTagRowsByColumnValue
    ''' <summary>
    ''' Prefix for the saved-setting keys ("Column", "Value", "Operator" are appended) and the name
    ''' passed to the script and settings helpers.
    ''' </summary>
    Const SettingsType = "TagRowsByColumnValue"
    ''' <summary>
    ''' selCol and selRow come from the Excel selection in Initialize; cmdDone_Click uses them to
    ''' reselect that cell after tagging.
    ''' </summary>
    Dim selCol As Integer
    Dim selRow As Integer
    Dim selValue As Object

    Dim Initializing As Boolean = True

    ''' <summary>
    ''' Returns False without filling the combos if the form or the schema sheet cannot be set up,
    ''' so the caller should not show the dialog in that case.
    ''' </summary>
    Public Function Initialize() As Boolean
        Dim c As Integer
        Dim r As Integer

        If Not adFormInitialize(Me, True) Then Return False
        If Not wksSchema.Init("", "", True, False, True) Then Return False

        ' For a multi-cell selection, Range.Column and Range.Row give the top-left cell, so only
        ' that cell's value seeds the value list.
        With CType(AddinModule.ExcelApp.Selection, Excel.Range)
            selCol = .Column
            selRow = .Row
        End With

        selValue = wksSchema.Value(selRow, selCol)
        ' Item 0 is the saved value, with the selected cell's value passed as the default; the
        ' four fixed choices follow, and column names are appended after them below.
        cmbValues.Items.Add(xlaGetSetting("Settings", SettingsType & "Value", selValue, False))
        cmbValues.Items.Add(aaMsg(2854, "Value in previous row", False)) 'Value in previous row
        cmbValues.Items.Add(aaMsg(2949, "Any Numeric Value", False)) 'Any Numeric Value
        cmbValues.Items.Add(aaMsg(2950, "Any Text Value", False)) 'Any Text Value
        cmbValues.Items.Add(aaMsg(2951, "Blank", False)) 'Blank
        cmbValues.SelectedIndex = 0     'default to the selected cell value

        cmbOperator.Items.Add("=")
        cmbOperator.Items.Add("<>")
        cmbOperator.Items.Add(">")
        cmbOperator.Items.Add("<")
        cmbOperator.Items.Add(">=")
        cmbOperator.Items.Add("<=")
        cmbOperator.Items.Add(aaMsg(3190, "Contains", False)) 'Contains
        ' CBSearch returns 0 when nothing is saved or the saved text is not in the list, so the
        ' operator falls back to "=".
        cmbOperator.SelectedIndex = CBSearch(cmbOperator, xlaGetSetting("Settings", SettingsType & "Operator", "", False))

        ' Column names go into both lists, so the value list can also name a column to compare
        ' against row by row.
        For c = 1 To wksSchema.nDataCols
            Me.cmbColumns.Items.Add(wksSchema.sColNames(c))
            Me.cmbValues.Items.Add(wksSchema.sColNames(c))
        Next c
        cmbColumns.Items.Add(aaMsg(3191, "Any Column", False)) 'Any Column
        ' "Any Column" is added last, so with no saved choice the first data column is selected.
        cmbColumns.SelectedIndex = CBSearch(cmbColumns, xlaGetSetting("Settings", SettingsType & "Column", "", False))

        Initializing = False
        Return True
    End Function
    ''' <summary>
    ''' Runs on every close, whether from Cancel, Done or the write-failure path.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Call adFormDispose(Me, True)
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim bMeetsCriteria As Boolean
        Dim bRepeatValues As Boolean
        Dim bNumeric As Boolean
        Dim bText As Boolean
        Dim bBlank As Boolean
        Dim iColType As Integer
        Dim cValues As Object
        Dim rChk As Long
        Dim vSelectChk As String
        Dim rowValue As Object
        Dim resultArray As Object
        Dim selectColumnArray As Object
        Dim iColNum As Integer
        Dim iColNumChk As Integer
        Dim oRowValue As Object
        Dim vSelectChkValue As Object
        Dim vContains As String
        Dim r As Integer
        Dim cStart As Integer
        Dim cEnd As Integer

        ' The sheet may have been closed while the dialog was open; nothing is read or written in
        ' that case.
        If Not wksSchema.IsSheetOpen Then
            Call jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True) 'A required worksheet has been closed
            Exit Sub
        End If

        bRepeatValues = False
        bNumeric = False
        bText = False
        bBlank = False

        'resultArray holds results of filter operation.
        If Me.chkUntag.Checked Then
            resultArray = xlCreateRangeArray(wksSchema.nRows, 1)
        Else
            resultArray = wksSchema.TagValues
        End If
        iColNumChk = 0

        oRowValue = Nothing
        rowValue = Nothing
        vSelectChkValue = Nothing

        ' Any Column scans the whole schema range with cEnd = endCol columns per row and treats
        ' every cell as type 1, so the typed value stays text.
        If Me.cmbColumns.Text = aaMsg(3191, "Any Column", False) Then 'Any Column
            iColNum = -1
            selectColumnArray = wksSchema.Range("").Value
            cEnd = wksSchema.endCol
            iColType = 1
        Else
            ' ColumnNumber gives 0 when the text names no column, for example when a name is typed
            ' by hand.
            iColNum = wksSchema.ColumnNumber(Me.cmbColumns.Text, True)
            If iColNum = 0 Then
                jwMsgBox(aaMsg(2471, "No column selected", False), True) 'No column selected
                Exit Sub
            End If
            ' With one column cEnd is 1, so the inner column loop runs once per row.
            selectColumnArray = wksSchema.ColumnValues(iColNum, 0, 0)
            cEnd = 1
            iColType = wksSchema.iColTypes(iColNum)
        End If


        ' Conversion failures below set Err instead of raising, and each case checks Err.Number
        ' itself.
        On Error Resume Next

        ' The choice is found by comparing the combo text with the localized labels, so typed text
        ' equal to a label acts as that special option.
        If Me.cmbValues.Text = aaMsg(2854, "Value in previous row", False) Then 'Value in previous row text
            bRepeatValues = True

        ElseIf Me.cmbValues.Text = aaMsg(2949, "Any Numeric Value", False) Then
            bNumeric = True

        ElseIf Me.cmbValues.Text = aaMsg(2950, "Any Text Value", False) Then
            bText = True

        ElseIf Me.cmbValues.Text = aaMsg(2951, "Blank", False) Then
            bBlank = True

        Else                                        'compare to the value of a column
            ' If the value text names a column, each row is compared with that column's value in
            ' the same row; the same column as the one being scanned is rejected.
            iColNumChk = wksSchema.ColumnNumber(Me.cmbValues.Text, True)
            If iColNumChk > 0 Then
                If iColNumChk = iColNum Then
                    jwMsgBox(aaMsg(-1, "Please select a different column", False), True)     'Please select a different column
                    Exit Sub
                Else
                    oRowValue = wksSchema.ColumnValues(iColNumChk, 0, 0)
                End If

            Else                                    'compare to a cell value
                ' Err is cleared so the checks below see only the conversion error; numeric
                ' columns (type 2) parse a number, date columns (type 3) a date, others keep the
                ' text.
                Err.Clear()
                Select Case iColType
                    Case 2
                        rowValue = jwVal(Me.cmbValues.Text)
                        If Err.Number <> 0 Then
                            jwMsgBox(aaMsg(2472, "Invalid number specified", False), True) 'Invalid number specified
                            Exit Sub
                        End If
                    Case 3
                        rowValue = CDate(Me.cmbValues.Text)
                        If Err.Number <> 0 Then
                            jwMsgBox(aaMsg(2473, "Invalid date specified", False), True) 'Invalid date specified
                            Exit Sub
                        End If
                    Case Else
                        rowValue = Me.cmbValues.Text
                End Select
            End If
        End If
        On Error GoTo 0
        vSelectChk = Me.cmbOperator.Text
        ' Contains is matched against its localized label, because the operator combo holds that
        ' label rather than a fixed symbol.
        vContains = aaMsg(3190, "Contains", False) 'Contains

        'hide form to reveal sheet schema
        Me.Hide()

        Call xlScreenRefresh(False, False, False)
        ' Row 1 is skipped by the loop below, so progress runs over rows 2 to endRow.
        Call UpdateStatusPC(aaMsg(2474, "Tagging...", False), 0, wksSchema.endRow, "") 'Tagging...
        ' Errors inside the scan are ignored; a comparison that throws skips its assignment, so
        ' bMeetsCriteria keeps the False set just before and the row is not tagged.
        On Error Resume Next

        'parse through each row of the selected column to find the criteria
        For r = 2 To wksSchema.endRow
            ' Status is refreshed only every xlaStatusFrequency rows to keep the scan fast.
            If (r Mod xlaStatusFrequency(wksSchema.endRow)) = 0 Then
                Call UpdateStatusPC(aaMsg(2474, "Tagging...", False), r, wksSchema.endRow, "") 'Tagging...
            End If

            ' Cancelling stops the scan, but the rows already processed are still written below.
            If bStatusCancel() Then
                Exit For
            End If


            For cStart = 1 To cEnd

            Select Case iColType
                Case 2
                    ' The reset keeps a failed conversion from leaving the previous cell's value
                    ' in vSelectChkValue; a failed jwVal leaves 0.
                    vSelectChkValue = 0
                    vSelectChkValue = jwVal(CStr(selectColumnArray(r, cStart)))
                Case 3
                    vSelectChkValue = 0
                    vSelectChkValue = jwToDate(selectColumnArray(r, cStart))
                Case Else
                    vSelectChkValue = ""
                    vSelectChkValue = selectColumnArray(r, cStart)
            End Select

            ' Previous-row mode takes rowValue from the row above in the same column, converting
            ' dates so both sides of the comparison are dates.
            If bRepeatValues Then
                If r > 1 Then
                    If iColType = 3 Then
                        rowValue = jwToDate(selectColumnArray(r - 1, cStart))
                    Else
                        rowValue = selectColumnArray(r - 1, cStart)
                    End If
                Else
                    If iColType = 1 Then
                        rowValue = ""
                    Else
                        rowValue = 0
                    End If
                End If
            End If

            ' Excel hands numbers over as Double, so "=" tags numeric cells and any other operator
            ' tags cells that are not numeric; for example ">" with Any Numeric Value tags text
            ' and blank cells.
            If bNumeric Then              'any numeric value
                'filter row for the value in the Select column
                If vSelectChk = "=" Then
                    If TypeName(selectColumnArray(r, cStart)) = "Double" Then
                        resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                    End If

                Else
                    If TypeName(selectColumnArray(r, cStart)) <> "Double" Then
                        resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                    End If
                End If

            ElseIf bText Then            'any text
                If vSelectChk = "=" Then
                    If TypeName(selectColumnArray(r, cStart)) = "String" Then
                        resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                    End If
                Else
                    If TypeName(selectColumnArray(r, cStart)) <> "String" Then
                        resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                    End If
                End If

            ElseIf bBlank Then              'blank
                ' With "=" a row is tagged when IsCellBlank accepts the cell; any other operator
                ' tags cells whose value is not Nothing.
                If vSelectChk = "=" Then
                    If IsCellBlank(selectColumnArray(r, cStart)) Then
                        resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                    End If
                Else
                    If Not selectColumnArray(r, cStart) Is Nothing Then
                        resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                    End If
                End If
            Else
                ' Reset per cell so a match in an earlier column or row never carries over.
                bMeetsCriteria = False
                Select Case vSelectChk
                    Case "="
                        If iColNumChk > 0 Then
                            ' Column-to-column tests compare the raw cell values of both columns
                            ' in the same row.
                            bMeetsCriteria = (selectColumnArray(r, cStart) = oRowValue(r, 1))
                        Else
                            ' When scanning all columns, rowValue is text, so a numeric cell is
                            ' compared with Val of it: cell 5 against typed "5" gives 5 = 5 and
                            ' tags the row, while Val("abc") is 0.
                            If cEnd > 1 And TypeName(selectColumnArray(r, cStart)) = "Double" Then
                                bMeetsCriteria = (vSelectChkValue = Val(rowValue))
                            Else
                                bMeetsCriteria = (vSelectChkValue = rowValue)
                            End If
                        End If

                        If bMeetsCriteria Then
                            resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                        End If

                    Case "<>"
                        If iColNumChk > 0 Then
                            bMeetsCriteria = (selectColumnArray(r, cStart) <> oRowValue(r, 1))
                        Else
                            If cEnd > 1 And TypeName(selectColumnArray(r, cStart)) = "Double" Then
                                bMeetsCriteria = (vSelectChkValue <> Val(rowValue))
                            Else
                                bMeetsCriteria = (vSelectChkValue <> rowValue)
                            End If
                        End If

                        If bMeetsCriteria Then
                            resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                        End If
                    Case ">"
                        If iColNumChk > 0 Then
                            bMeetsCriteria = (selectColumnArray(r, cStart) > oRowValue(r, 1))
                        Else
                            If cEnd > 1 And TypeName(selectColumnArray(r, cStart)) = "Double" Then
                                bMeetsCriteria = (vSelectChkValue > Val(rowValue))
                            Else
                                bMeetsCriteria = (vSelectChkValue > rowValue)
                            End If
                        End If

                        If bMeetsCriteria Then
                            resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                        End If

                    Case "<"
                        If iColNumChk > 0 Then
                            bMeetsCriteria = (selectColumnArray(r, cStart) < oRowValue(r, 1))
                        Else
                            If cEnd > 1 And TypeName(selectColumnArray(r, cStart)) = "Double" Then
                                bMeetsCriteria = (vSelectChkValue < Val(rowValue))
                            Else
                                bMeetsCriteria = (vSelectChkValue < rowValue)
                            End If
                        End If

                        If bMeetsCriteria Then
                            resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                        End If

                    Case ">="
                        If iColNumChk > 0 Then
                            bMeetsCriteria = (selectColumnArray(r, cStart) >= oRowValue(r, 1))
                        Else
                            If cEnd > 1 And TypeName(selectColumnArray(r, cStart)) = "Double" Then
                                bMeetsCriteria = (vSelectChkValue >= Val(rowValue))
                            Else
                                bMeetsCriteria = (vSelectChkValue >= rowValue)
                            End If
                        End If

                        If bMeetsCriteria Then
                            resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                        End If

                    Case "<="
                        If iColNumChk > 0 Then
                            bMeetsCriteria = (selectColumnArray(r, cStart) <= oRowValue(r, 1))
                        Else
                            If cEnd > 1 And TypeName(selectColumnArray(r, cStart)) = "Double" Then
                                bMeetsCriteria = (vSelectChkValue <= Val(rowValue))
                            Else
                                bMeetsCriteria = (vSelectChkValue <= rowValue)
                            End If
                        End If

                        If bMeetsCriteria Then
                            resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                        End If

                    ' Contains is a case-insensitive substring test: a cell "Blue Car" with value
                    ' "car" gives InStr 6 and the row is tagged; with a comparison column, that
                    ' column's cell is the substring.
                    Case vContains
                        If iColNumChk > 0 Then
                            If InStr(1, CStr(vSelectChkValue), CStr(oRowValue(r, 1)), CompareMethod.Text) > 0 Then
                                resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                            End If
                        Else
                            If InStr(1, CStr(vSelectChkValue), CStr(rowValue), CompareMethod.Text) > 0 Then
                                resultArray(r, 1) = xlaTagColumnIndicator() 'tag
                            End If
                        End If
                End Select
            End If
            ' One matching column is enough, so the rest of the row's columns are skipped; a row
            ' already tagged in the starting array also stops after its first column.
            If resultArray(r, 1) = xlaTagColumnIndicator() Then Exit For
            Next
        Next


        ' Cleared so the check below reflects only the write to the tag range.
        Err.Clear()
        'Tag or untag rows that match the criteria
        If chkUntag.Checked Then
            ' Untag mode reads the current tags and blanks only the matched rows: with rows 3 and
            ' 5 tagged and row 5 matching, only row 3 stays tagged.
            cValues = wksSchema.TagValues()
            For rChk = 2 To wksSchema.endRow
                If resultArray(rChk, 1) = xlaTagColumnIndicator() Then
                    cValues(rChk, 1) = ""
                End If
            Next rChk
            wksSchema.tagRange.Value = cValues
        Else
            wksSchema.tagRange.Value = resultArray
        End If
        ' On a failed write the dialog closes with Cancel, so no script is recorded and the
        ' settings are not saved.
        If Err.Number <> 0 Then
            On Error GoTo 0
            jwMsgBox(aaMsg(-1, "The tags could not be written", False), True)
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        ' After a successful write the formatting is refreshed, the original cell reselected, the
        ' script recorded, and the three choices saved for the next Initialize.
        Call wksSchema.ConditionalFormat(False)
        Call wksSchema.SelectRange(selRow, selCol, 0, 0)
        Call EmitScript()
        Call xlaSaveSetting("Settings", SettingsType & "Column", Me.cmbColumns.Text)
        Call xlaSaveSetting("Settings", SettingsType & "Value", Me.cmbValues.Text)
        Call xlaSaveSetting("Settings", SettingsType & "Operator", Me.cmbOperator.Text)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub
    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        Call ShowSettingsMenu(Me, SettingsType)
    End Sub
    ''' <summary>
    ''' Writes this dialog's settings to the file fil under SettingsType.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)
        Call ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call DisplayHelpTopic("")
    End Sub
    ''' <summary>
    ''' Returns the index of the first item whose text equals sVal exactly, or 0 for an empty or
    ''' unmatched value, so callers default to the first item.
    ''' </summary>
    Public Function CBSearch(ByVal oCB As ComboBox, ByVal sVal As String) As Integer
        Dim i As Integer

        CBSearch = 0
        If sVal = "" Then Exit Function

        For i = 0 To oCB.Items.Count - 1
            If oCB.Items(i).ToString() = sVal Then
                CBSearch = i
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Records the dialog as a script in a fixed order: init, form load, the current control
    ''' values, a Done click, then finish; gMacroRecord is True only while the steps are emitted.
    ''' </summary>
    Private Sub EmitScript()
        'performs the selected operation by adding the appropriate Excel code to the macro
        gMacroRecord = True

        Call ScriptEmitInit(SettingsType, False)

        'to emit the code required to set the controls: find the value of each control in the dialog and
        'then include this as an assignment operator in the macro
        Call ScriptEmitFormLoad(SettingsType, "")
        Dim comment As String
        comment = ""

        Call ScriptEmitFormControls(Me, comment, False)

        Call ScriptEmitButtonClick("Done")

        gMacroRecord = False

        Call ScriptEmitFinit("", False)
    End Sub
End Class
