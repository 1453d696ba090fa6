Partial Public Class BizDAL

    Public Function Get246Data(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDetailForecast(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDividendAnalysisNew(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFGScore(ByVal strParam0 As String, ByVal strParam1 As String, ByVal blnParam2 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundamental(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundamentalInformation(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundamentalStatusDetail(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundamentalStatusValue(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNetProfit(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNetProfit_FiscalYearEnd_4_2_5_Up(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNetProfit_Support_FiscalYearEnd(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetOpenForm56(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPE_PBVZoneNew(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPePbvAvgAnalysis(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPercentNetProfitMargin(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetRevenue(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetShortFinDetail(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal Key As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetShortFinancial(ByVal strParam0 As String, ByVal intParam1 As Integer, ByVal blnParam2 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetShortFinancialQuarter(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetShortFinancialQuarterOfYear(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
