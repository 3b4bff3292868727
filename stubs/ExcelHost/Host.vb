' The stand-in start of the add-in (Excel's part): it does for the add-in what Excel does, and no more.
'   ExcelHost.exe [book.xlsx ...] [/select Sheet1!A1:C20] [/ribbon ID ...] [/dblclick Sheet1!B1]
'                 [/call adFunction arg ...] [/save DIR]
' It opens the workbooks, loads the add-in as Excel loads a COM add-in, clicks the ribbon controls,
' double-clicks the cell and calls the worksheet function, runs the message loop while a form of the
' add-in is open, then prints each sheet's used range, saves the workbooks and shuts the add-in down.
Imports System.Xml
Imports System.Windows.Forms
Imports Extensibility
Imports Interop.IRibbonExtensibility
Imports Excel = Microsoft.Office.Interop.Excel

Module Host

    <STAThread>
    Sub Main(ByVal args() As String)
        ' The words after an option belong to it; the words before the first option are workbooks.
        Dim opts As New Dictionary(Of String, List(Of String)) From {{"", New List(Of String)}}
        Dim key As String = ""
        For Each a As String In args
            Select Case LCase(a)
                Case "/select", "/ribbon", "/dblclick", "/call", "/save"
                    key = LCase(a)
                    If Not opts.ContainsKey(key) Then opts(key) = New List(Of String)
                Case Else
                    opts(key).Add(a)
            End Select
        Next

        Dim xl As Excel.Application = CreateObject("Excel.Application")
        For Each book As String In opts("")
            xl.Workbooks.Open(IO.Path.GetFullPath(book))
        Next
        If opts("").Count = 0 Then xl.Workbooks.Add()
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\" & xl.Version & "\Excel\Options").Close()

        ' Excel loads a COM add-in: connection, start-up complete, ribbon XML, the ribbon's onLoad.
        Dim custom As Array = New Object() {}
        Dim addin As Object = CreateObject("WelleRia.AddinModule")
        Dim ext As IDTExtensibility2 = addin
        ext.OnConnection(xl, ext_ConnectMode.ext_cm_AfterStartup, New Microsoft.Office.Core.COMAddIn, custom)
        ext.OnStartupComplete(custom)
        Dim ribbon As New XmlDocument
        Dim ribbonXml As String = CType(addin, IRibbonExtensibility).GetCustomUI("Microsoft.Excel.Workbook")
        If ribbonXml <> "" Then
            ribbon.LoadXml(ribbonXml)
            Dim onLoad As String = ribbon.DocumentElement.GetAttribute("onLoad")
            If onLoad <> "" Then CallByName(addin, onLoad, CallType.Method, New RibbonUI)
        Else
            Console.Error.WriteLine("ExcelHost: the add-in gave no ribbon XML")
        End If

        If opts.ContainsKey("/select") Then
            ' Select raises SheetSelectionChange, as in Excel.
            SheetRange(xl, opts("/select")(0)).Select()
        End If
        If opts.ContainsKey("/ribbon") Then
            For Each id As String In opts("/ribbon")
                ClickRibbon(addin, ribbon, id, xl.ActiveWindow)
            Next
        End If
        If opts.ContainsKey("/dblclick") Then
            Dim r As Excel.Range = SheetRange(xl, opts("/dblclick")(0))
            xl.RaiseSheetBeforeDoubleClick(xl.ActiveSheet, r)
        End If

        ' A worksheet function is served by a second instance, as for an automation add-in.
        Dim functions As IDTExtensibility2 = Nothing
        If opts.ContainsKey("/call") Then
            functions = CreateObject("WelleRia.AddinModule")
            functions.OnConnection(xl, ext_ConnectMode.ext_cm_AfterStartup, Nothing, custom)
            Dim fargs As New List(Of Object)
            For Each a As String In opts("/call").GetRange(1, opts("/call").Count - 1)
                ' As in a formula, a number is passed as a number and anything else as text.
                fargs.Add(If(IsNumeric(a), CObj(Val(a)), a))
            Next
            Console.WriteLine(CallByName(functions, opts("/call")(0), CallType.Method, fargs.ToArray()))
        End If

        If Application.OpenForms.Count > 0 Then
            Dim loopContext As New ApplicationContext
            AddHandler Application.Idle, Sub() If Application.OpenForms.Count = 0 Then loopContext.ExitThread()
            Application.Run(loopContext)
        End If

        For Each wb As Excel.Workbook In xl.Workbooks
            For Each ws As Excel.Worksheet In wb.Worksheets
                Console.WriteLine("[" & wb.Name & "]" & ws.Name)
                PrintValues(ws.UsedRange.Value)
            Next
            If opts.ContainsKey("/save") Then
                IO.Directory.CreateDirectory(opts("/save")(0))
                wb.SaveAs(IO.Path.Combine(IO.Path.GetFullPath(opts("/save")(0)), If(IO.Path.GetExtension(wb.Name) = "", wb.Name & ".xlsx", wb.Name)))
            End If
        Next

        ext.OnBeginShutdown(custom)
        If functions IsNot Nothing Then functions.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
        ext.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub

    ''' <summary>
    ''' The range of "Sheet!A1:C20" in the active workbook, after activating its sheet.
    ''' </summary>
    Private Function SheetRange(ByVal xl As Excel.Application, ByVal address As String) As Excel.Range
        Dim p As Integer = InStrRev(address, "!")
        Dim ws As Excel.Worksheet = xl.ActiveWorkbook.Worksheets(Mid(address, 1, p - 1).Trim("'"c))
        ws.Activate()
        Return ws.Range(Mid(address, p + 1))
    End Function

    ''' <summary>
    ''' Clicks the ribbon control with this id, as Office does: its onAction callback gets a control
    ''' with the id and tag of the XML; a toggle button or check box also gets its new state, the
    ''' opposite of what its getPressed callback says. A control of a dynamic menu is looked for in
    ''' the content that the menu's getContent callback gives.
    ''' </summary>
    Private Sub ClickRibbon(ByVal addin As Object, ByVal ribbon As XmlDocument, ByVal id As String, ByVal window As Object)
        Dim el As XmlElement = ribbon.SelectSingleNode("//*[@id='" & id & "']")
        If el Is Nothing Then
            For Each menu As XmlElement In ribbon.SelectNodes("//*[local-name()='dynamicMenu']")
                Dim content As New XmlDocument
                content.LoadXml(CallByName(addin, menu.GetAttribute("getContent"), CallType.Method, New RibbonControl(menu.GetAttribute("id"), menu.GetAttribute("tag"), window)))
                el = content.SelectSingleNode("//*[@id='" & id & "']")
                If el IsNot Nothing Then Exit For
            Next
        End If
        If el Is Nothing Then
            Console.Error.WriteLine("ExcelHost: the ribbon has no control " & id)
            Return
        End If
        Dim ctrl As New RibbonControl(id, el.GetAttribute("tag"), window)
        Try
            If el.LocalName = "toggleButton" OrElse el.LocalName = "checkBox" Then
                Dim pressed As Boolean = el.GetAttribute("getPressed") <> "" AndAlso CallByName(addin, el.GetAttribute("getPressed"), CallType.Method, ctrl)
                CallByName(addin, el.GetAttribute("onAction"), CallType.Method, ctrl, Not pressed)
            Else
                CallByName(addin, el.GetAttribute("onAction"), CallType.Method, ctrl)
            End If
        Catch ex As Exception
            ' Office reports a callback's error and goes on.
            Console.Error.WriteLine("ExcelHost: " & id & ": " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Prints a range's Value: a 1-based block row by row, tab-separated, or a single value.
    ''' </summary>
    Private Sub PrintValues(ByVal v As Object)
        If Not TypeOf v Is Array Then
            Console.WriteLine(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
            Return
        End If
        For r As Integer = 1 To UBound(v, 1)
            Dim cells As New List(Of String)
            For c As Integer = 1 To UBound(v, 2)
                cells.Add(Convert.ToString(v(r, c), Globalization.CultureInfo.InvariantCulture))
            Next
            Console.WriteLine(String.Join(vbTab, cells))
        Next
    End Sub

End Module
