''' <summary>
''' Checks the market status, trading-day, holiday, symbol-list and put-through commands against
''' rows written straight into the prs tables.
''' </summary>
Public Class MarketTests

    <Fact>
    Public Sub MarketStatusOfAllAndOfOneMarket()
        Sql("prs", "replace into tbl_market_status values ('HMK1','O','2024-05-01 09:55:00'),('HMK2','C','2024-05-01 16:30:00')")
        Assert.Contains("HMK1|O|2024-05-01 09:55:00^HMK2|C|2024-05-01 16:30:00", Run("072"))
        Assert.Equal("HMK2|C|2024-05-01 16:30:00", Run("0046", "HMK2"))
        Assert.Contains("HMK2|C|2024-05-01 16:30:00", Run("0105"))
    End Sub

    <Fact>
    Public Sub TradingDayWithAndWithoutHolidayAndHolidaysOfASymbol()
        ' Any SET holiday for today is cleared first, so the first answer depends on the weekday
        ' alone.
        Sql("prs", "delete from tbl_holiday where symbol='SET' and holiday=curdate()")
        Dim blnWeekend = Today.DayOfWeek = DayOfWeek.Saturday OrElse Today.DayOfWeek = DayOfWeek.Sunday
        Assert.Equal(If(blnWeekend, "N", "Y"), Run("1005"))
        Sql("prs", "insert into tbl_holiday values ('SET',curdate(),'HTEST')")
        Assert.Equal("N", Run("1005"))
        Sql("prs", "delete from tbl_holiday where symbol='SET' and holiday=curdate();" &
            "replace into tbl_holiday values ('HSYM','2031-01-01','New year'),('HSYM','2032-04-06','Chakri')")
        ' Given a year, only that year's holidays come back; without one, all of the symbol's
        ' holidays do.
        Assert.Equal("HSYM|2031-01-01|New year", Run("0120", "HSYM|2031"))
        Assert.Equal("HSYM|2031-01-01|New year^HSYM|2032-04-06|Chakri", Run("0120", "HSYM"))
    End Sub

    <Fact>
    Public Sub SymbolsOfAMarketAndSupportedPrefixes()
        Sql("prs", "replace into tbl_stock (symbol,market) values ('HSYM1','HMKT'),('HSYM2','HMKT')")
        Assert.Equal("HSYM1^HSYM2", Run("0045", "HMKT"))
        ' The lower-case prefix set1 still finds SET100 and SET100FF.
        Assert.Equal("SET100^SET100FF", Run("0027", "set1"))
    End Sub

    <Fact>
    Public Sub PutThroughSummedPerSymbol()
        Sql("prs", "delete from tbl_trade_log where symbol='HSYM1';" &
            "insert into tbl_trade_log (symbol,trade_time,price,volume,trade_type) values ('HSYM1',now(),10,100,'PT'),('HSYM1',now(),11,200,'PT'),('HSYM1',now(),12,5,'')")
        ' Only the PT rows count: two trades, 100 + 200 = 300 shares, and 10*100 + 11*200 =
        ' 3200.00 in value.
        Assert.Contains("HSYM1|2|300|3200.00", Run("0023"))
    End Sub
End Class
