Imports System.Security.Principal

''' <summary>
''' The Windows calls the add-in makes, for a 32-bit or a 64-bit Excel alike. No Windows DLL is
''' called: each is written on .NET's own classes.
''' </summary>
Friend NotInheritable Class x3264
    Public Shared ReadOnly bApp64 As Boolean = Environment.Is64BitProcess
    Public Shared ReadOnly bWin64 As Boolean = Environment.Is64BitOperatingSystem

    Public Shared Function ShellExecute(ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
        Return modDeclares32.ShellExecute(hwnd, lpOperation, lpFile, lpParameters, lpDirectory, nShowCmd)
    End Function

    Public Shared Sub Sleep(ByVal dwMilliseconds As Integer)
        Threading.Thread.Sleep(dwMilliseconds)
    End Sub

    ''' <summary>
    ''' Only Excel's main window (class XLMAIN) can be found: the add-in runs in Excel's process,
    ''' whose main window it is. Any other class gives 0, not found.
    ''' </summary>
    Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As Object) As Integer
        If lpClassName <> "XLMAIN" Then Return 0
        Return Process.GetCurrentProcess().MainWindowHandle.ToInt32()
    End Function

    ''' <summary>
    ''' 1 when the user is an administrator, else 0.
    ''' </summary>
    Public Shared Function IsUserAnAdmin() As Integer
        Return If(New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator), 1, 0)
    End Function

    ''' <summary>
    ''' Puts lpSrc with its %variables% expanded into lpDst; returns its length plus the
    ''' terminating null that Windows counts.
    ''' </summary>
    Public Shared Function ExpandEnvironmentStrings(ByVal lpSrc As String, ByRef lpDst As String, ByVal nSize As Integer) As Integer
        lpDst = Environment.ExpandEnvironmentVariables(lpSrc)
        Return Len(lpDst) + 1
    End Function

    ''' <summary>
    ''' Opens the ODBC Data Source Administrator.
    ''' </summary>
    Public Shared Sub RunODBCDataSourceAdmin()
        ShellExecute(0, "open", "odbcad32.exe", "", "", SW_SHOWNORMAL)
    End Sub
End Class
