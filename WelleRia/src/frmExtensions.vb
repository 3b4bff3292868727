' Shows the Excel extension workbooks under the user's Extensions folder as a tree, and runs,
' edits, stops, creates, renames, moves, copies, deletes, imports and exports them. A node's Name
' is its key: a folder path, a workbook path, or, for a menu item from the workbook's side .ini
' file, the workbook path, "!" and a command line. Initialize must run first; it restores settings
' and calls LoadTree, which rebuilds the tree and reselects CurrentKey. Running flows from
' cmdDone_Click into RunExtension, which opens the workbook, patches its VBA project and calls its
' RunExtension macro. Two flags turn that same path into editing or new-extension setup.
Imports Microsoft.Office.Interop
Imports VBIDE = Microsoft.Vbe.Interop

Friend Class frmExtensions

    Const SettingsType As String = "frmExtensions"
#Region "Variables"
    Private Initializing As Boolean = True
    ''' <summary>
    ''' When True, RunExtension stops after showing the workbook and the VBA editor instead of
    ''' running the macro, and cmdDone_Click leaves the form open. mnuEditExtension_Click sets it
    ''' only for the duration of its own call.
    ''' </summary>
    Private bEditExtension As Boolean
    ''' <summary>
    ''' Set by mnuNewExtension_Click for a freshly copied template. It makes RunExtension rename the
    ''' VBA project, its components and the placeholder text to newExtensionName.
    ''' mnuEditExtension_Click clears it afterwards.
    ''' </summary>
    Private bNewExtension As Boolean
    Private newExtensionName As String
    ''' <summary>
    ''' Caption given to the renamed form of a new extension in RunExtension.
    ''' </summary>
    Private newExt As String
    ''' <summary>
    ''' Key (node Name) of the last selected node. EnableButtons updates it, LoadTree reselects the
    ''' node with this key, and it is saved as LastKey on close. Move and folder rename set it
    ''' before LoadTree so the changed item stays selected.
    ''' </summary>
    Private CurrentKey As String
