''' <summary>
''' Checks a registration key for the application and, on success, copies the licence state from
''' gobjAppSentinel into global variables. Initialize must run before the form is shown: when bVBIDE
''' is False it refuses if bUsingAS is False or the copy is already registered at service level 100,
''' then fills the evaluation and machine IDs and positions the form. cmdDone_Click branches on the
''' txtRID text: an expire code, an "IA-" key, or a full registration ID checked step by step.
''' Closing the form disposes it through adFormDispose.
''' </summary>
Friend Class frmRegister

    Public Function Initialize() As Boolean

        ' Any early exit leaves the result False so the caller can skip showing the form.
        Initialize = False
        If Not adFormInitialize(Me, True) Then GoTo initializeExit

        With Me

            If Not bVBIDE Then
                If Not bUsingAS Then
                    jwMsgBox(aaMsg(2293, "This product does not require registration", False), True)
                    GoTo initializeExit
                ElseIf bRegistered And gServiceLevel = 100 Then
                    jwMsgBox(aaMsg(2294, "This product is already registered.", False), True)
                    GoTo initializeExit
                End If
            End If

            If gobjAppSentinel IsNot Nothing Then
                .txtEvaluationID.Text = gobjAppSentinel.EvaluationID
                .txtMachineID.Text = gobjAppSentinel.MachineID
            End If

            PositionForm(Me, 0)

            Initialize = True

        End With

initializeExit:

    End Function

    Private Sub frmRegister_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        adFormDispose(Me, True)

    End Sub

    Private Sub cmdContact_Click(sender As Object, e As System.EventArgs) Handles cmdContact.Click
        x3264.ShellExecute(0, "open", oResources.Variables("main").SubstituteVariables("%contacturl%"), "", "", 1)
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdGetKey_Click(sender As Object, e As System.EventArgs) Handles cmdGetKey.Click
        xlaShowForm("RegisterGetKey", False, True, True, Nothing)
        Me.Close()
    End Sub


    Private Sub cmdDone_Click(sender As System.Object, e As System.EventArgs) Handles cmdDone.Click

        Dim sMsg As String = ""

        If gobjAppSentinel Is Nothing Then
            jwMsgBox("There is a problem with the license manager", True)
            Exit Sub
        End If

        ' The code matches only within the current hour; at 14:30 the text must be exactly
        ' "IA-EXPIRE-14".
        If txtRID.Text = "IA-EXPIRE-" & Hour(Now) Then

            ExpireLicenseManager()

        ElseIf txtRID.Text.StartsWith("IA-") Then
            ' Mid from position 4 drops the three-character "IA-" prefix, so "IA-ABC" passes
            ' "ABC".
            If ValidateRegistrationKey(Mid(txtRID.Text, 4), True) Then
                ExtendLicenseManager(15)
                oAddin.InvalidateRibbon()
            Else
                jwMsgBox(aaMsg(2227, "Invalid key", False), True)
                Exit Sub
            End If
        Else

            ' Each check writes its reason into sMsg, which is shown before leaving so the form
            ' stays open for correction.
            If Not gobjAppSentinel.ValidateEvaluationID(txtEvaluationID.Text, sMsg) Then
                jwMsgBox(sMsg, True)
                Exit Sub
            End If

            If Not gobjAppSentinel.ValidateMachineID(txtMachineID.Text, sMsg) Then
                jwMsgBox(sMsg, True)
                Exit Sub
            End If

            If Not gobjAppSentinel.ValidateRegistrationID(txtRID.Text, sMsg) Then
                jwMsgBox(sMsg, True)
                txtRID.Select()
                Exit Sub
            End If

            ' The ID is set before CheckRegistration is called and reset to empty if that check
            ' fails.
            gobjAppSentinel.RegistrationID = txtRID.Text

            If Not gobjAppSentinel.CheckRegistration(sMsg) Then
                jwMsgBox(sMsg, True)
                gobjAppSentinel.RegistrationID = ""
                txtRID.Select()
                Exit Sub
            End If

            ' A check can succeed yet leave Registered False, which still keeps the form open.
            If Not gobjAppSentinel.Registered Then
                jwMsgBox(sMsg, True)
                txtRID.Select()
                Exit Sub
            End If

            ' Globals are refreshed after saving so the ribbon, invalidated next, reflects the new
            ' state.
            gobjAppSentinel.SaveRegistrationInfo(sMsg)
            gServiceLevel = gobjAppSentinel.ServiceLevel
            gSubscription = gobjAppSentinel.Subscription
            gExpireDate = gobjAppSentinel.ExpireDate
            bExpired = gobjAppSentinel.Expired
            bRegistered = gobjAppSentinel.Registered
            oAddin.InvalidateRibbon()
            jwMsgBox(aaMsg(2297, "Registration Complete.", False) & vbNewLine & vbNewLine & aaMsg(1758, "Thank you for Choosing ", False) & THISAPP, True)
            xlaSaveSetting("Settings", "Version", AppMajorVersion.ToString)
        End If

        Me.Close()

    End Sub

End Class
