Partial Public Class BizDAL

    ' Host of the Cassandra log store.
    Public strCassandraIP As String

    Private Const ALERT As String = "select symbol, message, alert_time from tbl_smart_alert where user_id = @p0"

    ' Inserts args into strCols of a NEWCUSTOMER table, with log_time now.
    Private Function LogRow(ByVal strTable As String, ByVal strCols As String, ByVal ParamArray args() As Object) As String
        Dim strValues As String = ""
        For i As Integer = 0 To args.Length - 1
            strValues &= "@p" & i & ", "
        Next
        Return ExecSql("NEWCUSTOMER", "insert into " & strTable & " (" & strCols & ", log_time) values (" & strValues & "now())", args)
    End Function

    ' The alerts sent to a user, newest first.
    Public Function GetSmartAlert(ByVal strUserId As String) As String
        Return GetRows("NEWCUSTOMER", ALERT & " order by alert_time desc", strUserId)
    End Function

    Public Function GetSmartAlertDetail(ByVal strUserId As String, ByVal strSymbol As String, ByVal strFromDate As String, ByVal strToDate As String) As String
        Return GetRows("NEWCUSTOMER", ALERT & " and symbol = @p1 and date(alert_time) between @p2 and @p3 order by alert_time", strUserId, strSymbol, strFromDate, strToDate)
    End Function

    Public Function GetSmartAlertEmail(ByVal strUserId As String) As String
        Return GetRows("NEWCUSTOMER", "select email from tbl_smart_alert_email where user_id = @p0", strUserId)
    End Function

    Public Function SettingSmartAlertEmail(ByVal strUserId As String, ByVal strEmail As String) As String
        Return ExecSql("NEWCUSTOMER", "replace into tbl_smart_alert_email (user_id, email) values (@p0, @p1)", strUserId, strEmail)
    End Function

    Public Function GetAlertSettingMemo() As String
        Return GetRows("NEWCUSTOMER", "select code, memo from tbl_alert_memo order by code")
    End Function

    ' Puts a message into the user's message box, marked with its platform.
    Public Function SendMessageBox(ByVal strUserId As String, ByVal strSender As String, ByVal strTitle As String, ByVal strMessage As String, ByVal strType As String, ByVal strLink As String, ByVal strDeviceToken As String, ByVal strPlatform As String) As String
        Return LogRow("tbl_message_box", "user_id, sender, title, message, msg_type, link, device_token, platform", strUserId, strSender, strTitle, strMessage, strType, strLink, strDeviceToken, strPlatform)
    End Function

    Public Function SendMessageBoxForiOS(ByVal strUserId As String, ByVal strSender As String, ByVal strTitle As String, ByVal strMessage As String, ByVal strType As String, ByVal strLink As String, ByVal strDeviceToken As String) As String
        Return SendMessageBox(strUserId, strSender, strTitle, strMessage, strType, strLink, strDeviceToken, "iOS")
    End Function

    Public Function InsertAcceptedTradeDiscliamer(ByVal strUserId As String, ByVal strBroker As String) As String
        Return LogRow("tbl_log_trade_disclaimer", "user_id, broker", strUserId, strBroker)
    End Function

    Public Function InsertLogHorizontalTrade(ByVal strUserId As String, ByVal strBroker As String, ByVal strAccount As String, ByVal strSymbol As String, ByVal strSide As String, ByVal strVolume As String, ByVal strPrice As String, ByVal strResult As String) As String
        Return LogRow("tbl_log_horizontal_trade", "user_id, broker, account_no, symbol, side, volume, price, result", strUserId, strBroker, strAccount, strSymbol, strSide, strVolume, strPrice, strResult)
    End Function

    Public Function KeepLogSendOrder(ByVal strUserId As String) As String
        Return LogRow("tbl_log_send_order", "user_id", strUserId)
    End Function

    Public Function KeepLogGraphUsingIndicator(ByVal strIndicator As String, ByVal Key As String) As String
        Return LogRow("tbl_log_graph_indicator", "key_auth, indicator", Key, strIndicator)
    End Function

    Public Function EfinStockPickUpLog(ByVal strUserId As String, ByVal strPickUp As String) As String
        Return LogRow("tbl_log_stock_pickup", "user_id, pickup", strUserId, strPickUp)
    End Function

    ' What KeepLogUserInterestSymbol wrote on a day (yyyy-MM-dd).
    Public Function GetLogUserUsageFeatureToJenkins(ByVal strDate As String) As String
        Return GetRows("NEWCUSTOMER", "select key_auth, feature, symbol, log_time from tbl_log_user_interest_symbol where date(log_time) = @p0 order by log_time", strDate)
    End Function

    Public Function GetLogUserUsageGraphUsingIndicatorToJenkins(ByVal strDate As String) As String
        Return GetRows("NEWCUSTOMER", "select key_auth, indicator, log_time from tbl_log_graph_indicator where date(log_time) = @p0 order by log_time", strDate)
    End Function

    ' Writes the requests kept in lstRequestLog to tbl_log_request; answers how many.
    Public Function ExcuteLogs() As String
        Dim lst As List(Of String())
        SyncLock lstRequestLog
            lst = New List(Of String())(lstRequestLog)
            lstRequestLog.Clear()
        End SyncLock
        Dim n As Integer = 0
        For Each r In lst
            n += ExecSql("NEWCUSTOMER", "insert into tbl_log_request (key_auth, cmd, param, log_time) values (@p0, @p1, @p2, @p3)", r)
        Next
        Return n
    End Function

    Public Function InsertLogToCassandra() As String
        Call New CassandraLogStore(strCassandraIP).Insert("log_request", strRequestKeyAuth, strRequestUser, strRequestCmd, strRequestParam, Now.ToString("yyyy-MM-dd HH:mm:ss"))
        Return "1"
    End Function

    ' symbol|market|sector|industry|type|Thai name|English name of every stock.
    Public Function GetMasterTable() As String
        Dim dicName As New Dictionary(Of String, String)
        For Each r In GetList("PSIMS", "select symbol, name_th, name_en from tbl_company")
            dicName(r(0)) = r(1) & "|" & r(2)
        Next
        Dim lst = GetList("PRS", "select symbol, market, sector, industry, sec_type from tbl_stock order by symbol")
        Return JoinRows(lst.ConvertAll(Function(r) {String.Join("|", r), If(dicName.ContainsKey(r(0)), dicName(r(0)), "|")}))
    End Function

    ' Today's prices of a symbol and a market ("" = every one).
    Public Function GetDataToday(ByVal strSymbol As String, ByVal strMarket As String) As String
        Return GetRows("PRS", "select symbol, prior, open, high, low, last, volume, value, last_update from tbl_stock where last_update >= curdate() and @p0 in ('', symbol) and @p1 in ('', market) order by symbol", strSymbol, strMarket)
    End Function

End Class