#End Region


    ''' <summary>
    ''' Returns False without further setup when adFormInitialize fails. LastKey is read before
    ''' LoadTree because LoadTree uses CurrentKey to choose the node to select. bEditExtension
    ''' starts False so the first run executes the extension rather than opening it for editing.
    ''' </summary>
    Public Function Initialize() As Boolean

        If Not adFormInitialize(Me, False) Then Return False
        RestoreFormPosition(Me, True)

        bEditExtension = False
        DebugPrint("frmAddins.Initialize")
        Me.Text = THISAPP & " " & aaMsg(3219, "Extensions", False)

        chkCloseOnRun.Checked = xlaGetSettingChecked("Extensions", "CloseOnRun", True)
        CurrentKey = xlaGetSetting("Extensions", "LastKey", "", False)

        Call LoadTree()
        ' Assigning Checked raises chkAlwaysOnTop_CheckedChanged when the value actually changes,
        ' and that handler also saves and applies the setting.
        chkAlwaysOnTop.Checked = xlaGetSettingChecked("Settings", "ExtensionsAlwaysOnTop", True)
        If chkAlwaysOnTop.Checked Then AlwaysOnTop(Me, True)

        TV.Select()
        Initializing = False
        Return True
    End Function

    ''' <summary>
    ''' Persists both check boxes, the last selected key and the window position so Initialize can
    ''' restore them next time. The key is skipped while it is Nothing.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        xlaSaveSettingChecked("Settings", "ExtensionsAlwaysOnTop", chkAlwaysOnTop.Checked)
        Call xlaSaveSetting("Extensions", "CloseOnRun", chkCloseOnRun.Checked)
        If CurrentKey IsNot Nothing Then
            xlaSaveSetting("Extensions", "LastKey", CurrentKey)
        End If
        Call SaveFormPosition(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub chkAlwaysOnTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlwaysOnTop.CheckedChanged
        Call xlaSaveSettingChecked("Settings", "ExtensionsAlwaysOnTop", chkAlwaysOnTop.Checked)
        Call AlwaysOnTop(Me, chkAlwaysOnTop.Checked)
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from the Extensions folder, selects a node and refreshes the
    ''' buttons. Because errors are skipped, a failing step leaves whatever nodes were already
    ''' added.
    ''' </summary>
    Private Sub LoadTree()
        Dim i As Integer

        Initializing = True
        On Error Resume Next
        TV.Nodes.Clear()

        'LOAD EXTENSIONS MENU ITEMS
        LoadPathIntoTree(PathAppend(UserFolder(), "Extensions", "", ""), aaMsg(3219, "Extensions", False), Nothing)

        ' An empty key selects the first root node.
        If CurrentKey = "" Then
            i = 1
        Else
            ' When no root node matches, the For loop leaves i at Count + 1. A deeper node with that
            ' key is then searched for; failing that, the check below turns that into the first node
            ' and clears the saved key.
            For i = 1 To TV.Nodes.Count
                If TV.Nodes(i - 1).Name = CurrentKey Then
                    Exit For
                End If
            Next
        End If
        Dim aFound() As TreeNode = Nothing
        ' Find with True searches every level, so the key of a workbook or menu item inside
        ' subfolders is still found; the first match wins.
        If i > TV.Nodes.Count And CurrentKey <> "" Then aFound = TV.Nodes.Find(CurrentKey, True)
        If aFound IsNot Nothing AndAlso aFound.Length > 0 Then
            TV.SelectedNode = aFound(0)
        Else
            If i > TV.Nodes.Count Then
                CurrentKey = ""
                i = 1
            End If

            TV.SelectedNode = TV.Nodes(i - 1)
        End If

        ' EnableButtons also copies the selected node's Name into CurrentKey.
        Call EnableButtons()
        Initializing = False

    End Sub

    ''' <summary>
    ''' Adds one child node under a workbook node for each .ini line whose name begins with
    ''' "Command" (any case). The child's key is extFile, "!" and the command line; its text is the
    ''' caption.
    ''' </summary>
    Private Sub LoadSubItemsIntoTree(extFile As String, iniFile As String, parentNode As TreeNode)
        Dim sCmd As String
        Dim iFile, iLen As Integer
        Dim vCurr As Object
        Dim parms As String
        Dim oNode As TreeNode

        ' split the inifile, load each configured menu item

        vCurr = TextToArray(LoadTextFile(iniFile, "", False))
        iLen = UBound(vCurr)

        ' item 1 is the section header, item 2 is the default display, start loading from 3 and on
        For iFile = 2 To iLen
            sCmd = ""
            parms = ""
            ' Each line is split at "=" into a name and a value. For example, "Command1=Show
            ' Totals,ShowTotals 5" gives the value "Show Totals,ShowTotals 5".
            SplitNVP(vCurr(iFile), "=", sCmd, parms)
            If InStr(1, sCmd, "Command", vbTextCompare) = 1 Then
                ' I found something
                Dim szCmd, szCmdLine As String
                szCmd = ""
                szCmdLine = ""
                ' The value is split at the comma into caption "Show Totals" and command line
                ' "ShowTotals 5", so the key becomes extFile & "!ShowTotals 5". ParseNodeCmd later
                ' splits that command line at the space into method and parameter.
                SplitNVP(parms, ",", szCmd, szCmdLine)
                ' When nothing follows the comma, the caption with its spaces removed serves as
                ' the command line. If that is empty too, the whole value becomes the caption and,
                ' without spaces, the command line.
                If szCmdLine = "" Then
                    szCmdLine = Replace(szCmd, " ", "")
                    If szCmdLine = "" Then
                        szCmdLine = Replace(parms, " ", "")
                        szCmd = parms
                    End If
                End If
                oNode = parentNode.Nodes.Add(extFile & "!" & szCmdLine, szCmd)
                oNode.EnsureVisible()
            End If

        Next iFile

    End Sub

    ''' <summary>
    ''' Adds a node for the folder, as a root when parentNode is Nothing. It then adds a child for
    ''' each file whose name contains ".xl" anywhere (any case), keyed by its full path and shown by
    ''' base name, and finally recurses into each subfolder under the new node. Files are added
    ''' before subfolders, so at every level workbooks appear above folders.
    ''' </summary>
    Private Sub LoadPathIntoTree(path As String, pathname As String, Optional ByVal parentNode As System.Windows.Forms.TreeNode = Nothing)
        Dim di As IO.DirectoryInfo
        Dim oNode As TreeNode
        Dim fi As IO.FileInfo
        Dim szIni As String
        Dim subNode As TreeNode
        Dim diSub As IO.DirectoryInfo

        Try
            If parentNode Is Nothing Then
                DebugPrint("LoadPathIntoTree path=" & path & " pathname=" & pathname)
                oNode = TV.Nodes.Add(path, pathname)
            Else
                DebugPrint("LoadPathIntoTree parent.key=" & parentNode.Name & " path=" & path & " pathname=" & pathname)
                oNode = parentNode.Nodes.Add(path, pathname)
                oNode.EnsureVisible()
            End If
            di = New IO.DirectoryInfo(path)

            ' add all the files then recurse to the folders
            For Each fi In di.GetFiles
                If InStr(1, fi.Name, ".xl", vbTextCompare) > 0 Then
                    DebugPrint("Adding node for " & path & "\" & di.Name & "\" & fi.Name)
                    subNode = oNode.Nodes.Add(path & "\" & fi.Name, BaseFileNameOf(fi.Name))
                    subNode.EnsureVisible()

                    ' A workbook's menu items come from the .ini file with the same base name in
                    ' the same folder, e.g. Sales.xlsm pairs with Sales.ini. Without that file the
                    ' workbook node has no children.
                    szIni = PathAppend(path, BaseFileNameOf(fi.Name) & ".ini", "", "")
                    If isFile(szIni) Then
                        Call LoadSubItemsIntoTree(PathAppend(path, FileNameOf(fi.Name), "", ""), szIni, subNode)
                    End If
                End If
            Next

            ' recurse into subfolders
            For Each diSub In di.GetDirectories
                DebugPrint("Adding folder " & path & "\" & diSub.Name)
                Call LoadPathIntoTree(path & "\" & diSub.Name, diSub.Name, oNode)
            Next
        Catch ex As Exception
            ' A failure here, such as an unreadable folder, is shown and ends loading of this
            ' folder's remaining files and subfolders. Nodes already added stay, and the calling
            ' level goes on with its sibling folders.
            jwMsgBox(Err.Description, True)
            DebugPrint(Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Sets every button and menu item from the selected node and records the node's key in
    ''' CurrentKey. Whole-workbook actions (rename, delete, duplicate, move) need a key without "!",
    ''' so menu-item children allow only run and edit. Folder rename needs a folder node that is not
    ''' the root.
    ''' </summary>
    Private Sub EnableButtons()
        Dim oNode As TreeNode
        Dim sCmd As String
        Dim sParam As String
        Dim sFName As String
        Dim szParm As String = ""

        sCmd = ""
        sParam = ""
        sFName = ""
        oNode = TV.SelectedNode
        If oNode Is Nothing Then
            szParm = ""
        Else
            szParm = oNode.Tag
            CurrentKey = oNode.Name
            ' With this argument order, sFName receives the command part of the key and sCmd
            ' receives the workbook path, which is what the open check below uses.
            Call ParseNodeCmd(oNode.Name, sFName, sCmd, sParam)
        End If
        ' Stop is enabled only when the node's workbook is currently open in Excel.
        cmdStop.Enabled = False
        If oNode IsNot Nothing Then
            If IsNodeExtension(oNode) Then
                If xlIsWorkbookOpen(FileNameOf(sCmd), PathOf(sCmd)) Then
                    cmdStop.Enabled = True
                End If
            End If
        End If
        cmdDone.Enabled = oNode IsNot Nothing AndAlso IsNodeExtension(oNode)
        mnuEditExtension.Enabled = oNode IsNot Nothing AndAlso IsNodeExtension(oNode)
        mnuRenameExtension.Enabled = oNode IsNot Nothing AndAlso IsNodeExtension(oNode) AndAlso InStr(1, oNode.Name, "!", vbTextCompare) = 0
        mnuDeleteExtension.Enabled = oNode IsNot Nothing AndAlso IsNodeExtension(oNode) AndAlso InStr(1, oNode.Name, "!", vbTextCompare) = 0
        mnuDuplicateExtension.Enabled = oNode IsNot Nothing AndAlso IsNodeExtension(oNode) AndAlso InStr(1, oNode.Name, "!", vbTextCompare) = 0
        mnuRenameFolder.Enabled = oNode IsNot Nothing AndAlso Not IsNodeExtension(oNode) AndAlso Not oNode.Parent Is Nothing
        mnuMoveExtension.Enabled = oNode IsNot Nothing AndAlso IsNodeExtension(oNode) AndAlso InStr(1, oNode.Name, "!", vbTextCompare) = 0
    End Sub

    ''' <summary>
    ''' Handling Shown as well lays out the controls once at first display. The tree frame's Left
    ''' serves as the margin unit. For example, a 600-wide client area, a 120-wide button frame and
    ''' Left 8 give a tree width of 600 − 120 − 24 = 456 and place the buttons at 8 + 456 + 8 = 472.
    ''' The options frame sits under the tree, and the button frame spans the height of both.
    ''' </summary>
    Private Sub frmExtensions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.Shown

        On Error Resume Next
        Me.frameTree.Width = Me.ClientSize.Width - Me.frameButtons.Width - (Me.frameTree.Left * 3)
        Me.frameButtons.Left = Me.frameTree.Left + Me.frameTree.Width + Me.frameTree.Left
        Me.frameOptions.Width = Me.frameTree.Width

        Me.frameTree.Height = Me.ClientSize.Height - Me.frameOptions.Height - (Me.frameTree.Top * 2)
        Me.TV.Height = Me.frameTree.Height - (Me.TV.Top * 1.5)
        Me.TV.Width = Me.frameTree.Width - (Me.TV.Left * 2)
        Me.frameButtons.Height = Me.frameTree.Height + Me.frameOptions.Height
        Me.frameOptions.Top = Me.frameTree.Top + Me.frameTree.Height
    End Sub

    Private Sub cmdOptions_Click(sender As Object, e As EventArgs) Handles cmdOptions.Click
        ' Drops the options menu just below the button, 12 pixels in from its left edge.
        mnuOptions.Show(CType(sender, Control), 12, cmdOptions.Height)
    End Sub

    ''' <summary>
    ''' Runs the normal run path with bEditExtension set, so RunExtension opens the workbook for
    ''' editing instead of running it and the form does not close. Both flags are cleared
    ''' afterwards, which also ends any new-extension setup started by mnuNewExtension_Click.
    ''' </summary>
    Private Sub mnuEditExtension_Click(sender As Object, e As EventArgs) Handles mnuEditExtension.Click
        bEditExtension = True
        Call cmdDone_Click(sender, e)
        bEditExtension = False
        bNewExtension = False
    End Sub

    ''' <summary>
    ''' Runs the selected extension or menu item, or opens a folder node in the shell. After a run,
    ''' the node text is refreshed to show the open state and the buttons are updated. The form
    ''' closes only when not editing and Close on Run is checked.
    ''' </summary>
    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim oNode As TreeNode

        On Error Resume Next

        If TV.SelectedNode Is Nothing Then
            MsgBox("Please select an item")
            Exit Sub
        End If
        oNode = TV.SelectedNode
        If IsNodeExtension(oNode) Then
            Call RunExtension(oNode.Name)
            ' Passing Nothing updates the selected node, or its workbook parent for a menu item.
            Call UpdateNodeOpenStatus(Nothing, False)
        Else
            x3264.ShellExecute(0, "open", oNode.Name, "", "", 1)
        End If
        Call EnableButtons()
        If Not bEditExtension Then
            If CBool(chkCloseOnRun.Checked) Then Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' A node counts as an extension when its key contains ".xl" (any case). Menu-item keys contain
    ''' the workbook path, so they count too, while folder keys normally do not.
    ''' </summary>
    Private Function IsNodeExtension(ByVal oNode As TreeNode) As Boolean
        IsNodeExtension = (InStr(1, oNode.Name, ".xl", vbTextCompare) > 0)
    End Function

    ''' <summary>
    ''' Opens the workbook named in the key, reusing it if already open, rewrites its VBA project,
    ''' sets up its references and, unless editing, runs its RunExtension macro with the key's
    ''' parameter. Errors are skipped, so each failure point is checked through Err or Nothing. The
    ''' user's active workbook, sheet and selection are saved first and restored before the macro
    ''' runs, because opening a workbook changes them.
    ''' </summary>
    Private Sub RunExtension(ByVal ext As String)
        Dim fOpenedExtension As Boolean
        Dim sFile As String = ""
        Dim newrow As Excel.Range
        Dim sCmd As String = ""
        Dim sCurrWB As String
        Dim sCurrSht As String
        Dim szParm As String = ""
        Dim oExtension As Excel.Workbook
        Dim iline As Integer
        Dim oComp As VBIDE.VBComponent
        Dim ws As Excel.Worksheet
        Dim sArr As Object
        Dim oTarget As VBIDE.VBComponent
        Dim oVBE As VBIDE.VBE
        Dim oProjects As VBIDE.VBProjects
        Dim szLibPath As String

        ' Example: the key "C:\E\Sales.xls!ShowTotals 5" gives sCmd "ShowTotals", sFile
        ' "C:\E\Sales.xls" and szParm "5". A plain workbook key leaves szParm empty.
        Call ParseNodeCmd(ext, sCmd, sFile, szParm)

        On Error Resume Next
        ' Outside bVBIDE mode, the type library path is the add-in DLL path with .dll replaced by
        ' .tlb.
        If bVBIDE Then
            szLibPath = "C:\@WelleRia5\WelleRia5\bin\Debug\welleria5.tlb"
        Else
            szLibPath = Replace(PathAppend(AppPath, AppDll, "", ""), ".dll", ".tlb")
        End If

        sCurrWB = AddinModule.ExcelApp.ActiveWorkbook.Name
        sCurrSht = AddinModule.ExcelApp.ActiveSheet.name
        newrow = AddinModule.ExcelApp.Selection
        ' Screen updating is turned off for the open-and-patch work, and every exit path below
        ' turns it back on.
        xlScreenRefresh(False, False, False)

        ' Open specified extension
        If xlIsWorkbookOpen(FileNameOf(sFile), PathOf(sFile)) Then
            oExtension = AddinModule.ExcelApp.Workbooks(FileNameOf(sFile))
            fOpenedExtension = False
        Else
            oExtension = AddinModule.ExcelApp.Workbooks.Open(sFile)
            fOpenedExtension = True
        End If

        ' Err is checked here because the open runs under Resume Next. A failed open leaves
        ' oExtension as Nothing.
        If Err.Number <> 0 Or oExtension Is Nothing Then
            xlScreenRefresh(True, False, False)
            jwMsgBox(aaMsg(2634, "Unable to open ", False) + sFile & vbLf & Err.Description, True)
            Exit Sub
        End If
        oVBE = AddinModule.ExcelApp.VBE
        oProjects = oVBE.VBProjects
        ' The workbook must contain a component named modExtensions, whose code is scanned for the
        ' markers below. Without it, the workbook is left open and nothing runs.
        oTarget = oExtension.VBProject.VBComponents.Item("modExtensions")
        If oTarget Is Nothing Then
            xlScreenRefresh(True, False, False)
            Exit Sub
        End If
        ' A module containing "Extension Uses Events" keeps its workbook window visible, because
        ' fOpenedExtension is cleared.
        If InStr(1, oTarget.CodeModule.Lines(1, oTarget.CodeModule.CountOfLines), "Extension Uses Events", vbTextCompare) > 0 Then
            fOpenedExtension = False
        End If

        If bNewExtension Then
            oExtension.VBProject.Name = newExtensionName
        End If

        ' Each line of every component is rewritten in place, and each ReplaceLine rereads the
        ' line so the replacements chain. For a new extension, the placeholder "ExtensionName"
        ' becomes newExtensionName. The app object names are rewritten between the two brandings
        ' according to WhiteLabelProductCode.
        For Each oComp In oExtension.VBProject.VBComponents
            For iline = 1 To oComp.CodeModule.CountOfLines
                If bNewExtension Then
                    oComp.CodeModule.ReplaceLine(iline, Replace(oComp.CodeModule.Lines(iline, 1), "ExtensionName", newExtensionName))
                End If
                If WhiteLabelProductCode = "GALVATOR" Then
                    oComp.CodeModule.ReplaceLine(iline, Replace(oComp.CodeModule.Lines(iline, 1), "oWelleRia", "oEasyXL"))
                    oComp.CodeModule.ReplaceLine(iline, Replace(oComp.CodeModule.Lines(iline, 1), "WelleRia.", "EasyXL."))
                Else
                    oComp.CodeModule.ReplaceLine(iline, Replace(oComp.CodeModule.Lines(iline, 1), "oEasyXL", "oWelleRia"))
                    oComp.CodeModule.ReplaceLine(iline, Replace(oComp.CodeModule.Lines(iline, 1), "EasyXL.", "WelleRia."))
                End If
            Next
        Next
        ' Example: newExtensionName "SalesReport" turns frmExtensionName, clsExtensionName and
        ' modExtensionName into frmSalesReport, clsSalesReport and modSalesReport. It also sets
        ' the form caption to newExt and replaces the placeholder in the first two columns of the
        ' Extensions sheet.
        If bNewExtension Then
            oExtension.VBProject.VBComponents.Item("frmExtensionName").Name = "frm" & newExtensionName
            oComp = oExtension.VBProject.VBComponents.Item("frm" & newExtensionName)
            oComp.Properties.Item("Caption").Value = newExt
            oExtension.VBProject.VBComponents.Item("clsExtensionName").Name = "cls" & newExtensionName
            oExtension.VBProject.VBComponents.Item("modExtensionName").Name = "mod" & newExtensionName
            ws = oExtension.Worksheets("Extensions")
            If ws IsNot Nothing Then
                sArr = ws.UsedRange.Value
                For iline = 1 To UBound(sArr)
                    sArr(iline, 1) = Replace(sArr(iline, 1), "ExtensionName", newExtensionName)
                    sArr(iline, 2) = Replace(sArr(iline, 2), "ExtensionName", newExtensionName)
                Next
                ws.UsedRange.Value() = sArr
            End If
        End If
        ' Only early-bound code, detected by a "Set o<app name> = New " line in modExtensions,
        ' gets a reference to the add-in's type library. Error 32813 passes silently; any other
        ' failure is shown as a warning.
        If Not gEmitLateBindingCode Then
            If InStr(1, oTarget.CodeModule.Lines(1, oTarget.CodeModule.CountOfLines), "Set o" & ScriptCleanObjectName(THISAPP) & " = New ", vbTextCompare) > 0 Then
                oExtension.VBProject.References.AddFromFile(szLibPath)
                If Err.Number <> 0 Then
                    If Err.Number <> 32813 Then
                        jwMsgBox(aaMsg(3380, "Warning: Unable to add reference to ", False) & szLibPath & vbLf & Err.Description, True)
                    End If
                End If
                ' Saved = True marks the patched workbook as unchanged, so Excel does not ask to
                ' save these automatic edits when it closes.
                oExtension.Saved = True
            End If
        End If

        ' References listed on the workbook's Extensions sheet are added or repaired next, and the
        ' workbook is again marked as saved.
        Call ProcessExtensionReferences(oExtension)
        oExtension.Saved = True

        ' A workbook whose modExtensions has no "Sub RunExtension" is only opened, not run.
        If InStr(1, oTarget.CodeModule.Lines(1, oTarget.CodeModule.CountOfLines), "Sub RunExtension", vbTextCompare) = 0 Then
            ' just open the module and exit, not an extension
            xlScreenRefresh(True, False, False)
            Exit Sub
        End If

        ' Edit mode shows the workbook window and the VBA editor, then stops before the macro
        ' runs.
        If bEditExtension Then
            oExtension.Windows(1).Visible = True
            xlScreenRefresh(True, False, False)
            AddinModule.ExcelApp.VBE.MainWindow.Visible = True
            Exit Sub
        End If

        If fOpenedExtension Then
            oExtension.Windows(1).Visible = False
        End If

        xlScreenRefresh(True, False, False)

        If CBool(chkCloseOnRun.Checked) Then
            Me.Visible = False
        End If
        ' Returns to the user's workbook, sheet and selection so the macro works on them rather
        ' than on the extension.
        AddinModule.ExcelApp.Workbooks(sCurrWB).Sheets(sCurrSht).Activate()
        newrow.Select()
        xlSetFocus()
        ' Err.Clear drops errors skipped earlier, so the check after Run reports only a failure of
        ' the macro call itself.
        Err.Clear()

        ' Alerts are off only around the macro call. Under Resume Next, the line after Run still
        ' restores them if the call fails.
        AddinModule.ExcelApp.DisplayAlerts = False
        ' The macro name is always RunExtension, qualified by the quoted workbook name. A menu
        ' item's parameter is passed as its only argument.
        If szParm <> "" Then
            AddinModule.ExcelApp.Run("'" & oExtension.Name & "'!RunExtension", szParm)
        Else
            AddinModule.ExcelApp.Run("'" & oExtension.Name & "'!RunExtension")
        End If
        AddinModule.ExcelApp.DisplayAlerts = True

        If Err.Number <> 0 Then
            jwMsgBox(Err.Description, True)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Reads the workbook's Extensions sheet as a two-column table and handles each row whose first
    ''' cell starts with "reference" (any case) and whose second cell is not empty. If the sheet is
    ''' missing or UBound fails, the errors are skipped and n stays 0, so nothing happens.
    ''' </summary>
    Private Sub ProcessExtensionReferences(oWB As Excel.Workbook)
        Dim vRefs As Object
        Dim n, iRow As Integer

        On Error Resume Next
        vRefs = oWB.Sheets("Extensions").UsedRange.Value
        n = UBound(vRefs)
        If n <= 0 Then Exit Sub

        For iRow = 1 To n
            If InStr(1, vRefs(iRow, 1), "reference", vbTextCompare) = 1 Then
                If vRefs(iRow, 2) <> "" Then
                    Call ProcessExtensionReference(oWB, vRefs(iRow, 2))
                End If
            End If
        Next iRow
    End Sub


    ''' <summary>
    ''' Adds or repairs one reference described by a "|"-separated string. When the third part
    ''' starts with "{", it is a GUID, with major and minor versions in the fourth and fifth parts.
    ''' Otherwise the second part is the reference name and the third a file path that may contain
    ''' environment variables, e.g. "1|MyLib|%ProgramFiles%\MyLib\MyLib.tlb".
    ''' </summary>
    Private Sub ProcessExtensionReference(oWB As Excel.Workbook, Parm As String)
        Dim aParts() As String
        Dim dVer As Double
        Dim IsGUID As Boolean
        Dim GUID As String
        Dim MajorVersion, BuildVersion As Object
        Dim sRefLib As String
        Dim sRefPath As String
        Dim oRef As VBIDE.Reference

        On Error Resume Next

        aParts = ParseString(Parm, "|", 4)
        dVer = jwVal(aParts(0))
        IsGUID = aParts(2).StartsWith("{")

        If IsGUID Then
            GUID = aParts(2)
            MajorVersion = aParts(3)
            BuildVersion = aParts(4)

            ' An existing reference with the same GUID is kept if it works; a broken one is
            ' removed and re-added from the GUID. Either way, no second copy is added.
            For Each oRef In oWB.VBProject.References
                If oRef.Guid = GUID Then
                    If oRef.IsBroken Then
                        ' Remove and then add it back in to supply the System Path
                        oWB.VBProject.References.Remove(oRef)
                        oWB.VBProject.References.AddFromGuid(GUID, MajorVersion, BuildVersion)
                    End If
                    Exit Sub
                End If
            Next
            oWB.VBProject.References.AddFromGuid(GUID, MajorVersion, BuildVersion)
            If Err.Number <> 0 Then
                MsgBoxDebugPrint(Err.Description, vbExclamation, Nothing)
            End If
        Else
            sRefLib = aParts(1)
            sRefPath = aParts(2)
            ' Item raises an error when no reference has that name. Under Resume Next, oRef then
            ' stays Nothing and the file reference is added.
            oRef = oWB.VBProject.References.Item(sRefLib)
            If oRef IsNot Nothing Then
                If oRef.IsBroken Then
                    ' A broken reference is removed and then re-added from the path; a working one
                    ' is left alone.
                    oWB.VBProject.References.Remove(oRef)
                Else
                    Exit Sub
                End If
            End If
            oWB.VBProject.References.AddFromFile(ExpandEnvironmentString(sRefPath))
        End If
    End Sub

    Private Sub mnuRenameExtension_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenameExtension.Click
        Call RenameExtension()
    End Sub

    ''' <summary>
    ''' Renames the selected workbook and its .ini file. It prompts until the user gives a valid,
    ''' unused name or cancels with an empty entry. Only whole-workbook nodes qualify, not menu
    ''' items.
    ''' </summary>
    Public Sub RenameExtension()
        Dim oNode As TreeNode
        Dim sNewFile As String
        Dim sPath As String
        Dim sCurrFile As String
        Dim sFn As String
        Dim sName As String

        On Error Resume Next

        If TV.SelectedNode Is Nothing Then
            MsgBox("Please select an item")
            Exit Sub
        End If
        oNode = TV.SelectedNode
        If Not IsNodeExtension(oNode) Then Exit Sub
        If InStr(1, oNode.Name, "!", vbTextCompare) > 0 Then
            Exit Sub
        End If
        sPath = PathOf(oNode.Name)
        sCurrFile = oNode.Name
        sNewFile = ""
        ' sFn is the file's extension, used both to build the new name and to derive the .ini
        ' paths.
        sFn = FileExtensionOf(sCurrFile)
        sName = BaseFileNameOf(oNode.Name)
        Do
            sName = InputBox(aaMsg(3222, "Enter a new name for the extension", False), aaMsg(3223, "Rename Extension", False), sName)
            If sName = "" Then Exit Sub
            If isValidFileName(sName) = False Then
                Call jwMsgBox(aaMsg(3224, "Invalid characters detected. Do not specify a file extension or use any special characters in the name.", False), True)
            Else
                ' Example: renaming "C:\E\Sales.xlsm" to "Costs" gives "C:\E\Costs.xlsm", and the
                ' .ini rename then maps "C:\E\Sales.ini" to "C:\E\Costs.ini".
                sNewFile = PathAppend(sPath, sName & FileExtensionOf(oNode.Name), "", "")
                If isFile(sNewFile) Then
                    Call jwMsgBox(aaMsg(3225, "An extension by that name already exists.", False), True)
                Else
                    Exit Do
                End If
            End If
        Loop
        Rename(sCurrFile, sNewFile)
        If Err.Number <> 0 Then
            Call jwMsgBox(Err.Description, True)
        Else
            ' rename the matching .ini file too
            Rename(Replace(sCurrFile, sFn, ".ini"), Replace(sNewFile, sFn, ".ini"))
            ' Only the workbook Rename is checked, so a workbook without an .ini still counts as
            ' renamed. The node is updated in place without reloading the tree.
            oNode.Name = sNewFile
            oNode.Text = sName
        End If

    End Sub

    ''' <summary>
    ''' Renames the selected folder node's directory using the same prompt loop. It then reloads the
    ''' tree with CurrentKey set to the new path so the renamed folder stays selected. Extension
    ''' nodes are ignored.
    ''' </summary>
    Public Sub RenameFolder()
        Dim oNode As TreeNode
        Dim sNewFolder As String
        Dim sPath As String
        Dim sCurrFolder As String
        Dim sName As String

        On Error Resume Next

        If TV.SelectedNode Is Nothing Then
            MsgBox("Please select an item")
            Exit Sub
        End If
        oNode = TV.SelectedNode
        If IsNodeExtension(oNode) Then Exit Sub
        ' The default name is the folder's last path part, and the renamed folder stays in the
        ' same parent folder.
        sPath = PathOf(oNode.Name)
        sCurrFolder = oNode.Name
        sNewFolder = ""
        sName = BaseFileNameOf(oNode.Name)
        Do
            sName = InputBox(aaMsg(3226, "Enter a new name for the folder", False), aaMsg(3227, "Rename Folder", False), sName)
            If sName = "" Then Exit Sub
            If isValidFileName(sName) = False Then
                Call jwMsgBox(aaMsg(3224, "Invalid characters detected. Do not specify a file extension or use any special characters in the name.", False), True)
            Else
                sNewFolder = PathAppend(sPath, sName, "", "")
                If isFolder(sNewFolder) Then
                    Call jwMsgBox(aaMsg(3228, "A folder by that name already exists.", False), True)
                Else
                    Exit Do
                End If
            End If
        Loop
        Rename(sCurrFolder, sNewFolder)
        If Err.Number <> 0 Then
            Call jwMsgBox(Err.Description, True)
        Else
            oNode.Name = sNewFolder
            oNode.Text = sName
            CurrentKey = sNewFolder
            Call LoadTree()

        End If

    End Sub

    Private Sub mnuMoveExtension_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveExtension.Click
        Call MoveExtension()

    End Sub
    ''' <summary>
    ''' Moves the selected workbook, and every file sharing its base name, to a folder the user
    ''' chooses. For example, the mask "Sales.*" covers both Sales.xlsm and Sales.ini.
    ''' </summary>
    Private Sub MoveExtension()
        Dim oNode As TreeNode
        Dim sNewFolder As String
        Dim sPath As String
        Dim sMask As String

        On Error Resume Next

        If TV.SelectedNode Is Nothing Then
            MsgBox("Please select an item")
            Exit Sub
        End If
        oNode = TV.SelectedNode
        If Not IsNodeExtension(oNode) Then Exit Sub
        sPath = PathOf(oNode.Name)
        sMask = PathAppend(sPath, BaseFileNameOf(oNode.Name) & ".*", "", "")
        sNewFolder = SelectFolder(sPath, aaMsg(3229, "Select New Location", False))
        If sNewFolder = "" Then Exit Sub
        ' Clearing Err first means only a failure of the copy stops the move. The originals are
        ' deleted only after the copy succeeds.
        Err.Clear()
        MaskFileCopy(sMask, sNewFolder)
        If Err.Number <> 0 Then
            jwMsgBox(Err.Description, True)
            Exit Sub
        End If
        MaskFileDelete(sMask)
        ' The moved workbook's new path becomes CurrentKey so LoadTree selects it in its new
        ' place.
        CurrentKey = PathAppend(sNewFolder, FileNameOf(oNode.Name), "", "")
        Call LoadTree()

    End Sub
    Private Sub mnuDuplicateExtension_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDuplicateExtension.Click
        Call DuplicateExtension()
    End Sub

    ''' <summary>
    ''' Copies the selected workbook and its .ini under a new name in the same folder, then adds the
    ''' copy as a sibling node with menu items loaded from the copied .ini. The default name is
    ''' "Copy Of " plus the node text.
    ''' </summary>
    Private Sub DuplicateExtension()
        Dim oNode As TreeNode
        Dim sNewFile As String
        Dim sPath As String
        Dim sFnew As String
        Dim oParent As TreeNode
        Dim sMask As String
        Dim sOrig As String
        Dim newnode As TreeNode

        oNode = TV.SelectedNode
        If Not IsNodeExtension(oNode) Then Exit Sub
        sPath = PathOf(oNode.Name)
        oParent = oNode.Parent
        sMask = PathAppend(sPath, BaseFileNameOf(oNode.Name) & "*.*", "", "")
        sFnew = aaMsg(3381, "Copy Of ", False) & oNode.Text
        sNewFile = ""
        sOrig = oNode.Name
        Do
            sFnew = InputBox(aaMsg(3231, "Enter a name for the duplicated extension", False), aaMsg(3232, "Duplicate Extension", False), sFnew)
            If sFnew = "" Then Exit Sub
            If isValidFileName(sFnew) = False Then
                Call jwMsgBox(aaMsg(3224, "Invalid characters detected. Do not specify a file extension or use any special characters in the name.", False), True)
            Else
                ' The copy keeps the original's file extension, e.g. "Copy Of Sales" plus ".xlsm".
                sNewFile = PathAppend(sPath, sFnew & FileExtensionOf(sOrig), "", "")
                If isFile(sNewFile) Then
                    Call jwMsgBox(aaMsg(3225, "An extension by that name already exists.", False), True)
                Else
                    Exit Do
                End If
            End If
        Loop
        ' Copy errors are skipped from here on, so a missing .ini leaves the copy without menu
        ' items.
        On Error Resume Next
        FileCopy(sOrig, sNewFile)
        FileCopy(PathAppend(sPath, BaseFileNameOf(sOrig) & ".ini", "", ""), PathAppend(sPath, sFnew & ".ini", "", ""))
        newnode = oParent.Nodes.Add(sNewFile, sFnew)
        If isFile(PathAppend(sPath, sFnew & ".ini", "", "")) Then Call LoadSubItemsIntoTree(sNewFile, PathAppend(sPath, sFnew & ".ini", "", ""), newnode)
    End Sub

    Private Sub mnuDownloadExtensions_Click(sender As Object, e As EventArgs) Handles mnuDownloadExtensions.Click

        ' Opens the extensions web page, building the address from the resource variables.
        NetUtils.BrowseWeb(oResources.Variables("main").SubstituteVariables("%baseurl%/%prodname%/extensions"))

    End Sub

    ''' <summary>
    ''' Imports a .cab archive into a folder: the selected folder node, or the parent of a selected
    ''' workbook (the node itself when it is a root). Any error from the dialog or the import,
    ''' including the exception CabUnArc throws on a non-zero cabarc exit code, jumps to
    ''' NoFileSelect. The success message and the reload are then skipped.
    ''' </summary>
    Private Sub mnuImportExtensions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportExtensions.Click
        Dim oNode, pNode As TreeNode

        On Error Resume Next
        If TV.SelectedNode Is Nothing Then
            MsgBox("Please select an item")
            Exit Sub
        End If
        oNode = TV.SelectedNode
        If Not IsNodeExtension(oNode) Then
            pNode = oNode
        Else
            If oNode.Parent Is Nothing Then
                pNode = oNode
            Else
                pNode = oNode.Parent
            End If
        End If

        On Error GoTo NoFileSelect

        OpenFileDialog1.Title = aaMsg(3233, "Select Extension To Import", False)
        OpenFileDialog1.ShowReadOnly = False
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.Filter = aaMsg(3219, "Extensions", False) & " (*.cab)|*.cab"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Call ImportExtension(OpenFileDialog1.FileName, pNode.Name)
            Call jwMsgBox(aaMsg(3234, "Items imported successfully", False), True)
            Call LoadTree()
        End If
        Exit Sub
NoFileSelect:
    End Sub

    ''' <summary>
    ''' Both paths are wrapped in quotes because they go into a command line.
    ''' </summary>
    Private Sub ImportExtension(ByVal cabFile As String, ByVal dstPath As String)
        CabUnArc("""" & cabFile & """", """" & dstPath & """")
    End Sub

    Private Sub mnuExportExtensions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportExtensions.Click
        Call ExportExtension()
    End Sub

    ''' <summary>
    ''' Exports the selected item to a .cab file the user chooses, defaulting to the user folder. A
    ''' workbook or menu item exports every file starting with the workbook's base name; a folder
    ''' exports its whole tree with relative paths.
    ''' </summary>
    Private Sub ExportExtension()
        Dim oNode As TreeNode
        Dim sFile As String
        Dim sSrc As String
        Dim ID As Integer
        Dim sFn As String

        On Error Resume Next

        If TV.SelectedNode Is Nothing Then
            MsgBox("Please select an item")
            Exit Sub
        End If
        oNode = TV.SelectedNode
        If IsNodeExtension(oNode) Then
            sFn = oNode.Name
            ' For a menu-item key, the part from "!" onward is dropped, leaving the workbook path.
            ID = InStr(1, sFn, "!")
            If ID > 0 Then
                sFn = Mid(sFn, 1, ID - 1)
            End If
            sFile = PathAppend(UserFolder(), (BaseFileNameOf(sFn) & ".cab"), "", "")
            ' Example: "C:\E\Sales.xlsm" gives the mask "C:\E\Sales*.*" and the default file
            ' "Sales.cab" in the user folder.
            sFn = PathAppend(PathOf(sFn), (BaseFileNameOf(sFn) & "*.*"), "", "")
            sSrc = UserFolder()
            sFile = GetDestination(sFile)
            If sFile <> "" Then
                Call CabArc("""" & sFn & """", """" & sFile & """", sSrc, False)
                jwMsgBox(aaMsg(3382, "Items exported to ", False) & FileNameOf(sFile), True)
            End If
        Else
            Dim iPos As Integer

            iPos = InStr(1, oNode.Name, "\Extensions", vbTextCompare)
            sFn = "*.*"
            sFile = PathAppend(UserFolder(), "Extensions.cab", "", "")
            sFile = GetDestination(sFile)
            ' The folder itself is the working directory, so "*.*" with recursion stores paths
            ' relative to it.
            sSrc = oNode.Name
            If sFile <> "" Then
                Call CabArc("""" & sFn & """", """" & sFile & """", sSrc, True)
                jwMsgBox(aaMsg(3382, "Items exported to ", False) & FileNameOf(sFile), True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the chosen file name, or an empty string when the dialog is cancelled or fails;
    ''' callers treat an empty result as cancel. The dialog asks before overwriting an existing
    ''' file.
    ''' </summary>
    Private Function GetDestination(dflt As String) As String
        Dim sResult As String
        sResult = ""
        On Error GoTo NoFileSelect
        SaveFileDialog1.FileName = dflt
        SaveFileDialog1.Title = aaMsg(3236, "Save Exported Extension As", False)
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.Filter = aaMsg(3219, "Extensions", False) + " (*.cab)|*.cab"
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Return SaveFileDialog1.FileName
        Else
            Return (sResult)
        End If
        Exit Function
NoFileSelect:
        Return (sResult)

    End Function

    ''' <summary>
    ''' Builds a cabarc command in which N creates a new cabinet from src. With bRecurse, -r adds
    ''' subfolders and -p keeps their paths. fldr is the working directory, so relative masks
    ''' resolve there.
    ''' </summary>
    Private Sub CabArc(src As String, dst As String, fldr As String, Optional bRecurse As Boolean = False)
        Dim arg As String
        Dim szCmd As String

        szCmd = PathAppend(AppPath, "cabarc.exe", "", "")
        If bRecurse Then
            arg = "-p -r N " & dst & " " & src
        Else
            arg = "N " & dst & " " & src
        End If
        ' Any existing archive is erased first, since the save dialog has already confirmed the
        ' overwrite.
        EraseFile(dst)
        ' ShellExecute with show flag 0 starts cabarc hidden and returns without waiting for it to
        ' finish.
        x3264.ShellExecute(0, "open", szCmd, arg, fldr, 0)

    End Sub
    ''' <summary>
    ''' Extracts every file of the quoted archive src into dst1 using cabarc's X command. The -o
    ''' option overwrites without asking, and -p -r restore the stored folder layout.
    ''' </summary>
    Private Sub CabUnArc(src As String, dst1 As String)
        Dim dst, arg As String
        Dim szCmd As String

        dst = dst1
        szCmd = PathAppend(AppPath, "cabarc.exe", "", "")
        arg = "-o -p -r X " & src & " *.* " & dst & "\"
        ' The import waits for cabarc to finish, and a failed run raises an error so the caller
        ' reports no success.
        Dim oProc As Process = Process.Start(New ProcessStartInfo(szCmd, arg) With {.WorkingDirectory = dst.Trim(""""c), .WindowStyle = ProcessWindowStyle.Hidden})
        oProc.WaitForExit()
        If oProc.ExitCode <> 0 Then Throw New ApplicationException("cabarc.exe exit code " & oProc.ExitCode)

    End Sub

    ''' <summary>
    ''' Creates a new extension from a template. It picks the target folder the same way NewFolder
    ''' does, asks for the template and a unique name, copies the template there as an .xls file,
    ''' and adds and selects its node. It then goes through mnuEditExtension_Click with
    ''' bNewExtension set, so RunExtension renames the placeholders and opens the VBA editor.
    ''' </summary>
    Private Sub mnuNewExtension_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewExtension.Click
        Dim oNode As TreeNode
        Dim sNewFile As String
        Dim sPath As String
        Dim sFtempl As String
        Dim oParentNode As TreeNode
        Dim sFnew As String
        Dim sDflt As String
        Dim newnode As TreeNode

        oNode = TV.SelectedNode
        If IsNodeExtension(oNode) Then
            sPath = PathOf(oNode.Name)
            oParentNode = oNode.Parent
        Else
            sPath = oNode.Name
            oParentNode = oNode
        End If
        sDflt = aaMsg(3237, "New Extension", False)
        sFnew = sDflt
        sFtempl = GetNewExtensionType()
        If sFtempl = "" Then Exit Sub
        sNewFile = ""
        Do
            sFnew = InputBox(aaMsg(3238, "Enter a name for the new extension", False), aaMsg(3237, "New Extension", False), sFnew)
            If sFnew = "" Then Exit Sub
            If isValidFileName(sFnew) = False Then
                Call jwMsgBox(aaMsg(3224, "Invalid characters detected. Do not specify a file extension or use any special characters in the name.", False), True)
            Else
                sNewFile = PathAppend(sPath, sFnew & ".xls", "", "")
                If isFile(sNewFile) Then
                    Call jwMsgBox(aaMsg(3225, "An extension by that name already exists.", False), True)
                Else
                    Exit Do
                End If
            End If
        Loop
        On Error Resume Next
        FileCopy(PathAppend(AppPath, sFtempl, "", ""), sNewFile)
        newnode = oParentNode.Nodes.Add(sNewFile, sFnew)
        TV.SelectedNode = newnode
        bNewExtension = True
        ' The object-safe form of the name is what replaces "ExtensionName" inside the project.
        newExtensionName = ScriptCleanObjectName(sFnew)
        Call mnuEditExtension_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Finds the templates named ExtensionTemplate*.xl* in the add-in folder. Dir is walked twice:
    ''' once to count the files, then again to fill the list. A single template is returned without
    ''' asking; otherwise the user picks one, and an empty result makes the caller stop.
    ''' </summary>
    Private Function GetNewExtensionType() As String
        Dim sFile As String
        Dim iFiles As Integer
        Dim iFile As Integer
        Dim sArr As Array
        Dim sFname As String

        sFile = Dir(PathAppend(AppPath, "ExtensionTemplate*.xl*", "", ""))

        iFiles = 0
        Do Until sFile = ""
            iFiles += 1
            sFile = Dir()
        Loop
        sFile = Dir(PathAppend(AppPath, "ExtensionTemplate*.xl*", "", ""))
        If iFiles = 1 Then
            sFname = sFile
        Else
            sArr = xlCreateRangeArray(iFiles, 0)
            iFile = 1
            Do Until sFile = ""
                sArr(iFile) = sFile
                iFile += 1
                sFile = Dir()
            Loop
            sFname = SelectList(aaMsg(3239, "Select Extension Type", False), sArr)
        End If
        Return (sFname)
    End Function

    ''' <summary>
    ''' With a workbook, only that workbook's node text is reset to its plain name, with the open
    ''' state forced off and no reload. Without a workbook, the whole tree is rebuilt.
    ''' </summary>
    Public Sub RefreshTree(Optional oWb As Excel.Workbook = Nothing)
        If Not oWb Is Nothing Then
            Call UpdateNodeOpenStatus(oWb, True)
        Else
            Call LoadTree()
        End If
    End Sub

    ''' <summary>
    ''' Sets a workbook node's text to its base name, adding " (Open)" when the workbook is open and
    ''' bForceClose is False, e.g. "Sales (Open)". The node is the one whose key equals
    ''' oWb.FullName, searching roots first and then all levels; if none is found, nothing changes.
    ''' When oWb is Nothing, the selected node is used. A menu item is replaced by its workbook
    ''' parent.
    ''' </summary>
    Private Sub UpdateNodeOpenStatus(Optional oWb As Excel.Workbook = Nothing, Optional bForceClose As Boolean = False)
        Dim ext As String = ""
        Dim sCmd As String = ""
        Dim sParam As String = ""
        Dim iNode As Integer
        Dim oNode As TreeNode = Nothing
        Dim sOpen As String = ""


        If oWb IsNot Nothing Then
            Dim fFound As Boolean = False

            For iNode = 1 To TV.Nodes.Count
                oNode = TV.Nodes(iNode - 1)
                If oNode.Name = oWb.FullName Then
                    fFound = True
                    Exit For
                End If
            Next
            If Not fFound Then
                Dim aFound() As TreeNode = TV.Nodes.Find(oWb.FullName, True)
                If aFound.Length = 0 Then Exit Sub
                oNode = aFound(0)
            End If
        Else
            oNode = TV.SelectedNode
        End If

        If InStr(1, oNode.Name, "!", vbTextCompare) > 0 Then oNode = oNode.Parent
        ' With this argument order, sCmd receives the workbook path.
        Call ParseNodeCmd(oNode.Name, ext, sCmd, sParam)
        If IsNodeExtension(oNode) Then
            If bForceClose Then
                sOpen = ""
            Else
                If xlIsWorkbookOpen(FileNameOf(sCmd), PathOf(sCmd)) Then
                    sOpen = " " & aaMsg(3240, "(Open)", False)
                Else
                    sOpen = ""
                End If
            End If
            oNode.Text = BaseFileNameOf(sCmd) & sOpen
        End If
    End Sub

    ''' <summary>
    ''' Splits a node key at "!" into workbook path (fil) and command. Example:
    ''' "C:\E\Sales.xls!ShowTotals 5" gives fil "C:\E\Sales.xls", Cmd "ShowTotals" and Param "5".
    ''' Without a command, Cmd is the base file name stripped of spaces, -, +, parentheses and
    ''' brackets, so "My-Report (v2).xls" gives "MyReportv2". Callers differ in which of their
    ''' variables they pass as Cmd and fil.
    ''' </summary>
    Private Sub ParseNodeCmd(ByVal ext As String, ByRef Cmd As String, ByRef fil As String, ByRef Param As String)
        Dim sMethod As String = ""

        SplitNVP(ext, "!", fil, Cmd)
        ' When the split yields no file part, the whole key is taken as the file.
        If fil = "" Then fil = ext
        If Cmd = "" Then
            ' build an acceptable method name from the filename
            Cmd = Replace(BaseFileNameOf(fil), " ", "")
            Cmd = Replace(Cmd, "-", "")
            Cmd = Replace(Cmd, "+", "")
            Cmd = Replace(Cmd, "(", "")
            Cmd = Replace(Cmd, ")", "")
            Cmd = Replace(Cmd, "[", "")
            Cmd = Replace(Cmd, "]", "")
        Else
            ' A command line is split at its space into method and parameter. If no method part
            ' results, Cmd stays the whole command line.
            SplitNVP(Cmd, " ", sMethod, Param)

            If sMethod <> "" Then Cmd = sMethod
        End If

    End Sub


    ''' <summary>
    ''' Click follows TV_MouseDown, which has already selected the node under the pointer, so the
    ''' buttons match the clicked node.
    ''' </summary>
    Private Sub TV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TV.Click
        Call EnableButtons()
    End Sub

    Private Sub TV_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TV.KeyUp
        ' F5 reloads the tree from disk.
        If e.KeyCode = Keys.F5 Then
            Call LoadTree()
        End If
    End Sub

    ''' <summary>
    ''' Closes the selected extension's workbook in Excel and resets its node text. Setting Saved =
    ''' True first lets Close discard changes, including RunExtension's patches, without a save
    ''' prompt.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Dim oNode As TreeNode
        Dim sCmd As String
        Dim sParam As String
        Dim sFName As String = ""

        sCmd = ""
        sParam = ""
        oNode = TV.SelectedNode
        If oNode IsNot Nothing Then
            Call ParseNodeCmd(oNode.Name, sFName, sCmd, sParam)
            If IsNodeExtension(oNode) Then
                If xlIsWorkbookOpen(FileNameOf(sCmd), PathOf(sCmd)) Then
                    AddinModule.ExcelApp.Workbooks(FileNameOf(sCmd)).Saved = True
                    AddinModule.ExcelApp.Workbooks(FileNameOf(sCmd)).Close()
                End If
                oNode.Text = BaseFileNameOf(sCmd)
            End If
        End If
        Call EnableButtons()

    End Sub

    Private Sub mnuBrowseFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBrowseFolders.Click
        Call BrowseFolder()
    End Sub

    Private Sub mnuDeleteExtension_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteExtension.Click
        Call DeleteExtension()
    End Sub

    ''' <summary>
    ''' Opens in the shell the selected folder, or the folder holding a selected workbook or menu
    ''' item.
    ''' </summary>
    Private Sub BrowseFolder()
        Dim oNode As TreeNode
        Dim sFolder As String

        On Error Resume Next

        If TV.SelectedNode Is Nothing Then
            MsgBox("Please select an item")
            Exit Sub
        End If
        oNode = TV.SelectedNode
        If IsNodeExtension(oNode) Then
            sFolder = PathOf(oNode.Name)
        Else
            sFolder = oNode.Name
        End If
        Call modDeclares32.ShellExecute(0, "open", sFolder, "", "", vbNormalFocus)
    End Sub

    ''' <summary>
    ''' Deletes the selected workbook and its same-named .ini after confirmation, then removes the
    ''' node; menu items are ignored. If the workbook cannot be deleted, the .ini is left in place.
    ''' A missing .ini is passed over under Resume Next.
    ''' </summary>
    Public Sub DeleteExtension()
        Dim oNode As TreeNode

        On Error Resume Next
        If TV.SelectedNode Is Nothing Then
            MsgBox("Please select an item")
            Exit Sub
        End If
        oNode = TV.SelectedNode
        If (IsNodeExtension(oNode) And (InStr(1, oNode.Name, "!", vbTextCompare) = 0)) Then
            If MsgBox(aaMsg(3383, "Are you sure you would like to delete ", False) & FileNameOf(oNode.Name), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, aaMsg(3242, "Confirm Deletion", False)) = MsgBoxResult.Yes Then
                Kill(oNode.Name)
                If Err.Number <> 0 Then
                    jwMsgBox(Err.Description, True)
                    Exit Sub
                End If
                Kill(PathAppend(PathOf(oNode.Name), BaseFileNameOf(oNode.Name) & ".ini", "", ""))
                TV.Nodes.Remove(oNode)
            End If
        End If
    End Sub

    Private Sub mnuNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewFolder.Click
        Call NewFolder()
    End Sub

    ''' <summary>
    ''' Creates a subfolder in the selected folder, or beside a selected workbook. It prompts until
    ''' a valid, unused name is given or the entry is empty, then adds the new node without
    ''' reloading the tree.
    ''' </summary>
    Private Sub NewFolder()
        Dim oNode As TreeNode
        Dim sNewFolder As String
        Dim sPath As String
        Dim sFnew As String
        Dim sDflt As String
        Dim oParentNode As TreeNode
        Dim newnode As TreeNode

        oNode = TV.SelectedNode
        If IsNodeExtension(oNode) Then
            sPath = PathOf(oNode.Name)
            oParentNode = oNode.Parent
        Else
            sPath = oNode.Name
            oParentNode = oNode
        End If
        sDflt = aaMsg(3243, "New Folder", False)
        sFnew = sDflt
        sNewFolder = ""
        Do
            sFnew = InputBox(aaMsg(3244, "Enter a name for the new folder", False), aaMsg(3245, "New Extension Folder", False), sFnew)
            If sFnew = "" Then Exit Sub
            If isValidFileName(sFnew) = False Then
                Call jwMsgBox(aaMsg(3224, "Invalid characters detected. Do not specify a file extension or use any special characters in the name.", False), True)
            Else
                sNewFolder = PathAppend(sPath, sFnew, "", "")
                If isFolder(sNewFolder) Then
                    Call jwMsgBox(aaMsg(3228, "A folder by that name already exists.", False), True)
                Else
                    Exit Do
                End If
            End If
        Loop
        On Error Resume Next
        MkDir(sNewFolder)
        newnode = oParentNode.Nodes.Add(sNewFolder, sFnew)
    End Sub

    Private Sub mnuRefreshExtensions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefreshExtensions.Click
        Call LoadTree()
    End Sub

    ''' <summary>
    ''' Selecting on mouse down means a right-click also selects the node under the pointer, and
    ''' clicking empty space clears the selection.
    ''' </summary>
    Private Sub TV_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TV.MouseDown
        Dim Node As TreeNode

        ' Select the clicked node
        Node = TV.GetNodeAt(e.X, e.Y)
        TV.SelectedNode = Node
    End Sub
End Class
