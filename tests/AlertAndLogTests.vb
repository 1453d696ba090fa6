''' <summary>
''' Each test seeds MySQL rows through Sql, then calls service commands by code through Run, or
''' through H5 for commands sent in a web session, and checks the text reply, where rows are joined
''' by "^" and fields by "|". The web-session tests first store the pair puser1/pweb1 in
''' tbl_trans_authentication, so that H5 calls are accepted. strKey is new for each test instance,
''' so rows that requests log under that key can be counted per test.
''' </summary>
Public Class AlertAndLogTests
    ''' <summary>
    ''' "PK" followed by 32 hex digits; no other test sends this key.
    ''' </summary>
    Private ReadOnly strKey As String = "PK" & Guid.NewGuid().ToString("N")

    ' A command sent with the key strKey by the web session of puser1, which the test opens.
    Private Function H5(ByVal strCmd As String, ByVal strParam As String) As String
        Return Html5("PUser1", "pweb1", strCmd, strParam, strKey)
    End Function

    <Fact>
    Public Sub SmartAlertsAndTheirEmail()
        ' Both alerts are inserted without seconds, yet 0014 gives them back as "2025-01-03
        ' 10:00:00", newest first.
        Sql("newcustomer", "delete from tbl_smart_alert_email where user_id = 'puser1'; delete from tbl_smart_alert where user_id = 'puser1'; insert into tbl_smart_alert values ('puser1', 'PSYM1', 'Up', '2025-01-02 10:00'), ('puser1', 'PSYM1', 'Down', '2025-01-03 10:00')")
        ' 0017 stores the email for puser1 and answers "1"; 0016 then reads it back.
        Assert.Equal("1", Run("0017", "puser1|p@x.com"))
        Assert.Equal("p@x.com", Run("0016", "puser1"))
        Assert.Equal("PSYM1|Down|2025-01-03 10:00:00^PSYM1|Up|2025-01-02 10:00:00", Run("0014", "puser1"))
    End Sub

    <Fact>
    Public Sub MessageBoxKeepsThePlatform()
        Sql("newcustomer", "delete from tbl_message_box where user_id = 'puser1'")
        ' 0094 and 0097 are sent the same fields, and the query below expects one row for Android
        ' and one for iOS, so the two commands differ only in the platform they store.
        Assert.Equal("1", Run("0094", "puser1|sys|Hi|Hello|N||tok"))
        Assert.Equal("1", Run("0097", "puser1|sys|Hi|Hello|N||tok"))
        Assert.Equal("Android,iOS", Sql("newcustomer", "select group_concat(platform order by platform) from tbl_message_box where user_id = 'puser1' and title = 'Hi'"))
    End Sub

    <Fact>
    Public Sub UsageLogsAreReadBackAndRequestsWritten()
        Dim strToday = Now.ToString("yyyy-MM-dd")
        Sql("html5", "replace into tbl_trans_authentication values ('puser1', 'pweb1')")
        ' 078 is logged as a DividendAnalysis use of PSYM1, which 0146 reads back for today's date
        ' under this test's key.
        H5("078", "PSYM1|2020|2020")
        Assert.Contains(strKey & "|DividendAnalysis|PSYM1|" & strToday, H5("0146", strToday))
        H5("0136", "MACD")
        Assert.Contains(strKey & "|MACD|" & strToday, H5("0147", strToday))
        ' Five H5 calls are made (078, 0146, 0136, 0147, 0048), and each writes one
        ' tbl_log_request row, so the count below is exactly 5, while 0048 may count more.
        Assert.True(CInt(H5("0048", "")) >= 5)
        Assert.Equal("5", Sql("newcustomer", "select count(*) from tbl_log_request where key_auth = '" & strKey & "'"))
    End Sub

    <Fact>
    Public Sub CassandraLogKeepsTheRequest()
        Sql("html5", "replace into tbl_trans_authentication values ('puser1', 'pweb1')")
        Assert.Equal("1", H5("HTML097", "x|y"))
        Dim strFile = IO.Path.Combine(IO.Path.GetTempPath(), "cassandra-127.0.0.1", "log_request")
        ' The line holds key, user, command and the raw parameter, so "x|y" is kept whole within
        ' one field.
        Assert.Contains(String.Join(vbTab, strKey, "puser1", "HTML097", "x|y"), IO.File.ReadAllText(strFile))
    End Sub

    <Fact>
    Public Sub PartnerDataToday()
        ' PSYM2 was last updated two days ago, so only PSYM1 counts as today's data.
        Sql("prs", "replace into tbl_stock (symbol, market, prior, open, high, low, last, volume, value, last_update) values ('PSYM1', 'SET', 10, 10, 11, 9, 10.5, 100, 1050, now()), ('PSYM2', 'SET', 5, 5, 5, 5, 5, 1, 5, now() - interval 2 day)")
        ' Prices come back with two decimals, volume as a whole number, and more fields follow.
        Assert.StartsWith("PSYM1|10.00|10.00|11.00|9.00|10.50|100|1050.00|", Run("GARDALIO_003", "PSYM1|SET"))
        Assert.Contains("PSYM1|", Run("GARDALIO_003"))
        Assert.DoesNotContain("PSYM2|", Run("GARDALIO_003"))
    End Sub
End Class
