Friend Class frmShortcuts
    Private Const SettingsType As String = "frmShortcuts"
    Private Params As String
    Private Captions As String
    Private IgnoreNodeClick As Boolean
    Private RightNodeClick As Boolean
    Private RightNodeClickX As Integer
    Private RightNodeClickY As Integer
    Private ParentWindow As Integer
    Private ImInitialized As Boolean = False
    Private Initializing As Boolean = True
    '
    ' INITIALIZE
    '
    Public Function Initialize() As Boolean

        ' Repeat calls do nothing. FormClosing clears this flag so the next open reloads the tree
        ' and settings.
        If ImInitialized Then Return True
        '
        ' If initialize failed bail
        '
        If Not adFormInitialize(Me, False) Then Return False
        RestoreFormPosition(Me, True)
        If Not frmWhiteLabel Is Nothing Then
            Me.ImageList1.Images.Add("root", frmWhiteLabel.Icon)
        Else
            Me.ImageList1.Images.Add("root", Me.Icon)
        End If

        LoadTree(oResources.Menus(1))
        With Me
            ' Setting Checked raises the CheckedChanged handlers, which save the same value back
            ' and set TopMost.
            .chkAlwaysOnTop.Checked = xlaGetSettingChecked("Settings", "ShortcutsAlwaysOnTop", True)
            .chkAutoShrink.Checked = xlaGetSettingChecked("Settings", "ShortcutsAutoShrink", False)
            .TopMost = .chkAlwaysOnTop.Checked
        End With
        '
        ' We have initialized
        '
        ImInitialized = True
        Initializing = False
        Return True
    End Function
#Region "FORM HANDLERS"
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Always save last position
        '
        SaveFormPosition(Me, True)
        xlaSaveSettingChecked("Settings", "ShortcutsAlwaysOnTop", Me.chkAlwaysOnTop.Checked)
        xlaSaveSetting("Settings", "ShortcutsAutoShrink", Me.chkAutoShrink.Checked)

        ' The menu checkbox and ribbon control are refreshed after the flag is cleared, so both
        ' show the window as closed.
        bShortcutsOpen = False
        oResources.UpdateCheckboxMenus()
        oAddin.InvalidateRibbonControl("adShortcutsCheckbox")
        ImInitialized = False
    End Sub

    Private Sub frmShortcuts_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.Shown
        '
        ' If form shrunk to zero - bail
        '
        If Me.WindowState = FormWindowState.Minimized Then
            Return
        End If
        '
        ' Don't let form shrink too small
        '
        If Me.Height <= 180 Then Exit Sub
        If Me.Width <= 220 Then Exit Sub
        '
        ' Lay out form
        With Me
            ' Worked example at the designed size (351x421 client): GroupBox1 is 351-2*12=327 wide
            ' and 421-70-3*4=339 high. GroupBox2 then sits at 4+339+4=347.
            .GroupBox1.Width = .ClientSize.Width - .GroupBox1.Left * 2
            .GroupBox1.Height = .ClientSize.Height - .GroupBox2.Height - .GroupBox1.Top * 3
            .TreeView1.Width = .GroupBox1.ClientSize.Width - .TreeView1.Left * 2
            ' With TreeView1.Top at 16, this leaves 24 pixels, and the result is rounded into the
            ' Integer Height.
            .TreeView1.Height = .GroupBox1.ClientSize.Height - .TreeView1.Top * 1.5
            .GroupBox2.Width = .GroupBox1.Width
            .GroupBox2.Top = .GroupBox1.Top + .GroupBox1.Height + .GroupBox1.Top
        End With

    End Sub
#End Region
#Region "LOAD TREE"
    '
    ' LOAD TREE
    '
    Private Sub LoadTree(ByVal Menu As clsMenu)

        Dim i As Integer
        Dim oNode As Windows.Forms.TreeNode
        Dim s As String
        Dim nItem As Integer
        Dim oMenuItem As clsMenuItem
        '
        ' Index menu items
        '
        Menu.IndexItems()
        '
        ' Now add each item to tree
        '
        'The TreeView is hidden while loading to avoid flickering.
        Me.TreeView1.Visible = False
        Me.TreeView1.Nodes.Clear()
        Dim oNodeRoot As Windows.Forms.TreeNode = Me.TreeView1.Nodes.Add(THISAPP, THISAPP)
        For i = 1 To Menu.nTopLevelItems - 1
            '
            ' Get item to add
            '
            oMenuItem = Menu.MenuItems(Menu.TopLevelItems(i))
            s = oMenuItem.Caption
            '
            ' Get caption - convert "&" to "@@@" get rid
            ' of remaining chars and convert back.
            '
            s = Replace(s, "&&", "@@@")
            ' A single "&" marks a menu accelerator and "&&" is a literal ampersand. For example,
            ' "&Save && Exit" becomes "Save & Exit".
            s = Replace(s, "&", "")
            s = Replace(s, "@@@", "&")
            '
            ' Add top level item to tree, then recursive
            ' add sub-menu items
            '
            oNode = oNodeRoot.Nodes.Add("item" & Menu.TopLevelItems(i), s)
            oNode.Tag = oMenuItem.Param
            ' EnsureVisible expands every ancestor of the node, so the tree ends up fully
            ' expanded.
            oNode.EnsureVisible()
            LoadTreeMenu(Menu, Menu.TopLevelItems(i), oNode)
        Next
        ' This scrolls back up to the root after the expansion above has scrolled down.
        oNodeRoot.EnsureVisible()
        'The TreeView needs to have its Visible set to True after loading.
        Me.TreeView1.Visible = True

    End Sub
