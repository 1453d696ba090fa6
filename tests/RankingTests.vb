''' <summary>
''' Checks the most-active, P/E, gainer/loser and NVDR ranking commands on stocks seeded in markets
''' IMKT and IMK2. Symbols reduces each answer to a space-joined list, so the order of the symbols
''' can be compared.
''' </summary>
Public Class RankingTests

    ' The first field of each row.
    Private Shared Function Symbols(ByVal s As String) As String
        Return String.Join(" ", s.Split("^"c).Select(Function(r) r.Split("|"c)(0)))
    End Function

    Private Shared Sub PutStocks()
        Sql("prs", "replace into tbl_stock (symbol, market, sec_type, prior, last, volume, value) values ('ISYM1','IMKT','S',10,11,100,5000),('ISYM2','IMKT','S',10,9,300,3000),('ISYM3','IMKT','W',10,10.5,200,4000)")
    End Sub

    <Fact>
    Public Sub MostActiveByValueAndByVolume()
        PutStocks()
        Assert.Equal("ISYM1 ISYM3 ISYM2", Symbols(Run("012", "IMKT|value|3")))
        Assert.Equal("ISYM2 ISYM3", Symbols(Run("012", "IMKT|volume|2||False")))
        ' Limited to sec type S, ISYM3, a W, drops out.
        Assert.Equal("ISYM2 ISYM1", Symbols(Run("012", "IMKT|volume|5|S|True")))
    End Sub

    <Fact>
    Public Sub RankingsByPEAndByGain()
        PutStocks()
        Sql("psims", "replace into tbl_financial (symbol, year, quarter, eps) values ('ISYM1',2023,0,1),('ISYM2',2023,0,0.5),('ISYM3',2023,0,-0.1)")
        ' ISYM3 has a negative EPS and stays out; P/E is 11/1 = 11 for ISYM1 and 9/0.5 = 18 for
        ' ISYM2, lowest first, and True reverses the order.
        Assert.Equal("ISYM1 ISYM2", Symbols(Run("080", "IMKT||False|5")))
        Assert.Equal("ISYM2", Symbols(Run("080", "IMKT||True|1")))
        Assert.EndsWith("|1.0000|11.00||", Run("080", "IMKT||False|1"))
        Sql("prs", "replace into tbl_stock (symbol, market, prior, last) values ('ISYM4','IMK2',1,10),('ISYM5','IMK2',1,9),('ISYM6','IMK2',null,null)")
        Dim s = Run("058", "gainer|1000")
        ' ISYM4 gains 900 percent against ISYM5's 800, so it is listed first; ISYM6 has no prices.
        Assert.InRange(s.IndexOf("ISYM4|"), 0, s.IndexOf("ISYM5|"))
        Assert.Equal("ISYM5", Symbols(Run("012", "IMK2|loser|1")))
    End Sub

    <Fact>
    Public Sub NVDRRankings()
        Sql("prs", "delete from tbl_nvdr_trade where symbol like 'ISYM%'; insert into tbl_nvdr_trade values ('ISYM1','2099-01-02',100,50,1000,500),('ISYM1','2099-01-03',100,50,1000,500),('ISYM2','2099-01-03',10,500,100,5000)")
        ' The buy and sell values come first, then the net and the total: 100 - 5000 = -4900 and
        ' 100 + 5000 = 5100.
        Assert.Equal("ISYM2|100.00|5000.00|-4900.00|5100.00^ISYM1|1000.00|500.00|500.00|1500.00", Run("0127", "2099-01-03|5"))
        ' Across all dates, ISYM1's two days add up: 1000 + 1000 = 2000.
        Assert.Equal("ISYM1|2000.00|1000.00|1000.00|3000.00", Run("0109", "buy|1"))
        Assert.Equal("ISYM2 ISYM1", Symbols(Run("0109", "sell|5|range|2099-01-01|2099-01-03|")))
    End Sub
End Class
