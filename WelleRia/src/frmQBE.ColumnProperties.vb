' Moves each column's query-by-example criteria between the form's controls and the wksQBE array,
' and writes a stored column out as script lines. The Load procedures copy wksQBE(Col) into the
' controls of the frame for that column's type and then position and show the frame.
' SaveCurrentFrame uses the shared currentFrameDirty, currentFrameType and currentFrameColumn to
' pick the matching Save function. The number and text saves run SaveCommonColumnProperties first,
' because it resets bUsed to False, and then add their own flags, each of which can only set bUsed
' back to True. EmitQBEItem turns one stored wksQBE entry into assignments on a scripted QBE
' object.
Imports System.Math
Imports WelleRia.modExcelUtils
Imports WelleRia.modUtils
Partial Public Class frmQBE
    Inherits System.Windows.Forms.Form
    
    ''' <summary>
    ''' Writes one stored column's criteria as script lines addressed to the object named "o" plus
    ''' the cleaned application name. Every field is emitted, whether or not its flag is set, so
    ''' replaying the lines restores the unused values as well.
    ''' </summary>
    Public Sub EmitQBEItem(i As Integer)
        ' Column is written before every other property and SetColumn after all of them, and each
        ' column's block keeps that order.
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.Column = " & i)
        ' Boolean and integer values are joined with &, which gives their plain text form, such as
        ' True or False.
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bUsed = " & wksQBE(i).bUsed)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.band = " & wksQBE(i).Band)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bItemsContaining = " & wksQBE(i).bItemsContaining)
        ' Text criteria pass through EscapeVBQuotes and are wrapped in double quotes so each is
        ' emitted as a string literal. Items0Trailing, ItemsEQ, ItemsGE and ItemsLE follow the
        ' same pattern.
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.ItemsContaining = """ & EscapeVBQuotes(wksQBE(i).ItemsContaining) & """")
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bItemsEQ = " & wksQBE(i).bItemsEQ)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.ItemsEQ = """ & EscapeVBQuotes(wksQBE(i).ItemsEQ) & """")
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bItemsGE = " & wksQBE(i).bItemsGE)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.ItemsGE = """ & EscapeVBQuotes(wksQBE(i).ItemsGE) & """")
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bItemsLE = " & wksQBE(i).bItemsLE)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.ItemsLE = """ & EscapeVBQuotes(wksQBE(i).ItemsLE) & """")
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bItems0 = " & wksQBE(i).bItems0)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bItems0Trailing = " & wksQBE(i).bItems0Trailing)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.Items0Trailing = """ & EscapeVBQuotes(wksQBE(i).Items0Trailing) & """")
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bPositiveItems = " & wksQBE(i).bPositiveItems)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bNegativeItems = " & wksQBE(i).bNegativeItems)
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bBlankItems = " & wksQBE(i).bBlankItems)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bMixedCase = " & wksQBE(i).bMixedCase)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bLowerCase = " & wksQBE(i).bLowerCase)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bUpperCase = " & wksQBE(i).bUpperCase)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bPunctuation = " & wksQBE(i).bPunctuation)
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bItemsOlderThan = " & wksQBE(i).bItemsOlderThan)
        ' Dates are wrapped in # marks, the Visual Basic date-literal delimiter, around the date's
        ' default string form.
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.ItemsOlderThan = #" & wksQBE(i).ItemsOlderThan & "#")
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bItemsYoungerThan = " & wksQBE(i).bItemsYoungerThan)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.ItemsYoungerThan = #" & wksQBE(i).ItemsYoungerThan & "#")

        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bYearEquals = " & wksQBE(i).bYearEquals)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.YearEquals = " & wksQBE(i).YearEquals)
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bMonthEquals = " & wksQBE(i).bMonthEquals)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.MonthEquals = " & wksQBE(i).MonthEquals)
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bDayEquals = " & wksQBE(i).bDayEquals)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.DayEquals = " & wksQBE(i).DayEquals)
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bDOWEquals = " & wksQBE(i).bDOWEquals)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.DOWEquals = " & wksQBE(i).DOWEquals)
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bDatesBetween = " & wksQBE(i).bDatesBetween)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.DatesBetween1 = #" & wksQBE(i).DatesBetween1 & "#")
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.DatesBetween2 = #" & wksQBE(i).DatesBetween2 & "#")
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bItemsOlderThanDays = " & wksQBE(i).bItemsOlderThanDays)
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.ItemsOlderThanDays = " & wksQBE(i).ItemsOlderThanDays)
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.ItemsOlderThanDaysDate = #" & wksQBE(i).ItemsOlderThanDaysDate & "#")
        
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.bBlankDates = " & wksQBE(i).bBlankDates)
        ' Emitted after all the properties and followed by a blank line that separates this
        ' column's block from the next one.
        ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".QBE.SetColumn")
        ScriptEmitLine("")
        
    End Sub
    Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub
    
    
    '*******************************
    '*
    '*   Load/Save Configuration
    '*
    '*******************************
    
    Private Sub LoadDates()
        
    End Sub
    
    Private Sub SaveDates()
        
        
    End Sub
    
    ''' <summary>
    ''' Saves the controls of the frame on screen into wksQBE only when currentFrameDirty is set,
    ''' and returns True when nothing was dirty. bEdit is passed on to the type-specific save and
    ''' switches on its input checks.
    ''' </summary>
    Private Function SaveCurrentFrame(Optional bEdit As Boolean = False) As Boolean
        Dim bTemp As Boolean
        Dim bSaved As Boolean
        
        bTemp = bEdit
        
        SaveCurrentFrame = True
        
        If currentFrameDirty Then
            ' A frame type other than number, text or date matches no case and leaves bSaved
            ' False, so it is treated as a failed save.
            Select Case currentFrameType
                Case eDataTypes.etNumber
                    bSaved = SaveNumberColumnProperties(currentFrameColumn, bTemp)
                Case eDataTypes.etText
                    bSaved = SaveTextColumnProperties(currentFrameColumn, bTemp)
                Case eDataTypes.etDate
                    bSaved = SaveDateColumnProperties(currentFrameColumn, bTemp)
            End Select
            ' On failure the list selection is moved back to the frame's column. lstColumns is
            ' zero-based while columns are one-based, so column 3 is index 2.
            If Not bSaved Then
                SaveCurrentFrame = False
                ' Initializing is True only while the selected index changes, and it is cleared
                ' right after.
                Initializing = True
                lstColumns.SelectedIndex = currentFrameColumn - 1
                Initializing = False
            Else
                ' Cleared only after a successful save, so a failed save leaves the frame dirty
                ' and a later call tries again.
                currentFrameDirty = False
            End If
        End If
    End Function
    
    
    ''' <summary>
    ''' Saves the number frame: the common criteria first, then the number-only flags. Returns
    ''' False, the Boolean default, when the common save or the trailing-zero check fails, and
    ''' fields written before the failure stay written.
    ''' </summary>
    Private Function SaveNumberColumnProperties(Col As Integer, bEdit As Boolean) As Boolean

        Dim bTemp As Boolean
        
        bTemp = False
        
        ' Must run first because the common save resets bUsed to False; the steps below can only
        ' raise it again.
        If Not SaveCommonColumnProperties(Col, bEdit) Then
            Exit Function
        End If
        
        wksQBE(Col).Band = chkNumberAnd.Checked
        
        wksQBE(Col).bItems0 = chkItems0.Checked
        If wksQBE(Col).bItems0 Then
            wksQBE(Col).bUsed = True
        End If
        If chkItems0Trailing.Checked Then
            wksQBE(Col).bUsed = True
        
            ' The checks run only when bEdit is True. With bEdit False an empty or invalid entry
            ' is accepted and stored.
            If (bEdit) Then
                If (cmbItems0Trailing.Text = "") Then
                    jwMsgBox(aaMsg(2258, "You didn't enter anything for the number of trailing zeros field.", False), True)
                    Exit Function
                End If
                ' ValidateText receives the column's schema type from wksSchema.iColTypes.
                If Not ValidateText(cmbItems0Trailing.Text, wksSchema.iColTypes(Col)) Then
                    Exit Function
                End If
            End If
        End If
        ' The stored flag follows the checkbox only when text is present. For example, a checked
        ' box with empty text and bEdit False stores bItems0Trailing False and empty
        ' Items0Trailing, although bUsed was already set True above from the checkbox alone.
        If cmbItems0Trailing.Text = "" Then
            wksQBE(Col).bItems0Trailing = False
            wksQBE(Col).Items0Trailing = cmbItems0Trailing.Text
        Else
            wksQBE(Col).bItems0Trailing = chkItems0Trailing.Checked
            wksQBE(Col).Items0Trailing = cmbItems0Trailing.Text
        End If
        
        wksQBE(Col).bPositiveItems = chkPositiveItems.Checked
        If wksQBE(Col).bPositiveItems Then
            wksQBE(Col).bUsed = True
        End If
        
        wksQBE(Col).bNegativeItems = chkNegativeItems.Checked
        If wksQBE(Col).bNegativeItems Then
            wksQBE(Col).bUsed = True
        End If
        
        ' Reached only when every check above has passed.
        bTemp = True
        
        SaveNumberColumnProperties = bTemp
        
    End Function
    
    ''' <summary>
    ''' Saves the date frame. Unlike the number and text saves it does not call
    ''' SaveCommonColumnProperties, runs no checks, ignores bEdit and always returns True, so it
    ''' resets bUsed itself.
    ''' </summary>
    Private Function SaveDateColumnProperties(Col As Integer, bEdit As Boolean) As Boolean
        Dim bTemp As Boolean
        
        bTemp = False
        
        ' Reset here so that only the checkboxes checked below mark the column as used.
        wksQBE(Col).bUsed = False
        
        wksQBE(Col).Band = chkDateAnd.Checked
        
        If chkItemsOlderThan.Checked Then wksQBE(Col).bUsed = True
        wksQBE(Col).bItemsOlderThan = chkItemsOlderThan.Checked
        ' Each date and number value is stored even when its checkbox is cleared, so
        ' LoadDateColumnProperties can restore the control's last value.
        wksQBE(Col).ItemsOlderThan = dtItemsOlderThan.Value
        
        
        
        If chkItemsYoungerThan.Checked Then wksQBE(Col).bUsed = True
        wksQBE(Col).bItemsYoungerThan = chkItemsYoungerThan.Checked
        wksQBE(Col).ItemsYoungerThan = dtItemsYoungerThan.Value
        
        If chkYearEquals.Checked Then wksQBE(Col).bUsed = True
        wksQBE(Col).bYearEquals = chkYearEquals.Checked
        ' CInt rounds the value from jwVal to the nearest integer, with halves going to the even
        ' neighbour, and throws OverflowException outside the Integer range. Nothing here catches
        ' that exception.
        wksQBE(Col).YearEquals = CInt(jwVal(txtYearEquals.Text))
        
        If chkMonthEquals.Checked Then wksQBE(Col).bUsed = True
        wksQBE(Col).bMonthEquals = chkMonthEquals.Checked
        wksQBE(Col).MonthEquals = CInt(jwVal(txtMonthEquals.Text))
        
        If chkDayEquals.Checked Then wksQBE(Col).bUsed = True
        wksQBE(Col).bDayEquals = chkDayEquals.Checked
        wksQBE(Col).DayEquals = CInt(jwVal(txtDayEquals.Text))
        
        If chkDOWEquals.Checked Then wksQBE(Col).bUsed = True
        wksQBE(Col).bDOWEquals = chkDOWEquals.Checked
        wksQBE(Col).DOWEquals = CInt(jwVal(txtDOWEquals.Text))

        If chkDatesBetween.Checked Then wksQBE(Col).bUsed = True
        wksQBE(Col).bDatesBetween = chkDatesBetween.Checked
        wksQBE(Col).DatesBetween1 = dtDatesBetween1.Value
        wksQBE(Col).DatesBetween2 = dtDatesBetween2.Value
        
        If chkItemsOlderThanDays.Checked Then wksQBE(Col).bUsed = True
        wksQBE(Col).bItemsOlderThanDays = chkItemsOlderThanDays.Checked
        wksQBE(Col).ItemsOlderThanDays = CInt(jwVal(txtItemsOlderThanDays.Text))
        
        ' Stored unconditionally because it has no checkbox of its own. On load it is enabled
        ' together with the day count by chkItemsOlderThanDays.
        wksQBE(Col).ItemsOlderThanDaysDate = dtItemsOlderThanDaysDate.Value

        wksQBE(Col).bBlankDates = chkBlankDates.Checked
        If wksQBE(Col).bBlankDates Then
            wksQBE(Col).bUsed = True
        End If
        
        bTemp = True
        
        SaveDateColumnProperties = bTemp
    End Function
    
    ''' <summary>
    ''' Saves the text frame: the common criteria, then five pattern flags, each of which sets bUsed
    ''' when checked. Returns False only when the common save fails, and in that case none of these
    ''' flags are written.
    ''' </summary>
    Private Function SaveTextColumnProperties(Col As Integer, bEdit As Boolean) As Boolean
        Dim bTemp As Boolean
        
        bTemp = False

        If Not SaveCommonColumnProperties(Col, bEdit) Then
            Exit Function
        End If
        
        wksQBE(Col).Band = chkTextAnd.Checked
        
        wksQBE(Col).bBlankItems = chkBlankItems.Checked
        wksQBE(Col).bMixedCase = chkMixedCase.Checked
        wksQBE(Col).bLowerCase = chkLowerCase.Checked
        wksQBE(Col).bUpperCase = chkUpperCase.Checked
        wksQBE(Col).bPunctuation = chkPunctuation.Checked
        
        If wksQBE(Col).bBlankItems Then
            wksQBE(Col).bUsed = True
        End If
        If wksQBE(Col).bMixedCase Then
            wksQBE(Col).bUsed = True
        End If
        If wksQBE(Col).bLowerCase Then
            wksQBE(Col).bUsed = True
        End If
        If wksQBE(Col).bUpperCase Then
            wksQBE(Col).bUsed = True
        End If
        If wksQBE(Col).bPunctuation Then
            wksQBE(Col).bUsed = True
        End If
        
        bTemp = True
        
        SaveTextColumnProperties = bTemp
    End Function
    
    
    ''' <summary>
    ''' Saves the four criteria shared by number and text columns: containing, equal to, greater or
    ''' equal, and less or equal. Each one sets bUsed when its box is checked. With bEdit, its text
    ''' must be non-empty and pass ValidateText, otherwise a message is shown and False is returned.
    ''' Last, the stored flag becomes checkbox and non-empty text together, and the text itself is
    ''' stored as typed.
    ''' </summary>
    Private Function SaveCommonColumnProperties(Col As Integer, bEdit As Boolean) As Boolean
        
        Dim bTemp As Boolean
        
        bTemp = False
        
        ' Starting from False lets any criterion below, or a caller's type-specific flag after
        ' this returns, mark the column as used.
        wksQBE(Col).bUsed = False
        
        If chkItemsContaining.Checked Then
            wksQBE(Col).bUsed = True
            
            If (bEdit) Then
                If (cmbItemsContaining.Text = "") Then
                    jwMsgBox(aaMsg(2259, "You didn't enter anything for the Items Containing field.", False), True)
                    ' This early exit returns False; criteria saved earlier in this function stay
                    ' written in wksQBE(Col).
                    Exit Function
                End If
                If Not ValidateText(cmbItemsContaining.Text, wksSchema.iColTypes(Col)) Then
                    Exit Function
                End If
            End If
            
        End If
        ' For example, an unchecked box with the text abc stores bItemsContaining False and still
        ' keeps abc in ItemsContaining.
        If cmbItemsContaining.Text = "" Then
            wksQBE(Col).bItemsContaining = False
            wksQBE(Col).ItemsContaining = cmbItemsContaining.Text
        Else
            wksQBE(Col).bItemsContaining = chkItemsContaining.Checked
            wksQBE(Col).ItemsContaining = cmbItemsContaining.Text
        End If
        
        
        If chkItemsEQ.Checked Then
            wksQBE(Col).bUsed = True
            
            If (bEdit) Then
                If (cmbItemsEQ.Text = "") Then
                    jwMsgBox(aaMsg(2260, "You didn't enter anything for the Items Equal To field.", False), True)
                    Exit Function
                End If
                If Not ValidateText(cmbItemsEQ.Text, wksSchema.iColTypes(Col)) Then
                    Exit Function
                End If
            End If
            
        End If
        If cmbItemsEQ.Text = "" Then
            wksQBE(Col).bItemsEQ = False
            wksQBE(Col).ItemsEQ = cmbItemsEQ.Text
        Else
            wksQBE(Col).bItemsEQ = chkItemsEQ.Checked
            wksQBE(Col).ItemsEQ = cmbItemsEQ.Text
        End If
        
        If chkItemsGE.Checked Then
            wksQBE(Col).bUsed = True
            
            If (bEdit) Then
                If (cmbItemsGE.Text = "") Then
                    jwMsgBox(aaMsg(2261, "You didn't enter anything for the Items >= To field.", False), True)
                    Exit Function
                End If
                
                If Not ValidateText(cmbItemsGE.Text, wksSchema.iColTypes(Col)) Then
                    Exit Function
                End If
            End If
        End If
        ' Gives the same result as the If/Else form used for the other criteria, written as one
        ' expression.
        wksQBE(Col).bItemsGE = chkItemsGE.Checked AndAlso cmbItemsGE.Text <> ""
        wksQBE(Col).ItemsGE = cmbItemsGE.Text
        
        If chkItemsLE.Checked Then
            wksQBE(Col).bUsed = True
            
            If (bEdit) Then
                If (cmbItemsLE.Text = "") Then
                    jwMsgBox(aaMsg(2262, "You didn't enter anything for the Items <= To field.", False), True)
                    Exit Function
                End If
                If Not ValidateText(cmbItemsLE.Text, wksSchema.iColTypes(Col)) Then
                    Exit Function
                End If
            End If
        End If
        If cmbItemsLE.Text = "" Then
            wksQBE(Col).bItemsLE = False
            wksQBE(Col).ItemsLE = cmbItemsLE.Text
        Else
            wksQBE(Col).bItemsLE = chkItemsLE.Checked
            wksQBE(Col).ItemsLE = cmbItemsLE.Text
        End If
        
        
        
        bTemp = True
        
        SaveCommonColumnProperties = bTemp
        
        
    End Function
    
    '*******************************
    '*
    '*   Load columns to their saved defaults
    '*
    '*******************************
    Private Sub LoadNumberColumnProperties(Col As Integer)
        ' Fills the shared controls first, in the same order as SaveNumberColumnProperties saves
        ' them.
        LoadCommonColumnProperties(Col)
        
        chkNumberAnd.Checked = wksQBE(Col).Band
        
        chkItems0.Checked = wksQBE(Col).bItems0
        
        chkItems0Trailing.Checked = wksQBE(Col).bItems0Trailing
        cmbItems0Trailing.Text = wksQBE(Col).Items0Trailing
        ' The combo box is enabled only while its restored checkbox is checked.
        If chkItems0Trailing.Checked Then
            cmbItems0Trailing.Enabled = True
        Else
            cmbItems0Trailing.Enabled = False
        End If
        
        chkPositiveItems.Checked = wksQBE(Col).bPositiveItems
        
        chkNegativeItems.Checked = wksQBE(Col).bNegativeItems

        ' Stacks the number frame directly under frameCommon at the same left edge. For example,
        ' frameCommon at Top 40 with Height 200 puts frameNumbers at Top 240.
        frameNumbers.Top = frameCommon.Top + frameCommon.Height
        frameNumbers.Left = frameCommon.Left
        frameNumbers.Visible = True
        
    End Sub
    
    ''' <summary>
    ''' Restores a date column's controls without loading the common criteria, which matches
    ''' SaveDateColumnProperties. It shows frameDates at Frame1Top and Frame1Left rather than under
    ''' frameCommon.
    ''' </summary>
    Private Sub LoadDateColumnProperties(Col As Integer)
        ' Any error is skipped and the next statement runs, so the remaining controls are still
        ' loaded and the frame is still shown. One such error is a DateTimePicker rejecting a
        ' value outside its MinDate and MaxDate with ArgumentOutOfRangeException.
        On Error Resume Next
        
        chkDateAnd.Checked = wksQBE(Col).Band
        
        chkItemsOlderThan.Checked = wksQBE(Col).bItemsOlderThan
        ' Each input is enabled or disabled from its restored checkbox before its value is set.
        If chkItemsOlderThan.Checked Then
            dtItemsOlderThan.Enabled = True
        Else
            dtItemsOlderThan.Enabled = False
        End If
        dtItemsOlderThan.Value = wksQBE(Col).ItemsOlderThan
        
        chkItemsYoungerThan.Checked = wksQBE(Col).bItemsYoungerThan
        If chkItemsYoungerThan.Checked Then
            dtItemsYoungerThan.Enabled = True
        Else
            dtItemsYoungerThan.Enabled = False
        End If
        dtItemsYoungerThan.Value = wksQBE(Col).ItemsYoungerThan
        
        chkYearEquals.Checked = wksQBE(Col).bYearEquals
        If chkYearEquals.Checked Then
            txtYearEquals.Enabled = True
        Else
            txtYearEquals.Enabled = False
        End If
        ' CStr writes the stored integer as text, which SaveDateColumnProperties later reads back
        ' through jwVal and CInt.
        txtYearEquals.Text = CStr(wksQBE(Col).YearEquals)
        
        chkMonthEquals.Checked = wksQBE(Col).bMonthEquals
        If chkMonthEquals.Checked Then
            txtMonthEquals.Enabled = True
        Else
            txtMonthEquals.Enabled = False
        End If
        txtMonthEquals.Text = CStr(wksQBE(Col).MonthEquals)
        
        chkDayEquals.Checked = wksQBE(Col).bDayEquals
        If chkDayEquals.Checked Then
            txtDayEquals.Enabled = True
        Else
            txtDayEquals.Enabled = False
        End If
        txtDayEquals.Text = CStr(wksQBE(Col).DayEquals)
        
        chkDOWEquals.Checked = wksQBE(Col).bDOWEquals
        If chkDOWEquals.Checked Then
            txtDOWEquals.Enabled = True
        Else
            txtDOWEquals.Enabled = False
        End If
        txtDOWEquals.Text = CStr(wksQBE(Col).DOWEquals)

        chkDatesBetween.Checked = wksQBE(Col).bDatesBetween
        If chkDatesBetween.Checked Then
            dtDatesBetween1.Enabled = True
            dtDatesBetween2.Enabled = True
        Else
            dtDatesBetween1.Enabled = False
            dtDatesBetween2.Enabled = False
        End If
        dtDatesBetween1.Value = wksQBE(Col).DatesBetween1
        dtDatesBetween2.Value = wksQBE(Col).DatesBetween2
        
        chkItemsOlderThanDays.Checked = wksQBE(Col).bItemsOlderThanDays
        ' The day count and its date picker are both enabled or disabled by this one checkbox.
        If chkItemsOlderThanDays.Checked Then
            txtItemsOlderThanDays.Enabled = True
            dtItemsOlderThanDaysDate.Enabled = True
        Else
            txtItemsOlderThanDays.Enabled = False
            dtItemsOlderThanDaysDate.Enabled = False
        End If
        txtItemsOlderThanDays.Text = CStr(wksQBE(Col).ItemsOlderThanDays)
        dtItemsOlderThanDaysDate.Value = wksQBE(Col).ItemsOlderThanDaysDate
        
        chkBlankDates.Checked = wksQBE(Col).bBlankDates
        
        
        
        frameDates.Top = Frame1Top
        frameDates.Left = Frame1Left
        frameDates.Visible = True
        
    End Sub

    
    Private Sub LoadTextColumnProperties(Col As Integer)

        ' Loads the shared criteria, then the five pattern flags, then places frameText under
        ' frameCommon at the same left edge, as the number frame is placed.
        LoadCommonColumnProperties(Col)
        
        chkTextAnd.Checked = wksQBE(Col).Band
        
        chkBlankItems.Checked = wksQBE(Col).bBlankItems
        chkMixedCase.Checked = wksQBE(Col).bMixedCase
        chkLowerCase.Checked = wksQBE(Col).bLowerCase
        chkUpperCase.Checked = wksQBE(Col).bUpperCase
        chkPunctuation.Checked = wksQBE(Col).bPunctuation

        frameText.Top = frameCommon.Top + frameCommon.Height
        frameText.Left = frameCommon.Left
        frameText.Visible = True
        
    End Sub

    
End Class
