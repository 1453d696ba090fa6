' Data access for Service: settings, the request pipeline and the logs it keeps, and every command's data.
Public Class BizDAL

    Public Enum TypeConcurrent
        eFinSmartPortal
    End Enum

    Public Enum FeatureType
        BetaViewBySymbol
        BidOfferVolume
        BidOfferVolumeTFEX
        CombinationSeries
        DividendAnalysis
        FScoreGScoreAnalysis
        Form246_2
        FundamentalStatus
        Graph
        NetProfileAnalysis
        News
        PePbvAvgAnalysis
        PePbvZoneAnalysis
        PerNetProfitMarginAnalysis
        PortfolioSET
        PortfolioTFEX
        PriceANDFundamental
        RevenueAnalysis
        ShortFinancialAnalysis
        TFEXOptionQuote
        ThreeBestBidOffer
        ThreeBestBidOfferTFEX
        TradLogTFEX
        TradeLog
        VolumeAnalysis
        VolumeAnalysisTFEX
    End Enum

    ' Settings: every public String or Boolean field is read from web.config appSettings under its own name.
    Public KeyAuth, CustomerID, strUsername, strPassword As String
    Public strDB_PRS_IP, strDB_PRS_NAME, strDB_PSIMS_IP, strDB_PSIMS_NAME, strDB_TFEX_IP, strDB_TFEX_NAME As String
    Public strDB_AFET_IP, strDB_AFET_NAME, strDB_HTML5_IP, strDB_HTML5_NAME, strDB_NEWCUSTOMER_IP, strDB_NEWCUSTOMER_NAME As String
    Public strSupportSET50FF_SET100FF, strReturnValueDisconnectionRequest, strKeepLogGraphUser2014 As String
    Public strUseTrapFakeData, strTrapIPAddress, strTrapKeyAuthen As String
    Public strSupportDisplayIndustryMAI, strSupporteFinSmartData, strTempefinPrefixUri As String
    Public strSET50FFUseName, strSET100FFUseName, strSETTHSIUseName As String
    Public bIsSupportSETTHSIChangeName As Boolean
    ' Commands refused outright, joined by ";"; the longest Param in bytes; "Y" writes each request to the log.
    Public strBlockCmd, strMaxRequestLength, strDebugLog As String

    ' Set by Service on each request.
    Public strRequestCmd, strRequestKeyAuth, strRequestParam, strRequestUser As String
    Public bIsSupportSET50FF, bIsSupportSET100FF, bSupportBidOfferSet10Spread, bSupportDisplayIndustryMAI As Boolean
    Public strMainIndex, m_SymbolMarket, strefinPrefixUri As String
    Public lstSupportSymbolPrefix As New List(Of String)

    ' Requests kept by KeepLogWhoRequestSmartWSWithOutBlock until ExcuteLogs writes them: key, command, param, time.
    Public lstRequestLog As New List(Of String())
    Private ReadOnly objService As Service

    Sub New(ByVal service As Service)
        objService = service
        For Each f In GetType(BizDAL).GetFields()
            If f.FieldType IsNot GetType(String) AndAlso f.FieldType IsNot GetType(Boolean) Then Continue For
            Dim strValue As String = System.Web.Configuration.WebConfigurationManager.AppSettings(f.Name)
            If strValue IsNot Nothing Then
                f.SetValue(Me, CTypeDynamic(strValue, f.FieldType))
            ElseIf f.FieldType Is GetType(String) Then
                f.SetValue(Me, "")
            End If
        Next
    End Sub

    ' strDB is PRS, PSIMS, TFEX, AFET, HTML5 or NEWCUSTOMER; strKind is IP or NAME.
    Private Function DBSetting(ByVal strDB As String, ByVal strKind As String) As String
        Return CStr(GetType(BizDAL).GetField("strDB_" & strDB & "_" & strKind).GetValue(Me))
    End Function

    ' The rows of a query, each as its fields' text; none when the query fails. Values in args bind to @p0, @p1, …
    Public Function GetList(ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As List(Of String())
        Using db As New TorneRel.Libraries.Database.MySQL(strUsername, strPassword, DBSetting(strDB, "IP"))
            Return GetList(db, strDB, strSql, args)
        End Using
    End Function

    ' The same through a connection that the caller holds; the plain form when it holds none.
    Public Function GetList(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As List(Of String())
        If db Is Nothing Then Return GetList(strDB, strSql, args)
        Dim lst As New List(Of String())
        Try
            Using rdr = db.Execute(DBSetting(strDB, "NAME"), strSql, args)
                While rdr.Read
                    Dim row(rdr.FieldCount - 1) As String
                    For i As Integer = 0 To row.Length - 1
                        row(i) = rdr(i)
                    Next
                    lst.Add(row)
                End While
            End Using
        Catch ex As Exception
            DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
        End Try
        Return lst
    End Function

    ' Fields joined by "|", rows by "^".
    Public Function JoinRows(ByVal lst As List(Of String())) As String
        Return String.Join("^", lst.ConvertAll(Function(row) String.Join("|", row)))
    End Function

    Public Function GetRows(ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As String
        Return JoinRows(GetList(strDB, strSql, args))
    End Function

    Public Function GetRows(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As String
        Return JoinRows(GetList(db, strDB, strSql, args))
    End Function

    ' Runs a statement; answers the number of rows it changed, as text.
    Public Function ExecSql(ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As String
        Try
            Using db As New TorneRel.Libraries.Database.MySQL(strUsername, strPassword, DBSetting(strDB, "IP"))
                Return CStr(db.ExecuteNoQuery(DBSetting(strDB, "NAME"), strSql, args))
            End Using
        Catch ex As Exception
            DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
            Return "0"
        End Try
    End Function

    ' Writes a row with the time now into a NEWCUSTOMER log table; answers the rows written.
    Private Function LogRow(ByVal strTable As String, ByVal strCols As String, ByVal ParamArray args() As Object) As String
        Dim strValues As String = ""
        For i As Integer = 0 To args.Length - 1
            strValues &= "@p" & i & ", "
        Next
        Return ExecSql("NEWCUSTOMER", "insert into " & strTable & " (" & strCols & ", log_time) values (" & strValues & "now())", args)
    End Function

    Public Function CheckContainsBlockCmd(ByVal Cmd As String) As Boolean
        Return Array.IndexOf(strBlockCmd.Split(";"c), Cmd.Replace("#", "")) >= 0
    End Function

    Public Sub DebugLog(ByVal Key As String, ByVal Cmd As String, ByVal Param As String)
        If strDebugLog = "Y" Then Console.Error.WriteLine(Now.ToString("yyyy-MM-dd HH:mm:ss") & " REQUEST " & Key & " " & Cmd & " " & Param)
    End Sub

    Public Sub DetectErrorMsg(ByVal ex As Exception, ByVal strWhere As String)
        Console.Error.WriteLine(Now.ToString("yyyy-MM-dd HH:mm:ss") & " ERROR " & strWhere & vbLf & ex.ToString())
    End Sub

    Public Sub KeepLogWhoRequestSmartWSWithOutBlock(ByVal Key As String, ByVal Cmd As String, ByVal Param As String, ByVal strCmdCache As String)
        SyncLock lstRequestLog
            lstRequestLog.Add(New String() {Key, strCmdCache, Param, Now.ToString("yyyy-MM-dd HH:mm:ss")})
        End SyncLock
    End Sub

    ' True, with a row in the log, when Param is longer than strMaxRequestLength bytes.
    Public Function KeepLogWhoRequestSmartWsByteLength(ByVal Key As String, ByVal Cmd As String, ByVal Param As String) As Boolean
        Dim intLength As Integer = Text.Encoding.UTF8.GetByteCount(If(Param, ""))
        If Not IsNumeric(strMaxRequestLength) OrElse intLength <= CInt(strMaxRequestLength) Then Return False
        LogRow("tbl_log_request_length", "key_auth, cmd, byte_length", Key, Cmd, intLength)
        Return True
    End Function

    Public Sub SetSupportSymbolPrefix()
        lstSupportSymbolPrefix = New List(Of String)(m_SymbolMarket.Split(";"c))
    End Sub

    Public Sub KeepLogUserInterestSymbol(ByVal Key As String, ByVal eFeature As FeatureType, ByVal strSymbol As String)
        LogRow("tbl_log_user_interest_symbol", "key_auth, feature, symbol", Key, eFeature.ToString(), strSymbol)
    End Sub

    Public Sub UpdateSuperiorLog(ByVal Key As String, ByVal intCode As Integer)
        LogRow("tbl_log_superior", "key_auth, code", Key, intCode)
    End Sub

    ' ==== Utility commands and file web methods ====

    ' Address of the broadcast server.
    Public strBroadcastServerIP As String

    Public Function GetCurrentDate() As String
        Return Now.ToString("yyyy-MM-dd")
    End Function

    Public Function GetCurrentDateTime() As String
        Return Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    Public Function NormalizeFormatDate(ByVal strDate As String) As String
        Return Date.Parse(strDate, Globalization.CultureInfo.InvariantCulture).ToString("yyyy-MM-dd")
    End Function

    ' A yyyy-MM-dd date on 29 February of a year that has none becomes 28 February; any other stays as it is.
    Public Function CheckTwentyNineFeb(ByVal strDate As String) As String
        Dim v() As String = strDate.Split("-"c)
        If v.Length = 3 AndAlso Val(v(1)) = 2 AndAlso Val(v(2)) = 29 AndAlso Not Date.IsLeapYear(CInt(v(0))) Then Return v(0) & "-02-28"
        Return strDate
    End Function

    Public Function GetApplicationData(ByVal strName As String) As String
        Return CStr(System.Web.HttpContext.Current.Application(strName))
    End Function

    Public Sub SetApplicationData(ByVal strName As String, ByVal strValue As String)
        System.Web.HttpContext.Current.Application(strName) = strValue
    End Sub

    Public Function GetContextCacheData(ByVal strName As String) As String
        Return CStr(System.Web.HttpRuntime.Cache(strName))
    End Function

    Public Sub SetContextCacheData(ByVal strName As String, ByVal strValue As String)
        System.Web.HttpRuntime.Cache(strName) = strValue
    End Sub

    ' Escapes the characters SQL quotes with a backslash; DecodeSQL drops those backslashes.
    Public Function EncodeSQL(ByVal strText As String) As String
        Return MySql.Data.MySqlClient.MySqlHelper.EscapeString(strText)
    End Function

    Public Function DecodeSQL(ByVal strText As String) As String
        Return Text.RegularExpressions.Regex.Replace(strText, "\\(.)", "$1", Text.RegularExpressions.RegexOptions.Singleline)
    End Function

    Public Function GetComID(ByVal strSymbol As String) As String
        Return GetRows("PSIMS", "select comid from tbl_company where symbol = @p0", strSymbol)
    End Function

    ' Base64 text of the GZip of the UTF-8 text; the key does not change the format.
    Public Function CompressData(ByVal strText As String, ByVal Key As String) As String
        Using ms As New IO.MemoryStream()
            Using gz As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress)
                Dim b() As Byte = Text.Encoding.UTF8.GetBytes(If(strText, ""))
                gz.Write(b, 0, b.Length)
            End Using
            Return Convert.ToBase64String(ms.ToArray())
        End Using
    End Function

    Public Function UnCompressData(ByVal strText As String, ByVal Key As String) As String
        Using gz As New IO.Compression.GZipStream(New IO.MemoryStream(Convert.FromBase64String(strText)), IO.Compression.CompressionMode.Decompress)
            Return New IO.StreamReader(gz, Text.Encoding.UTF8).ReadToEnd()
        End Using
    End Function

    Public Function GetAllServerVariables() As System.Collections.Specialized.NameValueCollection
        Return System.Web.HttpContext.Current.Request.ServerVariables
    End Function

    Public Function GetBroadcastServerIP() As String
        Return strBroadcastServerIP
    End Function

    ' What the service sees of a request that came through a proxy: the address it came from and the Via header.
    Public Function GetTestProxyAuthen() As String
        Dim sv = GetAllServerVariables()
        Return sv("REMOTE_ADDR") & "|" & sv("HTTP_VIA")
    End Function

    ' Each command with what it answers.
    Public Function GetQueryMeaning() As String
        Return GetRows("PRS", "select cmd, meaning from tbl_query_meaning order by cmd")
    End Function

    ' Drops the "*" that 048 leaves after its last item.
    Public Sub NormalizeString(ByRef strText As String)
        If strText.EndsWith("*") Then strText = strText.Substring(0, strText.Length - 1)
    End Sub

    ' ==== Sign-in sessions, take-over and i2Trade accounts ====

    ' Days before expiry from which 0139 reminds the user.
    Public strRemindUserExpiredDays As String

    ' The user's row while the subscription runs; given a password, only when it matches.
    Private Function ActiveUser(ByVal strUserId As String, Optional ByVal strPassword As String = Nothing) As List(Of String())
        Return GetList("NEWCUSTOMER", "select user_id, full_name, email, subscribe_code, expire_date from tbl_user where user_id = @p0 and (@p1 is null or password = @p1) and expire_date >= curdate()", strUserId, strPassword)
    End Function

    Public Function CheckRemindUserExpired(ByVal strUserId As String) As String
        Return GetRows("NEWCUSTOMER", "select if(datediff(expire_date, curdate()) <= @p1, 'Y', 'N'), expire_date from tbl_user where user_id = @p0", strUserId, CInt(Val(strRemindUserExpiredDays)))
    End Function

    ' The user's row when the pair is the user's open web session.
    Public Function CheckSSO(ByVal strUserId As String, ByVal strSessionWebId As String) As String
        If CheckSessionWebID(strUserId, strSessionWebId, "") <> "1" Then Return ""
        Return JoinRows(ActiveUser(strUserId))
    End Function

    Public Function CheckSessionWebID(ByVal strUserId As String, ByVal strSessionWebId As String, ByVal strKeyAuth As String) As String
        Return GetRows("HTML5", "select count(*) from tbl_trans_authentication where user_id = @p0 and session_web_id = @p1", strUserId, strSessionWebId)
    End Function

    Private Function LastStamp(ByVal strUserId As String, ByVal strKey As String) As String
        Return GetRows("NEWCUSTOMER", "select key_auth, status, log_time from tbl_session_log_user where user_id = @p0 and key_auth like @p1 order by log_time desc, id desc limit 1", strUserId, strKey)
    End Function

    Public Function CheckStampLastAccess(ByVal strUserId As String) As String
        Return LastStamp(strUserId, "%")
    End Function

    Public Function CheckStampLastAccessSmartCloud(ByVal strUserId As String) As String
        Return LastStamp(strUserId, "SmartCloud")
    End Function

    ' 1 when the user has another web session open, which a sign-in with this one takes over.
    Public Function CheckTakeOverSmartPortalWitheFinMobile(ByVal strUserId As String, ByVal strSessionWebId As String) As String
        Return GetRows("HTML5", "select count(*) from tbl_trans_authentication where user_id = @p0 and session_web_id <> @p1", strUserId, strSessionWebId)
    End Function

    Public Function SetSessionForTakeOver(ByVal strUserId As String, ByVal strSessionWebId As String) As String
        Return SetHtml5IdentificationUserId(strUserId, strSessionWebId)
    End Function

    Public Function SetHtml5IdentificationUserId(ByVal strUserId As String, ByVal strSessionWebId As String) As String
        If ActiveUser(strUserId).Count = 0 Then Return "0"
        Return ExecSql("HTML5", "replace into tbl_trans_authentication (user_id, session_web_id) values (@p0, @p1)", strUserId, strSessionWebId)
    End Function

    Public Function LogoutFormeFinSmartPortal(ByVal strUserId As String) As String
        Return ExecSql("HTML5", "delete from tbl_trans_authentication where user_id = @p0", strUserId)
    End Function

    ' The user's i2Trade accounts (broker, account, type) while the subscription runs; Nothing matches any.
    Private Function I2TradeAccounts(ByVal strUserId As String, ByVal strBroker As String, ByVal strType As String, ByVal strAccount As String) As List(Of String())
        Return GetList("NEWCUSTOMER", "select broker_id, account_no, account_type from tbl_i2trade_account join tbl_user using (user_id) where user_id = @p0 and broker_id = ifnull(@p1, broker_id) and account_type = ifnull(@p2, account_type) and account_no = ifnull(@p3, account_no) and expire_date >= curdate() order by account_no", strUserId, strBroker, strType, strAccount)
    End Function

    Public Function GetUserAccount_i2Trade(ByVal strUserId As String) As String
        Return JoinRows(I2TradeAccounts(strUserId, Nothing, Nothing, Nothing))
    End Function

    Public Function GetUserAccount_i2Trade_Real(ByVal strUserId As String, ByVal strBroker As String) As String
        Return JoinRows(I2TradeAccounts(strUserId, strBroker, "REAL", Nothing))
    End Function

    Public Function GetUserAccounti2TradeNew(ByVal strUserId As String, ByVal strBroker As String) As String
        Return JoinRows(I2TradeAccounts(strUserId, strBroker, Nothing, Nothing))
    End Function

    Public Function GetAuthen_i2Trade_ForLaunch(ByVal strUserId As String, ByVal strAccount As String) As String
        Return CStr(I2TradeAccounts(strUserId, Nothing, Nothing, strAccount).Count)
    End Function

    Public Function VertifyHTML5i2Trade(ByVal strUserId As String) As String
        Return CStr(I2TradeAccounts(strUserId, Nothing, Nothing, Nothing).Count)
    End Function

    Public Function GetNickNameAndFullName_i2Trade_Forlaunch(ByVal strUserId As String) As String
        Return GetRows("NEWCUSTOMER", "select nick_name, full_name from tbl_user where user_id = @p0 and expire_date >= curdate()", strUserId)
    End Function

    ' Status is Login or Logout; the time, when not given, is now.
    Public Function StampSessionLogUser(ByVal strUserId As String, ByVal strKey As String, ByVal strStatus As String, ByVal strTime As String) As String
        Return ExecSql("NEWCUSTOMER", "insert into tbl_session_log_user (user_id, key_auth, status, log_time) values (@p0, @p1, @p2, @p3)", strUserId, strKey, strStatus, If(IsDate(strTime), CDate(strTime), Now))
    End Function

    Public Function StampSessionLogUserSmartCloud(ByVal strUserId As String) As String
        Return StampSessionLogUser(strUserId, "SmartCloud", "Login", "")
    End Function

    ' The user's row when user and password match and the subscription runs; the sign-in goes to the session log.
    Public Function VerifyeFinAppUser(ByVal strUserId As String, ByVal strPassword As String, ByVal strDeviceId As String, ByVal strVersion As String, ByVal strOS As String) As String
        Dim lst = ActiveUser(strUserId, strPassword)
        If lst.Count > 0 Then StampSessionLogUser(strUserId, strDeviceId, "Login", "")
        Return JoinRows(lst)
    End Function

    Public Function LogouteFinApp(ByVal strUserId As String, ByVal strDeviceId As String) As String
        Return StampSessionLogUser(strUserId, strDeviceId, "Logout", "")
    End Function

    ' ==== Permissions, app configuration, brokers and initial data ====

    ' Settings of one kind for an owner (a subscription, user or app) as name|value rows; name "" means all.
    Private Function Config(ByVal strDB As String, ByVal strKind As String, ByVal strOwner As String, ByVal strName As String) As String
        Return GetRows(strDB, "select name, value from tbl_config_item where owner = @p0 and kind = @p1 and name like @p2 order by name", strOwner, strKind, If(strName = "", "%", strName))
    End Function

    Private Function SetConfig(ByVal strKind As String, ByVal strOwner As String, ByVal strName As String, ByVal strValue As String) As String
        Return ExecSql("NEWCUSTOMER", "replace into tbl_config_item (owner, kind, name, value) values (@p0, @p1, @p2, @p3)", strOwner, strKind, strName, strValue)
    End Function

    ' The settings of the user's subscription while it runs; given a password, only when it matches.
    Private Function UserConfig(ByVal strKind As String, ByVal strUserId As String, ByVal strPassword As String, ByVal strName As String) As String
        Dim lst = ActiveUser(strUserId, strPassword)
        Return If(lst.Count = 0, "", Config("NEWCUSTOMER", strKind, lst(0)(3), strName))
    End Function

    ' The client's address, version, session and concurrency type are not used here.
    Public Function GetUserPermission(ByVal strUserId As String, ByVal strPassword As String, ByVal strIP As String, ByVal strVersion As String, ByVal strSession As String, ByVal eType As TypeConcurrent, ByVal blnParam6 As Boolean, ByVal blnParam7 As Boolean) As String
        Return UserConfig("PERM", strUserId, If(strPassword, ""), "")
    End Function

    Public Function GetUserPermissionNew(ByVal vValue As String()) As String
        Return GetUserPermission(vValue(0), If(vValue.Length > 1, vValue(1), ""), "", "", "", TypeConcurrent.eFinSmartPortal, False, True)
    End Function

    Public Function GetUserPermissionSmartCloud(ByVal strUserId As String, ByVal strKey As String) As String
        Return UserConfig("PERM", strUserId, Nothing, "")
    End Function

    Public Function GetParamPermission(ByVal strUserId As String, ByVal strName As String) As String
        Return UserConfig("PERM", strUserId, Nothing, strName)
    End Function

    Public Function GetAuthorization(ByVal strUserId As String, ByVal strName As String) As String
        Return UserConfig("AUTH", strUserId, Nothing, strName)
    End Function

    Public Function GetAuthorizationBySubscribe(ByVal strSubscribeCode As String, ByVal strName As String) As String
        Return Config("NEWCUSTOMER", "AUTH", strSubscribeCode, strName)
    End Function

    Public Function GetGroupConfigAuthen(ByVal strUserId As String, ByVal strName As String) As String
        Return UserConfig("GROUP", strUserId, Nothing, strName)
    End Function

    Public Function GetGroupConfigAuthenBySubScribe(ByVal strSubscribeCode As String, ByVal strName As String) As String
        Return Config("NEWCUSTOMER", "GROUP", strSubscribeCode, strName)
    End Function

    Public Function GetConfigTitle(ByVal strUserId As String, ByVal blnNew As Boolean) As String
        Return UserConfig(If(blnNew, "TITLENEW", "TITLE"), strUserId, Nothing, "")
    End Function

    Public Function GetConfigTitleBySubscribe(ByVal strSubscribeCode As String, ByVal blnNew As Boolean) As String
        Return Config("NEWCUSTOMER", If(blnNew, "TITLENEW", "TITLE"), strSubscribeCode, "")
    End Function

    Public Function GetVersionAppDeploy(ByVal strApp As String, ByVal strPlatform As String) As String
        Return Config("NEWCUSTOMER", "VERSION", strApp, strPlatform)
    End Function

    ' The user's mobile settings, among them the KETrade flag and Autorun.
    Public Function GetInitialMobileConfig(ByVal strUserId As String) As String
        Return Config("NEWCUSTOMER", "MOBILE", strUserId, "")
    End Function

    Public Function SetFlagKETrade(ByVal strUserId As String) As String
        Return SetConfig("MOBILE", strUserId, "KETrade", "Y")
    End Function

    Public Function SetValueAutorun(ByVal strUserId As String, ByVal strValue As String) As String
        Return SetConfig("MOBILE", strUserId, "Autorun", strValue)
    End Function

    Public Function GetTimeConfigeFinSmartCloud(ByVal strOwner As String) As String
        Return Config("NEWCUSTOMER", "SMARTCLOUDTIME", strOwner, "")
    End Function

    Public Function GeteFinAppRefreshNewsTime(ByVal strOwner As String) As String
        Return Config("NEWCUSTOMER", "NEWSTIME", strOwner, "")
    End Function

    Public Function GetFeatureTypeHtml5(ByVal strOwner As String) As String
        Return Config("HTML5", "FEATURE", strOwner, "")
    End Function

    Public Function GetLauncherConfigStockPickUp(ByVal strOwner As String, ByVal strName As String) As String
        Return Config("NEWCUSTOMER", "STOCKPICKUP", strOwner, strName)
    End Function

    ' Quick links of a tab; given a quick id, that one.
    Private Function QuickLinks(ByVal strTab As String, ByVal strQuickId As String) As String
        Return GetRows("NEWCUSTOMER", "select quick_id, name, link from tbl_quick_link where tab = @p0 and quick_id like @p1 order by quick_id", strTab, strQuickId)
    End Function

    Public Function GetQuickLinkTab(ByVal strTab As String) As String
        Return QuickLinks(strTab, "%")
    End Function

    Public Function GetQuickMenuByQuickId(ByVal strTab As String, ByVal strQuickId As String) As String
        Return QuickLinks(strTab, strQuickId)
    End Function

    Public Function GetProductServices() As String
        Return GetRows("NEWCUSTOMER", "select product_id, name, link from tbl_product_service order by product_id")
    End Function

    Private Function Brokers(ByVal strThaiApp As String) As String
        Return GetRows("NEWCUSTOMER", "select broker_id, name from tbl_broker where thai_app like @p0 order by broker_id", strThaiApp)
    End Function

    Public Function GetBrokerList() As String
        Return Brokers("%")
    End Function

    ' Brokers shown in the eFinanceThai app.
    Public Function GetBrokerListeFinanceThaiApp(ByVal strPlatform As String) As String
        Return Brokers("Y")
    End Function

    Public Function GetBrokerAdminService() As String
        Return GetRows("NEWCUSTOMER", "select broker_id, admin_service from tbl_broker where admin_service <> '' order by broker_id")
    End Function

    ' The broker's latest strCount messages; with blnByDate, only those dated from strFrom to strTo.
    Public Function GetBrokerMessages(ByVal strBrokerId As String, ByVal strCount As String, ByVal blnByDate As Boolean, ByVal strFrom As String, ByVal strTo As String) As String
        Return GetRows("NEWCUSTOMER", "select msg_time, message from tbl_broker_message where broker_id = @p0 and (not @p2 or date(msg_time) between @p3 and @p4) order by msg_time desc limit @p1", strBrokerId, CInt(Val(strCount)), blnByDate, strFrom, strTo)
    End Function

    ' Sections joined by "~": time now, brokers, products, the user's (Param 0) mobile settings.
    Public Function GetInitialDataNew(ByVal vValue As String()) As String
        Return String.Join("~", GetCurrentDateTime(), GetBrokerList(), GetProductServices(), GetInitialMobileConfig(vValue(0)))
    End Function

    ' ==== News, IR and video ====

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
        Return LogRow("tbl_log_news", "user_id, news_id, symbol, source", strUserId, strNewsId, strSymbol, strSource)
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

    ' ==== SET quotes, bid/offer and symbol information ====

    Private ReadOnly arrQuoteField() As String = {"symbol", "market", "sector", "prior", "open", "high", "low", "last", "change", "percent", "volume", "value", "last_update"}

    ' Quotes (fields as arrQuoteField) of the stocks strWhere picks and orders from tbl_stock s; with blnIsFin also last year's EPS, P/E, book value, P/BV.
    Private Function QuoteList(ByVal strWhere As String, ByVal blnIsFin As Boolean, ByVal ParamArray args() As Object) As List(Of String())
        Return GetList("PRS", "select s.symbol, s.market, s.sector, s.prior, s.open, s.high, s.low, s.last, s.last-s.prior, round((s.last-s.prior)*100/s.prior,2), s.volume, s.value, s.last_update" &
            If(blnIsFin, ", f.eps, round(s.last/f.eps,2), f.book_value, round(s.last/f.book_value,2) from tbl_stock s left join " & strDB_PSIMS_NAME & ".tbl_financial f on f.symbol=s.symbol and f.quarter=0 and f.year=(select max(year) from " & strDB_PSIMS_NAME & ".tbl_financial where symbol=s.symbol and quarter=0)", " from tbl_stock s") &
            " where " & strWhere, args)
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
        Dim lst = GetList(clsPsims, "PSIMS", "select @p0, max(name_en), max(name_th) from tbl_company where symbol=@p0", strSymbol)
        lst.AddRange(GetList(clsPrs, "PRS", "select level, max(if(side='B',volume,null)), max(if(side='B',price,null)), max(if(side='S',price,null)), max(if(side='S',volume,null)) from tbl_bid_offer where symbol=@p0 and level<=@p1 group by level order by level", strSymbol, If(blnIsTenLevel AndAlso bSupportBidOfferSet10Spread, 10, 3)))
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
        Return GetRows(db, "PRS", "select i.symbol, i.last, i.last-i.prior, round((i.last-i.prior)*100/i.prior,2), i.high, i.low, i.volume, i.value, sum(s.last>s.prior), sum(s.last<s.prior), sum(s.last=s.prior) from tbl_index i left join tbl_stock s on s.market=i.symbol where i.symbol=@p0 group by i.symbol", strMarket)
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
        Return GetRows(clsPrs, "PRS", "select sec_type from tbl_stock where symbol=@p0", strSymbol)
    End Function

    ' Symbols starting with strPrefix.
    Public Function GetDictSymbol(ByVal strPrefix As String, ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Return GetRows(m_clsTmp_mysql, "PRS", "select symbol, market, sec_type from tbl_stock where symbol like concat(@p0,'%') order by symbol", strPrefix)
    End Function

    Public Function GetSymbolTORU_2016(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Return GetRows(m_clsTmp_mysql, "AFET", "select symbol from tbl_symbol_toru order by symbol")
    End Function

    Public Function GetDefaultSymbol() As String
        Return GetRows("PRS", "select symbol from tbl_default_symbol order by seq")
    End Function

    ' The warrants on the underlying symbols of the Param, with their quotes and terms.
    Public Function GetWarrant(ByVal vValue() As String, ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL, ByVal clsMySQLPSIMS As TorneRel.Libraries.Database.MySQL) As String
        Return GetRows(m_clsTmp_mysql, "PRS", "select w.symbol, w.underlying, s.last, s.last-s.prior, s.volume, w.exercise_price, w.exercise_ratio, w.expire_date, u.last from tbl_warrant w left join tbl_stock s on s.symbol=w.symbol left join tbl_stock u on u.symbol=w.underlying where find_in_set(w.underlying,@p0) order by w.symbol", String.Join(",", vValue))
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

    ' ==== SET indices, sectors, impact and world markets ====

    Private Const IndexChgCols As String = "symbol,prior,last,last-prior,round((last-prior)*100/prior,2)"
    Private Const IndexCols As String = IndexChgCols & ",open,high,low,volume,value"

    ' A query over tbl_index i, kept to the main indices in the order of the settings.
    Private Function MainIndexRows(ByVal strSql As String, ByVal ParamArray args() As Object) As String
        Return GetRows("PRS", strSql & " where i.symbol in (" & strMainIndex & ") order by field(i.symbol," & strMainIndex & ")", args)
    End Function

    ' Impact of each member of index @p0 (stocks whose market, sector or industry it is, or listed in tbl_index_member), in index points:
    ' (last - prior) * listed_share * index prior / the members' prior market value.
    Private Function ImpactSql(ByVal strSelect As String, ByVal strTail As String) As String
        Const MemberWhere As String = "(@p0 in (s.market,s.sector,s.industry) or s.symbol in (select symbol from tbl_index_member where index_symbol=@p0))"
        Return "select " & strSelect & " from (select s.symbol,s.sector,(s.last-s.prior)*s.listed_share*i.prior/t.mv impact from tbl_stock s " &
            "join tbl_index i on i.symbol=@p0 join (select sum(s.prior*s.listed_share) mv from tbl_stock s where " & MemberWhere & ") t " &
            "where " & MemberWhere & ") x " & strTail
    End Function

    ' Index rows of the sectors or industries (strCol) of the stocks whose strFilterCol is strValue ("" for all).
    Private Function GroupIndexRows(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strCol As String, ByVal strFilterCol As String, ByVal strValue As String) As String
        Return GetRows(db, "PRS", "select " & IndexCols & " from tbl_index where symbol in (select " & strCol & " from tbl_stock where @p0 in (''," & strFilterCol & ")) order by 1", strValue)
    End Function

    ' Per sector or industry: stocks, advancing, declining, unchanged, volume, value.
    Private Function StockSummary(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strCol As String) As String
        Return GetRows(db, "PRS", "select " & strCol & ",count(*),sum(last>prior),sum(last<prior),sum(last=prior),sum(volume),sum(value) from tbl_stock group by 1 order by 1")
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
        Return GetRows(clsPrsL1, "PRS", ImpactSql("symbol,round(impact,2)", "where symbol=@p1"), "SET", strSymbol)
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

    ' ==== Market status, trading calendar, symbol lists and trade summaries ====

    ' Open of the first day, highest high, lowest low and close of the last day of the daily rows grouped.
    Private Const BarCols As String = "substring_index(group_concat(open order by trade_date),',',1),max(high),min(low),substring_index(group_concat(close order by trade_date desc),',',1)"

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
        Return GetRows("PRS", "select year(trade_date),quarter(trade_date)," & BarCols & ",sum(volume),sum(value) from tbl_daily_price where symbol=@p0 " &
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

    ' ==== Rankings and most active ====

    ' Stocks of a market and security type ("" for any), ranked by value, volume, gainer or loser; rows as GetPriceSET.
    Public Function GetMostActiveSET(ByVal strMarket As String, ByVal strMeasure As String, ByVal intTop As Integer, ByVal Key As String, ByVal strSecType As String, ByVal blnParam5 As Boolean) As String
        Dim strOrder As String
        Select Case strMeasure.ToLower
            Case "volume" : strOrder = "11 desc"
            Case "gainer" : strOrder = "10 desc"
            Case "loser" : strOrder = "(s.last-s.prior)/s.prior is null, 10"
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
        Return GetRows("PRS", "select d.symbol, d.xd_date, d.dps, s.last, round(d.dps*100/s.last,2) from " & strDB_PSIMS_NAME & ".tbl_dividend d join tbl_stock s on s.symbol=d.symbol where d.xd_date>=curdate() order by 5 desc, 1 limit @p0", intTop)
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

    Private Const Prev5NVDRDatesSql As String = "select distinct trade_date from tbl_nvdr_trade order by trade_date desc limit 5"

    ' NVDR trades summed by symbol: buy value, sell value, net, total; args(0) is the number of rows.
    Private Function NVDRRanking(ByVal strWhere As String, ByVal strOrder As String, ByVal ParamArray args() As Object) As String
        Return GetRows("PRS", "select symbol, sum(buy_value), sum(sell_value), sum(buy_value-sell_value), sum(buy_value+sell_value) from tbl_nvdr_trade where " & strWhere & " group by symbol order by " & strOrder & ", 1 limit @p0", args)
    End Function

    ' A day's NVDR trades ranked by total value.
    Public Function GetNDVRTradeValueRanking(ByVal strDate As String, ByVal intTop As Integer) As String
        Return NVDRRanking("trade_date=@p1", "5 desc", intTop, strDate)
    End Function

    Public Function GetDateTimeStampPrev5NDVRTradeValueRanking() As String
        Return GetRows("PRS", Prev5NVDRDatesSql)
    End Function

    ' Net NVDR buying (or selling, for "sell") summed over the previous five trading days or from strFrom to strTo.
    Public Function GetAccumulateNVDRRanking(ByVal strSide As String, ByVal intTop As Integer, ByVal strPeriod As String, ByVal strFrom As String, ByVal strTo As String, ByVal strParam5 As String) As String
        Return NVDRRanking(If(strPeriod = "previous", "trade_date>=(select min(trade_date) from (" & Prev5NVDRDatesSql & ") x)", "trade_date between @p1 and @p2"), If(strSide.ToLower = "sell", "4", "4 desc"), intTop, strFrom, strTo)
    End Function

    ' NVDR average buying and selling cost and net volume of a symbol from strFrom to strTo.
    Public Function GetNVDRCostAvgAnalysis(ByVal strSymbol As String, ByVal strFrom As String, ByVal strTo As String, ByVal strParam3 As String, ByVal strParam4 As String) As String
        Return GetRows("PRS", "select symbol, round(sum(buy_value)/sum(buy_volume),2), round(sum(sell_value)/sum(sell_volume),2), sum(buy_volume-sell_volume) from tbl_nvdr_trade where symbol=@p0 and trade_date between @p1 and @p2 group by symbol", strSymbol, strFrom, strTo)
    End Function

    ' ==== TFEX and AFET derivatives ====

    ' Quotes of the listed series, in the order asked.
    Private Function Quote(ByVal strDB As String, ByVal strSymbols As String) As String
        Return GetRows(strDB, "select symbol, prior, open, high, low, last, last - prior, round((last - prior) * 100 / prior, 2), settle, volume, oi, last_update from tbl_series where find_in_set(symbol, @p0) order by find_in_set(symbol, @p0)", strSymbols)
    End Function

    Private Function BidOffer(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strDB As String, ByVal strSymbol As String, ByVal intLevels As Integer) As String
        Return GetRows(db, strDB, "select side, level, price, volume from tbl_bid_offer where symbol = @p0 and level <= @p1 order by side, level", strSymbol, intLevels)
    End Function

    ' The underlying index's or stock's symbol, last price and change.
    Private Function UnderlyingQuote(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strSymbol As String) As List(Of String())
        Return GetList(db, "PRS", "select symbol, last, last - prior from tbl_index where symbol = @p0 union all select symbol, last, last - prior from tbl_stock where symbol = @p0", strSymbol)
    End Function

    ' The 20 most active series (of TFEX, live ones) by volume, or as asked by OI, GAIN or LOSS.
    Private Function MostActive(ByVal strDB As String, ByVal strSort As String) As String
        Return GetRows(strDB, "select symbol, last, last - prior, round((last - prior) * 100 / prior, 2), volume, oi from tbl_series" & If(strDB = "TFEX", " where expire_date >= curdate()", "") & " order by case @p0 when 'OI' then oi when 'GAIN' then (last - prior) / prior when 'LOSS' then (prior - last) / prior else volume end desc, symbol limit 20", UCase(strSort))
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
        Dim lst = GetList(clsTFEXL1, "TFEX", "select underlying from tbl_series where symbol = @p0", strSymbol)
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
        Return GetRows(m_mySql, "TFEX", "select trade_date, open, high, low, close, volume, oi from tbl_daily_price where symbol = @p0 order by trade_date desc limit @p1", strSymbol, CInt(strDays))
    End Function

    ' Calls and puts of an underlying side by side, by expiry and strike.
    Public Function GetTFEXPriceOption(ByVal strUnderlying As String) As String
        Return GetRows("TFEX", "select c.expire_date, c.strike, c.symbol, c.last, c.volume, c.oi, p.symbol, p.last, p.volume, p.oi from tbl_series c join tbl_series p on p.underlying = c.underlying and p.expire_date = c.expire_date and p.strike = c.strike and p.series_type = 'P' where c.series_type = 'C' and c.underlying = @p0 and c.expire_date >= curdate() order by c.expire_date, c.strike", strUnderlying)
    End Function

    ' Each pair of an underlying's futures, near and far, with the spread between their last prices.
    Public Function GetCombinationSeries(ByVal strUnderlying As String) As String
        Return GetRows("TFEX", "select a.symbol, b.symbol, a.last, b.last, b.last - a.last from tbl_series a join tbl_series b on b.underlying = a.underlying and b.series_type = 'F' and b.expire_date > a.expire_date where a.series_type = 'F' and a.underlying = @p0 and a.expire_date >= curdate() order by a.expire_date, b.expire_date", strUnderlying)
    End Function

    ' An underlying's futures against its last price: days to expiry, basis and basis in percent.
    Public Function GetFuturesAnalysis(ByVal strUnderlying As String) As String
        Dim lst = UnderlyingQuote(Nothing, strUnderlying)
        If lst.Count = 0 Then Return ""
        Return GetRows("TFEX", "select symbol, expire_date, datediff(expire_date, curdate()), last, @p1, last - @p1, round((last - @p1) * 100 / @p1, 2) from tbl_series where underlying = @p0 and series_type = 'F' and expire_date >= curdate() order by expire_date", strUnderlying, CDec(lst(0)(1)))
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
        Return GetIndexBoardMarketStatus()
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
        Return GetRows("TFEX", "select price, sum(volume)" & TradeWhere & SideTimeWhere & " group by price order by price desc", strSymbol, strDate, strDate, strSide, strFrom, strTo)
    End Function

    ' ==== Graphs, trade log and price analysis ====

    Private Const TradeWhere As String = " from tbl_trade_log where symbol=@p0 and date(trade_time) between @p1 and @p2"
    Private Const SideTimeWhere As String = " and (@p3 = '0' or side = @p3) and (@p4 = '' or time(trade_time) >= @p4) and (@p5 = '' or time(trade_time) <= @p5)"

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
        Dim lst = GetList("PRS", "select min(trade_date)," & BarCols & ",sum(volume) from tbl_daily_price where symbol=@p0 and trade_date between @p1 and @p2 group by " & k & " order by 1", strSymbol, strStart, strEnd)
        Dim q = If(blnFake, New List(Of String()), GetList("PRS", c & "stock where symbol=@p0 union all " & c & "index where symbol=@p0", strSymbol)), rnd As New Random, p As Double = 10 + rnd.Next(90)
        For Each b In If(blnFake, lst, New List(Of String()))
            Dim o = p
            p = Math.Round(p * (0.95 + rnd.NextDouble / 10), 2)
            b(1) = o : b(2) = Math.Max(o, p) : b(3) = Math.Min(o, p) : b(4) = p : b(5) = rnd.Next(1, 9999) * 100
            q.Clear() : q.Add({strSymbol, b(1), b(2), b(3), b(4), b(5), Now.ToString("yyyy-MM-dd HH:mm:ss")})
        Next
        Dim s = If(q.Count = 0, {"", ""}, {q(0)(6), JoinRows(q)})
        Return If(f(0), s(0), "") & "~" & If(f(1), s(1), "") & "~" & If(f(2), JoinRows(lst), "") & "~" & If(f(3), NewsList(strSymbol, 50, "", False, 3, ""), "")
    End Function

    Public Function GetGraphNormalData_ImproveCache(ByVal strSymbol As String, ByVal strStart As String, ByVal strEnd As String, ByVal strPeriod As String, ByVal strSector As String, ByVal strnumseq As String, ByVal strnumrecord As String, ByVal intGroup As Integer, ByVal blnIscharURL As Boolean, ByVal IsHTMLLastUpdated As Boolean, ByVal blnIsHTMLquoteData As Boolean, ByVal blnIsHTMLGraphData As Boolean, ByVal ParamArray rest() As Object) As String
        Return Graph(strSymbol, strStart, strEnd, strPeriod, {IsHTMLLastUpdated, blnIsHTMLquoteData, blnIsHTMLGraphData, CBool(rest(0))}, False)
    End Function

    Public Function GetGraphNormalData_ImproveCacheDummy(ByVal strSymbol As String, ByVal strStart As String, ByVal strEnd As String, ByVal strPeriod As String, ByVal strSector As String, ByVal strnumseq As String, ByVal strnumrecord As String, ByVal intGroup As Integer, ByVal blnIscharURL As Boolean, ByVal IsHTMLLastUpdated As Boolean, ByVal blnIsHTMLquoteData As Boolean, ByVal blnIsHTMLGraphData As Boolean, ByVal ParamArray rest() As Object) As String
        Return Graph(strSymbol, strStart, strEnd, strPeriod, {IsHTMLLastUpdated, blnIsHTMLquoteData, blnIsHTMLGraphData, CBool(rest(0))}, True)
    End Function

    ' Made-up daily graph of the last year.
    Public Function GetGraphNormalDummyData(ByVal strSymbol As String, ByVal strPeriod As String) As String
        Return Graph(strSymbol, Today.AddYears(-1).ToString("yyyy-MM-dd"), Today.ToString("yyyy-MM-dd"), strPeriod, {True, True, True, True}, True)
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

    ' Volume, buy volume and sell volume of the trades by strKey, highest first; strWhere narrows them further.
    Private Function SideSum(ByVal strKey As String, ByVal strWhere As String, ByVal ParamArray args() As Object) As String
        Return GetRows("PRS", "select " & strKey & " k,sum(volume),sum(if(side='B',volume,0)),sum(if(side='S',volume,0))" & TradeWhere & strWhere & " group by k order by k desc", args)
    End Function

    ' At each price on a day, of one side (B, S; "0" both), between two times ("" open-ended), as GetVolumeAtPriceTFEX reads them.
    Public Function GetVolumeAtPrice(ByVal Key As String, ByVal strSymbol As String, ByVal strDate As String, ByVal strSide As String, ByVal strFrom As String, ByVal strTo As String, ByVal intParam6 As Integer) As String
        Return SideSum("price", SideTimeWhere, strSymbol, strDate, strDate, strSide, strFrom, strTo)
    End Function

    ' By day between the dates asked.
    Public Function GetBuySellTrend(ByVal strSymbol As String, ByVal strFrom As String, ByVal strTo As String, ByVal ParamArray rest() As Object) As String
        Return SideSum("date(trade_time)", "", strSymbol, strFrom, strTo)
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

    ' Symbols whose volume on the date compares (strOp) to ratio times the five-day average volume, up to that day or the five before it.
    Public Function GetCompareAvgVol5(ByVal strDate As String, ByVal strRatio As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal blnIsBehindDate As Boolean, ByVal strOp As String) As String
        Return GetRows("PRS", "select symbol,volume,round(a,2),round(volume/a,2) from (select symbol,trade_date,volume,avg(volume) over (partition by symbol order by trade_date rows between " & If(blnIsBehindDate, "5 preceding and 1 preceding", "4 preceding and current row") & ") a from tbl_daily_price where trade_date<=@p0) t where trade_date=@p0 and volume" & SqlOp(strOp) & "@p1*a order by 1", strDate, Val(strRatio))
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

    ' ==== Technical scans and indicators ====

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

    ' ==== Fundamentals and financial analysis ====

    Private Const StatementCols As String = "revenue, net_profit, total_assets, total_liabilities, equity, eps, book_value"
    Private Const YearsWhere As String = "year between @p1 and @p2"

    ' year|quarter|strCols of symbol @p0's statements where strCond, oldest first.
    Private Function Fin(ByVal strCols As String, ByVal strCond As String, ByVal ParamArray args() As Object) As String
        Return GetRows("PSIMS", "select year, quarter, " & strCols & " from tbl_financial where symbol = @p0 and " & strCond & " order by year, quarter", args)
    End Function

    Private Function LastPrice(ByVal strSymbol As String) As Double
        Return Val(GetRows("PRS", "select last from tbl_stock where symbol = @p0", strSymbol))
    End Function

    ' The last intYears years' statements: whole years or quarters.
    Public Function GetShortFinancial(ByVal strSymbol As String, ByVal intYears As Integer, ByVal blnQuarter As Boolean) As String
        Return Fin(StatementCols, "(quarter > 0) = @p1 and year > (select max(year) from tbl_financial where symbol = @p0) - @p2", strSymbol, blnQuarter, intYears)
    End Function

    ' Statements from year|quarter to year|quarter (quarter 0: whole years).
    Public Function GetShortFinDetail(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strFromQuarter As String, ByVal strToYear As String, ByVal strToQuarter As String, ByVal Key As String) As String
        KeepLogUserInterestSymbol(Key, FeatureType.ShortFinancialAnalysis, strSymbol)
        Return Fin(StatementCols, "year * 10 + quarter between @p1 * 10 + @p2 and @p3 * 10 + @p4 and (quarter > 0) = (@p2 > 0)", strSymbol, strFromYear, strFromQuarter, strToYear, strToQuarter)
    End Function

    Public Function GetShortFinancialQuarter(ByVal strSymbol As String, ByVal strYear As String, ByVal strQuarter As String) As String
        Return Fin(StatementCols, "year = @p1 and quarter = @p2", strSymbol, strYear, strQuarter)
    End Function

    Public Function GetShortFinancialQuarterOfYear(ByVal strSymbol As String, ByVal strYear As String) As String
        Return Fin(StatementCols, "year = @p1 and quarter > 0", strSymbol, strYear)
    End Function

    ' A year's statement ("" = latest) with current price, P/E, P/BV, % net margin.
    Public Function GetFundamental(ByVal strSymbol As String, ByVal strYear As String) As String
        Return Fin(StatementCols & ", @p2, round(@p2 / eps, 2), round(@p2 / book_value, 2), round(net_profit * 100 / revenue, 2)", "quarter = 0 and year = ifnull(nullif(@p1, ''), (select max(year) from tbl_financial where symbol = @p0 and quarter = 0))", strSymbol, strYear, LastPrice(strSymbol))
    End Function

    Public Function GetFundamentalInformation(ByVal strSymbol As String) As String
        Return GetFundamental(strSymbol, "")
    End Function

    Public Function GetNetProfit(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return Fin("net_profit", YearsWhere, strSymbol, strFromYear, strToYear)
    End Function

    Public Function GetNetProfit_FiscalYearEnd_4_2_5_Up(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return GetNetProfit_Support_FiscalYearEnd(strSymbol, strFromYear, strToYear)
    End Function

    ' Net profit with the company's fiscal year end.
    Public Function GetNetProfit_Support_FiscalYearEnd(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return Fin("net_profit, (select fiscal_year_end from tbl_company where symbol = @p0)", YearsWhere, strSymbol, strFromYear, strToYear)
    End Function

    Public Function GetRevenue(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return Fin("revenue", YearsWhere, strSymbol, strFromYear, strToYear)
    End Function

    Public Function GetPercentNetProfitMargin(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return Fin("revenue, net_profit, round(net_profit * 100 / revenue, 2)", YearsWhere, strSymbol, strFromYear, strToYear)
    End Function

    ' ROE %, ROA %, debt to equity and % net profit margin of a statement.
    Public Function GetFundamentalStatusValue(ByVal strSymbol As String, ByVal strYear As String, ByVal strQuarter As String) As String
        Return Fin("round(net_profit * 100 / equity, 2), round(net_profit * 100 / total_assets, 2), round(total_liabilities / equity, 2), round(net_profit * 100 / revenue, 2)", "year = @p1 and quarter = @p2", strSymbol, strYear, strQuarter)
    End Function

    Public Function GetFundamentalStatusDetail(ByVal strCode As String) As String
        Return GetRows("PSIMS", "select code, detail from tbl_fundamental_status where code = @p0", strCode)
    End Function

    ' Each dividend of the years asked: year|XD date|per share|% payout of the year's EPS.
    Public Function GetDividendAnalysisNew(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As String
        Return GetRows("PSIMS", "select d.year, xd_date, dps, round(dps * 100 / eps, 2) from tbl_dividend d left join tbl_financial f on f.symbol = d.symbol and f.year = d.year and quarter = 0 where d.symbol = @p0 and d.year between @p1 and @p2 order by xd_date", strSymbol, strFromYear, strToYear)
    End Function

    Public Function GetOpenForm56(ByVal strSymbol As String) As String
        Return GetRows("PSIMS", "select year, url from tbl_form56 where symbol = @p0 order by year desc", strSymbol)
    End Function

    Public Function Get246Data(ByVal strSymbol As String, ByVal strFromDate As String, ByVal strToDate As String) As String
        Return GetRows("PSIMS", "select report_date, holder, action, percent from tbl_form246 where symbol = @p0 and report_date between @p1 and @p2 order by report_date", strSymbol, strFromDate, strToDate)
    End Function

    Public Function GetDetailForecast(ByVal strSymbol As String, ByVal strYear As String) As String
        Return GetRows("PSIMS", "select broker, eps, target_price from tbl_forecast where symbol = @p0 and year = @p1 order by broker", strSymbol, strYear)
    End Function

    ' F-Score and G-Score from a year on: of whole years, or of quarters.
    Public Function GetFGScore(ByVal strSymbol As String, ByVal strFromYear As String, ByVal blnQuarter As Boolean) As String
        Return GetRows("PSIMS", "select year, quarter, f_score, g_score from tbl_fg_score where symbol = @p0 and year >= @p1 and (quarter > 0) = @p2 order by year, quarter", strSymbol, strFromYear, blnQuarter)
    End Function

    ' {year, year-end close, P/E, P/BV} of each whole year in the range with a statement and a price; NaN where EPS or book value is missing or 0.
    Private Function PePbvYears(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String) As List(Of Double())
        Dim dicClose As New Dictionary(Of String, Double)
        For Each r In GetList("PRS", "select year(trade_date), close from tbl_daily_price where symbol = @p0 and trade_date in (select max(trade_date) from tbl_daily_price where symbol = @p0 group by year(trade_date))", strSymbol)
            dicClose(r(0)) = r(1)
        Next
        Dim lst As New List(Of Double())
        For Each r In GetList("PSIMS", "select year, eps, book_value from tbl_financial where symbol = @p0 and quarter = 0 and " & YearsWhere, strSymbol, strFromYear, strToYear)
            Dim c As Double
            If dicClose.TryGetValue(r(0), c) Then lst.Add({r(0), c, If(Val(r(1)) = 0, Double.NaN, c / Val(r(1))), If(Val(r(2)) = 0, Double.NaN, c / Val(r(2)))})
        Next
        Return lst
    End Function

    ' Column i's min, average - SD, average, average + SD, max (over the years that have it), and last value * dblRate.
    Private Function Zone(ByVal lst As List(Of Double()), ByVal i As Integer, ByVal dblRate As Double) As Double()
        Dim v = lst.ConvertAll(Function(r) r(i)).FindAll(Function(x) Not Double.IsNaN(x))
        If v.Count = 0 Then v.Add(Double.NaN)
        Dim dblAvg = System.Linq.Enumerable.Average(v)
        Dim dblSd = Math.Sqrt(System.Linq.Enumerable.Average(v.ConvertAll(Function(x) (x - dblAvg) ^ 2)))
        Return {System.Linq.Enumerable.Min(v), dblAvg - dblSd, dblAvg, dblAvg + dblSd, System.Linq.Enumerable.Max(v), lst(lst.Count - 1)(i) * dblRate}
    End Function

    ' NaN is left empty.
    Private Function JoinD(ByVal d() As Double) As String
        Return String.Join("|", Array.ConvertAll(d, Function(x) If(Double.IsNaN(x), "", CStr(Math.Round(x, 2)))))
    End Function

    ' year|close|P/E|P/BV of each year, then AVG|average P/E|average P/BV.
    Public Function GetPePbvAvgAnalysis(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String, ByVal strUnused As String) As String
        Dim lst = PePbvYears(strSymbol, strFromYear, strToYear)
        If lst.Count = 0 Then Return ""
        Return String.Join("^", lst.ConvertAll(AddressOf JoinD)) & "^AVG|" & JoinD({Zone(lst, 2, 0)(2), Zone(lst, 3, 0)(2)})
    End Function

    ' PE|zone^PBV|zone over the years, the last at the current price.
    Public Function GetPE_PBVZoneNew(ByVal strSymbol As String, ByVal strFromYear As String, ByVal strToYear As String, ByVal strUnused3 As String, ByVal strUnused4 As String, ByVal strUnused5 As String) As String
        Dim lst = PePbvYears(strSymbol, strFromYear, strToYear)
        If lst.Count = 0 Then Return ""
        Dim dblRate As Double = LastPrice(strSymbol) / lst(lst.Count - 1)(1)
        Return "PE|" & JoinD(Zone(lst, 2, dblRate)) & "^PBV|" & JoinD(Zone(lst, 3, dblRate))
    End Function

    ' ==== Mutual funds ====

    Public strFundFactSheetUrl As String

    Public Function GetFundBrokerList(ByVal db As TorneRel.Libraries.Database.MySQL) As String
        Return GetRows(db, "PSIMS", "select distinct broker from tbl_fund order by broker")
    End Function

    Public Function GetFundCategory(ByVal db As TorneRel.Libraries.Database.MySQL) As String
        Return GetRows(db, "PSIMS", "select distinct category from tbl_fund order by category")
    End Function

    ' A fund's NAV by date from strFromDate ("" for all); only the newest when blnUpdate.
    Public Function GetPriceFundAdvance(ByVal strFund As String, ByVal strFromDate As String, ByVal blnUpdate As Boolean) As String
        Return GetRows("PSIMS", "select nav_date, nav from tbl_fund_nav n where fund_code = @p0 and (@p1 = '' or nav_date >= @p1) and (not @p2 or nav_date = (select max(nav_date) from tbl_fund_nav where fund_code = n.fund_code)) order by nav_date", strFund, strFromDate, blnUpdate)
    End Function

    Public Function GetPriceFundNormal(ByVal strFund As String, ByVal blnUpdate As Boolean) As String
        Return GetPriceFundAdvance(strFund, "", blnUpdate)
    End Function

    ' Funds of a category by their return in percent from the first to the last NAV from strFromDate to strToDate,
    ' highest first. The fourth field is taken and not used: nothing in Service.vb says what it means.
    Public Function GetFundRanking(ByVal strCategory As String, ByVal strFromDate As String, ByVal strToDate As String, ByVal strParam3 As String) As String
        Return GetRows("PSIMS", "select f.fund_code, f.name, round((e.nav / s.nav - 1) * 100, 2) r from tbl_fund f " &
            "join tbl_fund_nav s on s.fund_code = f.fund_code and s.nav_date = (select min(nav_date) from tbl_fund_nav where fund_code = f.fund_code and nav_date between @p1 and @p2) " &
            "join tbl_fund_nav e on e.fund_code = f.fund_code and e.nav_date = (select max(nav_date) from tbl_fund_nav where fund_code = f.fund_code and nav_date between @p1 and @p2) " &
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

    ' ==== Templates and HTML5 layouts ====

    Public Function GetUploadDownloadTemplate(ByVal strUserId As String, ByVal strType As String, ByVal strName As String) As String
        Return GetRows("HTML5", "select template_type, template_name, template_data, update_time from tbl_template where user_id = @p0 and (@p1 = '' or template_type = @p1) and (@p2 = '' or template_name = @p2) order by template_type, template_name", strUserId, strType, strName)
    End Function

    Public Function AddTemplate(ByVal strTemplate As String) As String
        Return ExecSql("HTML5", "insert ignore into tbl_template (user_id, template_type, template_name, template_data, update_time) values (@p0, @p1, @p2, @p3, now())", Split(strTemplate, ",", 4))
    End Function

    Public Function EditTemplate(ByVal strTemplate As String) As String
        Return ExecSql("HTML5", "update tbl_template set template_data = @p3, update_time = now() where user_id = @p0 and template_type = @p1 and template_name = @p2", Split(strTemplate, ",", 4))
    End Function

    Public Function DeleteTemplate(ByVal strTemplate As String) As String
        Return ExecSql("HTML5", "delete from tbl_template where user_id = @p0 and template_type = @p1 and template_name = @p2", Split(strTemplate, ",", 4))
    End Function

    ' A user's own (customized) template, of any type, with its start-up windows.
    Public Function DeleteCustomizeTemplate(ByVal strUserId As String, ByVal strName As String) As String
        DeleteCustomizeTemplateWindowStartUp(strUserId, strName)
        Return ExecSql("HTML5", "delete from tbl_template where user_id = @p0 and template_name = @p1", strUserId, strName)
    End Function

    ' One of a user's HTML5 settings; strColumn is a column name of this class's own choosing.
    Private Function SetHtml5User(ByVal strColumn As String, ByVal strUserId As String, ByVal strValue As String) As String
        Return ExecSql("HTML5", "insert into tbl_html5_user (user_id, " & strColumn & ") values (@p0, @p1) on duplicate key update " & strColumn & " = @p1", strUserId, strValue)
    End Function

    Private Function GetHtml5User(ByVal strColumn As String, ByVal strUserId As String) As String
        Return GetRows("HTML5", "select " & strColumn & " from tbl_html5_user where user_id = @p0", strUserId)
    End Function

    ' The user's HTML5 template, and whether the set flow is on (Y or N).
    Public Function SetTemplateHTML5(ByVal strUserId As String, ByVal strTemplate As String, ByVal strSetFlow As String) As String
        Return ExecSql("HTML5", "insert into tbl_html5_user (user_id, template, set_flow) values (@p0, @p1, @p2) on duplicate key update template = @p1, set_flow = @p2", strUserId, strTemplate, strSetFlow)
    End Function

    Public Function GetHtml5UserTemplate(ByVal strUserId As String) As String
        Return GetHtml5User("template", strUserId)
    End Function

    Public Function GetHTML5SetFlow(ByVal strUserId As String) As String
        Return GetHtml5User("set_flow", strUserId)
    End Function

    Public Function SetHtml5GeneralConfig(ByVal strUserId As String, ByVal strConfig As String) As String
        Return SetHtml5User("general_config", strUserId, strConfig)
    End Function

    Public Function GetHtml5GeneralConfig(ByVal strUserId As String) As String
        Return GetHtml5User("general_config", strUserId)
    End Function

    ' The name of the standard template the user works with.
    Public Function SetHtml5StandardTemplate(ByVal strUserId As String, ByVal strName As String) As String
        Return SetHtml5User("standard_template", strUserId, strName)
    End Function

    Public Function GetHtml5StandardTemplate(ByVal strUserId As String) As String
        Return GetHtml5User("standard_template", strUserId)
    End Function

    Public Function SetCustomizeTemplateWindowStartUp(ByVal strUserId As String, ByVal strTemplate As String, ByVal strWindowId As String, ByVal strWindowType As String, ByVal strConfig As String) As String
        Return ExecSql("HTML5", "replace into tbl_startup_window (user_id, template_name, window_id, window_type, window_config) values (@p0, @p1, @p2, @p3, @p4)", strUserId, strTemplate, strWindowId, strWindowType, strConfig)
    End Function

    Public Function GetCustomizeTemplateWindowStartUp(ByVal strUserId As String) As String
        Return GetRows("HTML5", "select template_name, window_id, window_type, window_config from tbl_startup_window where user_id = @p0 order by template_name, window_id", strUserId)
    End Function

    ' The start-up windows of one of the user's templates.
    Public Function DeleteCustomizeTemplateWindowStartUp(ByVal strUserId As String, ByVal strTemplate As String) As String
        Return ExecSql("HTML5", "delete from tbl_startup_window where user_id = @p0 and template_name = @p1", strUserId, strTemplate)
    End Function

    ' One window, from the start-up of every template of the user.
    Public Function DeleteCustomizeTemplateWindow(ByVal strUserId As String, ByVal strWindowId As String) As String
        Return ExecSql("HTML5", "delete from tbl_startup_window where user_id = @p0 and window_id = @p1", strUserId, strWindowId)
    End Function

    ' ==== Smart alerts, message box, usage logs and data feeds ====

    ' Host of the Cassandra log store.
    Public strCassandraIP As String

    Private Const ALERT As String = "select symbol, message, alert_time from tbl_smart_alert where user_id = @p0"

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

    ' ==== Trade line orders ====

    ' A trade line order: an order on a symbol sent when the price crosses the line from (start_date, start_price) to
    ' (end_date, end_price), until expire_date. Its status is NEW, SENT, CANCEL, EXPIRED or what 0007 sets.
    Public Function SaveNewTradeLineOrder(ByVal strUserId As String, ByVal strAccountNo As String, ByVal strSymbol As String, ByVal strSide As String, ByVal strVolume As String, ByVal strStartDate As String, ByVal strStartPrice As String, ByVal strEndDate As String, ByVal strEndPrice As String, ByVal strExpireDate As String) As String
        Return ExecSql("NEWCUSTOMER", "insert into tbl_trade_line_order (user_id, account_no, symbol, side, volume, start_date, start_price, end_date, end_price, expire_date, status) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, 'NEW')",
                       strUserId, strAccountNo, strSymbol, strSide, strVolume, strStartDate, strStartPrice, strEndDate, strEndPrice, strExpireDate)
    End Function

    ' The user's orders, of one symbol or, when it is "", of all.
    Public Function GetTradeLineOrderByUserId(ByVal strUserId As String, ByVal strSymbol As String) As String
        Return GetRows("NEWCUSTOMER", "select * from tbl_trade_line_order where user_id = @p0 and (@p1 = '' or symbol = @p1) order by order_id", strUserId, strSymbol)
    End Function

    ' Each of the user's orders with its status.
    Public Function GetTradeLineOrderStatus(ByVal strUserId As String) As String
        Return GetRows("NEWCUSTOMER", "select order_id, status from tbl_trade_line_order where user_id = @p0 order by order_id", strUserId)
    End Function

    Public Function SaveTradeLineOrderStatus(ByVal strUserId As String, ByVal strOrderId As String, ByVal strStatus As String) As String
        Return ExecSql("NEWCUSTOMER", "update tbl_trade_line_order set status = @p2 where user_id = @p0 and order_id = @p1", strUserId, strOrderId, strStatus)
    End Function

    Public Function SaveSendTradeLineOrder(ByVal strUserId As String, ByVal strOrderId As String) As String
        Return SaveTradeLineOrderStatus(strUserId, strOrderId, "SENT")
    End Function

    Public Function CancelTradeLineOrder(ByVal strUserId As String, ByVal strOrderId As String) As String
        Return SaveTradeLineOrderStatus(strUserId, strOrderId, "CANCEL")
    End Function

    Public Function SaveExpriedTradeLineOrder(ByVal strUserId As String, ByVal strOrderId As String) As String
        Return SaveTradeLineOrderStatus(strUserId, strOrderId, "EXPIRED")
    End Function

    Public Function DeleteTradeLineOrder(ByVal strUserId As String, ByVal strOrderId As String) As String
        Return ExecSql("NEWCUSTOMER", "delete from tbl_trade_line_order where user_id = @p0 and order_id = @p1", strUserId, strOrderId)
    End Function

    Public Function KeepLogTradeLineOrderAcceptTerms(ByVal strUserId As String, ByVal strAccept As String) As String
        Return LogRow("tbl_log_trade_line_accept_terms", "user_id, accept_flag", strUserId, strAccept)
    End Function

End Class
