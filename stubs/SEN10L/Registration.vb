' Stand-in for the licence component SEN10L.Registration, which can't be had here.
' A licence stand-in: it always refuses. It registers nothing, grants no evaluation and keeps only
' the property values it is given.
Imports System.Runtime.InteropServices

Namespace SEN10L

    <ProgId("SEN10L.Registration"), ComVisible(True)>
    Public Class Registration
        Private Const REFUSED As String = "The licence service is not available: the key is not valid."

        Public Property TrialDays As Integer
        Public Property RegistrationID As String = ""
        Public Property RememberMID As Boolean
        Public Property UseMACAddress As Boolean
        Public Property FileMask As String = ""
        Public Property RegistrySubkey As String = ""
        Public Property EvaluationID As String = ""
        Public Property MachineID As String = ""
        Public Property DaysLeft As Integer
        Public Property RunsLeft As Integer

        Public ReadOnly Property Registered As Boolean
            Get
                Return False
            End Get
        End Property

        Public Function GetRegistrationInfo(ByRef strError As String) As Boolean
            Return Refuse(strError)
        End Function

        Public Function CheckRegistration(ByRef strError As String) As Boolean
            Return Refuse(strError)
        End Function

        Public Function ValidateEvaluationID(ByVal ID As String, ByRef strError As String) As Boolean
            Return Refuse(strError)
        End Function

        Public Function ValidateMachineID(ByVal ID As String, ByRef strError As String) As Boolean
            Return Refuse(strError)
        End Function

        Public Function ValidateRegistrationID(ByVal ID As String, ByRef strError As String) As Boolean
            Return Refuse(strError)
        End Function

        Public Function SaveRegistrationInfo(ByRef strError As String) As Boolean
            Return Refuse(strError)
        End Function

        Public Function DeleteRegistration(ByVal strPswd As String, ByRef strError As String) As Boolean
            Return Refuse(strError)
        End Function

        Private Function Refuse(ByRef strError As String) As Boolean
            strError = REFUSED
            Return False
        End Function
    End Class

End Namespace
