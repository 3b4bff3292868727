''' <summary>
''' Opened by the Register form's Get Key button. It shows the evaluation and machine IDs that the
''' licence manager gives, for the user to copy into a request for a key, and opens the product's
''' contact page. It makes no key.
''' </summary>
Friend Class frmRegisterGetKey

    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me, True) Then Return False
        ' Without a license manager the ID boxes stay empty, as on the Register form.
        If gobjAppSentinel IsNot Nothing Then
            txtEvaluationID.Text = gobjAppSentinel.EvaluationID
            txtMachineID.Text = gobjAppSentinel.MachineID
        End If
        PositionForm(Me, 0)
        Return True
    End Function

    Private Sub frmRegisterGetKey_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdContact.Click
        BrowseWeb(oResources.Variables("main").SubstituteVariables("%contacturl%"))
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
