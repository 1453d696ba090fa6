''' <summary>
''' Checks the service's gatekeeping: key checks, a blocked command, a too-long parameter, and the
''' session check of Html5ReturnValue.
''' </summary>
Public Class PipelineTests

    <Fact>
    Public Sub ReturnValueRefusesOtherKeyBlockedCommandAndLongRequest()
        Assert.Equal("Key Error", Run("200", "", ""))
        Assert.Equal("Key Error", Run("200", "", "test"))
        ' Command 301 answers empty even with no key.
        Assert.Equal("", Run("301", "", ""))
        Assert.Equal("", Run("200", New String("x"c, 5000)))
        Sql("newcustomer", "delete from tbl_log_request_length where cmd = '#301'")
        ' A # command with a long parameter leaves no row in the request-length table.
        Run("#301", New String("x"c, 5000))
        Assert.Equal("0", Sql("newcustomer", "select count(*) from tbl_log_request_length where cmd = '#301'"))
    End Sub

    <Fact>
    Public Sub Html5ReturnValueNeedsTheSession()
        Sql("html5", "replace into tbl_trans_authentication (user_id, session_web_id) values ('pipeuser', 'web1')")
        Dim pairs = {"strUserId", "PipeUser", "strSessionWebId", "web1", "strKeyAuth", "test", "strCmd", "200", "strParam", ""}
        ' The user id passes in a different case from the stored one, but the session id must
        ' match its case, as the next call shows.
        Assert.Equal(Run("200"), Post("Html5ReturnValue", pairs))
        pairs(3) = "WEB1"
        Assert.Equal("ERROR_AUTHENTICATION_EXPIRED", Post("Html5ReturnValue", pairs))
    End Sub
End Class
