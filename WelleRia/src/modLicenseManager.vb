''' <summary>
''' Manages the add-in's licence state through a license manager object, runs web update checks, and
''' opens the purchase page. StartLicenseManager creates the shared gobjAppSentinel, configures it,
''' runs RegistrationCheck and copies the result into the module's public flags and service-level
''' globals, which the rest of the add-in reads. Extend, Reset and Expire reconfigure that same
''' object and change the flags, so StartLicenseManager must run first. AutoUpdateCheck builds an
''' update URL from stored account values or the registration info, then passes the reply to
''' CheckForUpdates. CheckForUpdates calls ScanForUpdates to parse the marker lines and offers a
''' download or a web page.
''' </summary>
Module modLicenseManager

    Public gobjAppSentinel As clsLicenseManager = Nothing
    Public gAppSentinelAutoUpdateInfo As String

    Public cAppSentinelSubKey As String
    Public cAppSentinelFileMask As String
    Public cAppSentinelPassword As String

    'Registration Constants
    Public Const cregRegistered As Integer = 0
    Private Const cregEvaluating As Integer = 1
    Private Const cregExpired As Integer = 2
    Private Const cregError As Integer = -99

    Public Const useIALicenseManager As Integer = 0
    Public Const useASLicenseManager As Integer = 1

    Public Const jw_RQKEY As Integer = 1
    Public Const jw_RQUPDATE As Integer = 2

    Public gServiceLevel As Integer = 100
    Public gServiceLevelFull As Integer = 100
    Public gServiceLevelLimited As Integer = 50

    Public gSubscription As Boolean = False
    Public gExpireDate As DateTime = CType(Nothing, DateTime)

    Public bUsingAS As Boolean = True
    Public bRegistered As Boolean = False
    Public bExpired As Boolean = False
    Public bNag As Boolean = False
    Public bUseV4Registration As Boolean = True
    Public bDoTestUpdate As Boolean = False

    Public Sub StartLicenseManager()
        On Error Resume Next
        Dim nExpireStatus As Integer
        Dim nExpireDays As Integer
        Dim strError As String = ""
        Dim nRegStatus As Integer

        ' Terminal server sessions always turn off the V4 registration flag before any other
        ' licence work.
        If bTerminalServer = True Then
            bUseV4Registration = False
        End If

        cAppSentinelSubKey = AppCompanyName & "\" & AppProductName
        cAppSentinelFileMask = "GNSXla"
        cAppSentinelPassword = "GNSXl"

        ' The unlicensed, expired state is set first, so any early exit below leaves the add-in
        ' unregistered.
        bRegistered = False
        bExpired = True

        ' With the license manager disabled, the add-in counts as registered and the object is
        ' never created.
        If bUsingAS = False Then
            bRegistered = True
            bExpired = False
            Exit Sub
        End If

        DebugPrint("Starting license manager")

        gobjAppSentinel = New clsLicenseManager(useIALicenseManager)

        ' Under On Error Resume Next, a constructor that throws skips the assignment, so the
        ' variable stays as it was. This check catches the case where it was still Nothing.
        If gobjAppSentinel Is Nothing Then
            DebugPrint("Unable to start License Manager")
            MsgBoxDebugPrint(aaMsg(2952, "You must have local administrative privileges in order to run the software in its default mode. Please contact support for a key to allow use as a restricted user.", False) & vbLf & vbLf & strError, MsgBoxStyle.Critical, aaMsg(2553, "Error Verifying Registration", False))
            Exit Sub
        End If

        ' ExpireLicenseManager writes Expired=1. On the next start this forces TrialDays to 0
        ' instead of the stored trial length, which defaults to 30.
        nExpireStatus = CInt(xlaGetSetting("Settings", "Expired", 0, True))
        nExpireDays = CInt(xlaGetSetting("Settings", "Expires", 30, True))

        If nExpireStatus = 1 Then
            gobjAppSentinel.TrialDays = 0
        Else
            gobjAppSentinel.TrialDays = nExpireDays
        End If

        ' The flag is cleared straight away, so the forced expiry is applied on one start only.
        xlaSaveSetting("Settings", "Expired", "0")

        ' These four settings must be applied before RegistrationCheck. ExtendLicenseManager and
        ' ResetLicenseManager repeat them so the object reads the same storage location.
        gobjAppSentinel.RememberMID = True
        gobjAppSentinel.UseMACAddress = False

        gobjAppSentinel.FileMask = cAppSentinelFileMask
        gobjAppSentinel.RegistrySubkey = cAppSentinelSubKey

        nRegStatus = RegistrationCheck(gobjAppSentinel, strError)

        ' Service level, subscription and expiry date are copied whatever the status, including
        ' the error status.
        gServiceLevel = gobjAppSentinel.ServiceLevel

        gSubscription = gobjAppSentinel.Subscription
        gExpireDate = gobjAppSentinel.ExpireDate

        Select Case nRegStatus
            Case cregRegistered
                bRegistered = True
                bExpired = False
                ' This value is sent as the r= parameter of the update URL. During evaluation it
                ' becomes "eval" plus the days left, for example "eval12" with 12 days remaining.
                gAppSentinelAutoUpdateInfo = gobjAppSentinel.RegistrationID
            Case cregEvaluating
                bExpired = False
                gAppSentinelAutoUpdateInfo = "eval" & gobjAppSentinel.DaysLeft
            ' Expired and error both leave bRegistered False. Only the error case shows a message.
            Case cregExpired
                bExpired = True
            Case cregError
                bExpired = True
                MsgBoxDebugPrint(strError, MsgBoxStyle.Critical, aaMsg(2553, "Error Verifying Registration", False))
        End Select

    End Sub
    ''' <summary>
    ''' The two calls on oAppSentinel must run in this order, and a False result from either jumps
    ''' to ErrorHandler. Each branch of the status If returns directly, so ErrorHandler is reached
    ''' only by GoTo or a raised error.
    ''' </summary>
    Public Function RegistrationCheck(oAppSentinel As Object, ByRef strError As String) As Integer

        ' Purpose:  Obtain registration information and check the current registration status
        '           of this workstation based upon the supplied License Manager object

        ' Notes:    The oAppSentinel object is not explicitly declared as clsLicenseManager
        '           so that it's VTable early binding continues to work even if an upgraded
        '           license manager component has added more methods

        ' Outputs:  Return value - registration status number with -99 meaning there was an error
        '           strError parameter - filled with error message try -99 status occurs

        Dim nResult As Integer = cregExpired     ' assume not registered until we verify it
        ' initialize output parameters
        strError = ""

        ' get registration info including expire dates
        On Error GoTo ErrorHandler

        If oAppSentinel.GetRegistrationInfo(strError) = False Then GoTo ErrorHandler

        If oAppSentinel.CheckRegistration(strError) = False Then GoTo ErrorHandler

        If oAppSentinel.Registered Then
            ' current registration is a successful registration
            Return cregRegistered
        ElseIf oAppSentinel.Expired Then
            ' current registration is expired
            Return cregExpired
        Else
            ' Evaluation is not expired
            Return cregEvaluating
        End If

' The -99 status takes the error text from the called method if it gave one, otherwise from
' Err.Description.
ErrorHandler:

        ' operation is failed with some sort of error so set an error number
        nResult = cregError

        If strError = "" Then
            ' no other error information available so build one from the error object
            strError = Err.Description
        End If

        ' return error code
        Return nResult

    End Function
    Public Sub StopLicenseManager()
        On Error Resume Next
        ' Once the object is released, AutoUpdateCheck omits the r= parameter.
        gobjAppSentinel = Nothing
    End Sub
    ''' <summary>
    ''' A key is valid only if it has at least one character before its first hyphen. The part after
    ''' the hyphen, minus a constant, must equal the current year; the constant depends on
    ''' bExtension. The part before must equal year × month × day for today, yesterday or the day
    ''' before.
    ''' </summary>
    Public Function ValidateRegistrationKey(regKey As String, bExtension As Boolean) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim nToday As Integer
        Dim nYear As Integer
        Dim nMonth As Integer
        Dim nDayAdd As Integer
        Dim bResult As Boolean = False

        j = InStr(1, regKey, "-")
        If j >= 2 Then

            i = jwIntVal(Mid(regKey, 1, j - 1))
            k = jwIntVal(Mid(regKey, j + 1))

            nYear = Year(Now())
            nMonth = Month(Now())
            nToday = DateAndTime.Day(Now)

            If bExtension = True Then
                nDayAdd = 108650
            Else
                nDayAdd = 118650
            End If

            ' The three alternatives give a key a validity window of three calendar days, counted
            ' by day of month.
            If (k - nDayAdd = nYear) And ((i = nYear * nMonth * nToday) Or
                                          (i = nYear * nMonth * (nToday - 1)) Or
                                          (i = nYear * nMonth * (nToday - 2))) Then
                bResult = True
            End If

        End If

        Return bResult

    End Function
    ''' <summary>
    ''' The ribbon is invalidated, then the resources object is replaced and its settings and menus
    ''' reloaded in that order. The message tells the user that some changes still need an Excel
    ''' restart.
    ''' </summary>
    Public Sub xlAddinReset()
        xlAddinStatus = 0
        oAddin.InvalidateRibbon()
        oResources.UnloadAllMenus()
        oResources = Nothing
        oResources = New clsResources
        oResources.LoadSettings()
        oResources.LoadMenus()
        xlScreenRefresh(True, False, False)
        jwMsgBox(aaMsg(3299, "Some of the changes made will not take effect until the next time you start Excel", False), True)
    End Sub
    Public Sub ExtendLicenseManager(nDays As Integer)
        On Error Resume Next
        If bUsingAS = False Then Exit Sub

        Dim strError As String = ""
        Dim strPassword As String
        Dim strText As String
        Dim strMID As String

        ' The same configuration as StartLicenseManager is reapplied before GetRegistrationInfo
        ' runs.
        gobjAppSentinel.RememberMID = True
        gobjAppSentinel.UseMACAddress = False

        gobjAppSentinel.FileMask = cAppSentinelFileMask
        gobjAppSentinel.RegistrySubkey = cAppSentinelSubKey

        If gobjAppSentinel.GetRegistrationInfo(strError) = False Then
            ' GetRegistrationInfo failed
            jwMsgBox(aaMsg(2040, "Error: ", False) & strError & " (GetRegistrationInfo)", True)
        Else
            ' GetRegistrationInfo succeeded
            strText = Format(Now(), "yyyyMMdd")
            strMID = Left(gobjAppSentinel.MachineID, 5)
            strPassword = strMID & LCase(cAppSentinelPassword) & strText

            ' After the extension, both flags are cleared, which puts the add-in in the evaluating
            ' state without registering it.
            gobjAppSentinel.Extend(nDays)
            gServiceLevel = gobjAppSentinel.ServiceLevel

            bExpired = False
            bRegistered = False

            jwMsgBox(aaMsg(2295, "Your evaluation period has been extended.", False) & vbLf & vbLf & aaMsg(2296, "Thanks for your continued interest in our product.", False), True)
        End If

    End Sub
    Public Sub ResetLicenseManager()
        On Error Resume Next
        If bUsingAS = False Then Exit Sub

        Dim strError As String = ""
        Dim strPassword As String
        Dim strText As String
        Dim strMID As String

        gobjAppSentinel.RememberMID = True
        gobjAppSentinel.UseMACAddress = False

        gobjAppSentinel.FileMask = cAppSentinelFileMask
        gobjAppSentinel.RegistrySubkey = cAppSentinelSubKey

        ' AlwaysOnTop is reset in both setting stores before the registration is removed.
        xlaSaveSetting("Settings", "AlwaysOnTop", "0")
        xlaSaveSettingEx("Settings", "AlwaysOnTop", "0")

        If gobjAppSentinel.GetRegistrationInfo(strError) = False Then
            'GetRegistrationInfo failed
            jwMsgBox(aaMsg(2040, "Error: ", False) & strError & " (GetRegistrationInfo)", True)
        Else
            'GetRegistrationInfo succeeded
            strText = Format(Now(), "yyyyMMdd")
            ' The deletion password is the first five characters of the machine ID, then the
            ' lower-cased module password, then today's date as yyyyMMdd. It therefore changes
            ' every day.
            strMID = Left(gobjAppSentinel.MachineID, 5)
            strPassword = strMID & LCase(cAppSentinelPassword) & strText

            If gobjAppSentinel.DeleteRegistration(strPassword, strError) = False Then
                'DeleteRegistration failed
                jwMsgBox(aaMsg(2040, "Error: ", False) & strError & " (DeleteRegistration)", True)
            Else
                ' A successful deletion leaves the add-in neither registered nor expired.
                bRegistered = False
                bExpired = False
            End If
        End If

    End Sub
    Public Sub ExpireLicenseManager()
        On Error Resume Next
        If bUsingAS = False Then Exit Sub

        gobjAppSentinel.ExpireNow()
        gServiceLevel = gobjAppSentinel.ServiceLevel

        bRegistered = False
        bExpired = True
        ' This flag makes the next StartLicenseManager start with zero trial days.
        xlaSaveSetting("Settings", "Expired", "1")
    End Sub

    Public Sub AutoUpdateCheck()
        UpdateStatus(aaMsg(1856, "Checking For ", False) & THISAPP & aaMsg(2564, " Updates", False), aaMsg(1764, "Please wait...", False), -1)

        Dim strLic As String = xlaGetSettingEx("Settings", "LicenseNo", "", False)
        Dim strAct As String = xlaGetSettingEx("Settings", "LicensedTo", "", False)
        Dim sResponse As String
        Dim sURL As String = ""

        ' In the IDE, fixed version values are set before the request is built.
        If bVBIDE = True Then
            AppMajorVersion = 4
            AppRevision = 100
        End If

        ' Parameter precedence: LicensedTo gives lt=, else LicenseNo gives l=, else the
        ' registration info gives r=. The r= form needs the license manager object, and with none
        ' of these the bare update URL is used.
        If strAct <> "" Then
            sURL = oResources.Variables("main").SubstituteVariables("%updateurl%") & "&lt=" & strAct
        ElseIf strLic <> "" Then
            sURL = oResources.Variables("main").SubstituteVariables("%updateurl%") & "&l=" & strLic
        Else
            If gobjAppSentinel Is Nothing = False Then
                sURL = oResources.Variables("main").SubstituteVariables("%updateurl%") & "&r=" & gAppSentinelAutoUpdateInfo
            Else
                sURL = oResources.Variables("main").SubstituteVariables("%updateurl%")
            End If
        End If

        ' The page text is passed on unchanged; CheckForUpdates does all the parsing.
        sResponse = NetUtils.GetWebPage(sURL)

        StatusDone()
        CheckForUpdates(sResponse)
    End Sub
    Private Sub CheckForUpdates(response As String)
        Dim bFree As Boolean = False
        Dim sCurrentDate As Date

        Dim sVersion As String
        Dim sLatestVersion As String
        Dim sUrl As String = ""
        Dim nSize As Integer
        Dim sUpdateDesc As String = ""
        Dim sAct As String
        Dim sLic As String

        Dim reply As Integer
        Dim sMsg As String
        Dim sUpdatedMsg As String = ""
        Dim sUpdateTitle As String

        nSize = 0
        sLatestVersion = ""
        sMsg = ""
        sUpdatedMsg = ""
        sAct = ""
        sLic = ""

        sCurrentDate = Now()
        ' The check time is stored before parsing, so it is recorded even when no update is found.
        xlaSaveSetting("Settings", "LastAutoUpdate", Now())

        ' False means no update marker was found. Account and licence values found in the reply
        ' are still saved, and the "no update" message is skipped while gAutoUpdateInProgress is
        ' set.
        If ScanForUpdates(response, bFree, sVersion, sLatestVersion, sUrl, nSize, sAct, sLic, sUpdateDesc) = False Then

            UpdateAccountAndLicense(sAct, sLic)

            If gAutoUpdateInProgress = True Then Exit Sub

            sUpdatedMsg = ""
            If sLatestVersion <> "" Then
                sUpdatedMsg = aaMsg(1859, "You are running the latest version of ", False) & THISAPP & aaMsg(1860, " which is ", False) & sLatestVersion
            Else
                sUpdatedMsg = aaMsg(1861, "There are no ", False) & THISAPP & aaMsg(1862, " updates available", False)
            End If

            jwMsgBox(sUpdatedMsg, True)
            Exit Sub
        End If

        UpdateAccountAndLicense(sAct, sLic)

        sUpdateTitle = PathAppend(AppPath, "update.exe", "", "")

        On Error Resume Next

        ' A free update is downloaded as a .cab into the user folder. update.exe is then started
        ' elevated, and Excel quits unless test mode is on. A paid update only opens its web page.
        If bFree = True Then
            sMsg = ""
            sMsg = sMsg & aaMsg(1863, "A free update to version ", False) & sVersion & aaMsg(1864, " is available.", False) & vbCrLf
            sMsg = sMsg & aaMsg(3300, "Would you like to download and install this update?", False)
            reply = MsgBox(sMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, aaMsg(1824, "Confirm", False))
            If reply = vbYes Then
                UpdateStatus(aaMsg(3301, "Downloading Update", False), aaMsg(1764, "Please wait...", False), -1)
                Dim sSetupFile As String
                sSetupFile = PathAppend(UserFolder(), "update" & LanguagePrefix & ".cab", "", "")
                ' If the download fails, the status is just cleared and nothing is launched.
                If NetUtils.GetWebFile(sUrl, sSetupFile) = True Then
                    StatusDone()
                    If bDoTestUpdate = True Then
                        x3264.ShellExecute(0, "runas", ChrW(34) & sUpdateTitle & ChrW(34), "Test", "", SW_SHOWNORMAL)
                    Else
                        x3264.ShellExecute(0, "runas", ChrW(34) & sUpdateTitle & ChrW(34), "", "", SW_SHOWNORMAL)
                        AddinModule.ExcelApp.Quit()
                    End If
                Else
                    StatusDone()
                End If
            End If
        Else
            sMsg = ""
            sMsg = sMsg & aaMsg(1867, "An update to version ", False) & sVersion & aaMsg(1864, " is available.", False) & vbCrLf
            sMsg = sMsg & aaMsg(3302, "Would you like to see more information about this update?", False)
            reply = MsgBox(sMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, aaMsg(1824, "Confirm", False))
            If reply = vbYes Then
                NetUtils.BrowseWeb(sUrl)
            End If
        End If

    End Sub
    Private Function ScanForUpdates(response As String, ByRef bFree As Boolean, ByRef sVersion As String, ByRef sLatestVersion As String, ByRef sUrl As String, ByRef nSize As Integer, ByRef sAct As String, ByRef sLic As String, ByRef sUpdateDesc As String) As Boolean
        Dim lineArray() As String
        Dim varTemp1 As String
        Dim varTemp2() As String
        Dim current As Integer

        ' The outputs are reset first, because the caller reads them even when the result is
        ' False.
        ScanForUpdates = False
        bFree = False
        sVersion = ""
        sUrl = ""

        Try

            lineArray = TextToArray(response)

            ' Each line at current-1 is tested for a marker, and the value lines that follow are
            ' read from current onward. Indexing past the end throws, and the Catch then keeps the
            ' values found so far and returns False unless True was already set.
            For current = 1 To lineArray.GetUpperBound(0)
                varTemp1 = lineArray(current - 1)

                If InStr(1, varTemp1, "<!-- latestversion:", CompareMethod.Text) Then
                    ' varTemp1 is replaced by the value line here, so the marker tests further
                    ' down in the same pass look at that line.
                    varTemp1 = lineArray(current)
                    ' Element 2 of the split is used as the value, so each value line must split
                    ' into at least three parts on "=".
                    varTemp2 = ParseString(varTemp1, "=", 16)
                    sLatestVersion = varTemp2(2)
                End If

                If InStr(1, varTemp1, "<!-- iaaccount:", CompareMethod.Text) Then
                    varTemp1 = lineArray(current)
                    varTemp2 = ParseString(varTemp1, "=", 16)
                    sAct = varTemp2(2)

                    varTemp1 = lineArray(current + 1)
                    varTemp2 = ParseString(varTemp1, "=", 16)
                    sLic = varTemp2(2)
                End If

                If InStr(1, varTemp1, "<!-- autodisable", CompareMethod.Text) Then

                End If

                If InStr(1, varTemp1, "<!-- autoupdate:", CompareMethod.Text) Then
                    bFree = True
                End If

                ' The first autoupdate or update marker ends the scan. It fills the version, the
                ' URL from a line starting "url=", and the size from the line after that. An
                ' updatedesc marker that comes later is never read.
                If InStr(1, varTemp1, "<!-- autoupdate:", CompareMethod.Text) Or InStr(1, varTemp1, "<!-- update:", CompareMethod.Text) Then
                    varTemp1 = lineArray(current)
                    varTemp2 = ParseString(varTemp1, "=", 16)
                    sVersion = varTemp2(2)
                    varTemp1 = lineArray(current + 1)
                    If Mid(varTemp1, 1, 4) = "url=" Then
                        sUrl = Mid(varTemp1, 5)
                    End If
                    varTemp1 = lineArray(current + 2)
                    varTemp2 = ParseString(varTemp1, "=", 16)
                    nSize = CInt(jwVal(varTemp2(2)))
                    ScanForUpdates = True
                    Exit For
                End If

                If InStr(1, varTemp1, "<!-- updatedesc:", CompareMethod.Text) Then
                    varTemp1 = lineArray(current)
                    varTemp2 = ParseString(varTemp1, "=", 16)
                    sUpdateDesc = varTemp2(2)
                    ' A literal \n in the description becomes a real line break.
                    sUpdateDesc = Replace(sUpdateDesc, "\n", vbCrLf)
                End If
            Next current

        Catch ex As Exception

        End Try

    End Function
    Private Sub UpdateAccountAndLicense(sAct As String, sLic As String)
        Dim custNumTemp As String = xlaGetSettingEx("Settings", "CustomerNo", "", False)
        Dim licNumTemp As String = xlaGetSettingEx("Settings", "LicenseNo", "", False)

        ' Values from the server are saved only when no customer number is stored yet and an
        ' account came back. They are written to both setting stores.
        If custNumTemp = "" Then
            If sAct <> "" Then
                xlaSaveSetting("Settings", "CustomerNo", AllTrim(sAct))
                xlaSaveSettingEx("Settings", "CustomerNo", AllTrim(sAct))
                xlaSaveSetting("Settings", "LicenseNo", AllTrim(sLic))
                xlaSaveSettingEx("Settings", "LicenseNo", AllTrim(sLic))
            End If
        End If
    End Sub
    Public Sub RunRegisterAddinMachineWide(pw As String)

        Dim myPath As String = PathAppend(AppPath, "RegisterAddIn.exe", "", "")
        ' Double quotes are removed so the password cannot end the quoted argument early. Trailing
        ' backslashes are then doubled so the closing quote is not escaped. For example, a
        ' password ending in two backslashes ends in four.
        Dim safePw As String = Replace(pw, ChrW(34), "") & ""
        safePw &= New String("\"c, safePw.Length - safePw.TrimEnd("\"c).Length)
        Dim args As String = "/m " & ChrW(34) & AppHKLM & ChrW(34) & " " & ChrW(34) & safePw & ChrW(34)

        Try
            ' The runas verb requests elevation. The Using block disposes only the Process object;
            ' the sub does not wait for the child process.
            Using p As New Process()

                p.StartInfo.UseShellExecute = True
                p.StartInfo.Verb = "runas"
                p.StartInfo.FileName = myPath
                p.StartInfo.Arguments = args

                p.StartInfo.WindowStyle = ProcessWindowStyle.Minimized

                p.Start()
            End Using

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Public Sub DoBuyNow()

        Dim sURL As String = ""
        Dim custNumTemp As String = xlaGetSettingEx("Settings", "CustomerNo", "", False)
        Dim licNumTemp As String = xlaGetSettingEx("Settings", "LicenseNo", "", False)

        ' A subscription gets the extend page. Any level below 100 gets the upgrade page, and
        ' everything else gets the obtain-licence page.
        If gSubscription = True Then
            sURL = oResources.Variables("main").SubstituteVariables("%extendlicenseurl%")
        ElseIf gServiceLevel < 100 Then
            sURL = oResources.Variables("main").SubstituteVariables("%upgradelicenseurl%")
        Else
            sURL = oResources.Variables("main").SubstituteVariables("%obtainlicenseurl%")
        End If

        sURL = Replace(sURL, "=CID", "=" & custNumTemp)
        sURL = Replace(sURL, "=LID", "=" & licNumTemp)
        ' The =CID, =LID and =RND placeholders are replaced with the stored customer number, the
        ' stored licence number and the seconds since midnight from Timer.
        sURL = Replace(sURL, "=RND", "=" & Timer)

        x3264.ShellExecute(0, "open", sURL, "", "", SW_SHOWNORMAL)
        Exit Sub
    End Sub
    Public Function ServiceLevelCheck(requiredLevel As Integer) As Boolean
        ' For example, a stored level of 50 against a required 100 returns False and shows the
        ' upgrade message.
        ServiceLevelCheck = gServiceLevel >= requiredLevel
        If ServiceLevelCheck = False Then
            jwMsgBox(aaMsg(-1, "This feature requires a upgraded license", False), True)
        End If
    End Function

End Module
