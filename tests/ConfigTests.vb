''' <summary>
''' Setup gives subscribe code D-SUB one user, du1, whose account is still valid, and one, du2, that
''' expired yesterday, along with config items owned by D-SUB, by the code 88-D and by the app dapp.
''' The tests then show how commands resolve a user to a subscribe code, or take the code directly,
''' and how expired or wrong logins give an empty reply.
''' </summary>
Public Class ConfigTests

    Private Sub Setup()
        Sql("newcustomer", "replace into tbl_user (user_id, password, subscribe_code, expire_date) values ('du1', 'pw', 'D-SUB', curdate() + interval 9 day), ('du2', 'pw', 'D-SUB', curdate() - interval 1 day)")
        ' Items owned by du1 are deleted first, so 0054 starts empty in AppConfigReadsAndWrites.
        Sql("newcustomer", "delete from tbl_config_item where owner in ('D-SUB', '88-D', 'du1'); replace into tbl_config_item values ('D-SUB', 'PERM', 'P1', 'Y'), ('D-SUB', 'PERM', 'P2', 'N'), ('D-SUB', 'AUTH', 'A', 'ua'), ('D-SUB', 'GROUP', 'G', 'ug'), ('D-SUB', 'TITLE', 'T', 'old'), ('D-SUB', 'TITLENEW', 'T', 'new'), ('88-D', 'AUTH', 'A', 'sa'), ('88-D', 'GROUP', 'G', 'sg'), ('88-D', 'TITLE', 'T', 'st'), ('dapp', 'VERSION', 'ios', '2.1')")
    End Sub

    <Fact>
    Public Sub Permissions()
        Setup()
        ' The login 101 answers the PERM items of du1's subscribe code, and extra trailing fields
        ' do not change the reply.
        Assert.Equal("P1|Y^P2|N", Run("101", "du1|pw|ip"))
        Assert.Equal("P1|Y^P2|N", Run("101", "du1|pw|ip|v|s|0|True"))
        ' A wrong password and an expired account both give an empty string rather than an error.
        Assert.Equal("", Run("101", "du1|bad|ip"))
        Assert.Equal("", Run("101", "du2|pw|ip"))
        Assert.Equal("P1|Y^P2|N", Run("0121", "du1|pw"))
        ' 123 narrows the permissions to the one named, P2.
        Assert.Equal("P2|N", Run("123", "du1|P2"))
    End Sub

    <Fact>
    Public Sub ConfigByUserAndBySubscribe()
        Setup()
        ' Given a user, 109 looks up D-SUB and answers its value ua; given "88-D|A", it reads the
        ' code 88-D directly and answers sa.
        Assert.Equal("A|ua", Run("109", "du1"))
        Assert.Equal("A|sa", Run("109", "88-D|A"))
        Assert.Equal("G|ug", Run("1001", "du1"))
        Assert.Equal("G|sg", Run("1001", "88-D"))
        ' With the extra "new" field, 0025 reads the TITLENEW item instead of TITLE.
        Assert.Equal("T|new", Run("0025", "du1|new"))
        Assert.Equal("T|st", Run("0025", "88-D"))
        ' du2 has expired, so no title is given for it.
        Assert.Equal("", Run("0025", "du2"))
    End Sub

    <Fact>
    Public Sub AppConfigReadsAndWrites()
        Setup()
        Assert.Equal("ios|2.1", Run("TEMPLATE001", "dapp|ios"))
        Assert.Equal("", Run("0054", "du1"))
        ' 1006 stores KETrade|Y for du1, and 1012 adds Autorun with the value passed, N; Autorun
        ' is then listed first.
        Run("1006", "du1")
        Assert.Equal("KETrade|Y", Run("0054", "du1"))
        Run("1012", "du1|N")
        Assert.Equal("Autorun|N^KETrade|Y", Run("0054", "du1"))
    End Sub

    <Fact>
    Public Sub MenusAndProducts()
        Sql("newcustomer", "replace into tbl_quick_link values ('DT', 'Q1', 'One', 'l1'), ('DT', 'Q2', 'Two', 'l2')")
        Sql("newcustomer", "replace into tbl_product_service values ('DP1', 'Prod', 'lp')")
        Assert.Equal("Q1|One|l1^Q2|Two|l2", Run("107", "DT"))
        Assert.Equal("Q2|Two|l2", Run("108", "DT|Q2"))
        ' Contains is used because tbl_product_service may hold other rows.
        Assert.Contains("DP1|Prod|lp", Run("1011"))
    End Sub

    <Fact>
    Public Sub Brokers()
        Sql("newcustomer", "replace into tbl_broker values ('DB1', 'B1', 'Y', ''), ('DB2', 'B2', 'N', '')")
        Sql("newcustomer", "delete from tbl_broker_message where broker_id = 'DB1'; insert into tbl_broker_message values ('DB1', '2024-01-01', 'm1'), ('DB1', '2024-02-01', 'm2'), ('DB1', '2024-03-01', 'm3')")
        ' DB2 is listed even though its flag is N.
        Assert.Contains("DB1|B1^DB2|B2", Run("1010"))
        ' With a count of 2, 066 gives the two newest messages, newest first.
        Assert.Equal("2024-03-01 00:00:00|m3^2024-02-01 00:00:00|m2", Run("066", "DB1|2"))
        ' The date range 2024-01-15 to 2024-02-28 keeps only m2, even though up to 9 were asked
        ' for.
        Assert.Equal("2024-02-01 00:00:00|m2", Run("066", "DB1|9|True|2024-01-15|2024-02-28"))
    End Sub

    <Fact>
    Public Sub InitialData()
        Sql("newcustomer", "replace into tbl_product_service values ('DP1', 'Prod', 'lp')")
        ' "#000" answers a compressed reply that Unzip opens, with products after a "~"; plain
        ' "000" is refused.
        Assert.Contains("~DP1|Prod|lp", Unzip(Run("#000", "du3")))
        Assert.StartsWith("This cmd was cancelled", Run("000", "du3"))
    End Sub
End Class
