''' <summary>
''' The About box: product name, version and licence state. adFormInitialize runs
''' LoadFormResources, whose frmAbout case sets the caption and copies the white-label logo into
''' picAbout; without a white label the form keeps its own logo.
''' </summary>
Friend Class frmAbout

    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me, True) Then Return False
        lblProduct.Text = GetWhiteLabelAppName()
        lblVersion.Text = "Version " & AppMajorVersion & "." & AppMinorVersion & "." & AppRevision
        If Not bUsingAS Then
            lblLicense.Text = aaMsg(2293, "This product does not require registration", False)
        ElseIf bRegistered Then
            lblLicense.Text = aaMsg(2294, "This product is already registered.", False)
        ElseIf bExpired Or gobjAppSentinel Is Nothing Then
            lblLicense.Text = aaMsg(2298, "Your evaluation version of this software has expired.", False)
        Else
            lblLicense.Text = "You have " & gobjAppSentinel.DaysLeft & " day(s) remaining before this evaluation version of " & THISAPP & " expires."
        End If
        PositionForm(Me, 0)
        Return True
    End Function

    Private Sub frmAbout_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        adFormDispose(Me, True)
    End Sub

    ''' <summary>
    ''' cmdOK is both the AcceptButton and the CancelButton, so Enter and Esc also land here.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

End Class
