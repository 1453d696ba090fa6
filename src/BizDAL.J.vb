' TFEX and AFET derivatives. Lists of symbols are joined by ","; answers of two parts are joined by "~".
Partial Public Class BizDAL

    ' Through the connection when there is one, else the plain form.
    Private Function ListVia(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As List(Of String())
        Return If(db Is Nothing, GetList(strDB, strSql, args), GetList(db, strDB, strSql, args))
    End Function

    ' Quotes of the listed series, in the order asked.
    Private Function Quote(ByVal strDB As String, ByVal strSymbols As String) As String
        Return GetRows(strDB, "select symbol, prior, open, high, low, last, last - prior, round((last - prior) * 100 / prior, 2), settle, volume, oi, last_update from tbl_series where find_in_set(symbol, @p0) order by find_in_set(symbol, @p0)", strSymbols)
    End Function

    Private Function BidOffer(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strDB As String, ByVal strSymbol As String, ByVal intLevels As Integer) As String
        Return JoinRows(ListVia(db, strDB, "select side, level, price, volume from tbl_bid_offer where symbol = @p0 and level <= @p1 order by side, level", strSymbol, intLevels))
    End Function

    ' The underlying index's or stock's symbol, last price and change.
    Private Function UnderlyingQuote(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strSymbol As String) As List(Of String())
        Return ListVia(db, "PRS", "select symbol, last, last - prior from tbl_index where symbol = @p0 union all select symbol, last, last - prior from tbl_stock where symbol = @p0", strSymbol)
    End Function

    ' The 20 most active series by volume, or as asked by OI, GAIN or LOSS.
    Private Function MostActive(ByVal strDB As String, ByVal strSort As String) As String
        Return GetRows(strDB, "select symbol, last, last - prior, round((last - prior) * 100 / prior, 2), volume, oi from tbl_series order by case @p0 when 'OI' then oi when 'GAIN' then (last - prior) / prior when 'LOSS' then (prior - last) / prior else volume end desc, symbol limit 20", UCase(strSort))
    End Function

    ' Live series of the listed instruments ("" all) and of one underlying ("" all).
    Private Function ListSeries(ByVal strInstruments As String, ByVal strUnderlying As String) As String
        Return GetRows("TFEX", "select symbol, underlying, series_type, strike, expire_date from tbl_series where (@p0 = '' or find_in_set(instrument, @p0)) and (@p1 = '' or underlying = @p1) and expire_date >= curdate() order by underlying, expire_date, series_type, strike, symbol", strInstruments, strUnderlying)
    End Function

    Public Function GetPriceTFEX(ByVal strSymbol As String) As String
        Return Quote("TFEX", strSymbol)
    End Function

    Public Function GetLastPriceTFEX(ByVal strSymbols As String) As String
        Return GetPriceTFEX(strSymbols)
    End Function

    Public Function GetPriceAFET(ByVal strSymbol As String) As String
        Return Quote("AFET", strSymbol)
    End Function

    Public Function GetLastPriceAFETPortfolio(ByVal strSymbols As String) As String
        Return GetPriceAFET(strSymbols)
    End Function

    Public Function GetBidOfferAFET(ByVal strSymbol As String) As String
        Return BidOffer(Nothing, "AFET", strSymbol, 3)
    End Function

    ' The quote, then every bid and offer.
    Public Function GetMixQuoteAFET(ByVal strSymbol As String) As String
        Return GetPriceAFET(strSymbol) & "~" & BidOffer(Nothing, "AFET", strSymbol, 10)
    End Function

    ' The three best bids and offers, then the underlying's quote.
    Public Function GetBidOfferTFEXNew(ByVal strSymbol As String, ByVal clsTFEXL1 As TorneRel.Libraries.Database.MySQL, ByVal clsPrs As TorneRel.Libraries.Database.MySQL) As String
        Dim lst = ListVia(clsTFEXL1, "TFEX", "select underlying from tbl_series where symbol = @p0", strSymbol)
        Return BidOffer(clsTFEXL1, "TFEX", strSymbol, 3) & "~" & JoinRows(UnderlyingQuote(clsPrs, If(lst.Count > 0, lst(0)(0), "")))
    End Function

    Public Function GetBidOfferVolTFEX(ByVal strSymbol As String) As String
        Return BidOffer(Nothing, "TFEX", strSymbol, 10)
    End Function

    Public Function GetOpenInterestTFEX(ByVal strSymbol As String) As String
        Return GetRows("TFEX", "select trade_date, close, oi from tbl_daily_price where symbol = @p0 order by trade_date", strSymbol)
    End Function

    ' The latest strDays daily prices of a series, newest first.
    Public Function GetDailyPriceTFEX(ByVal m_mySql As TorneRel.Libraries.Database.MySQL, ByVal strSymbol As String, ByVal strDays As String) As String
        Return JoinRows(ListVia(m_mySql, "TFEX", "select trade_date, open, high, low, close, volume, oi from tbl_daily_price where symbol = @p0 order by trade_date desc limit @p1", strSymbol, CInt(strDays)))
    End Function

    ' Calls and puts of an underlying side by side, by expiry and strike.
    Public Function GetTFEXPriceOption(ByVal strUnderlying As String) As String
        Return GetRows("TFEX", "select c.expire_date, c.strike, c.symbol, c.last, c.volume, c.oi, p.symbol, p.last, p.volume, p.oi from tbl_series c join tbl_series p on p.underlying = c.underlying and p.expire_date = c.expire_date and p.strike = c.strike and p.series_type = 'P' where c.series_type = 'C' and c.underlying = @p0 order by c.expire_date, c.strike", strUnderlying)
    End Function

    ' Each pair of an underlying's futures, near and far, with the spread between their last prices.
    Public Function GetCombinationSeries(ByVal strUnderlying As String) As String
        Return GetRows("TFEX", "select a.symbol, b.symbol, a.last, b.last, b.last - a.last from tbl_series a join tbl_series b on b.underlying = a.underlying and b.series_type = 'F' and b.expire_date > a.expire_date where a.series_type = 'F' and a.underlying = @p0 order by a.expire_date, b.expire_date", strUnderlying)
    End Function

    ' An underlying's futures against its last price: days to expiry, basis and basis in percent.
    Public Function GetFuturesAnalysis(ByVal strUnderlying As String) As String
        Dim lst = UnderlyingQuote(Nothing, strUnderlying)
        If lst.Count = 0 Then Return ""
        Return GetRows("TFEX", "select symbol, expire_date, datediff(expire_date, curdate()), last, @p1, last - @p1, round((last - @p1) * 100 / @p1, 2) from tbl_series where underlying = @p0 and series_type = 'F' order by expire_date", strUnderlying, CDec(lst(0)(1)))
    End Function

    Public Function GetListIndexBroadTFEX() As String
        Return ListSeries("INDEX", "")
    End Function

    Public Function GetNewListIndexBroadTFEX(ByVal strUnderlying As String) As String
        Return ListSeries("INDEX", strUnderlying)
    End Function

    Public Function GetListInterestTFEXAndCurrency(ByVal strUnderlying As String) As String
        Return ListSeries("INTEREST,CURRENCY", strUnderlying)
    End Function

    Public Function GetTFEXCreateFormAllSymbol() As String
        Return ListSeries("", "")
    End Function

    Public Function GetTFEXPortfolioConstants() As String
        Return GetRows("TFEX", "select underlying, multiplier, initial_margin, maintenance_margin from tbl_contract order by underlying")
    End Function

    ' Each instrument's underlyings and the series types they have.
    Public Function GetNewMarketInfoTfexStructure() As String
        Return GetRows("TFEX", "select instrument, underlying, group_concat(distinct series_type order by series_type) from tbl_series where expire_date >= curdate() group by instrument, underlying order by 1, 2")
    End Function

    ' Volume and OI summed by instrument, underlying and series type.
    Public Function GetNewMarketInfoTfexData() As String
        Return GetRows("TFEX", "select instrument, underlying, series_type, sum(volume), sum(oi) from tbl_series where expire_date >= curdate() group by 1, 2, 3 order by 1, 2, 3")
    End Function

    Public Function GetNewMarketInfoTfexStatus() As String
        Return GetRows("TFEX", "select market, status, last_update from tbl_market_status order by market")
    End Function

    Public Function GetMostActiveTFEX(ByVal strSort As String) As String
        Return MostActive("TFEX", strSort)
    End Function

    Public Function GetMostActiveAFET(ByVal strSort As String) As String
        Return MostActive("AFET", strSort)
    End Function

    ' Trades of a series after trade id strAfterId, newest first, strRows at most.
    Public Function GetTradeLogTFEX(ByVal strSymbol As String, ByVal strAfterId As String, ByVal strRows As String) As String
        Return GetRows("TFEX", "select id, trade_time, price, volume, side from tbl_trade_log where symbol = @p0 and id > @p1 order by id desc limit @p2", strSymbol, CLng(Val(strAfterId)), CInt(Val(strRows)))
    End Function

    Public Function GetTradeLogTFEXCache(ByVal strSymbol As String, ByVal strAfterId As String, ByVal strRows As String) As String
        Return GetTradeLogTFEX(strSymbol, strAfterId, strRows)
    End Function

    ' Volume traded at each price on a day, of one side (B, S; "0" both), between two times ("" open-ended).
    Public Function GetVolumeAtPriceTFEX(ByVal Key As String, ByVal strSymbol As String, ByVal strDate As String, ByVal strSide As String, ByVal strFrom As String, ByVal strTo As String, ByVal intParam6 As Integer) As String
        Return GetRows("TFEX", "select price, sum(volume) from tbl_trade_log where symbol = @p0 and date(trade_time) = @p1 and (@p2 = '0' or side = @p2) and (@p3 = '' or time(trade_time) >= @p3) and (@p4 = '' or time(trade_time) <= @p4) group by price order by price desc", strSymbol, strDate, strSide, strFrom, strTo)
    End Function

End Class
