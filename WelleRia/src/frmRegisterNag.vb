''' <summary>
''' Shows the evaluation reminder dialog. Initialize fills the text box from the "Evaluation"
''' language file, or builds a default message from gobjAppSentinel's days or runs left, then drops
''' ";" comment lines and fills in placeholders. Buttons open resource-defined URLs or the Register
''' form. Done passes the three Continue fields to xlAddinDispatch, so callers must set those fields
''' before the user clicks it.
''' </summary>
Friend Class frmRegisterNag

    ''' <summary>
    ''' These three values are held until Done is clicked and are then passed unchanged to
    ''' xlAddinDispatch.
    ''' </summary>
    Public ContinueParam As String = ""
    Public ContinueCaption As String = ""
    Public ContinuebToggle As Boolean = False

    ''' <summary>
    ''' Each line from TextToArray is kept and ended with vbNewLine unless its trimmed form starts
    ''' with ";"; for example, "; note" and "Hello" become "Hello" plus a newline.
    ''' </summary>
    Private Function StripComments(ByVal txt As String) As String

        Dim intY As Integer
        Dim intX As Integer
        Dim strAllText As String
        Dim strLines() As String

        strLines = TextToArray(txt)
        intY = strLines.GetUpperBound(0)

        strAllText = ""
        For intX = 0 To intY
            If Not strLines(intX).Trim.StartsWith(";") Then
                strAllText &= strLines(intX) & vbNewLine
            End If
        Next intX

        StripComments = strAllText

    End Function

    Private Function GetNagFile() As String

        GetNagFile = LoadTextFile(modGlobals.FindLanguageFile("Evaluation"), "", False)

    End Function

    Public Function Initialize() As Boolean

        Dim strText As String

        ' If form setup fails, the function returns its default False without filling the text.
        If (Not adFormInitialize(Me, True)) Then Exit Function

        strText = GetNagFile()
        If strText = "" Then

            strText = "Currently, you are licensed to use this software for evaluation purposes only." & vbNewLine
            strText &= vbNewLine
            ' A nonzero DaysLeft counts as True, so 5 days gives the days sentence and 0 days
            ' falls through to RunsLeft.
            If gobjAppSentinel Is Nothing Then
                strText &= "There is a problem with the license manager." & vbNewLine
            ElseIf gobjAppSentinel.DaysLeft Then
                strText &= "You have " & gobjAppSentinel.DaysLeft & " day(s) remaining before this evaluation version of " & THISAPP & " expires." & vbNewLine
            Else
                strText &= "You have " & gobjAppSentinel.RunsLeft & " runs(s) remaining before this evaluation version of " & THISAPP & " expires." & vbNewLine
            End If
            strText &= vbNewLine
            strText &= "Thank you for evaluating " & THISAPP
            strText &= vbNewLine & vbNewLine
            strText &= "If you need to extend your trial period then let us know by clicking on the Contact button."

        End If

        ' This also runs on the built-in text, which has no ";" lines, so that text passes through
        ' unchanged.
        strText = StripComments(strText)    'don't waste screen space

        ' Only one placeholder is replaced, chosen by the same DaysLeft test; the other stays
        ' literal.
        If gobjAppSentinel Is Nothing Then
            'ignore
        ElseIf gobjAppSentinel.DaysLeft Then
            strText = Replace(strText, "%daysleft%", gobjAppSentinel.DaysLeft)
        Else
            strText = Replace(strText, "%runsleft%", gobjAppSentinel.RunsLeft)
        End If
        Text1.Text = strText
        ' Puts the caret at the start so the top of the message shows.
        Text1.SelectionStart = 0

        PositionForm(Me, 0)

        Initialize = True

    End Function

    Private Sub frmRegisterNag_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        adFormDispose(Me, True)

    End Sub

    Private Sub cmdBuyNow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBuyNow.Click
        Dim strURL As String

        strURL = oResources.Variables("main").SubstituteVariables("%obtainlicenseurl%")

        x3264.ShellExecute(0, "open", strURL, "", "", 1)

    End Sub

    Private Sub cmdLearnMore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLearnMore.Click
        Dim strURL As String

        strURL = oResources.Variables("main").SubstituteVariables("%otwurl%")

        x3264.ShellExecute(0, "open", strURL, "", "", 1)

    End Sub

    Private Sub cmdRegister_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRegister.Click

        xlaShowForm("Register", True, True, True, Nothing)
        Me.Close()

    End Sub

    Private Sub cmdContact_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdContact.Click
        Dim strURL As String

        strURL = oResources.Variables("main").SubstituteVariables("%contacturl%")

        x3264.ShellExecute(0, "open", strURL, "", "", 1)

    End Sub

    Private Sub cmdDone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDone.Click

        ' The form is hidden before the dispatch, so the add-in command runs with the dialog off
        ' screen; Close then raises FormClosing, which calls adFormDispose again.
        adFormDispose(Me, True)
        Me.Hide()

        Call xlAddinDispatch(ContinueParam, ContinueCaption, ContinuebToggle, False)

        Me.Close()

    End Sub

End Class
