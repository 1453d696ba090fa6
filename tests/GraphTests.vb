''' <summary>
''' Checks the chart and trade commands against price and trade-log rows seeded per symbol. Command
''' 007 answers tilde-separated sections: the last update, a quote row, the bars, and then news when
''' the last flag is set. 007A answers in the same shape, but with four bars that differ from the
''' stored ones. The other tests cover the trade log, volume at price, period returns, volume
''' against its average, and beta.
''' </summary>
Public Class GraphTests

    Private Sub Prices(ByVal strSymbol As String, ByVal strRows As String)
        ' The symbol's rows are deleted before the insert, so strRows becomes that symbol's whole
        ' history; strSymbol goes into the SQL as it stands.
        Sql("prs", "delete from tbl_daily_price where symbol='" & strSymbol & "'; insert into tbl_daily_price (symbol,trade_date,open,high,low,close,volume) values " & strRows)
    End Sub

    <Fact>
    Public Sub GraphByDayAndWeekAnd007AMadeUp()
        Prices("KSYM1", "('KSYM1','2024-01-01',10,12,9,11,100),('KSYM1','2024-01-02',11,15,10,14,200),('KSYM1','2024-01-08',14,16,13,15,300),('KSYM1','2024-01-09',15,15.5,11,12,400)")
        Sql("prs", "replace into tbl_stock (symbol,open,high,low,last,volume,last_update) values ('KSYM1',15,15.5,11,12,400,'2024-01-09 16:30:00')")
        ' {0} is the bar period, and the last flag turns the news section on, as the final
        ' assertion shows by replacing its only "false" with "true".
        Dim p = "KSYM1|2024-01-01|2024-01-31|{0}|||2|0|true|true|true|true|false"
        ' Weekly bars merge each week: the first open, the highest high, the lowest low, the last
        ' close and the summed volume, so 100 + 200 = 300 and 300 + 400 = 700.
        Assert.Equal("2024-01-09 16:30:00~KSYM1|15.00|15.50|11.00|12.00|400|2024-01-09 16:30:00~2024-01-01|10.00|15.00|9.00|14.00|300^2024-01-08|14.00|16.00|11.00|12.00|700~", Run("007", String.Format(p, "W")))
        Dim strDay = Run("007", String.Format(p, "D")).Split("~"c)(2)
        Assert.StartsWith("2024-01-01|10.00|12.00|9.00|11.00|100^2024-01-02|", strDay)
        Dim strFake = Run("007A", String.Format(p, "D")).Split("~"c)(2)
        Assert.Equal(4, strFake.Split("^"c).Length)
        Assert.NotEqual(strDay, strFake)
        Sql("psims", "replace into tbl_news (news_id,news_date,symbol,source,headline) values (9701,now(),'KSYM1','K','KSYM1 news')")
        Assert.EndsWith("|KSYM1|K|KSYM1 news", Run("007", String.Format(p, "D").Replace("false", "true")))
    End Sub

    <Fact>
    Public Sub TradeLogAndVolumeAtPrice()
        Sql("prs", "delete from tbl_trade_log where symbol='KSYM1'; insert into tbl_trade_log (symbol,trade_time,price,volume,side) values ('KSYM1','2024-01-09 10:00:00',12,100,'B'),('KSYM1','2024-01-09 10:01:00',12,50,'S'),('KSYM1','2024-01-08 10:02:00',12.5,7,'S')")
        Dim lst = Run("056", "KSYM1|2024-01-09|2024-01-09").Split("^"c)
        Assert.Equal(2, lst.Length)
        Assert.EndsWith("|2024-01-09 10:01:00|12.00|50|S", lst(0))
        ' Volume at 12.00 on that day is 150 in all, 100 bought and 50 sold; the 12.5 trade falls
        ' on another day.
        Assert.Equal("12.00|150|100|50", Run("033", "KSYM1|2024-01-09"))
        Assert.Equal("12.00|100|100|0", Run("081", "KSYM1|2024-01-09|0|10:00:00|10:00:30|0"))
    End Sub

    <Fact>
    Public Sub ReturnAndVolumeAgainstAverage()
        Prices("KSYM2", "('KSYM2','1992-01-01',0,0,0,100,1000),('KSYM2','1992-02-01',0,0,0,90,1000),('KSYM2','1992-04-01',0,0,0,100,1000),('KSYM2','1992-04-02',0,0,0,110,1000),('KSYM2','1992-04-03',0,0,0,120,1000),('KSYM2','1992-04-06',0,0,0,120,3000)")
        Prices("KSYM3", "('KSYM3','1992-04-06',0,0,0,5,1000),('KSYM3','1992-04-03',0,0,0,5,1000)")
        Assert.Equal("3|20.00^1|33.33", Run("055", "KSYM2|3|1||||"))
        Dim str = Run("083", "1992-04-06|2||||||>=")
        ' 3000 over an average of 1400 gives 2.14; KSYM3 keeps a flat volume and stays out.
        Assert.Contains("KSYM2|3000|1400.00|2.14", str)
        Assert.DoesNotContain("KSYM3", str)
    End Sub

    <Fact>
    Public Sub BetaOfTwiceTheIndex()
        Sql("prs", "delete from tbl_daily_price where trade_date like '1991-01-%' and symbol in ('SET','KSYM4'); insert into tbl_daily_price (symbol,trade_date,close) values ('SET','1991-01-01',100),('SET','1991-01-02',110),('SET','1991-01-03',99),('KSYM4','1991-01-01',50),('KSYM4','1991-01-02',60),('KSYM4','1991-01-03',48)")
        ' Each day KSYM4 moves twice as far as the index (+10% against +20%, then -10% against
        ' -20%), so beta is 2.
        Assert.Equal("KSYM4|2", Run("1003", "KSYM4|1991-01-01|1991-01-31"))
    End Sub
End Class
