Partial Public Class BizDAL

    ' Rows of tbl_daily_price with v: SMA of close, HHV of high or LLV of low over the days up to each (strN binds days-1),
    ' k: rows in that window, m: the symbol's last date.
    Private Function IndSql(ByVal strInd As String, ByVal strN As String) As String
        Dim f = Split(If(UCase(strInd) = "HHV", "max high", If(UCase(strInd) = "LLV", "min low", "avg close")))
        Return "(select *,round(" & f(0) & "(" & f(1) & ") over w,2) v,count(*) over w k,max(trade_date) over (partition by symbol) m from tbl_daily_price window w as (partition by symbol order by trade_date rows between " & strN & " preceding and current row))"
    End Function

    ' 0098 Param: indicator|symbol|days. Answers date|value for each day with a full window.
    Private Function Indicator(ByVal strInd As String) As String
        Dim p = strRequestParam.Split("|"c)
        Return GetRows("PRS", "select trade_date,v from " & IndSql(strInd, "@p1") & " t where symbol=@p0 and k>@p1 order by 1", p(1), CInt(p(2)) - 1)
    End Function

    Public Function GetDataTechnicalIndicator() As String
        Return Indicator("SMA")
    End Function

    Public Function GetDataTechnicalIndicatorHHV() As String
        Return Indicator("HHV")
    End Function

    Public Function GetDataTechnicalIndicatorLLV() As String
        Return Indicator("LLV")
    End Function

    Public Function GetIndicatorMaker() As String
        Return GetRows("PRS", "select name,formula from tbl_indicator_maker order by 1")
    End Function

    ' Stocks of the market and sector ("" for any) whose indicator 1 (over n1 days) compares (strOp) to indicator 2 (over n2 days)
    ' on the date ("" for each one's last), with at least the volume asked: symbol|close|value 1|value 2.
    Public Function GetTotalScan(ByVal strMarket As String, ByVal strInd1 As String, ByVal strN1 As String, ByVal strOp As String, ByVal strInd2 As String, ByVal strN2 As String, ByVal strDate As String, ByVal strMinVolume As String, ByVal blnParam8 As Boolean, ByVal strSector As String) As String
        Return GetRows("PRS", "select a.symbol,a.close,a.v,b.v from " & IndSql(strInd1, "@p1") & " a join " & IndSql(strInd2, "@p2") & " b using(symbol,trade_date) where a.trade_date=if(@p3='',a.m,@p3) and a.k>@p1 and b.k>@p2 and a.v" & SqlOp(strOp) & "b.v and a.volume>=@p4 and a.symbol in (select symbol from tbl_stock where @p0 in ('',market) and @p5 in ('',sector)) order by 1", strMarket, CInt(strN1) - 1, CInt(strN2) - 1, strDate, Val(strMinVolume), strSector)
    End Function

    ' market|indicator 1|days 1|comparison|indicator 2|days 2, as GetTotalScan.
    Public Function GetAdvanceTechnicalScan(ByVal strMarket As String, ByVal strInd1 As String, ByVal strN1 As String, ByVal strOp As String, ByVal strInd2 As String, ByVal strN2 As String) As String
        Return GetTotalScan(strMarket, strInd1, strN1, strOp, strInd2, strN2, "", "", False, "")
    End Function

    Public Function GetTotalScanInformations() As String
        Return GetRows("PRS", "select scan_id,name,description from tbl_total_scan order by 1")
    End Function

    ' The scan's parameters, or the one named: param|name|default value.
    Public Function GetTotalScanParameter(ByVal strScanId As String, ByVal strParam As String) As String
        Return GetRows("PRS", "select param,name,default_value from tbl_total_scan_parameter where scan_id=@p0 and @p1 in ('',param) order by 1", strScanId, strParam)
    End Function

    ' The name shown for each parameter code.
    Public Function GetTotalScanParamChangeName() As String
        Return GetRows("PRS", "select distinct param,name from tbl_total_scan_parameter order by 1")
    End Function

    Public Function GetElementForTotalScan() As String
        Return GetRows("PRS", "select element,description from tbl_total_scan_element order by 1")
    End Function

End Class
