Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Ribbon commands, clicked as Office clicks them.</summary>
<Collection("Excel")>
Public Class RibbonTests

    Public Sub New(ByVal excel As ExcelFixture)
    End Sub

    ''' <summary>The forms of the add-in that the click opens; they are closed again.</summary>
    Private Function OpenedForms(ByVal id As String) As List(Of String)
        ExcelFixture.CloseForms()
        ExcelFixture.OnUi(Sub() ExcelFixture.Session.ClickRibbon(id))
        Return ExcelFixture.CloseForms()
    End Function

    <Fact>
    Public Sub AboutOpensTheAboutForm()
        Assert.Contains("frmAbout", OpenedForms("adAbout"))
    End Sub

    <Fact>
    Public Sub CheckedCommandMeetsTheExpiredLicence()
        ExcelFixture.NewBook({"Amount"}, {12}, {250})
        Assert.Equal({"frmRegisterExpired"}, OpenedForms("adDigitalAnalysis"))
    End Sub

End Class
