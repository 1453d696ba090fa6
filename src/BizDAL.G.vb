Partial Public Class BizDAL

    Private Const IndexChgCols As String = "symbol,prior,last,last-prior,round((last-prior)*100/prior,2)"
    Private Const IndexCols As String = IndexChgCols & ",open,high,low,volume,value"

    ' Through the caller's PRS connection, or a new one when it has none.
    Private Function PrsRows(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strSql As String, ByVal ParamArray args() As Object) As String
        If db Is Nothing Then Return GetRows("PRS", strSql, args)
        Return JoinRows(GetList(db, "PRS", strSql, args))
    End Function

    ' A query over tbl_index i, kept to the main indices in the order of the settings.
    Private Function MainIndexRows(ByVal strSql As String, ByVal ParamArray args() As Object) As String
        Return GetRows("PRS", strSql & " where i.symbol in (" & strMainIndex & ") order by field(i.symbol," & strMainIndex & ")", args)
    End Function

    ' Impact of each member of index @p0 (stocks whose market, sector or industry it is), in index points:
    ' (last - prior) * listed_share * index prior / the members' prior market value.
    Private Function ImpactSql(ByVal strSelect As String, ByVal strTail As String) As String
        Return "select " & strSelect & " from (select s.symbol,s.sector,(s.last-s.prior)*s.listed_share*i.prior/t.mv impact from tbl_stock s " &
            "join tbl_index i on i.symbol=@p0 join (select sum(prior*listed_share) mv from tbl_stock where @p0 in (market,sector,industry)) t " &
            "where @p0 in (s.market,s.sector,s.industry)) x " & strTail
    End Function

    ' Index rows of the sectors or industries (strCol) of the stocks whose strFilterCol is strValue ("" for all).
    Private Function GroupIndexRows(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strCol As String, ByVal strFilterCol As String, ByVal strValue As String) As String
        Return PrsRows(db, "select " & IndexCols & " from tbl_index where symbol in (select " & strCol & " from tbl_stock where @p0 in (''," & strFilterCol & ")) order by 1", strValue)
    End Function

    ' Per sector or industry: stocks, advancing, declining, unchanged, volume, value.
    Private Function StockSummary(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strCol As String) As String
        Return PrsRows(db, "select " & strCol & ",count(*),sum(last>prior),sum(last<prior),sum(last=prior),sum(volume),sum(value) from tbl_stock group by 1 order by 1")
    End Function

    ' strKind: I index, X exchange rate, C commodity.
    Private Function WorldMarketRows(ByVal strKind As String) As String
        Return GetRows("PRS", "select " & IndexChgCols & ",last_update from tbl_world_market where kind=@p0 order by 1", strKind)
    End Function

    Public Function GetLastUpdated() As String
        Return GetRows("PRS", "select max(last_update) from tbl_index")
    End Function

    ' blnPrevious: the last daily row before today instead of the current quote.
    Public Function GetIndexValue(ByVal strSymbol As String, ByVal blnPrevious As Boolean) As String
        If blnPrevious Then Return GetRows("PRS", "select symbol,trade_date,open,high,low,close,volume,value from tbl_daily_price where symbol=@p0 and trade_date<curdate() order by trade_date desc limit 1", strSymbol)
        Return GetRows("PRS", "select " & IndexCols & ",last_update from tbl_index where symbol=@p0", strSymbol)
    End Function

    Public Function GetMarketInfo() As String
        Return MainIndexRows("select " & IndexCols & " from tbl_index i")
    End Function

    Public Function GetPrevSET50() As String
        Return GetIndexValue("SET50", True)
    End Function

    Public Function GetIndustryInfo(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Return StockSummary(m_clsTmp_mysql, "industry")
    End Function

    Public Function GetSectorBroadcast(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Return StockSummary(m_clsTmp_mysql, "sector")
    End Function

    ' The sector indices of an industry.
    Public Function GetSectorIndex(ByVal strIndustry As String, ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Return GroupIndexRows(m_clsTmp_mysql, "sector", "industry", strIndustry)
    End Function

    Public Function GetSectoralIndices() As String
        Return GetSectorIndex("", Nothing)
    End Function

    Public Function GetIndustry() As String
        Return GroupIndexRows(Nothing, "industry", "market", "SET")
    End Function

    Public Function GetIndustryMAI() As String
        If Not bSupportDisplayIndustryMAI Then Return ""
        Return GroupIndexRows(Nothing, "industry", "market", "MAI")
    End Function

    Public Function GetSectorByShare(ByVal strSymbol As String) As String
        Return GetRows("PRS", "select symbol,market,industry,sector from tbl_stock where symbol=@p0", strSymbol)
    End Function

    Public Function GetSectorImpact() As String
        Return GetRows("PRS", ImpactSql("sector,round(sum(impact),2)", "group by sector order by 2 desc"), "SET")
    End Function

    Public Function GetSymbolImpactSET(ByVal strSymbol As String, ByVal clsPrsL1 As TorneRel.Libraries.Database.MySQL) As String
        Return PrsRows(clsPrsL1, ImpactSql("symbol,round(impact,2)", "where symbol=@p1"), "SET", strSymbol)
    End Function

    ' Every member's impact on the index strIndex, the largest first.
    Public Function GetImpactSET(ByVal strIndex As String) As String
        Return GetRows("PRS", ImpactSql("symbol,round(impact,2)", "order by impact desc"), strIndex)
    End Function

    ' The index's change beside the sum of its members' impacts.
    Public Function GetSecReconcile(ByVal strIndex As String) As String
        Return GetRows("PRS", ImpactSql("@p0,(select last-prior from tbl_index where symbol=@p0),round(sum(impact),2)", ""), strIndex)
    End Function

    ' Each main index's last beside the average close of its last strDays daily rows.
    Public Function GetCompareAVG(ByVal strDays As String) As String
        Return MainIndexRows("select i.symbol,i.last,round(d.a,2),round(i.last-d.a,2) from tbl_index i join (select symbol,avg(close) a from " &
            "(select symbol,close,row_number() over (partition by symbol order by trade_date desc) n from tbl_daily_price) x where n<=@p0 group by symbol) d on d.symbol=i.symbol", strDays)
    End Function

    ' Each main index's last beside its last close of the previous year.
    Public Function GetCompareDate() As String
        Return MainIndexRows("select i.symbol,i.last,d.trade_date,d.close,round((i.last-d.close)*100/d.close,2) from tbl_index i join tbl_daily_price d on d.symbol=i.symbol " &
            "and d.trade_date=(select max(trade_date) from tbl_daily_price where symbol=i.symbol and trade_date<makedate(year(curdate()),1))")
    End Function

    Public Function GetForeignIndex() As String
        Return WorldMarketRows("I")
    End Function

    Public Function GetForeignExchange() As String
        Return WorldMarketRows("X")
    End Function

    Public Function GetCommodities() As String
        Return WorldMarketRows("C")
    End Function

End Class
