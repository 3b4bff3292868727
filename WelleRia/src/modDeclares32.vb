''' <summary>
''' What the add-in called from shell32 on 32-bit Windows, written on .NET's Process class so
''' that it needs no Windows DLL. x3264 passes its calls here.
''' </summary>
Module modDeclares32
    Public Const SW_SHOWNORMAL As Integer = 1

    ''' <summary>
    ''' Opens lpFile (a program, document, folder or URL) with lpOperation ("open", "runas", ...).
    ''' As in Windows, a value above 32 means it started; otherwise the error code (2 for a file
    ''' not found, 0 when there was nothing to open).
    ''' </summary>
    Public Function ShellExecute(ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
        Try
            Dim psi As New ProcessStartInfo(lpFile.Trim(""""c), lpParameters)
            psi.UseShellExecute = True
            psi.Verb = lpOperation
            psi.WorkingDirectory = lpDirectory
            Select Case nShowCmd
                Case 0 : psi.WindowStyle = ProcessWindowStyle.Hidden
                Case 2, 6, 7 : psi.WindowStyle = ProcessWindowStyle.Minimized
                Case 3 : psi.WindowStyle = ProcessWindowStyle.Maximized
            End Select
            Process.Start(psi)
            Return 33
        Catch ex As System.ComponentModel.Win32Exception
            Return ex.NativeErrorCode
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Module
