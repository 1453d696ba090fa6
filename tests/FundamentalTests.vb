''' <summary>
''' Checks the financial-statement commands on MSYM1, seeded with three annual rows (quarter 0) and
''' one first-quarter row for 2023. The expected answers are the short financial list, net profit
''' margin, dividend payout, and yearly P/E and P/BV built from those rows.
''' </summary>
Public Class FundamentalTests

    Private Sub Statements()
        Sql("psims", "delete from tbl_financial where symbol = 'MSYM1'; insert into tbl_financial (symbol, year, quarter, revenue, net_profit, eps, book_value) values ('MSYM1', 2021, 0, 1000, 100, 1, 10), ('MSYM1', 2022, 0, 1200, 150, 1.5, 11), ('MSYM1', 2023, 0, 1500, 300, 3, 12), ('MSYM1', 2023, 1, 400, 80, 0.8, 12)")
    End Sub

    <Fact>
    Public Sub ShortFinancialGivesTheLastYears()
        Statements()
        ' Asking for two annual rows gives the last two years, oldest first, and leaves out the
        ' quarter row.
        Dim rows = Run("1007", "MSYM1|2|False").Split("^"c)
        Assert.Equal(2, rows.Length)
        Assert.StartsWith("2022|0|1200.00|150.00|", rows(0))
        Assert.StartsWith("2023|0|1500.00|300.00|", rows(1))
        Assert.StartsWith("2023|1|400.00|", Run("1007", "MSYM1|1|True"))
        Assert.Equal(3, Run("1007", "MSYM1").Split("^"c).Length)
    End Sub

    <Fact>
    Public Sub PercentNetProfitMargin()
        Statements()
        Assert.Equal("2021|0|1000.00|100.00|10.00^2022|0|1200.00|150.00|12.50", Run("0091", "MSYM1|2021|2022"))
    End Sub

    <Fact>
    Public Sub DividendsWithPayout()
        Statements()
        Sql("psims", "delete from tbl_dividend where symbol = 'MSYM1'; insert into tbl_dividend values ('MSYM1', 2022, '2022-05-02', 0.5), ('MSYM1', 2023, '2023-05-02', 1.2)")
        ' Payout is dividend over EPS: 0.5 / 1.5 = 33.33 and 1.2 / 3 = 40.00.
        Assert.Equal("2022|2022-05-02|0.5000|33.33^2023|2023-05-02|1.2000|40.00", Run("078", "MSYM1|2020|2023"))
        Assert.Equal("", Run("078", "MSYM1|2024|2025"))
    End Sub

    <Fact>
    Public Sub PeAverageOverTheYearsAsked()
        Statements()
        ' 2021 has two closes, and the expected answer uses the year-end 20, not 5.
        Sql("prs", "delete from tbl_daily_price where symbol = 'MSYM1'; insert into tbl_daily_price (symbol, trade_date, close) values ('MSYM1', '2021-06-01', 5), ('MSYM1', '2021-12-30', 20), ('MSYM1', '2022-12-29', 30), ('MSYM1', '2023-12-28', 45)")
        ' P/E: 20 / 1, 30 / 1.5, 45 / 3; P/BV: 2, 2.73, 3.75
        Assert.Equal("2021|20|20|2^2022|30|20|2.73^2023|45|15|3.75^AVG|18.33|2.83", Run("0082", "MSYM1|2021|2023"))
        Assert.Equal("2022|30|20|2.73^AVG|20|2.73", Run("0082", "MSYM1|2022|2022|"))
        Sql("psims", "update tbl_financial set eps = 0, book_value = null where symbol = 'MSYM1' and year = 2022")
        ' With EPS 0 and no book value, 2022 has blank P/E and P/BV and drops out of the averages:
        ' (20 + 15) / 2 = 17.5 and (2 + 3.75) / 2 = 2.88.
        Assert.Equal("2021|20|20|2^2022|30||^2023|45|15|3.75^AVG|17.5|2.88", Run("0082", "MSYM1|2021|2023"))
    End Sub

End Class
