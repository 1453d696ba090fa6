Partial Public Class BizDAL

    Public Function GetAllVideoOnMobile(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetAlleFinLive(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLastVideoOnMobile(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLastVideoOnMobileNew() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetLastestInvestorStation(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetListedIR(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewsColimnist(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewsContent(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewsForGARDALIO(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewsFrIdxCategory(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewsOptions() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewsSQL(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String, ByVal strParam7 As String, ByVal strParam8 As String, ByVal strParam9 As String, ByVal strParam10 As String, ByVal strParam11 As String, ByVal strParam12 As String, ByVal strParam13 As String, ByVal rows As Integer, ByVal strFilter As String, ByVal blnParam16 As Boolean, ByVal Key As String, ByVal intDayShowNewsType As Integer) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewsSQLForHtml5(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String, ByVal strParam5 As String, ByVal strParam6 As String, ByVal strParam7 As String, ByVal strParam8 As String, ByVal strParam9 As String, ByVal strParam10 As String, ByVal strParam11 As String, ByVal strParam12 As String, ByVal strParam13 As String, ByVal rows As Integer, ByVal strFilter As String, ByVal blnParam16 As Boolean, ByVal Key As String, ByVal intDayShowNewsType As Integer, ByVal strTypeNews As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetNewsStockInsight(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPlayBackCategory() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetPopularVideo() As String
        Throw New NotImplementedException()
    End Function

    Public Function GetUserNewsSource(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GeteFinLive(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GeteFinSpecial(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GeteInvestorSchedule() As String
        Throw New NotImplementedException()
    End Function

    Public Function StampLogNews(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
