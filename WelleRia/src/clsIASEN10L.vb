''' <summary>
''' The add-in's own licence manager, driven late-bound by clsLicenseManager. It can neither register
''' this copy nor grant an evaluation: it finds this machine's IDs and keeps them under
''' RegistrySubkey, refuses every key, and reports the copy as unregistered and expired. The state
''' fields are ReadOnly, so clsLicenseManager's MarshalParameters cannot set them.
''' </summary>
Friend Class clsIASEN10L
    Public ReadOnly Registered As Boolean = False
    Public ReadOnly Expired As Boolean = True
    Public ReadOnly DaysLeft As Integer = 0
    Public ReadOnly RunsLeft As Integer = 0
    Public ReadOnly ServiceLevel As Integer = 100
    Public ReadOnly Subscription As Boolean = False
    Public ReadOnly ExpireDate As Date = Nothing
    Public TrialDays As Integer
    Public EvaluationID As String = ""
    Public MachineID As String = ""
    Public RegistrationID As String = ""
    Public RememberMID As Boolean = True
    Public UseMACAddress As Boolean = False
    Public FileMask As String = ""
    Public RegistrySubkey As String = ""

    ''' <summary>
    ''' The evaluation ID is made once and kept. The machine ID comes from the computer's name and
    ''' is kept when RememberMID is set, so a renamed machine keeps the ID it was first given.
    ''' </summary>
    Public Function GetRegistrationInfo(ByRef strError As String) As Boolean
        strError = ""
        EvaluationID = GetRegistrySetting(RegistrySubkey, "EvaluationID", "")
        If EvaluationID = "" Then EvaluationID = Guid.NewGuid.ToString.ToUpper
        MachineID = If(RememberMID, GetRegistrySetting(RegistrySubkey, "MachineID", ""), "")
        If MachineID = "" Then
            MachineID = New Guid(System.Security.Cryptography.MD5.Create.ComputeHash(System.Text.Encoding.UTF8.GetBytes(ComputerName()))).ToString.ToUpper
        End If
        Return SaveRegistrationInfo(strError)
    End Function

    ''' <summary>
    ''' No key is valid here, so the check always finds the copy unregistered and expired; strError
    ''' says why.
    ''' </summary>
    Public Function CheckRegistration(ByRef strError As String) As Boolean
        If RegistrationID = "" Then
            strError = aaMsg(2298, "Your evaluation version of this software has expired.", False)
        Else
            strError = aaMsg(2227, "Invalid key", False)
        End If
        Return True
    End Function

    Public Function ValidateEvaluationID(ByVal ID As String, ByRef strError As String) As Boolean
        Return RefuseKey(strError)
    End Function

    Public Function ValidateMachineID(ByVal ID As String, ByRef strError As String) As Boolean
        Return RefuseKey(strError)
    End Function

    Public Function ValidateRegistrationID(ByVal ID As String, ByRef strError As String) As Boolean
        Return RefuseKey(strError)
    End Function

    Private Function RefuseKey(ByRef strError As String) As Boolean
        strError = aaMsg(2227, "Invalid key", False)
        Return False
    End Function

    ''' <summary>
    ''' Keeps the IDs only; there is no registration to save.
    ''' </summary>
    Public Function SaveRegistrationInfo(ByRef strError As String) As Boolean
        SaveRegistrySetting(RegistrySubkey, "EvaluationID", EvaluationID)
        If RememberMID Then SaveRegistrySetting(RegistrySubkey, "MachineID", MachineID)
        Return True
    End Function

    Public Function DeleteRegistration(ByVal strPswd As String, ByRef strError As String) As Boolean
        strError = "This copy is not registered."
        Return False
    End Function

    ''' <summary>
    ''' The copy is always expired, so there is nothing to end.
    ''' </summary>
    Public Sub ExpireNow()
    End Sub

    ''' <summary>
    ''' Grants nothing: this manager gives no evaluation days.
    ''' </summary>
    Public Sub Extend(ByVal nDays As Integer)
    End Sub
End Class
