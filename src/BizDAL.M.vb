Partial Public Class BizDAL

    Private Const STATEMENT As String = "revenue, net_profit, total_assets, total_liabilities, equity, eps, book_value"
    Private Const YEARS As String = "year between @p1 and @p2"

    ' year|quarter|strCols of symbol @p0's statements where strCond, oldest first.
    Private Function Fin(ByVal strCols As String, ByVal strCond As String, ByVal ParamArray args() As Object) As String
        Return GetRows("PSIMS", "select year, quarter, " & strCols & " from tbl_financial where symbol = @p0 and " & strCond & " order by year, quarter", args)
    End Function

    Private Function LastPrice(ByVal strSymbol As String) As Double
        Return Val(GetRows("PRS", "select last from tbl_stock where symbol = @p0", strSymbol))
    End Function

    ' The last intYears years' statements: whole years or quarters.
    Public Function GetShortFinancial(ByVal strSymbol As String, ByVal intYears As Integer, ByVal blnQuarter As Boolean) As String
        Return Fin(STATEMENT, "(quarter > 0) = @p1 and year > (select max(year) from tbl_financial where symbol = @p0) - @p2", strSymbol, blnQuarter, intYears)
    End Function

    ' Statements from year|quarter to year|quarter (quarter 0: whole years).
    Public Function GetShortFinDetail(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strFromQuarter As String, ByVal strToYear As String, ByVal strToQuarter As String, ByVal Key As String) As String
        KeepLogUserInterestSymbol(Key, FeatureType.ShortFinancialAnalysis, strSymbol)
        Return Fin(STATEMENT, "year * 10 + quarter between @p1 * 10 + @p2 and @p3 * 10 + @p4 and (quarter > 0) = (@p2 > 0)", strSymbol, strFromYear, strFromQuarter, strToYear, strToQuarter)
    End Function

    Public Function GetShortFinancialQuarter(ByVal strSymbol As String, ByVal strYear As String, ByVal strQuarter As String) As String
        Return Fin(STATEMENT, "year = @p1 and quarter = @p2", strSymbol, strYear, strQuarter)
    End Function

    Public Function GetShortFinancialQuarterOfYear(ByVal strSymbol As String, ByVal strYear As String) As String
        Return Fin(STATEMENT, "year = @p1 and quarter > 0", strSymbol, strYear)
    End Function

    ' A year's statement ("" = latest) with current price, P/E, P/BV, % net margin.
    Public Function GetFundamental(ByVal strSymbol As String, ByVal strYear As String) As String
        Return Fin(STATEMENT & ", @p2, round(@p2 / eps, 2), round(@p2 / book_value, 2), round(net_profit * 100 / revenue, 2)", "quarter = 0 and year = ifnull(nullif(@p1, ''), (select max(year) from tbl_financial where symbol = @p0 and quarter = 0))", strSymbol, strYear, LastPrice(strSymbol))
    End Function

    Public Function GetFundamentalInformation(ByVal strSymbol As String) As String
        Return GetFundamental(strSymbol, "")
    End Function

    Public Function GetNetProfit(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return Fin("net_profit", YEARS, strSymbol, strFromYear, strToYear)
    End Function

    Public Function GetNetProfit_FiscalYearEnd_4_2_5_Up(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return GetNetProfit_Support_FiscalYearEnd(strSymbol, strFromYear, strToYear)
    End Function

    ' Net profit with the company's fiscal year end.
    Public Function GetNetProfit_Support_FiscalYearEnd(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return Fin("net_profit, (select fiscal_year_end from tbl_company where symbol = @p0)", YEARS, strSymbol, strFromYear, strToYear)
    End Function

    Public Function GetRevenue(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return Fin("revenue", YEARS, strSymbol, strFromYear, strToYear)
    End Function

    Public Function GetPercentNetProfitMargin(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return Fin("revenue, net_profit, round(net_profit * 100 / revenue, 2)", YEARS, strSymbol, strFromYear, strToYear)
    End Function

    ' ROE %, ROA %, debt to equity and % net profit margin of a statement.
    Public Function GetFundamentalStatusValue(ByVal strSymbol As String, ByVal strYear As String, ByVal strQuarter As String) As String
        Return Fin("round(net_profit * 100 / equity, 2), round(net_profit * 100 / total_assets, 2), round(total_liabilities / equity, 2), round(net_profit * 100 / revenue, 2)", "year = @p1 and quarter = @p2", strSymbol, strYear, strQuarter)
    End Function

    Public Function GetFundamentalStatusDetail(ByVal strCode As String) As String
        Return GetRows("PSIMS", "select code, detail from tbl_fundamental_status where code = @p0", strCode)
    End Function

    ' Each dividend of the years asked: year|XD date|per share|% payout of the year's EPS.
    Public Function GetDividendAnalysisNew(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return GetRows("PSIMS", "select d.year, xd_date, dps, round(dps * 100 / eps, 2) from tbl_dividend d left join tbl_financial f on f.symbol = d.symbol and f.year = d.year and quarter = 0 where d.symbol = @p0 and d.year between @p1 and @p2 order by xd_date", strSymbol, strFromYear, strToYear)
    End Function

    Public Function GetOpenForm56(ByVal strSymbol As String) As String
        Return GetRows("PSIMS", "select year, url from tbl_form56 where symbol = @p0 order by year desc", strSymbol)
    End Function

    Public Function Get246Data(ByVal strSymbol As String, ByVal strFromDate As String, ByVal strToDate As String) As String
        Return GetRows("PSIMS", "select report_date, holder, action, percent from tbl_form246 where symbol = @p0 and report_date between @p1 and @p2 order by report_date", strSymbol, strFromDate, strToDate)
    End Function

    Public Function GetDetailForecast(ByVal strSymbol As String, ByVal strYear As String) As String
        Return GetRows("PSIMS", "select broker, eps, target_price from tbl_forecast where symbol = @p0 and year = @p1 order by broker", strSymbol, strYear)
    End Function

    ' F-Score and G-Score from a year on: of whole years, or of quarters.
    Public Function GetFGScore(ByVal strSymbol As String, ByVal strFromYear As String, ByVal blnQuarter As Boolean) As String
        Return GetRows("PSIMS", "select year, quarter, f_score, g_score from tbl_fg_score where symbol = @p0 and year >= @p1 and (quarter > 0) = @p2 order by year, quarter", strSymbol, strFromYear, blnQuarter)
    End Function

    ' {year, year-end close, P/E, P/BV} of each whole year in the range with a statement and a price.
    Private Function PePbvYears(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As List(Of Double())
        Dim dicClose As New Dictionary(Of String, Double)
        For Each r In GetList("PRS", "select year(trade_date), close from tbl_daily_price where symbol = @p0 and trade_date in (select max(trade_date) from tbl_daily_price where symbol = @p0 group by year(trade_date))", strSymbol)
            dicClose(r(0)) = r(1)
        Next
        Dim lst As New List(Of Double())
        For Each r In GetList("PSIMS", "select year, eps, book_value from tbl_financial where symbol = @p0 and quarter = 0 and " & YEARS, strSymbol, strFromYear, strToYear)
            Dim c As Double
            If dicClose.TryGetValue(r(0), c) Then lst.Add({r(0), c, c / r(1), c / r(2)})
        Next
        Return lst
    End Function

    ' Column i's min, average - SD, average, average + SD, max, and last value * dblRate.
    Private Function Zone(ByVal lst As List(Of Double()), ByVal i As Integer, ByVal dblRate As Double) As Double()
        Dim v = lst.ConvertAll(Function(r) r(i))
        Dim dblAvg = System.Linq.Enumerable.Average(v)
        Dim dblSd = Math.Sqrt(System.Linq.Enumerable.Average(v.ConvertAll(Function(x) (x - dblAvg) ^ 2)))
        Return {System.Linq.Enumerable.Min(v), dblAvg - dblSd, dblAvg, dblAvg + dblSd, System.Linq.Enumerable.Max(v), v(v.Count - 1) * dblRate}
    End Function

    Private Function JoinD(ByVal d() As Double) As String
        Return String.Join("|", Array.ConvertAll(d, Function(x) Math.Round(x, 2)))
    End Function

    ' year|close|P/E|P/BV of each year, then AVG|average P/E|average P/BV.
    Public Function GetPePbvAvgAnalysis(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String, ByVal strUnused As String) As String
        Dim lst = PePbvYears(strSymbol, strFromYear, strToYear)
        If lst.Count = 0 Then Return ""
        Return String.Join("^", lst.ConvertAll(AddressOf JoinD)) & "^AVG|" & JoinD({Zone(lst, 2, 0)(2), Zone(lst, 3, 0)(2)})
    End Function

    ' PE|zone^PBV|zone over the years, the last at the current price.
    Public Function GetPE_PBVZoneNew(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String, ByVal strUnused3 As String, ByVal strUnused4 As String, ByVal strUnused5 As String) As String
        Dim lst = PePbvYears(strSymbol, strFromYear, strToYear)
        If lst.Count = 0 Then Return ""
        Dim dblRate As Double = LastPrice(strSymbol) / lst(lst.Count - 1)(1)
        Return "PE|" & JoinD(Zone(lst, 2, dblRate)) & "^PBV|" & JoinD(Zone(lst, 3, dblRate))
    End Function

End Class
