' Holds the add-in's loaded resources (setting variables, menu definitions, recent-command,
' cell-format and workbook histories) and keeps Excel's menus, context menus and the workbooks
' ribbon menu in step with them. Settings are loaded first, because menu loading reads the "main"
' variables entry for the menu count, each menu's definition and the product code. Menus are then
' attached, and UpdateSheetMenus rebuilds their dynamic popups and refreshes checkbox states. The
' Add/Remove pairs for the cell context menu build and delete buttons by caption, so each pair has
' to build exactly the same caption text. Most menu work runs under On Error Resume Next, so a
' failing step is skipped rather than reported.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Friend Class clsResources

    ''' <summary>
    ''' Path of the main resource file; Load sets it only when called with bMain True, and does so
    ''' before trying to open the file.
    ''' </summary>
    Dim sFileName As String

    ''' <summary>
    ''' Keyed collections; Variables and Menus entries are added under their own name property, so
    ''' adding a second entry with the same name raises an error.
    ''' </summary>
    Public StringTables As New Collection
    Public TextBlocks As New Collection
    Public Variables As New Collection
    Public Menus As New Collection

    ''' <summary>
    ''' Recent-command and cell-format histories keep a bChanged flag, which UpdateSheetMenus reads
    ''' to decide whether their popups need rebuilding and then clears.
    ''' </summary>
    Public MenuCommandHistory As New clsMenuCommandHistory
    Public CellFormats As New clsCellFormats
    Public WorkbookHistory As New clsWorkbookHistory

    ''' <summary>
    ''' Maintained by SetCurrentSheet; PreviousSheet keeps the last non-empty CurrentSheet before a
    ''' change.
    ''' </summary>
    Public CurrentSheet As String
    Public PreviousSheet As String

    Sub LoadSettings()

        ' these variables are ones that can be overwritten by a resource file.

        Dim vr1 As clsResourceVariables
        Dim s As String

        ' The new variables object is stored under its own name, and GetSetting later reads the
        ' "main" entry, so the product code and application names below depend on that entry being
        ' present.
        vr1 = New clsResourceVariables
        vr1.Load5()
        Me.Variables.Add(vr1, vr1.name)

        ProductCode = GetSetting("productcode")

        s = GetSetting("thisapp")
        ' An empty setting leaves the existing THISAPP and THISAPPABBREV values in place, while
        ' ProductCode is always overwritten, even with an empty value.
        If s <> "" Then THISAPP = s

        s = GetSetting("thisappabbrev")
        If s <> "" Then THISAPPABBREV = s


    End Sub

    ''' <summary>
    ''' Reads through the global oResources rather than Me, so it only returns values once the
    ''' "main" variables entry has been added to that instance.
    ''' </summary>
    Function GetSetting(ByVal key As String) As String
        Return oResources.Variables("main").GetItemValue(key)
    End Function

    ''' <summary>
    ''' Loads the menus named in the settings: "menus" gives a count N, and "menu1" to "menuN" each
    ''' name a definition read from the language file text.
    ''' </summary>
    Sub LoadMenus()
        Dim m As clsMenu
        Dim txt As String

        Dim langfile As String

        langfile = FindLanguageFile("Menus")
        DebugPrint("Loading Messages from: " & langfile)
        ' The whole Menus language file is read once, and that text is handed to every
        ' clsMenu.Load5 call.
        txt = LoadTextFile(langfile, "", False)

        Dim s As String
        Dim n As Integer
        Dim i As Integer
        Try

            s = GetSetting("menus")
            ' An empty or non-numeric "menus" setting makes Convert.ToInt32 throw, so no menus
            ' load and a message is shown instead.
            n = Convert.ToInt32(s)
            ' For example, menus = "3" loads menu1, menu2 and menu3; if menu2 fails, menu1 stays
            ' in Menus and menu3 is never loaded.
            For i = 1 To n

                m = New clsMenu
                m.Load5(txt, GetSetting("menu" & i), ProductCode, Variables("main"))
                Menus.Add(m, m.name)

            Next i

        Catch ex As Exception
            MsgBoxDebugPrint("Error loading menus: " & ex.Message, MsgBoxStyle.Exclamation, Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' Scans a resource file line by line for section headers; returns True only if the whole file
    ''' was read without an exception.
    ''' </summary>
    Function Load(ByVal sFile As String, ByVal bMain As Boolean) As Boolean

        Dim t As String, s As String
        Dim r As Boolean
        Dim n As Integer
        Dim mnu As clsMenu
        Dim vr As clsResourceVariables
        Dim strProductCode As String

        Dim ts As System.IO.StreamReader = Nothing

        r = False
        If bMain Then
            sFileName = sFile
        End If

        Try
            ts = New System.IO.StreamReader(sFile)
            strProductCode = ""
            While Not ts.EndOfStream
                s = ts.ReadLine()
                ' The header tests below compare the untrimmed, original-case line s, so a header
                ' must start in column one with exactly this case.
                t = Trim(LCase(s))
                ' A product header sets the product code that every later "[menu " header in the
                ' same file is loaded with, until another product header replaces it.
                If Left(s, 9) = "[product " Then
                    '                    [product name]
                    strProductCode = Chop(Mid(s, 10))
                ElseIf Left(s, 11) = "[variables " Then
                    vr = New clsResourceVariables
                    vr.Load5()
                    ' A duplicate name raises an error on Add, which ends the scan and makes Load
                    ' return False.
                    Me.Variables.Add(vr, vr.name)
                ElseIf Left(s, 6) = "[menu " Then
                    mnu = New clsMenu
                    mnu.Load(Chop(Mid(s, 7)), strProductCode, Variables("main"))
                    Me.Menus.Add(mnu, mnu.name)
                End If
            End While
            ts.Close()
            r = True
        Catch ex As Exception
            ' The reader is closed on the error path too, so a failed read does not keep the file
            ' open.
            If ts IsNot Nothing Then ts.Close()
            MsgBoxDebugPrint("Can't open language file: " & sFile & vbLf & ex.Message, MsgBoxStyle.Exclamation, Nothing)
        End Try

        Load = r

    End Function

    ''' <summary>
    ''' Attaches the loaded menus in collection order; when the ExtendedMenus setting is off, only
    ''' the first menu is attached before the loop exits.
    ''' </summary>
    Sub AttachMenus()
        On Error Resume Next

        DebugPrint("AttachMenus")

        Dim n As Integer
        Dim mnu As clsMenu
        Dim b As Boolean

        n = 0
        b = xlaGetSettingChecked("Settings", "ExtendedMenus", True)

        For Each mnu In Menus
            mnu.Attach()
            n = n + 1
            If Not b Then
                Exit For
            End If
        Next

        ' Fills the dynamic popups of the menus that were just attached and syncs their
        ' checkmarks.
        UpdateSheetMenus()

        DebugPrint("AttachMenus complete")

    End Sub

    ''' <summary>
    ''' Removes the add-in's controls from every command bar, then deletes any THISAPP entries under
    ''' the Tools and Data menus of the Worksheet Menu Bar.
    ''' </summary>
    Sub UnloadAllMenus()
        ' Delete the WelleRia Worksheet Menu Bar
        On Error Resume Next
        Dim cb As CommandBar
        Dim bc As Object
        Dim i As Integer

        For Each cb In AddinModule.ExcelApp.CommandBars
            ' The index runs backwards because deleting a control moves the ones after it down by
            ' one, and a forward loop would skip entries.
            For i = cb.Controls.Count To 1 Step -1
                bc = cb.Controls.Item(i)
                ' The tag match ignores case; command bars whose name contains THISAPP are deleted
                ' as a whole.
                If InStr(1, bc.Tag, "WelleRia", CompareMethod.Text) > 0 Then
                    bc.Delete()
                End If
            Next i
            If InStr(1, cb.Name, THISAPP, CompareMethod.Text) > 0 Then
                cb.Delete()
            End If
        Next cb

        ' Err is cleared so that the check below reflects only the lookup of the Worksheet Menu
        ' Bar.
        Err.Clear()
        cb = AddinModule.ExcelApp.CommandBars.Item("Worksheet Menu Bar")
        If Err.Number = 0 Then
            ' Both the plain caption and the "&"-prefixed accelerator form are deleted; any that
            ' are missing raise errors that Resume Next skips.
            With cb.Controls.Item("&Tools")
                With .Controls(THISAPP)
                    .Delete()
                End With
            End With
            With cb.Controls.Item("&Data")
                With .Controls(THISAPP)
                    .Delete()
                End With
            End With

            With cb.Controls.Item("&Tools")
                With .Controls("&" & THISAPP)
                    .Delete()
                End With
            End With
            With cb.Controls.Item("&Data")
                With .Controls("&" & THISAPP)
                    .Delete()
                End With
            End With

        End If

    End Sub

    Sub UpdateRecentMenuPopup(ByVal Caption As String, ByVal Param As String)
        ' An empty caption is ignored, so it never goes into the history or triggers a menu
        ' rebuild.
        If Caption = "" Then Exit Sub

        MenuCommandHistory.Add(Caption, Param)

        UpdateSheetMenus()
    End Sub

    ''' <summary>
    ''' Rebuilds the dynamic popups on attached menus: format and recent-command popups only when
    ''' their source flagged a change, and the OpenBooks popup on every call.
    ''' </summary>
    Sub UpdateSheetMenus()

        On Error Resume Next

        Dim n As Integer
        Dim m As clsMenu
        Dim p As clsMenuItem
        Dim p2 As clsMenuItem
        Dim i As Integer
        Dim WB As Microsoft.Office.Interop.Excel.Workbook
        Dim sh As Microsoft.Office.Interop.Excel.Worksheet
        Dim c As Integer
        Dim hidden As Boolean

        For Each m In Menus
            If m.bAttached Then

                If CellFormats.bChanged Then
                    If m.IsMenuItem("FormatCells") Then
                        p = m.MenuItems.Item("FormatCells")
                        m.ClearPopup("FormatCells")

                        ' With no defined formats the popup is hidden rather than left empty;
                        ' otherwise each format gets a "FormatCells,<param>" command followed by
                        ' the Define Formats entry.
                        If CellFormats.Count = 0 Then
                            p.popRef.Visible = False
                        Else
                            p.popRef.Visible = True
                            For i = 1 To CellFormats.Count
                                m.AddButtonToMenuItem(p, CellFormats(i), "FormatCells," & CellFormats.Param(i))
                            Next

                            m.AddButtonToMenuItem(p, "-&Define Formats...", "DefineFormats")

                        End If
                    End If
                    If m.IsMenuItem("FormatRows") Then
                        p = m.MenuItems.Item("FormatRows")
                        m.ClearPopup("FormatRows")

                        If CellFormats.Count = 0 Then
                            p.popRef.Visible = False
                        Else
                            p.popRef.Visible = True
                            For i = 1 To CellFormats.Count
                                m.AddButtonToMenuItem(p, CellFormats(i), "FormatRows," & CellFormats.Param(i))
                            Next

                            m.AddButtonToMenuItem(p, "-&Define Formats...", "DefineFormats")
                        End If
                    End If
                End If

                If MenuCommandHistory.bChanged Then
                    If m.IsMenuItem("RecentCommandsPopup") Then
                        p = m.MenuItems.Item("RecentCommandsPopup")
                        m.ClearPopup("RecentCommandsPopup")

                        For i = 1 To MenuCommandHistory.Count
                            m.AddButtonToMenuItem(p, MenuCommandHistory.Captions(i), MenuCommandHistory.Params(i))
                        Next
                    End If
                End If

                If m.IsMenuItem("OpenBooks") Then

                    m.ClearPopup("OpenBooks")
                    p = m.MenuItems.Item("OpenBooks")

                    ' Each open workbook gets a sub-popup whose sheet buttons carry the command
                    ' "@Book!Sheet"; for example, with MaxWorksheetShortcuts = 5 a workbook of 8
                    ' sheets lists only its first 5.
                    For Each WB In AddinModule.ExcelApp.Workbooks
                        p2 = m.AddPopupToMenuItem(p, WB.Name)
                        i = 0
                        For Each sh In WB.Worksheets
                            hidden = False
                            On Error Resume Next
                            Select Case sh.Visible

                                Case Excel.XlSheetVisibility.xlSheetVeryHidden : hidden = True
                                Case Excel.XlSheetVisibility.xlSheetHidden : hidden = True

                            End Select
                            m.AddButtonToMenuItem(p2, sh.Name, "@" & WB.Name & "!" & sh.Name)
                            i = i + 1
                            If i >= MaxWorksheetShortcuts Then Exit For
                        Next sh
                    Next WB
                End If

            End If

        Next

        ' The flags are cleared only after the loop, so every attached menu sees the same change
        ' and rebuilds its popups.
        CellFormats.bChanged = False
        MenuCommandHistory.bChanged = False

        ' Invalidating the ribbon control makes Excel query the workbooks menu again, which
        ' GetWorkbooksRibbonMenu supplies.
        oAddin.InvalidateRibbonControl("adWorkbooksMenu")
        UpdateCheckboxMenus()


    End Sub

    ''' <summary>
    ''' Builds the customUI XML for the ribbon's dynamic workbooks menu: one submenu per open
    ''' workbook, holding one button per worksheet.
    ''' </summary>
    Function GetWorkbooksRibbonMenu() As String

        On Error Resume Next
        Dim x As String
        Dim id As String
        Dim txt As String

        ' Recreate the Workbooks Menu

        Dim WB As Microsoft.Office.Interop.Excel.Workbook
        Dim sh As Microsoft.Office.Interop.Excel.Worksheet
        Dim c As Integer
        Dim sName As String
        Dim sSheet As String
        Dim sName2 As String
        Dim label As String
        Dim image As String

        x = "<menu xmlns=""http://schemas.microsoft.com/office/2006/01/customui"">" & vbCrLf
        ' One counter numbers workbook submenus and sheet buttons alike, so ids stay unique; with
        ' books A (2 sheets) and B (1 sheet), the ids are adWorkbooks1 for A, 2 and 3 for its
        ' sheets, 4 for B and 5 for its sheet.
        c = 1
        For Each WB In AddinModule.ExcelApp.Workbooks
            sName = WB.Name.Replace("&", "&amp;")
            If WB.Name = AddinModule.ExcelApp.ActiveWorkbook.Name Then
                ' The active workbook, and below the active sheet of each workbook, get a
                ' different icon from the rest.
                image = "AcceptInvitation"
            Else
                image = "ConvertToSmartArt"
            End If

            id = "<menu id=""adWorkbooks" & c & """ itemSize=""normal"" label=""[BookName]"" imageMso=""" & image & """>" & vbCrLf
            id = Replace(id, "[BookName]", sName)
            x = x & id

            c = c + 1

            For Each sh In WB.Worksheets
                sSheet = sh.Name.Replace("&", "&amp;").Replace("""", "&quot;").Replace("<", "&lt;")
                ' The label gets the sheet name with its ampersands removed and quotes and "<"
                ' escaped, while the tag carries the escaped name.
                sName2 = sh.Name.Replace("&", "").Replace("""", "&quot;").Replace("<", "&lt;")

                If WB.ActiveSheet.name = sh.Name Then
                    image = "AcceptInvitation"
                Else
                    image = "MicrosoftExcel"
                End If

                ' The tag carries both the book and the sheet name, so the button's handler can
                ' tell which sheet was chosen.
                id = "<button id=""adWorkbooks" & c & """ tag=""b=[BookName] s=[SheetName]"" label=""[SheetNameAmper]"" onAction=""RibbonHandler"" screentip=""Open selected worksheet"" imageMso=""" & image & """/>" & vbCrLf
                id = Replace(id, "[BookName]", sName)
                id = Replace(id, "[SheetName]", sSheet)
                id = Replace(id, "[SheetNameAmper]", sName2)
                x = x & id

                c = c + 1

            Next sh
            x = x & "</menu>" & vbCrLf

        Next WB

        ' Closes the outer menu opened with the customUI namespace at the start.
        x = x & "</menu>" & vbCrLf

        GetWorkbooksRibbonMenu = x

    End Function

    ''' <summary>
    ''' For each attached menu, stores in each known toggle item the inverse of the current window,
    ''' sheet or pane-open state and then calls Check on it.
    ''' </summary>
    Sub UpdateCheckboxMenus()

        Dim m As clsMenu
        Dim p As clsMenuItem


        For Each m In Menus
            If m.bAttached Then
                If m.IsMenuItem("Freeze") Then
                    p = m.MenuItems("Freeze")

                    ' Reading FreezePanes goes through ActiveWindow, and Check is skipped if that
                    ' read raised an error; Resume Next then stays in effect for the rest of the
                    ' method.
                    On Error Resume Next
                    p.bChecked = Not AddinModule.ExcelApp.ActiveWindow.FreezePanes
                    If Err.Number = 0 Then
                        p.Check()
                    End If
                End If

                If m.IsMenuItem("ToggleGridLines") Then
                    p = m.MenuItems("ToggleGridLines")
                    p.bChecked = Not AddinModule.ExcelApp.ActiveWindow.DisplayGridlines
                    p.Check()
                End If

                If m.IsMenuItem("ToggleZeroValues") Then
                    p = m.MenuItems("ToggleZeroValues")
                    p.bChecked = Not AddinModule.ExcelApp.ActiveWindow.DisplayZeros
                    p.Check()
                End If

                If m.IsMenuItem("ToggleFormulas") Then
                    p = m.MenuItems("ToggleFormulas")
                    p.bChecked = Not AddinModule.ExcelApp.ActiveWindow.DisplayFormulas
                    p.Check()
                End If

                If m.IsMenuItem("TogglePageBreaks") Then
                    p = m.MenuItems("TogglePageBreaks")
                    p.bChecked = Not AddinModule.ExcelApp.ActiveSheet.DisplayAutomaticPageBreaks
                    p.Check()
                End If

                If m.IsMenuItem("ToggleRowColHeaders") Then
                    p = m.MenuItems("ToggleRowColHeaders")
                    p.bChecked = Not AddinModule.ExcelApp.ActiveWindow.DisplayHeadings
                    p.Check()
                End If

                If m.IsMenuItem("SelectionNavigator") Then
                    p = m.MenuItems("SelectionNavigator")
                    ' The navigator and pane items take their state from the module-level open
                    ' flags rather than from Excel.
                    p.bChecked = Not bSelectionNavigatorOpen
                    p.Check()
                End If

                If m.IsMenuItem("Navigator") Then
                    p = m.MenuItems("Navigator")
                    p.bChecked = Not bWorkbookNavigatorOpen
                    p.Check()
                End If

                If m.IsMenuItem("WSNavigator") Then
                    p = m.MenuItems("WSNavigator")
                    p.bChecked = Not bWorksheetNavigatorOpen
                    p.Check()
                End If

                If m.IsMenuItem("Shortcuts") Then
                    p = m.MenuItems("Shortcuts")
                    p.bChecked = Not bShortcutsOpen
                    p.Check()
                End If

                If m.IsMenuItem("WorkbookHistory") Then
                    p = m.MenuItems("WorkbookHistory")
                    p.bChecked = Not bWorkbookHistoryOpen
                    p.Check()
                End If

                If m.IsMenuItem("RowView") Then
                    p = m.MenuItems("RowView")
                    p.bChecked = Not bRowViewOpen
                    p.Check()
                End If


            End If
        Next

    End Sub

    ''' <summary>
    ''' Records a sheet change; with no argument the active sheet's name is used, and calling again
    ''' with the current sheet changes nothing.
    ''' </summary>
    Sub SetCurrentSheet(Optional ByVal sh As String = "")

        On Error Resume Next

        ' A named sheet that is already current returns before the active sheet is looked up; an
        ' empty name is always looked up, also while no sheet has been set.
        If sh <> "" And sh = CurrentSheet Then Exit Sub

        If sh = "" Then sh = xlActiveSheetName()
        If sh = CurrentSheet Then Exit Sub
        ' On the first change, CurrentSheet is still empty, so PreviousSheet keeps its old value;
        ' after that, a change from "A" to "B" sets PreviousSheet to "A".
        If CurrentSheet <> "" Then
            PreviousSheet = CurrentSheet
        End If
        CurrentSheet = sh

        ' The row view form is refreshed only when the current sheet actually changed.
        xlUpdateRowViewForm()

    End Sub

    ''' <summary>
    ''' Records an opened workbook path in the history, together with the time, user, computer and
    ''' domain.
    ''' </summary>
    Sub UpdateWorkbookHistory(ByVal path As String)
        On Error Resume Next

        ' Paths starting with a single backslash are skipped, while UNC paths starting with two
        ' are kept; for example, "\x.xls" is ignored but "\\srv\share\x.xls" is recorded.
        If Left(path, 1) = "\" And Not Mid(path, 2, 1) = "\" Then
            Exit Sub
        End If

        WorkbookHistory.Add(path, Now, UserName, ComputerName, DomainName)
    End Sub

    ''' <summary>
    ''' Opens every workbook in the history whose AutoOpen flag is set; because errors are ignored,
    ''' a path that fails to open does not stop the rest.
    ''' </summary>
    Sub AutoOpen()

        On Error Resume Next
        Dim n As Integer
        Dim i As Integer

        DebugPrint("Processing AutoOpen items")

        n = oResources.WorkbookHistory.Count()
        For i = 1 To n
            If oResources.WorkbookHistory.AutoOpen(i) Then
                AddinModule.ExcelApp.Workbooks.Open(oResources.WorkbookHistory.path(i))
            End If
        Next i
        DebugPrint("Processing AutoOpen items complete")

    End Sub

    ''' <summary>
    ''' Removes the Quick Stats popups that QuickStats adds to the cell and column context menus.
    ''' </summary>
    Sub RemoveQuickStatsFromMenus()
        RemoveQuickStatsFromMenu("CellMenu")
        RemoveQuickStatsFromMenu("ColumnMenu")
    End Sub

    Private Sub RemoveQuickStatsFromMenu(ByVal mnuName As String)
        Dim mnu As clsMenu
        Dim p As clsMenuItem

        On Error Resume Next
        mnu = Menus(mnuName)
        If Err.Number <> 0 Then Exit Sub

        ' Only do this if the menu is attached, in which case Quick Stats is attached
        ' If not attached we may re-create Quick Stats from the UnAttach code, not
        ' wanted in a very small menu like the Row menu.
        ' Any column with Quick Stats will have a COLUMN menu (which will always be bAttached=True)
        If Not mnu.bAttached Then Exit Sub

        ' The caption must match the one built in AddQuickStatsToMenu for RemoveButton to find it;
        ' afterwards the first item's group separator is turned off.
        mnu.RemoveButton(THISAPP & ":" & aaMsg(2672, " Quick Stats", False))
        p = mnu.MenuItems.Item(1)
        p.popRef.BeginGroup = False

    End Sub

    ''' <summary>
    ''' Adds a "Find ... In..." button for the value of the given cell to the attached cell context
    ''' menu, and skips empty, Nothing or unreadable values.
    ''' </summary>
    Sub AddFindInToMenus(ByVal Range As Microsoft.Office.Interop.Excel.Range)

        Dim mnu As clsMenu
        Dim btn As Microsoft.Office.Core.CommandBarButton
        Dim v As String
        Dim val As Object

        On Error Resume Next
        mnu = Menus("CellMenu")
        If Err.Number <> 0 Then Exit Sub

        ' Only do this if the menu is attached
        ' If not attached we may re-create Find from the UnAttach code, not a good idea
        ' Any column with Find In will have a COLUMN menu (which will always be bAttached=True)
        If Not mnu.bAttached Then Exit Sub

        val = Range.Value
        If Err.Number <> 0 Then Exit Sub
        If val Is Nothing Then Exit Sub
        If val.ToString = "" Then Exit Sub

        ' This first caption is always replaced by one of the two branches below.
        v = THISAPP & " " & aaMsg(3401, "Find", False) & " " & val & " " & aaMsg(3402, "In...", False)
        ' Long values are shortened in the caption only; for example, a 40-character value shows
        ' its first 30 characters followed by "... ".
        If val.ToString.Length > 30 Then
            v = THISAPP & ": " & aaMsg(3401, "Find", False) & " " & val.ToString.Substring(0, 30) & "... " & aaMsg(3402, "In...", False)
        Else
            v = THISAPP & ": " & aaMsg(3401, "Find", False) & " " & val.ToString & " " & aaMsg(3402, "In...", False)
        End If

        ' The full value is kept in xlFindInValue and in the "FindIn|" command, not the shortened
        ' caption text.
        xlFindInValue = val
        btn = mnu.AddButton(v, "FindIn|" & val.ToString, True, Nothing)

    End Sub

    Sub RemoveFindInFromMenus()
        Dim mnu As clsMenu
        Dim v As String

        On Error Resume Next
        mnu = Menus("CellMenu")
        If Err.Number <> 0 Then Exit Sub

        If Not mnu.bAttached Then Exit Sub

        ' Removal matches by prefix, because the Find caption also contains the cell value; this
        ' prefix has the same "THISAPP: Find" start as the captions built above.
        v = THISAPP & ": " & aaMsg(3401, "Find", False)
        mnu.RemoveButtonThatStartsWith(v)

    End Sub


    ''' <summary>
    ''' Adds a jump-back button to the cell menu; book may be "Book!Sheet" in one string, or a plain
    ''' book name with the sheet passed separately.
    ''' </summary>
    Sub AddSheetLinkToMenus(ByVal book As String, Optional ByVal Sheet As String = "", Optional ByVal Row As Integer = -1)
        Dim mnu As clsMenu
        Dim btn As Microsoft.Office.Core.CommandBarButton
        Dim v As String
        Dim B As String
        Dim p As Integer
        Dim s As String

        On Error Resume Next
        mnu = Menus("CellMenu")
        If Err.Number <> 0 Then Exit Sub

        ' Only do this if the menu is attached, in which case the links are attached
        ' If not attached we may re-create links from the UnAttach code, not wanted in a very small menu like the Row menu
        ' Any column with Sheet Link will have a COLUMN menu (which will always be bAttached=True)
        If Not mnu.bAttached Then Exit Sub

        v = ""
        B = ""
        s = ""
        p = InStr(1, book, "!")
        ' The "!" has to come after at least one character; for example, "Sales.xls!Jan" gives B =
        ' "Sales.xls", s = "Jan", and the Previous Sheet caption.
        If p > 1 Then
            B = Mid(book, 1, p - 1)
            s = Mid(book, p + 1)
            v = THISAPP & ":" & aaMsg(2671, " Previous Sheet", False)
        Else
            B = book
            s = Sheet
        End If

        ' With no row, the caption is Previous Sheet for a combined name and Original Sheet
        ' otherwise; a row always uses Original Row, and Row = 12 gives the command "@B!s:12".
        If Row = -1 Then

            If v <> "" Then
                btn = mnu.AddButton(v, "@" & B & "!" & s, True, Nothing)
            Else
                btn = mnu.AddButton(THISAPP & ":" & aaMsg(2669, " Original Sheet", False), "@" & B & "!" & s, True, Nothing)
            End If
        Else
            btn = mnu.AddButton(THISAPP & ":" & aaMsg(2670, " Original Row", False), "@" & B & "!" & s & ":" & Row, True, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Deletes all three link captions that AddSheetLinkToMenus can create, so any of them added
    ''' earlier is cleared.
    ''' </summary>
    Sub RemoveSheetLinksFromMenus()
        Dim mnu As clsMenu
        Dim v As String

        On Error Resume Next
        mnu = Menus("CellMenu")
        If Err.Number <> 0 Then Exit Sub

        If Not mnu.bAttached Then Exit Sub

        mnu.RemoveButton(THISAPP & ":" & aaMsg(2669, " Original Sheet", False))
        mnu.RemoveButton(THISAPP & ":" & aaMsg(2670, " Original Row", False))
        mnu.RemoveButton(THISAPP & ":" & aaMsg(2671, " Previous Sheet", False))
    End Sub

    ''' <summary>
    ''' Adds an arbitrary captioned command to the attached cell menu; RemoveCommandFromMenus needs
    ''' the same caption to remove it.
    ''' </summary>
    Sub AddCommandToMenus(ByVal Caption As String, ByVal Cmd As String)
        Dim mnu As clsMenu
        Dim btn As Microsoft.Office.Core.CommandBarButton

        On Error Resume Next
        mnu = Menus("CellMenu")
        If Err.Number <> 0 Then Exit Sub

        ' Only do this if the menu is attached, in which case the links are attached
        ' If not attached we may re-create links from the UnAttach code, not wanted in a very small menu like the Row menu
        ' Any column with Sheet Link will have a COLUMN menu (which will always be bAttached=True)
        If Not mnu.bAttached Then Exit Sub

        btn = mnu.AddButton(Caption, Cmd, True, Nothing)

    End Sub

    Sub RemoveCommandFromMenus(ByVal Caption As String)
        Dim mnu As clsMenu

        On Error Resume Next
        mnu = Menus("CellMenu")
        If Err.Number <> 0 Then Exit Sub

        If Not mnu.bAttached Then Exit Sub

        mnu.RemoveButton(Caption)
    End Sub

    ''' <summary>
    ''' Works out the statistics for the range and, only when RangeStats reports success, adds the
    ''' same Quick Stats popup to both the cell and column menus.
    ''' </summary>
    Sub QuickStats(ByVal Range As Microsoft.Office.Interop.Excel.Range)
        Dim Stats As clsStats

        Stats = New clsStats
        If Stats.RangeStats(Range) Then
            Me.AddQuickStatsToMenu("CellMenu", Stats)

            Me.AddQuickStatsToMenu("ColumnMenu", Stats)

        End If

    End Sub

    ''' <summary>
    ''' Builds the Quick Stats popup on the named menu, with a section each for dates, text and
    ''' numbers, added only when the statistics flag that kind of value.
    ''' </summary>
    Sub AddQuickStatsToMenu(ByVal mnuName As String, ByVal Stats As clsStats)
        DebugPrint("AddQuickStatsToMenu Start")
        On Error Resume Next
        Dim b As Microsoft.Office.Core.CommandBarButton
        Dim e As Microsoft.Office.Core.CommandBarControl
        Dim m As clsMenu

        m = Menus(mnuName)
        If Err.Number <> 0 Then
            DebugPrint("AddQuickStatsToMenu Failed: Couldn't set Menu = Menus(" & mnuName & ")")
            Exit Sub
        End If
        If Not m.bAttached Then
            DebugPrint("AddQuickStatsToMenu Failed: Menu.bAttached = False")
            Exit Sub
        End If
        ' This caption is the one RemoveQuickStatsFromMenu deletes by, so both must be built from
        ' the same text.
        e = m.AddPopup(THISAPP & ":" & aaMsg(2672, " Quick Stats", False), "popup", True, Nothing)
        If e Is Nothing Then DebugPrint("AddQuickStatsToMenu Failed: Couldn't add popup menu")

        If Stats.bAreDates Then

            b = m.AddButton(aaMsg(2673, "Date Range = ", False) & Stats.DateRange & aaMsg(1793, " days", False), "", True, e)
            b = m.AddButton(aaMsg(2674, "Max Date = ", False) & Stats.maxDate, "", True, e)
            b = m.AddButton(aaMsg(2675, "Min Date = ", False) & Stats.minDate, "", True, e)
            b = m.AddButton(aaMsg(2676, "-# Dates = ", False) & Stats.nDates, "", True, e)

        End If

        If Stats.bAreStrings Then

            b = m.AddButton(aaMsg(2677, "Max = ", False) & Stats.maxString, "", True, e)
            b = m.AddButton(aaMsg(2678, "Min = ", False) & Stats.minString, "", True, e)
            b = m.AddButton(aaMsg(2679, "-# Text = ", False) & Stats.nStrings, "", True, e)

        End If

        If Stats.bAreNumbers Then

            ' Counts use no decimals, spreads use four and values use two, each formatted for the
            ' locale through xlLocaleFormat.
            b = m.AddButton(aaMsg(2680, "# Empty = ", False) & Format(Stats.nEmpty, xlLocaleFormat("#,##0")), "", True, e)
            b = m.AddButton(aaMsg(2681, "# Errs = ", False) & Format(Stats.nErrs, xlLocaleFormat("#,##0")), "", True, e)
            b = m.AddButton(aaMsg(2682, "# -ve = ", False) & Format(Stats.nNegItems, xlLocaleFormat("#,##0")), "", True, e)
            b = m.AddButton(aaMsg(2683, "# +ve = ", False) & Format(Stats.nPosItems, xlLocaleFormat("#,##0")), "", True, e)
            b = m.AddButton(aaMsg(2684, "# 0's = ", False) & Format(Stats.nZeroItems, xlLocaleFormat("#,##0")), "", True, e)
            b = m.AddButton(aaMsg(2685, "-# = ", False) & Format(Stats.n, xlLocaleFormat("#,##0")), "", True, e)
            b = m.AddButton(aaMsg(2686, "Sample Std = ", False) & Format(Stats.StdS, xlLocaleFormat("#,##0.0000")), "", True, e)
            b = m.AddButton(aaMsg(2687, "Sample Var = ", False) & Format(Stats.VarS, xlLocaleFormat("#,##0.0000")), "", True, e)
            b = m.AddButton(aaMsg(2688, "Pop Std = ", False) & Format(Stats.StdP, xlLocaleFormat("#,##0.0000")), "", True, e)
            b = m.AddButton(aaMsg(2689, "-Pop Var = ", False) & Format(Stats.VarP, xlLocaleFormat("#,##0.0000")), "", True, e)

            ' The range is worked out here as max minus min; for example, max 10 and min 2.5 show
            ' 7.50 where the locale uses "." for decimals.
            b = m.AddButton(aaMsg(2690, "Range = ", False) & Format(Stats.max - Stats.min, xlLocaleFormat("#,##0.00")), "", True, e)
            b = m.AddButton(aaMsg(2678, "Min = ", False) & Format(Stats.min, xlLocaleFormat("#,##0.00")), "", True, e)
            b = m.AddButton(aaMsg(2677, "Max = ", False) & Format(Stats.max, xlLocaleFormat("#,##0.00")), "", True, e)
            b = m.AddButton(aaMsg(2851, "Median = ", False) & Format(Stats.Median, xlLocaleFormat("#,##0.00")), "", True, e)
            b = m.AddButton(aaMsg(2856, "Mode = ", False) & Format(Stats.Mode, xlLocaleFormat("#,##0.00")), "", True, e)
            b = m.AddButton(aaMsg(2691, "-Avg = ", False) & Format(Stats.Avg, xlLocaleFormat("#,##0.00")), "", True, e)

            b = m.AddButton(aaMsg(2692, "Total = ", False) & Format(Stats.tNet, xlLocaleFormat("#,##0.00")), "", True, e)

        End If
        DebugPrint("AddQuickStatsToMenu End")
    End Sub

End Class
