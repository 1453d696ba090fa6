Partial Public Class BizDAL

    Public Function GetBetaView(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBetaViewBySector(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBuySellTrend(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetComparatiiveRelativeStrength(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetCompareAvgVol5(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal blnIsBehindDate As Boolean, ByVal IsType As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetGraphCommandList() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetGraphMaxDescription() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetGraphNormalData_ImproveCache(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strSector As String, ByVal strnumseq As String, ByVal strnumrecord As String, ByVal intGroup As Integer, ByVal blnIscharURL As Boolean, ByVal IsHTMLLastUpdated As Boolean, ByVal blnIsHTMLquoteData As Boolean, ByVal blnIsHTMLGraphData As Boolean, ByVal blnIsHTMLNewsData As Boolean, ByVal blnIsHTMLNewsData_abstract As Boolean, ByVal Key As String, ByVal blnIsEncode As Boolean, ByVal blnIsDisplaySymbol As Boolean, ByVal IsGraphLog As Boolean, ByVal strStartDate As String, ByVal strEndDate As String, ByVal blnIsCompare As Boolean, ByVal blnIsUseMainIndex As Boolean, ByVal blnIsUseLastDateAsEndDate As Boolean, ByVal blnIsSET100_50 As Boolean, ByVal blnIsNewMarket As Boolean, ByVal blnIsExtraFlag As Boolean, ByVal strNumDayBack As String, ByVal intLogUsageGraphIsSupport As Boolean, ByVal blnIsGetData_VPD As Boolean, ByVal bIsUseSymbolPicker As Boolean, ByVal blnIsSupportCreditBalance As Boolean, ByVal blnIsRunHnxFromMTR As Boolean, ByVal blnIsRunTrnFromMTR As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetGraphNormalData_ImproveCacheDummy(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strSector As String, ByVal strnumseq As String, ByVal strnumrecord As String, ByVal intGroup As Integer, ByVal blnIscharURL As Boolean, ByVal IsHTMLLastUpdated As Boolean, ByVal blnIsHTMLquoteData As Boolean, ByVal blnIsHTMLGraphData As Boolean, ByVal blnIsHTMLNewsData As Boolean, ByVal blnIsHTMLNewsData_abstract As Boolean, ByVal Key As String, ByVal blnIsEncode As Boolean, ByVal blnIsDisplaySymbol As Boolean, ByVal IsGraphLog As Boolean, ByVal strStartDate As String, ByVal strEndDate As String, ByVal blnIsCompare As Boolean, ByVal blnIsUseMainIndex As Boolean, ByVal blnIsUseLastDateAsEndDate As Boolean, ByVal blnIsSET100_50 As Boolean, ByVal blnIsNewMarket As Boolean, ByVal blnIsExtraFlag As Boolean, ByVal strNumDayBack As String, ByVal intLogUsageGraphIsSupport As Boolean, ByVal blnParam28 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetGraphNormalDummyData(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetGraphReturnAnalysis_3_3_6(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetProbabilityAnalysis(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradeLog(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradeLogCount(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradelogCache(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetVolumeAtPrice(ByVal Key As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal intParam6 As Integer) As String
        Throw New NotImplementedException()
    End Function

End Class
