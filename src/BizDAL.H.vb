Partial Public Class BizDAL

    Public Function CheckTradingDay() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetAllMarketCode(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetAtoAtcTime() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetAtoAtcTime_old() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBlockTradeSummary() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetIndexBoardMarketStatus() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetIndexBoardMarketStatusByMarketType(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetIndexBoardRefStatus() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetIndexBoardRefStatusByMarketType(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMarketInfo_SmartPhone(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMarketInfo_Symbols_SmartPhone() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPutThroughSummary() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSourcesSymbol() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetStatusMarketSetAndTfex() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetStockQuarter(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSupportSymbolPrefix(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSymBolSetTfex() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSymbolHoliday(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSymbolPrefixForSmartData() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradeReportSummary(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradingHours() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradingHours_old() As String
        Throw New NotImplementedException()
    End Function

End Class
