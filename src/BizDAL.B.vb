Partial Public Class BizDAL

    Public Function CheckTwentyNineFeb(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function CompressData(ByVal strParam0 As String, ByVal Key As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function DecodeSQL(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function EncodeSQL(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetAllServerVariables() As System.Collections.Specialized.NameValueCollection
        Throw New NotImplementedException()
    End Function

    Public Function GetApplicationData(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetBroadcastServerIP() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetComID(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetContextCacheData(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetCurrentDate() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetCurrentDateTime() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetQueryMeaning() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetTestProxyAuthen() As String
        Throw New NotImplementedException()
    End Function

    Public Function NormalizeFormatDate(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Sub NormalizeString(ByRef strParam0 As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub SetApplicationData(ByVal strParam0 As String, ByVal strParam1 As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub SetContextCacheData(ByVal strParam0 As String, ByVal strParam1 As String)
        Throw New NotImplementedException()
    End Sub

    Public Function UnCompressData(ByVal Param As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
