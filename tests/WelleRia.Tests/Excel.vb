Imports System.Windows.Forms
Imports ExcelHost
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' One Excel with the add-in loaded, for all tests, as a user has it: the add-in's first instance
''' is its COM add-in, so a process loads it once. Everything runs on one thread of Windows Forms,
''' whose message loop keeps running between the calls.
''' </summary>
Public Class ExcelFixture
    Private Shared ui As Control
    Private Shared ReadOnly started As New Threading.ManualResetEvent(False)
    Public Shared Session As Session

    Public Sub New()
        If ui IsNot Nothing Then Return
        Dim t As New Threading.Thread(Sub()
                                          ui = New Control
                                          ui.CreateControl()
                                          Dim h As IntPtr = ui.Handle
                                          started.Set()
                                          Application.Run()
                                      End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        started.WaitOne()
        OnUi(Sub() Session = New Session(New String() {}))
    End Sub

    ''' <summary>Runs the action on the thread of the add-in's forms and passes its exception on.</summary>
    Public Shared Sub OnUi(ByVal action As Action)
        Dim failure As Exception = Nothing
        ui.Invoke(New MethodInvoker(Sub()
                                        Try
                                            action()
                                        Catch ex As Exception
                                            failure = ex
                                        End Try
                                    End Sub))
        If failure IsNot Nothing Then Throw failure
    End Sub

    ''' <summary>Closes the add-in's open forms and returns their names.</summary>
    Public Shared Function CloseForms() As List(Of String)
        Dim names As New List(Of String)
        OnUi(Sub()
                 For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                     If f.Visible Then
                         names.Add(f.Name)
                         f.Close()
                     End If
                 Next
             End Sub)
        Return names
    End Function

    ''' <summary>The control of this name on the form, at any depth.</summary>
    Public Shared Function Find(Of T As Control)(ByVal f As Control, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Answers, as the user would, the next modal dialog that the add-in opens on its thread (the one
    ''' named so, or any): call it before the command that opens the dialog.
    ''' </summary>
    Public Shared Sub WhenDialogShown(ByVal answer As Action(Of Form), Optional ByVal name As String = "")
        Dim h As EventHandler = Nothing
        h = Sub()
                Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.Modal AndAlso (name = "" OrElse x.Name = name))
                If f Is Nothing Then Return
                RemoveHandler Application.Idle, h
                answer(f)
            End Sub
        OnUi(Sub() AddHandler Application.Idle, h)
    End Sub

    ''' <summary>The add-in's macro object (VBAInstance), which loads forms, sets their options and runs them.</summary>
    Public Shared Function Vba() As Object
        Return Session.Addin.GetAddinInstance()
    End Function

    ''' <summary>The values of the named sheet of the active workbook, row by row, as text.</summary>
    Public Shared Function SheetRows(ByVal name As String) As List(Of String())
        Dim ws As Excel.Worksheet = Nothing
        OnUi(Sub() ws = Session.Xl.ActiveWorkbook.Worksheets(name))
        Return Rows(ws)
    End Function

    ''' <summary>A new workbook whose first sheet holds these rows from A1 on, active and selected at A1.</summary>
    Public Shared Function NewBook(ByVal ParamArray rows()() As Object) As Excel.Worksheet
        Dim ws As Excel.Worksheet = Nothing
        OnUi(Sub()
                 Dim wb As Excel.Workbook = Session.Xl.Workbooks.Add()
                 ws = wb.Worksheets(1)
                 Dim cols As Integer = rows.Max(Function(r) r.Length)
                 Dim block(rows.Length - 1, cols - 1) As Object
                 For r As Integer = 0 To rows.Length - 1
                     For c As Integer = 0 To rows(r).Length - 1
                         block(r, c) = rows(r)(c)
                     Next
                 Next
                 ws.Range(ws.Cells(1, 1), ws.Cells(rows.Length, cols)).Value = block
                 ws.Activate()
                 ws.Range("A1").Select()
             End Sub)
        Return ws
    End Function

    ''' <summary>The rows of the sheet's used range as lines of comma-separated values.</summary>
    Public Shared Function Lines(ByVal ws As Excel.Worksheet) As IEnumerable(Of String)
        Return Rows(ws).Select(Function(r) String.Join(",", r))
    End Function

    ''' <summary>The values of the sheet's used range, row by row, as text.</summary>
    Public Shared Function Rows(ByVal ws As Excel.Worksheet) As List(Of String())
        Dim result As New List(Of String())
        OnUi(Sub()
                 Dim v As Object = ws.UsedRange.Value
                 If Not TypeOf v Is Array Then
                     result.Add({Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)})
                     Return
                 End If
                 For r As Integer = 1 To UBound(v, 1)
                     Dim row As New List(Of String)
                     For c As Integer = 1 To UBound(v, 2)
                         row.Add(Convert.ToString(v(r, c), Globalization.CultureInfo.InvariantCulture))
                     Next
                     result.Add(row.ToArray())
                 Next
             End Sub)
        Return result
    End Function
End Class

<CollectionDefinition("Excel")>
Public Class ExcelCollection
    Implements ICollectionFixture(Of ExcelFixture)
End Class
