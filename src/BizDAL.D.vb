Partial Public Class BizDAL

    Public Function GetAuthorization(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetAuthorizationBySubscribe(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBrokerAdminService() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBrokerList() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBrokerListeFinanceThaiApp(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBrokerMessages(ByVal strParam0 As String, ByVal strParam1 As String, ByVal blnParam2 As Boolean, ByVal strParam3 As String, ByVal strParam4 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetConfigTitle(ByVal strParam0 As String, ByVal blnParam1 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetConfigTitleBySubscribe(ByVal strParam0 As String, ByVal blnParam1 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFeatureTypeHtml5(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetGroupConfigAuthen(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetGroupConfigAuthenBySubScribe(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetInitialDataNew(ByVal vValue0 As String()) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetInitialMobileConfig(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLauncherConfigStockPickUp(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetParamPermission(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetProductServices() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetQuickLinkTab(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetQuickMenuByQuickId(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTimeConfigeFinSmartCloud(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetUserPermission(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal objParam5 As TypeConcurrent, ByVal blnParam6 As Boolean, ByVal blnParam7 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetUserPermissionNew(ByVal vValue0 As String()) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetUserPermissionSmartCloud(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetVersionAppDeploy(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GeteFinAppRefreshNewsTime(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SetFlagKETrade(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SetValueAutorun(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
