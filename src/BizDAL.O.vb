Partial Public Class BizDAL

    Public Function AddTemplate(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function DeleteCustomizeTemplate(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function DeleteCustomizeTemplateWindow(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function DeleteCustomizeTemplateWindowStartUp(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function DeleteTemplate(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function EditTemplate(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetCustomizeTemplateWindowStartUp(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetHTML5SetFlow(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetHtml5GeneralConfig(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetHtml5StandardTemplate(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetHtml5UserTemplate(ByVal strParam0 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function GetUploadDownloadTemplate(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SetCustomizeTemplateWindowStartUp(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String, ByVal strParam3 As String, ByVal strParam4 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SetHtml5GeneralConfig(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SetHtml5StandardTemplate(ByVal strParam0 As String, ByVal strParam1 As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function SetTemplateHTML5(ByVal strParam0 As String, ByVal strParam1 As String, ByVal strParam2 As String) As String
        Throw New NotImplementedException()
    End Function

End Class
