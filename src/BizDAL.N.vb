Partial Public Class BizDAL
    Public strFundFactSheetUrl As String

    ' Rows of a PSIMS query, through the caller's connection when it hands one.
    Private Function FundRows(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strSql As String) As String
        If db Is Nothing Then Return GetRows("PSIMS", strSql)
        Return JoinRows(GetList(db, "PSIMS", strSql))
    End Function

    Public Function GetFundBrokerList(ByVal db As TorneRel.Libraries.Database.MySQL) As String
        Return FundRows(db, "select distinct broker from tbl_fund order by broker")
    End Function

    Public Function GetFundCategory(ByVal db As TorneRel.Libraries.Database.MySQL) As String
        Return FundRows(db, "select distinct category from tbl_fund order by category")
    End Function

    ' A fund's NAV by date from strFromDate ("" for all); only the newest when blnUpdate.
    Public Function GetPriceFundAdvance(ByVal strFund As String, ByVal strFromDate As String, ByVal blnUpdate As Boolean) As String
        Return GetRows("PSIMS", "select nav_date, nav from tbl_fund_nav n where fund_code = @p0 and (@p1 = '' or nav_date >= @p1) and (not @p2 or nav_date = (select max(nav_date) from tbl_fund_nav where fund_code = n.fund_code)) order by nav_date", strFund, strFromDate, blnUpdate)
    End Function

    Public Function GetPriceFundNormal(ByVal strFund As String, ByVal blnUpdate As Boolean) As String
        Return GetPriceFundAdvance(strFund, "", blnUpdate)
    End Function

    ' Funds of a category by their return in percent from the first NAV on or after strFromDate to the last on or before
    ' strToDate, highest first. The fourth field is taken and not used: nothing in Service.vb says what it means.
    Public Function GetFundRanking(ByVal strCategory As String, ByVal strFromDate As String, ByVal strToDate As String, ByVal strParam3 As String) As String
        Return GetRows("PSIMS", "select f.fund_code, f.name, round((e.nav / s.nav - 1) * 100, 2) r from tbl_fund f " &
            "join tbl_fund_nav s on s.fund_code = f.fund_code and s.nav_date = (select min(nav_date) from tbl_fund_nav where fund_code = f.fund_code and nav_date >= @p1) " &
            "join tbl_fund_nav e on e.fund_code = f.fund_code and e.nav_date = (select max(nav_date) from tbl_fund_nav where fund_code = f.fund_code and nav_date <= @p2) " &
            "where f.category = @p0 order by r desc", strCategory, strFromDate, strToDate)
    End Function

    ' The screener's choices of a group, or the one code asked.
    Public Function GetFundScreenerParameters(ByVal strGroup As String, ByVal strCode As String) As String
        Return GetRows("PSIMS", "select code, name from tbl_fund_screener_parameter where param_group = @p0 and @p1 in ('', code) order by code", strGroup, strCode)
    End Function

    ' Each fund of the category asked ("" for all) with its newest NAV.
    Public Function GetFundScreeningData(ByVal Key As String, ByVal strCategory As String) As String
        Return GetRows("PSIMS", "select f.fund_code, f.name, f.category, f.broker, n.nav_date, n.nav from tbl_fund f left join tbl_fund_nav n on n.fund_code = f.fund_code " &
            "and n.nav_date = (select max(nav_date) from tbl_fund_nav where fund_code = f.fund_code) where @p0 in ('', f.category) order by f.fund_code", strCategory)
    End Function

    Public Function GetFundFactSheetUrl() As String
        Return strefinPrefixUri & "://" & strFundFactSheetUrl
    End Function

    Public Function GetLogFundTagRequest(ByVal strTag As String) As String
        Return ExecSql("PSIMS", "insert into tbl_log_fund_tag (tag, log_time) values (@p0, now())", strTag)
    End Function

End Class
