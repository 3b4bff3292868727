''' <summary>
''' Dialog that saves the caller's current settings under a description the user types. Initialize
''' sets up the form and fills the description combo with the names of existing settings files of
''' type SettingType. Done checks the description, stores the file name and folder in shared
''' variables, creates the folder if needed and asks before overwriting. It then passes the full
''' path to frm.EmitSettings and closes.
''' </summary>
Friend Class frmSettingsSave
    Private Const SettingsType As String = "frmSettingsSave"


    ''' <summary>
    ''' Late-bound owner form; it must be set before Done is clicked and must expose an EmitSettings
    ''' method that takes the target path.
    ''' </summary>
    Public frm As Object

    'Is the form being initialized?
    Private Initializing As Boolean = True

    'Initialize the form and its variables
    Public Function Initialize() As Boolean
        Dim Count As Boolean

        'Initialize the form
        If adFormInitialize(Me, True) = False Then
            Initialize = False
            Return Initialize
        End If

        'populate the form
        Call LoadFiles()
        If cmbDesc.Items.Count > 0 Then
            Count = True
        Else
            Count = False
        End If


        Initializing = False

        Return True
    End Function

    Private Sub LoadFiles()
        cmbDesc.Items.Clear()

        Dim strPath As String
        Dim strFile As String

        ' The pattern matches every file in the user's Settings folder that ends in "." &
        ' SettingType & THISAPPExt.
        strPath = PathAppend(PathAppend(UserFolder(), _
                                        "Settings", "", ""), _
                             "*." & SettingType & THISAPPExt, "", "")

        ' Dir(pattern) starts the search, Dir() continues it, and "" ends it; with no matches the
        ' combo stays empty.
        strFile = Dir(strPath)
        Do Until strFile = ""
            ' Removes the suffix, so Budget.<SettingType><THISAPPExt> is listed as Budget.
            Call cmbDesc.Items.Add(Replace(strFile, "." & SettingType & THISAPPExt, ""))
            strFile = Dir()
        Loop
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        If AllTrim(cmbDesc.Text) = "" Then
            jwMsgBox(aaMsg(2307, "You must enter a description.", False), True)
            Exit Sub
        End If

        ' The trimmed description becomes the file name, so characters that are not allowed in a
        ' path are refused.
        If isValidFileName(AllTrim(cmbDesc.Text)) = False Then
            jwMsgBox(aaMsg(2308, "The description may not contain special characters like . / ? * \", False), True)
            Exit Sub
        End If

        If SettingType = "" Then
            jwMsgBox(aaMsg(2309, "Internal Error: Settings and Type not set.", False), True)
            Exit Sub
        End If

        'Save current settings using file.type format
        SettingDesc = AllTrim(cmbDesc.Text)
        SettingFile = SettingDesc & "." & SettingType & THISAPPExt
        SettingPath = PathAppend(UserFolder(), _
                                 "Settings", "", "")

        If isFolder(SettingPath) = False Then
            If CreateFolder(SettingPath) = False Then
                jwMsgBox(aaMsg(2310, "Unable to create folder: ", False) & SettingPath, True)
                Exit Sub
            End If
        End If


        If isFile(PathAppend(SettingPath, _
                             SettingFile, "", "")) = True Then
            ' Answering No returns without closing, so the dialog stays open and the user can
            ' choose another description.
            If MsgBox(aaMsg(2311, "That settings file already exists. Would you like to overwrite it?", False), _
                      MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                      aaMsg(1824, "Confirm", False)) = MsgBoxResult.No Then Exit Sub
        End If

        Call frm.EmitSettings(PathAppend(SettingPath, _
                                         SettingFile, "", ""))

        ' The form closes only after EmitSettings returns.
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call DisplayHelpTopic("")
    End Sub

End Class
