Imports Microsoft.Win32
Module modRegistryUtils
    ''' <summary>
    ''' Only used to pick a hive: any RegHive other than HKCU is treated as HKLM by the functions
    ''' below.
    ''' </summary>
    Public Const HKEY_LOCAL_MACHINE = &H80000002
    Public Const HKLM = &H80000002
    Public Const HKEY_CURRENT_USER = &H80000001
    Public Const HKCU = &H80000001

#Region "Get Registry Stuff"

    ''' <summary>
    ''' Reads the current user's value only. Any exception yields an empty string, not Default. With
    ''' bNumeric the value passes through jwVal.
    ''' </summary>
    Public Function xlaGetSetting(ByVal Section As String, ByVal Key As String, ByVal [Default] As Object, Optional ByVal bNumeric As Boolean = False) As Object
        Dim Setting As Object

        Setting = ""
        Try
            Dim sValue As String
            sValue = GetRegistrySetting(Section, Key, [Default], HKCU)

            If bNumeric Then
                Setting = jwVal(sValue)
            Else
                Setting = sValue
            End If
        Catch ex As Exception
            'Do nothing
        End Try

        Return Setting
    End Function
    ''' <summary>
    ''' Only the exact string "True" reads as checked, so "true" or "1" in the registry counts as
    ''' unchecked.
    ''' </summary>
    Public Function xlaGetSettingChecked(ByVal Section As String, ByVal Key As String, ByVal [Default] As Boolean) As Boolean
        xlaGetSettingChecked = [Default]
        Try
            Dim sValue As String
            sValue = GetRegistrySetting(Section, Key, IIf([Default], "True", "False"), HKCU)
            xlaGetSettingChecked = (sValue = "True")
        Catch ex As Exception
            'Do nothing
        End Try
    End Function
    'Has precedence of HKLM and HKCU
    Public Function xlaGetSettingEX(ByVal Section As String, ByVal Key As String, ByVal oDefault As Object, ByVal bNumeric As Boolean) As Object
        ' The sentinel tells an absent HKCU value from an empty one. An empty HKCU string is
        ' returned as it is, while an empty HKLM string falls through to oDefault. Any exception
        ' returns an empty string.
        Dim Setting As Object

        xlaGetSettingEX = ""
        Try
            Setting = GetRegistrySetting(Section, Key, "***MISSING***")
            If TypeOf Setting Is String AndAlso CStr(Setting) = "***MISSING***" Then
                ' with sUsername now being a domain\user name adminstrators
                ' were unable to push settings using GPO var. Therefore the HKLM key is
                ' change to blank if xlaOptionsServer is not set.
                Setting = GetRegistrySetting(Section, Key, "", HKLM)
                If TypeOf Setting Is String AndAlso CStr(Setting) = "" Then
                    Setting = oDefault
                End If
            End If
            If bNumeric Then
                xlaGetSettingEX = jwVal(Setting)
            Else
                xlaGetSettingEX = Setting
            End If
        Catch ex As Exception
            'Do nothing
        End Try
    End Function

#End Region

#Region "Save Registry Stuff"

    Public Sub xlaSaveSetting(ByVal Section As String, ByVal Key As String, ByVal Setting As Object)
        SaveRegistrySetting(Section, Key, Setting)
    End Sub

    Public Sub xlaSaveSettingChecked(ByVal Section As String, ByVal Key As String, ByVal Setting As Boolean)
        SaveRegistrySetting(Section, Key, IIf(Setting, "True", "False"), HKCU)
    End Sub
    ''' <summary>
    ''' HKLM is written first. A failure there is logged inside SaveRegistrySetting, so the HKCU
    ''' copy is still written.
    ''' </summary>
    Public Sub xlaSaveSettingEX(ByVal Section As String, ByVal Key As String, ByVal Setting As Object)
        'JapSpecific: save in both hives
        SaveRegistrySetting(Section, Key, Setting, HKLM)
        SaveRegistrySetting(Section, Key, Setting, HKCU)
    End Sub

#End Region

