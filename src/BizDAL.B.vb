Partial Public Class BizDAL

    ' Address of the broadcast server.
    Public strBroadcastServerIP As String

    Public Function GetCurrentDate() As String
        Return Now.ToString("yyyy-MM-dd")
    End Function

    Public Function GetCurrentDateTime() As String
        Return Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    Public Function NormalizeFormatDate(ByVal strDate As String) As String
        Return Date.Parse(strDate, Globalization.CultureInfo.InvariantCulture).ToString("yyyy-MM-dd")
    End Function

    ' A yyyy-MM-dd date on 29 February of a year that has none becomes 28 February; any other stays as it is.
    Public Function CheckTwentyNineFeb(ByVal strDate As String) As String
        Dim v() As String = strDate.Split("-"c)
        If v.Length = 3 AndAlso Val(v(1)) = 2 AndAlso Val(v(2)) = 29 AndAlso Not Date.IsLeapYear(CInt(v(0))) Then Return v(0) & "-02-28"
        Return strDate
    End Function

    Public Function GetApplicationData(ByVal strName As String) As String
        Return CStr(System.Web.HttpContext.Current.Application(strName))
    End Function

    Public Sub SetApplicationData(ByVal strName As String, ByVal strValue As String)
        System.Web.HttpContext.Current.Application(strName) = strValue
    End Sub

    Public Function GetContextCacheData(ByVal strName As String) As String
        Return CStr(System.Web.HttpRuntime.Cache(strName))
    End Function

    Public Sub SetContextCacheData(ByVal strName As String, ByVal strValue As String)
        System.Web.HttpRuntime.Cache(strName) = strValue
    End Sub

    ' Escapes the characters SQL quotes with a backslash; DecodeSQL drops those backslashes.
    Public Function EncodeSQL(ByVal strText As String) As String
        Return MySql.Data.MySqlClient.MySqlHelper.EscapeString(strText)
    End Function

    Public Function DecodeSQL(ByVal strText As String) As String
        Return Text.RegularExpressions.Regex.Replace(strText, "\\(.)", "$1", Text.RegularExpressions.RegexOptions.Singleline)
    End Function

    Public Function GetComID(ByVal strSymbol As String) As String
        Return GetRows("PSIMS", "select comid from tbl_company where symbol = @p0", strSymbol)
    End Function

    ' Base64 text of the GZip of the UTF-8 text; the key does not change the format.
    Public Function CompressData(ByVal strText As String, ByVal Key As String) As String
        Using ms As New IO.MemoryStream()
            Using gz As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress)
                Dim b() As Byte = Text.Encoding.UTF8.GetBytes(If(strText, ""))
                gz.Write(b, 0, b.Length)
            End Using
            Return Convert.ToBase64String(ms.ToArray())
        End Using
    End Function

    Public Function UnCompressData(ByVal strText As String, ByVal Key As String) As String
        Using gz As New IO.Compression.GZipStream(New IO.MemoryStream(Convert.FromBase64String(strText)), IO.Compression.CompressionMode.Decompress)
            Return New IO.StreamReader(gz, Text.Encoding.UTF8).ReadToEnd()
        End Using
    End Function

    Public Function GetAllServerVariables() As System.Collections.Specialized.NameValueCollection
        Return System.Web.HttpContext.Current.Request.ServerVariables
    End Function

    Public Function GetBroadcastServerIP() As String
        Return strBroadcastServerIP
    End Function

    ' What the service sees of a request that came through a proxy: the address it came from and the Via header.
    Public Function GetTestProxyAuthen() As String
        Dim sv = GetAllServerVariables()
        Return sv("REMOTE_ADDR") & "|" & sv("HTTP_VIA")
    End Function

    ' Each command with what it answers.
    Public Function GetQueryMeaning() As String
        Return GetRows("PRS", "select cmd, meaning from tbl_query_meaning order by cmd")
    End Function

    ' Drops the "*" that 048 leaves after its last item.
    Public Sub NormalizeString(ByRef strText As String)
        If strText.EndsWith("*") Then strText = strText.Substring(0, strText.Length - 1)
    End Sub

End Class
