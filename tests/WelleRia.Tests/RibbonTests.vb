Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Ribbon commands, clicked as Office clicks them.</summary>
<Collection("Excel")>
Public Class RibbonTests

    Public Sub New(ByVal excel As ExcelFixture)
    End Sub

    ''' <summary>The forms of the add-in open after the click; they are closed again.</summary>
    Private Function OpenedForms(ByVal id As String) As List(Of String)
        Dim names As New List(Of String)
        ExcelFixture.OnUi(Sub()
                              ExcelFixture.Session.ClickRibbon(id)
                              For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                  If f.Visible Then
                                      names.Add(f.Name)
                                      f.Close()
                                  End If
                              Next
                          End Sub)
        Return names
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
