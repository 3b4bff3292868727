Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The licence check: the add-in's licence manager, through its x64 wrapper, runs its requests in
''' SEN10Lx64Wrapper.exe on the refusing licence stand-in; no key passes.
''' </summary>
<Collection("Excel")>
Public Class LicenceTests

    Public Sub New(ByVal excel As ExcelFixture)
    End Sub

    <Fact>
    Public Sub LicenceManagerThroughTheX64WrapperIsRefused()
        Dim lm As Object = Activator.CreateInstance(GetType(WelleRia.AddinModule).Assembly.GetType("WelleRia.clsLicenseManager"), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Object() {1}, Nothing)
        Dim sError As String = ""
        Assert.True(lm.GetRegistrationInfo(sError))
        Assert.False(lm.ValidateRegistrationID("1234-5678-ABCD", sError))
        Assert.Contains("not valid", sError)
        Assert.False(lm.CheckRegistration(sError))
        Assert.False(lm.Registered)
    End Sub

End Class
