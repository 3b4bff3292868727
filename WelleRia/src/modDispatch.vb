' Routes menu, keyboard-shortcut and ribbon commands to the add-in's actions. xlRibbonDispatch
' turns a ribbon control id into a command string, a caption and an expiry-check flag, then calls
' xlAddinDispatch. xlAddinDispatch wraps xlAddinDispatch0 between SetExcelCulture and
' ResetExcelCulture, and skips the reset when a branch has set the module-level bLeaveCulture.
' xlAddinDispatch0 parses the command and runs its checks in a fixed order: edit mode, command
' prefixes, open modal forms, licence state, toggled tool windows, sheet commands, and finally a
' form named after the command. ShowSheet activates a "workbook!sheet:row" target, and
' CreateNewForm builds a new form instance from a form key.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Core
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports stdole
Imports System
Imports System.Windows.Forms
Module modDispatch
	''' <summary>
	''' Holds the open workbook navigator so that a second "Navigator" dispatch can close the same
	''' instance; it is kept in step with bWorkbookNavigatorOpen.
	''' </summary>
	Private frmWKBNav As frmWKBNavigator
	Private frmRowViewer As frmRowView
	''' <summary>
	''' Public, unlike most of the other form references, so code outside this module can reach the
	''' open worksheet navigator.
	''' </summary>
	Public frmWKSNav As frmWKSNavigator
	Public frmSELNav As frmSelectionNavigator
	Private frmWKBHist As frmWKBHistory
	Private frmShortcuts1 As frmShortcuts
	''' <summary>
	''' Each open flag records whether its toggled window is currently shown. Dispatch closes the
	''' window when the flag is True and creates a new one when it is False, and the checkbox menus
	''' and ribbon controls are refreshed after the flag changes.
	''' </summary>
	Public bSelectionNavigatorOpen As Boolean = False
	Public bWorkbookNavigatorOpen As Boolean = False
	Public bWorksheetNavigatorOpen As Boolean = False
	Public bShortcutsOpen As Boolean = False
	Public bRowViewOpen As Boolean = False
	Public bWorkbookHistoryOpen As Boolean = False
	''' <summary>
	''' Set True by every branch that leaves a form open, so that xlAddinDispatch keeps the current
	''' culture for that form instead of resetting it.
	''' </summary>
	Private bLeaveCulture As Boolean = False
	Public Sub xlAddinDispatch(ByVal Param As String, Optional ByVal Caption As String = "", Optional ByVal bToggle As Boolean = True, Optional ByVal bChkExpired As Boolean = True)
		' note: we can change the regional settings on-the-fly (using SetExcelCulture)
		' but we must ensure that any forms opened from here are opened using the
		' user's regional settings. otherwise, we'll open the form as modal to protect
		' its integrity. if the form does not need to be modal, then do not set
		' bLeaveCulture = True in xlAddinDispatch0; the culture will then be reset.

		bLeaveCulture = False
		' The flag is cleared just before this call because it is module-level; a True left over
		' from the previous command would otherwise suppress the reset for this one.
		modExcelInternational.SetExcelCulture()
		xlAddinDispatch0(Param, Caption, bToggle, bChkExpired)
		' xlAddinDispatch0 runs under On Error Resume Next, so its failing statements are skipped
		' rather than raised, and this check is still reached after them.
		If Not bLeaveCulture Then
			modExcelInternational.ResetExcelCulture()
		End If

	End Sub
	''' <summary>
	''' Splits Param into fields, reads element 1 as the command and the later elements as
	''' arguments, then tries each handling stage in turn. Most branches exit as soon as they act,
	''' and any branch that opens or focuses a form sets bLeaveCulture. Callers that need the
	''' culture handling should go through xlAddinDispatch rather than calling this method directly.
	''' </summary>
	Public Sub xlAddinDispatch0(ByVal Param As String, Optional ByVal Caption As String = "", Optional ByVal bToggle As Boolean = True, Optional ByVal bChkExpired As Boolean = True)

		' workbook-level dispatcher
		' This function is called by menu item actions and by keyboard shortcuts

		Dim cmi As clsMenuItem

		' From here on, any failing statement is skipped and execution continues with the next
		' one. This covers a bad menu name in a "check" command and a form that fails to open.
		On Error Resume Next

		DebugPrint("Dispatch: " & Param)

		' The raw Param is stored before any validation, so even a command that is refused below,
		' for example because of edit mode, becomes the last command dispatched.
		xlaSaveSetting("Settings", "LastCommandDispatched", Param)

		Dim ChkExpired As Boolean = bChkExpired

		AddinModule.ExcelApp.ScreenUpdating = True

		' Nothing else runs while a cell is being edited. bLeaveCulture is still False here, so
		' the culture is reset afterwards.
		If xlEditMode() Then
			jwMsgBox(THISAPP & aaMsg(2561, " is not available while Excel is in 'Edit Mode'. Please finish editing your cell first.", False), True)
			DebugPrint("Dispatch: Excel is in edit mode. Exiting")
			Exit Sub
		End If


		' The conflict message appears only the first time, because the displayed flag is then
		' set; the command itself still goes ahead.
		If bExcelCultureConflict Then
			If Not bExcelCultureConflictMessageDisplayed Then
				MsgBox(ExcelCultureConflictMessage, MsgBoxStyle.Information)
				bExcelCultureConflictMessageDisplayed = True
			End If
		End If

		If Caption <> "" Then

			' The caption becomes the help page name. For example, "Tag Rows By Example" becomes
			' "TagRowsByExample" and then "tagrowsbyexample.html", and "Global Find/Replace"
			' becomes "globalfindreplace.html".
			Dim szTopic As String = Caption

			szTopic = Replace(szTopic, ".", "")
			szTopic = Replace(szTopic, " ", "")
			szTopic = Replace(szTopic, "&", "")
			szTopic = Replace(szTopic, "/", "")
			DebugPrint("Dispatch: Setting Help Topic: " & szTopic)
			HelpTopic = LCase(szTopic) & ".html"

		End If

		Dim wordArray() As String

		' If Param contains "|" anywhere, it is split only on "|", so commas inside its fields are
		' kept. Otherwise it is split on ",". Either way at most 16 fields are requested.
		If InStr(1, Param, "|", CompareMethod.Text) > 0 Then
			wordArray = ParseString(Param, "|", 16)
		Else
			wordArray = ParseString(Param, ",", 16)
		End If

		DebugPrint("Dispatch: ParseCSV returned " & wordArray(0) & " items. First item is [" & wordArray(1) & "]")

		Dim frm As System.Windows.Forms.Form

		Dim fileName As String
		Dim tName As String
		Dim result As Integer

		' A "check" command has the form check,menu,index,command. It toggles that checkbox menu
		' item, then moves the fourth field into element 1 so that the rest of the method handles
		' it as an ordinary command.
		If Mid(wordArray(1), 1, 5) = "check" Then
			' checkbox menu toggle
			cmi = oResources.Menus(wordArray(2)).MenuItems(jwVal(wordArray(3)))
			cmi.Check()
			' now just treat the rest as if the param value
			wordArray(1) = wordArray(4)
		End If

		' A "!" prefix launches the rest of the field after variable substitution. It returns
		' before the modal-form guard runs, so gModalFormDone is left unchanged.
		If Mid(wordArray(1), 1, 1) = "!" Then

			' starting a program
			tName = oResources.Variables("main").SubstituteVariables(Mid(wordArray(1), 2))
			x3264.ShellExecute(0, "open", tName, "", "", 1)
			Exit Sub

		End If

		' An "@" prefix passes the rest of the field to xlShowSheet and ends the dispatch, again
		' before the modal-form guard.
		If Mid(wordArray(1), 1, 1) = "@" Then
			xlShowSheet(Mid(wordArray(1), 2))
			Exit Sub
		End If

		Dim bForms As Boolean

		' While a modal form is marked as running, every open form that is not a special form is
		' brought forward. If at least one exists, the request is dropped and the culture is left
		' alone for that form. If none exist, the method carries on and marks the modal state as
		' done.
		If Not gModalFormDone Then
			' if there is a modal form running, activate it instead of this dispatch request
			DebugPrint("Dispatch: gModal form detected. Form count = " & System.Windows.Forms.Application.OpenForms.Count)
			bForms = False
			If System.Windows.Forms.Application.OpenForms.Count > 0 Then
				For	Each frm In System.Windows.Forms.Application.OpenForms
					DebugPrint("Detected form " & frm.Name)
					If Not IsASpecialForm(frm) Then
						DebugPrint("Showing form " & frm.Name)
						frm.Show()
						frm.Select()
						bForms = True
					End If
				Next
				If bForms Then
					' if there are forms running other than the special ones, exit here
					DebugPrint("Dispatch: Exit Function")
					bLeaveCulture = True
					Exit Sub
				End If
			End If
		End If

		' Set even when the guard found no forms, so a stale False cannot block later dispatches.
		gModalFormDone = True

		' Reset and BuyNow exit without setting bLeaveCulture, so the culture is reset for them;
		' Register and About keep it for the forms they open.
		If wordArray(1) = "Reset" Then
			xlAddinReset()
			Exit Sub

		ElseIf wordArray(1) = "Register" Then

			frm = xlaShowForm("Register", True, True, True, Nothing)

			bLeaveCulture = True

		ElseIf wordArray(1) = "BuyNow" Then
			DoBuyNow()
			Exit Sub
		ElseIf wordArray(1) = "About" Then

			frm = xlaShowForm("About", True, True, True, Nothing)

			bLeaveCulture = True

		Else

			' The trailing space in "Help " is part of the match. "Help Contents" opens the
			' contents, and "Help Foo" passes "Foo" as the topic.
			If Left(wordArray(1), 5) = "Help " Then
				fileName = Mid(wordArray(1), 6)
				If fileName = "Contents" Then
					DisplayHelpContents()
				Else
					DisplayHelpTopic(fileName)
				End If
			ElseIf wordArray(1) = "Updates" Then
				' Updates are refused while any sheet has unsaved changes. During an automatic
				' update the refusal is silent; otherwise a message is shown.
				If xlAnySheetsDirty() Then
					If gAutoUpdateInProgress Then
						Exit Sub
					End If
					jwMsgBox(aaMsg(2563, "One or more worksheets have not been saved. Please save your work and try again.", False), True)
				Else
					AutoUpdateCheck()
					bLeaveCulture = True
				End If

			ElseIf wordArray(1) = "GettingStarted" Then
				result = x3264.ShellExecute(0, "open", GettingStartedDocument, "", "", 1)
				ScriptEmitVBARunCommand(wordArray(1))

			Else

				' These commands skip the licence check below even when the caller asked for it.
				Select Case wordArray(1)

					Case "WorkbookHistory", "Navigator", "RowView", "WSNavigator", "SelectionNavigator", "OpenWorkBookIndex", "WorksheetIndex", "FileRevert", "WorkbookIndex", "IndexWorkbooks", "FindInWorkbooks", "Web", "OpenSampleWorkBook", "Preferences"
						ChkExpired = False
				End Select

				' The licence gate applies only when bUsingAS is set and the copy is unregistered.
				' An expired copy always gets the expired form and stops. Otherwise the nag form
				' is shown once, with the original Param, Caption and bToggle passed on so the
				' command can continue from it. After that bNag stays True, and later commands
				' pass straight through.
				If ChkExpired Then

					If bUsingAS Then
						If Not bRegistered Then
							If bExpired Then
								' force registration
								xlaShowForm("RegisterExpired", True, True, True, Nothing)
								bLeaveCulture = True
								Exit Sub
							ElseIf Not bNag Then
								bNag = True
								frm = xlaShowFormWithContinue("RegisterNag", Param, Caption, bToggle)
								bLeaveCulture = True
								Exit Sub
							End If
						End If
					End If

				End If

				' Only captioned commands that have passed the licence gate are added to the
				' recent-commands menu.
				If Caption <> "" Then oResources.UpdateRecentMenuPopup(Caption, Param)

				Select Case wordArray(1)

					Case "Cancel"
						Exit Sub
					Case "ShowUnderlyingCells"
							frm = xlaShowForm("CellValues", False, False, True, Nothing)
							ScriptEmitVBARunCommand(wordArray(1))
							bLeaveCulture = True
							Exit Sub

					Case "OpenSampleWorkBook"
						xlOpenSampleWorkbook()
						ScriptEmitVBARunCommand(wordArray(1))

					Case "OpenWorkBookIndex"
						If isFile(PathAppend(UserFolder(), THISAPPABBREV & xlIndexWorkbookName(), "", "")) Then
							xlOpenIndexWorkbook()
						Else
							jwMsgBox(aaMsg(3007, "You have not indexed any workbooks or the workbook index has been moved or deleted.", False), True)
						End If
						ScriptEmitVBARunCommand(wordArray(1))

					Case "Web"
						NetUtils.BrowseWeb(oResources.Variables("main").SubstituteVariables("%otwurl%"))
					Case "TopAuditTests"
						xlOpenTopAuditTests()
					' Same pattern as the other toggled windows; this case also sets bLeaveCulture
					' before the bToggle check, so a focused existing form keeps its culture.
					Case "Shortcuts"
						' bToggle check is a bug fix as the forms get messed up when activating the
						' window and trying to close it all in the same shot
						bLeaveCulture = True
						' With bToggle False, an existing Shortcuts form is only focused, never
						' closed; the toggle below runs only when no such form exists.
						If Not bToggle Then
							frm = xlaGetExistingForm("frmShortcuts")
							If frm IsNot Nothing Then
								frm.Show()
								frm.Select()
								Exit Sub
							End If
						End If
						If bShortcutsOpen Then
							frmShortcuts1.Close()
							bShortcutsOpen = False
						Else
							frmShortcuts1 = New frmShortcuts
							' If Initialize fails, the reference is dropped and the flag stays
							' False, so the next dispatch tries again with a new form.
							If frmShortcuts1.Initialize() Then
								frmShortcuts1.Show()
								bShortcutsOpen = True
							Else
								frmShortcuts1 = Nothing
							End If
						End If
						oResources.UpdateCheckboxMenus()
						oAddin.InvalidateRibbonControl("adShortcutsCheckbox")
					Case "Navigator"
						bLeaveCulture = True

						If Not bToggle Then
							frm = xlaGetExistingForm("frmWKBNavigator")
							If frm IsNot Nothing Then
								frm.Show()
								frm.Select()
								oAddin.InvalidateRibbonControl("adWorkbooksNavigatorCheckbox")
								Exit Sub
							End If
						End If

						If bWorkbookNavigatorOpen Then
							frmWKBNav.Close()
							bWorkbookNavigatorOpen = False
						Else
							' The navigator's properties are set before Initialize is called, and
							' the form is shown owned by xlWindow.
							frmWKBNav = New frmWKBNavigator
							frmWKBNav.bSelectWks = False
							frmWKBNav.bSelectWkb = False
							frmWKBNav.Text = aaMsg(3284, "Workbook Navigator", False)
							frmWKBNav.sNewSheetNameTemplate = "@"
							' If Initialize returns False, the flag stays False and the form is
							' never shown, so the next dispatch constructs a fresh navigator.
							If frmWKBNav.Initialize() Then
								bWorkbookNavigatorOpen = True
								frmWKBNav.Show(xlWindow)
							End If
						End If
						' The menus and ribbon checkbox are refreshed on both the open and the
						' close path so that they match the new flag value.
						oResources.UpdateCheckboxMenus()
						oAddin.InvalidateRibbonControl("adWorkbooksNavigatorCheckbox")
					Case "RowView"
						bLeaveCulture = True

						' Same focus-instead-of-toggle rule as Navigator when bToggle is False.
						If Not bToggle Then
							frm = xlaGetExistingForm("frmRowView")
							If frm IsNot Nothing Then
								frm.Show()
								frm.Select()
								oAddin.InvalidateRibbonControl("adRowViewCheckbox")
								Exit Sub
							End If
						End If

						If bRowViewOpen Then
							frmRowViewer.Close()
							bRowViewOpen = False
						Else
							frmRowViewer = New frmRowView
							If frmRowViewer.Initialize() Then
								bRowViewOpen = True
								frmRowViewer.Show(xlWindow)
							End If
						End If
						oResources.UpdateCheckboxMenus()
						oAddin.InvalidateRibbonControl("adRowViewCheckbox")
					Case "WSNavigator"
						bLeaveCulture = True

						' Same focus-instead-of-toggle rule as Navigator when bToggle is False.
						If Not bToggle Then
							frm = xlaGetExistingForm("frmWKSNavigator")
							If frm IsNot Nothing Then
								frm.Show()
								frm.Select()
								oAddin.InvalidateRibbonControl("adWorksheetNavigatorCheckbox")
								Exit Sub
							End If
						End If

						If bWorksheetNavigatorOpen Then
							frmWKSNav.Close()
							bWorksheetNavigatorOpen = False
						Else
							frmWKSNav = New frmWKSNavigator
							If frmWKSNav.Initialize() Then
								bWorksheetNavigatorOpen = True
								frmWKSNav.Show(xlWindow)
							End If
						End If
						oResources.UpdateCheckboxMenus()
						oAddin.InvalidateRibbonControl("adWorksheetNavigatorCheckbox")
					Case "SelectionNavigator"
						bLeaveCulture = True

						' This case has no bToggle branch, so the selection navigator always
						' toggles, even when the caller passed bToggle False.
						If bSelectionNavigatorOpen Then
							frmSELNav.Close()
							bSelectionNavigatorOpen = False
						Else
							frmSELNav = New frmSelectionNavigator
							If frmSELNav.Initialize() Then
								bSelectionNavigatorOpen = True
								frmSELNav.Show(xlWindow)
							End If
						End If
						oResources.UpdateCheckboxMenus()
						oAddin.InvalidateRibbonControl("adSelectionNavigatorCheckbox")
					Case "WorkbookHistory"
						bLeaveCulture = True

						' Same focus-instead-of-toggle rule as Navigator when bToggle is False,
						' but the ribbon checkbox is not refreshed on the focus path.
						If Not bToggle Then
							frm = xlaGetExistingForm("frmWKBHistory")
							If frm IsNot Nothing Then
								frm.Show()
								frm.Select()
								Exit Sub
							End If
						End If

						If bWorkbookHistoryOpen Then
							frmWKBHist.Close()
							bWorkbookHistoryOpen = False
						Else
							frmWKBHist = New frmWKBHistory
							' On a failed Initialize the reference is cleared, as in the Shortcuts
							' case.
							If frmWKBHist.Initialize() Then
								frmWKBHist.Show(xlWindow)
								bWorkbookHistoryOpen = True
							Else
								frmWKBHist = Nothing
							End If
						End If
						oResources.UpdateCheckboxMenus()
						oAddin.InvalidateRibbonControl("adWorkbooksHistoryCheckbox")
						ScriptEmitVBARunCommand(wordArray(1))
					Case "Extensions"
						bLeaveCulture = True
						xlaShowForm("Extensions", False, False, True, Nothing)
					' Every command not named above lands here. Sheet commands run only when a
					' sheet is open; anything unmatched falls through to the form handling below.
					Case Else

						If xlIsASheetOpen() Then

							' The selection is adjusted for every command reaching this point
							' except FillCells and TagCells, including commands that later open a
							' form, such as "Summarize".
							If wordArray(1) <> "FillCells" And wordArray(1) <> "TagCells" Then xlAdjustSelectionToUsedRange()

							' Each case here acts and exits, so none of them reaches the form
							' path. Those that call ScriptEmitVBARunCommand pass it the command
							' name.
							Select Case wordArray(1)

								Case "FindIn"
									' FindIn is the only sheet command here that takes an
									' argument, read from the second field of Param.
									xlFindIn(wordArray(2))
									Exit Sub
								Case "InsertNRows"
									xlInsertNRows()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "InsertNColumns"
									xlInsertNColumns()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "FileRevert"
									xlFileRevert()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "ReorderWorksheetTabs"
									xlReorderWorksheetTabs()
									Exit Sub
								Case "DuplicateSheet"
									xlDuplicateSheet()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "FormatSheet"
									xlFormatSheet()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "WorksheetIndex"
									xlIndexSheets("")
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "TransposeCells"
									xlTransposeCells("", False)
									Exit Sub
								Case "TransposeCrossTab"
									xlTransposeCells("", True)
									Exit Sub
								Case "ToggleGridLines"
									ExcelViewSettings.xlToggleGridLines()
									Exit Sub
								Case "ToggleZeroValues"
									ExcelViewSettings.xlToggleZeroValues()
									Exit Sub
								Case "TogglePageBreaks"
									ExcelViewSettings.xlTogglePageBreaks()
									Exit Sub
								Case "ToggleRowColHeaders"
									ExcelViewSettings.xlToggleRowColHeaders()
									Exit Sub
								Case "ToggleFormulas"
									ExcelViewSettings.xlToggleFormulas()
									Exit Sub
								Case "Freeze"
									' Passes the negation of the current FreezePanes state, so
									' repeated dispatches alternate between freezing and
									' unfreezing.
									xlFreezeColumnNames(Not AddinModule.ExcelApp.ActiveWindow.FreezePanes)
									Exit Sub
								Case "FormulasToValues"
									ExcelCellConversion.xlFormulasToValues()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "ValuesToDate"
									ExcelCellConversion.xlValuesToDate()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "TextValuesToDate"
									ExcelCellConversion.xlTextValuesToDate()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "ValuesToNumbers"
									ExcelCellConversion.xlValuesToNumbers()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "ValuesToText"
									ExcelCellConversion.xlValuesToText(0)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "ValuesToTextLZ"
									On Error Resume Next
									' The InputBox defaults to "0". A reply of "0", or the empty
									' string returned on Cancel, changes nothing. A reply of "8"
									' leads to xlValuesToText(8).
									fileName = InputBox(aaMsg(3157, "Desired column width?", False), aaMsg(3158, "Add leading zeros", False), "0")
									If fileName <> "0" AndAlso fileName <> "" Then
										ExcelCellConversion.xlValuesToText(CInt(jwVal(fileName)))
										ScriptEmitVBARunCommand(wordArray(1))
									End If
									Exit Sub
								Case "Ltrim"
									ExcelCellConversion.xlValuesToTrim(0)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "Trim"
									ExcelCellConversion.xlValuesToTrim(1)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "Alltrim"
									ExcelCellConversion.xlValuesToTrim(2)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "RemoveSpaces"
									ExcelCellConversion.xlValuesToTrim(3)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "ReplaceMultipleSpaces"
									ExcelCellConversion.xlValuesToTrim(4)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "LowerCase"
									ExcelCellConversion.xlValuesToCase(0)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "UpperCase"
									ExcelCellConversion.xlValuesToCase(1)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "ProperCase"
									ExcelCellConversion.xlValuesToCase(2)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "RemoveNonPrintingChars"
									ExcelCellConversion.xlRemoveNonPrintingChars()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "RemoveNonAlphabetic"
									ExcelCellConversion.xlRemoveAlphaNumeric(1)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "RemoveNonNumeric"
									ExcelCellConversion.xlRemoveAlphaNumeric(2)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "RemoveNonAlphaNumeric"
									ExcelCellConversion.xlRemoveAlphaNumeric(3)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "RemoveHyperlinks"
									ExcelCellConversion.xlRemoveHyperlinks()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "NavigateTop"
									' The first argument gives the vertical direction and the
									' second the horizontal one: 1 or -1 picks the first or last
									' end, and 0 leaves that axis alone.
									xlGoto(1, 0, False, False)
									Exit Sub
								Case "NavigateBottom"
									xlGoto(-1, 0, False, False)
									Exit Sub
								Case "NavigateLeftmost"
									xlGoto(0, 1, False, False)
									Exit Sub
								Case "NavigateRightmost"
									xlGoto(0, -1, False, False)
									Exit Sub
								Case "SelectTaggedCells"
									xlSelectTaggedCells("", "", True)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "ClearTags"
									xlClearTags()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "InvertTags"
									xlInvertTags("", "", True)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "TagEvenRows"
									xlTagOddEven(2, "", "")
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "TagOddRows"
									xlTagOddEven(3, "", "")
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "TagEveryNthRow"
									xlTagEveryNthRow()
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "TagRowsByFormat"
									xlTagRowsByFormat("", "")
									Exit Sub
								' The aliases BlankRows and TagBlankRows both pass "TagBlankRows"
								' on, so either name produces the same emitted command.
								Case "BlankRows", "TagBlankRows"
									xlTagBlankRows("", "")
									ScriptEmitVBARunCommand("TagBlankRows")
									Exit Sub
								' The aliases BlankCells and TagBlankCells are handled the same
								' way, with "TagBlankCells" passed on.
								Case "BlankCells", "TagBlankCells"
									xlTagBlankCells("", "", True)
									ScriptEmitVBARunCommand("TagBlankCells")
									Exit Sub
								Case "TagCells"
									xlTagCells(True, "", "")
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub

								Case "CopyTags"
									xlCopyTags()
									Exit Sub
								Case "MoveTags"
									xlMoveTags()
									Exit Sub
								Case "DeleteTags"
									xlDeleteTags()
									Exit Sub
								Case "DeleteTagCols"
									xlDeleteTagCols("", "")
									Exit Sub
								Case "FormatTaggedRows"
									' The rows are formatted only when wksSchema.Init succeeds;
									' the command exits either way.
									If wksSchema.Init() Then wksSchema.FormatTaggedRows(True)
									Exit Sub
								Case "FindFirstTag"
									' The four find cases pass 0, 3, 1 and 2 for first, last, next
									' and previous respectively.
									xlFindTags(0)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "FindLastTag"
									xlFindTags(3)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "FindNextTag"
									xlFindTags(1)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
								Case "FindPrevTag"
									xlFindTags(2)
									ScriptEmitVBARunCommand(wordArray(1))
									Exit Sub
							End Select

						End If

						' Reached by any command not handled above, and also by sheet commands
						' when no sheet is open. The culture is kept because a form is expected to
						' open.
						bLeaveCulture = True
						' Manage A Form
						'
						If xlAddinStatus Then
							If System.Windows.Forms.Application.OpenForms.Count > 0 Then
								For	Each frm In System.Windows.Forms.Application.OpenForms
									If Not IsASpecialForm(frm) Then
										frm.Show()
										frm.Select()
									End If
								Next
							End If
							xlAddinStatus = False
						End If

						' ImportODBC and WorkbookIndex open without an active sheet. Every other
						' command needs one and otherwise only gets a message. The form key is the
						' command string itself.
						If wordArray(1) = "ImportODBC" Then
							xlaShowForm("ImportODBC", False, True, True, Nothing)
						ElseIf wordArray(1) = "WorkbookIndex" Then
							xlaShowForm("WorkbookIndex", False, True, True, Nothing)
						ElseIf Not xlIsASheetOpen() Then
							jwMsgBox(aaMsg(3285, "There is no active worksheet selected", False), True)
						Else
							xlaShowForm(wordArray(1), False, True, True, Nothing)
						End If


				End Select
			End If
		End If

	End Sub

	''' <summary>
	''' Workbook-dropdown controls are handled from their tag. Every other control id maps to one
	''' xlAddinDispatch call, and ids that match no case do nothing.
	''' </summary>
	Public Sub xlRibbonDispatch(ByVal CtrlId As String, ByVal CtrlTag As String)
		' This function gets the CtrlTag value of the selected Ribbon Control
		' In this design, the CtrlTag is used to store the secondary command parameter
		'
		' 7/10/2013: select the workbook/worksheet shown in the workbook dropdown
		Dim sKey, sVal, sSheet As String
		Dim pos As Integer

		' The error handler is installed only when bVBIDE is False; otherwise errors propagate to
		' the caller.
		If Not bVBIDE Then On Error GoTo DispatchError
		' The tag must contain " s=" after its first character. For example, in "b=Book1.xlsx
		' s=Sheet2" the marker sits at position 13, so sVal takes the ten characters from position
		' 3, "Book1.xlsx", and sSheet is "Sheet2".
		If Left(CtrlId, 11) = "adWorkbooks" And InStr(1, CtrlTag, " s=", CompareMethod.Text) > 1 Then

			sKey = CtrlTag

			pos = InStr(1, sKey, " s=", CompareMethod.Text)


			If (pos > 1) Then
				sVal = Mid(sKey, 3, pos - 3)
				sSheet = Mid(sKey, pos + 3)
				DebugPrint("Activating " & sKey)
				' This replaces the DispatchError handler for the rest of the method, so a missing
				' workbook or sheet is skipped without a message.
				On Error Resume Next
				AddinModule.ExcelApp.Workbooks(sVal).Windows(1).Visible = True
				AddinModule.ExcelApp.Workbooks(sVal).Worksheets(sSheet).Visible = True
				AddinModule.ExcelApp.Workbooks(sVal).Worksheets(sSheet).Activate()
				oResources.SetCurrentSheet("")
				oAddin.InvalidateRibbonControl("adWorkbooksMenu")
			End If

			' Tagged workbook controls always return here and never reach the mapping below.
			Exit Sub
		End If


		' The fourth argument sets bChkExpired; where it is omitted, it defaults to True. Captions
		' drive both the help topic and the recent-commands menu, so entries without a caption
		' update neither.
		Select Case CtrlId
			Case "adExtensions", "adRExtensions" : xlAddinDispatch("Extensions", , , False)
			' "Macros" matches no named command, so it reaches the generic path in
			' xlAddinDispatch0, which adjusts the selection when a sheet is open and then asks
			' xlaShowForm for a form with that name.
			Case "adMacros" : xlAddinDispatch("Macros")

			Case "adHelp" : xlAddinDispatch("Help Contents", "Help", , False)

			Case "adOpenGettingStartedGuide" : xlAddinDispatch("GettingStarted", "Getting Started", , False)

			Case "adOpenSampleWorkBook", "adHelpOpenSampleWorkBook" : xlAddinDispatch("OpenSampleWorkBook", "Open WelleRia Sample Workbook", , False)

			' TopAuditTests passes True and is not on the exempt list, so it goes through the
			' licence gate.
			Case "adTopAuditTests" : xlAddinDispatch("TopAuditTests", , , True)

			Case "adOnTheWeb" : xlAddinDispatch("Web", "WelleRia On The Web", , False)

			Case "adOnlineUpdates" : xlAddinDispatch("Updates", "WelleRia Online Updates", , False)
			Case "adAbout" : xlAddinDispatch("About", "About WelleRia", , False)
			Case "adRegister" : xlAddinDispatch("Register", "Register WelleRia", , False)

			Case "adBuyNow" : xlAddinDispatch("BuyNow", "Buy or Upgrade the Software", , False)

			Case "adOptions" : xlAddinDispatch("Preferences", "Options", , False)

			Case "adGroupSummary" : xlAddinDispatch("Summarize", "Group Summary", , True)
			Case "adTopBottomItems" : xlAddinDispatch("Top10", "Top/Bottom Items", , True)
			Case "adDuplicates" : xlAddinDispatch("Duplicates", "Duplicates", , True)
			Case "adAge" : xlAddinDispatch("Aging", "Age", , True)

			Case "adStrata" : xlAddinDispatch("Stratify", "Strata", , True)

			Case "adGaps" : xlAddinDispatch("Gaps", "Gaps", , True)

			Case "adStats" : xlAddinDispatch("Stats", "Descriptive Statistics", , True)

			Case "adDigitalAnalysis" : xlAddinDispatch("Benford", "Digital Analysis", , True)

			Case "adSampling" : xlAddinDispatch("RandomSample", "Sample", , True)

			Case "adMergeSheets" : xlAddinDispatch("Merge", "Merge Sheets", , True)
			Case "adMatchSheets" : xlAddinDispatch("Match", "Match Sheets", , True)
			Case "adCompareSheets" : xlAddinDispatch("Compare", "Compare Sheets", , True)
			Case "adQuerySheetsByFormula" : xlAddinDispatch("QBF", "Query By Formula", , True)
			Case "adQuerySheetsByExample" : xlAddinDispatch("QBE", "Query By Example", , True)
			Case "adSplitSheetByGroup" : xlAddinDispatch("SplitSheetByGroup", "Split Sheet By Group", , True)

			Case "adSplitSheetByDate" : xlAddinDispatch("SplitSheetByDate", "Split Sheet By Date", , True)
			Case "adSortToNewSheet" : xlAddinDispatch("Sort", "Sort To New Sheet", , True)
			Case "adTagSelectedRows" : xlAddinDispatch("TagCells", "Tag Selected Rows", , True)
			Case "adTagRowsByColumnValue" : xlAddinDispatch("TagRowsByColumnValue", "Tag Rows By Column Value", , True)
			Case "adTagRowsByExample" : xlAddinDispatch("QBETag", "Tag Rows By Example", , True)
			Case "adTagRowsByFormula" : xlAddinDispatch("QBFTag", "Tag Rows By Formula", , True)
			Case "adTagRowsByMatch" : xlAddinDispatch("MatchTag", "Tag Rows By Match", , True)
			Case "adTagRowsWithSimilarFormatToCurrentRow" : xlAddinDispatch("TagRowsByFormat", "Tag Rows With Similar Format To Current Row", , True)
			Case "adTagEvenNumberedRows" : xlAddinDispatch("TagEvenRows", "Tag Even Numbered Rows", , True)

			Case "adTagOddNumberedRows" : xlAddinDispatch("TagOddRows", "Tag Odd Numbered Rows", , True)
			Case "adTagEveryNthRow" : xlAddinDispatch("TagEveryNthRow", "Tag Every Nth Row", , True)
			Case "adTagBlankRows" : xlAddinDispatch("BlankRows", "Tag Blank Rows", , True)
			Case "adTagRowsWithBlankCells" : xlAddinDispatch("BlankCells", "Tag Rows With Blank Cells", , True)

			Case "adClearTags" : xlAddinDispatch("ClearTags", "Clear Tags", , True)
			Case "adInvertTags" : xlAddinDispatch("InvertTags", "Invert Tags", , True)
			Case "adCopyTags" : xlAddinDispatch("CopyTags", "Copy Tags", , True)
			Case "adMoveTags" : xlAddinDispatch("MoveTags", "Move Tags", , True)
			Case "adDeleteTags" : xlAddinDispatch("DeleteTags", "Delete Tags", , True)
			Case "adSelectTaggedRows" : xlAddinDispatch("SelectTaggedCells", "Select Tagged Cells", , True)

			Case "adFormatTaggedRows" : xlAddinDispatch("FormatTaggedRows", , , True)

			Case "adFindFirstTag" : xlAddinDispatch("FindFirstTag", "Find First Tag", , True)

			Case "adFindNextTag" : xlAddinDispatch("FindNextTag", "Find Next Tag", , True)

			Case "adFindPreviousTag" : xlAddinDispatch("FindPrevTag", "Find Previous Tag", , True)

			Case "adFindLastTag" : xlAddinDispatch("FindLastTag", "Find Last Tag", , True)

			Case "adArrangeColumns" : xlAddinDispatch("ArrangeColumns", "Arrange Columns", , True)
			Case "adAddCalculatedColumns" : xlAddinDispatch("AddCalculatedColumns", "Add Calculated Columns", , True)
			Case "adSplitColumns" : xlAddinDispatch("SplitColumn", "Split Columns", , True)
			Case "adCombineColumns" : xlAddinDispatch("CombineColumns", "Combine Columns", , True)
			Case "adColumnProperties" : xlAddinDispatch("ShowUnderlyingCells", "Column Properties", , True)
			Case "adCellTextToProperCase" : xlAddinDispatch("ProperCase", "Cell Text To Proper Case", , True)

			Case "adCellTextToUpperCase" : xlAddinDispatch("UpperCase", "Cell Text To Upper Case", , True)

			Case "adCellTextToLowerCase" : xlAddinDispatch("LowerCase", "Cell Text To Lower Case", , True)

			Case "adRemoveLeadingSpaces" : xlAddinDispatch("Ltrim", "Remove Leading Spaces", , True)
			Case "adRemoveTrailingSpaces" : xlAddinDispatch("Trim", "Remove Trailing Spaces", , True)
			Case "adRemoveLeadingTrailingSpaces" : xlAddinDispatch("Alltrim", "Remove Leading And Trailing Spaces", , True)

			Case "adRemoveAllSpaces" : xlAddinDispatch("RemoveSpaces", "Remove All Spaces", , True)

			Case "adReplaceMultiSpaces" : xlAddinDispatch("ReplaceMultipleSpaces", "Replace Multiple Spaces With Single Space", , True)
			Case "adRemoveNonPrintingCharacters" : xlAddinDispatch("RemoveNonPrintingChars", "Remove Non-Printing Characters", , True)

			Case "adRemoveNonAlphabeticCharacters" : xlAddinDispatch("RemoveNonAlphabetic", "Remove Non Alphabetic", , True)
			Case "adRemoveNonNumericCharacters" : xlAddinDispatch("RemoveNonNumeric", "Remove Non Numeric", , True)
			Case "adRemoveNonAlphaNumericCharacters" : xlAddinDispatch("RemoveNonAlphaNumeric", "Remove Non Alphanumeric", , True)

			' This bare id and adRemoveHyperlinks below dispatch the same command; only the
			' ad-prefixed one passes a caption.
			Case "RemoveHyperlinks" : xlAddinDispatch("RemoveHyperlinks", , , True)

			Case "adFormulasToValues" : xlAddinDispatch("FormulasToValues", "Formulas To Values", , True)

			Case "adCellTextToDate" : xlAddinDispatch("TextValuesToDate", "Cell Text To Dates", , True)

			Case "adCellsToDate" : xlAddinDispatch("ValuesToDate", "Cells To Dates", , True)

			Case "adCellsToNumber" : xlAddinDispatch("ValuesToNumbers", "Cells To Numbers", , True)

			Case "adCellsToText" : xlAddinDispatch("ValuesToText", "Cells To Text", , True)

			Case "adCellsToTextLZ" : xlAddinDispatch("ValuesToTextLZ", "Add Leading Zeros", , True)

			Case "adRemoveHyperlinks" : xlAddinDispatch("RemoveHyperlinks", "Remove Hyperlinks", , True)

			Case "adFillSelectedCells" : xlAddinDispatch("FillCells", "Fill Selected Cells", , True)
			Case "adConvertSelectedCells" : xlAddinDispatch("ConvertCells", "Convert Selected Cells", , True)
			Case "adTransposeSelectedCells" : xlAddinDispatch("TransposeCells", "Transpose Selected Cells", , True)
			Case "adFindInWorkbooks" : xlAddinDispatch("FindInWorkbooks", "Global Find/Replace", , False)

			Case "adIndexSheets" : xlAddinDispatch("WorksheetIndex", "Index Sheets", , False)

			Case "adIndexWorkbooks" : xlAddinDispatch("WorkbookIndex", "Index Workbooks", , False)

			Case "adOpenWorkBooksIndex" : xlAddinDispatch("OpenWorkBookIndex", "Open Workbook Index", , False)

			' The double space in the caption disappears when the help topic is built, giving
			' "filefolderlistings.html".
			Case "adWorkbooksImportFolderLists" : xlAddinDispatch("ImportFolderLists", "File  Folder Listings", , False)


			Case "adWorkbooksImportODBC" : xlAddinDispatch("ImportODBC", "ODBC Tables", , False)
			Case "adRevertWorkBook" : xlAddinDispatch("FileRevert", "Revert", , False)
			' These two cases omit the expiry flag, so the default True applies and the licence
			' gate runs.
			Case "adFormatSheet" : xlAddinDispatch("FormatSheet", "Format Sheet")
			Case "adDuplicateSheet" : xlAddinDispatch("DuplicateSheet", "Duplicate Sheet")

		End Select


		Exit Sub
' Reached only when bVBIDE is False and before the tagged-workbook branch switches error handling
' off. The description is both logged and shown.
DispatchError:
		DebugPrint("Ribbon Handler Error: " & Err.Description)


		MsgBox(Err.Description)


	End Sub
	''' <summary>
	''' Parses "workbook!sheet" with an optional ":row". For example, "Book1.xlsx!Data:25" gives
	''' workbook "Book1.xlsx", sheet "Data" and row 25. A string without "!" is ignored, and the
	''' split happens at the first "!".
	''' </summary>
	Public Sub ShowSheet(ByVal sht As String)
		Dim wbName As String
		Dim sheetName As String
		Try

			Dim pos As Integer
			Dim iRow As Integer = -1
			pos = InStr(1, sht, "!", CompareMethod.Binary)
			If pos <= 0 Then Exit Sub
			wbName = Mid(sht, 1, pos - 1)
			sheetName = Mid(sht, pos + 1)

			' Excel does not allow ":" in sheet names, so the first colon after the "!" starts the
			' row number.
			pos = InStr(1, sheetName, ":")

			If pos > 0 Then
				iRow = CInt(jwVal(Mid(sheetName, pos + 1)))
				sheetName = Mid(sheetName, 1, pos - 1)
			End If

			' The window is unhidden in its own Try so that a failure there does not prevent the
			' sheet from being unhidden and activated.
			Try
				AddinModule.ExcelApp.Workbooks(wbName).Windows(1).Visible = True
			Catch ex As Exception

			End Try

			Try
				AddinModule.ExcelApp.Workbooks(wbName).Worksheets(sheetName).Visible = True
				AddinModule.ExcelApp.Workbooks(wbName).Worksheets(sheetName).Activate()
			Catch ex As Exception

			End Try
			oResources.SetCurrentSheet("")
			' A row of 0 or less, including the default -1 when no ":" was given, leaves the
			' active cell where the activation put it.
			If iRow > 0 Then
				' Goto with Scroll True brings the target to the top-left of the window.
				AddinModule.ExcelApp.Goto(xlRC(iRow, 1), True)
			End If
		Catch ex As Exception
			MsgBoxDebugPrint("ShowSheet: " & sht & ": " & ex.Message, 16, Nothing)
		End Try
	End Sub

	''' <summary>
	''' Returns a new, unshown form for a known key, or Nothing for an unknown key or when
	''' construction throws (the error is logged). Several keys are aliases of one form, and the
	''' "Tag" keys reuse the query forms with bTag set.
	''' </summary>
	Public Function CreateNewForm(ByVal frmName As String) As Object

		CreateNewForm = Nothing

		' gMacroRunning is cleared on every call, before the key is checked, so even an unknown
		' key resets it.
		gMacroRunning = False

		Try

			Select Case frmName

				Case "About"
					CreateNewForm = New frmAbout

				Case "RegisterGetKey"
					CreateNewForm = New frmRegisterGetKey

				Case "RegisterNag"
					CreateNewForm = New frmRegisterNag

				Case "RegisterExpired"
					CreateNewForm = New frmRegisterExpired

				Case "Register"
					CreateNewForm = New frmRegister

				Case "Duplicates"
					CreateNewForm = New frmDuplicates

				Case "Stats"
					CreateNewForm = New frmStats

				Case "AddCalculatedColumns"
					CreateNewForm = New frmAddCalculatedColumns

				Case "Extensions"
					CreateNewForm = New frmExtensions

				Case "Summarize"
					CreateNewForm = New frmSummarize

				Case "Compare"
					CreateNewForm = New frmCompareSheets

				Case "Merge"
					CreateNewForm = New frmMerge

				Case "ImportODBC"
					CreateNewForm = New frmImportDB

				Case "ImportFolderLists", "ImportFileFolderListings"


					CreateNewForm = New frmImportFileAndFolderListings

				Case "WorkbookIndex", "IndexWorkbooks"
					CreateNewForm = New frmIndexWorkbooks

				Case "FindInWorkbooks"
					CreateNewForm = New frmFindWorkbooks

				Case "CellValues"
					CreateNewForm = New frmCellValues

				Case "Preferences"
					CreateNewForm = New frmOptions

				Case "FillCells"
					CreateNewForm = New frmFillCells

				Case "ConvertCells"
					CreateNewForm = New frmConvertCells

				Case "RandomSample", "Sampling"
					CreateNewForm = New frmSampling

				Case "Stratify"
					CreateNewForm = New frmStratify

				Case "Benford"
					CreateNewForm = New frmBenford

				Case "Top10", "TopBottomItems"
					CreateNewForm = New frmTop10

				Case "TagRowsByColumnValue"
					CreateNewForm = New frmTagRowsByColumnValue

				Case "SplitSheetByGroup"
					CreateNewForm = New frmSplitSheetByGroup

				Case "SplitSheetByDate"
					CreateNewForm = New frmSplitSheetByDate

				Case "SplitColumn"
					CreateNewForm = New frmSplitColumns

				Case "Sort"
					CreateNewForm = New frmSortSheet

				Case "QBF"
					CreateNewForm = New frmQBF

				Case "QBFTag"
					CreateNewForm = New frmQBF
					' bTag is set through late binding on the Object result, which Option Strict
					' Off allows.
					CreateNewForm.bTag = True

				Case "QBE"
					CreateNewForm = New frmQBE

				Case "QBETag"
					CreateNewForm = New frmQBE
					CreateNewForm.bTag = True

				Case "QBMatch", "Match"
					CreateNewForm = New frmQBMatch

				Case "QBMatchTag", "MatchTag"
					CreateNewForm = New frmQBMatch
					CreateNewForm.bTag = True

				Case "Gaps"
					CreateNewForm = New frmGaps

				Case "CombineColumns"
					CreateNewForm = New frmCombineColumns

				Case "ArrangeColumns"
					CreateNewForm = New frmArrangeColumns

				Case "Aging"
					CreateNewForm = New frmAging

				Case "Status"
					CreateNewForm = New frmStatus

			End Select


			' A null result is only logged; callers must check for Nothing themselves.
			If CreateNewForm Is Nothing Then
				DebugPrint("CreateNewForm(" & frmName & "): New Form is Nothing")
			Else
				DebugPrint("CreateNewForm(" & frmName & "): New Form is " & CreateNewForm.name)
			End If

		Catch ex As Exception
			DebugPrint("CreateNewForm(" & frmName & ") Error: " & ex.Message)
		End Try

	End Function


End Module
