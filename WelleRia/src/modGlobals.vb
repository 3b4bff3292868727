''' <summary>
''' The product variables, the objects the whole add-in shares, and the start and end that
''' AddinModule calls: InitProductVariables (every instance, and registration), InitGlobals (the
''' COM add-in, from New), InitGlobalsPartDeux (from OnConnection, once Excel is known) and
''' FinitGlobals (from OnDisconnection).
''' </summary>
Module modGlobals

#Region "Product Variables"
    Public THISAPP As String = ""
    Public THISAPPABBREV As String = ""
    Public THISAPPFULL As String = ""
    ''' <summary>
    ''' Extension of the saved form settings files, "Name." &amp; SettingsType &amp; THISAPPExt.
    ''' </summary>
    Public THISAPPExt As String = ""
    Public AppProductName As String = ""
    Public AppCompanyName As String = ""
    Public AppMajorVersion As Integer
    Public AppMinorVersion As Integer
    Public AppRevision As Integer
    Public AppDll As String = ""
    Public AppPath As String = ""
    ''' <summary>
    ''' Folder of the data files (settings, menus, ribbon and language files): the add-in's own
    ''' folder, where the build puts them.
    ''' </summary>
    Public ProductPath As String = ""
    Public ProductCode As String = ""
    Public AppLanguagePath As String = ""
    Public LanguageCode As String = "EN"
    Public LanguagePrefix As String = ""
    ''' <summary>
    ''' Registry roots, relative to HKCU and HKLM: Software\Company\Product. AppHKCUV4 is where
    ''' the older versions kept their settings through GetSetting.
    ''' </summary>
    Public AppHKCU As String = ""
    Public AppHKLM As String = ""
    Public AppHKCUV4 As String = ""
    Public GettingStartedDocument As String = ""
    Public TempDir As String = ""
    Public DebugLogFile As String = ""
    Public CustomerLicenseNo As String = ""
    Public CustomerAccountNo As String = ""
    Public gAffId As String = ""
#End Region

#Region "Shared Objects and State"
    Public oAddin As AddinModule = Nothing
    Public oResources As clsResources = Nothing
    Public oLanguage As clsLanguage = Nothing
    Public oDB As clsDB = Nothing
    Public adInstance As VBAInstance = Nothing
    Public CAIInstanceCount As Integer = 0

    Public gModalFormDone As Boolean = True
    Public gAutoUpdateInProgress As Boolean = False
    Public bVBIDE As Boolean = False
    Public bVBIDEScreenRefresh As Boolean = False
    Public bTerminalServer As Boolean = False
    Public bDebugPrint As Boolean = False
    Public bLanguageFilesExist As Boolean = True
    Public bWarnOnRevert As Boolean = True
    Public bDisableAccelerator As Boolean = True
    Public bConfirmCantUndo As Boolean = True
    Public bConfirmCantUndoResult As Boolean = False

    ''' <summary>
    ''' Excel's application object under its bare name: the one AddinModule.OnConnection keeps.
    ''' </summary>
    Public ReadOnly Property ExcelApp As Microsoft.Office.Interop.Excel.Application
        Get
            Return AddinModule.ExcelApp
        End Get
    End Property
#End Region

