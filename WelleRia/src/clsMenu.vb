' Builds Office command bar menus and toolbars from a menu definition, read either from a
' sectioned text buffer (Load5) or from database tables (Load), and keeps the definition and the
' live controls in step. Loading parses the anchor string into a target bar, an optional sub-menu
' and an insert-before caption, then appends one clsMenuItem per non-comment line, linking each to
' the nearest earlier item of lower level. Attach later walks the items in that same order, so
' each parent's popup control exists before its children look it up. IndexItems turns the parent
' links into child index arrays. The Add and Remove helpers edit barRef directly.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Core
''' <summary>
''' One menu definition. Item 1 of MenuItems is the top-level entry and the rest follow in
''' definition order. Load or Load5 fill the collection, Attach builds the command bar controls, and
''' Clear removes them. Every control created here gets the tag "WelleRia5MenuTag" so later passes
''' can tell it from controls added elsewhere.
''' </summary>
Friend Class clsMenu
	
	''' <summary>
	''' Menu name given to Load or Load5; Attach compares it with a few fixed names, and it also
	''' goes into the "check," parameter of check items.
	''' </summary>
	Public name As String
	''' <summary>
	''' Number of items added by the last Load or Load5. Attach walks indexes 2 to Count, so items
	''' appended later by AddPopupToMenuItem or AddButtonToMenuItem are not attached again.
	''' </summary>
	Public Count As Integer

	''' <summary>
	''' Keyed by each item's name, so lookups by name and by 1-based position both work, and adding
	''' a second item with the same name raises an error.
	''' </summary>
	Public MenuItems As New Collection
    Private ItemText As Object
    Public Text As Object


    ''' <summary>
    ''' Caption of the first definition line after variable substitution; unlike Item 1's caption,
    ''' it never has its accelerator stripped.
    ''' </summary>
    Public TopLevelMenuName As String
    ''' <summary>
    ''' Name of the command bar to attach to, with any insert-before and sub-menu parts cut off and
    ''' a leading "toolbar" prefix removed.
    ''' </summary>
    Public AnchorMenu As String
    ''' <summary>
    ''' Caption of a control on AnchorMenu whose own command bar receives the menu instead; empty
    ''' means the bar itself.
    ''' </summary>
    Public AnchorSubMenu As String

    ''' <summary>
    ''' Filled by IndexItems with the positions of level-1 popups, starting at index 1; element 0 is
    ''' left unused.
    ''' </summary>
    Public TopLevelItems() As Integer
    Public nTopLevelItems As Integer

    ''' <summary>
    ''' Command bar that Attach resolved or created. AddPopup, AddButton and the Remove helpers act
    ''' on it, so Attach must run before them.
    ''' </summary>
    Public barRef As CommandBar


    ''' <summary>
    ''' First button and first combo box that Attach handled; Clear sets both back to Nothing.
    ''' </summary>
    Public btnRef As CommandBarButton
    Public cmbRef As CommandBarComboBox

    ''' <summary>
    ''' True when the anchor began with "toolbar". Attach then uses a whole toolbar, which a
    ''' registry setting can turn off.
    ''' </summary>
    Public bToolbar As Boolean
    ''' <summary>
    ''' Set to False on entry to Attach and to True only once it reaches one of its ends. It stays
    ''' False when Attach exits early for a newer Excel menu bar or a disabled toolbar.
    ''' </summary>
    Public bAttached As Boolean
    ''' <summary>
    ''' Caption of the control the top-level popup is placed before. nInsertBeforeCaption is that
    ''' control's 1-based position, which Attach computes.
    ''' </summary>
    Private InsertBeforeCaption As String
    Private nInsertBeforeCaption As Integer

    ''' <summary>
    ''' Item 1 is kept and only its child count is reset, so the menu can be filled again without a
    ''' new top-level entry.
    ''' </summary>
    Public Sub Clear(Optional ByVal bDetach As Boolean = True)
        Dim Item As clsMenuItem
        Dim i As Integer
        ' The bound is fixed when the loop starts, and each pass removes whatever is now at
        ' position 2. With 5 items, the loop runs 4 times and leaves only item 1.
        For i = 2 To MenuItems.Count
            Item = MenuItems.Item(2)
            ' Pass False when the controls are already gone or must stay, and only the collection
            ' should be emptied.
            If bDetach Then
                Item.Delete()
            End If

            MenuItems.Remove(2)
        Next

        btnRef = Nothing
        cmbRef = Nothing

        Item = MenuItems.Item(1) ' top level item, bypass delete
        Item.nChildren = 0

    End Sub

    ''' <summary>
    ''' A Collection lookup by a missing key raises an error. Resume Next turns that error into a
    ''' False result instead of an exception.
    ''' </summary>
    Public Function IsMenuItem(ByVal nm As String) As Boolean

        On Error Resume Next

        Dim xyz As clsMenuItem
        xyz = MenuItems.Item(nm)
        If Err.Number <> 0 Then
            IsMenuItem = False
        Else
            IsMenuItem = True
        End If

        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Does nothing when the name is unknown or the item is not a popup.
    ''' </summary>
    Public Sub ClearPopup(ByVal nm As String)

        On Error Resume Next

        Dim Item As clsMenuItem
        Dim xyz As clsMenuItem
        xyz = MenuItems.Item(nm)
        If Err.Number <> 0 Then
            Exit Sub
        End If

        On Error GoTo 0

        If xyz.bPopup = False Then
            Exit Sub
        End If

        ' Matches only items whose direct parent has this name. Each match loses its control, its
        ' entry in MenuItems and one from the parent's nChildren.
        For Each Item In MenuItems
            If (Item.ParentMenuItem IsNot Nothing) Then
                If Item.ParentMenuItem.name = xyz.name Then
                    Item.Delete()
                    xyz.nChildren = xyz.nChildren - 1
                    MenuItems.Remove(Item.name)
                End If
            End If
        Next

        On Error GoTo 0

    End Sub


    ''' <summary>
    ''' Adds a popup under an existing popup item and returns it, or returns Nothing when add2 is
    ''' not a popup.
    ''' </summary>
    Public Function AddPopupToMenuItem(ByVal add2 As clsMenuItem, ByVal nm As String) As clsMenuItem
        AddPopupToMenuItem = Nothing
        Dim nmx As String
        Dim i As Integer
        If add2.bPopup = False Then
            Exit Function
        End If

        Dim l As Integer
        l = MenuItems.Count + 1
        Dim NewItem As New clsMenuItem
        NewItem.Caption = nm
        NewItem.Param = "popup"
        NewItem.FaceID = 0
        ' The global counter makes each generated key unique, for example "temppopup7" and then
        ' "temppopup8", so MenuItems.Add does not hit a duplicate key.
        gMenuCounter = gMenuCounter + 1

        nmx = "temppopup" & gMenuCounter
        NewItem.name = nmx
        NewItem.bCheck = False
        NewItem.Level = add2.Level + 1

        NewItem.ParentMenuItem = add2
        add2.nChildren = add2.nChildren + 1
        NewItem.Menu = Me
        NewItem.bSepar = False
        NewItem.bCombo = False
        NewItem.bButton = False
        NewItem.bPopup = True
        NewItem.btnRef = Nothing
        NewItem.cmbRef = Nothing
        MenuItems.Add(NewItem, NewItem.name)

        On Error Resume Next
        ' An existing control with the same caption is reused. Only when that lookup raises is a
        ' new temporary control added, which Office drops when the application closes.
        NewItem.popRef = add2.popRef.Controls(NewItem.Caption)
        If Err.Number <> 0 Then
            NewItem.popRef = add2.popRef.Controls.Add(MsoControlType.msoControlPopup, , , , True)
        End If
        NewItem.popRef.Caption = NewItem.Caption
        NewItem.popRef.Tag = "WelleRia5MenuTag"
        NewItem.popRef.Parameter = NewItem.Param
        NewItem.popRef.BeginGroup = NewItem.bSepar

        AddPopupToMenuItem = NewItem
    End Function

    ''' <summary>
    ''' Adds a button under the popup add2 and creates its control immediately. A leading "-" on
    ''' Caption is removed and starts a new group with a separator line.
    ''' </summary>
    Public Sub AddButtonToMenuItem(ByVal add2 As clsMenuItem, ByVal Caption As String, ByVal Parm As String)
        Dim NewItem As New clsMenuItem
        Dim nmx, cptx As String
        Dim i As Integer
        ' For example, "-Export" gives the caption "Export" with a group separator drawn above it.
        If Mid(Caption, 1, 1) = "-" Then
            cptx = Mid(Caption, 2)
            NewItem.bSepar = True
        Else
            cptx = Caption
            NewItem.bSepar = False
        End If
        NewItem.Caption = cptx
        NewItem.Param = Parm
        NewItem.FaceID = 0
        gMenuCounter = gMenuCounter + 1

        nmx = "tempbutton" & gMenuCounter

        NewItem.name = nmx
        NewItem.bCheck = False
        NewItem.Level = add2.Level + 1
        NewItem.ParentMenuItem = add2
        add2.nChildren = add2.nChildren + 1
        NewItem.Menu = Me
        NewItem.bCombo = False
        NewItem.bButton = True
        NewItem.bPopup = False
        NewItem.popRef = Nothing
        NewItem.cmbRef = Nothing
        MenuItems.Add(NewItem, NewItem.name)
        On Error Resume Next
        ' As with popups, a control with the same caption under add2 is reused, and a new
        ' temporary button is added only if that lookup fails. Existing tags are overwritten.
        NewItem.btnRef = add2.popRef.Controls(NewItem.Caption)
        If Err.Number <> 0 Then
            NewItem.btnRef = add2.popRef.Controls.Add(MsoControlType.msoControlButton, , , , True)
        End If
        NewItem.btnRef.Caption = NewItem.Caption
        NewItem.btnRef.Tag = "WelleRia5MenuTag"
        NewItem.btnRef.Parameter = NewItem.Param
        NewItem.btnRef.BeginGroup = NewItem.bSepar
        NewItem.btnRef.FaceId = 0

    End Sub


	''' <summary>
	''' Creates or reuses the Office controls for every loaded item, in collection order. Error
	''' trapping stays on for the whole method, so a failed control call leaves the reference it was
	''' assigning unchanged.
	''' </summary>
	Public Sub Attach()

        On Error Resume Next

        Dim xyz As clsMenuItem
        Dim i, j As Integer
        Dim ctlRef As CommandBarControl
        ' bXsearch starts True and never changes, so none of the "On Error GoTo 0" branches below
        ' run.
        Dim bXsearch As Boolean = True
        Dim bFoundCommandBar As Boolean = False
        bAttached = False

        ' From version 12 on, a menu anchored on the worksheet menu bar is not attached at all,
        ' and bAttached stays False.
        If xlVersion >= 12 Then
            If AnchorMenu = "Worksheet Menu Bar" Then
                Exit Sub
            End If
        End If
        '//first lets check to see if we can find the toolbar.
        If bToolbar Then
            ' A stored Toolbar setting of 0 stops the toolbar from being built. The value goes
            ' through jwVal before the comparison.
            If modConversionUtils.jwVal(modRegistryUtils.GetRegistrySetting("Settings", "Toolbar", 0, -2147483647, "")) = 0 Then
                Exit Sub
            End If
            On Error Resume Next

            ' Looking up a command bar by name raises when it does not exist. That error sends
            ' control to the branch that creates and shows the toolbar.
            barRef = AddinModule.ExcelApp.CommandBars(AnchorMenu)

            If Err.Number <> 0 Then
                If bXsearch = False Then
                    On Error GoTo 0
                End If
                barRef = AddinModule.ExcelApp.CommandBars.Add(AnchorMenu, xlaOptionToolbarAlignment(), , )
                AddinModule.ExcelApp.CommandBars(AnchorMenu).Visible = True
            Else
                bFoundCommandBar = True
            End If
            If bXsearch = False Then
                On Error GoTo 0
            End If
        Else

            On Error Resume Next
            ' For a menu, an unknown anchor falls back to the worksheet menu bar, and that bar is
            ' created if even it is missing.
            barRef = AddinModule.ExcelApp.CommandBars(AnchorMenu)
            If Err.Number <> 0 Then
                Err.Clear()
                barRef = AddinModule.ExcelApp.CommandBars("Worksheet Menu Bar")
                If Err.Number <> 0 Then
                    barRef = AddinModule.ExcelApp.CommandBars.Add("Worksheet Menu Bar")
                    Err.Clear()
                End If
            Else
                bFoundCommandBar = True
            End If
            If bXsearch = False Then
                On Error GoTo 0
            End If
        End If

        ' For toolbars the position stays 1. For menus it starts at 0 and counts controls up to
        ' and including the one whose caption matches InsertBeforeCaption.
        nInsertBeforeCaption = 1
        If bToolbar = False Then
            nInsertBeforeCaption = 0

            '///now lets get the insertbefore.
            If AnchorSubMenu <> "" Then
                ' With a sub-menu anchor, barRef is replaced by the command bar of that control on
                ' AnchorMenu, and the counting runs over its controls.
                barRef = AddinModule.ExcelApp.CommandBars.Item(AnchorMenu).Controls.Item(AnchorSubMenu).CommandBar
                If Not barRef Is Nothing Then
                    For Each ctlRef In barRef.Controls
                        nInsertBeforeCaption = nInsertBeforeCaption + 1
                        If ctlRef.Caption = InsertBeforeCaption Then Exit For

                    Next
                End If
            Else
                If Not barRef Is Nothing Then
                    ' For example, with controls File, Edit, &Window, Help and InsertBeforeCaption
                    ' "&Window", the count stops at 3, so the new popup goes before &Window.
                    ' Without a match the count equals the number of controls.
                    For Each ctlRef In barRef.Controls
                        nInsertBeforeCaption = nInsertBeforeCaption + 1
                        If ctlRef.Caption = InsertBeforeCaption Then Exit For
                    Next
                End If
            End If
        End If

        xyz = MenuItems.Item(1)

        On Error Resume Next
        i = MenuItems.Count
        ' A definition with a single line becomes one button instead of a popup with children.
        If i = 1 Then

            xyz.popRef = barRef.Controls(xyz.Caption)
            If (Err.Number <> 0) Or (xyz.popRef Is Nothing) Then

                ' FindMenuParent never gives item 1 a parent, so this call raises and is skipped.
                ' btnRef stays Nothing, and the button is added to barRef on the next lines.
                xyz.btnRef = xyz.ParentMenuItem.popRef.Controls.Add(MsoControlType.msoControlButton)

                If (xyz.btnRef Is Nothing) Then
                    xyz.btnRef = barRef.Controls.Add(MsoControlType.msoControlButton, , , , True)
                End If
                xyz.btnRef.Caption = xyz.Caption
                xyz.btnRef.Tag = "WelleRia5MenuTag"
                ' A FaceID is applied only to non-check items with a positive value; 0 and
                ' negative values keep Office's default face.
                If xyz.bCheck = False Then
                    If (xyz.FaceID >= 0) Then
                        If xyz.FaceID > 0 Then
                            xyz.btnRef.FaceId = xyz.FaceID
                        End If
                    End If
                End If
                xyz.btnRef.Parameter = xyz.Param
                xyz.btnRef.BeginGroup = xyz.bSepar

            End If

            bAttached = True
            Exit Sub
        End If

        ' The top-level popup is looked up by caption first, so running Attach again reuses the
        ' existing control instead of adding a duplicate.
        xyz.popRef = barRef.Controls.Item(xyz.Caption)
        If (Err.Number <> 0) Or (xyz.popRef Is Nothing) Then
            'should be adding main menu, or could
            If (bToolbar = True) Then
                xyz.popRef = barRef.Controls.Add(MsoControlType.msoControlPopup)
            Else
                ' The second argument is the Id, and nInsertBeforeCaption is the Before position
                ' worked out above.
                xyz.popRef = barRef.Controls.Add(MsoControlType.msoControlPopup, 1, , nInsertBeforeCaption)
            End If

            If (xyz.popRef IsNot Nothing) Then
                xyz.popRef.Caption = xyz.Caption
                xyz.popRef.Tag = "WelleRia5MenuTag"
                xyz.popRef.BeginGroup = xyz.bSepar
            End If
        End If

        If (xyz.popRef IsNot Nothing) Then
            ' Parents come before their children in the collection, so each ParentMenuItem.popRef
            ' has already been set by the time a child reads it.
            For i = 2 To Count
                xyz = MenuItems.Item(i)
                If xyz.bCombo Then
                    On Error Resume Next

                    xyz.cmbRef = xyz.ParentMenuItem.popRef.Controls(xyz.Caption)
                    If xyz.cmbRef Is Nothing Then
                        xyz.cmbRef = xyz.ParentMenuItem.popRef.Controls.Add(MsoControlType.msoControlDropdown)

                        xyz.cmbRef.Caption = xyz.Caption
                        xyz.cmbRef.Tag = "WelleRia5MenuTag"

                        xyz.cmbRef.Parameter = xyz.Param
                        xyz.cmbRef.BeginGroup = xyz.bSepar
                        ' A new combo gets one placeholder entry, selected, with a five-line,
                        ' 75-point drop-down list and no header rows.
                        xyz.cmbRef.AddItem("Recent Commands")

                        xyz.cmbRef.ListIndex = 1
                        xyz.cmbRef.DropDownLines = 5
                        xyz.cmbRef.DropDownWidth = 75
                        xyz.cmbRef.ListHeaderCount = 0
                    End If
                    If bXsearch = False Then
                        On Error GoTo 0
                    End If
                    If cmbRef Is Nothing Then
                        cmbRef = xyz.cmbRef
                    End If
                Else
                    If xyz.bPopup Then

                        On Error Resume Next
                        ' If the parent popup has no control, this lookup raises, popRef keeps its
                        ' earlier value, and the tag check below decides whether a new control is
                        ' created.
                        xyz.popRef = xyz.ParentMenuItem.popRef.Controls(xyz.Caption)
                        If (xyz.popRef IsNot Nothing) Then
                            '/// in case they add the welleria toolbar to other context menus.
                            If xyz.popRef.Tag <> "WelleRia5MenuTag" Then
                                xyz.popRef.Delete()
                                xyz.popRef = Nothing
                                DebugPrint("Deleting Popup " & xyz.Caption & " from " & AnchorMenu & ":" & xyz.ParentMenuItem.Caption)
                            End If
                        End If
                        If (xyz.popRef Is Nothing) Then
                            DebugPrint("Adding Popup " & xyz.Caption & " to " & AnchorMenu & ":" & xyz.ParentMenuItem.Caption)

                            xyz.popRef = xyz.ParentMenuItem.popRef.Controls.Add(MsoControlType.msoControlPopup)
                            xyz.popRef.Caption = xyz.Caption
                            xyz.popRef.Tag = "WelleRia5MenuTag"
                            xyz.popRef.Parameter = xyz.Param
                            xyz.popRef.BeginGroup = xyz.bSepar
                        End If
                        ' These two named items have their visibility forced every time Attach
                        ' runs.
                        If xyz.name = "RecentCommandsPopup" Then
                            xyz.popRef.Visible = True

                        End If
                        If xyz.name = "FormatCells" Then
                            xyz.popRef.Visible = False
                        End If

                        If bXsearch = False Then
                            On Error GoTo 0
                        End If
                    Else
                        On Error Resume Next
                        ' The "..." item binds to the first button under its parent whose caption
                        ' starts with "Last Command: ". When no such button exists, a new hidden
                        ' button is created further down.
                        If xyz.Caption = "..." Then
                            xyz.btnRef = FindMenuItemBtnRefLike("Last Command: ", xyz.ParentMenuItem)
                        Else
                            If xyz.ParentMenuItem Is Nothing Then
                                ' An item without a parent is looked up on barRef itself. It is
                                ' still added under ParentMenuItem's popup first, and falls back
                                ' to barRef only if that add fails.
                                xyz.btnRef = barRef.Controls(xyz.Caption)
                            Else
                                xyz.btnRef = xyz.ParentMenuItem.popRef.Controls(xyz.Caption)
                            End If
                        End If
                        If (xyz.btnRef IsNot Nothing) Then
                            '/// in case they add the welleria toolbar to other context menus.
                            If xyz.btnRef.Tag <> "WelleRia5MenuTag" Then
                                DebugPrint("Deleting Button " & xyz.Caption & " from " & AnchorMenu & ":" & xyz.ParentMenuItem.Caption)
                                xyz.btnRef.Delete()
                                xyz.btnRef = Nothing
                            End If
                        End If
                        If (xyz.btnRef Is Nothing) Then
                            DebugPrint("Adding Button " & xyz.Caption & " to " & AnchorMenu & ":" & xyz.ParentMenuItem.Caption)

                            xyz.btnRef = xyz.ParentMenuItem.popRef.Controls.Add(MsoControlType.msoControlButton)
                            If (xyz.btnRef Is Nothing) Then
                                xyz.btnRef = barRef.Controls.Add(MsoControlType.msoControlButton)
                            End If

                            xyz.btnRef.Caption = xyz.Caption
                            xyz.btnRef.Tag = "WelleRia5MenuTag"
                            If xyz.bCheck = False Then
                                If (xyz.FaceID >= 0) Then
                                    If xyz.FaceID > 0 Then
                                        xyz.btnRef.FaceId = xyz.FaceID
                                    End If
                                End If
                            End If
                            xyz.btnRef.Parameter = xyz.Param
                            xyz.btnRef.BeginGroup = xyz.bSepar

                            If xyz.Caption = "..." Then
                                xyz.btnRef.Visible = False
                            End If

                        End If
                        ' These two buttons are shown only when bUsingAS is True and bRegistered
                        ' is False. In every other case they are hidden.
                        If (xyz.name = "Register") Or (xyz.name = "BuyNow") Then
                            If (bUsingAS And (bRegistered = False)) Then
                                xyz.btnRef.Visible = True
                            Else
                                xyz.btnRef.Visible = False
                            End If
                        End If
                        If bXsearch = False Then
                            On Error GoTo 0
                        End If
                        ' The menu-level btnRef keeps the first button handled, not the last.
                        If btnRef Is Nothing Then
                            btnRef = xyz.btnRef
                        End If
                    End If
                End If
            Next i
        End If

        bAttached = True

    End Sub

    ''' <summary>
    ''' Returns the first button directly under the item's popup whose caption starts with srch, or
    ''' Nothing when none does. Other control types are skipped.
    ''' </summary>
    Private Function FindMenuItemBtnRefLike(ByVal srch As String, ByVal MenuItem As clsMenuItem) As CommandBarButton
        Dim xyz As CommandBarControl
        For Each xyz In MenuItem.popRef.Controls
            If xyz.Type = MsoControlType.msoControlButton Then
                If Left(xyz.Caption, Len(srch)) = srch Then
                    FindMenuItemBtnRefLike = xyz
                    Exit Function
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Splits one comma-separated definition line into its fields. Elements 1 to 8 of the parsed
    ''' array hold the menu name, anchor, level, caption, command, item name, icon and extra flag.
    ''' </summary>
    Private Sub GetMenuItems(ByVal buffer As String, ByRef menuName As String, ByRef menuAnchor As String, ByRef menuItemLevel As Integer, ByRef menuItemCaption As String, ByRef menuItemCommand As String,
    ByRef menuItemName As String, ByRef menuItemIcon As Integer, ByRef menuItemExtra As String)
        Dim buff() As String
        buff = modStringUtils.ParseString(buffer, ",", 16)

        menuName = buff(1)
        menuAnchor = buff(2)
        ' A level or icon that is not a number makes Convert.ToInt32 throw. Under Load5's Resume
        ' Next, every output after the bad field keeps its value from the previous line.
        menuItemLevel = Convert.ToInt32(buff(3))
        menuItemCaption = buff(4)
        menuItemCommand = buff(5)
        menuItemName = buff(6)
        menuItemIcon = Convert.ToInt32(buff(7))
        menuItemExtra = buff(8)

    End Sub

	Public Sub Load5(ByRef MenuFileBuffer As String, ByVal sName As String, ByVal Product As String, ByVal Variables As clsResourceVariables)
		'//This function replaces the Load function with something that uses a flat file to store all the menus and menu items.

		Dim Item As clsMenuItem
        Dim subMenuName, AnchorCaption, MenuName, LookupMenuAnchor, MenuItemCaption, MenuItemParameter, MenuItemName As String
        Dim LineProcessed As String
        Dim CaptionTxt As String
        Dim MenuItemLevel As Integer
        Dim MenuItemLevel2 As Integer
        Dim i, j, k As Integer
        Dim MenuItemIcon As Integer
        Dim MenuItemExtra As String

        MenuName = ""
        AnchorCaption = ""
        MenuItemLevel = 0
        MenuItemCaption = ""
        MenuItemParameter = ""
        MenuItemName = ""
        MenuItemIcon = 0
        MenuItemExtra = ""
        On Error Resume Next
        name = sName

        Dim menuArr() As String
        ' When the named section is empty or missing, the method returns early; only name has been
        ' set, and Count keeps its earlier value.
        Dim menuTxt As String = GetSectionFromText(MenuFileBuffer, sName)
        If menuTxt = "" Then Exit Sub
        menuArr = TextToArray(menuTxt)



        Dim LastLine As Integer = menuArr.GetUpperBound(0)
        i = 1
        ' Element 0 is the header line, and only its anchor and caption are used here. The same
        ' line is read again as item 1 in the loop below.
        GetMenuItems(menuArr(0), MenuName, AnchorCaption, MenuItemLevel, MenuItemCaption, MenuItemParameter, MenuItemName, MenuItemIcon, MenuItemExtra)

        If name = "MainMenu" Then
            AnchorMenu = xlaGetSetting("Settings", "AnchorMenu", "Worksheet Menu Bar|&Window", False)
        Else
            AnchorMenu = Variables.SubstituteVariables(AnchorCaption)
        End If
        InsertBeforeCaption = ""
        ' The anchor format is "bar:submenu|insertbefore". For example, the default "Worksheet
        ' Menu Bar|&Window" gives the anchor "Worksheet Menu Bar" and the insert-before caption
        ' "&Window", with no sub-menu.
        k = InStr(1, AnchorMenu, "|", CompareMethod.Text)
        If k > 0 Then
            InsertBeforeCaption = Mid$(AnchorMenu, k + 1)
            AnchorMenu = Mid$(AnchorMenu, 1, k - 1)
        End If
        k = InStr(1, AnchorMenu, ":", CompareMethod.Text)
        If k > 0 Then
            AnchorSubMenu = Mid$(AnchorMenu, k + 1)
            AnchorMenu = Mid$(AnchorMenu, 1, k - 1)
        End If
        TopLevelMenuName = Variables.SubstituteVariables(MenuItemCaption)
        ' The prefix check ignores case and must match at position 1. Mid from 9 drops the seven
        ' letters plus one separator character.
        If InStr(1, AnchorMenu, "toolbar", CompareMethod.Text) = 1 Then
            AnchorMenu = Mid$(AnchorMenu, 9)
            bToolbar = True
        Else
            bToolbar = False
        End If

        ' A header caption of "=Other" takes the item lines from the section "Other" instead of
        ' this one. The anchor still comes from this section's header.
        If Left$(MenuItemCaption, 1) = "=" Then
            subMenuName = Mid$(MenuItemCaption, 2)
            menuTxt = GetSectionFromText(MenuFileBuffer, subMenuName)
            If menuTxt = "" Then Exit Sub
            menuArr = TextToArray(menuTxt)
            LastLine = menuArr.GetUpperBound(0)
        End If
        i = 1
        ' Indexes 0 through LastLine - 1 are read, so the element at LastLine is not loaded.
        For j = 0 To LastLine - 1
            GetMenuItems(menuArr(j), MenuName, AnchorCaption, MenuItemLevel, MenuItemCaption, MenuItemParameter, MenuItemName, MenuItemIcon, MenuItemExtra)
            LineProcessed = MenuItemCaption
            ' Lines whose caption or menu name starts with ";" are skipped without advancing i.
            ' Item positions and default names therefore stay consecutive.
            If (Left$(LineProcessed, 1) = ";") Or (Left$(MenuName, 1) = ";") Then
            Else
                Item = New clsMenuItem
                Item.ItemTextNo = i + 1
                ' Only the first item of these two menus has its "&" removed, and only when
                ' bDisableAccelerator is True.
                If i = 1 And (name = "MainMenu" Or name = "ShortCutToolbarMenu") And bDisableAccelerator = True Then
                    Item.Caption = Replace(Variables.SubstituteVariables(LineProcessed), "&", "")
                Else
                    Item.Caption = Variables.SubstituteVariables(LineProcessed)
                End If
                Item.Param = Variables.SubstituteVariables(MenuItemParameter)
                Item.FaceID = MenuItemIcon
                On Error Resume Next

                Item.name = MenuItemName
                If Item.name = "" Then
                    Item.name = "menu" & i
                End If
                Item.bCheck = False
                If (MenuItemExtra = "check") Then
                    Item.bCheck = True
                    ' For example, item 4 of MainMenu with command "Toggle" gets the parameter
                    ' "check,MainMenu,4,Toggle". The handler can then find the item from the
                    ' control's Parameter.
                    Item.Param = "check," & name & "," & i & "," & Item.Param
                    Item.bChecked = False
                End If
                Item.Level = MenuItemLevel
                ' The item will sit at position i. Passing i + 1 makes FindMenuParent search
                ' positions i - 1 down to 1 for the nearest item with a lower level.
                k = FindMenuParent(i + 1, Item.Level)

                If k Then
                    Item.ParentMenuItem = MenuItems.Item(k)
                    Item.ParentMenuItem.nChildren = Item.ParentMenuItem.nChildren + 1
                End If
                Item.bSepar = False
                ' A caption starting "-$$" keeps its dash. Any other leading "-" is removed and
                ' marks a separator.
                If Left$(Item.Caption, 3) <> "-$$" Then
                    If Left$(Item.Caption, 1) = "-" Then
                        Item.bSepar = True
                        Item.Caption = Mid$(Item.Caption, 2)
                    End If
                End If
                Item.bCombo = False
                Item.bButton = False
                Item.bPopup = False
                ' Only the exact parameters "popup" and "combo" select those kinds. Every other
                ' parameter, including one rewritten by the check rule, makes a button.
                If Item.Param = "popup" Then
                    Item.bPopup = True
                End If
                If Item.Param = "combo" Then
                    Item.bCombo = True
                End If
                If ((Item.bCombo = False) And (Item.bPopup = False)) Then
                    Item.bButton = True
                End If

                Item.nChildren = 0
                Item.btnRef = Nothing
                Item.popRef = Nothing
                Item.cmbRef = Nothing
                Item.Menu = Me
                ' Error trapping is off from here, so a duplicate item name raises out of the
                ' method from MenuItems.Add before Count is set.
                On Error GoTo 0

                MenuItems.Add(Item, Item.name)

                i = i + 1
            End If
        Next
        ' i was advanced once per item added, so Count equals the number of items loaded.
        Count = i - 1
        Variables.Items.Add(name, "menu" & name)

    End Sub

	''' <summary>
	''' Does the same job as Load5, but reads from database tables. A "," separates the
	''' insert-before caption instead of a "|", and captions go through aaMsg with the row's
	''' MessageID.
	''' </summary>
	Public Sub Load(ByVal sName As String, ByVal Product As String, ByVal Variables As clsResourceVariables)

		Dim Item As clsMenuItem
		Dim SubmenuName, AnchorCaption As String
        Dim ItemText As Object
        Dim LastCaption As String
		Dim i, j, k, cnt As Integer
		Dim rsPH As DataTable
        Dim rsDT As DataTable

        On Error Resume Next

        name = sName
        ' Single quotes are doubled so that a name containing an apostrophe still forms a valid
        ' string literal in the query.
        rsPH = oDB.GetTable("Select * From [Products] Where Product = '" & Replace(Product, "'", "''") & "'")
        If rsPH Is Nothing Then
            MsgBoxDebugPrint(oDB.LastException.Message, MsgBoxStyle.Exclamation, Nothing)
            Exit Sub
        End If
        ' The menus are selected by this ProductHelp value, not by the Product argument. Rows come
        ' back in MenuOrder with disabled rows left out.
        Dim ProductHelp As String = rsPH.Rows(0)("ProductHelp")
        rsPH = Nothing
        rsDT = oDB.GetTable("Select * From [Menus] Where (Not MenuDisabled) And MenuName = '" & Replace(name, "'", "''") & "' And Product = '" & Replace(ProductHelp, "'", "''") & "' Order By MenuOrder")
        If rsDT Is Nothing Then
            MsgBoxDebugPrint(oDB.LastException.Message, MsgBoxStyle.Exclamation, Nothing)
            Exit Sub
        End If


        i = 1
        If name = "MainMenu" Then
            AnchorMenu = xlaGetSetting("Settings", "AnchorMenu", "Worksheet Menu Bar,&Window", False)
        Else
            AnchorMenu = Variables.SubstituteVariables(rsDT.Rows(0)("MenuAnchor"))
        End If

        InsertBeforeCaption = ""
        k = InStr(1, AnchorMenu, ",", CompareMethod.Text)
        If k > 0 Then
            InsertBeforeCaption = Mid$(AnchorMenu, k + 1)
            AnchorMenu = Mid$(AnchorMenu, 1, k - 1)
        End If
        k = InStr(1, AnchorMenu, ":", CompareMethod.Text)
        If k > 0 Then
            AnchorSubMenu = Mid$(AnchorMenu, k + 1)
            AnchorMenu = Mid$(AnchorMenu, 1, k - 1)
        End If
        ' The top-level name is looked up through aaMsg only when the first row has a MessageID; a
        ' null ID uses the raw caption.
        Dim MessageID As Object = rsDT.Rows(0)("MessageID")
        If MessageID IsNot Nothing Then
            If Not IsDBNull(MessageID) Then
                TopLevelMenuName = Variables.SubstituteVariables(aaMsg(rsDT.Rows(0)("MessageID"), rsDT.Rows(0)("MenuItemCaption"), True))
            Else
                TopLevelMenuName = rsDT.Rows(0)("MenuItemCaption")
            End If
        End If

        If InStr(1, AnchorMenu, "toolbar", CompareMethod.Text) = 1 Then
            AnchorMenu = Mid$(AnchorMenu, 9)
            bToolbar = True
        Else
            bToolbar = False
        End If

        ' As in Load5, a leading "=" swaps in the rows of another menu name. The anchor already
        ' read from the first row is kept.
        If Left$(rsDT.Rows(0)("MenuItemCaption"), 1) = "=" Then
            SubmenuName = Mid$(rsDT.Rows(0)("MenuItemCaption"), 2)
            rsDT = Nothing
            rsDT = oDB.GetTable("Select * From [Menus] Where (Not MenuDisabled) And MenuName = '" & Replace(SubmenuName, "'", "''") & "' And Product = '" & Replace(ProductHelp, "'", "''") & "' Order By MenuOrder")
            If rsDT Is Nothing Then
                MsgBoxDebugPrint(oDB.LastException.Message, MsgBoxStyle.Exclamation, Nothing)
                Exit Sub
            End If

        End If
        i = 1
        LastCaption = ""
        Dim row As DataRow
        For Each row In rsDT.Rows
            ' Null columns are replaced with "" before the conversions below read them.
            For j = 1 To rsDT.Columns.Count
                If IsDBNull(row(j - 1)) Then
                    row(j - 1) = ""
                End If

            Next
            ' Comment rows are found after the caption goes through aaMsg, so the resolved text
            ' decides whether the row is skipped.
            If (Left$(aaMsg(CInt(row("MessageID")), CStr(row("MenuItemCaption")), True), 1) = ";") Then
                '///skip comment lines.
            Else
                Item = New clsMenuItem
                Item.ItemTextNo = i + 1
                If i = 1 And (name = ("MainMenu") Or name = ("ShortCutToolbarMenu")) And bDisableAccelerator = True Then
                    Item.Caption = Replace(Variables.SubstituteVariables(aaMsg(CInt(row("MessageID")), CStr(row("MenuItemCaption")), True)), "&", "")
                Else
                    Item.Caption = Variables.SubstituteVariables(aaMsg(CInt(row("MessageID")), CStr(row("MenuItemCaption")), True))
                End If
                Item.Param = Variables.SubstituteVariables(CStr(row("MenuItemCommand")))
                Item.FaceID = CInt(row("MenuItemIcon"))
                On Error Resume Next
                Item.name = CStr(row("MenuItemName"))
                If Item.name = "" Then
                    Item.name = "menu" & i
                End If
                Item.bCheck = False
                If (row("MenuItemExtra") = "check") Then
                    Item.bCheck = True
                    Item.Param = "check," & name & "," & i & "," & Item.Param
                    Item.bChecked = False
                End If
                Item.Level = CInt(row("MenuItemLevel"))

                ' Same parent search as in Load5: the nearest earlier item with a lower level
                ' becomes the parent, and nChildren is counted up to match.
                k = FindMenuParent(i + 1, Item.Level)


                If k Then
                    Item.ParentMenuItem = MenuItems.Item(k)
                    Item.ParentMenuItem.nChildren = Item.ParentMenuItem.nChildren + 1
                End If
                Item.bSepar = False
                If Left$(Item.Caption, 3) <> "-$$" Then
                    If Left$(Item.Caption, 1) = "-" Then
                        Item.bSepar = True
                        Item.Caption = Mid$(Item.Caption, 2)
                    End If
                End If
                Item.bCombo = False
                Item.bButton = False
                Item.bPopup = False
                If Item.Param = "popup" Then
                    Item.bPopup = True
                End If
                If Item.Param = "combo" Then
                    Item.bCombo = True
                End If
                If ((Item.bCombo = False) And (Item.bPopup = False)) Then
                    Item.bButton = True
                End If
                Item.nChildren = 0
                Item.btnRef = Nothing
                Item.popRef = Nothing
                Item.cmbRef = Nothing
                Item.Menu = Me
                On Error GoTo 0
                ' Trapping was switched off at the line above, so a duplicate MenuItemName raises
                ' out of Load.
                MenuItems.Add(Item, Item.name)
                i = i + 1
            End If
        Next
        rsDT = Nothing
        Count = i - 1

        Variables.Items.Add(name, "menu" & name)

    End Sub
	
    ''' <summary>
    ''' Scans MenuItems positions m - 2 down to 1 and returns the first one with a lower level, or 0
    ''' when there is none. For levels 1, 2, 3, 2 at positions 1 to 4, position 4 gets parent 1, and
    ''' position 3 gets parent 2.
    ''' </summary>
    Private Function FindMenuParent(ByVal m As Integer, ByVal Level As Integer) As Integer
        Dim i As Integer
        FindMenuParent = 0
        ' For m = 2 the loop does not run, so the first item always gets 0.
        For i = m - 1 To 2 Step -1
            If MenuItems.Item(i - 1).Level < Level Then
                FindMenuParent = i - 1
                Exit For
            End If
        Next
    End Function

	''' <summary>
	''' Counts leading spaces, so "   Open" gives 3. An empty caption gives 0, and a caption of only
	''' spaces gives its full length.
	''' </summary>
	Private Function MenuLevel(ByVal Caption As String) As Integer
		Dim i As Integer
		MenuLevel = 0
		For i = 1 To Len(Caption)
			If Mid(Caption, i, 1) <> " " Then Exit For
			MenuLevel = MenuLevel + 1
		Next i
	End Function
	
	''' <summary>
	''' Finds or adds a popup on barRef, or on add2popRef when one is given, without touching
	''' MenuItems. bTop places a new control at position 1.
	''' </summary>
	Function AddPopup(ByVal Caption As String, ByVal Parm As String, Optional ByVal bTop As Boolean = False, Optional ByVal add2popRef As CommandBarControl = Nothing) As CommandBarControl
		Dim bSepar As Boolean
		Dim cptx As String
		If Mid(Caption, 1, 1) = "-" Then
			cptx = Mid(Caption, 2)
			bSepar = True
        Else
			cptx = Caption
			bSepar = False
		End If
        If add2popRef Is Nothing Then
            On Error Resume Next
            ' A lookup that raises means no control has that caption. A new temporary popup is
            ' added in its place.
            AddPopup = barRef.Controls(cptx)
            If Err.Number <> 0 Then
                If bTop Then
                    AddPopup = barRef.Controls.Add(MsoControlType.msoControlPopup, , , 1, True)
                Else
                    AddPopup = barRef.Controls.Add(MsoControlType.msoControlPopup, , , , True)
                End If
            End If
        Else
            On Error Resume Next
            AddPopup = add2popRef.Controls(cptx)
            If Err.Number <> 0 Then
                If bTop Then
                    AddPopup = add2popRef.Controls.Add(MsoControlType.msoControlPopup, , , 1, True)
                Else
                    AddPopup = add2popRef.Controls.Add(MsoControlType.msoControlPopup, , , , True)
                End If
            End If
        End If
        ' The error left by the lookup is cleared here, so it cannot be mistaken for a failure of
        ' the property sets that follow.
        Err.Clear()
		AddPopup.Caption = cptx
		AddPopup.Tag = "WelleRia5MenuTag"
		AddPopup.Parameter = Parm
		AddPopup.BeginGroup = bSepar
    End Function

	''' <summary>
	''' The button counterpart of AddPopup: the same caption lookup, separator rule and bTop
	''' placement. FaceId is always reset to 0.
	''' </summary>
	Function AddButton(ByVal Caption As String, ByVal Parm As String, Optional ByVal bTop As Boolean = False, Optional ByVal popRef As CommandBarControl = Nothing) As CommandBarButton
		Dim bSepar As Boolean
        Dim cptx As String
		If Mid(Caption, 1, 1) = "-" Then
			cptx = Mid(Caption, 2)
			bSepar = True
		Else
			cptx = Caption
			bSepar = False
        End If
        If popRef Is Nothing Then
            On Error Resume Next
            AddButton = barRef.Controls.Item(cptx)
            If Err.Number <> 0 Then
                If bTop Then
                    AddButton = barRef.Controls.Add(MsoControlType.msoControlButton, , , 1, True)
                Else
                    AddButton = barRef.Controls.Add(MsoControlType.msoControlButton, , , , True)
                End If
            End If

        Else
            On Error Resume Next
            AddButton = popRef.Controls.Item(cptx)
            If Err.Number <> 0 Then
                If bTop Then
                    AddButton = popRef.Controls.Add(MsoControlType.msoControlButton, , , 1, True)
                Else
                    AddButton = popRef.Controls.Add(MsoControlType.msoControlButton, , , , True)
                End If
            End If
            
        End If
        Err.Clear()
        AddButton.Caption = cptx
		AddButton.Tag = "WelleRia5MenuTag"
		AddButton.Parameter = Parm
		AddButton.BeginGroup = bSepar
        AddButton.FaceId = 0
	End Function
	
    ''' <summary>
    ''' Deletes the control with this caption from barRef. A missing caption, or a barRef that was
    ''' never set, is ignored.
    ''' </summary>
    Sub RemoveButton(ByVal Caption As String)
        Try
            barRef.Controls.Item(Caption).Delete()
        Catch ex As Exception
        End Try
	End Sub

    Sub RemoveButtonThatStartsWith(ByVal Caption As String)
        Dim mc As CommandBarControl
        Dim idx As Integer
        Try
            ' Runs from the highest index down, so deleting a control does not shift the indexes
            ' still to be visited. Every match is removed, not just the first.
            For idx = barRef.Controls.Count To 1 Step -1
                mc = barRef.Controls.Item(idx)
                If mc.Caption.StartsWith(Caption) Then
                    mc.Delete()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

	''' <summary>
	''' Must run after loading. The child search only looks at positions after each popup and trusts
	''' the parent links that Load or Load5 set.
	''' </summary>
	Sub IndexItems()
		'//Find out the submenu items for each menu item

        Dim ChildItems As Object
        Dim ChildItemNo As Integer
        Dim j, k, l As Integer
        Dim MenuItem As clsMenuItem

        'Finding total number of top level popups
        For j = 1 To MenuItems.Count
            MenuItem = MenuItems.Item(j)
            If MenuItem.bPopup And MenuItem.Level = 1 Then
                l += 1
            End If
        Next j
        ' Counts first and then fills, so the 1-based array is exactly large enough: two level-1
        ' popups give TopLevelItems(1) and TopLevelItems(2).
        ReDim TopLevelItems(l)
        nTopLevelItems = l
        l = 0
        For j = 1 To MenuItems.Count
            MenuItem = MenuItems.Item(j)
            If MenuItem.bPopup And MenuItem.Level = 1 Then
                l += 1
                TopLevelItems(l) = j
            End If
        Next j

        For j = 1 To MenuItems.Count
            MenuItem = MenuItems.Item(j)
            If MenuItem.bPopup Then
                On Error Resume Next
                ' Each popup's array has nChildren + 1 slots, with children stored from index 1 in
                ' collection order. If nChildren is lower than the real number of children, the
                ' extra stores fail and Resume Next skips them.
                ChildItems = New Object(MenuItem.nChildren) {}
                ChildItemNo = 0
                For k = (j + 1) To MenuItems.Count
                    If MenuItems.Item(k).ParentMenuItem Is MenuItem Then
                        ChildItemNo = ChildItemNo + 1
                        ChildItems(ChildItemNo) = k
                    End If
                Next k
                MenuItem.ChildItems = ChildItems
            End If
        Next j

    End Sub

End Class
