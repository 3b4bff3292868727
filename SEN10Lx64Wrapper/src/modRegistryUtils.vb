' Reads, writes and deletes named values under a section subkey of a root subkey in HKCU or HKLM.
' The root comes from AppHKCU or AppHKLM unless a read passes an explicit one. Each call opens the
' root and then the section, and closes them again before returning. Missing keys or values yield
' the caller's default on read and are created on write. The xla* routines add boolean strings,
' numeric conversion and missing-value defaults on top.
Imports System.Security
Imports System.Runtime.InteropServices

Module modRegistryUtils

    ''' <summary>
    ''' RegHive is only ever compared with HKCU, so any other value selects HKLM.
    ''' </summary>
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Public Const HKLM As Integer = &H80000002
    Public Const HKEY_CURRENT_USER As Integer = &H80000001
    Public Const HKCU As Integer = &H80000001

    ''' <summary>
    ''' Roots set at run time; frmMain fills AppHKCU from the command line.
    ''' </summary>
    Public AppHKCU As String = ""
    Public AppHKLM As String = ""


#Region "Legacy Compatibility Functions"

    ''' <summary>
    ''' The result is implicitly converted to String. If that fails, the exception is swallowed and
    ''' "" is returned. With bNumeric, "12abc" gives 12.
    ''' </summary>
    Public Function xlaGetSetting(ByVal Section As String, ByVal Key As String, ByVal [Default] As Object, Optional ByVal bNumeric As Boolean = False) As Object
        Dim sData As String
        Dim returnValue As Object
        returnValue = ""
        Try
            sData = GetRegistrySetting(Section, Key, [Default])
            If bNumeric = True Then
                returnValue = jwVal(sData)
            Else
                returnValue = sData
            End If
        Catch ex As Exception

        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' A Boolean written through SetValue is stored by .NET as the string "True" or "False", so the
    ''' string comparison matches it. Any other stored text reads as False, and an exception returns
    ''' Default.
    ''' </summary>
    Public Function xlaGetSettingChecked(ByVal Section As String, ByVal Key As String, ByVal [Default] As Boolean) As Boolean
        Dim sData As String
        Dim bReturn As Boolean
        bReturn = [Default]
        Try
            sData = GetRegistrySetting(Section, Key, IIf([Default] = True, "True", "False"))
            bReturn = (sData = "True")
        Catch ex As Exception

        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' The sentinel separates a missing value or section from a stored one, and only the missing
    ''' case takes oDefault. A stored empty string is returned as it is.
    ''' </summary>
    Public Function xlaGetSettingEX(ByVal Section As String, ByVal Key As String, ByVal oDefault As Object, bNumeric As Boolean) As Object
        Dim oVal As Object
        Dim returnValue As Object
        returnValue = ""
        Try
            oVal = GetRegistrySetting(Section, Key, "***MISSING***")
            If TypeOf oVal Is String AndAlso oVal = "***MISSING***" Then
                oVal = GetRegistrySetting(Section, Key, "")
                If oVal = "" Then
                    oVal = oDefault
                End If
            End If
            If bNumeric = True Then
                returnValue = jwVal(oVal)
            Else
                returnValue = oVal
            End If
        Catch ex As Exception

        End Try
        ' Assigning to the function name sets the return value.
        xlaGetSettingEX = returnValue
    End Function

    Public Sub xlaSaveSetting(ByVal Section As String, ByVal Key As String, ByVal Setting As Object)
        SaveRegistrySetting(Section, Key, Setting)
    End Sub

    ''' <summary>
    ''' Writes the same strings that xlaGetSettingChecked compares against.
    ''' </summary>
    Public Sub xlaSaveSettingChecked(ByVal Section As String, ByVal Key As String, ByVal Setting As Boolean)
        SaveRegistrySetting(Section, Key, IIf(Setting = True, "True", "False"))
    End Sub

    Public Sub xlaSaveSettingEX(ByVal Section As String, ByVal Key As String, ByVal Setting As Object)
        SaveRegistrySetting(Section, Key, Setting)
    End Sub

#End Region