#Region "Other Registry Functions"

    ''' <summary>
    ''' A value is copied forward from the AppHKCUV4 root only when the current location gives
    ''' nothing, so a current value is never overwritten by the older one. The globals are set even
    ''' when both lookups come back empty.
    ''' </summary>
    Public Sub SetCustomerInfo()
        Dim sCustNo As String
        Dim sLicenseNo As String

        'Handle migration for builds... sigh...
        'We now get the customer number from two sources in the HKCU (formerly also from two sources in the HKLM)
        'The HKCU version of using GetSetting takes precedence but we try that first
        'Even in the GPO world, the user could have overwritten their HKCU key in an earlier version so this code handles that and then moved forward through the versions...
        'Note: for the v4 versions the format is XX-YYYYYY whereas for v5 the format is UUUU_XX_YYYYYY
        'Note: for the v4 versions the format is ZZZZYYMMDD whereas for v5 the format is ZZZZYYMMDD

        sCustNo = xlaGetSettingEX("Settings", "CustomerNo", "", False)
        If sCustNo = "" Then
            'The GetSetting() version failed (probably doesn't exist) so try the raw HKCU version
            sCustNo = GetRegistrySetting("Settings", "CustomerNo", "", HKCU, modGlobals.AppHKCUV4)
            If sCustNo <> "" Then
                'But found it under the older location so save it under the current location
                xlaSaveSetting("Settings", "CustomerNo", sCustNo)
            End If
        End If

        sLicenseNo = xlaGetSettingEX("Settings", "LicenseNo", "", False)
        If sLicenseNo = "" Then
            'The GetSetting() version failed (probably doesn't exist) so try the raw HKCU version
            sLicenseNo = GetRegistrySetting("Settings", "LicenseNo", "", HKCU, modGlobals.AppHKCUV4)
            If sLicenseNo <> "" Then
                'But found it under the older location so save it under the current location
                xlaSaveSetting("Settings", "LicenseNo", sLicenseNo)
            End If
        End If

        'Public account number to be used in client ads/license text files etc... Dont change it!
        CustomerAccountNo = sCustNo
        CustomerLicenseNo = sLicenseNo
    End Sub
#End Region

#Region "Direct Registry Functions"

    ''' <summary>
    ''' Creates the root and section keys when they are absent. An empty Section writes straight
    ''' under the root. Failures are logged and never raised.
    ''' </summary>
    Public Sub SaveRegistrySetting(ByVal Section As String, ByVal Key As String, ByVal Setting As Object, Optional ByVal RegHive As Integer = HKCU)
        Dim sTraceMsg As String
        sTraceMsg = "SaveRegistrySetting " & IIf(RegHive = HKCU, "HKCU", "HKLM") & " Section=" & Section & " Name=" & Key & " Value=" & Setting
        Try
            Dim oRegRoot As RegistryKey
            Dim oRegKey As RegistryKey

            'First, make sure the root key for our company exists
            If RegHive = HKCU Then
                oRegRoot = Registry.CurrentUser.OpenSubKey(AppHKCU, True)
                If oRegRoot Is Nothing Then
                    oRegRoot = Registry.CurrentUser.CreateSubKey(AppHKCU)
                End If
            Else
                oRegRoot = Registry.LocalMachine.OpenSubKey(AppHKLM, True)
                If oRegRoot Is Nothing Then
                    oRegRoot = Registry.LocalMachine.CreateSubKey(AppHKLM)
                End If
            End If
            If oRegRoot Is Nothing Then
                DebugPrint("*** Can't open root key: " & sTraceMsg)
                Exit Sub
            End If

            ' Here oRegKey is the root itself, which is why only a non-empty section key is closed
            ' separately below.
            If Section = "" Then
                oRegKey = oRegRoot
            Else
                oRegKey = oRegRoot.OpenSubKey(Section, True)
                If oRegKey Is Nothing Then
                    oRegKey = oRegRoot.CreateSubKey(Section)
                End If
                If oRegKey Is Nothing Then
                    oRegRoot.Close()
                    DebugPrint("*** Can't open section key: " & sTraceMsg)
                    Exit Sub
                End If
            End If

            ' The registry value type follows the .NET type of Setting. For example, a String
            ' becomes REG_SZ and an Integer becomes REG_DWORD.
            oRegKey.SetValue(Key, Setting)

            If Section <> "" Then
                oRegKey.Close()
            End If
            oRegRoot.Close()

            DebugPrintVBIDE(sTraceMsg)
        Catch ex As Exception
            DebugPrint("*** Exception for " & sTraceMsg & " " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' DeleteSubKey throws if the section is missing or has subkeys, and that is only logged.
    ''' </summary>
    Public Sub DeleteRegistrySettingSection(ByVal Section As String, Optional ByVal RegHive As Integer = HKCU)
        Try
            Dim oRegRoot As RegistryKey
            If RegHive = HKCU Then
                oRegRoot = Registry.CurrentUser.OpenSubKey(AppHKCU, True)
            Else
                oRegRoot = Registry.LocalMachine.OpenSubKey(AppHKLM, True)
            End If
            If oRegRoot Is Nothing Then
                Exit Sub
            End If

            Try
                oRegRoot.DeleteSubKey(Section)
            Finally
                oRegRoot.Close()
            End Try
        Catch ex As Exception
            If RegHive = HKCU Then
                DebugPrint("*** Exception for DeleteRegistrySettingSection: HKCU\" & Section & " " & ex.Message)
            Else
                DebugPrint("*** Exception for DeleteRegistrySettingSection: HKLM\" & Section & " " & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns oDefaultValue when the root, section or value is missing, or when any exception
    ''' occurs. A non-empty regRoot replaces the application root, as used for the older AppHKCUV4
    ''' location.
    ''' </summary>
    Public Function GetRegistrySetting(ByVal Section As String, ByVal sName As String, ByVal oDefaultValue As Object, Optional ByVal RegHive As Integer = HKCU, Optional ByVal regRoot As String = "") As Object
        GetRegistrySetting = oDefaultValue

        Dim sTraceMsg As String
        sTraceMsg = "GetRegistrySetting "
        Try
            Dim oRegKey As RegistryKey
            Dim oRegRoot As RegistryKey
            If RegHive = HKCU Then
                If regRoot = "" Then
                    sTraceMsg = sTraceMsg & "HKCU\" & AppHKCU & " Section=" & Section & " Name=" & sName
                    oRegRoot = Registry.CurrentUser.OpenSubKey(AppHKCU, False)
                Else 'Passing in "" for appHKCuV4 allows us to check root
                    sTraceMsg = sTraceMsg & "HKCU\" & regRoot & " Section=" & Section & " Name=" & sName
                    oRegRoot = Registry.CurrentUser.OpenSubKey(regRoot, False)
                End If
            Else
                If regRoot = "" Then
                    sTraceMsg = sTraceMsg & "HKLM\" & AppHKLM & " Section=" & Section & " Name=" & sName
                    oRegRoot = Registry.LocalMachine.OpenSubKey(AppHKLM, False)
                Else 'Passing in "" for appHKLMv4 allows us to check root
                    sTraceMsg = sTraceMsg & "HKLM\" & regRoot & " Section=" & Section & " Name=" & sName
                    oRegRoot = Registry.LocalMachine.OpenSubKey(regRoot, False)
                End If
            End If
            If oRegRoot Is Nothing Then
                DebugPrint("*** Can't open root key: " & sTraceMsg)
                Exit Function
            End If

            If Section = "" Then
                oRegKey = oRegRoot
            Else
                oRegKey = oRegRoot.OpenSubKey(Section, False)
                If oRegKey Is Nothing Then
                    DebugPrint("*** Can't open section key: " & sTraceMsg)
                    oRegRoot.Close()
                    Exit Function
                End If
            End If

            ' Values come back typed as stored, so a REG_DWORD is an Integer, not a String.
            GetRegistrySetting = oRegKey.GetValue(sName, oDefaultValue)

            If Section <> "" Then
                oRegKey.Close()
            End If
            oRegRoot.Close()
        Catch ex As Exception
            DebugPrint("*** Exception for " & sTraceMsg & " " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Follows the registered ProgID to its CLSID and then to that class's InprocServer32 CodeBase.
    ''' A missing key throws inside the Try, and the result is then an empty string.
    ''' </summary>
    Public Function GetCodeBase() As String

        GetCodeBase = ""
        Try
            Dim CLSID As String
            Dim sResult As String
            Dim oReg As RegistryKey

            oReg = Registry.ClassesRoot.OpenSubKey("WelleRia.AddinModule\CLSID")
            CLSID = oReg.GetValue("") ' returns CLSID value
            oReg.Close()

            oReg = Registry.ClassesRoot.OpenSubKey("CLSID\" & CLSID & "\InprocServer32")
            sResult = oReg.GetValue("CodeBase") ' returns DllPath value
            oReg.Close()

            GetCodeBase = sResult
        Catch ex As Exception
            'Do nothing
        End Try
    End Function

#End Region

    Public Function xlaOptionToolbarAlignment() As Integer
        ' enum required to match order displayed in the listbox as the toolbar options will be
        ' persisted into the XLA's registry settings - so you dont want to be changing this later
        ' ALways appends to list
        Dim result As Integer
        Dim value As Object
        Dim tmp As Object

        ' A stored value outside 0 to 4 returns this 1 unchanged rather than one of the msoBar
        ' values.
        result = 1
        ' Reads HKCU only, with 0 as the default.
        value = GetRegistrySetting("Settings", "ToolbarAlignment", 0)
        tmp = value
        If tmp = 0 Then
            result = xlView.msoBarTop
        ElseIf tmp = 1 Then
            result = xlView.msoBarBottom
        ElseIf tmp = 2 Then
            result = xlView.msoBarLeft
        ElseIf tmp = 3 Then
            result = xlView.msoBarRight
        ElseIf tmp = 4 Then
            result = xlView.msoBarFloating
        End If
        Return result
    End Function
    ''' <summary>
    ''' With nItems, the step grows with the size so updates stay few. For example, 300 items gives
    ''' 10, about 30 updates, and 3000 gives 100. A zero or omitted nItems uses the stored
    ''' StatusFrequency, default 50, cached in gStatusFrequency.
    ''' </summary>
    Public Function xlaStatusFrequency(Optional ByVal nItems As Integer = 0) As Integer
        If nItems <> 0 Then
            If nItems <= 50 Then
                xlaStatusFrequency = 1
            ElseIf nItems <= 500 Then
                xlaStatusFrequency = 10
            ElseIf nItems <= 2500 Then
                xlaStatusFrequency = 50
            Else
                xlaStatusFrequency = 100
            End If
        Else
            'Dont make it 0
            If gStatusFrequency = 0 Then
                ' A stored 0 falls back to the default of 50.
                gStatusFrequency = CInt(jwVal(xlaGetSetting("Settings", "StatusFrequency", 50)))
                If gStatusFrequency = 0 Then
                    gStatusFrequency = 50
                End If
            End If
            xlaStatusFrequency = gStatusFrequency
        End If
    End Function

End Module
