Partial Public Class BizDAL

    Private ReadOnly arrQuoteField() As String = {"symbol", "market", "sector", "prior", "open", "high", "low", "last", "change", "percent", "volume", "value", "last_update"}

    ' Quotes (fields as arrQuoteField) of the stocks strWhere picks and orders from tbl_stock s; with blnIsFin also last year's EPS, P/E, book value, P/BV.
    Private Function QuoteList(ByVal strWhere As String, ByVal blnIsFin As Boolean, ByVal ParamArray args() As Object) As List(Of String())
        Return GetList("PRS", "select s.symbol, s.market, s.sector, s.prior, s.open, s.high, s.low, s.last, s.last-s.prior, round((s.last-s.prior)*100/s.prior,2), s.volume, s.value, s.last_update" &
            If(blnIsFin, ", f.eps, round(s.last/f.eps,2), f.book_value, round(s.last/f.book_value,2) from tbl_stock s left join psims.tbl_financial f on f.symbol=s.symbol and f.quarter=0 and f.year=(select max(year) from psims.tbl_financial where symbol=s.symbol and quarter=0)", " from tbl_stock s") &
            " where " & strWhere, args)
    End Function

    ' The plain form when db is Nothing.
    Private Function Via(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As List(Of String())
        Return If(db Is Nothing, GetList(strDB, strSql, args), GetList(db, strDB, strSql, args))
    End Function

    Public Function GetPriceSET(ByVal strSymbol As String) As String
        Return JoinRows(QuoteList("s.symbol=@p0", False, strSymbol))
    End Function

    Public Function GetLastPriceForIRPlus(ByVal strSymbol As String) As String
        Return GetPriceSET(strSymbol)
    End Function

    Public Function GetPriceAndFundamentalNew(ByVal strSymbol As String) As String
        Return JoinRows(QuoteList("s.symbol=@p0", True, strSymbol))
    End Function

    ' Portfolio: the symbols joined by ",".
    Public Function GetSymbolPrice(ByVal strSymbols As String) As String
        Return JoinRows(QuoteList("find_in_set(s.symbol,@p0) order by 1", False, strSymbols))
    End Function

    ' The stocks of an index (SET50, SET100, ...).
    Public Function GetPriceSET50SET100(ByVal strIndex As String) As String
        Return JoinRows(QuoteList("s.symbol in (select symbol from tbl_index_member where index_symbol=@p0) order by 1", False, strIndex))
    End Function

    ' The symbols joined by "," and those of a sector, with fundamentals when blnIsFin.
    Public Function GetPriceSETAdvance(ByVal strSymbols As String, ByVal strSector As String, ByVal blnIsFin As Boolean) As String
        Return JoinRows(QuoteList("(find_in_set(s.symbol,@p0) or s.sector=@p1) order by 1", blnIsFin, strSymbols, strSector))
    End Function

    ' One field of a symbol's quote, named as in arrQuoteField.
    Public Function GetRTD(ByVal strSymbol As String, ByVal strField As String) As String
        Dim i As Integer = Array.IndexOf(arrQuoteField, strField.ToLower)
        Dim lst = QuoteList("s.symbol=@p0", False, strSymbol)
        Return If(i < 0 OrElse lst.Count = 0, "", lst(0)(i))
    End Function

    Public Function GetLastPriceSET() As String
        Return GetRows("PRS", "select symbol, last from tbl_stock order by symbol")
    End Function

    ' 52-week high and low.
    Public Function GetPriceHighLow(ByVal strSymbol As String) As String
        Return GetRows("PRS", "select symbol, max(high), min(low) from tbl_daily_price where symbol=@p0 and trade_date>curdate()-interval 1 year group by symbol", strSymbol)
    End Function

    Public Function GetSymbolForeFinOnMobile(ByVal strMarket As String) As String
        Return GetRows("PRS", "select symbol, sector, sec_type from tbl_stock where market=@p0 order by symbol", strMarket)
    End Function

    Public Function GetTradingInformation(ByVal strSymbol As String) As String
        Return GetRows("PRS", "select symbol, prior, open, high, low, last, volume, value, round(value/volume,2), listed_share, last*listed_share from tbl_stock where symbol=@p0", strSymbol)
    End Function

    ' Traded volume and value of the last intDays days.
    Public Function GetValueData(ByVal strSymbol As String, ByVal intDays As Integer) As String
        Return GetRows("PRS", "select trade_date, close, volume, value from tbl_daily_price where symbol=@p0 order by trade_date desc limit @p1", strSymbol, intDays)
    End Function

    ' Company names, then best bids and offers by level: bid volume, bid, offer, offer volume; ten levels when asked, else three.
    Public Function GetBidOfferSETNew(ByVal strSymbol As String, ByVal clsPrs As TorneRel.Libraries.Database.MySQL, ByVal clsPsims As TorneRel.Libraries.Database.MySQL, ByVal blnIsTenLevel As Boolean) As String
        Dim lst = Via(clsPsims, "PSIMS", "select symbol, name_en, name_th from tbl_company where symbol=@p0", strSymbol)
        lst.AddRange(Via(clsPrs, "PRS", "select level, max(if(side='B',volume,null)), max(if(side='B',price,null)), max(if(side='S',price,null)), max(if(side='S',volume,null)) from tbl_bid_offer where symbol=@p0 and level<=@p1 group by level order by level", strSymbol, If(blnIsTenLevel AndAlso bSupportBidOfferSet10Spread, 10, 3)))
        Return JoinRows(lst)
    End Function

    Public Function GetBidOfferSymbol(ByVal strSymbol As String) As String
        Return GetBidOfferSETNew(strSymbol, Nothing, Nothing, False)
    End Function

    ' Total volume bid and offered.
    Public Function GetBidOfferVolSETNew(ByVal strSymbol As String) As String
        Return GetRows("PRS", "select symbol, sum(if(side='B',volume,0)), sum(if(side='S',volume,0)) from tbl_bid_offer where symbol=@p0 group by symbol", strSymbol)
    End Function

    ' An index's quote with the number of its market's stocks up, down and unchanged.
    Private Function MarketSummary(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strMarket As String) As String
        Return JoinRows(Via(db, "PRS", "select i.symbol, i.last, i.last-i.prior, round((i.last-i.prior)*100/i.prior,2), i.high, i.low, i.volume, i.value, sum(s.last>s.prior), sum(s.last<s.prior), sum(s.last=s.prior) from tbl_index i left join tbl_stock s on s.market=i.symbol where i.symbol=@p0 group by i.symbol", strMarket))
    End Function

    Public Function GetSETData(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Return MarketSummary(m_clsTmp_mysql, "SET")
    End Function

    Public Function GetMAIData(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Return MarketSummary(m_clsTmp_mysql, "MAI")
    End Function

    Public Function GetCompanyName(ByVal strSymbol As String, ByVal blnIsEng As Boolean) As String
        Return GetRows("PSIMS", "select if(@p1, name_en, name_th) from tbl_company where symbol=@p0", strSymbol, blnIsEng)
    End Function

    Public Function GetDirectors(ByVal strSymbol As String, ByVal blnIsEng As Boolean) As String
        Return GetRows("PSIMS", "select if(@p1, name_en, name_th), if(@p1, position_en, position_th) from tbl_director where symbol=@p0 order by seq", strSymbol, blnIsEng)
    End Function

    Public Function GetSymbolType(ByVal strSymbol As String, ByVal clsPrs As TorneRel.Libraries.Database.MySQL, ByVal clsPsims As TorneRel.Libraries.Database.MySQL) As String
        Return JoinRows(Via(clsPrs, "PRS", "select sec_type from tbl_stock where symbol=@p0", strSymbol))
    End Function

    ' Symbols starting with strPrefix.
    Public Function GetDictSymbol(ByVal strPrefix As String, ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Return JoinRows(Via(m_clsTmp_mysql, "PRS", "select symbol, market, sec_type from tbl_stock where symbol like concat(@p0,'%') order by symbol", strPrefix))
    End Function

    Public Function GetSymbolTORU_2016(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Return JoinRows(Via(m_clsTmp_mysql, "AFET", "select symbol from tbl_symbol_toru order by symbol"))
    End Function

    Public Function GetDefaultSymbol() As String
        Return GetRows("PRS", "select symbol from tbl_default_symbol order by seq")
    End Function

    ' The warrants on the underlying symbols of the Param, with their quotes and terms.
    Public Function GetWarrant(ByVal vValue() As String, ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL, ByVal clsMySQLPSIMS As TorneRel.Libraries.Database.MySQL) As String
        Return JoinRows(Via(m_clsTmp_mysql, "PRS", "select w.symbol, w.underlying, s.last, s.last-s.prior, s.volume, w.exercise_price, w.exercise_ratio, w.expire_date, u.last from tbl_warrant w left join tbl_stock s on s.symbol=w.symbol left join tbl_stock u on u.symbol=w.underlying where find_in_set(w.underlying,@p0) order by w.symbol", String.Join(",", vValue)))
    End Function

    ' The last odd-lot (under 100 shares) trade of each symbol.
    Public Function GetLastOddLot() As String
        Return GetRows("PRS", "select symbol, price, volume, trade_time from tbl_trade_log t where id=(select max(id) from tbl_trade_log where symbol=t.symbol and volume<100) order by symbol")
    End Function

    ' The spread (tick size) of each price range.
    Public Function GetSpreadPrice() As String
        Return GetRows("PRS", "select price_from, price_to, spread from tbl_spread order by price_from")
    End Function

    Public Function GetSpeard() As String
        Return GetSpreadPrice()
    End Function

End Class
