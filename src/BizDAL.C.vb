Partial Public Class BizDAL

    Public Function CheckRemindUserExpired(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function CheckSSO(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function CheckSessionWebID(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function CheckStampLastAccess(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function CheckStampLastAccessSmartCloud(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function CheckTakeOverSmartPortalWitheFinMobile(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetAuthen_i2Trade_ForLaunch(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNickNameAndFullName_i2Trade_Forlaunch(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetUserAccount_i2Trade(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetUserAccount_i2Trade_Real(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetUserAccounti2TradeNew(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function LogoutFormeFinSmartPortal(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function LogouteFinApp(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SetHtml5IdentificationUserId(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SetSessionForTakeOver(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function StampSessionLogUser(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal blnParam3 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function StampSessionLogUserSmartCloud(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function VerifyeFinAppUser(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function VertifyHTML5i2Trade(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
