Partial Public Class BizDAL

    Private Const TradingSessionSql As String = "select market,session,start_time,end_time from tbl_trading_session"

    ' Rows of strSql for the markets listed in strMarkets ("SET,TFEX"; "" for all).
    Private Function MarketListRows(ByVal strSql As String, ByVal strMarkets As String) As String
        Return GetRows("PRS", strSql & " where @p0='' or find_in_set(market,@p0) order by 1,3", strMarkets)
    End Function

    ' Non-empty answers joined as rows.
    Private Function JoinAnswers(ByVal ParamArray strAnswers() As String) As String
        Return String.Join("^", Array.FindAll(strAnswers, Function(s) s <> ""))
    End Function

    Public Function GetIndexBoardRefStatus() As String
        Return GetIndexBoardRefStatusByMarketType("")
    End Function

    Public Function GetIndexBoardRefStatusByMarketType(ByVal strMarket As String) As String
        Return MarketListRows("select market,status,description from tbl_market_status_ref", strMarket)
    End Function

    Public Function GetIndexBoardMarketStatus() As String
        Return GetIndexBoardMarketStatusByMarketType("")
    End Function

    Public Function GetIndexBoardMarketStatusByMarketType(ByVal strMarket As String) As String
        Return MarketListRows("select market,status,last_update from tbl_market_status", strMarket)
    End Function

    Public Function GetStatusMarketSetAndTfex() As String
        Return GetIndexBoardMarketStatusByMarketType("SET,TFEX")
    End Function

    Public Function GetTradingHours() As String
        Return MarketListRows(TradingSessionSql, "")
    End Function

    Public Function GetTradingHours_old() As String
        Return GetTradingHours()
    End Function

    Public Function GetAtoAtcTime() As String
        Return GetRows("PRS", TradingSessionSql & " where session in ('ATO','ATC') order by 1,3")
    End Function

    Public Function GetAtoAtcTime_old() As String
        Return GetAtoAtcTime()
    End Function

    ' Y on a weekday that is no SET holiday, else N.
    Public Function CheckTradingDay() As String
        Return GetRows("PRS", "select if(weekday(curdate())<5 and not exists(select 1 from tbl_holiday where symbol='SET' and holiday=curdate()),'Y','N')")
    End Function

    ' Holidays of a market or symbol ("" for all) in a year ("" for all).
    Public Function GetSymbolHoliday(ByVal strSymbol As String, ByVal strYear As String) As String
        Return GetRows("PRS", "select symbol,holiday,description from tbl_holiday where @p0 in ('',symbol) and @p1 in ('',year(holiday)) order by 2,1", strSymbol, strYear)
    End Function

    ' A symbol's daily prices summed by quarter: year, quarter, open, high, low, close, volume, value.
    Public Function GetStockQuarter(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String, ByVal strQuarter As String) As String
        Return GetRows("PRS", "select year(trade_date),quarter(trade_date),substring_index(group_concat(open order by trade_date),',',1),max(high),min(low)," &
            "substring_index(group_concat(close order by trade_date desc),',',1),sum(volume),sum(value) from tbl_daily_price where symbol=@p0 " &
            "and year(trade_date) between @p1 and @p2 and @p3 in ('',quarter(trade_date)) group by 1,2 order by 1,2", strSymbol, strFromYear, strToYear, strQuarter)
    End Function

    ' The quotes of the indices listed in strSymbols ("SET,SET50"), in that order.
    Public Function GetMarketInfo_SmartPhone(ByVal strSymbols As String) As String
        Return GetRows("PRS", "select " & IndexCols & " from tbl_index where find_in_set(symbol,@p0) order by find_in_set(symbol,@p0)", strSymbols)
    End Function

    Public Function GetMarketInfo_Symbols_SmartPhone() As String
        Return MainIndexRows("select i.symbol from tbl_index i")
    End Function

    ' The underlyings of the TFEX series.
    Public Function GetSourcesSymbol() As String
        Return GetRows("TFEX", "select distinct underlying from tbl_series order by 1")
    End Function

    ' The symbols of a market ("" for all SET markets; TFEX for the series).
    Public Function GetAllMarketCode(ByVal strMarket As String) As String
        If UCase(strMarket) = "TFEX" Then Return GetRows("TFEX", "select symbol from tbl_series order by 1")
        Return GetRows("PRS", "select symbol from tbl_stock where @p0 in ('',market) order by 1", strMarket)
    End Function

    Public Function GetSymBolSetTfex() As String
        Return JoinAnswers(GetAllMarketCode(""), GetAllMarketCode("TFEX"))
    End Function

    ' The supported symbol prefixes that start with strPrefix ("" for all).
    Public Function GetSupportSymbolPrefix(ByVal strPrefix As String) As String
        Return String.Join("^", lstSupportSymbolPrefix.FindAll(Function(s) s.StartsWith(strPrefix, StringComparison.OrdinalIgnoreCase)))
    End Function

    Public Function GetSymbolPrefixForSmartData() As String
        Return GetSupportSymbolPrefix("")
    End Function

    ' Reported trades of strType (PT put-through, BT block trade) per symbol: trades, volume, value; from strFrom to strTo, today when "".
    Public Function GetTradeReportSummary(ByVal strType As String, ByVal strFrom As String, ByVal strTo As String) As String
        Return GetRows("PRS", "select symbol,count(*),sum(volume),sum(price*volume) from tbl_trade_log where trade_type=@p0 and date(trade_time) " &
            "between if(@p1='',curdate(),@p1) and if(@p2='',curdate(),@p2) group by 1 order by 1", strType, strFrom, strTo)
    End Function

    Public Function GetPutThroughSummary() As String
        Return GetTradeReportSummary("PT", "", "")
    End Function

    Public Function GetBlockTradeSummary() As String
        Return GetTradeReportSummary("BT", "", "")
    End Function

End Class
