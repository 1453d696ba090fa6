''' <summary>
''' Checks the technical indicator, scan and scan-parameter commands on the two seeded price series.
''' </summary>
Public Class ScanTests

    ' LSYM1 rises, LSYM2 falls; both in market LMKT.
    Private Sub Prices()
        Sql("prs", "delete from tbl_daily_price where symbol in ('LSYM1','LSYM2'); insert into tbl_daily_price (symbol,trade_date,high,low,close,volume) values " &
            "('LSYM1','2024-01-01',11,9,10,100),('LSYM1','2024-01-02',14,10,11,100),('LSYM1','2024-01-03',13,11,12,100),('LSYM1','2024-01-04',15,12,13,100)," &
            "('LSYM2','2024-01-01',14,12,13,100),('LSYM2','2024-01-02',13,11,12,100),('LSYM2','2024-01-03',12,10,11,100),('LSYM2','2024-01-04',11,9,10,100);" &
            "replace into tbl_stock (symbol,market) values ('LSYM1','LMKT'),('LSYM2','LMKT')")
    End Sub

    <Fact>
    Public Sub SmaAndHhv()
        Prices()
        ' SMA of 3 closes: (10+11+12)/3 = 11 and (11+12+13)/3 = 12; the earlier days lack a full
        ' window.
        Assert.Equal("2024-01-03|11.00^2024-01-04|12.00", Run("0098", "SMA|LSYM1|3"))
        ' HHV of 2 highs: max(11,14) = 14, max(14,13) = 14 and max(13,15) = 15.
        Assert.Equal("2024-01-02|14.00^2024-01-03|14.00^2024-01-04|15.00", Run("0098", "HHV|LSYM1|2"))
    End Sub

    <Fact>
    Public Sub ScanPicksCloseAboveAverageAndListsParameters()
        Prices()
        ' A close of 13 over its 3-day average of 12 picks only LSYM1.
        Assert.Equal("LSYM1|13.00|13.00|12.00", Run("1009", "LMKT|SMA|1|>|SMA|3||"))
        ' An operator carrying extra SQL text gives no LSYM rows.
        Assert.DoesNotContain("LSYM", Run("093", "LMKT|SMA|1|>0 or 1=1 or 0>|SMA|3"))
        Sql("prs", "delete from tbl_total_scan_parameter where scan_id=9901; insert into tbl_total_scan_parameter values (9901,'N1','Days',5),(9901,'OP','Comparison','>')")
        Assert.Equal("N1|Days|5^OP|Comparison|>", Run("0129", "9901"))
        ' A second field narrows the list to one parameter.
        Assert.Equal("OP|Comparison|>", Run("0129", "9901|OP"))
    End Sub
End Class
