''' <summary>
''' Checks the web and app sign-in, session, take-over and account commands. User writes a user with
''' password pw whose expiry lies intDays from today, so a negative count gives an expired user.
''' </summary>
Public Class SessionTests

    Private Sub User(ByVal strId As String, ByVal intDays As Integer)
        Sql("newcustomer", "replace into tbl_user (user_id, password, full_name, expire_date, nick_name) values ('" & strId & "', 'pw', 'F', curdate() + interval " & intDays & " day, 'nick')")
    End Sub

    <Fact>
    Public Sub WebSessionOpensChecksAndEnds()
        User("cu1", 100)
        User("cu2", -1)
        ' HTML014 opens a web session for each user.
        Html5("cu1", "", "HTML014", "cu1|cs1")
        Html5("cu2", "", "HTML014", "cu2|cs2")
        Assert.Equal("1", Html5("cu1", "cs1", "0043", "cu1|cs1|"))
        ' cu2 expired yesterday, so its session check fails.
        Assert.Equal("ERROR_AUTHENTICATION_EXPIRED", Html5("cu2", "cs2", "0043", "cu2|cs2|"))
        Assert.Equal("1", Run("0044", "cu1"))
        ' Once 0044 ends cu1's session, the same check fails.
        Assert.Equal("ERROR_AUTHENTICATION_EXPIRED", Html5("cu1", "cs1", "0043", "cu1|cs1|"))
    End Sub

    <Fact>
    Public Sub SessionLogAndLastAccess()
        Sql("newcustomer", "delete from tbl_session_log_user where user_id = 'cu3'")
        Run("0059", "cu3|k1|Login|2031-01-01 10:00:00")
        Run("0061", "cu3")
        Assert.Equal("k1|Login|2031-01-01 10:00:00", Run("0036", "cu3"))
        Assert.StartsWith("SmartCloud|Login|20", Run("0062", "cu3"))
    End Sub

    <Fact>
    Public Sub AppSignInAndExpiry()
        User("cu4", 5)
        User("cu5", 400)
        User("cu6", -1)
        ' A wrong password, a different case and trailing spaces all fail with an empty answer.
        Assert.Equal("", Run("0064", "cu4|bad|dev4|1|ios") & Run("0064", "cu4|PW|dev4|1") & Run("0064", "cu4|pw  |dev4|1"))
        ' The expired user cu6 is refused even with the right password.
        Assert.Equal("", Run("0064", "cu6|pw|dev6|1"))
        Assert.StartsWith("cu4|F|", Run("0064", "cu4|pw|dev4|1"))
        Assert.StartsWith("dev4|Login|", Run("0036", "cu4"))
        Run("0065", "cu4|dev4")
        Assert.StartsWith("dev4|Logout|", Run("0036", "cu4"))
        Sql("html5", "replace into tbl_trans_authentication values ('cu4', 'sso4')")
        Assert.StartsWith("cu4|", Run("1008", "cu4|sso4"))
        Assert.Equal("", Run("1008", "cu4|other"))
        Assert.StartsWith("Y|", Run("0139", "cu4"))
        ' cu4, which expires in 5 days, gives Y, and cu5, at 400 days, gives N.
        Assert.StartsWith("N|", Run("0139", "cu5"))
    End Sub

    <Fact>
    Public Sub TakeOver()
        User("cu7", 100)
        Run("HTML014", "cu7|old")
        ' 0122 answers 1 while the old session is open, and 0 once 0123 has moved the user to the
        ' new one.
        Assert.Equal("1", Run("0122", "cu7|new"))
        Run("0123", "cu7|new")
        Assert.Equal("0", Run("0122", "cu7|new"))
        ' After the take-over, the old session fails and the new one passes.
        Assert.Equal("ERROR_AUTHENTICATION_EXPIRED", Html5("cu7", "old", "0043", "cu7|old|"))
        Assert.Equal("1", Html5("cu7", "new", "0043", "cu7|new|"))
    End Sub

    <Fact>
    Public Sub I2TradeAccounts()
        User("cu8", 100)
        Sql("newcustomer", "replace into tbl_i2trade_account values ('cu8', 'B1', 'A1', 'REAL'), ('cu8', 'B1', 'A2', 'DEMO'), ('cu8', 'B2', 'A3', 'REAL')")
        Assert.Equal("B1|A1|REAL^B1|A2|DEMO^B2|A3|REAL", Run("0079", "cu8"))
        Assert.Equal("1", Run("0080", "cu8|A2"))
        ' A % does not act as a wildcard here.
        Assert.Equal("0", Run("0080", "cu8|%"))
        Assert.Equal("nick|F", Run("0081", "cu8"))
        Assert.Equal("3", Run("0090", "cu8"))
        Assert.Equal("B1|A1|REAL", Run("0093", "cu8|B1"))
        Assert.Equal("", Run("0093", "cu8|%"))
        ' 0093N lists both B1 accounts, where 0093 gives only one.
        Assert.Equal("B1|A1|REAL^B1|A2|DEMO", Run("0093N", "cu8|B1"))
    End Sub
End Class
