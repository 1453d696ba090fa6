Partial Public Class BizDAL

    Public Function GetCommodities() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetCompareAVG(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetCompareDate() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetForeignExchange() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetForeignIndex() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetImpactSET(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetIndexValue(ByVal strParam0 As String, ByVal blnParam1 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetIndustry() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetIndustryInfo(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetIndustryMAI() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLastUpdated() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetMarketInfo() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPrevSET50() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSecReconcile(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSectorBroadcast(ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSectorByShare(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSectorImpact() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSectorIndex(ByVal strParam0 As String, ByVal m_clsTmp_mysql As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSectoralIndices() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetSymbolImpactSET(ByVal strParam0 As String, ByVal clsPrsL1 As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

End Class
