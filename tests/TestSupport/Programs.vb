Imports System.Diagnostics
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' Runs a program of the build the way README starts it (mono, MONO_IOMAP=all, the test run's own
''' display) and works on the registry keys that the programs read and write.
''' </summary>
Public Module Programs

    ''' <summary>Starts the exe that lies beside the test assembly and waits for it to end.</summary>
    Public Function RunProgram(ByVal exeName As String, ByVal arguments As String, Optional ByVal timeoutSeconds As Integer = 60) As Integer
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exeName)
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & arguments)
        psi.UseShellExecute = False
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            If Not p.WaitForExit(timeoutSeconds * 1000) Then
                p.Kill()
                Throw New TimeoutException(exeName & " " & arguments & " did not end")
            End If
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Runs the exe's own Main with these arguments in this process, on a thread of its own, and
    ''' answers each message box it shows with its default button. Returns the boxes' texts.
    ''' </summary>
    Public Function RunAnsweringMessageBoxes(ByVal exeName As String, ByVal ParamArray args() As String) As List(Of String)
        Dim texts As New List(Of String)
        Dim failure As Exception = Nothing
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              AppDomain.CurrentDomain.ExecuteAssembly(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exeName), args)
                                          Catch ex As Exception
                                              failure = ex
                                          End Try
                                      End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        Dim textField As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim deadline As Date = Now.AddSeconds(60)
        While Not t.Join(50)
            If Now > deadline Then Throw New TimeoutException(exeName & " did not end")
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                    texts.Add(CStr(textField.GetValue(f)))
                    f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                    Threading.Thread.Sleep(200)
                End If
            Next
        End While
        If failure IsNot Nothing Then Throw failure
        Return texts
    End Function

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
