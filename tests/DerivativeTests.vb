''' <summary>
''' Series seeds the index JSET50 (prior 895, last 900) and three series, two JSET50 futures and one
''' currency future, all expiring in 2030. The tests read quotes, bid/offer, daily prices, trade
''' logs and series lists, and check which series each command lists, how changes and percentages
''' are worked out, and that series expired in 2020 are left out.
''' </summary>
Public Class DerivativeTests

    Private Sub Series()
        Sql("prs", "replace into tbl_index (symbol, prior, last) values ('JSET50', 895, 900)")
        Sql("tfex", "delete from tbl_series where underlying in ('JSET50', 'JUSD') or symbol like 'JOLD%'; insert into tbl_series (symbol, underlying, series_type, expire_date, prior, last, settle, volume, oi, instrument) values " &
            "('JS50H30','JSET50','F','2030-03-28',900,905,904,1000,5000,'INDEX'),('JS50M30','JSET50','F','2030-06-27',902,910,909,300,2000,'INDEX'),('JUSDH30','JUSD','F','2030-03-28',35,35.5,35.4,20,30,'CURRENCY')")
    End Sub

    <Fact>
    Public Sub QuoteAndBidOffer()
        Series()
        Sql("tfex", "delete from tbl_bid_offer where symbol = 'JS50H30'; insert into tbl_bid_offer values ('JS50H30','B',1,904.9,10),('JS50H30','S',1,905.1,5),('JS50H30','S',4,906,1)")
        ' Change is 905 − 900 = 5.00, and 5 / 900 × 100 = 0.555…, shown as 0.56; settle, volume
        ' and open interest follow.
        Assert.Equal("JS50H30|900.00||||905.00|5.00|0.56|904.00|1000|5000|", Run("038", "JS50H30"))
        ' The level-4 offer is left out; after "~" come the underlying's last price and its
        ' change, 900 − 895 = 5.00.
        Assert.Equal("B|1|904.90|10^S|1|905.10|5~JSET50|900.00|5.00", Run("037", "JS50H30"))
    End Sub

    <Fact>
    Public Sub DailyPricesOfTwoSeries()
        Sql("tfex", "replace into tbl_daily_price (symbol, trade_date, close, volume, oi) values ('JS50H30','2024-01-01',1.5,10,100),('JS50H30','2024-01-02',2.5,20,110),('JS50M30','2024-01-02',5.5,7,70)")
        ' Each "symbol,count" pair asks for that many days per series, so JS50H30 with 1 gives
        ' only its latest day, 2024-01-02; series are joined by "*".
        Assert.StartsWith("2024-01-02||||2.50|20|110*2024-01-02||||5.50|7|70", Run("048", "JS50H30,1;JS50M30,5"))
    End Sub

    <Fact>
    Public Sub IndexSeriesLists()
        Series()
        Dim s = Run("113")
        Assert.Contains("JS50H30|JSET50|F||2030-03-28^JS50M30|JSET50|F||2030-06-27", s)
        ' 113 lists only index series, so the currency future is absent.
        Assert.DoesNotContain("JUSDH30", s)
        Assert.Equal("JS50H30|JSET50|F||2030-03-28^JS50M30|JSET50|F||2030-06-27", Run("0021", "JSET50"))
    End Sub

    <Fact>
    Public Sub AfetQuote()
        Sql("afet", "replace into tbl_series (symbol, prior, last, settle, volume, oi) values ('JRSS3', 60, 61.5, 61.4, 100, 50)")
        ' On the afet database, 61.5 − 60 = 1.50, and 1.5 / 60 × 100 = 2.50.
        Assert.Equal("JRSS3|60.00||||61.50|1.50|2.50|61.40|100|50|", Run("039", "JRSS3"))
    End Sub

    <Fact>
    Public Sub TradeLogAndVolumeAtPrice()
        Sql("tfex", "delete from tbl_trade_log where symbol = 'JS50H30'; insert into tbl_trade_log (symbol, trade_time, price, volume, side) values " &
            "('JS50H30','2024-01-02 10:00',905,3,'B'),('JS50H30','2024-01-02 10:01',905,2,'S'),('JS50H30','2024-01-02 14:00',906,4,'B'),('JS50H30','2024-01-03 10:00',905,9,'B')")
        ' 068 gives trades newest first, each led by an id; a 0 id with a count of 2 gives the two
        ' newest trades.
        Dim rows = Run("068", "JS50H30|0|2").Split("^"c)
        Assert.Equal(2, rows.Length)
        Assert.EndsWith("|2024-01-03 10:00:00|905.00|9|B", rows(0))
        Assert.EndsWith("|2024-01-02 14:00:00|906.00|4|B", rows(1))
        ' Passing the id of the 14:00 trade gives only the trade newer than it, the one on
        ' 2024-01-03.
        Assert.Equal(rows(0), Run("068", "JS50H30|" & rows(1).Split("|"c)(0) & "|9"))
        ' Volumes on 2024-01-02 are summed per price: 906 has 4, and 905 has 3 + 2 = 5.
        Assert.Equal("906.00|4^905.00|5", Run("069", "JS50H30|2024-01-02"))
        ' Only the 10:00 buy at 905 for 3 falls on side B between 09:00 and 12:00, since the 10:01
        ' trade is a sell and the 14:00 trade falls outside the window.
        Assert.Equal("905.00|3", Run("082", "JS50H30|2024-01-02|B|09:00|12:00|0"))
    End Sub

    <Fact>
    Public Sub ExpiredSeriesAreLeftOut()
        Series()
        Sql("tfex", "insert into tbl_series (symbol, underlying, series_type, strike, expire_date, volume) values ('JOLD1','JSET50','F',null,'2020-03-27',99999),('JOLD2','JSET50','C',900,'2020-03-27',1),('JOLD3','JSET50','P',900,'2020-03-27',1)")
        ' JOLD1 has the largest volume, yet it is still absent because it expired in 2020.
        Assert.DoesNotContain("JOLD", Run("036") & Run("087", "JSET50") & Run("089", "JSET50") & Run("097", "JSET50"))
    End Sub

    <Fact>
    Public Sub FuturesAnalysis()
        Series()
        Dim rows = Run("097", "JSET50").Split("^"c)
        Assert.Equal(2, rows.Length)
        ' The last price, 905, is followed by the underlying's 900, their difference 5.00, and 5 /
        ' 900 × 100 = 0.56.
        Assert.Matches("^JS50H30\|2030-03-28\|\d+\|905.00\|900.00\|5.00\|0.56$", rows(0))
        ' For JS50M30, 910 − 900 = 10.00, and 10 / 900 × 100 = 1.11.
        Assert.EndsWith("|910.00|900.00|10.00|1.11", rows(1))
    End Sub
End Class
