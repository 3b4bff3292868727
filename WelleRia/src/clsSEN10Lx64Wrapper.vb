''' <summary>
''' The add-in's side of SEN10Lx64Wrapper.exe, which runs the licence component in a process of its
''' own. Each call writes the inputs under HKCU\AppHKCU\SEN10L, starts the program beside the
''' add-in with AppHKCU as its command line and, once it has set RequestCompleted, reads the status,
''' the error and the _Out values back. clsLicenseManager drives it late-bound.
''' </summary>
Friend Class clsSEN10Lx64Wrapper
    Private Const Section As String = "SEN10L"
    Public Registered As Boolean
    Public TrialDays As Integer
    Public DaysLeft As Integer
    Public RunsLeft As Integer
    Public EvaluationID As String = ""
    Public MachineID As String = ""
    Public RegistrationID As String = ""
    Public RememberMID As Boolean
    Public UseMACAddress As Boolean
    Public FileMask As String = ""
    Public RegistrySubkey As String = ""

    Public Function GetRegistrationInfo(ByRef strError As String) As Boolean
        Return RunRequest("GetRegistrationInfo", "", strError)
    End Function
    Public Function CheckRegistration(ByRef strError As String) As Boolean
        Return RunRequest("CheckRegistration", "", strError)
    End Function
    Public Function ValidateEvaluationID(ByVal EvaluationID As String, ByRef strError As String) As Boolean
        Return RunRequest("ValidateEvaluationID", EvaluationID, strError)
    End Function
    Public Function ValidateMachineID(ByVal MachineID As String, ByRef strError As String) As Boolean
        Return RunRequest("ValidateMachineID", MachineID, strError)
    End Function
    Public Function ValidateRegistrationID(ByVal RegistrationID As String, ByRef strError As String) As Boolean
        Return RunRequest("ValidateRegistrationID", RegistrationID, strError)
    End Function
    Public Function SaveRegistrationInfo(ByRef strError As String) As Boolean
        Return RunRequest("SaveRegistrationInfo", "", strError)
    End Function
    Public Function DeleteRegistration(ByVal strPswd As String, ByRef strError As String) As Boolean
        Return RunRequest("DeleteRegistration", strPswd, strError)
    End Function

    ''' <summary>
    ''' Returns the program's RequestStatus, or False with the reason in strError when it could not
    ''' be started or ended without setting RequestCompleted.
    ''' </summary>
    Private Function RunRequest(ByVal sRequest As String, ByVal sParameter As String, ByRef strError As String) As Boolean
        SaveRegistrySetting(Section, "TrialDays", TrialDays)
        SaveRegistrySetting(Section, "RegistrationID", RegistrationID)
        SaveRegistrySetting(Section, "RememberMID", RememberMID)
        SaveRegistrySetting(Section, "UseMACAddress", UseMACAddress)
        SaveRegistrySetting(Section, "FileMask", FileMask)
        SaveRegistrySetting(Section, "RegistrySubkey", RegistrySubkey)
        SaveRegistrySetting(Section, "Request", sRequest)
        SaveRegistrySetting(Section, "RequestParameter", sParameter)
        SaveRegistrySetting(Section, "RequestCompleted", False)
        Try
            ' The program writes RequestCompleted last and then exits, so its exit is the wait. Mono
            ' splits the arguments as a Unix shell does, where a backslash escapes the next character.
            Dim sArgs As String = If(Type.GetType("Mono.Runtime") Is Nothing, AppHKCU, AppHKCU.Replace("\", "\\"))
            Process.Start(New ProcessStartInfo(IO.Path.Combine(AppPath, "SEN10Lx64Wrapper.exe"), sArgs) With {.UseShellExecute = False}).WaitForExit()
        Catch ex As Exception
            strError = ex.Message
            Return False
        End Try
        If Not CBool(GetRegistrySetting(Section, "RequestCompleted", False)) Then
            strError = "SEN10Lx64Wrapper did not complete the request " & sRequest
            Return False
        End If
        ' After DeleteRegistration the program leaves the _Out values of the previous request.
        Registered = GetRegistrySetting(Section, "Registered_Out", Registered)
        TrialDays = GetRegistrySetting(Section, "TrialDays_Out", TrialDays)
        DaysLeft = GetRegistrySetting(Section, "DaysLeft_Out", DaysLeft)
        RunsLeft = GetRegistrySetting(Section, "RunsLeft_Out", RunsLeft)
        EvaluationID = GetRegistrySetting(Section, "EvaluationID_Out", EvaluationID)
        MachineID = GetRegistrySetting(Section, "MachineID_Out", MachineID)
        RegistrationID = GetRegistrySetting(Section, "RegistrationID_Out", RegistrationID)
        RememberMID = GetRegistrySetting(Section, "RememberMID_Out", RememberMID)
        UseMACAddress = GetRegistrySetting(Section, "UseMACAddress_Out", UseMACAddress)
        strError = GetRegistrySetting(Section, "RequestError", "")
        Return CBool(GetRegistrySetting(Section, "RequestStatus", False))
    End Function
End Class
