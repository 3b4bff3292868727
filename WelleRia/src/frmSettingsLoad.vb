Friend Class frmSettingsLoad
    Private Const SettingsType As String = "frmSettingsLoad"

    Private Initializing As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Returns False if adFormInitialize fails. Otherwise it builds the caption from the setting
    ''' type, fills the list and selects the first entry, so Done, Rename, Delete and Edit have a
    ''' selection whenever any saved file exists.
    ''' </summary>
    Public Function Initialize() As Boolean

        If adFormInitialize(Me, True) = False Then Return False

        Text = aaMsg(2176, "Load ", False) + SettingType + aaMsg(3391, " Settings", False)

        LoadFiles()

        If lstFiles.Items.Count > 0 Then
            lstFiles.SelectedIndex = 0
        End If

        ' Initializing stays True until the list has been filled and the first entry selected.
        Initializing = False

        Return True
    End Function

    Private Sub LoadFiles()
        Dim FileSpec As String
        Dim FileName As String

        lstFiles.Items.Clear()

        ' Matches files named "<description>.<SettingType><THISAPPExt>" in the Settings folder
        ' under UserFolder().
        FileSpec = PathAppend(PathAppend(UserFolder(), "Settings", "", ""), "*." & SettingType & THISAPPExt, "", "")

        ' Dir with a pattern returns the first match. Each argument-less Dir() call returns the
        ' next match, and the loop ends when Dir returns an empty string.
        FileName = Dir(FileSpec, FileAttribute.Normal)
        Do While FileName <> ""
            ' Strips the type and extension suffix so the list shows only the description. Replace
            ' is case-sensitive here, so a suffix in different case stays visible.
            lstFiles.Items.Add(Replace(FileName, "." & SettingType & THISAPPExt, ""))
            FileName = Dir()
        Loop
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim mItemTitle As String

        If lstFiles.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2178, "You have not selected any settings to load.", False), True)
            Exit Sub
        End If

        ' Rebuilds the file name from the trimmed list text. The shared SettingDesc, SettingFile,
        ' SettingPath and Settings values are set from the chosen entry.
        mItemTitle = AllTrim(lstFiles.Text)
        SettingDesc = mItemTitle
        SettingFile = SettingDesc & "." & SettingType & THISAPPExt

        SettingPath = PathAppend(UserFolder(), "Settings", "", "")
        ' Reads the whole file as text into Settings. DialogResult is then set to OK so the caller
        ' can tell a load from a cancel.
        Settings = LoadTextFile(PathAppend(SettingPath, SettingFile, "", ""), "", False)

        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub

    Private Sub lstFiles_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFiles.DoubleClick
        cmdDone_Click(sender, e)
    End Sub

    Private Sub cmdRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRename.Click
        Dim mItemTitle As String
        Dim mIndex As Integer
        Dim NewTitle As String
        Dim NewFile As String

        If lstFiles.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2180, "You have not selected any settings.", False), True)
            Exit Sub
        End If

        mItemTitle = AllTrim(lstFiles.Text)

        SettingDesc = mItemTitle
        SettingFile = SettingDesc & "." & SettingType & THISAPPExt
        SettingPath = PathAppend(UserFolder(), "Settings", "", "")

        mIndex = lstFiles.SelectedIndex

        NewTitle = SettingDesc

        ' The loop condition 1 = 0 is never true, so the loop ends only when the rename succeeds
        ' (Exit Do) or the input is empty (Exit Sub). Each prompt offers the last entry as its
        ' default.
        Do
            ' Clears any error left by a previous failed Rename, so that error cannot be mistaken
            ' for a new one.
            Err.Clear()
            NewTitle = InputBox(aaMsg(2181, "Enter a new name for this item:", False), aaMsg(2182, "Rename Setting", False), NewTitle)

            ' Cancelling the InputBox or entering nothing leaves the file and the list unchanged.
            If NewTitle = "" Then Exit Sub

            ' Leading spaces are rejected. Trailing spaces are trimmed away below.
            If Mid(NewTitle, 1, 1) = " " Then
                jwMsgBox(aaMsg(3016, "The description may not start with a space.", False), True)
            ElseIf Not isValidFileName(AllTrim(NewTitle)) Then
                jwMsgBox(aaMsg(2308, "The description may not contain special characters like . / ? * \", False), True)
            Else
                NewTitle = AllTrim(NewTitle)
                NewFile = PathAppend(SettingPath, NewTitle & "." & SettingType & THISAPPExt, "", "")
                ' A failed Rename, such as when the target already exists, sets Err instead of
                ' raising. The user sees a message and is prompted again.
                On Error Resume Next
                Rename(PathAppend(SettingPath, SettingFile, "", ""), NewFile)
                If Err.Number <> 0 Then
                    jwMsgBox(aaMsg(2183, "Invalid file name", False), True)
                Else
                    Exit Do
                End If
            End If
        Loop Until 1 = 0

        ' Replaces the entry in place and reselects it, so the list order is kept without
        ' rescanning the folder.
        lstFiles.Items.Item(mIndex) = NewTitle

        lstFiles.SelectedIndex = mIndex
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim mItemTitle As String

        If lstFiles.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2180, "You have not selected any settings.", False), True)
            Exit Sub
        End If

        mItemTitle = AllTrim(lstFiles.Text)

        SettingDesc = mItemTitle
        SettingFile = SettingDesc & "." & SettingType & THISAPPExt
        SettingPath = PathAppend(UserFolder(), "Settings", "", "")

        If MsgBox(aaMsg(1823, "Are you sure?", False), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, aaMsg(2179, "Confirm Delete", False)) = MsgBoxResult.Yes Then
            On Error Resume Next
            ' Errors from Kill are trapped. The entry is removed from the list only when the
            ' delete succeeds.
            Kill(PathAppend(SettingPath, SettingFile, "", ""))

            If Err.Number <> 0 Then
                jwMsgBox(Err.Description, True)
            Else
                lstFiles.Items.RemoveAt(lstFiles.SelectedIndex)
            End If
            ' Restores normal error raising for the rest of the method.
            On Error GoTo 0
        End If

    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Dim mCommand As String
        Dim mItemTitle As String

        If lstFiles.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2178, "You have not selected any settings to load.", False), True)
            Exit Sub
        End If

        mItemTitle = AllTrim(lstFiles.Text)
        SettingDesc = mItemTitle
        SettingFile = SettingDesc & "." & SettingType & THISAPPExt

        SettingPath = PathAppend(UserFolder(), "Settings", "", "")

        ' Quotes the path so folders with spaces reach Notepad as one argument. Shell does not
        ' wait for Notepad to close.
        mCommand = "NOTEPAD """ & PathAppend(SettingPath, SettingFile, "", "") & """"
        Shell(mCommand, AppWinStyle.NormalFocus)
    End Sub

    Private Sub lstFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFiles.SelectedIndexChanged
    End Sub
End Class
