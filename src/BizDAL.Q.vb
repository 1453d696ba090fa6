Partial Public Class BizDAL

    Public Function CancelTradeLineOrder(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function DeleteTradeLineOrder(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradeLineOrderByUserId(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTradeLineOrderStatus(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function KeepLogTradeLineOrderAcceptTerms(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SaveExpriedTradeLineOrder(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SaveNewTradeLineOrder(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String, ByVal strParam7 As String, ByVal strParam8 As String, ByVal strParam9 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SaveSendTradeLineOrder(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SaveTradeLineOrderStatus(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
