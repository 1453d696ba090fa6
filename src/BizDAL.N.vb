Partial Public Class BizDAL

    Public Function GetFundBrokerList(ByVal objParam0 As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundCategory(ByVal objParam0 As TorneRel.Libraries.Database.MySQL) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundFactSheetUrl() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundRanking(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundScreenerParameters(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetFundScreeningData(ByVal Key As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLogFundTagRequest(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPriceFundAdvance(ByVal strParam0 As String, ByVal strParam1 As String, ByVal blnParam2 As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPriceFundNormal(ByVal strParam0 As String, ByVal blnParam1 As Boolean) As String
        Throw New NotImplementedException()
    End Function

End Class
