Partial Public Class BizDAL

    ' Stocks of a market and security type ("" for any), ranked by value, volume, gainer or loser; rows as GetPriceSET.
    Public Function GetMostActiveSET(ByVal strMarket As String, ByVal strMeasure As String, ByVal intTop As Integer, ByVal Key As String, ByVal strSecType As String, ByVal blnParam5 As Boolean) As String
        Dim strOrder As String
        Select Case strMeasure.ToLower
            Case "volume" : strOrder = "11 desc"
            Case "gainer" : strOrder = "10 desc"
            Case "loser" : strOrder = "10"
            Case Else : strOrder = "12 desc"
        End Select
        Return JoinRows(QuoteList("(s.market=@p0 or @p0='') and (s.sec_type=@p1 or @p1='') order by " & strOrder & ", 1 limit @p2", False, strMarket, strSecType, intTop))
    End Function

    Public Function GetTop30ActiveFinSmartCloud(ByVal strMarket As String, ByVal strMeasure As String, ByVal strSecType As String, ByVal blnParam3 As Boolean) As String
        Return GetMostActiveSET(strMarket, strMeasure, 30, "", strSecType, blnParam3)
    End Function

    Public Function GetTOP30MostActiveSET(ByVal strMarket As String, ByVal strMeasure As String, ByVal strSecType As String) As String
        Return GetTop30ActiveFinSmartCloud(strMarket, strMeasure, strSecType, False)
    End Function

    Public Function GetMostActiveSETTimestamp() As String
        Return GetRows("PRS", "select max(last_update) from tbl_stock")
    End Function

    ' Preferred shares (security type P) by value.
    Public Function GetMostActivePO(ByVal intTop As Integer, ByVal blnParam1 As Boolean) As String
        Return GetMostActiveSET("", "value", intTop, "", "P", blnParam1)
    End Function

    ' Derivative warrants (security type V) by value.
    Public Function GetMostActiveDW(ByVal intTop As Integer, ByVal blnParam1 As Boolean) As String
        Return GetMostActiveSET("", "value", intTop, "", "V", blnParam1)
    End Function

    Public Function GetTopRanking(ByVal strMeasure As String, ByVal intTop As Integer) As String
        Return GetMostActiveSET("", strMeasure, intTop, "", "", False)
    End Function

    Public Function GetTop30Warrant(ByVal strMarket As String, ByVal strMeasure As String, ByVal intTop As Integer) As String
        Return GetMostActiveSET(strMarket, strMeasure, intTop, "", "W", False)
    End Function

    ' Stocks with a positive EPS ranked by P/E, lowest first unless blnIsHighest; rows as GetPriceAndFundamentalNew.
    Public Function GetTop30PE(ByVal strMarket As String, ByVal strSector As String, ByVal blnIsHighest As Boolean, ByVal intTop As Integer) As String
        Return JoinRows(QuoteList("f.eps>0 and (s.market=@p0 or @p0='') and (s.sector=@p1 or @p1='') order by 15" & If(blnIsHighest, " desc", "") & ", 1 limit @p2", True, strMarket, strSector, intTop))
    End Function

    ' Coming XDs ranked by dividend yield.
    Public Function GetXDRanking(ByVal intTop As Integer) As String
        Return GetRows("PRS", "select d.symbol, d.xd_date, d.dps, s.last, round(d.dps*100/s.last,2) from psims.tbl_dividend d join tbl_stock s on s.symbol=d.symbol where d.xd_date>=curdate() order by 5 desc, 1 limit @p0", intTop)
    End Function

    ' F-score (or G-score when strScore is G) ranking of a quarter.
    Public Function GetFundamentalGradeRanking(ByVal strScore As String, ByVal intYear As Integer, ByVal intQuarter As Integer) As String
        Return GetRows("PSIMS", "select symbol, f_score, g_score from tbl_fg_score where year=@p0 and quarter=@p1 order by " & If(strScore.ToUpper = "G", "3", "2") & " desc, 1", intYear, intQuarter)
    End Function

    ' A year's statements ranked by revenue, net_profit, eps, book_value, roe, roa or de (debt to equity).
    Public Function GetFundamentalRanking(ByVal Cmd As String, ByVal strMeasure As String, ByVal intYear As Integer, ByVal intTop As Integer) As String
        Dim i As Integer = Array.IndexOf({"revenue", "net_profit", "eps", "book_value", "roe", "roa", "de"}, strMeasure.ToLower)
        If i < 0 Then Return ""
        Dim strExpr As String = {"revenue", "net_profit", "eps", "book_value", "round(net_profit*100/equity,2)", "round(net_profit*100/total_assets,2)", "round(total_liabilities/equity,2)"}(i)
        Return GetRows("PSIMS", "select symbol, " & strExpr & " m from tbl_financial where year=@p0 and quarter=0 having m is not null order by m desc, 1 limit @p1", intYear, intTop)
    End Function

    Public Function GetScanTopFucdamental(ByVal strMeasure As String, ByVal intYear As Integer, ByVal intTop As Integer) As String
        Return GetFundamentalRanking("0026", strMeasure, intYear, intTop)
    End Function

    Private Const strPrev5NVDR As String = "select distinct trade_date from tbl_nvdr_trade order by trade_date desc limit 5"

    ' NVDR trades summed by symbol: buy value, sell value, net, total; args(0) is the number of rows.
    Private Function NVDRRanking(ByVal strWhere As String, ByVal strOrder As String, ByVal ParamArray args() As Object) As String
        Return GetRows("PRS", "select symbol, sum(buy_value), sum(sell_value), sum(buy_value-sell_value), sum(buy_value+sell_value) from tbl_nvdr_trade where " & strWhere & " group by symbol order by " & strOrder & ", 1 limit @p0", args)
    End Function

    ' A day's NVDR trades ranked by total value.
    Public Function GetNDVRTradeValueRanking(ByVal strDate As String, ByVal intTop As Integer) As String
        Return NVDRRanking("trade_date=@p1", "5 desc", intTop, strDate)
    End Function

    Public Function GetDateTimeStampPrev5NDVRTradeValueRanking() As String
        Return GetRows("PRS", strPrev5NVDR)
    End Function

    ' Net NVDR buying (or selling, for "sell") summed over the previous five trading days or from strFrom to strTo.
    Public Function GetAccumulateNVDRRanking(ByVal strSide As String, ByVal intTop As Integer, ByVal strPeriod As String, ByVal strFrom As String, ByVal strTo As String, ByVal strParam5 As String) As String
        Return NVDRRanking(If(strPeriod = "previous", "trade_date>=(select min(trade_date) from (" & strPrev5NVDR & ") x)", "trade_date between @p1 and @p2"), If(strSide.ToLower = "sell", "4", "4 desc"), intTop, strFrom, strTo)
    End Function

    ' NVDR average buying and selling cost and net volume of a symbol from strFrom to strTo.
    Public Function GetNVDRCostAvgAnalysis(ByVal strSymbol As String, ByVal strFrom As String, ByVal strTo As String, ByVal strParam3 As String, ByVal strParam4 As String) As String
        Return GetRows("PRS", "select symbol, round(sum(buy_value)/sum(buy_volume),2), round(sum(sell_value)/sum(sell_volume),2), sum(buy_volume-sell_volume) from tbl_nvdr_trade where symbol=@p0 and trade_date between @p1 and @p2 group by symbol", strSymbol, strFrom, strTo)
    End Function

End Class
