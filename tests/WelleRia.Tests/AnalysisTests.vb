''' <summary>The Analysis commands, run through the add-in's macro object behind the licence check.</summary>
<Collection("Excel")>
Public Class AnalysisTests

    Public Sub New(ByVal excel As ExcelFixture)
    End Sub

    <Fact>
    Public Sub DescriptiveStatisticsOfANumericColumn()
        ExcelFixture.NewBook({"Amount"}, {2}, {4}, {4}, {4}, {5}, {5}, {7}, {9})
        ExcelFixture.OnUi(Sub()
                              Dim vba As Object = ExcelFixture.Vba()
                              vba.FormLoad("Stats")
                              vba.CheckListItem("lstColumns", "Amount")
                              vba.FormExecute()
                          End Sub)
        Dim stats As Dictionary(Of String, String) = ExcelFixture.SheetRows("Stats For Sheet1").Where(Function(r) r.Length > 1).ToDictionary(Function(r) r(0), Function(r) r(1))
        Assert.Equal("8", stats("Count"))
        Assert.Equal("40", stats("Total"))
        Assert.Equal("5", stats("Average"))
        Assert.Equal("4.5", stats("Median"))
        Assert.Equal("4", stats("Mode"))
        Assert.Equal("2", stats("Min"))
        Assert.Equal("9", stats("Max"))
        Assert.Equal(2.1381, Double.Parse(stats("Sample Std Dev"), Globalization.CultureInfo.InvariantCulture), 4)
        Assert.Equal("2", stats("Pop Std Dev"))
    End Sub

End Class
