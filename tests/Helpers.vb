<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Calls the running service over HTTP as a client does, and puts rows into its databases.
Public Module Helpers
    Public ReadOnly Url As String = If(Environment.GetEnvironmentVariable("SERVICE_URL"), "http://127.0.0.1:8080/Service.asmx")

    ' Posts a form to a web method; answers the text of the XML answer.
    Public Function Post(ByVal strMethod As String, ByVal ParamArray pairs() As String) As String
        Dim form As New List(Of String)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            form.Add(pairs(i) & "=" & Uri.EscapeDataString(pairs(i + 1)))
        Next
        Using client As New Net.WebClient()
            client.Headers(Net.HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
            Return Xml.Linq.XDocument.Parse(client.UploadString(Url & "/" & strMethod, String.Join("&", form))).Root.Value
        End Using
    End Function

    Public Function Run(ByVal strCmd As String, Optional ByVal strParam As String = "", Optional ByVal strKey As String = "backend") As String
        Return Post("ReturnValue", "Key", strKey, "Cmd", strCmd, "Param", strParam)
    End Function

    Public Function Html5(ByVal strUser As String, ByVal strSess As String, ByVal strCmd As String, ByVal strParam As String, Optional ByVal strKey As String = "backend") As String
        Return Post("Html5ReturnValue", "strUserId", strUser, "strSessionWebId", strSess, "strKeyAuth", strKey, "strCmd", strCmd, "strParam", strParam)
    End Function

    ' Runs statements in one of the service's databases (prs, psims, tfex, afet, html5, newcustomer); answers the first value read.
    Public Function Sql(ByVal strDB As String, ByVal strSql As String) As String
        Using conn As New MySql.Data.MySqlClient.MySqlConnection("server=127.0.0.1;user id=backend;password=backend;database=" & strDB)
            conn.Open()
            Return Convert.ToString(New MySql.Data.MySqlClient.MySqlCommand(strSql, conn).ExecuteScalar())
        End Using
    End Function

    ' The service's compression: Base64 text of GZip data; Unzip undoes it.
    Public Function Zip(ByVal strText As String) As String
        Dim ms As New IO.MemoryStream()
        Using gz As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress)
            Dim b = Text.Encoding.UTF8.GetBytes(strText)
            gz.Write(b, 0, b.Length)
        End Using
        Return Convert.ToBase64String(ms.ToArray())
    End Function

    Public Function Unzip(ByVal strText As String) As String
        Using gz As New IO.Compression.GZipStream(New IO.MemoryStream(Convert.FromBase64String(strText)), IO.Compression.CompressionMode.Decompress)
            Return New IO.StreamReader(gz, Text.Encoding.UTF8).ReadToEnd()
        End Using
    End Function
End Module
