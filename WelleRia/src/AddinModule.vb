' Turns one class into Excel's COM add-in, its ribbon handler and a source of worksheet functions,
' all resting on globals shared across instances. A shared counter numbers each construction, and
' only instance 1 stores the Excel Application, hooks its events and builds the menus and ribbon
' state; every later instance only runs InitGlobalsPartDeux(True). GetCustomUI assembles ribbon
' XML from a file and fills its placeholders from licence and settings flags, and the ribbon
' callbacks read the same shared flags that the navigator forms toggle. Excel event handlers
' refresh navigators, sheet menus and forms unless xlAddinStatus equals 2. OnDisconnection saves
' the navigator flags, closes forms and clears references before FinitGlobals.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Extensibility
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports System

<ProgId("WelleRia.AddinModule")> <Runtime.InteropServices.GuidAttribute("0C86BEAA-6F48-44A6-A617-644CF19451A8")> <ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class AddinModule
    Implements Extensibility.IDTExtensibility2, Interop.IRibbonExtensibility.IRibbonExtensibility
    ''' <summary>
    ''' Set only by RibbonLoaded and cleared on disconnect; the two Invalidate methods do nothing
    ''' while it is Nothing.
    ''' </summary>
    Private oRibbon As Interop.IRibbonExtensibility.IRibbonUI
    ''' <summary>
    ''' Shared so that every instance and every worksheet function reads the Application that
    ''' instance 1 stored in OnConnection.
    ''' </summary>
    Friend Shared ExcelApp As Excel.Application

    Const COMAddinInstance As Integer = 1
    Const AutomationAddinInstance As Integer = 2
    ''' <summary>
    ''' One-based order in which this object was constructed, taken from the shared counter; the
    ''' value 1 selects the full add-in path in New, OnConnection and OnDisconnection.
    ''' </summary>
    Dim ThisInstance As Integer
    ''' <summary>
    ''' Because this field is WithEvents, assigning the Application wires up every Handles
    ''' adxExcelEvents method, and setting it to Nothing detaches them.
    ''' </summary>
    Friend WithEvents adxExcelEvents As Excel.Application = Nothing
    ''' <summary>
    ''' The command bar button whose Click event is routed to MainMenuEvents_Click once OnConnection
    ''' assigns it.
    ''' </summary>
    Friend WithEvents MainMenuEvents As CommandBarButton = Nothing
    ''' <summary>
    ''' Excel's COMAddIn object for this add-in; OnConnection points its Object property back at
    ''' this instance.
    ''' </summary>
    Friend Shared addInInstance As COMAddIn = Nothing
    Private Shared bDebug As Boolean = False  'Set to true to show dialog box at startup
    ''' <summary>
    ''' Gates the message boxes shown during COM registration and unregistration.
    ''' </summary>
    Private Shared bDebugRegister As Boolean = False

    ''' <summary>
    ''' Runs when the assembly is registered for COM, without a constructor call, so product
    ''' variables must be loaded here before they are read.
    ''' </summary>
    <ComRegisterFunction()>
    Public Shared Sub RegisterFunction(ByVal t As Type)
        'ComRegisterFunction attributed procedure runs automatically at registration time
        System.Windows.Forms.Application.EnableVisualStyles()

        ' Loads AppProductName and AppDll, which the message box and the registration call below
        ' both use.
        InitProductVariables()

        If bDebugRegister Then
            MsgBox("Register: " & AppProductName & " - WelleRia.AddinModule - " & AppDll & " - IntPtr " & System.IntPtr.Size)
        End If
        Dim register As New clsRegisterOfficeCOMAddin("Excel", "WelleRia.AddinModule", bDebugRegister)
        Dim bChangeConnectKey As Boolean = False
        ' Passes the product name twice plus fixed numeric arguments, with the connect-key change
        ' flag held at False.
        register.RegisterAddinWithOfficeApp(AppProductName, AppProductName, 3, 0, bChangeConnectKey)
    End Sub
    ''' <summary>
    ''' Mirror of RegisterFunction for COM unregistration; it also loads the product variables
    ''' itself before using them.
    ''' </summary>
    <ComUnregisterFunction()>
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        System.Windows.Forms.Application.EnableVisualStyles()

        InitProductVariables()

        If bDebugRegister Then
            ' IIf reports x64 when IntPtr.Size is 8, that is a 64-bit process, and x86 otherwise.
            MsgBox("UnRegister: " & "WelleRia.AddinModule" & " - " & AppDll & "(" & IIf(System.IntPtr.Size = 8, "x64", "x86") & ")")
        End If
        Dim register As New clsRegisterOfficeCOMAddin("Excel", "WelleRia.AddinModule", bDebugRegister)
        Dim bDeleteAddinKey As Boolean = False
        ' bDeleteAddinKey is False, so the add-in key is passed with the delete option off.
        register.UnRegisterAddinWithOfficeApp(bDeleteAddinKey)
    End Sub

    ''' <summary>
    ''' Any exception here is swallowed, so a failure leaves an object whose globals may be only
    ''' partly initialised.
    ''' </summary>
    Public Sub New()
        Try
            InitProductVariables()
            ' CAIInstanceCount is shared and is only incremented in this class, so the first
            ' object built gets 1 and the second gets 2.
            CAIInstanceCount += 1
            ThisInstance = CAIInstanceCount
            If ThisInstance = 1 Then  'COMAddin instancing
                ' Publishes the first instance in the global oAddin; OnDisconnection clears it
                ' again.
                oAddin = Me
                System.Windows.Forms.Application.EnableVisualStyles()

                If bDebug Then
                    MsgBox("New: WelleRia.AddinModule." & ThisInstance & " AppProductName=" & AppProductName & " AppCompanyName=" & AppCompanyName)
                End If
                ' InitGlobals runs only for instance 1, so global setup happens once per load.
                InitGlobals(ThisInstance)
                DebugPrint("[ =================== New.COMAdd-In.WelleRia.AddinModule." & ThisInstance & ".Complete")
            Else
                DebugPrint("[ =================== New.AutomationAdd-In.WelleRia.AddinModule." & ThisInstance & ".Complete")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Instance 1 stores the Application, hooks events, runs InitGlobalsPartDeux(False) and then
    ''' finds the menu button; every other instance only runs InitGlobalsPartDeux(True).
    ''' </summary>
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        DebugPrint("[ =================== OnConnection.WelleRia.AddinModule." & ThisInstance & "." & IIf(x3264.bApp64, "x64", "x86"))

        If ThisInstance = 1 Then  'COMAddin instancing
            If bDebug Then
                MsgBox("OnConnection.WelleRia.AddinModule." & ThisInstance & "." & IIf(x3264.bApp64, "x64", "x86"))
            End If

            ExcelApp = application
            ' From this assignment on, Excel events reach the handlers further down in this class.
            adxExcelEvents = application

            Try
                addInInstance = addInInst
                ' Exposes this object through the COMAddIn; a failure here is only logged and
                ' connection carries on.
                addInInstance.Object = Me
            Catch ex As Exception
                DebugPrint(ex.Message)
            End Try

            ' Runs before the menu lookup below, which reads oResources.
            InitGlobalsPartDeux(False)
            Try
                ' Falls back to the CellMenu button when MainMenu's is Nothing; an exception is
                ' logged and leaves MainMenuEvents unset, so no menu clicks are handled.
                MainMenuEvents = oResources.Menus("MainMenu").btnRef
                If MainMenuEvents Is Nothing Then
                    MainMenuEvents = oResources.Menus("CellMenu").btnRef
                End If
            Catch ex As Exception
                DebugPrint("Exception initializing MainMenuEvents: " & ex.Message)
            End Try
        Else
            InitGlobalsPartDeux(True)
        End If

        DebugPrint("[ =================== OnConnection.WelleRia.AddinModule." & ThisInstance & ".Complete")
    End Sub

    ''' <summary>
    ''' Empty handlers that IDTExtensibility2 requires; nothing is done at these points.
    ''' </summary>
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    End Sub
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub

    ''' <summary>
    ''' Only instance 1 tears down shared state; every instance logs and runs jwGC, and in debug
    ''' mode exceptions surface only as a message box.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        Try
            DebugPrint("[ =================== OnDisconnection.WelleRia.AddinModule." & ThisInstance)
            If ThisInstance = 1 Then  'COMAddin instancing
                If bDebug Then
                    MsgBox("OnDisconnection.WelleRia.AddinModule." & ThisInstance)
                End If

                ' Saves the six open flags that RibbonGetPressed reports, under the Settings
                ' section.
                xlaSaveSettingChecked("Settings", "SelectionNavigator", bSelectionNavigatorOpen)
                xlaSaveSettingChecked("Settings", "WorkbookNavigator", bWorkbookNavigatorOpen)
                xlaSaveSettingChecked("Settings", "WorksheetNavigator", bWorksheetNavigatorOpen)
                xlaSaveSettingChecked("Settings", "RowView", bRowViewOpen)
                xlaSaveSettingChecked("Settings", "Shortcuts", bShortcutsOpen)
                xlaSaveSettingChecked("Settings", "WorkbookHistory", bWorkbookHistoryOpen)

                ' Always closes OpenForms(0), because each Close shrinks the collection and
                ' enumerating it while it changes would fail.
                While System.Windows.Forms.Application.OpenForms.Count > 0
                    Dim frm As Object = System.Windows.Forms.Application.OpenForms(0)
                    DebugPrint("Closing form " & frm.Name)
                    frm.close()
                End While

                ' In case the Ribbon Runtime is still hooked up - clear those references
                jwGC()
                ' Ribbon, event, menu, COMAddIn and Application references are released before
                ' FinitGlobals, and oAddin is released last.
                oRibbon = Nothing
                adxExcelEvents = Nothing
                MainMenuEvents = Nothing
                addInInstance = Nothing
                ExcelApp = Nothing

                'Clear and remove object references
                FinitGlobals()
                oAddin = Nothing
            End If

            DebugPrint("[ =================== OnDisconnection.WelleRia.AddinModule." & ThisInstance & ".Complete")
            ' Runs for every instance, not only instance 1.
            jwGC()

        Catch ex As Exception
            If bDebug Then
                MsgBoxDebugPrint("Exception in OnDisconnection.WelleRia.AddinModule." & ThisInstance & " " & ex.Message, vbExclamation, Nothing)
            End If
        End Try
    End Sub

    '-------------------------------------------------------------------------------------
    '  LOAD RIBBON OBJECT AND HANDLERS
    '-------------------------------------------------------------------------------------
    Public Function GetCustomUI(ByVal RibbonID As String) As String Implements Interop.IRibbonExtensibility.IRibbonExtensibility.GetCustomUI
        ' Office calls this with the ribbon id; an empty string from GetRibbonXML means no custom
        ' ribbon is loaded.
        DebugPrint("[ =================== GetCustomUI." & ThisInstance & " RibbonID: " & RibbonID)
        Return GetRibbonXML(RibbonID)
    End Function
    ''' <summary>
    ''' Called by Office once the ribbon is built; storing the IRibbonUI is what lets the Invalidate
    ''' methods work.
    ''' </summary>
    Public Sub RibbonLoaded(ByVal ooRibbon As Interop.IRibbonExtensibility.IRibbonUI)
        DebugPrint("[ =================== RibbonLoaded." & ThisInstance)
        'Ribbon has been successfully loaded - Ribbon callbacks are now available
        oRibbon = ooRibbon
    End Sub
    Public Sub RibbonHandler(ByVal Ctrl As Interop.IRibbonExtensibility.IRibbonControl)
        DebugPrint("[ =================== Begin: RibbonHandler." & ThisInstance & " Id:" & Ctrl.Id & " Tag:" & Ctrl.Tag)
        ' Every button that uses this callback is told apart only by its Id and Tag, which
        ' xlRibbonDispatch interprets.
        xlRibbonDispatch(Ctrl.Id, Ctrl.Tag)
        DebugPrint("[ =================== End: RibbonHandler." & ThisInstance & " Id:" & Ctrl.Id & " Tag:" & Ctrl.Tag)
    End Sub
    ''' <summary>
    ''' Diagnostic that reports by message box whether the resource lookup throws, together with the
    ''' pointer size of the process.
    ''' </summary>
    Public Sub TestGetResourceImage()
        Try
            Dim x As Object = Resources.ResourceManager.GetObject("GALVATOR32_ribbon")

            MsgBox("No exception thrown on call to ResourceManager.GetObject. IntPtr.Size = " & System.IntPtr.Size)

        Catch ex As Exception

            MsgBox("Exception thrown on call to ResourceManager.GetObject. IntPtr.Size = " & System.IntPtr.Size & " Message: " & ex.Message)

        End Try
        MsgBox("End Try-Catch block")

    End Sub
    Public Function RibbonGetImage(ByVal Ctrl As Interop.IRibbonExtensibility.IRibbonControl) As Object
        'Return the image (Object)
        Dim image As Object = Nothing
        DebugPrint("[ =================== RibbonGetImage." & ThisInstance & "." & Ctrl.Id)
        ' Only adHelpGallery gets an image; every other id returns Nothing, which is logged.
        Select Case Ctrl.Id
            Case "adHelpGallery" : image = GetWhiteLabelHelpRibbonImage()
        End Select
        If image Is Nothing Then DebugPrint("Get Ribbon Image Returns Nothing")
        Return image
    End Function
    Public Function RibbonGetEnabled100(ByVal Ctrl As Interop.IRibbonExtensibility.IRibbonControl) As Boolean
        'Return enabled/disabled property of button argument
        On Error Resume Next
        ' Under On Error Resume Next an error skips the Return, so the function yields False, the
        ' Boolean default.
        Return gServiceLevel >= 100
    End Function
    Public Function RibbonGetEnabled50(ByVal Ctrl As Interop.IRibbonExtensibility.IRibbonControl) As Boolean
        'Return enabled/disabled property of button argument
        On Error Resume Next
        ' Lower threshold than RibbonGetEnabled100: a level of 75 enables these controls but not
        ' those.
        Return gServiceLevel >= 50
    End Function
    Public Function RibbonGetShowRegistration(ByVal Ctrl As Interop.IRibbonExtensibility.IRibbonControl) As Boolean
        'Return whether the registration button is shown
        On Error Resume Next
        Dim bShow As Boolean = False
        ' Shown only when bUsingAS; then for a subscription, for a level under 100, or for an
        ' expired full level. With a full level, no subscription and no expiry it returns False.
        If bUsingAS Then
            If gSubscription Then
                bShow = True
            Else
                If gServiceLevel < 100 Then
                    bShow = True
                Else
                    If bExpired Then
                        bShow = True
                    End If
                End If
            End If
        End If
        Return bShow
    End Function

    Public Function RibbonGetPressed(ByVal Ctrl As Interop.IRibbonExtensibility.IRibbonControl) As Boolean
        'Return 'pressed' property of button argument
        On Error Resume Next
        Dim bGetPressed As Boolean = False
        ' Maps each checkbox id to the shared open flag of its form; an unknown id returns False.
        Select Case Ctrl.Id
            Case "adWorkbooksNavigatorCheckbox" : bGetPressed = bWorkbookNavigatorOpen
            Case "adWorksheetNavigatorCheckbox" : bGetPressed = bWorksheetNavigatorOpen
            Case "adSelectionNavigatorCheckbox" : bGetPressed = bSelectionNavigatorOpen
            Case "adWorkbooksHistoryCheckbox" : bGetPressed = bWorkbookHistoryOpen
            Case "adShortcutsCheckbox" : bGetPressed = bShortcutsOpen
            Case "adRowViewCheckbox" : bGetPressed = bRowViewOpen
        End Select
        DebugPrint("[ =================== RibbonGetPressed." & ThisInstance & "." & Ctrl.Id & " returns " & bGetPressed.ToString)
        Return bGetPressed
    End Function
    Public Sub RibbonPressed(ByVal Ctrl As Interop.IRibbonExtensibility.IRibbonControl, ByVal bPressed As Boolean)
        'Toggle form on and off as the user wills
        On Error Resume Next
        DebugPrint("[ =================== RibbonPressed." & ThisInstance & "." & Ctrl.Id & " " & bPressed.ToString)
        ' frm stays Nothing when the form is not loaded, which decides between loading and showing
        ' it below.
        Dim frm As System.Windows.Forms.Form = Nothing
        Dim xlName As String = ""
        Dim xlText As String = ""
        Select Case Ctrl.Id
            Case "adWorkbooksNavigatorCheckbox"
                ' Three forms are found by form name and three through their own accessor
                ' functions.
                frm = xlaGetExistingForm("frmWKBNavigator")
                xlName = "Navigator" : xlText = "Workbook Navigator"
            Case "adRowViewCheckbox"
                frm = xlaGetExistingForm("frmRowView")
                xlName = "RowView" : xlText = "Row View"
            Case "adWorksheetNavigatorCheckbox"
                frm = WorksheetNavigatorForm()
                xlName = "WSNavigator" : xlText = "Worksheet Navigator"
            Case "adSelectionNavigatorCheckbox" : frm = SelectionNavigatorForm() : xlName = "SelectionNavigator" : xlText = "Selection Navigator"
            Case "adWorkbooksHistoryCheckbox" : frm = HistoryNavigatorForm() : xlName = "WorkbookHistory" : xlText = "Workbook History/Favorites"
            Case "adShortcutsCheckbox"
                frm = xlaGetExistingForm("frmShortcuts")
                xlName = "Shortcuts" : xlText = "Shortcuts"
        End Select

        ' xlName stays empty for an unknown id, so only the invalidate at the end runs.
        If xlName <> "" Then
            If bPressed = True Then
                If frm Is Nothing Then  'load and show the form
                    ' Loads the form through the general dispatcher, using the internal name and
                    ' the display caption.
                    xlAddinDispatch(xlName, xlText, True, False)
                Else  'form exists - already loaded - just needs to be shown and selected
                    frm.Show()
                    frm.Select()
                End If
            Else
                If frm IsNot Nothing Then
                    ' Unchecking closes the form only if one is loaded; with no form there is
                    ' nothing to do.
                    frm.Close()
                End If
            End If
        End If
        ' Makes Office ask RibbonGetPressed again, so the checkbox follows the shared open flag
        ' rather than the click.
        InvalidateRibbonControl(Ctrl.Id)
    End Sub
    Public Function GetRibbonContent(ByVal Ctrl As Interop.IRibbonExtensibility.IRibbonControl) As String
        On Error Resume Next
        DebugPrint("[ =================== GetRibbonContent." & ThisInstance & "." & Ctrl.Id)
        ' Dynamic menu content comes as a ready-made XML string from oResources.
        Return oResources.GetWorkbooksRibbonMenu()
    End Function
    ''' <summary>
    ''' A Ribbon.xml in the user folder overrides the language file, and its %name% placeholders
    ''' become literal true or false, or label text, before the variable set does the rest.
    ''' </summary>
    Private Function GetRibbonXML(ByVal RibbonID As String) As String
        On Error Resume Next
        DebugPrint("GetRibbonXML." & ThisInstance & "." & RibbonID)
        ' The language file path is resolved up front but is read only when the user-folder file
        ' gives empty text.
        Dim fStr As String = FindLanguageFile("Ribbon")
        Dim iStr As String = ""
        Dim sRibbonFile As String
        sRibbonFile = PathAppend(UserFolder(), "Ribbon.xml", "", "")  'Look for ribbon.xml file in user folder
        iStr = LoadTextFile(sRibbonFile, "", False)
        ' Empty text stands for a missing or unreadable file.
        If iStr = "" Then
            sRibbonFile = fStr
            iStr = LoadTextFile(sRibbonFile, "", False)
            If iStr = "" Then
                DebugPrint("Error loading Ribbon XML from: " & sRibbonFile)
            Else
                DebugPrint("Ribbon XML Loaded from: " & sRibbonFile)
            End If
        Else
            DebugPrint("Ribbon XML Loaded from: " & sRibbonFile)
        End If

        ' Turns the sequence &39; into an apostrophe before any other substitution.
        iStr = Replace(iStr, "&39;", "'")
        ' Under On Error Resume Next, an error while loading leaves Err.Number nonzero, and then
        ' the function returns an empty string instead of partial XML.
        If Err.Number = 0 Then
            ' Renames the image callback in the XML to RibbonGetImage so Office binds it to the
            ' method in this class.
            iStr = Replace(iStr, "getImage=""xxxRibbonGetImage""", "getImage=""RibbonGetImage""")
            ' %notexpired% is false only for the GALVATOR white-label product once it has expired.
            If WhiteLabelProductCode = "GALVATOR" And bExpired Then
                iStr = Replace(iStr, "%notexpired%", "false")
            Else
                iStr = Replace(iStr, "%notexpired%", "true")
            End If
            ' The %isvbide% flag follows bVBIDE directly.
            If bVBIDE Then
                iStr = Replace(iStr, "%isvbide%", "true")
            Else
                iStr = Replace(iStr, "%isvbide%", "false")
            End If

            ' %showextensions% becomes true only when extensions exist and the
            ' ShowExtensionsInRibbon setting, default False, is on; without extensions both flags
            ' become false.
            If AreAnyAddins() Then
                DebugPrint("Extensions detected")
                iStr = Replace(iStr, "%areaddins%", "true")
                Dim bShowExtensions As Boolean = xlaGetSettingChecked("Settings", "ShowExtensionsInRibbon", False)
                If bShowExtensions Then
                    iStr = Replace(iStr, "%showextensions%", "true")
                Else
                    iStr = Replace(iStr, "%showextensions%", "false")
                End If
            Else
                iStr = Replace(iStr, "%areaddins%", "false")
                iStr = Replace(iStr, "%showextensions%", "false")
            End If
            If gSubscription Then
                ' Label priority: a subscription gives the extend text, a level under 100 the
                ' upgrade text, and anything else the buy text; each goes through aaMsg with -1
                ' and an English default.
                iStr = Replace(iStr, "%buynowlabel%", aaMsg(-1, "Extend Software Subscription", False))
            Else
                If gServiceLevel < 100 Then
                    iStr = Replace(iStr, "%buynowlabel%", aaMsg(-1, "Upgrade To Full Version", False))
                Else
                    iStr = Replace(iStr, "%buynowlabel%", aaMsg(-1, "Buy Now", False))
                End If
            End If
            ' %isregistered% becomes false when registered or when AS is not in use, so it is true
            ' only for an unregistered install that uses AS.
            If bRegistered = True Or bUsingAS = False Then
                iStr = Replace(iStr, "%isregistered%", "false")
            Else
                iStr = Replace(iStr, "%isregistered%", "true")
            End If
            If frmWhiteLabel Is Nothing Then
                iStr = Replace(iStr, "%isnotwhitelabel%", "true")
            Else  'white label dialog is showing - ie. Enter License Key is showing
                iStr = Replace(iStr, "%isnotwhitelabel%", "false")
            End If
            ' The main variable set runs last, after the placeholders handled above have been
            ' replaced.
            iStr = oResources.Variables("main").SubstituteVariables(iStr)

            GetRibbonXML = iStr
            Exit Function
        End If
        GetRibbonXML = ""
    End Function
    ''' <summary>
    ''' Refreshes one control's callbacks; it does nothing before RibbonLoaded or after
    ''' disconnection.
    ''' </summary>
    Public Sub InvalidateRibbonControl(ByVal id As String)
        On Error Resume Next
        DebugPrint("InvalidateRibbonControl." & ThisInstance & "." & id)
        If oRibbon IsNot Nothing Then
            oRibbon.InvalidateControl(id)
        End If
    End Sub
    Public Sub InvalidateRibbon()
        On Error Resume Next
        DebugPrint("InvalidateRibbon." & ThisInstance & ".welleRiaTab")
        If oRibbon IsNot Nothing Then
            ' Makes Office call every get callback again; the XML from GetCustomUI is not
            ' reloaded.
            oRibbon.Invalidate()
        End If
        On Error GoTo 0
    End Sub

    '-------------------------------------------------------------------------------------
    '  LOAD ADXEXCELSHEET EVENTS
    '-------------------------------------------------------------------------------------
    Private Sub MainMenuEvents_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles MainMenuEvents.Click
        DebugPrint("MainMenuEvents_Click." & ThisInstance & ": " & Ctrl.Parameter & "," & Ctrl.Caption)
        Try
            ' The button's Parameter serves as the dispatch name and its Caption as the display
            ' text; ShowShortcuts then runs after every click, and any exception is only logged.
            xlAddinDispatch(Ctrl.Parameter, Ctrl.Caption, True, True)
            ShowShortcuts()
        Catch ex As Exception
            DebugPrint(ex.Message)
        End Try
    End Sub
    Private Sub adxExcelEvents_NewWorkbook(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook) Handles adxExcelEvents.NewWorkbook
        'Update the user interface - navigators and sheet menus
        DebugPrint("adxExcelEvents_NewWorkbook." & ThisInstance & ": " & Wb.FullName)
        Try
            ' Skipped while xlAddinStatus equals 2, the same check that guards each refreshing
            ' handler below.
            If xlAddinStatus <> 2 Then
                UpdateWorkbookNavigators("")
                xlUpdateRowViewForm()
                oResources.UpdateSheetMenus()
                oResources.SetCurrentSheet("")
            End If
        Catch ex As Exception
            'Ignore errors
        End Try
    End Sub
    ''' <summary>
    ''' Updates parent-sheet links, the current and previous sheet, the sheet navigator and the row
    ''' view each time a sheet is activated.
    ''' </summary>
    Private Sub adxExcelEvents_SheetActivate(ByVal sh As Object) Handles adxExcelEvents.SheetActivate
        'Update the user interface - sheet menus
        On Error Resume Next
        DebugPrint("adxExcelEvents_SheetActivate." & ThisInstance & ": " & sh.name)
        Dim Shname As String = sh.name & " "
        Dim x As New clsWorksheetInfo  'Checking to see if user is navigating away from an Embedded Workbooks sheet
        If xlAddinStatus <> 2 Then
            UpdateWorkbookNavigators("")
            ' Attach reads the sheet's parent workbook and sheet; the worksheet navigator gets
            ' them only while that parent is open, and blanks otherwise.
            x.Attach(sh)
            If x.bParentIsOpen Then
                If frmWKSNav IsNot Nothing Then frmWKSNav.SetParentSheet(x.parentBook, x.parentSheet)
            Else
                If frmWKSNav IsNot Nothing Then frmWKSNav.SetParentSheet("", "")
            End If

            Dim CurrentSheetName As String
            CurrentSheetName = xlActiveSheet()
            ' An error from xlActiveSheet under Resume Next, or an empty name, skips the
            ' current-sheet update.
            If Err.Number = 0 And CurrentSheetName <> "" Then
                Dim CurrentSheet As Excel.Worksheet
                CurrentSheet = ExcelApp.ActiveSheet

                ' Reactivating the sheet already recorded calls neither SetCurrentSheet nor
                ' SetLastSheet.
                If oResources.CurrentSheet <> CurrentSheetName Then
                    oResources.SetCurrentSheet(CurrentSheetName)
                    If frmWKSNav IsNot Nothing Then frmWKSNav.SetLastSheet(oResources.PreviousSheet)
                End If
            End If
            ' Clears any error from the lookup so it cannot affect later Err checks in this
            ' handler.
            Err.Clear()

            SheetNavigatorSheetActivate(sh)
            xlUpdateRowViewForm()
        End If
    End Sub
    ''' <summary>
    ''' Double-clicks on a header cell sort, on the original-row column follow the parent link, and
    ''' on the tag column toggle a tag; each of these handled cases sets Cancel to stop Excel's
    ''' in-cell edit.
    ''' </summary>
    Private Sub adxExcelEvents_SheetBeforeDoubleClick(ByVal Sheet As Object, ByVal Range As Microsoft.Office.Interop.Excel.Range, ByRef Cancel As Boolean) Handles adxExcelEvents.SheetBeforeDoubleClick
        On Error Resume Next
        DebugPrint("adxExcelEvents_SheetBeforeDoubleClick." & ThisInstance & ": " & Sheet.name & ":" & Range.Address)
        ' Embedded sheets and pivot tables keep Excel's own double-click behaviour.
        If xlIsEmbedded(Sheet) Then Exit Sub
        If xlIsPivotTable(Sheet, Range) Then Exit Sub
        ' Dividing points by 0.75 gives pixels at 96 DPI, so a window Left of 300 points becomes
        ' 400 pixels.
        Dim leftEdge As Integer = Int(ExcelApp.Left / 0.75)
        Dim topEdge As Integer = Int(ExcelApp.Top / 0.75)
        Dim winWidth As Integer = (ExcelApp.Width - ExcelApp.UsableWidth) / 0.75
        Dim xPos As Integer = System.Windows.Forms.Cursor.Position.X
        Dim yPos As Integer = System.Windows.Forms.Cursor.Position.Y

        Dim x As Integer = ((winWidth + leftEdge) + (ExcelApp.ActiveCell.Left / 0.75))
        Dim y As Integer = (topEdge + (ExcelApp.ActiveCell.Top / 0.75))
        Dim w As Integer = ExcelApp.ActiveCell.Width / 0.75
        ' PointsToScreenPixelsX and Y convert the range's point position into screen pixels for
        ' the active window.
        Dim ScreenLeft As String = ExcelApp.ActiveWindow.PointsToScreenPixelsX(Range.Left)
        Dim ScreenTop As String = ExcelApp.ActiveWindow.PointsToScreenPixelsY(Range.Top)
        Dim ScreenWidth As String = Range.Width
        Dim desc As String
        ' A single cell in row 1, or in a cell that xlIsADAuditTrailComment accepts, is treated as
        ' a column header.
        If Range.Rows.Count = 1 And Range.Columns.Count = 1 And (Range.Row = 1 Or xlIsADAuditTrailComment(Sheet, Range)) Then   ' this is the first row of the worksheet (ie. could be header row)
            If Range.Value <> "" Then
                ' Any non-empty header value ends the handler here, whether or not the user
                ' confirms the sort; Cancel is set only when the sort runs.
                If xlSortClickConfirm(Range.Column, Range.Value) Then
                    xlSortClick(Sheet, Range)
                    Cancel = True
                End If
                Exit Sub
            End If
        End If
        If Range.Rows.Count = 1 And Range.Columns.Count = 1 And Range.Row > 1 Then
            'Get comment for original row number TOOLS menu item
            'Get comment for column header TOOLS menu item
            'Get link for original spreadsheet
            If Sheet.Range(xlMakeCellRange(1, Range.Column)).Value = aaMsg(2289, "OriginalRow", False) Then   'this column is the original row number column for sheet link back to orignial spreadsheet
                desc = xlComment(Sheet, xlMakeCellRange(1, Range.Column))
                ' InStr returns the match position, and any nonzero position counts as True; the
                ' text must contain THISAPP followed by a space.
                If InStr(1, desc, THISAPP & " ", vbTextCompare) Then   ' a row in the detail window was double clicked - Summary spreadsheet matched by original row number is to be updated with detail spreadsheet Notes/Comments
                    xlAddinDoubleClick(Sheet, Range.Row, Range.Column, desc)
                    Cancel = True
                    Exit Sub
                End If
                desc = xlComment(Sheet, "A1")
                If InStr(1, desc, THISAPP & " ", vbTextCompare) Then   ' A1 comment has been set indicating which original row in spreadsheet was double clicked to create this detail worksheet
                    xlAddinDoubleClick(Sheet, Range.Row, Range.Column, desc)
                    Cancel = True
                    Exit Sub
                End If
            End If
        End If


        If Range.Rows.Count = 1 And Range.Columns.Count = 1 And Range.Row > 1 Then
            ' The DoubleClickTags setting defaults to True, so tag toggling is on unless switched
            ' off.
            If CBool(xlaGetSetting("Settings", "DoubleClickTags", True, False)) Then
                Dim d As String
                d = Sheet.Range(xlMakeCellRange(1, Range.Column)).Value
                If d = xlaTagColumnName() Then  'toggle Tag
                    Dim r As Excel.Range
                    r = xlFindTagColumn(ExcelApp.ActiveSheet, Range.Row)
                    If Not r Is Nothing Then
                        ' Tagged rows, whose tag cell holds the indicator, get untagged, and all
                        ' others get tagged.
                        If r.Value = xlaTagColumnIndicator() Then  ' Untag write indication in Tag column
                            xlTagCells(False, "", "")
                        Else  ' Tag write indication in Tag column
                            xlTagCells(True, "", "")
                        End If
                    End If
                    ' Cancel is set for any double-click in the tag column, even when no tag cell
                    ' was found.
                    Cancel = True
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the context menu's dynamic items on each right-click, then adds find, sheet-link,
    ''' reorder and quick-stats items that fit the clicked range.
    ''' </summary>
    Private Sub adxExcelEvents_SheetBeforeRightClick(ByVal Sheet As Object, ByVal Range As Microsoft.Office.Interop.Excel.Range, ByRef Cancel As Boolean) Handles adxExcelEvents.SheetBeforeRightClick
        'Right click on cells - dispatch routine to provide menu options for specific cells clicked on
        On Error Resume Next
        DebugPrint("adxExcelEvents_SheetBeforeRightClick." & ThisInstance & ": " & Sheet.name & ":" & Range.Address)
        If xlIsEmbedded(Sheet) Then Exit Sub
        ' Removing the previous click's items first keeps them from piling up across right-clicks.
        oResources.RemoveQuickStatsFromMenus()
        oResources.RemoveFindInFromMenus()

        Dim x As New clsWorksheetInfo
        If Range.Rows.Count = 1 And Range.Columns.Count = 1 Then 'A cell is clicked
            x.Attach(Sheet)
            oResources.AddFindInToMenus(Range)
            oResources.RemoveSheetLinksFromMenus()
            If x.bParentIsOpen Then
                oResources.AddSheetLinkToMenus(x.parentBook, x.parentSheet, -1)
                ' When the clicked column holds original row numbers, a second link is added that
                ' uses the cell's value as the row.
                If Range.Column = x.OriginalRowNumbersColumn Then
                    oResources.AddSheetLinkToMenus(x.parentBook, x.parentSheet, Range.Value)
                End If
                If frmWKSNav IsNot Nothing Then frmWKSNav.SetParentSheet(x.parentBook, x.parentSheet)
            Else
                If frmWKSNav IsNot Nothing Then frmWKSNav.SetParentSheet("", "")
            End If
            If oResources.PreviousSheet <> "" Then
                oResources.AddSheetLinkToMenus(oResources.PreviousSheet, "", -1)
            End If
            If frmWKSNav IsNot Nothing Then frmWKSNav.SetLastSheet(oResources.PreviousSheet)
        End If

        Dim Cmd As String = THISAPP & ": " & aaMsg(3192, "Reorder Worksheet Tabs", False)
        ' The reorder command is always removed and re-added only when the test below passes.
        oResources.RemoveCommandFromMenus(Cmd)
        ' For a single column of more than two rows, only the first three values are checked; i
        ' passes 3 only when all three name a sheet, so a non-sheet second value exits with i = 2.
        If Range.Rows.Count > 2 And Range.Columns.Count = 1 Then 'A vertical range of cells is right clicked on
            Dim Vals As Object = Range.Value
            Dim i As Integer
            For i = 1 To 3
                If xlIsSheet(Vals(i, 1), "") = False Then Exit For
            Next
            If i > 3 Then  'Worksheet Tabs are not selected - only value cells in spreadsheet
                oResources.AddCommandToMenus(Cmd, "ReorderWorksheetTabs")
            End If
        End If

        'Quick Statistics
        If Range.Rows.Count > 1 And Range.Rows.Count <= gMaxRowsForQuickStats And Range.Columns.Count = 1 And Range.Areas.Count = 1 Then
            ' Quick statistics are offered only for one column of 2 to gMaxRowsForQuickStats rows
            ' in a single area.
            oResources.QuickStats(Range)
        End If

    End Sub
    Private Sub adxExcelEvents_SheetFollowHyperlink(ByVal sh As Object, ByVal Hyperlink As Microsoft.Office.Interop.Excel.Hyperlink) Handles adxExcelEvents.SheetFollowHyperlink
        On Error Resume Next
        DebugPrint("adxExcelEvents_SheetFollowHyperlink." & ThisInstance & ": " & sh.name & ":" & Hyperlink.SubAddress)
        If xlAddinStatus <> 2 Then
            ' The drill-down runs only when the ScreenTip starts, at position 1 and in any case,
            ' with the drill-down prefix; the navigators and menus are refreshed either way.
            If InStr(1, Hyperlink.ScreenTip, "WelleRia Drill Down:", vbTextCompare) = 1 Then  'Drill down link
                xlDrillDown(Hyperlink.ScreenTip)
            End If
            UpdateWorkbookNavigators("")
            oResources.UpdateSheetMenus()
            oResources.SetCurrentSheet("")
        End If
    End Sub
    Private Sub adxExcelEvents_SheetSelectionChange(ByVal sh As Object, ByVal Range As Microsoft.Office.Interop.Excel.Range) Handles adxExcelEvents.SheetSelectionChange
        'Update the user interface - selection navigator, column properties form and row view form
        On Error Resume Next
        DebugPrint("adxExcelEvents_SheetSelectionChange." & ThisInstance & ": " & sh.name & ":" & Range.Address)
        ' Keeps the selection navigator, column properties, row view and fill cells forms in step
        ' with the new selection.
        If xlAddinStatus <> 2 Then
            xlUpdateSelectionNavigatorRange(Range)
            xlUpdateColumnPropertiesForm()
            xlUpdateRowViewForm()
            xlUpdateFillCellsForm(Range)
        End If
    End Sub
    ''' <summary>
    ''' Same steps as SheetActivate, applied to the active sheet of the workbook being activated.
    ''' </summary>
    Private Sub adxExcelEvents_WorkbookActivate(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook) Handles adxExcelEvents.WorkbookActivate
        'Update the user interface - sheet menus
        On Error Resume Next
        DebugPrint("adxExcelEvents_WorkbookActivate." & ThisInstance & ": " & Wb.FullName)

        Dim sh As Object = Wb.ActiveSheet
        Dim Shname As String = sh.name & " "
        Dim x As New clsWorksheetInfo  'Checking to see if user is navigating away from an Embedded Workbooks sheet
        If xlAddinStatus <> 2 Then
            UpdateWorkbookNavigators("")
            x.Attach(sh)
            If x.bParentIsOpen Then
                If frmWKSNav IsNot Nothing Then frmWKSNav.SetParentSheet(x.parentBook, x.parentSheet)
            Else
                If frmWKSNav IsNot Nothing Then frmWKSNav.SetParentSheet("", "")
            End If

            Dim CurrentSheetName As String
            CurrentSheetName = xlActiveSheet()
            If Err.Number = 0 And CurrentSheetName <> "" Then
                Dim CurrentSheet As Excel.Worksheet
                CurrentSheet = ExcelApp.ActiveSheet

                If oResources.CurrentSheet <> CurrentSheetName Then
                    oResources.SetCurrentSheet(CurrentSheetName)
                    If frmWKSNav IsNot Nothing Then frmWKSNav.SetLastSheet(oResources.PreviousSheet)
                End If
            End If
            Err.Clear()

            SheetNavigatorSheetActivate(sh)
            xlUpdateRowViewForm()
        End If
    End Sub
    Private Sub adxExcelEvents_WorkbookBeforeClose(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook, ByRef Cancel As Boolean) Handles adxExcelEvents.WorkbookBeforeClose
        'Update the user interface - sheet menus
        On Error Resume Next
        DebugPrint("adxExcelEvents_WorkbookBeforeClose." & ThisInstance & ": " & Wb.FullName)
        If xlAddinStatus <> 2 Then
            ' Passes the closing workbook's name to the navigator update and records its full path
            ' in the workbook history.
            UpdateWorkbookNavigators(Wb.Name)
            oResources.UpdateWorkbookHistory(PathAppend(Wb.Path, Wb.Name, "", ""))
            oResources.UpdateSheetMenus()
            SheetNavigatorUpdate(Wb.Path)
        End If
    End Sub
    ''' <summary>
    ''' Only logs the save; Cancel is left unchanged, so the save always proceeds.
    ''' </summary>
    Private Sub adxExcelEvents_WorkbookBeforeSave(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook, ByVal SaveAsUI As Boolean, ByRef Cancel As Boolean) Handles adxExcelEvents.WorkbookBeforeSave
        On Error Resume Next
        DebugPrint("adxExcelEvents_WorkbookBeforeSave." & ThisInstance & ": " & Wb.FullName)
    End Sub
    Private Sub adxExcelEvents_WorkbookNewSheet(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook, ByVal sh As Object) Handles adxExcelEvents.WorkbookNewSheet
        'Update the user interface - sheet menus
        On Error Resume Next
        DebugPrint("adxExcelEvents_WorkbookNewSheet." & ThisInstance & ": " & Wb.Name & ":" & sh.name)
        ' New sheets refresh the navigators and sheet menus and reset the current sheet.
        If xlAddinStatus <> 2 Then
            UpdateWorkbookNavigators("")
            oResources.UpdateSheetMenus()
            oResources.SetCurrentSheet("")
        End If
    End Sub
    Private Sub adxExcelEvents_WorkbookOpen(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook) Handles adxExcelEvents.WorkbookOpen
        'Update the user interface - sheet menus
        On Error Resume Next
        DebugPrint("adxExcelEvents_WorkbookOpen." & ThisInstance & ": " & Wb.FullName)
        ' Records the opened workbook in history, then sets the parent-sheet links from its active
        ' sheet.
        If xlAddinStatus <> 2 Then
            UpdateWorkbookNavigators("")
            oResources.UpdateWorkbookHistory(PathAppend(Wb.Path, Wb.Name, "", ""))
            oResources.UpdateSheetMenus()
            'Check to see if we're opening a detail sheet showing hyperlink to parent sheet in parent workbook
            Dim x As New clsWorksheetInfo  'Checking to see if user is navigating away from an Embedded Workbooks sheet
            x.Attach(Wb.ActiveSheet)
            If x.bParentIsOpen Then
                If frmWKSNav IsNot Nothing Then frmWKSNav.SetParentSheet(x.parentBook, x.parentSheet)
            Else
                If frmWKSNav IsNot Nothing Then frmWKSNav.SetParentSheet("", "")
            End If
            SheetNavigatorSheetActivate(Wb.ActiveSheet)
            oResources.SetCurrentSheet("")
        End If
    End Sub
