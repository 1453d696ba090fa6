Partial Public Class BizDAL

    Public Function GetBidOfferAFET(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBidOfferTFEXNew(ByVal strParam0 As String, ByVal clsTFEXL1 As TorneRel.Libraries.Database.MySQL, ByVal clsPrs As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBidOfferVolTFEX(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetCombinationSeries(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDailyPriceTFEX(ByVal m_mySql As TorneRel.Libraries.Database.MySQL, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFuturesAnalysis(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLastPriceAFETPortfolio(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLastPriceTFEX(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetListIndexBroadTFEX() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetListInterestTFEXAndCurrency(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMixQuoteAFET(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMostActiveAFET(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMostActiveTFEX(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewListIndexBroadTFEX(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewMarketInfoTfexData() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewMarketInfoTfexStatus() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewMarketInfoTfexStructure() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetOpenInterestTFEX(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPriceAFET(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPriceTFEX(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTFEXCreateFormAllSymbol() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTFEXPortfolioConstants() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTFEXPriceOption(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradeLogTFEX(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradeLogTFEXCache(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetVolumeAtPriceTFEX(ByVal Key As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal intParam6 As Integer) As String
        Throw New NotImplementedException()
    End Function

End Class
