' Registers and unregisters an Office COM add-in under the machine-wide Office Addins key, and for
' Excel automation add-ins also manages the per-user OPEN, OPEN1, OPEN2 … entries in the Excel
' Options key together with the Add-in Manager value. The constructor works out, in a fixed order,
' whether Office is 64-bit, which registry root to use, the highest installed Excel version and
' the user's language IDs, and every later path depends on those results. The bInstalled flag
' links the methods: registering sets it, unregistering clears it, and enabling or disabling the
' automation entries does nothing while it is false. Failures are caught and reported through
' message boxes only when verbose mode is on.
Imports System
Imports System.Data
Imports Microsoft.Win32


Friend Class clsRegisterOfficeCOMAddin
    Const HKEY_LOCAL_MACHINE As Int32 = &H80000002
    Const HKLM As Int32 = HKEY_LOCAL_MACHINE
    Const HKEY_CURRENT_USER As Int32 = &H80000001
    Const HKCU As Int32 = HKEY_LOCAL_MACHINE

    ''' <summary>
    ''' When true, each failure or step is shown in a message box; when false, errors are swallowed
    ''' without any notice.
    ''' </summary>
    Public bVerbose As Boolean = False
    Public xlVersion As String
    ''' <summary>
    ''' 1033 is kept as the default for all three language fields when InitLanguage cannot read the
    ''' per-user values.
    ''' </summary>
    Public InstallLanguage As Int32 = 1033
    Public UILanguage As Int32 = 1033
    Public HelpLanguage As Int32 = 1033

    Private OfficeApp As String
    Private ProgId As String
    Private OfficeAppAddinsPath As String
    Private ExcelOptionsPath As String
    Private AddinManagerPath As String
    ''' <summary>
    ''' True when the HKLM Addins subkey for ProgId exists; EnableAutomationAddin and
    ''' DisableAutomationAddin both exit early while it is false.
    ''' </summary>
    Private bInstalled As Boolean
    Private bOffice64 As Boolean

    Public Sub New(oofficeApp As String, pprogId As String, bDebug As Boolean)
        bVerbose = bDebug
        OfficeApp = oofficeApp
        ProgId = pprogId
        ' The order matters: IsOffice64 reads OfficeApp, GetHKLMSoftwareRootPath reads bOffice64,
        ' GetXlVersion uses that root, and the Options, Add-in Manager and language paths all need
        ' xlVersion.
        bOffice64 = IsOffice64()
        OfficeAppAddinsPath = GetHKLMSoftwareRootPath() & "\Microsoft\Office\" & OfficeApp & "\Addins"
        xlVersion = GetXlVersion()
        ExcelOptionsPath = "Software\Microsoft\Office\" & xlVersion & "\Excel\Options"
        AddinManagerPath = "Software\Microsoft\Office\" & xlVersion & "\Excel\Add-in Manager"
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            ' The key is opened read-only only to test whether it exists, so bInstalled reflects
            ' whatever an earlier registration left behind.
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(OfficeAppAddinsPath & "\" & ProgId, False)
            If Not regKey Is Nothing Then
                bInstalled = True
                regKey.Close()
            Else
                bInstalled = False
            End If
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception at clsRegisterOfficeCOMAddin.New OpenSubKey(" &
                                    OfficeAppAddinsPath & "\" & ProgId & ") " & ex.Message)
        End Try
        InitLanguage()
    End Sub

    Private Sub InitLanguage()
        Dim installKeyPath As String
        installKeyPath = "Software\Microsoft\Office\" & xlVersion & "\Common\LanguageResources"
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(installKeyPath, False)
            If regKey Is Nothing Then
                If bVerbose Then MsgBox("Can't open HKCU subkey for read: " & installKeyPath)
                Exit Sub
            End If
            ' GetValue returns an Object that is implicitly converted to Int32; a missing value
            ' falls back to 1033, and any exception leaves the remaining fields at their earlier
            ' values without any message.
            InstallLanguage = regKey.GetValue("InstallLanguage", 1033)
            UILanguage = regKey.GetValue("UILanguage", 1033)
            HelpLanguage = regKey.GetValue("HelpLanguage", 1033)
            regKey.Close()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub RegisterAddinWithOfficeApp(friendlyName As String,
                                          description As String,
                                          loadBehavior As Int32,
                                          commandLineSafe As Int32,
                                          bAutomation As Boolean)
        If bVerbose Then
            MsgBox("AddinsPath: " & OfficeAppAddinsPath & vbLf &
                "Excel Version " & xlVersion & vbLf &
                IIf(bOffice64, "Office 64", "Office 32") & " IntPtr " & IntPtr.Size)
        End If

        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            ' CreateSubKey opens the key if it already exists, so registering again overwrites the
            ' four values instead of failing.
            regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(OfficeAppAddinsPath & "\" & ProgId)
            If regKey Is Nothing Then
                If bVerbose Then MsgBox("CreateSubKey(" & OfficeAppAddinsPath & "\" & ProgId & ") failed")
                Exit Sub
            End If
            regKey.SetValue("FriendlyName", friendlyName)
            regKey.SetValue("Description", description)
            ' Int32 arguments are stored as DWORD values, while the name and description are
            ' stored as strings.
            regKey.SetValue("LoadBehavior", loadBehavior)
            regKey.SetValue("CommandLineSafe", commandLineSafe)
            regKey.Close()
            ' bInstalled has to be set before EnableAutomationAddin runs, because that method
            ' returns at once while the flag is false.
            bInstalled = True
            If bAutomation Then
                EnableAutomationAddin()
            End If
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in RegisterAddinWithOfficeApp: " & ex.Message)
        End Try
    End Sub

    Public Sub UnRegisterAddinWithOfficeApp(bAutomation As Boolean)
        If bVerbose Then MsgBox("UnRegisterAddinWithOfficeApp Start - " & ProgId)
        Try
            If bAutomation Then
                ' The per-user OPEN entry is removed first, while bInstalled is still true;
                ' otherwise DisableAutomationAddin would exit early and leave the entry in place.
                UninstallAutomationAddin()
            End If
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(OfficeAppAddinsPath)
            If regKey Is Nothing Then
                If bVerbose Then MsgBox("CreateSubKey(" & OfficeAppAddinsPath & ") failed")
                Exit Sub
            End If

            ' DeleteSubKey throws when ProgId is missing or still has subkeys; the catch then
            ' leaves bInstalled unchanged.
            regKey.DeleteSubKey(ProgId)
            regKey.Close()
            bInstalled = False
        Catch ex As Exception
            If bVerbose Then MsgBox(ProgId & ": Exception in UnRegisterAddinWithOfficeApp: " & ex.Message)
        End Try
    End Sub

    Public Sub EnableAutomationAddin()
        If bVerbose Then MsgBox("EnableAutomationAddin Start - " & ProgId)
        If Not bInstalled Then
            If bVerbose Then MsgBox("EnableAutomationAddin Done - bInstalled is false")
            Exit Sub
        End If
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            Dim openValue As String
            Dim addinSlot As Int32
            ' FindAddinSlot returning 0 or more means some OPEN entry already names this ProgId,
            ' so no duplicate entry is written.
            addinSlot = FindAddinSlot()
            If addinSlot > -1 Then
                'Already added
                If bVerbose Then MsgBox("EnableAutomationAddin - already installed")
                Exit Sub
            End If
            addinSlot = FindNextOpenSlot()
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ExcelOptionsPath, True)
            If regKey Is Nothing Then
                If bVerbose Then MsgBox("Can't open HKCU subkey for write: " & ExcelOptionsPath)
                Exit Sub
            End If
            openValue = "OPEN"
            ' Slot 0 uses the bare name OPEN and later slots carry a number. For example, with
            ' OPEN and OPEN1 present, FindNextOpenSlot returns 2 and the new value is written as
            ' OPEN2.
            If addinSlot > 0 Then
                openValue = openValue & addinSlot
            End If
            Dim addinOpen As String
            addinOpen = "/A """ & ProgId & """"
            regKey.SetValue(openValue, addinOpen)
            regKey.Close()
            If bVerbose Then MsgBox("EnableAutomationAddin: " & openValue & "=" & addinOpen)
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AddinManagerPath, True)
            If Not regKey Is Nothing Then
                Try
                    ' The Add-in Manager value for ProgId is the one DisableAutomationAddin
                    ' writes, so deleting it here undoes that step; a missing value throws, and
                    ' that exception is caught locally.
                    regKey.DeleteValue(ProgId)
                Catch ex As Exception
                    If bVerbose Then MsgBox("Exception in AddinManagerKey.DeleteValue(HKCU " & AddinManagerPath & "-" & ProgId & ") " & ex.Message)
                End Try
                regKey.Close()
            Else
                If bVerbose Then MsgBox("Can't open HKCU subkey for write: " & AddinManagerPath)
            End If
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in EnableAutomationAddin: " & ex.Message)
        End Try
    End Sub

    Public Sub DisableAutomationAddin()
        If bVerbose Then MsgBox("DisableAutomationAddin Start - " & ProgId)
        If Not bInstalled Then
            If bVerbose Then MsgBox("DisableAutomationAddin Done - bInstalled is false")
            Exit Sub
        End If
        Try
            Dim addinSlot As Int32
            addinSlot = FindAddinSlot()
            If addinSlot = -1 Then
                If bVerbose Then MsgBox("DisableAutomationAddin Done - Slot not found")
                Exit Sub
            End If
            Dim slotTotal As Int32
            ' The count is taken before any deletion, because the renaming loop below needs the
            ' original number of entries.
            slotTotal = SlotCount()
            If slotTotal = 0 Then
                If bVerbose Then MsgBox("DisableAutomationAddin Done - Slot count not found")
                Exit Sub
            End If
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ExcelOptionsPath, True)
            If regKey Is Nothing Then
                If bVerbose Then MsgBox("DisableAutomationAddin Done - Can't open subkey: " & ExcelOptionsPath)
                Exit Sub
            End If

            Dim openValue As String
            openValue = "OPEN"
            If addinSlot > 0 Then
                openValue = openValue & addinSlot
            End If
            Try
                regKey.DeleteValue(openValue)
            Catch ex As Exception
                If bVerbose Then MsgBox("Exception deleting: " & openValue & " " & ex.Message)
            End Try
            ' Later entries move down by one so that the numbering stays without gaps, since the
            ' scanners stop at the first missing name. Worked example: with OPEN to OPEN3 (total
            ' 4) and the add-in at slot 1, OPEN1 is deleted, OPEN2 becomes OPEN1 and OPEN3 becomes
            ' OPEN2. With the add-in at slot 0, OPEN1 is renamed to the bare OPEN.
            For i = addinSlot + 1 To slotTotal - 1
                If i - 1 = 0 Then
                    RenameRegItem(regKey, "OPEN" & i, "OPEN")
                Else
                    RenameRegItem(regKey, "OPEN" & i, "OPEN" & (i - 1))
                End If
            Next
            Dim managerKey As Microsoft.Win32.RegistryKey
            managerKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AddinManagerPath, True)
            If Not managerKey Is Nothing Then
                ' The ProgId is written to the Add-in Manager key with an empty string as its
                ' value; EnableAutomationAddin and UninstallAutomationAddin both delete that value
                ' again.
                managerKey.SetValue(ProgId, "")
                managerKey.Close()
            End If
            regKey.Close()
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in DisableAutomationAddin: " & ex.Message)
        End Try
    End Sub

    Private Sub UninstallAutomationAddin()
        If bVerbose Then MsgBox("UninstallAutomationAddin Start - " & ProgId)
        Try
            ' Disabling writes the Add-in Manager value, and the delete below then removes it, so
            ' a full uninstall leaves neither an OPEN entry nor a manager value.
            DisableAutomationAddin()
            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AddinManagerPath, True)
            If Not regKey Is Nothing Then
                regKey.DeleteValue(ProgId)
                regKey.Close()
            End If
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in UninstallAutomationAddin: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the consecutive OPEN entries starting from the bare OPEN and stops at the first empty
    ''' or missing name, so an entry after a gap is not counted. The result is 0 when OPEN is absent
    ''' and at most 251.
    ''' </summary>
    Private Function SlotCount() As Int32
        Dim count As Int32 = 0
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim openValue As String
        Try
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ExcelOptionsPath, False)
            If regKey Is Nothing Then
                Return count
            End If
            openValue = regKey.GetValue("OPEN", "")
            If openValue = "" Then
                regKey.Close()
                Return count
            End If
            count = 1
            For index As Int32 = 1 To 250
                openValue = regKey.GetValue("OPEN" & index, "")
                If openValue = "" Then
                    Exit For
                End If
                count = count + 1
            Next
            regKey.Close()
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in SlotCount: " & ex.Message)
        End Try
        Return count
    End Function

    ''' <summary>
    ''' Uses the same scan as SlotCount, so the next free slot equals the number of consecutive
    ''' entries: 0 means the bare OPEN name, and n means OPENn.
    ''' </summary>
    Private Function FindNextOpenSlot() As Int32
        Dim nextSlot As Int32 = 0
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim openValue As String
        Try
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ExcelOptionsPath, False)
            If regKey Is Nothing Then
                Return nextSlot
            End If
            openValue = regKey.GetValue("OPEN", "")
            If openValue = "" Then
                regKey.Close()
                Return nextSlot
            End If
            nextSlot = 1
            For index As Int32 = 1 To 250
                openValue = regKey.GetValue("OPEN" & index, "")
                If openValue = "" Then
                    Exit For
                End If
                nextSlot = nextSlot + 1
            Next
            regKey.Close()
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in FindNextOpenSlot: " & ex.Message)
        End Try
        Return nextSlot
    End Function

    ''' <summary>
    ''' This returns 0 for OPEN, n for OPENn, and -1 when the key is missing or no entry holds the
    ''' ProgId. The match looks for the quoted ProgId, so the value may also hold the /A switch.
    ''' </summary>
    Private Function FindAddinSlot() As Int32
        Dim slotIndex As Int32 = -1
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim openValue As String
        Try
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ExcelOptionsPath, False)
            If regKey Is Nothing Then
                Return slotIndex
            End If
            openValue = regKey.GetValue("OPEN", "")
            If openValue = "" Then
                regKey.Close()
                Return slotIndex
            End If
            ' Matching includes the surrounding quotes, so a ProgId that is only a prefix of
            ' another ProgId does not count as a match.
            If InStr(1, openValue, """" & ProgId & """") > 0 Then
                regKey.Close()
                slotIndex = 0
                Return slotIndex
            End If
            ' The scan ends at the first empty OPENn, so an entry listed after a gap is never
            ' found.
            For index As Int32 = 1 To 250
                openValue = regKey.GetValue("OPEN" & index, "")
                If openValue = "" Then
                    Exit For
                End If
                If InStr(1, openValue, """" & ProgId & """") > 0 Then
                    slotIndex = index
                    Exit For
                End If
            Next
            regKey.Close()
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in FindAddinSlot: " & ex.Message)
        End Try
        Return slotIndex
    End Function

    ''' <summary>
    ''' A 64-bit Office uses the native SOFTWARE root. Otherwise, when x3264.bWin64 is true, the
    ''' 32-bit Office keys are looked up under Wow6432Node.
    ''' </summary>
    Private Function GetHKLMSoftwareRootPath() As String
        If bOffice64 Then
            Return "SOFTWARE"
        End If
        If x3264.bWin64 Then
            Return "SOFTWARE\Wow6432Node"
        End If
        Return "SOFTWARE"
    End Function

    Private Sub RenameRegItem(regKey As RegistryKey, fromItemName As String, toItemName As String)
        Try
            Dim value As Object
            ' A missing source name yields Nothing, and SetValue then throws, so the target is
            ' left untouched and the failure only shows in verbose mode.
            value = regKey.GetValue(fromItemName)
            regKey.SetValue(toItemName, value)
            regKey.DeleteValue(fromItemName)
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in RenameRegItem: " & fromItemName & vbLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Versions 16.0 to 9.0 are tried in descending order, and the highest one present is returned.
    ''' When none is found the result is "0.0", and the Options, Add-in Manager and language paths
    ''' then point under Office\0.0.
    ''' </summary>
    Private Function GetXlVersion() As String
        Dim regKeyName As String = ""
        Try
            For i = 16 To 9 Step -1
                regKeyName = GetHKLMSoftwareRootPath() & "\Microsoft\Office\" & i & ".0" & "\Excel"
                Dim regKey As Microsoft.Win32.RegistryKey
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyName, False)

                If Not regKey Is Nothing Then
                    regKey.Close()
                    Return i & ".0"
                End If
            Next i
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in GetXlVersion: " & regKeyName & vbLf & ex.Message)
        End Try
        Return "0.0"
    End Function

    Private Function IsOffice64() As Boolean
        'Only 64 bit versions are on x64
        If IntPtr.Size <> 8 Then
            Return False
        End If
        ' A key under Wow6432Node for versions 14.0 to 16.0 is checked first and means 32-bit
        ' Office. Only when none is found does a native key mark Office as 64-bit, and finding
        ' neither gives False.
        Try
            Dim regKeyName As String
            For i = 14 To 16
                regKeyName = "SOFTWARE\Wow6432Node\Microsoft\Office\" & i & ".0\" & OfficeApp
                Dim regKey As Microsoft.Win32.RegistryKey
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyName, False)

                If Not regKey Is Nothing Then
                    regKey.Close()
                    Return False
                End If
            Next i

            For i = 14 To 16
                regKeyName = "SOFTWARE\Microsoft\Office\" & i & ".0\" & OfficeApp
                Dim regKey As Microsoft.Win32.RegistryKey
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyName, False)

                If Not regKey Is Nothing Then
                    regKey.Close()
                    Return True
                End If
            Next i
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in IsOffice64: " & ex.Message)
        End Try
        Return False
    End Function
End Class
