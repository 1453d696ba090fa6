Partial Public Class BizDAL

    Public Function GetBidOfferSETNew(ByVal strParam0 As String, ByVal clsPrs As TorneRel.Libraries.Database.MySQL, ByVal clsPsims As TorneRel.Libraries.Database.MySQL, ByVal blnParam3 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBidOfferSymbol(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBidOfferVolSETNew(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetCompanyName(ByVal strParam0 As String, ByVal blnIsEng As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDefaultSymbol() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDictSymbol(ByVal strParam0 As String, ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDirectors(ByVal strParam0 As String, ByVal blnIsEng As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLastOddLot() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLastPriceForIRPlus(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLastPriceSET() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMAIData(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPriceAndFundamentalNew(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPriceHighLow(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPriceSET(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPriceSET50SET100(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPriceSETAdvance(ByVal strParam0 As String, ByVal strParam1 As String, ByVal blnParam2 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetRTD(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSETData(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSpeard() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSpreadPrice() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSymbolForeFinOnMobile(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSymbolPrice(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSymbolTORU_2016(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSymbolType(ByVal strParam0 As String, ByVal objParam1 As TorneRel.Libraries.Database.MySQL, ByVal objParam2 As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradingInformation(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetValueData(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetWarrant(ByVal vValue0 As String(), ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL, ByVal clsMySQLPSIMS As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

End Class
