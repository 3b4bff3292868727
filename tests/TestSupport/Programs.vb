Imports System.Diagnostics
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' Runs a program of the build the way README starts it (mono, MONO_IOMAP=all, the test run's own
''' display) and works on the registry keys that the programs read and write.
''' </summary>
Public Module Programs

    ''' <summary>
    ''' Starts the exe that lies beside the test assembly, waits for it to end and returns what it
    ''' printed.
    ''' </summary>
    Public Function RunProgram(ByVal exeName As String, ByVal arguments As String, Optional ByVal timeoutSeconds As Integer = 120) As String
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exeName)
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & arguments)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            Dim output As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(timeoutSeconds * 1000) Then
                p.Kill()
                Throw New TimeoutException(exeName & " " & arguments & " did not end")
            End If
            Return output.Result
        End Using
    End Function

    ''' <summary>
    ''' Runs the exe's own Main with these arguments in this process and returns the texts of the
    ''' message boxes it showed.
    ''' </summary>
    Public Function RunAnsweringMessageBoxes(ByVal exeName As String, ByVal ParamArray args() As String) As List(Of String)
        Using boxes As New MessageBoxAnswerer
            OnStaThread(Sub() AppDomain.CurrentDomain.ExecuteAssembly(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exeName), args))
            Return boxes.Texts
        End Using
    End Function

    ''' <summary>
    ''' Runs the action on a thread of its own in the single-threaded apartment that Windows Forms
    ''' needs, waits for it and passes its exception on.
    ''' </summary>
    Public Sub OnStaThread(ByVal action As Action)
        Dim failure As Exception = Nothing
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              action()
                                          Catch ex As Exception
                                              failure = ex
                                          End Try
                                      End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        t.Join()
        If failure IsNot Nothing Then Throw failure
    End Sub

    ''' <summary>A fresh key under HKCU\Software, removed again by DeleteKey.</summary>
    Public Function NewTestKey(ByVal prefix As String) As String
        Return "Software\" & prefix & Guid.NewGuid().ToString("N")
    End Function

    Public Sub SetValues(ByVal keyPath As String, ByVal ParamArray nameValues() As Object)
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(keyPath)
            For i As Integer = 0 To nameValues.Length - 1 Step 2
                k.SetValue(CStr(nameValues(i)), nameValues(i + 1))
            Next
        End Using
    End Sub

    ''' <summary>The value as text, or Nothing where key or value is missing.</summary>
    Public Function GetValue(ByVal keyPath As String, ByVal name As String) As String
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(keyPath)
            If k Is Nothing Then Return Nothing
            Dim o As Object = k.GetValue(name)
            Return If(o Is Nothing, Nothing, CStr(o))
        End Using
    End Function

    Public Sub DeleteKey(ByVal keyPath As String)
        Registry.CurrentUser.DeleteSubKeyTree(keyPath, False)
    End Sub

End Module

''' <summary>
''' While it lives, answers each message box that this process shows with its default button, as a
''' user pressing Enter, and keeps the boxes' texts. The add-in's own message box counts as one.
''' Given a dialog's form name, it also hands that dialog, each time it shows, to answer (on the
''' dialog's thread), which fills it in and presses a button as a user would.
''' </summary>
Public Class MessageBoxAnswerer
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly watcher As Threading.Thread
    Private stopping As Boolean

    Public Sub New(Optional ByVal dialogName As String = Nothing, Optional ByVal answer As Action(Of Form) = Nothing)
        Dim textField As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        watcher = New Threading.Thread(Sub()
                                           While Not stopping
                                               ' A form that opens or closes while the list is read makes the read throw: read it again.
                                               Try
                                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                       ' The add-in's own box (jwMsgBox) is frmMsgBox, its text in Label1.
                                                       If (f.GetType().Name = "MessageBoxForm" OrElse f.Name = "frmMsgBox") AndAlso f.Visible Then
                                                           SyncLock Texts
                                                               Texts.Add(If(f.Name = "frmMsgBox", f.Controls.Find("Label1", True)(0).Text, CStr(textField.GetValue(f))))
                                                           End SyncLock
                                                           f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                                                           Threading.Thread.Sleep(200)
                                                       ElseIf dialogName IsNot Nothing AndAlso f.Name = dialogName AndAlso f.Visible Then
                                                           f.BeginInvoke(New MethodInvoker(Sub() answer(f)))
                                                           Threading.Thread.Sleep(200)
                                                       End If
                                                   Next
                                               Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is ObjectDisposedException
                                               End Try
                                               Threading.Thread.Sleep(50)
                                           End While
                                       End Sub)
        watcher.IsBackground = True
        watcher.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        stopping = True
        watcher.Join()
    End Sub
End Class