#End Region
#Region "LOAD TREE MENU"
    '
    ' LOAD TREE MENU
    '
    Private Sub LoadTreeMenu(ByVal Menu As clsMenu, _
                             ByVal Item As Integer, _
                             ByVal parentNode As Windows.Forms.TreeNode)

        Dim oNode As Windows.Forms.TreeNode
        Dim i As Integer
        Dim nItem As Integer
        Dim s As String
        Dim oMenuItem As clsMenuItem
        Dim oParentItem As clsMenuItem

        oParentItem = Menu.MenuItems(Item)

        For i = 1 To oParentItem.nChildren
            '
            ' Get item
            '
            nItem = oParentItem.ChildItems(i)
            oMenuItem = Menu.MenuItems(nItem)
            '
            ' Fix caption
            '
            s = oMenuItem.Caption

            ' Don't add top audit for white label
            If InStr(1, s, "top audit", CompareMethod.Text) > 0 And Not frmWhiteLabel Is Nothing Then
                Continue For
            End If

            s = Replace(s, "&&", "@@@")
            s = Replace(s, "&", "")
            s = Replace(s, "@@@", "&")
            ' ChrW(8230) is the single ellipsis character. It is spelled out as three dots for the
            ' tree text.
            s = Replace(s, ChrW(8230), "...")
            '
            ' If Popup then Recurse
            '
            If oMenuItem.bPopup Then
                '
                ' ..A popup node
                '
                oNode = parentNode.Nodes.Add("item" & nItem, s)
                '
                ' Associate with menu item and save command
                '
                oNode.Tag = oMenuItem.Param
                oNode.EnsureVisible()
                LoadTreeMenu(Menu, nItem, oNode)

            Else
                'NOT POPUP - SMILEY FACE SAYS ADD ITEM!
                oNode = parentNode.Nodes.Add("item" & nItem, s)
                '
                ' Associate with menu item and save command
                '
                oNode.Tag = oMenuItem.Param
                oNode.EnsureVisible()
            End If
        Next
    End Sub
#End Region
#Region "NODE CLICK ROUTINES"
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        Call Dispatch()
    End Sub
    '
    ' TREE VIEW KEYPRESS
    '
    Private Sub TreeView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TreeView1.KeyPress
        ' Chr(13) is Enter. Marking it handled stops the TreeView from processing the key any
        ' further.
        If e.KeyChar = Chr(13) Then
            Call Dispatch()
            e.Handled = True
        End If

    End Sub
#End Region
#Region "MESC ROUTINES"
    '
    ' SHRINK FORM TO ZERO (MINIMIZE)
    '
    Private Sub Shrink()
        Me.WindowState = FormWindowState.Minimized
    End Sub


#End Region
    '
    ' DISPATCH
    '
    Private Sub Dispatch()
        Dim oNode As Windows.Forms.TreeNode
        '
        ' Get current node, if no tag then leave
        '
        oNode = Me.TreeView1.SelectedNode
        ' The root node has no Tag, and VB compares Nothing equal to "", so it is ignored here
        ' along with popup entries. Only tagged commands are dispatched.
        If oNode.Tag = "" Or oNode.Tag = "popup" Then Return
        '
        ' If want to shrink then do it.
        '
        If Me.chkAutoShrink.Checked Then Shrink()
        '
        ' Do it and do not close form when closing instance
        xlAddinDispatch(oNode.Tag, oNode.Text, True, True)
    End Sub

    Private Sub chkAutoShrink_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoShrink.CheckedChanged

        xlaSaveSettingChecked("Settings", "ShortcutsAutoShrink", Me.chkAutoShrink.Checked)
    End Sub

    Private Sub chkAlwaysOnTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlwaysOnTop.CheckedChanged
        xlaSaveSettingChecked("Settings", "ShortcutsAlwaysOnTop", Me.chkAlwaysOnTop.Checked)
        Me.TopMost = Me.chkAlwaysOnTop.Checked
    End Sub
End Class
