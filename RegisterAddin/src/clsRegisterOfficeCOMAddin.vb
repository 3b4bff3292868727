' Registers and unregisters an Office COM add-in in the registry and, for Excel automation
' add-ins, manages its entry in the per-user Excel Options "OPEN" slots. The constructor works out
' process and Office bitness, picks the HKLM software root and the installed Excel version, and
' builds the paths the other methods share. HKLM holds the add-in's Addins key, while HKCU holds
' the OPEN, OPEN1, OPEN2… values and the Add-in Manager value for the current Excel version. The
' Ex variants rewrite the shared HKCU path fields for each Excel version before calling the
' single-version methods, so those methods read whatever paths were set last.
Option Explicit On
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Interaction

Class clsRegisterOfficeCOMAddin

    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Private Const HKLM As Integer = HKEY_LOCAL_MACHINE
    Private Const HKEY_CURRENT_USER As Integer = &H80000001
    Private Const HKCU As Integer = HKEY_LOCAL_MACHINE

    ''' <summary>
    ''' Turns on MsgBox diagnostics. When it is False, every caught exception is silently swallowed,
    ''' apart from the last catch in IsOffice64.
    ''' </summary>
    Public bVerbose As Boolean = False

    Private OfficeApp As String
    Private ProgId As String
    Private xlVersion As String
    ''' <summary>
    ''' HKLM path (relative to LocalMachine) of the application's Addins key; the ProgId subkey
    ''' beneath it holds the registration.
    ''' </summary>
    Private OfficeAppAddinsPath As String
    ''' <summary>
    ''' HKCU path of Excel's Options key, where the OPEN slot values live; the Ex methods overwrite
    ''' it per version.
    ''' </summary>
    Private ExcelOptionsPath As String
    ''' <summary>
    ''' HKCU path of Excel's Add-in Manager key; the Ex methods overwrite it per version.
    ''' </summary>
    Private AddinManagerPath As String
    ''' <summary>
    ''' Set True when the ProgId subkey exists at construction or after registration, and set False
    ''' after unregistration.
    ''' </summary>
    Private bInstalled As Boolean = False

    Private bOffice64 As Boolean
    Private bWin64 As Boolean = False


    Public Sub New(oofficeApp As String, pprogId As String, bDebug As Boolean)
        ' True when the running process is 64-bit (pointer size 8). It must be set before
        ' IsOffice64, which returns False straight away when this is False.
        bWin64 = (IntPtr.Size = 8)
        bVerbose = bDebug
        OfficeApp = oofficeApp
        ' Must run after OfficeApp is assigned, because IsOffice64's fallback probes keys named
        ' after OfficeApp. It must also run before GetHKLMSoftwareRootPath is used on the next
        ' lines.
        bOffice64 = IsOffice64()
        ProgId = pprogId
        OfficeAppAddinsPath = GetHKLMSoftwareRootPath() & "\Microsoft\Office\" & OfficeApp & "\Addins"
        ' Uses the same HKLM root, so the version found depends on the bitness detection above.
        xlVersion = GetXlVersion()
        ExcelOptionsPath = "Software\Microsoft\Office\" & xlVersion & "\Excel\Options"
        AddinManagerPath = "Software\Microsoft\Office\" & xlVersion & "\Excel\Add-in Manager"

        Try
            ' A read-only probe: the mere existence of the ProgId subkey counts as installed,
            ' whatever values it holds.
            Dim AddinKey As RegistryKey = Registry.LocalMachine.OpenSubKey(OfficeAppAddinsPath & "\" & ProgId, False)
            If Not AddinKey Is Nothing Then
                bInstalled = True
                AddinKey.Close()
            Else
                bInstalled = False
            End If
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception at clsRegisterOfficeCOMAddin.New OpenSubKey(" & OfficeAppAddinsPath & "\" & ProgId & ") " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes FriendlyName, Description, LoadBehavior and CommandLineSafe under the ProgId subkey
    ''' in HKLM; the two Integer arguments are stored as DWORD values. When bAutomation is set, it
    ''' also adds the OPEN slot for the current Excel version.
    ''' </summary>
    Public Sub RegisterAddinWithOfficeApp(friendlyName As String, description As String, loadBehavior As Integer, commandLineSafe As Integer, bAutomation As Boolean)
        If bVerbose Then MsgBox("RegisterAddinWithOfficeApp Start - OfficeAddinsPath: " & OfficeAppAddinsPath & " Excel Version " & xlVersion)
        Try
            ' CreateSubKey opens the key if it already exists, so re-registering overwrites the
            ' four values instead of failing.
            Dim AddinKey As RegistryKey = Registry.LocalMachine.CreateSubKey(OfficeAppAddinsPath & "\" & ProgId)
            If AddinKey Is Nothing Then
                If bVerbose Then MsgBox("CreateSubKey(" & OfficeAppAddinsPath & "\" & ProgId & ") failed")
                Return
            End If
            AddinKey.SetValue("FriendlyName", friendlyName)
            AddinKey.SetValue("Description", description)
            AddinKey.SetValue("LoadBehavior", loadBehavior)
            AddinKey.SetValue("CommandLineSafe", commandLineSafe)
            AddinKey.Close()
            bInstalled = True
            If bAutomation Then
                EnableAutomationAddin()
            End If
        Catch ex As Exception
            If bVerbose Then MsgBox(friendlyName & ": Exception in RegisterAddinWithOfficeApp: " & ex.Message)
        End Try
        If bVerbose Then MsgBox("RegisterAddinWithOfficeApp Done")
    End Sub

    ''' <summary>
    ''' Removes the automation slot first, while the HKCU paths still point at the current version,
    ''' then deletes the ProgId subkey under Addins.
    ''' </summary>
    Public Sub UnRegisterAddinWithOfficeApp(bAutomation As Boolean)
        Try
            If bAutomation Then
                UninstallAutomationAddin()
            End If
            Dim AddinKey As RegistryKey = Registry.LocalMachine.CreateSubKey(OfficeAppAddinsPath)
            If AddinKey Is Nothing Then
                If bVerbose Then MsgBox("CreateSubKey(" & OfficeAppAddinsPath & ") failed")
                Return
            End If
            ' DeleteSubKey throws if ProgId is absent; the catch below then skips resetting
            ' bInstalled.
            AddinKey.DeleteSubKey(ProgId)
            AddinKey.Close()
            bInstalled = False
        Catch ex As Exception
            If bVerbose Then MsgBox(ProgId & ": Exception in UnRegisterAddinWithOfficeApp: " & ex.Message)
        End Try
        If bVerbose Then MsgBox("UnRegisterAddinWithOfficeApp Done")
    End Sub

    ''' <summary>
    ''' Repeats EnableAutomationAddin for every Excel version 9.0 to 20.0 whose HKCU Options key
    ''' exists. The path fields are left at the 20.0 values afterwards.
    ''' </summary>
    Public Sub EnableAutomationAddinEx()
        If bVerbose Then MsgBox("EnableAutomationAddinEx Start")
        For i As Integer = 9 To 20
            ExcelOptionsPath = "Software\Microsoft\Office\" & i & ".0\Excel\Options"
            AddinManagerPath = "Software\Microsoft\Office\" & i & ".0\Excel\Add-in Manager"
            Try
                Dim kmOptions As RegistryKey = Registry.CurrentUser.OpenSubKey(ExcelOptionsPath, False)
                If Not kmOptions Is Nothing Then
                    EnableAutomationAddin()
                End If
                ' When the key is missing, kmOptions is Nothing and this call throws; the empty
                ' catch moves the loop on to the next version.
                kmOptions.Close()
            Catch ex As Exception
            End Try
        Next
        If bVerbose Then MsgBox("EnableAutomationAddinEx Done")
    End Sub

    ''' <summary>
    ''' Adds the ProgId to the first free OPEN slot unless some slot already names it. It then
    ''' removes any Add-in Manager value for the ProgId.
    ''' </summary>
    Public Sub EnableAutomationAddin()
        If bVerbose Then MsgBox("EnableAutomationAddin Start")
        Try
            Dim k As Integer = FindAddinSlot()
            If k > -1 Then
                If bVerbose Then MsgBox("EnableAutomationAddin - already installed")
                Return
            End If
            ' Free slot index equals the number of contiguous filled slots. For example, with OPEN
            ' and OPEN1 set it returns 2, so the value written is OPEN2.
            k = FindNextOpenSlot()
            Dim OptionsKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ExcelOptionsPath, True)
            If OptionsKey Is Nothing Then
                If bVerbose Then MsgBox("Can't open HKCU subkey for write: " & ExcelOptionsPath)
                Return
            End If
            Dim valname As String = "OPEN"
            ' Slot 0 is the bare name "OPEN"; later slots append the number, as in OPEN1 and
            ' OPEN2.
            If k > 0 Then
                valname = valname & k
            End If
            ' The entry has the form /A "ProgId". The quotes are what FindAddinSlot searches for.
            Dim data As String = "/A """ & ProgId & """"
            OptionsKey.SetValue(valname, data)
            OptionsKey.Close()
            If bVerbose Then MsgBox("EnableAutomationAddin: " & valname & "=" & data)
            Dim AddinManagerKey As RegistryKey = Registry.CurrentUser.CreateSubKey(AddinManagerPath)
            If Not AddinManagerKey Is Nothing Then
                Try
                    ' DeleteValue throws when the value is absent; that case is caught locally so
                    ' the enable still counts as done.
                    AddinManagerKey.DeleteValue(ProgId)
                Catch ex As Exception
                    If bVerbose Then MsgBox("Exception in AddinManagerKey.DeleteValue(HKCU " & AddinManagerPath & "-" & ProgId & ") " & ex.Message)
                End Try
                AddinManagerKey.Close()
            Else
                If bVerbose Then MsgBox("Can't open HKCU subkey for write: " & AddinManagerPath)
            End If

        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in EnableAutomationAddin: " & ex.Message)
        End Try
        If bVerbose Then MsgBox("EnableAutomationAddin Done")
    End Sub

    ''' <summary>
    ''' Repeats DisableAutomationAddin for Excel versions 9.0 to 16.0 whose HKCU Options key exists.
    ''' The path fields are left at the 16.0 values afterwards.
    ''' </summary>
    Public Sub DisableAutomationAddinEx()
        If bVerbose Then MsgBox("DisableAutomationAddinEx Start")
        For i As Integer = 9 To 16
            ExcelOptionsPath = "Software\Microsoft\Office\" & i & ".0\Excel\Options"
            AddinManagerPath = "Software\Microsoft\Office\" & i & ".0\Excel\Add-in Manager"
            Try
                Dim kmOptions As RegistryKey = Registry.CurrentUser.OpenSubKey(ExcelOptionsPath, False)
                If Not kmOptions Is Nothing Then
                    DisableAutomationAddin()
                End If
                kmOptions.Close()
            Catch ex As Exception
            End Try
        Next
        If bVerbose Then MsgBox("DisableAutomationAddinEx Done")
    End Sub
    ''' <summary>
    ''' Removes the add-in's OPEN slot and shifts the later slots down, so the numbering stays
    ''' contiguous for the scans that stop at the first gap.
    ''' </summary>
    Public Sub DisableAutomationAddin()
        If bVerbose Then MsgBox("DisableAutomationAddin Start")
        Try
            Dim slotNum As Integer = FindAddinSlot()
            If slotNum = -1 Then
                If bVerbose Then MsgBox("DisableAutomationAddin Done - Slot not found")
                Return
            End If
            ' Counted before the delete, so it includes the add-in's own slot.
            Dim cnt As Integer = SlotCount()
            If cnt = 0 Then
                If bVerbose Then MsgBox("DisableAutomationAddin Done - Slot count not found")
                Return
            End If
            Dim optionsKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ExcelOptionsPath, True)
            If optionsKey Is Nothing Then
                If bVerbose Then MsgBox("DisableAutomationAddin Done - Can't open subkey: " & ExcelOptionsPath)
                Return
            End If
            Dim valname As String = "OPEN"
            If slotNum > 0 Then
                valname = valname & slotNum
            End If
            Try
                optionsKey.DeleteValue(valname)
            Catch ex As Exception
                If bVerbose Then MsgBox("Exception deleting: " & valname & " " & ex.Message)
            End Try
            ' Example: OPEN, OPEN1, OPEN2 and OPEN3 (cnt 4) with the add-in in slot 1. OPEN1 is
            ' deleted, then OPEN2 becomes OPEN1 and OPEN3 becomes OPEN2.
            For i As Integer = slotNum + 1 To cnt - 1
                'Need to shift
                If (i - 1) = 0 Then
                    RenameRegItem(optionsKey, "OPEN" & CStr(i), "OPEN")
                Else
                    RenameRegItem(optionsKey, "OPEN" & CStr(i), "OPEN" & CStr(i - 1))
                End If
            Next
            Try
                Dim AddinManagerKey As RegistryKey = Registry.CurrentUser.OpenSubKey(AddinManagerPath, True)
                If Not AddinManagerKey Is Nothing Then
                    AddinManagerKey.DeleteValue(ProgId)
                    AddinManagerKey.Close()
                End If
            Catch ex As Exception
            End Try
            optionsKey.Close()
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in DisableAutomationAddin: " & ex.Message)
        End Try
        If bVerbose Then MsgBox("DisableAutomationAddin Done")
    End Sub

    ''' <summary>
    ''' Disables the automation slot for the current Excel version, then removes the ProgId value
    ''' from the Add-in Manager key.
    ''' </summary>
    Private Sub UninstallAutomationAddin()
        If bVerbose Then MsgBox("UninstallAutomationAddin Start")
        Try
            DisableAutomationAddin()
            Dim AddinManagerKey As RegistryKey = Registry.CurrentUser.OpenSubKey(AddinManagerPath, True)
            If Not AddinManagerKey Is Nothing Then
                AddinManagerKey.DeleteValue(ProgId)
                AddinManagerKey.Close()
            End If
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in UninstallAutomationAddin: " & ex.Message)
        End Try
        If bVerbose Then MsgBox("UninstallAutomationAddin Done")
    End Sub

    ''' <summary>
    ''' Counts the contiguous OPEN values, starting at the bare "OPEN" and then OPEN1 to OPEN250,
    ''' stopping at the first missing or empty one. It returns 0 when "OPEN" is unset; for example,
    ''' OPEN, OPEN1 and OPEN2 give 3.
    ''' </summary>
    Private Function SlotCount() As Integer
        Dim cnt As Integer = 0
        Try
            Dim optionsKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ExcelOptionsPath)
            If optionsKey Is Nothing Then
                Return 0
            End If

            ' GetValue with a default of "" treats a missing value the same as an empty one.
            Dim st As String = CStr(optionsKey.GetValue("OPEN", ""))
            If st = "" Then
                optionsKey.Close()
                Return 0
            End If
            cnt = 1
            For i As Integer = 1 To 250
                st = CStr(optionsKey.GetValue("OPEN" & i, ""))
                If st = "" Then
                    Exit For
                Else
                    cnt = cnt + 1
                End If
            Next
            optionsKey.Close()
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in SlotCount: " & ex.Message)
        End Try
        Return cnt
    End Function

    ''' <summary>
    ''' Returns the index of the slot just past the contiguous run, computed exactly as SlotCount
    ''' does: 0 means use "OPEN", and n means use "OPEN" followed by n.
    ''' </summary>
    Private Function FindNextOpenSlot() As Integer
        Dim cnt As Integer = 0
        Try
            Dim optionsKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ExcelOptionsPath)
            If optionsKey Is Nothing Then
                Return 0
            End If

            Dim st As String = CStr(optionsKey.GetValue("OPEN", ""))
            If st = "" Then
                optionsKey.Close()
                Return 0
            End If
            cnt = 1
            For i As Integer = 1 To 250
                st = CStr(optionsKey.GetValue("OPEN" & i, ""))
                If st = "" Then
                    Exit For
                Else
                    cnt = cnt + 1
                End If
            Next
            optionsKey.Close()
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in FindNextOpenSlot: " & ex.Message)
        End Try
        Return cnt
    End Function

    ''' <summary>
    ''' Returns 0 if "OPEN" holds the quoted ProgId, or i if OPENi does, or -1 if neither does.
    ''' Slots after the first gap are not examined.
    ''' </summary>
    Private Function FindAddinSlot() As Integer
        Dim cnt As Integer = -1
        Try
            Dim optionsKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ExcelOptionsPath)
            If optionsKey Is Nothing Then
                Return -1
            End If
            Dim st As String = CStr(optionsKey.GetValue("OPEN", ""))
            If st = "" Then
                optionsKey.Close()
                Return -1
            End If
            ' InStr matches the quoted ProgId, so an entry for a longer ProgId that merely contains
            ' ProgId does not count as this add-in's slot.
            If InStr(1, st, """" & ProgId & """") > 0 Then
                optionsKey.Close()
                Return 0
            End If
            For i As Integer = 1 To 250
                st = CStr(optionsKey.GetValue("OPEN" & i, ""))
                If st = "" Then
                    Exit For
                Else
                    If InStr(1, st, """" & ProgId & """") > 0 Then
                        cnt = i
                        Exit For
                    End If
                End If
            Next
            optionsKey.Close()
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in FindAddinSlot: " & ex.Message)
        End Try
        Return cnt
    End Function

    ''' <summary>
    ''' Office of the same bitness as this process uses the native SOFTWARE branch. A 64-bit process
    ''' looking for 32-bit Office must read the Wow6432Node branch instead.
    ''' </summary>
    Private Function GetHKLMSoftwareRootPath() As String
        If bOffice64 Then
            Return "SOFTWARE"
        ElseIf bWin64 Then
            Return "SOFTWARE\Wow6432Node"
        Else
            Return "SOFTWARE"
        End If

    End Function


    ''' <summary>
    ''' Moves a value by copying it to the new name and deleting the old one. Any failure is
    ''' ignored.
    ''' </summary>
    Private Sub RenameRegItem(regKey As RegistryKey, fromItemName As String, toItemName As String)
        Try
            Dim myVal As Object = regKey.GetValue(fromItemName)
            regKey.SetValue(toItemName, myVal)
            regKey.DeleteValue(fromItemName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the highest version from 9.0 to 20.0 that has an Excel key, or "0.0" if none does.
    ''' "0.0" still yields Options paths under "0.0".
    ''' </summary>
    Private Function GetXlVersion() As String
        Dim kPath As String = ""
        Try
            ' Counts downward so the first key found is the highest version.
            For i As Integer = 20 To 9 Step -1
                kPath = GetHKLMSoftwareRootPath() & "\Microsoft\Office\" & i & ".0\Excel"
                Dim excelOfficeKey As RegistryKey = Registry.LocalMachine.OpenSubKey(kPath, False)
                If Not excelOfficeKey Is Nothing Then
                    excelOfficeKey.Close()
                    Return CStr(i) & ".0"
                End If
            Next
        Catch ex As Exception
            If bVerbose Then MsgBox("Exception in GetXlVersion: " & kPath & vbLf & ex.Message)
        End Try
        Return "0.0"
    End Function

    ''' <summary>
    ''' Decides whether Office is 64-bit; it is always False in a 32-bit process. It first trusts
    ''' Outlook's Bitness value for versions 14.0 to 18.0, checking the 32-bit branch and then the
    ''' native one. Without that value, it infers the bitness from which branch contains the
    ''' OfficeApp key.
    ''' </summary>
    Private Function IsOffice64() As Boolean
        Dim bIs64 As Boolean = False
        If Not bWin64 Then
            Return bIs64
        End If
        Try
            For i As Integer = 14 To 18
                Dim outlookPath32 As String = "SOFTWARE\Wow6432Node\Microsoft\Office\" & i & ".0\Outlook"
                Dim outlookKey32 As RegistryKey = Registry.LocalMachine.OpenSubKey(outlookPath32, False)
                If Not (outlookKey32 Is Nothing) Then
                    Dim st As String = CStr(outlookKey32.GetValue("Bitness"))
                    If Not (st Is Nothing) Then
                        ' Only the exact string "x64" means 64-bit; any other Bitness value found
                        ' is taken as 32-bit.
                        bIs64 = (st = "x64")
                        outlookKey32.Close()
                        Return bIs64
                    End If
                    outlookKey32.Close()
                End If
            Next
            For i As Integer = 14 To 18
                Dim outlookPath64 As String = "SOFTWARE\Microsoft\Office\" & i & ".0\Outlook"
                Dim outlookKey64 As RegistryKey = Registry.LocalMachine.OpenSubKey(outlookPath64, False)
                If Not outlookKey64 Is Nothing Then
                    Dim st As String = CStr(outlookKey64.GetValue("Bitness"))
                    If Not (st Is Nothing) Then
                        bIs64 = (st = "x64")
                        outlookKey64.Close()
                        Return bIs64
                    End If
                    outlookKey64.Close()
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            ' Fallback: an OfficeApp key under Wow6432Node means 32-bit Office, and one under the
            ' native SOFTWARE branch means 64-bit. The 32-bit branch is checked first, so it wins
            ' when both exist.
            For i As Integer = 14 To 18
                Dim outlookPath32 As String = "SOFTWARE\Wow6432Node\Microsoft\Office\" & i & ".0\" & OfficeApp
                Dim outlookKey32 As RegistryKey = Registry.LocalMachine.OpenSubKey(outlookPath32, False)
                If Not (outlookKey32 Is Nothing) Then
                    outlookKey32.Close()
                    bIs64 = False
                    Return bIs64
                End If
            Next
            For i As Integer = 14 To 18
                Dim outlookPath64 As String = "SOFTWARE\Microsoft\Office\" & i & ".0\" & OfficeApp
                Dim outlookKey64 As RegistryKey = Registry.LocalMachine.OpenSubKey(outlookPath64, False)
                If Not outlookKey64 Is Nothing Then
                    outlookKey64.Close()
                    bIs64 = True
                    Return bIs64
                End If
            Next
        Catch ex As Exception
            ' Shows a message box even when bVerbose is False.
            MsgBox(ex.Message)
        End Try

        Return bIs64
    End Function


End Class
