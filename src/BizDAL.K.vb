Partial Public Class BizDAL

    Private Const TradeWhere As String = " from tbl_trade_log where symbol=@p0 and date(trade_time) between @p1 and @p2"

    ' A comparison the caller names, one of a fixed few.
    Private Function SqlOp(ByVal s As String) As String
        Return {">=", "<=", ">", "<", "="}(Array.IndexOf({">=", "<=", ">", "<", "="}, s.Trim))
    End Function

    ' The graph: last update ~ quote (symbol|open|high|low|last|volume|last update) ~ bars (first date|open|high|low|close|volume)
    ' by day, week or month, each block when its flag in f asks. blnFake puts made-up prices on the bars and quote.
    Private Function Graph(ByVal strSymbol As String, ByVal strStart As String, ByVal strEnd As String, ByVal strPeriod As String, ByVal f() As Boolean, ByVal blnFake As Boolean) As String
        Dim k = "trade_date", c = "select symbol,open,high,low,last,volume,last_update from tbl_"
        If UCase(Left(strPeriod, 1)) = "W" Then k = "yearweek(trade_date,3)"
        If UCase(Left(strPeriod, 1)) = "M" Then k = "extract(year_month from trade_date)"
        Dim lst = GetList("PRS", "select min(trade_date),substring_index(group_concat(open order by trade_date),',',1),max(high),min(low),substring_index(group_concat(close order by trade_date desc),',',1),sum(volume) from tbl_daily_price where symbol=@p0 and trade_date between @p1 and @p2 group by " & k & " order by 1", strSymbol, strStart, strEnd)
        Dim q = If(blnFake, New List(Of String()), GetList("PRS", c & "stock where symbol=@p0 union all " & c & "index where symbol=@p0", strSymbol)), rnd As New Random, p As Double = 10 + rnd.Next(90)
        For Each b In If(blnFake, lst, New List(Of String()))
            Dim o = p
            p = Math.Round(p * (0.95 + rnd.NextDouble / 10), 2)
            b(1) = o : b(2) = Math.Max(o, p) : b(3) = Math.Min(o, p) : b(4) = p : b(5) = rnd.Next(1, 9999) * 100
            q.Clear() : q.Add({strSymbol, b(1), b(2), b(3), b(4), b(5), Now.ToString("yyyy-MM-dd HH:mm:ss")})
        Next
        Dim s = If(q.Count = 0, {"", ""}, {q(0)(6), JoinRows(q)})
        Return If(f(0), s(0), "") & "~" & If(f(1), s(1), "") & "~" & If(f(2), JoinRows(lst), "")
    End Function

    Public Function GetGraphNormalData_ImproveCache(ByVal strSymbol As String, ByVal strStart As String, ByVal strEnd As String, ByVal strPeriod As String, ByVal strSector As String, ByVal strnumseq As String, ByVal strnumrecord As String, ByVal intGroup As Integer, ByVal blnIscharURL As Boolean, ByVal IsHTMLLastUpdated As Boolean, ByVal blnIsHTMLquoteData As Boolean, ByVal blnIsHTMLGraphData As Boolean, ByVal ParamArray rest() As Object) As String
        Return Graph(strSymbol, strStart, strEnd, strPeriod, {IsHTMLLastUpdated, blnIsHTMLquoteData, blnIsHTMLGraphData}, False)
    End Function

    Public Function GetGraphNormalData_ImproveCacheDummy(ByVal strSymbol As String, ByVal strStart As String, ByVal strEnd As String, ByVal strPeriod As String, ByVal strSector As String, ByVal strnumseq As String, ByVal strnumrecord As String, ByVal intGroup As Integer, ByVal blnIscharURL As Boolean, ByVal IsHTMLLastUpdated As Boolean, ByVal blnIsHTMLquoteData As Boolean, ByVal blnIsHTMLGraphData As Boolean, ByVal ParamArray rest() As Object) As String
        Return Graph(strSymbol, strStart, strEnd, strPeriod, {IsHTMLLastUpdated, blnIsHTMLquoteData, blnIsHTMLGraphData}, True)
    End Function

    ' Made-up daily graph of the last year.
    Public Function GetGraphNormalDummyData(ByVal strSymbol As String, ByVal strPeriod As String) As String
        Return Graph(strSymbol, Today.AddYears(-1).ToString("yyyy-MM-dd"), Today.ToString("yyyy-MM-dd"), strPeriod, {True, True, True}, True)
    End Function

    Public Function GetGraphCommandList() As String
        Return GetRows("PRS", "select command,description from tbl_graph_command order by command")
    End Function

    ' The dates the whole graph ("max") spans.
    Public Function GetGraphMaxDescription() As String
        Return GetRows("PRS", "select min(trade_date),max(trade_date) from tbl_daily_price")
    End Function

    ' Trades of the days between the dates asked, newest first: id, time, price, volume, side.
    Public Function GetTradeLog(ByVal strSymbol As String, ByVal strFrom As String, ByVal strTo As String) As String
        Return GetRows("PRS", "select id,trade_time,price,volume,side" & TradeWhere & " order by trade_time desc", strSymbol, strFrom, strTo)
    End Function

    Public Function GetTradelogCache(ByVal strSymbol As String, ByVal strFrom As String, ByVal strTo As String) As String
        Return GetTradeLog(strSymbol, strFrom, strTo)
    End Function

    ' Number and volume of trades; side B or S, or "" for both.
    Public Function GetTradeLogCount(ByVal strSymbol As String, ByVal strFrom As String, ByVal strTo As String, ByVal strSide As String) As String
        Return GetRows("PRS", "select count(*),sum(volume)" & TradeWhere & " and @p3 in ('',side)", strSymbol, strFrom, strTo, strSide)
    End Function

    ' Volume, buy volume and sell volume of the trades by strKey, highest first.
    Private Function SideSum(ByVal strKey As String, ByVal strSymbol As String, ByVal strFrom As String, ByVal strTo As String) As String
        Return GetRows("PRS", "select " & strKey & " k,sum(volume),sum(if(side='B',volume,0)),sum(if(side='S',volume,0))" & TradeWhere & " group by k order by k desc", strSymbol, strFrom, strTo)
    End Function

    ' At each price, over the date asked and the days back asked.
    Public Function GetVolumeAtPrice(ByVal Key As String, ByVal strSymbol As String, ByVal strDate As String, ByVal strDaysBack As String, ByVal ParamArray rest() As Object) As String
        Return SideSum("price", strSymbol, CDate(strDate).AddDays(-Val(strDaysBack)).ToString("yyyy-MM-dd"), strDate)
    End Function

    ' By day between the dates asked.
    Public Function GetBuySellTrend(ByVal strSymbol As String, ByVal strFrom As String, ByVal strTo As String, ByVal ParamArray rest() As Object) As String
        Return SideSum("date(trade_time)", strSymbol, strFrom, strTo)
    End Function

    ' Percent change of the last close from the last close n months before it.
    Private Function PctReturn(ByVal strSymbol As String, ByVal strMonths As String) As String
        Return GetRows("PRS", "select round((b.close/a.close-1)*100,2) from tbl_daily_price a,tbl_daily_price b where a.symbol=@p0 and b.symbol=@p0 and b.trade_date=(select max(trade_date) from tbl_daily_price where symbol=@p0) and a.trade_date=(select max(trade_date) from tbl_daily_price where symbol=@p0 and trade_date<=b.trade_date-interval @p1 month)", strSymbol, strMonths)
    End Function

    ' For each period asked (months): period|return.
    Public Function GetGraphReturnAnalysis_3_3_6(ByVal strSymbol As String, ByVal ParamArray strMonths() As String) As String
        Return String.Join("^", Array.ConvertAll(Array.FindAll(strMonths, Function(m) m <> ""), Function(m) m & "|" & PctReturn(strSymbol, m)))
    End Function

    ' Return of the symbol|return of SET over the months asked.
    Public Function GetComparatiiveRelativeStrength(ByVal strSymbol As String, ByVal strMonths As String) As String
        Return PctReturn(strSymbol, strMonths) & "|" & PctReturn("SET", strMonths)
    End Function

    ' Symbols whose volume on the date compares (IsType) to ratio times the five-day average volume, up to that day or the five before it.
    Public Function GetCompareAvgVol5(ByVal strDate As String, ByVal strRatio As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal blnIsBehindDate As Boolean, ByVal IsType As String) As String
        Return GetRows("PRS", "select symbol,volume,round(a,2),round(volume/a,2) from (select symbol,trade_date,volume,avg(volume) over (partition by symbol order by trade_date rows between " & If(blnIsBehindDate, "5 preceding and 1 preceding", "4 preceding and current row") & ") a from tbl_daily_price where trade_date<=@p0) t where trade_date=@p0 and volume" & SqlOp(IsType) & "@p1*a order by 1", strDate, Val(strRatio))
    End Function

    ' Of the last n days: up days, down days, unchanged days, percent up.
    Public Function GetProbabilityAnalysis(ByVal strSymbol As String, ByVal strDays As String) As String
        Return GetRows("PRS", "select sum(c>p),sum(c<p),sum(c=p),round(avg(c>p)*100,2) from (select close c,lag(close) over (order by trade_date) p from tbl_daily_price where symbol=@p0 order by trade_date desc limit @p1) t", strSymbol, CInt(strDays))
    End Function

    ' symbol|beta against SET between the dates, for the symbols strWhere picks.
    Private Function Beta(ByVal strWhere As String, ByVal strArg As String, ByVal strFrom As String, ByVal strTo As String) As String
        Dim r = "select symbol,trade_date d,1e0*close/lag(close) over (partition by symbol order by trade_date)-1 r from tbl_daily_price where trade_date between @p1 and @p2 and "
        Return GetRows("PRS", "select s.symbol,round((avg(s.r*i.r)-avg(s.r)*avg(i.r))/(avg(i.r*i.r)-avg(i.r)*avg(i.r)),4) from (" & r & strWhere & ") s join (" & r & "symbol='SET') i using(d) where s.r*i.r is not null group by 1 order by 1", strArg, strFrom, strTo)
    End Function

    Public Function GetBetaView(ByVal strSymbol As String, ByVal strFrom As String, ByVal strTo As String) As String
        Return Beta("symbol=@p0", strSymbol, strFrom, strTo)
    End Function

    Public Function GetBetaViewBySector(ByVal strSector As String, ByVal strFrom As String, ByVal strTo As String) As String
        Return Beta("symbol in (select symbol from tbl_stock where sector=@p0)", strSector, strFrom, strTo)
    End Function

End Class