#Region "Start and End"
    ''' <summary>
    ''' Names, version and folders from the add-in's own assembly; THISAPP, which names the data
    ''' files, is the product's own. Runs once per load; later calls keep what the settings file
    ''' may have changed (THISAPP, THISAPPABBREV).
    ''' </summary>
    Public Sub InitProductVariables()
        If AppDll <> "" Then Exit Sub

        Dim oInfo As New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(GetType(AddinModule).Assembly)
        AppProductName = oInfo.ProductName
        AppCompanyName = oInfo.CompanyName
        AppMajorVersion = oInfo.Version.Major
        AppMinorVersion = oInfo.Version.Minor
        AppRevision = oInfo.Version.Revision
        ' The installed file, not the shadow copy a host may load (its folder holds no data files);
        ' AppDll is its name, which callers join to AppPath.
        Dim sDllFile As String = New Uri(GetType(AddinModule).Assembly.CodeBase).LocalPath
        AppDll = IO.Path.GetFileName(sDllFile)
        AppPath = IO.Path.GetDirectoryName(sDllFile)
        ProductPath = AppPath
        AppLanguagePath = ProductPath

        THISAPP = "WelleRia"
        THISAPPFULL = AppProductName
        THISAPPABBREV = "WR"
        THISAPPExt = ".txt"

        AppHKCU = "Software\" & AppCompanyName & "\" & AppProductName
        AppHKLM = AppHKCU
        AppHKCUV4 = "Software\VB and VBA Program Settings\" & THISAPP

        TempDir = IO.Path.GetTempPath()
        DebugLogFile = IO.Path.Combine(TempDir, THISAPP & ".log")
    End Sub

    ''' <summary>
    ''' The COM add-in's start, before Excel is handed over. The settings file comes first (it
    ''' gives the product code and the menu names), then the language (it places the language
    ''' files), the white label (it reads the settings' label), the menus (read from the
    ''' language's Menus file) and the licence, whose state the ribbon and the menus show.
    ''' </summary>
    Public Sub InitGlobals(ByVal iInstance As Integer)
        bDebugPrint = xlaGetSettingChecked("Settings", "Logging", False)
        DebugPrint("[ =================== InitGlobals." & iInstance & " " & AppDll)

        bVBIDE = Debugger.IsAttached
        bTerminalServer = System.Windows.Forms.SystemInformation.TerminalServerSession
        bWarnOnRevert = xlaGetSettingChecked("Settings", "WarnOnRevert", True)
        bDisableAccelerator = xlaGetSettingChecked("Settings", "DisableAccelerator", True)
        bCommentLogging = xlaGetSettingChecked("Settings", "CommentLogging", False)
        bTagEntireRow = xlaGetSettingChecked("Settings", "TagEntireRow", False)
        MaxWorksheetShortcuts = xlaGetSetting("Settings", "MaxWorksheetShortcuts", 50, True)
        gMaxRowsForQuickStats = xlaGetSetting("Settings", "MaxRowsForQuickStats", 1000, True)
        ' The user folder and its Extensions folder, which the code reads and writes as present.
        CreateFolder(PathAppend(UserFolder(), "Extensions", "", ""))
        gAffId = xlaGetSettingEX("Settings", "AffId", "", False)
        SetLocaleInfo()
        SetCustomerInfo()

        oResources = New clsResources
        oResources.LoadSettings()
        oLanguage = New clsLanguage
        oLanguage.LoadLanguage()
        InitWhiteLabel()
        oResources.LoadMenus()
        StartLicenseManager()
        adInstance = New VBAInstance
    End Sub

    ''' <summary>
    ''' The COM add-in's start once ExcelApp is set: Excel's version and culture, the menus on
    ''' Excel's command bars, the workbooks marked to open, the navigators that were open when
    ''' Excel last closed (OnDisconnection saves them) and the scheduled update check. The
    ''' automation add-in (bAutomationAddin) shares all of this and adds nothing.
    ''' </summary>
    Public Sub InitGlobalsPartDeux(ByVal bAutomationAddin As Boolean)
        DebugPrint("InitGlobalsPartDeux: Automation=" & bAutomationAddin)
        If bAutomationAddin Then Exit Sub

        InitializeExcelCulture()
        oResources.AttachMenus()
        UpdateUpdateExe()
        oResources.AutoOpen()

        Dim sNav As String
        For Each sNav In {"SelectionNavigator=SelectionNavigator", "WorkbookNavigator=Navigator", "WorksheetNavigator=WSNavigator",
                          "RowView=RowView", "Shortcuts=Shortcuts", "WorkbookHistory=WorkbookHistory"}
            If xlaGetSettingChecked("Settings", Split(sNav, "=")(0), False) Then
                xlAddinDispatch(Split(sNav, "=")(1), "", True, False)
            End If
        Next

        ' AutoUpdate holds the days between checks, 0 for none.
        Dim nDays As Integer = xlaGetSetting("Settings", "AutoUpdate", 0, True)
        Dim sLast As String = xlaGetSetting("Settings", "LastAutoUpdate", "", False)
        If nDays > 0 AndAlso (Not IsDate(sLast) OrElse DateDiff(DateInterval.Day, CDate(sLast), Now) >= nDays) Then
            gAutoUpdateInProgress = True
            xlAddinDispatch("Updates", "", True, False)
            gAutoUpdateInProgress = False
        End If
    End Sub

    ''' <summary>
    ''' Saves the command and workbook histories and releases what InitGlobals made. Excel is
    ''' already let go by then, so nothing here touches it.
    ''' </summary>
    Public Sub FinitGlobals()
        DebugPrint("FinitGlobals")
        StatusDone()
        StopLicenseManager()
        If oResources IsNot Nothing Then
            oResources.MenuCommandHistory.Dispose()
            oResources.WorkbookHistory.SaveItems()
        End If
        If frmWhiteLabel IsNot Nothing Then frmWhiteLabel.Dispose()
        frmWhiteLabel = Nothing
        adInstance = Nothing
        oLanguage = Nothing
        oResources = Nothing
        oDB = Nothing
    End Sub

    ''' <summary>
    ''' The file of sName ("Ribbon", "Menus", "Messages", ...) for the current language, named
    ''' THISAPP.sName.LanguageCode.txt: the user's own copy (frmOptions makes them in the user
    ''' folder), then the one in AppLanguagePath, else the English one in ProductPath. That last
    ''' path comes back even when the file is missing; callers test it with isFile.
    ''' </summary>
    Public Function FindLanguageFile(ByVal sName As String) As String
        Dim sFile As String = THISAPP & "." & sName & "." & LanguageCode & ".txt"
        FindLanguageFile = PathAppend(UserFolder(), sFile, "", "")
        If isFile(FindLanguageFile) Then Exit Function
        FindLanguageFile = PathAppend(AppLanguagePath, sFile, "", "")
        If isFile(FindLanguageFile) Then Exit Function
        FindLanguageFile = PathAppend(ProductPath, THISAPP & "." & sName & ".EN.txt", "", "")
    End Function
#End Region

End Module
