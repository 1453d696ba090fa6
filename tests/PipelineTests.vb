Public Class PipelineTests

    <Fact>
    Public Sub ReturnValueRefusesEmptyKeyBlockedCommandAndLongRequest()
        Assert.Equal("Key Error", Run("200", "", ""))
        Assert.Equal("", Run("301", "", ""))
        Assert.Equal("", Run("200", New String("x"c, 5000)))
    End Sub

    <Fact>
    Public Sub Html5ReturnValueNeedsTheSession()
        Sql("html5", "replace into tbl_trans_authentication (user_id, session_web_id) values ('pipeuser', 'web1')")
        Dim pairs = {"strUserId", "PipeUser", "strSessionWebId", "web1", "strKeyAuth", "test", "strCmd", "200", "strParam", ""}
        Assert.Equal(Run("200"), Post("Html5ReturnValue", pairs))
        pairs(3) = "other"
        Assert.Equal("ERROR_AUTHENTICATION_EXPIRED", Post("Html5ReturnValue", pairs))
    End Sub
End Class
