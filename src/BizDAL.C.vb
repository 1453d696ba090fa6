Partial Public Class BizDAL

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

    ' The user's i2Trade accounts (broker, account, type) while the subscription runs; "%" matches any.
    Private Function I2TradeAccounts(ByVal strUserId As String, ByVal strBroker As String, ByVal strType As String, ByVal strAccount As String) As List(Of String())
        Return GetList("NEWCUSTOMER", "select broker_id, account_no, account_type from tbl_i2trade_account join tbl_user using (user_id) where user_id = @p0 and broker_id like @p1 and account_type like @p2 and account_no like @p3 and expire_date >= curdate() order by account_no", strUserId, strBroker, strType, strAccount)
    End Function

    Public Function GetUserAccount_i2Trade(ByVal strUserId As String) As String
        Return JoinRows(I2TradeAccounts(strUserId, "%", "%", "%"))
    End Function

    Public Function GetUserAccount_i2Trade_Real(ByVal strUserId As String, ByVal strBroker As String) As String
        Return JoinRows(I2TradeAccounts(strUserId, strBroker, "REAL", "%"))
    End Function

    Public Function GetUserAccounti2TradeNew(ByVal strUserId As String, ByVal strBroker As String) As String
        Return JoinRows(I2TradeAccounts(strUserId, strBroker, "%", "%"))
    End Function

    Public Function GetAuthen_i2Trade_ForLaunch(ByVal strUserId As String, ByVal strAccount As String) As String
        Return CStr(I2TradeAccounts(strUserId, "%", "%", strAccount).Count)
    End Function

    Public Function VertifyHTML5i2Trade(ByVal strUserId As String) As String
        Return CStr(I2TradeAccounts(strUserId, "%", "%", "%").Count)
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

End Class