#Region "aaExtension Function and Subs"
    '-------------------------------------------------------------------------------------
    '  DEFINE USER-DEFINED EXCEL DISPATCH FUNCTIONS
    '-------------------------------------------------------------------------------------
    Public Function jmwTest() As Double
        ' Returns the fixed value 1086.5 and logs the call.
        Dim aaNbr As Double = 1086.5
        DebugPrint("jmwTest")
        Return aaNbr
    End Function
    ''' <summary>
    ''' A Range argument is read through its Value; any exception returns 0.
    ''' </summary>
    Public Function adSumDigits(ByVal Word As Object) As Object
        Dim s As Object = 0
        Try
            Dim s1 As String
            If TypeName(Word) = "Range" Then
                s1 = Word.Value
                s = SumDigits(s1)
            Else
                s1 = Word
                s = SumDigits(s1)
            End If
        Catch ex As Exception
        End Try
        Return s
    End Function
    ''' <summary>
    ''' Range arguments are unwrapped to their Value; an error leaves the result as Nothing.
    ''' </summary>
    Public Function adSoundEx(ByVal Word As Object) As Object
        On Error Resume Next
        If TypeName(Word) = "Range" Then
            adSoundEx = jmwSoundEx(Word.Value, 4, 1)
        Else
            adSoundEx = jmwSoundEx(Word, 4, 1)
        End If
    End Function
    Public Function adWorkbookPath() As Object
        On Error Resume Next
        ' Reads the active workbook at call time, not the workbook holding the formula, and the
        ' same holds for the functions below.
        Return ExcelApp.ActiveWorkbook.Path
    End Function
    Public Function adWorkbookName() As Object
        On Error Resume Next
        Return FileNameOf(ExcelApp.ActiveWorkbook.FullName)
    End Function
    Public Function adWorkbookPathAndName() As Object
        On Error Resume Next
        Return ExcelApp.ActiveWorkbook.FullName
    End Function
    Public Function adWorksheetName() As Object
        On Error Resume Next
        Return ExcelApp.ActiveSheet.name
    End Function
    Public Function adWorksheetUsedRows() As Object
        On Error Resume Next
        Return ExcelApp.ActiveSheet.UsedRange.Rows.Count
    End Function
    Public Function adWorksheetUsedColumns() As Object
        On Error Resume Next
        Return ExcelApp.ActiveSheet.UsedRange.Columns.Count
    End Function
    ''' <summary>
    ''' Subtracts d2 from d1 and returns whole days from TimeSpan.Days, which truncates toward zero:
    ''' a date nine days after the other gives 9, and the reverse gives -9.
    ''' </summary>
    Public Function adDaysDif(ByVal d1 As Object, ByVal d2 As Object) As Object
        On Error Resume Next
        Dim D1True As Date : Dim D2True As Date : Dim DaysDif As TimeSpan
        If TypeName(d1) = "Range" Then
            D1True = d1.value
        Else
            D1True = d1
        End If
        If TypeName(d2) = "Range" Then
            D2True = d2.value
        Else
            D2True = d2
        End If
        DaysDif = D1True - D2True
        Return DaysDif.Days
    End Function
    Public Function adQuarter(ByVal d As Object) As Object
        On Error Resume Next
        Dim D1True As Date
        If TypeName(d) = "Range" Then
            D1True = d.value
        Else
            D1True = d
        End If
        ' Month 5 gives Int(4 / 3) + 1 = 2, and month 12 gives Int(11 / 3) + 1 = 4.
        Return Int((Month(D1True) - 1) / 3) + 1
    End Function
    Public Function adFiscalQuarter(ByVal d As Object, ByVal mon As Object) As Object
        On Error Resume Next
        Dim D1True As Date
        If TypeName(d) = "Range" Then
            D1True = d.value
        Else
            D1True = d
        End If
        Dim m As Integer
        If TypeName(mon) = "Range" Then
            m = mon.value
        Else
            m = mon
        End If
        ' With the year starting in April (m = 4), May gives 22 + 5 - 4 = 23, rounded up to 24,
        ' which is 8 after dividing by 3, 0 after Mod 4 and 1 in the end; March gives 21, then 7,
        ' then 3, so quarter 4. The 22 keeps the value positive for m up to 12.
        Return myMod(myCeiling(22 + Month(D1True) - m, 3) / 3, 4) + 1
    End Function
    Public Function adFiscalYear(ByVal d As Object, ByVal mon As Object) As Object
        On Error Resume Next
        Dim D1True As Date
        If TypeName(d) = "Range" Then
            D1True = d.value
        Else
            D1True = d
        End If
        Dim D1month As Integer = Month(D1True)
        Dim D1year As Integer = Year(D1True)
        adFiscalYear = D1year
        Dim m As Integer
        If TypeName(mon) = "Range" Then
            m = mon.value
        Else
            m = mon
        End If
        ' The fiscal year is named after the calendar year in which it starts: with m = 7, a March
        ' date in year Y gives Y - 1, and m of 1 or less always gives Y.
        If m > 1 Then
            If D1month < m Then    'First Month of Fiscal year has not yet come in this year
                adFiscalYear = D1year - 1
            End If
        End If
    End Function
    Private Function myMod(ByVal v1 As Object, ByVal v2 As Object) As Object
        ' VB Mod keeps the sign of v1; the fiscal-quarter caller always passes a positive v1.
        Return v1 Mod v2
    End Function
    Private Function myCeiling(ByVal x As Object, Optional ByVal Factor As Object = 1) As Object
        ' VB turns True into -1 in arithmetic, so subtracting a true "has remainder" test adds 1:
        ' for 23 and 3, Int(7.67) = 7 becomes 8, giving 24, while 24 stays 24.
        Return (Int(x / Factor) - (x / Factor - Int(x / Factor) > 0)) * Factor
    End Function
    Public Function adBackgroundColor(ByVal Cell As Excel.Range) As Object
        On Error Resume Next
        ' Only the top-left cell of the range is read.
        Return Cell(1, 1).Interior.colorIndex
    End Function
    Public Function adFontColor(ByVal Cell As Excel.Range) As Object
        On Error Resume Next
        Return Cell(1, 1).Font.colorIndex
    End Function
    Public Function adLike(ByVal inTxt As Object, ByVal pattern As String) As Object
        adLike = False
        On Error Resume Next
        Dim TrueTxt As String
        If TypeName(inTxt) = "Range" Then
            TrueTxt = inTxt.value
        Else
            TrueTxt = inTxt
        End If
        ' Uses the VB Like operator; an error before this line leaves the False set at the start.
        adLike = TrueTxt Like pattern
    End Function
    Public Function adRegExMatch(ByVal inTxt As Object, ByVal pattern As String) As Object
        On Error Resume Next
        Dim TrueTxt As String
        Dim mc As MatchCollection
        Dim m As System.Text.RegularExpressions.Match
        If TypeName(inTxt) = "Range" Then
            TrueTxt = inTxt.value
        Else
            TrueTxt = inTxt
        End If
        adRegExMatch = ""
        ' Case-insensitive; the result is the first capture group of the first match, and no match
        ' returns an empty string.
        mc = Regex.Matches(TrueTxt, pattern, RegexOptions.IgnoreCase)
        If mc IsNot Nothing Then
            If mc.Count > 0 Then
                m = mc(0)
                adRegExMatch = m.Result("$1")
            End If
        End If
    End Function
    Public Function adRegExReplace(ByVal inTxt As Object, ByVal pattern As String, ByVal replacement As String) As Object
        On Error Resume Next
        Dim TrueTxt As String
        If TypeName(inTxt) = "Range" Then
            TrueTxt = inTxt.value
        Else
            TrueTxt = inTxt
        End If
        ' Case-sensitive and replaces every match; the replacement may use .NET substitutions such
        ' as $1.
        Return Regex.Replace(TrueTxt, pattern, replacement)
    End Function
    ''' <summary>
    ''' adFuzzyMatch - Compares the similarity between two words
    ''' </summary>
    ''' <param name="inTxt1">1st Word/Cell</param>
    ''' <param name="inTxt2">2nd Word/Cell</param>
    Public Function adFuzzyMatch(ByVal inTxt1 As Object, ByVal inTxt2 As Object) As Object
        On Error Resume Next
        Dim TrueTxt1 As String
        Dim TrueTxt2 As String

        ' Each argument is unwrapped from a Range to its Value before both texts go to matchLD.
        If TypeName(inTxt1) = "Range" Then
            TrueTxt1 = inTxt1.value
        Else
            TrueTxt1 = inTxt1
        End If
        If TypeName(inTxt2) = "Range" Then
            TrueTxt2 = inTxt2.value
        Else
            TrueTxt2 = inTxt2
        End If
        Return matchLD(TrueTxt1, TrueTxt2)
    End Function
#End Region
    Public Function GetAddinInstance() As VBAInstance
        ' Hands out the global adInstance object.
        GetAddinInstance = adInstance
    End Function
End Class
