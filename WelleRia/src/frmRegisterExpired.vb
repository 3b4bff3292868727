''' <summary>
''' Shows the screen for an expired evaluation. Initialize loads a language-specific expiration
''' text. If that text is empty, it uses two built-in messages instead. It then drops comment lines,
''' shows the result and positions the form. Initialize returns False and stops early when
''' adFormInitialize fails. Three buttons open URLs resolved from the "main" resource variables,
''' Done opens the Register form, and every close runs adFormDispose.
''' </summary>
Friend Class frmRegisterExpired
    Inherits System.Windows.Forms.Form

    Private Function StripComments(ByVal txt As String) As String
        Const CommentChar As String = ";"

        Dim lines() As String = TextToArray(txt)
        Dim UpperLine As Integer = lines.GetUpperBound(0)
        Dim result As String

        result = ""

        ' Drops each line whose first non-blank character is ";" and appends CRLF to each kept
        ' line, so "; note" + CRLF + "Hello" becomes "Hello" + CRLF.
        For i As Integer = 0 To UpperLine
            If lines(i).Trim.StartsWith(CommentChar) = False Then
                result = result & lines(i) & vbCrLf
            End If
        Next

        StripComments = result
    End Function

    Private Function GetNagFile() As String
        Dim fname As String

        fname = FindLanguageFile("Expiration")
        GetNagFile = LoadTextFile(fname, "", False)
    End Function

    Public Function Initialize() As Boolean
        Dim nagfile As String

        Initialize = False

        If adFormInitialize(Me, True) = False Then Exit Function

        nagfile = GetNagFile()
        ' The fallback text also goes through StripComments, which leaves it unchanged because
        ' neither message starts with ";".
        If nagfile = "" Then
            nagfile = aaMsg(2298, "Your evaluation version of this software has expired.", False) & vbCrLf & vbCrLf
            nagfile = nagfile & aaMsg(2299, "If you need to extend your trial period then let us know by clicking on the Contact button.", False)
        End If
        Me.Text1.Text = StripComments(nagfile)
        ' Puts the caret at the start of the text.
        Me.Text1.SelectionStart = 0
        PositionForm(Me, 0)

        Initialize = True
    End Function

    Private Sub frmRegisterExpired_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdBuyNow_Click(sender As System.Object, e As System.EventArgs) Handles cmdBuyNow.Click
        Dim url As String

        url = oResources.Variables("main").SubstituteVariables("%obtainlicenseurl%")

        x3264.ShellExecute(0, "open", url, "", "", 1)
    End Sub

    Private Sub cmdLearnMore_Click(sender As System.Object, e As System.EventArgs) Handles cmdLearnMore.Click
        Dim url As String

        url = oResources.Variables("main").SubstituteVariables("%otwurl%")

        x3264.ShellExecute(0, "open", url, "", "", 1)
    End Sub

    Private Sub cmdDone_Click(sender As System.Object, e As System.EventArgs) Handles cmdDone.Click
        ' Opens Register before closing this form, and closing then triggers the FormClosing
        ' handler's adFormDispose.
        xlaShowForm("Register", True, True, True, Nothing)
        Me.Close()
    End Sub

    Private Sub cmdContact_Click(sender As System.Object, e As System.EventArgs) Handles cmdContact.Click
        Dim url As String

        url = oResources.Variables("main").SubstituteVariables("%contacturl%")

        x3264.ShellExecute(0, "open", url, "", "", 1)
    End Sub

    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
