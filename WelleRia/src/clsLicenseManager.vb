''' <summary>
''' Wraps a licensing component held in oAppSentinel and mirrors its state in public fields. Each
''' call pushes those fields into the component with MarshalParameters, invokes the matching
''' component method, logs the result and error text, then reads the component's state back with
''' UnMarshalParameters, so callers set fields before a call and read them after. If the component
''' could not be created, every method returns its default (False or 100) without doing anything.
''' The file also holds clsMRU, a bounded most-recently-used list persisted through xlaSaveSetting
''' and xlaGetSetting.
''' </summary>
Friend Class clsLicenseManager
    ''' <summary>
    ''' Late-bound so either wrapper class or a COM object can sit here; every member call on it is
    ''' resolved at run time.
    ''' </summary>
    Private oAppSentinel As Object
    Public Registered As Boolean
    Public Expired As Boolean
    Public ServiceLevel As Integer
    Public Subscription As Boolean
    Public ExpireDate As Date
    Public TrialDays As Integer
    Public DaysLeft As Integer
    Public RunsLeft As Integer
    Public EvaluationID As String
    Public MachineID As String
    Public RegistrationID As String
    Public RememberMID As Boolean
    Public UseMACAddress As Boolean
    Public FileMask As String
    Public RegistrySubkey As String
    ''' <summary>
    ''' Exactly one of these two flags is set by the constructor, and they decide which features are
    ''' available and how the object is released.
    ''' </summary>
    Private bUsex64Wrapper As Boolean
    Private bUseIAWrapper As Boolean
    Public Sub New(ByVal lmWrapper As Integer)
        oAppSentinel = Nothing
        Registered = False
        ' Starts expired and unregistered, so nothing counts as licensed until a component call
        ' reports otherwise.
        Expired = True
        ServiceLevel = 100
        Subscription = False ' Trial License
        ExpireDate = Nothing
        TrialDays = 31
        DaysLeft = 0
        RunsLeft = 0
        EvaluationID = ""
        MachineID = ""
        RegistrationID = ""
        RememberMID = True
        UseMACAddress = False
        FileMask = ""
        RegistrySubkey = ""
        bUsex64Wrapper = False
        bUseIAWrapper = False
        ' A value of 0 selects the IA wrapper and any other value the x64 wrapper, e.g. New(1)
        ' creates clsSEN10Lx64Wrapper.
        If lmWrapper = 0 Then
            bUseIAWrapper = True
        Else
            bUsex64Wrapper = True
        End If
        Try
            If bUseIAWrapper Then
                oAppSentinel = New WelleRia.clsIASEN10L
                modUtils.DebugPrint("New clsIASEN10L")
            ElseIf bUsex64Wrapper Then
                oAppSentinel = New WelleRia.clsSEN10Lx64Wrapper
                modUtils.DebugPrint("New clsSEN10Lx64Wrapper")
            Else
                oAppSentinel = CreateObject("SEN10L.Registration")
                modUtils.DebugPrint("CreateObject(SEN10L.Registration)")
            End If
            If oAppSentinel Is Nothing Then modUtils.DebugPrint("Error: oAppSentinel Is Nothing")
        Catch ex As Exception
            modUtils.DebugPrint("Exception: " + ex.Message)
        End Try
    End Sub
    Private Sub DisposeAppSentinel()
        If oAppSentinel Is Nothing Then Exit Sub
        ' The wrapper classes are ordinary .NET objects and are just dropped; only a late-bound
        ' COM object gets ReleaseComObject.
        If bUsex64Wrapper Or bUseIAWrapper Then
        Else
            Try
                Call System.Runtime.InteropServices.Marshal.ReleaseComObject(oAppSentinel)
            Catch ex As Exception
            End Try
        End If
        oAppSentinel = Nothing
    End Sub
    ''' <summary>
    ''' Works only with the IA wrapper; the local fields are set directly instead of being read back
    ''' from the component.
    ''' </summary>
    Public Sub ExpireNow()
        If oAppSentinel Is Nothing Then Exit Sub
        If Not bUseIAWrapper Then Exit Sub
        Call oAppSentinel.ExpireNow()
        Registered = False
        DaysLeft = 0
        Expired = True
    End Sub
    ''' <summary>
    ''' Like ExpireNow, IA wrapper only; afterwards DaysLeft equals nDays and the license reads as
    ''' an unregistered, unexpired trial.
    ''' </summary>
    Public Sub Extend(ByVal nDays As Integer)
        If oAppSentinel Is Nothing Then Exit Sub
        If Not bUseIAWrapper Then Exit Sub
        Call oAppSentinel.Extend(nDays)
        Registered = False
        DaysLeft = nDays
        Expired = False
    End Sub
    ''' <summary>
    ''' Returns 100, the same default the constructor gives ServiceLevel, when there is no component
    ''' or the x64 wrapper is used; only the IA wrapper's live value is read.
    ''' </summary>
    Public Function xServiceLevel() As Integer
        xServiceLevel = 100
        If oAppSentinel Is Nothing Then
            Exit Function
        ElseIf bUseIAWrapper Then
            Return oAppSentinel.ServiceLevel
        End If
    End Function
    ''' <summary>
    ''' The three Validate functions share one pattern: strError is passed ByRef so the component
    ''' can fill it, and the refreshed fields are valid only after the call returns.
    ''' </summary>
    Public Function ValidateEvaluationID(ByVal EvaluationID As String, ByRef strError As String) As Boolean
        ValidateEvaluationID = False
        If oAppSentinel Is Nothing Then Exit Function
        Call MarshalParameters()
        ValidateEvaluationID = oAppSentinel.ValidateEvaluationID(EvaluationID, strError)
        modUtils.DebugPrint("ValidateEvaluationID(" + EvaluationID + ") returns " + CStr(ValidateEvaluationID) + " strError = " + strError)
        Call UnMarshalParameters()
    End Function
    Public Function ValidateMachineID(ByVal MachineID As String, ByRef strError As String) As Boolean
        ValidateMachineID = False
        If oAppSentinel Is Nothing Then Exit Function
        Call MarshalParameters()
        ValidateMachineID = oAppSentinel.ValidateMachineID(MachineID, strError)
        modUtils.DebugPrint("ValidateMachineID(" + MachineID + ") returns " + CStr(ValidateMachineID) + " strError = " + strError)
        Call UnMarshalParameters()
    End Function
    Public Function ValidateRegistrationID(ByVal RegistrationID As String, ByRef strError As String) As Boolean
        ValidateRegistrationID = False
        If oAppSentinel Is Nothing Then Exit Function
        Call MarshalParameters()
        ValidateRegistrationID = oAppSentinel.ValidateRegistrationID(RegistrationID, strError)
        modUtils.DebugPrint("ValidateRegistrationID(" + RegistrationID + ") returns " + CStr(ValidateRegistrationID) + " strError = " + strError)
        Call UnMarshalParameters()
    End Function
    ''' <summary>
    ''' Pushes the current fields first, so any IDs or settings changed by the caller are what the
    ''' component checks.
    ''' </summary>
    Public Function CheckRegistration(ByRef strError As String) As Boolean
        CheckRegistration = False
        If oAppSentinel Is Nothing Then Exit Function
        Call MarshalParameters()
        CheckRegistration = oAppSentinel.CheckRegistration(strError)
        modUtils.DebugPrint("CheckRegistration() returns " + CStr(CheckRegistration) + " strError = " + strError)
        Call UnMarshalParameters()
    End Function
    Public Sub SaveRegistrationInfo(ByRef strError As String)
        If oAppSentinel Is Nothing Then Exit Sub
        Call MarshalParameters()
        Call oAppSentinel.SaveRegistrationInfo(strError)
        modUtils.DebugPrint("SaveRegistrationInfo strError = " + strError)
        Call UnMarshalParameters()
    End Sub
    Public Function GetRegistrationInfo(ByRef strError As String) As Boolean
        GetRegistrationInfo = False
        If oAppSentinel Is Nothing Then Exit Function
        Call MarshalParameters()
        GetRegistrationInfo = oAppSentinel.GetRegistrationInfo(strError)
        modUtils.DebugPrint("GetRegistrationInfo() returns " + CStr(GetRegistrationInfo) + " strError = " + strError)
        Call UnMarshalParameters()
    End Function
    ''' <summary>
    ''' Instead of reading state back, this releases the component, so from then on every method
    ''' returns its default and the public fields keep their last values.
    ''' </summary>
    Public Function DeleteRegistration(ByVal strPswd As String, ByRef strError As String) As Boolean
        DeleteRegistration = False
        If oAppSentinel Is Nothing Then Exit Function
        Call MarshalParameters()
        DeleteRegistration = oAppSentinel.DeleteRegistration(strPswd, strError)
        modUtils.DebugPrint("DeleteRegistration() returns " + CStr(DeleteRegistration) + " strError = " + strError)
        Call DisposeAppSentinel()
    End Function
    ''' <summary>
    ''' ServiceLevel, Subscription and ExpireDate are not pushed; they flow only from the component
    ''' back to this class.
    ''' </summary>
    Private Sub MarshalParameters()
        If oAppSentinel Is Nothing Then Exit Sub
        ' A property the component does not expose is skipped rather than aborting, so the
        ' remaining assignments still happen.
        On Error Resume Next
        oAppSentinel.Registered = Registered
        oAppSentinel.Expired = Expired
        oAppSentinel.TrialDays = TrialDays
        oAppSentinel.DaysLeft = DaysLeft
        oAppSentinel.RunsLeft = RunsLeft
        oAppSentinel.EvaluationID = EvaluationID
        oAppSentinel.MachineID = MachineID
        oAppSentinel.RegistrationID = RegistrationID
        oAppSentinel.RememberMID = RememberMID
        oAppSentinel.UseMACAddress = UseMACAddress
        oAppSentinel.FileMask = FileMask
        oAppSentinel.RegistrySubkey = RegistrySubkey
    End Sub
    Private Sub UnMarshalParameters()
        If oAppSentinel Is Nothing Then Exit Sub
        ' As in MarshalParameters, a missing property leaves its field unchanged while the rest
        ' are still copied.
        On Error Resume Next
        ServiceLevel = oAppSentinel.ServiceLevel
        Subscription = oAppSentinel.Subscription
        ExpireDate = oAppSentinel.ExpireDate
        Registered = oAppSentinel.Registered
        Expired = oAppSentinel.Expired
        TrialDays = oAppSentinel.TrialDays
        DaysLeft = oAppSentinel.DaysLeft
        RunsLeft = oAppSentinel.RunsLeft
        EvaluationID = oAppSentinel.EvaluationID
        MachineID = oAppSentinel.MachineID
        RegistrationID = oAppSentinel.RegistrationID
        RememberMID = oAppSentinel.RememberMID
        UseMACAddress = oAppSentinel.UseMACAddress
        FileMask = oAppSentinel.FileMask
        RegistrySubkey = oAppSentinel.RegistrySubkey
        modUtils.DebugPrint("UnMarshal AppSentinel parameters")
        modUtils.DebugPrint("Registered = " & oAppSentinel.Registered)
        modUtils.DebugPrint("Expired = " & oAppSentinel.Expired)
        modUtils.DebugPrint("TrialDays = " & CInt(oAppSentinel.TrialDays))
        modUtils.DebugPrint("DaysLeft = " & CInt(oAppSentinel.DaysLeft))
        modUtils.DebugPrint("RunsLeft = " & CInt(oAppSentinel.RunsLeft))
        modUtils.DebugPrint("EvaluationID = " & oAppSentinel.EvaluationID)
        modUtils.DebugPrint("MachineID = " & oAppSentinel.MachineID)
        modUtils.DebugPrint("RegistrationID = " & oAppSentinel.RegistrationID)
        modUtils.DebugPrint("RememberMID = " & oAppSentinel.RememberMID)
        modUtils.DebugPrint("UseMACAddress = " & oAppSentinel.UseMACAddress)
        modUtils.DebugPrint("FileMask = " & oAppSentinel.FileMask)
        modUtils.DebugPrint("RegistrySubkey = " & oAppSentinel.RegistrySubkey)
        modUtils.DebugPrint("Subscription = " & oAppSentinel.Subscription)
        modUtils.DebugPrint("ServiceLevel = " & oAppSentinel.ServiceLevel)
        modUtils.DebugPrint("ExpireDate = " & oAppSentinel.ExpireDate)
        ' Restores normal error handling so later failures in callers are not silently ignored.
        On Error GoTo 0
    End Sub
End Class

Class clsMRU
' Most Recently Used
    Dim Items As New Collection
    ''' <summary>
    ''' Stays 0 until Init is called; with 0, Add trims every time, so the list keeps only the
    ''' newest item.
    ''' </summary>
    Dim maxCount As Integer
    Sub Init(ByVal maxItems As Integer)
        maxCount = maxItems
    End Sub
    Function Count() As Integer
        Count = Items.Count
    End Function
    ''' <summary>
    ''' Moves an existing match or inserts a new item at position 1, dropping the last entry when
    ''' full. With maxCount 3 and [A,B,C], Add B gives [B,A,C] and Add D gives [D,B,A].
    ''' </summary>
    Function Add(ByVal mruItem) As Object
        If Count() = 0 Then
            Items.Add(mruItem)
        Else
            Dim i As Integer
            'search for mruItem
            For i = 1 To Count()
                If mruItem = Items.Item(i) Then
                    Items.Remove(i)
                    Exit For
                End If
            Next
            If Count() >= maxCount Then Items.Remove(Count())
            If Count() = 0 Then
                Items.Add(mruItem)
            Else
                Items.Add(mruItem, , 1) 'insert at top of list
            End If
        End If
        Add = mruItem
    End Function
    ''' <summary>
    ''' Indexes are 1-based; an out-of-range index returns an empty string instead of raising.
    ''' </summary>
    Function Item(ByVal Index As Integer) As String
        Item = ""
        If Index >= 1 And Index <= Count() Then
            Item = Me.Items(Index)
        End If
    End Function
    ''' <summary>
    ''' Writes Count and then Item1 through ItemN with Item1 as the newest; Restore reads only up to
    ''' Count, so keys left over from a longer earlier save are ignored.
    ''' </summary>
    Sub Save(ByVal Section As String)
        Dim i As Integer
        xlaSaveSetting(Section, "Count", Count)
        For i = 1 To Count()
            xlaSaveSetting(Section, "Item" + CStr(i), Items(i))
        Next
    End Sub
    Sub Reset()
        Items.Clear()
    End Sub
    Sub Restore(ByVal Section As String)
        Dim i As Integer
        Dim imax As Integer
        Call Me.Reset()
        imax = xlaGetSetting(Section, "Count", 0, True)
        ' Reads from the oldest item to the newest because Add inserts at the top, so Item1 ends
        ' up first again; a missing key yields an empty string, which is added as an entry.
        For i = imax To 1 Step -1
            Me.Add(xlaGetSetting(Section, "Item" + CStr(i), "", False))
        Next
    End Sub
End Class
