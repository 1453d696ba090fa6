Partial Public Class BizDAL
    Public strMediaHost As String

    ' Rows of a query whose @p0 is the start of the links handed out (prefix://host/); args bind from @p1.
    Private Function LinkRows(ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As String
        Dim lst As New List(Of Object)(args)
        lst.Insert(0, strefinPrefixUri & "://" & strMediaHost & "/")
        Return GetRows(strDB, strSql, lst.ToArray())
    End Function

    ' News newest first: of one symbol, or several joined by commas when blnComma ("" for all), headline holding
    ' strFilter, within intDays days (Nothing for no bound), of strType and strCategory ("" for any).
    Private Function NewsList(ByVal strSymbol As String, ByVal intRows As Integer, ByVal strFilter As String, ByVal blnComma As Boolean, ByVal intDays As Object, ByVal strType As String, Optional ByVal strCategory As String = "") As String
        Return GetRows("PSIMS", "select news_id, news_date, symbol, source, headline from tbl_news where (@p0 = '' or if(@p3, find_in_set(symbol, @p0), symbol = @p0)) and headline like concat('%', @p2, '%') and (@p4 is null or news_date > now() - interval @p4 day) and @p5 in ('', news_type) and @p6 in ('', category) order by news_date desc limit @p1", strSymbol, intRows, strFilter, blnComma, intDays, strType, strCategory)
    End Function

    ' Fields 0-12 are taken and not used: nothing in Service.vb says what they mean. Field 13 is the symbol(s).
    Public Function GetNewsSQL(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String, ByVal strParam7 As String, ByVal strParam8 As String, ByVal strParam9 As String, ByVal strParam10 As String, ByVal strParam11 As String, ByVal strParam12 As String, ByVal strSymbol As String, ByVal rows As Integer, ByVal strFilter As String, ByVal blnComma As Boolean, ByVal Key As String, ByVal intDayShowNewsType As Integer) As String
        Return NewsList(strSymbol, rows, strFilter, blnComma, intDayShowNewsType, "")
    End Function

    Public Function GetNewsSQLForHtml5(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String, ByVal strParam7 As String, ByVal strParam8 As String, ByVal strParam9 As String, ByVal strParam10 As String, ByVal strParam11 As String, ByVal strParam12 As String, ByVal strSymbol As String, ByVal rows As Integer, ByVal strFilter As String, ByVal blnComma As Boolean, ByVal Key As String, ByVal intDayShowNewsType As Integer, ByVal strTypeNews As String) As String
        Return NewsList(strSymbol, rows, strFilter, blnComma, intDayShowNewsType, strTypeNews)
    End Function

    Public Function GetNewsStockInsight(ByVal strSymbol As String, ByVal intRows As Integer, ByVal strFilter As String, ByVal intDays As Integer) As String
        Return NewsList(strSymbol, intRows, strFilter, False, intDays, "INSIGHT")
    End Function

    Public Function GetNewsColimnist(ByVal intRows As Integer) As String
        Return NewsList("", intRows, "", False, Nothing, "COLUMNIST")
    End Function

    ' 50 rows and 3 days are what 003 takes when the client gives none.
    Public Function GetNewsFrIdxCategory(ByVal strCategory As String) As String
        Return NewsList("", 50, "", False, 3, "", strCategory)
    End Function

    Public Function GetNewsForGARDALIO(ByVal strSymbol As String) As String
        Return NewsList(strSymbol, 50, "", False, 3, "")
    End Function

    Public Function GetNewsContent(ByVal strNewsId As String) As String
        Return GetRows("PSIMS", "select content from tbl_news where news_id = @p0", strNewsId)
    End Function

    Public Function GetNewsOptions() As String
        Return GetRows("PSIMS", "select source, name from tbl_news_source order by source")
    End Function

    Public Function GetUserNewsSource(ByVal strUserId As String) As String
        Return GetRows("PSIMS", "select source from tbl_news_user_source where user_id = @p0 order by source", strUserId)
    End Function

    Public Function StampLogNews(ByVal strUserId As String, ByVal strNewsId As String, ByVal strSymbol As String, ByVal strSource As String, ByVal strParam4 As String) As String
        Return ExecSql("NEWCUSTOMER", "insert into tbl_log_news (user_id, news_id, symbol, source, log_time) values (@p0, @p1, @p2, @p3, now())", strUserId, strNewsId, strSymbol, strSource)
    End Function

    ' Listed companies with an IR page: the one asked, or all when "".
    Public Function GetListedIR(ByVal strSymbol As String) As String
        Return GetRows("PSIMS", "select symbol, name_th, name_en, ir_url from tbl_company where ir_url <> '' and @p0 in ('', symbol) order by symbol", strSymbol)
    End Function

    Public Function GetLastestInvestorStation(ByVal strSymbol As String) As String
        Return LinkRows("PSIMS", "select symbol, show_time, title, concat(@p0, file) from tbl_investor_station where @p1 in ('', symbol) and show_time <= now() order by show_time desc limit 1", strSymbol)
    End Function

    Public Function GeteInvestorSchedule() As String
        Return GetRows("PSIMS", "select symbol, show_time, title from tbl_investor_station where show_time > now() order by show_time")
    End Function

    ' The live show on now, on the channel asked ("" for all).
    Public Function GeteFinLive(ByVal strChannel As String) As String
        Return LinkRows("NEWCUSTOMER", "select channel, title, start_time, end_time, concat(@p0, stream) from tbl_live where @p1 in ('', channel) and now() between start_time and end_time", strChannel)
    End Function

    ' Every live show starting between the two dates.
    Public Function GetAlleFinLive(ByVal strFromDate As String, ByVal strToDate As String) As String
        Return LinkRows("NEWCUSTOMER", "select channel, title, start_time, end_time, concat(@p0, stream) from tbl_live where start_time >= @p1 and start_time < @p2 + interval 1 day order by start_time", strFromDate, strToDate)
    End Function

    Private Function VideoRows(ByVal strTail As String, ByVal ParamArray args() As Object) As String
        Return LinkRows("NEWCUSTOMER", "select video_id, category, title, video_date, concat(@p0, file) from tbl_video v " & strTail, args)
    End Function

    ' Videos of a category ("" for all), newest first, titles holding strFilter.
    Public Function GetAllVideoOnMobile(ByVal strCategory As String, ByVal intRows As Integer, ByVal strFilter As String) As String
        Return VideoRows("where @p1 in ('', category) and title like concat('%', @p3, '%') order by video_date desc limit @p2", strCategory, intRows, strFilter)
    End Function

    Public Function GetLastVideoOnMobile(ByVal strCategory As String) As String
        Return GetAllVideoOnMobile(strCategory, 1, "")
    End Function

    ' The newest video of each category.
    Public Function GetLastVideoOnMobileNew() As String
        Return VideoRows("where video_date = (select max(video_date) from tbl_video where category = v.category) order by category")
    End Function

    Public Function GeteFinSpecial(ByVal intRows As Integer) As String
        Return GetAllVideoOnMobile("SPECIAL", intRows, "")
    End Function

    Public Function GetPopularVideo() As String
        Return VideoRows("order by views desc limit 10")
    End Function

    Public Function GetPlayBackCategory() As String
        Return GetRows("NEWCUSTOMER", "select distinct category from tbl_video order by category")
    End Function

End Class