#Region "New Registry Management Commands"

    ''' <summary>
    ''' Opens the root and section writable, creating each one if absent. An empty Section writes
    ''' directly on the root.
    ''' </summary>
    Public Sub SaveRegistrySetting(ByVal Section As String, ByVal sName As String, ByVal oValue As Object, Optional ByVal RegHive As Integer = HKCU)

        Dim regRoot As Microsoft.Win32.RegistryKey
        Dim regSubSection As Microsoft.Win32.RegistryKey

        If (RegHive = HKCU) Then
            regRoot = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AppHKCU, True)
            If regRoot Is Nothing Then
                regRoot = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AppHKCU)
            End If
        Else
            regRoot = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppHKLM, True)
            If regRoot Is Nothing Then
                regRoot = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(AppHKLM)
            End If
        End If
        ' If no root key can be obtained, the value is dropped without any error.
        If regRoot Is Nothing Then Exit Sub

        If (Section = "") Then
            regSubSection = regRoot
        Else
            regSubSection = regRoot.OpenSubKey(Section, True)

            If regSubSection Is Nothing Then
                regSubSection = regRoot.CreateSubKey(Section)
            End If
            If regSubSection Is Nothing Then
                regRoot.Close()
                Exit Sub
            End If
        End If

        regSubSection.SetValue(sName, oValue)

        ' With an empty Section, regSubSection is the same object as regRoot, so only the root is
        ' closed.
        If Not (Section = "") Then regSubSection.Close()
        regRoot.Close()

    End Sub

    ''' <summary>
    ''' DeleteSubKey throws when the section is missing or has child subkeys. The Finally block
    ''' still closes the root, and the exception then reaches the caller.
    ''' </summary>
    Public Sub DeleteRegistrySettingSection(ByVal Section As String, Optional ByVal RegHive As Integer = HKCU)

        Dim regRoot As Microsoft.Win32.RegistryKey

        If RegHive = HKCU Then
            regRoot = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AppHKCU, True)
        Else
            regRoot = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppHKLM, True)
        End If
        If regRoot Is Nothing Then Exit Sub

        Try
            regRoot.DeleteSubKey(Section)
        Finally
            regRoot.Close()
        End Try

    End Sub

    ''' <summary>
    ''' A non-empty regRoot replaces AppHKCU or AppHKLM. A missing root, section or value returns
    ''' oDefaultValue.
    ''' </summary>
    Public Function GetRegistrySetting(ByVal Section As String, ByVal sName As String, ByVal oDefaultValue As Object, Optional ByVal RegHive As Integer = HKCU, Optional ByVal regRoot As String = "") As Object

        Dim regHiveRoot As Microsoft.Win32.RegistryKey
        Dim regSection As Microsoft.Win32.RegistryKey
        Dim oValue As Object

        oValue = oDefaultValue

        If RegHive = HKCU Then
            If regRoot = "" Then
                regHiveRoot = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AppHKCU, True)
            Else
                regHiveRoot = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regRoot, True)
            End If
        Else
            If regRoot = "" Then
                regHiveRoot = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppHKLM, True)
            Else
                regHiveRoot = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regRoot, True)
            End If
        End If
        If regHiveRoot Is Nothing Then Return oValue

        If Section = "" Then
            regSection = regHiveRoot
        Else
            ' The section is opened read-only, since this function only reads from it.
            regSection = regHiveRoot.OpenSubKey(Section, False)
            If regSection Is Nothing Then
                regHiveRoot.Close()
                Return oValue
            End If
        End If


        oValue = regSection.GetValue(sName, oDefaultValue)

        ' Avoids closing the root twice when it doubles as the section.
        If Not Section = "" Then regSection.Close()
        regHiveRoot.Close()

        GetRegistrySetting = oValue

    End Function

#End Region

    ''' <summary>
    ''' Val reads the leading numeric part, so "12abc" gives 12 and "abc" gives 0. Any exception
    ''' from Val yields 0.
    ''' </summary>
    Public Function jwVal(ByVal x As String) As Double
        Try
            jwVal = Val(x)
        Catch ex As Exception
            jwVal = 0
        End Try
    End Function

End Module
