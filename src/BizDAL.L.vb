Partial Public Class BizDAL

    Public Function GetAdvanceTechnicalScan(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDataTechnicalIndicator() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDataTechnicalIndicatorHHV() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetDataTechnicalIndicatorLLV() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetElementForTotalScan() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetIndicatorMaker() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTotalScan(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String, ByVal strParam7 As String, ByVal blnParam8 As Boolean, ByVal strParam9 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTotalScanInformations() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTotalScanParamChangeName() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTotalScanParameter(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
