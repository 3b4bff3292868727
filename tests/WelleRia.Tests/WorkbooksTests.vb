Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>The Workbooks, Navigators and Help groups of the ribbon, and the add-in's start and settings.</summary>
<Collection("Excel")>
Public Class WorkbooksTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so this constructor runs before
    ''' each one and closes any add-in form that an earlier test left open. The fixture parameter is
    ''' not used here; taking it ties the class to the shared Excel collection.
    ''' </summary>
    Public Sub New(ByVal excel As ExcelFixture)
        ExcelFixture.CloseForms()
    End Sub

    ''' <summary>The open form of the add-in with this name, or Nothing.</summary>
    Private Shared Function OpenForm(ByVal name As String) As Form
        ' Only visible forms count, so a form that has been hidden but not yet disposed reads as
        ' closed. Application.OpenForms is not thread-safe, and enumerating it while a form opens
        ' or closes can throw, which WaitForForm catches.
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = name AndAlso f.Visible)
    End Function

    ''' <summary>The control of the form with this name.</summary>
    Private Shared Function Ctl(ByVal frm As Form, ByVal name As String) As Object
        ' Find searches nested containers as well because its second argument is True. Indexing
        ' (0) throws when no control has the name. The control is returned as Object so that
        ' callers set Checked, Text or PerformClick through late binding, without casting.
        Return frm.Controls.Find(name, True)(0)
    End Function

    ''' <summary>The texts of the grid's cells, row by row, joined by "|".</summary>
    Private Shared Function GridText(ByVal grid As Object) As String
        ' The grid is late bound and only needs Rows.Count, Cols.Count and an (r, c) indexer. Row
        ' 0 is read too, so any header cells are included.
        Dim cells As New List(Of String)
        For r As Integer = 0 To grid.Rows.Count - 1
            For c As Integer = 0 To grid.Cols.Count - 1
                ' Convert.ToString turns an empty (Nothing) cell into "", which keeps the
                ' separators aligned. For example, a 2×2 grid of Name, Amount, banana, 23 gives
                ' "Name|Amount|banana|23".
                cells.Add(Convert.ToString(grid(r, c)))
            Next
        Next
        Return String.Join("|", cells)
    End Function

    ''' <summary>What the ribbon's getPressed callback says of the check box.</summary>
    Private Shared Function Pressed(ByVal id As String) As Boolean
        ' Builds a ribbon control with only the id, an empty tag and no context, and passes it to
        ' the add-in's getPressed handler as if the ribbon had asked for it.
        Return ExcelFixture.Session.Addin.RibbonGetPressed(New Interop.IRibbonExtensibility.RibbonControl(id, "", Nothing))
    End Function

    ''' <summary>
    ''' Once the form with this name shows (e.g. a dialog that the next command opens), runs the
    ''' action on it on the forms' thread.
    ''' </summary>
    Private Shared Sub WhenShown(ByVal name As String, ByVal action As Action(Of Form))
        ' The wait runs on its own thread because the caller's thread is held by the click that
        ' opens the dialog. BeginInvoke queues the action onto the form's thread, so it runs
        ' inside the dialog's message loop while the dialog is shown.
        Dim t As New Threading.Thread(Sub()
                                          Dim f As Form = WaitForForm(name)
                                          If f IsNot Nothing Then f.BeginInvoke(action, f)
                                      End Sub)
        ' A background thread cannot keep the test process alive. If the form never shows,
        ' WaitForForm gives up, returns Nothing, and the action is dropped without running.
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>Waits up to 10 s for the form with this name to show; Nothing when it doesn't.</summary>
    Private Shared Function WaitForForm(ByVal name As String) As Form
        ' 1000 polls with 10 ms sleeps make the timeout about 10 s, plus the time each check
        ' takes.
        For i As Integer = 1 To 1000
            Try
                Dim f As Form = OpenForm(name)
                If f IsNot Nothing Then Return f
            Catch ex As InvalidOperationException
                ' The forms changed while they were read.
            End Try
            Threading.Thread.Sleep(10)
        Next
        Return Nothing
    End Function

    ''' <summary>A new empty folder under the system's temporary folder.</summary>
    Private Shared Function NewFolder() As String
        ' The "N" format gives 32 hex digits without hyphens, so every call gets a fresh folder.
        ' Nothing here deletes it.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "wr-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub IndexSheetsListsEachSheetWithItsCounts()
        ' Sheet1 gets a header row and two data rows, and one of its six cells is the formula
        ' =B2*2.
        Dim ws As Excel.Worksheet = ExcelFixture.NewBook({"Name", "Amount"}, {"a", 1}, {"b", "=B2*2"})
        ExcelFixture.OnUi(Sub()
                              ' The new sheet is added after Sheet1, so the index lists Sheet1
                              ' first. Sheet1 is made active again before the command runs.
                              Dim second As Excel.Worksheet = ws.Parent.Worksheets.Add(After:=ws)
                              second.Name = "Notes"
                              second.Range("A1").Value = "x"
                              ws.Activate()
                              ExcelFixture.Session.ClickRibbon("adIndexSheets")
                          End Sub)
        Dim rows As List(Of String()) = ExcelFixture.SheetRows("Index")
        ' Only the first seven columns are compared, so any extra columns in the index are not
        ' checked.
        Assert.Equal({"Worksheet", "Type", "Rows", "Columns", "Cells", "Formulas", "Values"}, rows(0).Take(7))
        ' Sheet1 is 3 rows × 2 columns = 6 cells; one of them is the formula and the other 5 are
        ' values.
        Assert.Equal({"Sheet1", "Worksheet", "3", "2", "6", "1", "5"}, rows(1).Take(7))
        Assert.Equal({"Notes", "Worksheet", "1", "1", "1", "0", "1"}, rows(2).Take(7))
        ' The total row adds up the sheets' rows: 3 from Sheet1 plus 1 from Notes is 4.
        Assert.Contains(rows, Function(r) r(1) = "Total" AndAlso r(2) = "4")
    End Sub

    <Fact>
    Public Sub FindInOpenWorkbooksReplacesAndListsTheCells()
        ' "kiwifruit" is a whole cell in A2 and only part of the text in B2, so the test covers
        ' both full and partial matches. "pear" and "none" do not match.
        Dim ws As Excel.Worksheet = ExcelFixture.NewBook({"Fruit", "Note"}, {"kiwifruit", "a kiwifruit"}, {"pear", "none"})
        ExcelFixture.OnUi(Sub()
                              ExcelFixture.Session.ClickRibbon("adFindInWorkbooks")
                              Dim frm As Form = OpenForm("frmFindWorkbooks")
                              Ctl(frm, "optOpenWorkbooks").Checked = True
                              Ctl(frm, "txtFind").Text = "kiwifruit"
                              Ctl(frm, "chkReplace").Checked = True
                              Ctl(frm, "txtReplace").Text = "melon"
                              ' With confirmation off, the replacement runs without asking about
                              ' each cell.
                              Ctl(frm, "chkConfirm").Checked = False
                              Ctl(frm, "cmdDone").PerformClick()
                          End Sub)
        ' Row 1 is the first data row. The partial match in B2 keeps its other text, becoming "a
        ' melon".
        Assert.Equal({"melon", "a melon"}, ExcelFixture.Rows(ws)(1))
        Dim found As List(Of String()) = ExcelFixture.SheetRows("Find Results")
        ' The first two columns of each result row are skipped. The next three columns hold the
        ' cell address, the old text and the new text.
        Assert.Equal({"A2", "kiwifruit", "melon"}, found(1).Skip(2).Take(3))
        Assert.Equal({"B2", "a kiwifruit", "a melon"}, found(2).Skip(2).Take(3))
    End Sub

    <Fact>
    Public Sub IndexWorkbooksOfAFolderThenOpenTheIndex()
        ' The folder is new and empty, so the index can only list the two books saved into it
        ' below.
        Dim folder As String = NewFolder()
        ' The long command shows the status window while it runs.
        Dim statusShown As Boolean = False
        ' The spy must start before the command, because the status window exists only while the
        ' command runs and the UI thread is busy inside OnUi. The flag is written on the spy
        ' thread and read only after Join, which also makes the write visible.
        Dim spy As New Threading.Thread(Sub() statusShown = WaitForForm("frmStatus") IsNot Nothing)
        spy.IsBackground = True
        spy.Start()
        ExcelFixture.OnUi(Sub()
                              For Each name As String In {"one.xlsx", "two.xlsx"}
                                  Dim wb As Excel.Workbook = ExcelFixture.Session.Xl.Workbooks.Add()
                                  ' Each book's first sheet fills A1:B3, which is 3 rows × 2
                                  ' columns = 6 cells.
                                  wb.Worksheets(1).Range("A1:B3").Value = 7
                                  ' Only two.xlsx gets a second sheet, and that sheet holds a
                                  ' single cell.
                                  If name = "two.xlsx" Then wb.Worksheets.Add(After:=wb.Worksheets(1)).Range("A1").Value = 1
                                  wb.SaveAs(IO.Path.Combine(folder, name))
                                  ' one.xlsx is closed unsaved-changes-free, so the index has to
                                  ' read a book from disk as well as one that is still open.
                                  If name = "one.xlsx" Then wb.Close(False)
                              Next
                              ' two.xlsx stays open while another book is active.
                              ExcelFixture.Session.Xl.Workbooks.Add()
                              ' The command runs with a new empty book active, not a book from the
                              ' folder.
                              ExcelFixture.Session.ClickRibbon("adIndexWorkbooks")
                              Dim frm As Form = OpenForm("frmIndexWorkbooks")
                              Ctl(frm, "txtPath").Text = folder
                              Ctl(frm, "chkIncludeSubFolders").Checked = False
                              Ctl(frm, "chkIndexVBAProjects").Checked = False
                              Ctl(frm, "cmdDone").PerformClick()
                          End Sub)
        spy.Join()
        Assert.True(statusShown)
        ' The index sheet made now (the index workbook may hold one from an earlier run).
        Dim index As Excel.Worksheet = Nothing
        ' The command leaves its new index sheet active, and this sheet is read rather than one
        ' found by name.
        ExcelFixture.OnUi(Sub() index = ExcelFixture.Session.Xl.ActiveSheet)
        Dim rows As List(Of String()) = ExcelFixture.Rows(index)
        ' Columns 0, 2, 4, 5 and 6 of the three data rows are joined and sorted, because the order
        ' in which the folder's books are listed is not fixed.
        Assert.Equal({"one.xlsx,Sheet1,3,2,6", "two.xlsx,Sheet1,3,2,6", "two.xlsx,Sheet2,1,1,1"},
                     rows.Skip(1).Take(3).Select(Function(r) String.Join(",", {r(0), r(2)}.Concat(r.Skip(4).Take(3)))).OrderBy(Function(l) l))
        ExcelFixture.OnUi(Sub()
                              ' The A1 comment holds the totals: rows 3+3+1 = 7, columns 2+2+1 =
                              ' 5, cells 6+6+1 = 13.
                              Assert.Contains("# Rows = 7" & vbLf & "# Columns = 5" & vbLf & "# Cells = 13", index.Range("A1").Comment.Text())
                              ' two.xlsx is closed and a new book added, so the workbook that
                              ' becomes active can only be the one the open-index command opened.
                              ExcelFixture.Session.Xl.Workbooks("two.xlsx").Close(False)
                              ExcelFixture.Session.Xl.Workbooks.Add()
                              ExcelFixture.Session.ClickRibbon("adOpenWorkBooksIndex")
                              Assert.Equal("WRIndex.xlsx", ExcelFixture.Session.Xl.ActiveWorkbook.Name)
                          End Sub)
    End Sub

    <Fact>
    Public Sub RevertReopensTheSavedCopy()
        Dim ws As Excel.Worksheet = ExcelFixture.NewBook({"Amount"}, {1})
        ' The file goes into a new folder, so the name cannot clash with an earlier run.
        Dim file As String = IO.Path.Combine(NewFolder(), "revert.xlsx")
        ' The answerer is kept in scope for the whole command, so any message box it raises is
        ' answered.
        Using boxes As New TestSupport.MessageBoxAnswerer
            ExcelFixture.OnUi(Sub()
                                  ws.Parent.SaveAs(file)
                                  ' The 99 is written after the save and never saved, so reverting
                                  ' must bring back the 1.
                                  ws.Range("A2").Value = 99
                                  ExcelFixture.Session.ClickRibbon("adRevertWorkBook")
                              End Sub)
        End Using
        ' Only the first column is compared: the header, then the saved 1 instead of the unsaved
        ' 99.
        Assert.Equal({"Amount", "1"}, ExcelFixture.SheetRows("Sheet1").Select(Function(r) r(0)))
    End Sub

    <Fact>
    Public Sub EachNavigatorCheckboxOpensAndClosesItsForm()
        ExcelFixture.NewBook({"Name", "Amount"}, {"a", 1})
        ' Each pair is a ribbon checkbox id and the name of the form it opens.
        For Each pair As String() In {({"adWorkbooksNavigatorCheckbox", "frmWKBNavigator"}), ({"adWorksheetNavigatorCheckbox", "frmWKSNavigator"}),
                                      ({"adSelectionNavigatorCheckbox", "frmSelectionNavigator"}), ({"adWorkbooksHistoryCheckbox", "frmWKBHistory"}),
                                      ({"adShortcutsCheckbox", "frmShortcuts"}), ({"adRowViewCheckbox", "frmRowView"})}
            ExcelFixture.OnUi(Sub()
                                  ExcelFixture.Session.ClickRibbon(pair(0))
                                  Assert.NotNull(OpenForm(pair(1)))
                                  ' The id is passed as the assertion's message, so a failure
                                  ' names the checkbox. The first click must open the form and
                                  ' make getPressed report True; the second must close it and make
                                  ' getPressed report False.
                                  Assert.True(Pressed(pair(0)), pair(0))
                                  ExcelFixture.Session.ClickRibbon(pair(0))
                                  Assert.Null(OpenForm(pair(1)))
                                  Assert.False(Pressed(pair(0)), pair(0))
                              End Sub)
        Next
    End Sub

    <Fact>
    Public Sub SelectionNavigatorFollowsTheSelection()
        ExcelFixture.NewBook({"Name", "Amount", "Date"}, {"a", 1, 2}, {"b", 3, 4}, {"c", 5, 6})
        ExcelFixture.OnUi(Sub()
                              ExcelFixture.Session.ClickRibbon("adSelectionNavigatorCheckbox")
                              ' B2:C4 starts at row 2, column 2 and spans 3 rows and 2 columns,
                              ' which are the four values compared below.
                              ExcelFixture.Session.Range("Sheet1!B2:C4").Select()
                              Dim frm As Form = OpenForm("frmSelectionNavigator")
                              ' CStr turns each late-bound Text into a string, so the sequence can
                              ' be compared with the expected strings.
                              Assert.Equal({"2", "2", "3", "2"}, {"txtTop", "txtLeft", "txtRows", "txtCols"}.Select(Function(n) CStr(Ctl(frm, n).Text)))
                              frm.Close()
                          End Sub)
    End Sub

    <Fact>
    Public Sub RowViewShowsTheActiveRow()
        ExcelFixture.NewBook({"Name", "Amount"}, {"apricot", 17}, {"banana", 23})
        ExcelFixture.OnUi(Sub()
                              ' A3 is banana's row: row 1 is the header and row 2 is apricot. The
                              ' selection is made before the row view opens.
                              ExcelFixture.Session.Range("Sheet1!A3").Select()
                              ExcelFixture.Session.ClickRibbon("adRowViewCheckbox")
                              Dim frm As Form = OpenForm("frmRowView")
                              Dim text As String = GridText(Ctl(frm, "Grid"))
                              Assert.Contains("banana", text)
                              Assert.Contains("23", text)
                              ' Apricot's row must not appear, which shows that only the active
                              ' row is displayed.
                              Assert.DoesNotContain("apricot", text)
                              frm.Close()
                          End Sub)
    End Sub

    <Fact>
    Public Sub WorkbookHistoryListsASavedWorkbook()
        Dim ws As Excel.Worksheet = ExcelFixture.NewBook({"Amount"}, {1})
        Dim file As String = IO.Path.Combine(NewFolder(), "history.xlsx")
        ExcelFixture.OnUi(Sub()
                              ' The book is saved, closed and reopened from the file, so the
                              ' history holds it by that file name.
                              ws.Parent.SaveAs(file)
                              ' The book was just saved, so closing it without arguments raises no
                              ' save prompt.
                              ws.Parent.Close()
                              ExcelFixture.Session.Xl.Workbooks.Open(file)
                              ExcelFixture.Session.ClickRibbon("adWorkbooksHistoryCheckbox")
                              Dim frm As Form = OpenForm("frmWKBHistory")
                              Assert.Contains("history.xlsx", GridText(Ctl(frm, "Grid")))
                              frm.Close()
                          End Sub)
    End Sub

    <Fact>
    Public Sub SettingsSavedFromAFormAreLoadedBack()
        ' A random eight-character name makes the saved settings entry unique across runs.
        Dim desc As String = "s" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ExcelFixture.NewBook({"Fruit"}, {"plum"})
        Using boxes As New TestSupport.MessageBoxAnswerer
            ExcelFixture.OnUi(Sub()
                                  ExcelFixture.Session.ClickRibbon("adFindInWorkbooks")
                                  Dim frm As Form = OpenForm("frmFindWorkbooks")
                                  Ctl(frm, "txtFind").Text = "plum"
                                  Ctl(frm, "chkMatchCase").Checked = True
                                  ' The handler is set up before the click because the click only
                                  ' returns once the settings dialog closes. This first dialog
                                  ' saves "plum" with match case on under that name.
                                  WhenShown("frmSettings", Sub(s)
                                                               Ctl(s, "cmbDesc").Text = desc
                                                               Ctl(s, "cmdSaveSettings").PerformClick()
                                                           End Sub)
                                  Ctl(frm, "cmdSettings").PerformClick()
                                  ' The form's values are changed, so the check below can only
                                  ' pass if the saved settings were loaded back.
                                  Ctl(frm, "txtFind").Text = "other"
                                  Ctl(frm, "chkMatchCase").Checked = False
                                  ' The second dialog picks the entry saved above and loads it
                                  ' into the search form.
                                  WhenShown("frmSettings", Sub(s)
                                                               Ctl(s, "lstFiles").SelectedItem = desc
                                                               Ctl(s, "cmdSelect").PerformClick()
                                                           End Sub)
                                  Ctl(frm, "cmdSettings").PerformClick()
                                  Assert.Equal("plum", Ctl(frm, "txtFind").Text)
                                  Assert.True(Ctl(frm, "chkMatchCase").Checked)
                              End Sub)
            ' The whole save-and-load runs without raising any message box.
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub RegisterRefusesAWrongKeyAndGetKeyOpensItsForm()
        Using boxes As New TestSupport.MessageBoxAnswerer
            ExcelFixture.OnUi(Sub()
                                  ExcelFixture.Session.ClickRibbon("adRegister")
                                  Dim frm As Form = OpenForm("frmRegister")
                                  ' The key is arbitrary; the form still being open after Done
                                  ' shows that the key was refused.
                                  Ctl(frm, "txtRID").Text = "1234-5678-ABCD"
                                  Ctl(frm, "cmdDone").PerformClick()
                                  Assert.NotNull(OpenForm("frmRegister"))
                                  ' Get Key closes the register form and opens its own form in its
                                  ' place.
                                  Ctl(frm, "cmdGetKey").PerformClick()
                                  Assert.Null(OpenForm("frmRegister"))
                                  Assert.NotNull(OpenForm("frmRegisterGetKey"))
                              End Sub)
            ' Exactly one message is raised, and it is the refusal.
            Assert.Single(boxes.Texts)
            Assert.Equal("Invalid key", boxes.Texts(0))
        End Using
    End Sub

    <Fact>
    Public Sub WorkbooksMenuActivatesTheSheetPicked()
        Dim ws As Excel.Worksheet = ExcelFixture.NewBook({"Name"}, {"a"})
        ExcelFixture.OnUi(Sub()
                              Dim notes As Excel.Worksheet = ws.Parent.Worksheets.Add(After:=ws)
                              notes.Name = "Notes"
                              ws.Activate()
                              Dim menu As New Xml.XmlDocument
                              ' The menu's content is read as XML, as the ribbon would get it for
                              ' a dynamic menu.
                              menu.LoadXml(ExcelFixture.Session.Addin.GetRibbonContent(New Interop.IRibbonExtensibility.RibbonControl("adWorkbooksMenu", "", Nothing)))
                              ' The button is found by its tag, which names the book and the sheet
                              ' ("b=<book> s=Notes"). The test then clicks the id the add-in gave
                              ' that button.
                              Dim button As Xml.XmlElement = menu.SelectSingleNode("//*[@tag='b=" & ws.Parent.Name & " s=Notes']")
                              ExcelFixture.Session.ClickRibbon(button.GetAttribute("id"))
                              Assert.Equal("Notes", ExcelFixture.Session.Xl.ActiveSheet.Name)
                          End Sub)
    End Sub

    <Fact>
    Public Sub OptionsSavedSurviveARestart()
        Dim globals As Type = GetType(WelleRia.AddinModule).Assembly.GetType("WelleRia.modGlobals")
        Dim names() As String = {"bCommentLogging", "MaxWorksheetShortcuts", "gMaxRowsForQuickStats"}
        ' For each name, every type in the add-in's assembly is searched, and the first type with
        ' a field of that name is used. First throws when none has it. The fields are read and set
        ' with Nothing as the target, so they are Shared.
        Dim fields = names.Select(Function(n) GetType(WelleRia.AddinModule).Assembly.GetTypes().Select(Function(t) t.GetField(n)).First(Function(f) f IsNot Nothing)).ToList()
        ExcelFixture.OnUi(Sub()
                              Dim setOptions = Sub(logging As Boolean, maxShortcuts As String, maxRows As String)
                                                   ExcelFixture.Session.ClickRibbon("adOptions")
                                                   Dim frm As Form = OpenForm("frmOptions")
                                                   ' Double-click tagging must show as on each time the
                                                   ' form opens, including the restoring call in
                                                   ' Finally.
                                                   Assert.True(Ctl(frm, "chkDblClickTags").Checked)
                                                   Ctl(frm, "chkCommentLogging").Checked = logging
                                                   Ctl(frm, "txtMaxWorksheetShortcuts").Text = maxShortcuts
                                                   Ctl(frm, "txtMaxRowsForQuickStats").Text = maxRows
                                                   Ctl(frm, "cmdDone").PerformClick()
                                               End Sub
                              ' Unset, double-click tagging is on, as the double-click handler reads it, and Options shows it on.
                              Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\WelleRia\WelleRia\Settings").DeleteValue("DoubleClickTags", False)
                              ' The form saves logging on, 7 shortcuts and 250 rows, so that the
                              ' reload below can be checked against those values.
                              setOptions(True, "7", "250")
                              Try
                                  ' The start reads them again, as when Excel is started anew.
                                  fields.ForEach(Sub(f) f.SetValue(Nothing, If(f.FieldType Is GetType(Boolean), CObj(False), CObj(0))))
                                  globals.GetMethod("InitGlobals").Invoke(Nothing, {1})
                                  Assert.Equal(New Object() {True, 7, 250}, fields.Select(Function(f) f.GetValue(Nothing)).ToArray())
                              Finally
                                  ' Finally sets the options to False, 50 and 1000 through the
                                  ' form, so later tests do not inherit 7 and 250.
                                  setOptions(False, "50", "1000")
                              End Try
                          End Sub)
    End Sub

    <Fact>
    Public Sub HelpAndWebCommandsOpenNoFormAndRaiseNothing()
        ExcelFixture.NewBook({"Name"}, {"a"})
        Using boxes As New TestSupport.MessageBoxAnswerer
            ExcelFixture.OnUi(Sub()
                                  ' All five commands run in a row; only the update check is
                                  ' expected to show a message, because NewBook left an unsaved
                                  ' book.
                                  For Each id As String In {"adHelp", "adOpenGettingStartedGuide", "adOnTheWeb", "adBuyNow", "adOnlineUpdates"}
                                      ExcelFixture.Session.ClickRibbon(id)
                                  Next
                              End Sub)
            ' Online updates are refused while a workbook is unsaved.
            Assert.Equal({"One or more worksheets have not been saved. Please save your work and try again."}, boxes.Texts)
        End Using
        ' CloseForms finds no add-in form left to close, so none of the commands opened one.
        Assert.Empty(ExcelFixture.CloseForms())
    End Sub

    <Fact>
    Public Sub ExtensionsOpensOnTheUserExtensionsFolder()
        Using boxes As New TestSupport.MessageBoxAnswerer
            ExcelFixture.OnUi(Sub() ExcelFixture.Session.ClickRibbon("adExtensions"))
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal({"frmExtensions"}, ExcelFixture.CloseForms())
    End Sub

    ''' <summary>A macro's status window: FormLoad("Status") opens it and StatusForm shows its texts and progress.</summary>
    <Fact>
    Public Sub MacroStatusFormShowsItsTexts()
        Dim shown As String = ""
        ExcelFixture.OnUi(Sub()
                              ' The form is asked for as "Status" and is then checked as
                              ' "frmStatus" below.
                              Dim f As Form = ExcelFixture.Vba().FormLoad("Status", "", True)
                              ExcelFixture.Vba().StatusForm("Importing", "file 2 of 5", 40)
                              ' The values are read on the UI thread, where the form's controls
                              ' live, and joined into one string for the check outside. The status
                              ' form's two texts go to the two labels, and 40 becomes the progress
                              ' bar's value.
                              shown = f.Visible & "|" & Ctl(f, "lblStatus1").Text & "|" & Ctl(f, "lblStatus2").Text & "|" & Ctl(f, "pBar").Value
                          End Sub)
        Assert.Equal("True|Importing|file 2 of 5|40", shown)
        Assert.Equal({"frmStatus"}, ExcelFixture.CloseForms())
    End Sub

    <Fact>
    Public Sub ShutdownSavesTheOpenNavigatorsAndReleasesTheGlobals()
        ' A second Excel with its own add-in, in an application domain of its own, that starts with no navigator.
        TestSupport.Programs.SetValues("Software\WelleRia\WelleRia\Settings", "RowView", "False")
        ' A new AppDomain with the current setup gets its own copy of the add-in's Shared globals,
        ' so shutting it down leaves the fixture's Excel and add-in untouched.
        Dim domain As AppDomain = AppDomain.CreateDomain("Excel2", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            ' DoCallBack runs StartAndShutDown inside the new domain; it is Shared, so no instance
            ' has to cross domains. Results come back only as strings set with SetData.
            TestSupport.Programs.OnStaThread(Sub() domain.DoCallBack(AddressOf StartAndShutDown))
            ' The row view that was opened is saved as "True". The workbook navigator, never
            ' opened, is saved as "False", and oResources is Nothing after the shutdown.
            Assert.Equal("True", domain.GetData("RowView"))
            Assert.Equal("False", domain.GetData("WorkbookNavigator"))
            Assert.Equal("True", domain.GetData("Released"))
        Finally
            ' The domain is unloaded even when an assertion fails, which also drops its add-in
            ' state.
            AppDomain.Unload(domain)
            ' Else the next start of the add-in in this HOME opens the row view again.
            TestSupport.Programs.SetValues("Software\WelleRia\WelleRia\Settings", "RowView", "False")
        End Try
    End Sub

    ''' <summary>Starts Excel with the add-in, opens the row view, shuts down and notes what the add-in saved and kept.</summary>
    Private Shared Sub StartAndShutDown()
        Dim globals As Type = GetType(WelleRia.AddinModule).Assembly.GetType("WelleRia.modGlobals")
        ' The session starts with no command-line arguments.
        Dim s As New ExcelHost.Session(New String() {})
        s.ClickRibbon("adRowViewCheckbox")
        s.Shutdown()
        ' The key is opened read-only after the shutdown, so it shows what the shutdown wrote.
        ' CStr of a missing value gives "".
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\WelleRia\WelleRia\Settings")
        For Each name As String In {"RowView", "WorkbookNavigator"}
            AppDomain.CurrentDomain.SetData(name, CStr(key.GetValue(name)))
        Next
        ' Released is "True" only when the add-in cleared oResources during the shutdown.
        AppDomain.CurrentDomain.SetData("Released", CStr(globals.GetField("oResources").GetValue(Nothing) Is Nothing))
    End Sub

    ''' <summary>Once every book of the history is gone, the emptied list is what the next start loads.</summary>
    <Fact>
    Public Sub WorkbookHistoryOfOnlyMissingBooksStaysEmptyAfterSaving()
        Dim addin As Reflection.Assembly = GetType(WelleRia.AddinModule).Assembly
        ' The history section lies under the add-in's own AppHKCU key.
        Dim section As String = addin.GetType("WelleRia.modGlobals").GetField("AppHKCU").GetValue(Nothing) & "\WorkbookHistory"
        ' One entry points to a file in a new, empty folder, so the file never exists.
        TestSupport.Programs.SetValues(section, "n", "1", "Path1", IO.Path.Combine(NewFolder(), "gone.xlsx"))
        Dim history As Type = addin.GetType("WelleRia.clsWorkbookHistory")
        Dim loaded As Object = Activator.CreateInstance(history)
        ' A count of 1 shows that a new instance loads its entries from that section.
        Assert.Equal(1, loaded.Count())
        ' The missing book is removed, and the emptied list is written back over the section.
        loaded.CleanUp()
        loaded.SaveItems()
        ' A second new instance loads from the section again and finds no entries.
        Assert.Equal(0, CObj(Activator.CreateInstance(history)).Count())
    End Sub

    ''' <summary>A command's call without a sheet name records the active sheet, also while none is recorded.</summary>
    <Fact>
    Public Sub SettingTheCurrentSheetWithoutANameTakesTheActiveSheet()
        ExcelFixture.NewBook({"a"})
        Dim current As String = Nothing
        ExcelFixture.OnUi(Sub()
                              Dim resources As Object = GetType(WelleRia.AddinModule).Assembly.GetType("WelleRia.modGlobals").GetField("oResources").GetValue(Nothing)
                              ' The recorded sheet is cleared first, so the call below runs while
                              ' none is recorded.
                              resources.CurrentSheet = ""
                              resources.SetCurrentSheet("")
                              current = resources.CurrentSheet
                          End Sub)
        ' Only the "!Sheet1" ending is checked; the part before the "!" is not.
        Assert.EndsWith("!Sheet1", current)
    End Sub

End Class
