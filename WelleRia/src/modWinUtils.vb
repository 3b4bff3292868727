''' <summary>
''' Reads the computer name, the user name, the user's domain name and the operating system version
''' from the .NET Environment class, and returns each as a string; the functions share no state and
''' can be called in any order.
''' </summary>
Module modWinUtils
    Public Function ComputerName() As String
        Dim strComputerName As String
        strComputerName = Environment.MachineName.ToString()
        Return strComputerName
    End Function

    Public Function UserName() As String
        Dim strUserName As String
        strUserName = Environment.UserName.ToString()
        Return strUserName
    End Function

    Public Function DomainName() As String
        Dim strDomainName As String
        strDomainName = Environment.UserDomainName.ToString()
        Return strDomainName
    End Function

    Public Function GetOSVersion() As String
        ' Only major and minor are returned, so version 6.1.7601 gives "6.1".
        Return Environment.OSVersion.Version.Major & "." & Environment.OSVersion.Version.Minor
    End Function
End Module
