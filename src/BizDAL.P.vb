Partial Public Class BizDAL

    Public Function EfinStockPickUpLog(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function ExcuteLogs() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetAlertSettingMemo() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDataToday(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLogUserUsageFeatureToJenkins(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLogUserUsageGraphUsingIndicatorToJenkins(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMasterTable() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSmartAlert(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSmartAlertDetail(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSmartAlertEmail(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function InsertAcceptedTradeDiscliamer(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function InsertLogHorizontalTrade(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String, ByVal strParam7 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function InsertLogToCassandra() As String
        Throw New NotImplementedException()
    End Function

    Public Function KeepLogGraphUsingIndicator(ByVal strParam0 As String, ByVal Key As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function KeepLogSendOrder(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SendMessageBox(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String, ByVal strParam7 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SendMessageBoxForiOS(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SettingSmartAlertEmail(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
