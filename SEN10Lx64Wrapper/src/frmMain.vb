''' <summary>
''' Runs one registration request per launch, using the current-user registry as its only channel
''' for input and output. The command line names the HKCU subkey that holds the "SEN10L" section.
''' The stored settings are copied into a SEN10L.Registration object, registration info is loaded,
''' and the operation named by the "Request" value runs with "RequestParameter". The object's
''' properties are then written back as "_Out" values, except after DeleteRegistration.
''' RequestStatus and RequestError are written, then RequestCompleted, on both the normal and the
''' failure path, and the form closes.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' Created at the start of ProcessRequest and released and cleared at its end, so it exists
    ''' only for the one request.
    ''' </summary>
    Private oAS As SEN10L.Registration

    ''' <summary>
    ''' Closing inside Load means the form ends right after its single request.
    ''' </summary>
    Private Sub frmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ProcessRequest()
        Me.Close()
    End Sub

    Private Sub ProcessRequest()
        Dim sRequest As String
        Dim sRequestParameter As String
        Dim sError As String
        Dim bReturn As Boolean
        Dim bValue As Boolean
        Dim ex As Exception
        Try
            ' Sets the module-wide root subkey that every registry call below uses when no
            ' explicit root is given, so it must come before any of them.
            AppHKCU = Command()
            oAS = New SEN10L.Registration
            bValue = True
            ' Settings are copied in before GetRegistrationInfo so the object works with the
            ' stored values rather than its own defaults.
            Call UnMarshalProperties()
            sRequest = GetRegistrySetting("SEN10L", "Request", "", regRoot:="", RegHive:=modRegistryUtils.HKCU)
            sRequestParameter = GetRegistrySetting("SEN10L", "RequestParameter", "", regRoot:="", RegHive:=modRegistryUtils.HKCU)
            bReturn = False
            sError = ""
            ' Runs for every request, which is why the "GetRegistrationInfo" case only has to
            ' report success.
            Call oAS.GetRegistrationInfo(sError)
            Select Case sRequest
                Case "ValidateEvaluationID"
                    bReturn = oAS.ValidateEvaluationID(sRequestParameter, sError)
                Case "ValidateMachineID"
                    bReturn = oAS.ValidateMachineID(sRequestParameter, sError)
                Case "ValidateRegistrationID"
                    bReturn = oAS.ValidateRegistrationID(sRequestParameter, sError)
                Case "CheckRegistration"
                    bReturn = oAS.CheckRegistration(sError)
                Case "SaveRegistrationInfo"
                    bReturn = oAS.SaveRegistrationInfo(sError)
                Case "GetRegistrationInfo"
                    bReturn = True
                Case "DeleteRegistration"
                    bReturn = oAS.DeleteRegistration(sRequestParameter, sError)
                    ' Delete skips writing the "_Out" values back.
                    bValue = False
                Case Else
                    ' An unrecognised request leaves the status False.
                    sError = "Unknown Request"
            End Select
            If bValue Then
                Call MarshalProperties()
            End If
            SaveRegistrySetting("SEN10L", "RequestStatus", bReturn)
            SaveRegistrySetting("SEN10L", "RequestError", sError)
            SaveRegistrySetting("SEN10L", "RequestCompleted", True)
            ' Releases the COM reference explicitly instead of waiting for garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(oAS) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oAS)
            oAS = Nothing
        Catch ex
            ' Nested so that a registry failure while reporting the error is swallowed and does
            ' not escape Load.
            Try
                SaveRegistrySetting("SEN10L", "RequestStatus", False)
                SaveRegistrySetting("SEN10L", "RequestError", ex.Message)
                SaveRegistrySetting("SEN10L", "RequestCompleted", True)
            Catch ex2 As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Missing values fall back to these defaults, for example TrialDays becomes 30 when no value
    ''' is stored.
    ''' </summary>
    Private Sub UnMarshalProperties()
        oAS.TrialDays = GetRegistrySetting("SEN10L", "TrialDays", 30)
        oAS.RegistrationID = GetRegistrySetting("SEN10L", "RegistrationID", "XXXXXXXX-XXXX-XXXX-XXXX-XXXXXXXXXXXX")
        oAS.RememberMID = GetRegistrySetting("SEN10L", "RememberMID", True)
        oAS.UseMACAddress = GetRegistrySetting("SEN10L", "UseMACAddress", False)
        oAS.FileMask = GetRegistrySetting("SEN10L", "FileMask", "")
        oAS.RegistrySubkey = GetRegistrySetting("SEN10L", "RegistrySubkey", "")
    End Sub

    ''' <summary>
    ''' The *IfNothing helpers substitute a value for Nothing because RegistryKey.SetValue rejects a
    ''' null value.
    ''' </summary>
    Private Sub MarshalProperties()
        SaveRegistrySetting("SEN10L", "Registered_Out", FalseIfNothing(oAS.Registered))
        SaveRegistrySetting("SEN10L", "TrialDays_Out", ZeroIfNothing(oAS.TrialDays))
        SaveRegistrySetting("SEN10L", "DaysLeft_Out", ZeroIfNothing(oAS.DaysLeft))
        SaveRegistrySetting("SEN10L", "RunsLeft_Out", ZeroIfNothing(oAS.RunsLeft))
        SaveRegistrySetting("SEN10L", "EvaluationID_Out", BlankIfNothing(oAS.EvaluationID))
        SaveRegistrySetting("SEN10L", "MachineID_Out", BlankIfNothing(oAS.MachineID))
        SaveRegistrySetting("SEN10L", "RegistrationID_Out", BlankIfNothing(oAS.RegistrationID))
        SaveRegistrySetting("SEN10L", "RememberMID_Out", FalseIfNothing(oAS.RememberMID))
        SaveRegistrySetting("SEN10L", "UseMACAddress_Out", FalseIfNothing(oAS.UseMACAddress))
    End Sub

    ''' <summary>
    ''' The 0 is a boxed Integer, so SetValue stores it as a DWORD, while any non-Nothing value
    ''' passes through unchanged.
    ''' </summary>
    Private Function ZeroIfNothing(ByVal obj As Object) As Object
        Dim oReturn As Object
        oReturn = IIf(obj Is Nothing, CInt(0), obj)
        Return oReturn
    End Function

    Private Function BlankIfNothing(ByVal obj As Object) As Object
        Dim oReturn As Object
        oReturn = IIf(obj Is Nothing, "", obj)
        Return oReturn
    End Function

    Private Function FalseIfNothing(ByVal obj As Object) As Object
        Dim oReturn As Object
        oReturn = IIf(obj Is Nothing, False, obj)
        Return oReturn
    End Function
End Class
