''' <summary>
''' Lets the user apply, save, rename, delete, edit in Notepad and open in Explorer named settings
''' files kept in a Settings subfolder of the user folder. A caller sets frm and sType, then calls
''' Initialize, which lists the files whose names end in "." plus sType plus THISAPPExt, shown
''' without that suffix. Selecting reads the chosen file's text and passes it to ScriptRun, while
''' saving hands the target path to frm.EmitSettings. The select, edit, rename, delete and save
''' handlers each rewrite the shared SettingDesc, SettingFile and SettingPath values before acting.
''' </summary>
Friend Class frmSettings

    Const SettingsType As String = "frmSettings"

    ''' <summary>
    ''' Late bound: the assigned object must have an EmitSettings method taking a full file path,
    ''' which is called on save.
    ''' </summary>
    Public frm As Object
    ''' <summary>
    ''' Forms part of the file suffix, so it must be set before Initialize builds the list.
    ''' </summary>
    Public sType As String
    Private Initializing As Boolean = True

    ''' <summary>
    ''' Returns False after a beep when a macro recorder code module exists. It also returns False,
    ''' the Boolean default, when adFormInitialize fails.
    ''' </summary>
    Public Function Initialize() As Boolean

        If MacroRecorderCodeModule IsNot Nothing Then
            Beep()
            Initialize = False
            Exit Function
        End If

        If Not adFormInitialize(Me, True) Then Exit Function
        Call LoadSavedSettingsFiles()
        ' Preselects the first entry so Enter or Select works without clicking.
        If lstFiles.Items.Count > 0 Then lstFiles.SelectedIndex = 0

        Initializing = False

        Initialize = True
    End Function

    Private Sub LoadSavedSettingsFiles()
        Dim sFileSpec As String
        Dim sFile As String

        lstFiles.Items.Clear()
        cmbDesc.Items.Clear()

        ' If sType were "Grid" and THISAPPExt ".cfg", the pattern is "*.Grid.cfg" and
        ' "Daily.Grid.cfg" lists as "Daily".
        sFileSpec = PathAppend(PathAppend(UserFolder(), "Settings", "", ""), "*." & sType & THISAPPExt, "", "")
        ' Dir with a pattern returns the first match; each later Dir() returns the next match, and
        ' "" ends the loop.
        sFile = Dir(sFileSpec)
        Do Until sFile = ""
            lstFiles.Items.Add(Replace(sFile, "." & sType & THISAPPExt, ""))
            ' The combo gets the same names so saving can reuse an existing description and
            ' trigger the overwrite prompt.
            cmbDesc.Items.Add(Replace(sFile, "." & sType & THISAPPExt, ""))
            sFile = Dir()
        Loop

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
    Private Sub cmdLoad_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Hides first and runs adDoEvents before LoadSettings, then closes once loading returns.
        Hide()
        adDoEvents(-1)

        Call LoadSettings(sType)

        Close()
    End Sub
    Private Sub cmdSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSelect.Click
        If lstFiles.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2178, "You have not selected any settings to load.", False), True)
            Exit Sub
        End If

        SettingDesc = AllTrim(lstFiles.Text)
        SettingFile = SettingDesc & "." & sType & THISAPPExt
        SettingPath = PathAppend(UserFolder(), "Settings", "", "")
        ' The whole file is read as text and replayed as a script under the description's name.
        Settings = LoadTextFile(PathAppend(SettingPath, SettingFile, "", ""), "", False)
        ' gLoadingSettings is True only for the duration of the ScriptRun call.
        gLoadingSettings = True
        ScriptRun(SettingDesc, Settings)
        gLoadingSettings = False

        ' Lets a ShowDialog caller tell that a settings file was applied.
        DialogResult = Windows.Forms.DialogResult.OK

        Close()
    End Sub
    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEdit.Click
        If lstFiles.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2178, "You have not selected any settings to load.", False), True)
            Exit Sub
        End If

        SettingDesc = AllTrim(lstFiles.Text)
        SettingFile = SettingDesc & "." & SettingType & THISAPPExt
        SettingPath = PathAppend(UserFolder(), "Settings", "", "")

        ' Quotes keep a path containing spaces as one Notepad argument. Shell returns without
        ' waiting for the editor.
        Dim sRet As String = "NOTEPAD """ & PathAppend(SettingPath, SettingFile, "", "") & """"
        Call Shell(sRet, vbNormalFocus)
    End Sub
    Private Sub cmdRename_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRename.Click
        If lstFiles.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2180, "You have not selected any settings.", False), True)
            Exit Sub
        End If

        SettingDesc = AllTrim(lstFiles.Text)
        SettingFile = SettingDesc & "." & SettingType & THISAPPExt
        SettingPath = PathAppend(UserFolder(), "Settings", "", "")

        Dim sDesc As String
        Dim sOldFilePath As String
        Dim sNewFilePath As String
        Dim iIndex As Integer
        sDesc = SettingDesc
        sOldFilePath = PathAppend(SettingPath, SettingFile, "", "")
        ' Prompts repeatedly until a rename succeeds or the user returns an empty string.
        Do
            Err.Clear()
            sDesc = InputBox(aaMsg(2181, "Enter a new name for this item:", False), aaMsg(2182, "Rename Setting", False), sDesc)
            ' An empty result means Cancel or a cleared box, so nothing is renamed.
            If sDesc = "" Then Exit Sub
            ' Leading spaces are rejected before trimming, so the user sees the problem rather
            ' than having it silently removed.
            If Mid(sDesc, 1, 1) = " " Then
                jwMsgBox(aaMsg(3016, "The description may not start with a space.", False), True)
            ElseIf Not isValidFileName(AllTrim(sDesc)) Then
                jwMsgBox(aaMsg(2308, "The description may not contain special characters like . / ? * \", False), True)
            Else
                sDesc = AllTrim(sDesc)
                sNewFilePath = PathAppend(SettingPath, sDesc & "." & SettingType & THISAPPExt, "", "")
                ' Stays in force for the rest of the procedure, so Err.Clear at the top of each
                ' pass stops an earlier failure from marking a later attempt as failed.
                On Error Resume Next
                Rename(sOldFilePath, sNewFilePath)
                If Err.Number Then
                    jwMsgBox(aaMsg(2183, "Invalid file name", False), True)
                Else
                    Exit Do
                End If
            End If
        Loop

        Me.Select()
        iIndex = lstFiles.SelectedIndex
        ' Replaces the entry at the same index so the renamed item stays selected.
        lstFiles.Items.Item(iIndex) = sDesc
        lstFiles.SelectedIndex = iIndex
    End Sub
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDelete.Click
        If lstFiles.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2180, "You have not selected any settings.", False), True)
            Exit Sub
        End If

        SettingDesc = AllTrim(lstFiles.Text)
        SettingFile = SettingDesc & "." & SettingType & THISAPPExt
        SettingPath = PathAppend(UserFolder(), "Settings", "", "")

        ' Nothing is deleted unless the user answers Yes.
        If MsgBox(aaMsg(1823, "Are you sure?", False), vbQuestion + vbYesNo, aaMsg(2179, "Confirm Delete", False)) = vbYes Then
            On Error Resume Next
            Err.Clear()
            Kill(PathAppend(SettingPath, SettingFile, "", ""))
            ' The list entry is removed only when Kill succeeds.
            If Err.Number = 0 Then lstFiles.Items.RemoveAt(lstFiles.SelectedIndex)
            ' Restores normal error raising after the guarded Kill.
            On Error GoTo 0
        End If

    End Sub

    Private Sub cmdSaveSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSaveSettings.Click
        If AllTrim(cmbDesc.Text) = "" Then
            jwMsgBox(aaMsg(2307, "You must enter a description.", False), True)
            Exit Sub
        End If

        If Not isValidFileName(AllTrim(cmbDesc.Text)) Then
            jwMsgBox(aaMsg(2308, "The description may not contain special characters like . / ? * \", False), True)
            Exit Sub
        End If

        ' SettingType builds the saved file name, so an empty value would give a file with no type
        ' in its suffix.
        If SettingType = "" Then
            jwMsgBox(aaMsg(2309, "Internal Error: Settings and Type not set.", False), True)
            Exit Sub
        End If

        SettingDesc = AllTrim(cmbDesc.Text)
        SettingFile = SettingDesc & "." & SettingType & THISAPPExt
        SettingPath = PathAppend(UserFolder(), "Settings", "", "")

        ' The Settings folder is created on first save if it does not exist yet.
        If Not isFolder(SettingPath) Then
            If Not CreateFolder(SettingPath) Then
                jwMsgBox(aaMsg(2310, "Unable to create folder: ", False) & SettingPath, True)
                Exit Sub
            End If
        End If

        If isFile(PathAppend(SettingPath, SettingFile, "", "")) Then
            If MsgBox(aaMsg(2311, "That settings file already exists. Would you like to overwrite it?", False), vbQuestion + vbYesNo, aaMsg(1824, "Confirm", False)) = vbNo Then
                Exit Sub
            End If
        End If

        ' Save the dialog settings
        frm.EmitSettings(PathAppend(SettingPath, SettingFile, "", ""))

        ' Closes without setting DialogResult, unlike a successful selection.
        Close()
    End Sub

    Private Sub lstFiles_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstFiles.DoubleClick
        cmdSelect_Click(sender, e)
    End Sub
    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Dim sFolder As String = PathAppend(UserFolder(), "Settings", "", "")
        ' The /e switch makes Explorer open the settings folder in its folder view.
        Dim sCmd As String = "/e," & sFolder

        ' Show command 1 opens the Explorer window at normal size.
        Call x3264.ShellExecute(0, "open", "explorer.exe", sCmd, "", 1)
    End Sub
    Private Sub lstFiles_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstFiles.KeyPress
        ' Enter applies the highlighted entry, and Handled stops the key from being processed
        ' further.
        If e.KeyChar = vbCr Then
            cmdSelect_Click(sender, e)
            e.Handled = True
        End If
    End Sub
    Private Sub cmbDesc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbDesc.KeyPress
        ' Enter in the description box saves under the typed name.
        If e.KeyChar = vbCr Then
            cmdSaveSettings_Click(sender, e)
            e.Handled = True
        End If
    End Sub
    Private Sub cmbDesc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDesc.SelectedIndexChanged

    End Sub
    Private Sub frmSettings_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

End Class
