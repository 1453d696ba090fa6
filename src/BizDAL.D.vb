Partial Public Class BizDAL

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
        Dim strNow As String = ""
        Try
            strNow = GetCurrentDateTime()
        Catch ex As Exception
            DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
        End Try
        Return String.Join("~", strNow, GetBrokerList(), GetProductServices(), GetInitialMobileConfig(vValue(0)))
    End Function

End Class
