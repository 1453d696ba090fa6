''' <summary>
''' Checks the quote, bid-offer, market summary, company name, warrant and spread commands against
''' rows written straight into the prs and psims tables.
''' </summary>
Public Class QuoteTests

    ' Base64 of GZip, as a client sends it.
    <Fact>
    Public Sub QuoteOfSymbolAndOfListAndSector()
        Sql("prs", "replace into tbl_stock (symbol, market, sector, prior, high, last, volume) values ('FSYM1','SET','FSECT',10,10.5,10.4,1000),('FSYM2','SET','FSECT',20,20,19.5,5)")
        ' The change is 10.40 - 10.00 = 0.40, or 4.00 percent; fields with no seeded value stay
        ' empty.
        Dim q1 = "FSYM1|SET|FSECT|10.00||10.50||10.40|0.40|4.00|1000||"
        Assert.Equal(q1, Run("004", "FSYM1"))
        ' Both FSECT stocks come back; FSYM2 falls 0.50, or -2.50 percent.
        Assert.Equal(q1 & "^FSYM2|SET|FSECT|20.00||20.00||19.50|-0.50|-2.50|5||", Run("092_C", Zip("FSYM1|FSECT|False")))
    End Sub

    <Fact>
    Public Sub BestBidsOffersAndTheirVolumes()
        Sql("prs", "delete from tbl_bid_offer where symbol in ('FSYM3','FSYM7'); insert into tbl_bid_offer (symbol, side, level, price, volume) values ('FSYM7','B',1,1.19,1000),('FSYM3','B',1,10.3,100),('FSYM3','B',2,10.2,200),('FSYM3','S',1,10.4,300),('FSYM3','B',4,10,5)")
        Sql("psims", "replace into tbl_company (comid, symbol, name_th, name_en) values (60003,'FSYM3','เอฟสาม','F Three')")
        ' Bids and offers pair up by level; level 2 has no offer, so its offer fields are blank.
        Assert.Equal("FSYM3|F Three|เอฟสาม^1|100|10.30|10.40|300^2|200|10.20||", Run("005", "FSYM3"))
        ' With True, deeper levels such as 4 are added.
        Assert.EndsWith("|10.20||^4|5|10.00||", Run("005", "FSYM3|True"))
        ' FSYM7 has no company row, so both names are blank.
        Assert.Equal("FSYM7||^1|1000|1.19||", Run("005", "FSYM7"))
        ' The bid volumes add to 100 + 200 + 5 = 305, against an offer volume of 300.
        Assert.Equal("FSYM3|305|300", Run("030", "FSYM3"))
    End Sub

    <Fact>
    Public Sub MarketSummaryCountsStocksUp()
        Sql("prs", "replace into tbl_index (symbol, prior, high, low, last, volume, value) values ('SET',1400,1420,1390,1410.5,123456,98765); delete from tbl_stock where symbol='FSYM6'")
        Dim a = Run("006").Split("|"c)
        Sql("prs", "insert into tbl_stock (symbol, market, prior, last) values ('FSYM6','SET',10,11)")
        Dim b = Run("006").Split("|"c)
        ' SET at 1410.50 against a prior of 1400 is up 10.50, or 0.75 percent.
        Assert.Equal("SET|1410.50|10.50|0.75|1420.00|1390.00|123456|98765.00", String.Join("|", b, 0, 8))
        ' The ninth field is a count that rises by one when FSYM6, up from 10 to 11, is added.
        Assert.Equal(Val(a(8)) + 1, Val(b(8)))
    End Sub

    <Fact>
    Public Sub CompanyNameInEnglishAndThaiAndSymbolType()
        Sql("psims", "replace into tbl_company (comid, symbol, name_th, name_en) values (60004,'FSYM4','บริษัทเอฟ','F Company')")
        Sql("prs", "replace into tbl_stock (symbol, sec_type) values ('FSYM4','W')")
        Assert.Equal("F Company", Run("0071", "FSYM4"))
        ' TH picks the Thai name.
        Assert.Equal("บริษัทเอฟ", Run("0071", "FSYM4|TH"))
        Assert.Equal("W", Run("0073", "FSYM4"))
    End Sub

    <Fact>
    Public Sub WarrantsOfTheUnderlyingsInParam()
        Sql("prs", "replace into tbl_stock (symbol, prior, last, volume) values ('FSYM5',10,10.4,0),('FSYM5-W1',1,1.1,300); replace into tbl_warrant values ('FSYM5-W1','FSYM5',12,1,'2026-06-30')")
        ' The warrant row ends with its underlying's last price, 10.40.
        Assert.Equal("FSYM5-W1|FSYM5|1.10|0.10|300|12.00|1.0000|2026-06-30|10.40", Run("032", "FX|FSYM5"))
    End Sub

    <Fact>
    Public Sub SpreadTable()
        Sql("prs", "replace into tbl_spread values (0,2,0.01),(2,5,0.02)")
        ' The seeded ranges come first, in order of their lower bound.
        Assert.StartsWith("0.00|2.00|0.01^2.00|5.00|0.02^", Run("063"))
    End Sub
End Class
