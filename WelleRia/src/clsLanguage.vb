Option Strict Off
Option Explicit On

''' <summary>
''' Holds the current language's strings in three Collections, each filled on first use and emptied
''' by SetLanguage, plus the list of selectable languages.
''' </summary>
Friend Class clsLanguage
	
	'// Collections of translated strings
	Public Messages As New Collection '//e.g. msg2000_somename="This is a message."
    ''' <summary>
    ''' Keyed "form:control"; see LoadDialogMessages5 for how the file line becomes this key.
    ''' </summary>
    Public DialogMessages As New Collection '//Key: frmname:ctlname=
	''' <summary>
	''' Keyed by a control's current text; the value is the replacement text.
	''' </summary>
	Public CommonDialogMessages As New Collection
	
	'//List of languages available in the DB
	Public Languages As New Collection
	
    Public Sub LoadLanguage()
        '//Loads language preferences and setups the environment to localize to the specified language.

        On Error Resume Next


        Dim bXLang As Boolean
        '//By default, messages are returned here in English.
        '//There is probably a more efficient way to do this, but it's okay for now.

        bXLang = False

        Dim sLanguageCode As String
        Dim sLPrefix As String

        sLanguageCode = xlaGetSettingEX("Settings", "Language", "EN", False)
        '//assume English if not in registry
        If sLanguageCode = "EN" Then
            ' English adds no suffix to file names. Other codes are appended as read here, and
            ' SetLanguage later stores them lowercased.
            sLPrefix = ""
        Else
            sLPrefix = sLanguageCode
        End If

        LanguageCode = sLanguageCode
        LanguagePrefix = sLPrefix

        Dim sPath As String

        sPath = FindLanguageFile("Dialogs")

        '//If these language files don't exist for the selected language, switch back to English
        If Not isFile(sPath) Then
            ' Only a missing Dialogs file switches back to English. A missing Messages file below
            ' just clears bLanguageFilesExist, and then MessageText and LocalizeForm5 return
            ' without translating.
            sLanguageCode = "EN"
            LanguageCode = sLanguageCode

            sLPrefix = ""
            LanguagePrefix = sLPrefix

        End If

        sPath = FindLanguageFile("Messages")
        If Not isFile(sPath) Then
            bLanguageFilesExist = False
        End If

        '//Set the name of the getting started doc
        GettingStartedDocument = FindLanguageGSG(ProductCode, sLanguageCode, sLPrefix, ".pdf")
        ' Each FindLanguageGSG call tries the language file and then the English file of that type
        ' before the next type is tried. An English PDF therefore wins over a translated CHM. With
        ' prefix "FR" the order is GettingStartedFR.pdf, GettingStarted.pdf, GettingStartedFR.chm,
        ' and so on.
        If GettingStartedDocument = "" Then
            GettingStartedDocument = FindLanguageGSG(ProductCode, sLanguageCode, sLPrefix, ".chm")

            If GettingStartedDocument = "" Then
                GettingStartedDocument = FindLanguageGSG(ProductCode, sLanguageCode, sLPrefix, ".doc")
            End If
        End If


        '//Look for a generic CHM file if one doesn't exist for the current language.

        HELPFILE = FindLanguageCHM(ProductCode, sLanguageCode, sLPrefix)

        '//Load Available Languages
        LoadAvailableLanguages5()

        ' SetLanguage empties the message collections, so they reload on their next use.
        SetLanguage(sLanguageCode)

        '//Save current settings
        xlaSaveSetting("Settings", "Language", sLanguageCode)


    End Sub

    ' DEPRECATED
    Private Function FindLanguageMDB(ByVal Product As String, ByVal lc As String, ByVal lcPrefix As String) As String

        Dim sPath As String
        sPath = PathAppend(ProductPath, "adata-language.mdb", "", "")
        If isFile(sPath) Then
            FindLanguageMDB = sPath
        Else
            FindLanguageMDB = ""
        End If

    End Function

    Private Sub SetLanguagePath(ByVal Product As String, ByVal lc As String, ByVal lcPrefix As String)

        '//A Language data file may be located in this path or the main program path
        Dim sPath As String
        sPath = PathAppend(ProductPath, "languages.dat", "", "")
        ' AppLanguagePath stays ProductPath unless languages.dat exists only in the
        ' ProductPath\Product subfolder.
        AppLanguagePath = ProductPath

        If isFile(sPath) Then Exit Sub

        sPath = PathAppend(ProductPath, Product & "\languages.dat", "", "")
        If isFile(sPath) Then
            AppLanguagePath = PathAppend(ProductPath, Product, "", "")
            Exit Sub
        End If

    End Sub

    ' DEPRECATED
    Private Function FindLanguageDAT(ByVal Product As String, ByVal lc As String, ByVal lcPrefix As String) As String

        Dim sPath As String
        sPath = PathAppend(ProductPath, "adata.dat", "", "")
        If isFile(sPath) Then
            FindLanguageDAT = sPath
        Else
            FindLanguageDAT = ""
        End If

    End Function

    Public Function FindLanguageCHM(ByVal Product As String, ByVal lc As String, ByVal lcPrefix As String) As String

        ' Look for a language version of the CHM
        Dim sPath As String
        ' The language file is THISAPPABBREV plus the prefix plus ".chm", e.g. with "fr". The
        ' unsuffixed file comes next, then "".
        sPath = PathAppend(ProductPath, THISAPPABBREV & lcPrefix & ".chm", "", "")
        If isFile(sPath) Then
            FindLanguageCHM = sPath
        Else

            ' Look for the regular English version
            sPath = PathAppend(ProductPath, THISAPPABBREV & ".chm", "", "")
            If isFile(sPath) Then
                FindLanguageCHM = sPath
            Else
                FindLanguageCHM = ""
            End If

        End If


    End Function

    Private Function FindLanguageGSG(ByVal Product As String, ByVal lc As String, ByVal lcPrefix As String, Optional ByVal fileType As String = ".doc") As String

        ' Look for a language version of the document
        Dim sPath As String
        sPath = PathAppend(ProductPath, "GettingStarted" & lcPrefix & fileType, "", "")
        If isFile(sPath) Then
            FindLanguageGSG = sPath
        Else

            ' Look for the regular English version
            sPath = PathAppend(ProductPath, "GettingStarted" & fileType, "", "")
            If isFile(sPath) Then
                FindLanguageGSG = sPath
            Else
                FindLanguageGSG = ""
            End If

        End If


    End Function

    Private Sub LoadAvailableLanguages5()
        '//A list of available languages is defined in a human-readable text document in the
        '//program folder. By default this file is "<appname>.Languages.txt"

        Dim sPath As String


        Try
            sPath = PathAppend(ProductPath, THISAPP & ".Languages.txt", "", "")

            ' Without the list file English is the only choice. When the file exists, English
            ' appears only if the file lists it.
            If Not isFile(sPath) Then
                Languages.Add("EN=English")
                Exit Sub
            End If

            Dim sFile As String
            Dim sItems() As String
            Dim nCount As Integer

            sFile = LoadTextFile(sPath, "", False)

            sItems = modStringUtils.TextToArray(sFile)
            nCount = sItems.GetUpperBound(0) + 1
            If nCount < 1 Then
                MsgBoxDebugPrint("Can't open language file: " & sPath, MsgBoxStyle.Exclamation, Nothing)
                Exit Sub
            End If

            '//Populate menus
            Dim n As Integer
            For n = 1 To nCount
                ' Blank lines are skipped, and each entry is added as written, in the form
                ' "EN=English".
                If sItems(n - 1) <> "" Then
                    Languages.Add(sItems(n - 1))
                End If
            Next

            Exit Sub

        Catch ex As Exception

            MsgBoxDebugPrint("Error opening available languages file: " & ex.Message, MsgBoxStyle.Exclamation, Nothing)
        End Try

    End Sub

    ' DEPRECATED
    Private Sub LoadAvailableLanguages()

        '//Fetch from the database which languages are currently installed.

        Try

            Dim rs As DataTable
            rs = oDB.GetTable("Select * From [Languages]")
            If rs Is Nothing Then
                Exit Sub
            End If

            '//Default language
            Languages.Add("EN=English")

            Dim sCode As String
            Dim sDesc As String

            For Each row As DataRow In rs.Rows

                sCode = row("Language")
                sDesc = row("Description")
                Languages.Add(sCode & "=" & sDesc)

            Next

        Catch ex As Exception

        End Try
    End Sub

    Public Sub SetLanguage(ByVal lc As String)
        '//Switches active language for all localized messages.
        '//Defaults to English.

        LanguageCode = lc

        If lc = "EN" Then
            LanguagePrefix = ""
        Else
            ' Only the exact code "EN" counts as English; "en" gets the prefix "en".
            LanguagePrefix = lc.ToLower
        End If

        SetLanguagePath(ProductCode, LanguageCode, LanguagePrefix)

        Messages.Clear()

        DialogMessages.Clear()

        CommonDialogMessages.Clear()

    End Sub

    Public Function MessageText(ByVal Key As String) As String
        '//Given a message key, returns the text in the current language.

        MessageText = ""

        ' Messages load only while the collection is empty, so a file with no valid lines is read
        ' again on every call.
        If bLanguageFilesExist = False Then Exit Function

        '//Load All Messages in the details string: msg2000="This is some text."
        If Messages.Count = 0 Then LoadMessages5()

        '//If language isn't English, lookup the Long Descriptions and substitute
        Try
            ' Key is declared String, so a numeric MessageID passed from LocalizeForm is looked up
            ' as the key "2000", not as the 2000th item by position. A missing key throws here and
            ' leaves the result "".
            MessageText = Messages.Item(Key)
        Catch ex As Exception

        End Try

    End Function

    Private Sub LoadMessages5()
        '//Dependencies: isFile(), modFileSystemUtils.LoadTextFile()
        '//DEPRECATED
        '//Load all language independant resource into a more useful data structure with multiple fetch keys.
        '//Example text file format:
        '//Description: Contains resources other than English for the 'shell' part of the web
        '//Syntax: msg[message #]:idstring=object=text
        '//BlackList: SaveAs CommandButton1
        '//[Blank line]
        Dim bDebug As Boolean
        bDebug = False


        Dim i As Integer

        Dim sPath As String

        Messages.Clear()

        sPath = FindLanguageFile("Messages")

        ' Clearing the flag makes later MessageText calls return "" without trying the file again.
        If Not isFile(sPath) Then
            bLanguageFilesExist = False
            Exit Sub
        End If

        Dim sFile As String
        Dim sItems() As String
        Dim nCount As Integer

        sFile = LoadTextFile(sPath, "", False)

        sItems = modStringUtils.TextToArray(sFile)
        nCount = sItems.GetUpperBound(0) + 1
        Dim maxMsgId As Integer = -1

        If nCount < 1 Then
            MsgBoxDebugPrint("Can't open language file: " & sPath, MsgBoxStyle.Exclamation, Nothing)
            Exit Sub
        End If

        DebugPrint("Loading Messages from: " & sPath)

        Dim n As Integer
        Dim k As Integer

        Dim sKeyPrefix As String
        Dim sMsgID As Integer
        Dim sMsg As String


        For n = 1 To nCount
            Try


                ' Lines starting with ";" are comments. A line without ":" or without a later "="
                ' is skipped.
                If Not sItems(n - 1).StartsWith(";") Then
                    k = InStr(1, sItems(n - 1), ":")
                    If k > 0 Then
                        '//Get the message key: SomeMessageName
                        sKeyPrefix = Mid(sItems(n - 1), 1, k - 1)

                        i = InStr(k, sItems(n - 1), "=")
                        If i > 0 Then
                            ' The substring runs up to and including the "=", and Val stops
                            ' reading there. For "msg2000:2000=Hello_world", k is 8 and i is 13,
                            ' so Mid gives "2000=" and the ID is 2000. An ID beyond Integer range
                            ' throws on this assignment, and the outer Try skips that line.
                            sMsgID = Val(Mid(sItems(n - 1), k + 1, i - k))

                            sMsg = Mid(sItems(n - 1), i + 1)
                            ' An ID of zero or below is dropped, as is a non-numeric ID (Val gives
                            ' 0) or an empty text.
                            If sMsgID > 0 And sMsg <> "" Then
                                If sMsgID > maxMsgId Then maxMsgId = sMsgID

                                ' Keys are the ID as text. When an ID repeats, Add throws and the
                                ' catch only reports it, so the first text for each ID is the one
                                ' kept. Underscores become spaces, so message text cannot contain
                                ' a literal underscore.
                                Try
                                    '//Add the message text to the collection, updating old entries as encountered
                                    Messages.Add(Replace(sMsg, "_", " "), CStr(sMsgID))
                                Catch ex As Exception
                                    Dim dupeMsg As String = Messages.Item(CStr(sMsgID))
                                    Dim newMsg As String = Replace(sMsg, "_", " ")

                                    If bDebug = True And bVBIDE = True Then
                                        If dupeMsg <> newMsg Then
                                            DebugPrintVBIDE("Duplicate message: *** " & sKeyPrefix & ":" & sMsgID & ":" & sMsg & " -> " & dupeMsg)
                                        Else
                                            DebugPrintVBIDE("Duplicate message: " & sKeyPrefix & ":" & sMsgID & ":" & sMsg & " -> " & dupeMsg)
                                        End If
                                    End If

                                End Try
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

        Next n

        DebugPrintVBIDE("Max MsgId: " & maxMsgId)
    End Sub


    ' DEPRECATED
    Private Sub LoadMessages()
        '//Load all language independant resource into a more useful data structure with multiple fetch keys.

        If LanguageCode = "EN" Then
            '//Messages are already descriptive in english
            Exit Sub
        End If

        Dim rs As DataTable
        Dim sMsg As String
        Dim lMsgId As Integer

        Messages.Clear()

        rs = oDB.GetTable("Select * From [Messages]")
        If rs Is Nothing Then Exit Sub

        For Each row As DataRow In rs.Rows

            '//To fail gracefully, assume that if the PT verion of the message doesn't exist, the message is in English. That is, Messages table is optimized for English.
            On Error Resume Next

            '//Now retrieve the language-specific message, Nothing may indicate a missing column, "" may indicate a missing translation
            sMsg = row(LanguagePrefix & "Message")

            If sMsg Is Nothing Then
                sMsg = row("Message")
            ElseIf sMsg = "" Then
                sMsg = row("Message")
            Else
                lMsgId = row("ID")
                '//Copy message...convert the ellipsis character to "..."
                sMsg = Replace(sMsg, Chr(133), "...")

                Messages.Add(Replace(sMsg, "_", " "), CStr(lMsgId))
            End If
            On Error GoTo 0

        Next

    End Sub


    Public Sub LocalizeForm(ByVal frm As Object)
        '//Given a form and a multilingual strings database, translates all the labels in
        '//the working language.
        '//Dynamic SQL Example: "Select * From Dialogs Where FormName = 'frmMessage' And ControlName = 'Command1' And ControlIndex = 0"

        On Error Resume Next

        DebugPrint("LoacalizeForm: " & frm.name)

        Dim sCaption As String
        Dim vRowId As Object

        Dim sSQL As String
        Dim rs As DataTable

        ' Single quotes in the form name are doubled so the name stays a single SQL literal.
        sSQL = "Select * From Dialogs Where FormName = '" & Replace(CStr(frm.name), "'", "''") & "'"
        rs = oDB.GetTable(sSQL)
        If rs Is Nothing Then
            DebugPrint("LoacalizeForm: SQL Failed: " & sSQL)
            Exit Sub
        End If

        If rs.Rows.Count <= 0 Then
            DebugPrint("LoacalizeForm: No rows returned: " & sSQL)
            Exit Sub
        End If

        ' A ControlIndex of 0 or more addresses one element of a control array. A negative index
        ' addresses a single control.
        For Each row As DataRow In rs.Rows
            '//Get the dynamic reference
            If row("ControlIndex") >= 0 Then
                '//Get the control with index
                vRowId = frm.Controls(row("ControlName")).Item(row("ControlIndex"))
            Else
                '//No index
                vRowId = frm.Controls(row("ControlName"))
            End If

            '//Get the translated control caption
            If row("MessageID") > 0 Then
                ' Rows with a positive MessageID take their text from the Messages file. Other
                ' rows read the column LanguagePrefix & "Caption", which is "Caption" for English
                ' or "frCaption" for "fr".
                sCaption = MessageText(row("MessageID"))
            Else
                ' //If no message ID, then look for the language text column
                sCaption = row(LanguagePrefix & "Caption")
            End If

            ' An empty caption leaves the control as it is. The row named "aaCaption" sets the
            ' form title instead of a control's text.
            If sCaption <> "" Then
                '//Update the control
                If row("ControlName") = "aaCaption" Then
                    '//Form Titles only
                    frm.text = oResources.Variables("main").SubstituteVariables(sCaption)
                Else
                    '//Other controls
                    vRowId.text = oResources.Variables("main").SubstituteVariables(sCaption)
                End If
            End If

        Next

        DebugPrint("LoacalizeForm: Exit")

    End Sub

    ' DEPRECATED
    Private Function TranslateCommonDialogMessage5(ByVal ctlText As String) As String

        TranslateCommonDialogMessage5 = ""
        Try
            TranslateCommonDialogMessage5 = CommonDialogMessages(ctlText)
        Catch ex As Exception

        End Try

        Exit Function

    End Function

    Private Sub LocalizeFormCaption5(ByVal frm As System.Windows.Forms.Form)
        ' DEPRECATED

        Dim sText As String
        sText = frm.Text

        Dim sKey As String
        ' The form title is keyed by the form name twice, as "frmMain:frmMain".
        sKey = frm.Name & ":" & frm.Name

        Dim sMsg As String
        sMsg = ""

        Try
            sMsg = DialogMessages(sKey)
            If sMsg <> "" Then
                frm.Text = sMsg
            End If
        Catch ex As Exception

        End Try

        Exit Sub
    End Sub

    Private Sub LocalizeFormControls5(ByVal frmName As String, ByVal ctls As Windows.Forms.Control.ControlCollection)
        ' DEPRECATED

        For Each ctl As System.Windows.Forms.Control In ctls

            '//Recurse sub-controls
            If ctl.Controls.Count > 0 Then LocalizeFormControls5(frmName, ctl.Controls)

            Dim sName As String
            sName = ctl.Name

            Dim sText As String
            sText = ctl.Text

            Dim sKey As String
            ' Nested controls still use the form name, not their container's name, so keys stay
            ' "form:control" at any depth.
            sKey = frmName & ":" & sName

            Dim sMsg As String
            sMsg = ""

            Try
                ' A match on the control's current text in the common dialogs file takes
                ' precedence over the per-form key.
                sMsg = TranslateCommonDialogMessage5(sText)
                If sMsg = "" Then
                    sMsg = DialogMessages(sKey)
                End If

                If sMsg <> "" Then
                    ctl.Text = sMsg
                End If

            Catch ex As Exception

            End Try

        Next

    End Sub

    Public Sub LocalizeForm5(ByVal frm As System.Windows.Forms.Form)
        '// OBSOLETE
        '//Given a form and a multilingual strings database, translates all the labels in
        '//the working language.

        If bLanguageFilesExist = False Then Exit Sub

        On Error Resume Next

        DebugPrint("LoacalizeForm: " & frm.Name)

        '//Load the strings database
        If DialogMessages.Count = 0 Then LoadDialogMessages5()
        If CommonDialogMessages.Count = 0 Then LoadCommonDialogMessages5()


        ' The title is set first, then every control, recursing into containers.
        LocalizeFormCaption5(frm) '//Only applies to form objects
        LocalizeFormControls5(frm.Name, frm.Controls)

        DebugPrint("LoacalizeForm: Exit")

    End Sub

    Private Sub LoadDialogMessages5()
        '//Dependencies: isFile(), modFileSystemUtils.LoadTextFile()

        '//Example text file format:
        '//Dialog messages:  <- This is a description to help the translation team. This file is
        '//                       not processed by the code
        '//DLG_FMTDEX_DESCRIPTION:Contains resources other than English for the 'shell' part of the web
        '//DLG_FMTDEX_MDXSKIPLINES:MDX Skip Lines
        '//<-Add more dialog messages here as needed.
        '//adata.100628.DLG_WPOST_GOTO:Go to

        '//We read in the key value "adata.100628.DLG_WPOST_GOTO" as a NVP:
        '//Name:  "DLG_WPOST_GOTO"
        '//Value: "adata.100628"
        '//Then we save it as follows, which allows the hosting application to access using only the NVP name:
        '//DialogMessages.Add("Go to","fmtdex.010301:DLG_WPOST_GOTO")

        DialogMessages.Clear()

        Dim sPath As String
        sPath = FindLanguageFile("Dialogs")

        If Not isFile(sPath) Then
            MsgBoxDebugPrint("Can't open language file: " & sPath, MsgBoxStyle.Exclamation, Nothing)
        End If

        DebugPrint("Loading Dialog Messages from: " & sPath)

        Dim sFile As String
        Dim sItems() As String
        Dim nCount As Integer

        '//Read the file into the array
        sFile = LoadTextFile(sPath, "", False)
        sItems = modStringUtils.TextToArray(sFile)
        nCount = sItems.GetUpperBound(0) + 1
        If nCount < 1 Then
            MsgBoxDebugPrint("Can't open language file: " & sPath, MsgBoxStyle.Exclamation, Nothing)
        End If

        '//Index
        Dim n As Integer
        Dim k As Integer
        Dim m As Integer
        Dim sN As String
        Dim sV As String
        Dim sVP As String
        Dim sKey As String
        Dim sValue As String

        For n = 1 To nCount

            If Not sItems(n - 1).StartsWith(";") Then

                sN = ""
                sV = ""
                SplitNVP(sItems(n - 1), "=", sN, sV)

                '//Imports the text values: "Value=KeyName:CtlName"
                k = InStr(1, sN, ":")
                m = InStr(k + 1, sN, ":")
                ' Both colons must be present, and the segment between them is discarded.
                ' "frmMain:100:cmdOK=OK" gives k 8 and m 12, so the stored key is "frmMain:cmdOK"
                ' with the text "OK". This is the same key LocalizeFormControls5 builds.
                If k > 0 And m > 0 Then

                    sKey = Mid(sN, 1, k - 1)
                    sValue = Mid(sN, m + 1)
                    ' If a form:control key repeats, the Add below fails silently and the first
                    ' text read stays.
                    sVP = sKey & ":" & sValue

                    '//Errors, like trying to add an existing key, will be ignored silently
                    On Error Resume Next

                    '//Reversed KEY and VALUE since collections don't allow things like Function.Add(Value,Key)
                    DialogMessages.Add(sV, sVP)
                    On Error GoTo 0

                End If
            End If
        Next n


    End Sub

    Private Sub LoadCommonDialogMessages5()
        '//Dependencies: isFile(), modFileSystemUtils.LoadTextFile()

        '//Dialog messages:  <- This is a description to help the translation team. This file is not processed by the code
        '//CDLG_IMPORT:"Import" <- Add more dialog messages here as needed.
        '//Values referenced here will overwrite any values that are set for this same key in the dialogs file.

        CommonDialogMessages.Clear()

        Dim sPath As String
        sPath = FindLanguageFile("CommonDialogs")

        If Not isFile(sPath) Then
            MsgBoxDebugPrint("Can't open language file: " & sPath, MsgBoxStyle.Exclamation, Nothing)
        End If
        DebugPrint("Loading CommonDialog Messages from: " & sPath)

        Dim sFile As String
        Dim sItems() As String
        Dim nCount As Integer

        sFile = LoadTextFile(sPath, "", False)

        sItems = modStringUtils.TextToArray(sFile)
        nCount = sItems.GetUpperBound(0) + 1
        If nCount < 1 Then
            MsgBoxDebugPrint("Can't open language file: " & sPath, MsgBoxStyle.Exclamation, Nothing)
        End If

        Dim n As Integer
        Dim sK As String
        Dim sV As String
        For n = 1 To nCount
            '//Commment or blank lines
            If Not sItems(n - 1).StartsWith(";") Then

                '//Imports the text values: "Value=KeyName"
                sK = ""
                sV = ""
                SplitNVP(sItems(n - 1), "=", sK, sV)

                If sK <> "" Then
                    ' A key with no value maps to itself. That non-empty result stops
                    ' LocalizeFormControls5 from trying the per-form key, so the control's text
                    ' stays unchanged.
                    If sV = "" Then sV = sK

                    On Error Resume Next
                    ' Collection keys compare without regard to case, so "Import" and "IMPORT"
                    ' collide and the first one read is kept.
                    CommonDialogMessages.Add(sV, sK)
                    On Error GoTo 0
                End If
            End If
        Next n
    End Sub

End Class
