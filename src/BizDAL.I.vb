Partial Public Class BizDAL

    Public Function GetAccumulateNVDRRanking(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDateTimeStampPrev5NDVRTradeValueRanking() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundamentalGradeRanking(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundamentalRanking(ByVal Cmd As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMostActiveDW(ByVal strParam0 As String, ByVal blnParam1 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMostActivePO(ByVal strParam0 As String, ByVal blnParam1 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMostActiveSET(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal Key As String, ByVal strParam4 As String, ByVal blnParam5 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMostActiveSETTimestamp() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNDVRTradeValueRanking(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNVDRCostAvgAnalysis(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetScanTopFucdamental(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTOP30MostActiveSET(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTop30ActiveFinSmartCloud(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal blnParam3 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTop30PE(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTop30Warrant(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTopRanking(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetXDRanking(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
