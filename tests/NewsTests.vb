''' <summary>
''' Checks the news, IR, investor-station, live and video commands against rows seeded with times
''' relative to now(), so the day windows hold on whatever day the test runs.
''' </summary>
Public Class NewsTests

    <Fact>
    Public Sub NewsListBySymbolRowsAndDays()
        Sql("psims", "replace into tbl_news (news_id, news_date, symbol, source, headline) values (9101, now() - interval 1 hour, 'ESYM1', 'S', 'a'), " &
            "(9102, now() - interval 2 hour, 'ESYM1', 'S', 'b'), (9103, now() - interval 9 day, 'ESYM1', 'S', 'c'), (9104, now() - interval 3 hour, 'ESYM2', 'S', 'd')")
        ' Thirteen empty fields come before the symbol field, and a row count of 1 gives only the
        ' newest ESYM1 item.
        Dim one = Run("003", "|||||||||||||ESYM1|1")
        Assert.StartsWith("9101|", one)
        Assert.DoesNotContain("^", one)
        ' The 3-day limit drops 9103, which is nine days old; the rest come newest first.
        Dim ids = Run("003COMMA", "|||||||||||||ESYM1,ESYM2|50||3").Split("^"c).Select(Function(r) r.Split("|"c)(0))
        Assert.Equal({"9101", "9102", "9104"}, ids)
        ' The d flag changes the order so that 9104 comes first.
        Assert.Equal("9104|", Run("003COMMA", "|||||||||||||ESYM1,ESYM2|50|d|3").Substring(0, 5))
    End Sub

    <Fact>
    Public Sub NewsContentAndReadLog()
        Sql("psims", "replace into tbl_news (news_id, news_date, symbol, content) values (9105, now(), 'ESYM3', 'Body five')")
        Assert.Equal("Body five", Run("0052", "9105"))
        Assert.Equal("1", Run("0119", "EUSER1|9105|ESYM3|S"))
    End Sub

    <Fact>
    Public Sub ListedIRInvestorStationAndSchedule()
        Sql("psims", "delete from tbl_investor_station where symbol = 'ESYM4'; replace into tbl_company (comid, symbol, name_en, ir_url) values (9501, 'ESYM4', 'E Four', 'https://ir/e4'); " &
            "insert into tbl_investor_station values ('ESYM4', now() - interval 1 day, 'Past', 'p.mp4'), ('ESYM4', now() - interval 9 day, 'Old', 'o.mp4'), ('ESYM4', now() + interval 1 day, 'Next', '')")
        Assert.Equal("ESYM4||E Four|https://ir/e4", Run("122", "ESYM4"))
        Dim r = Run("0053", "ESYM4").Split("|"c)
        ' The first two fields are skipped; the newest past show comes back, with its file joined
        ' to a base address.
        Assert.Equal({"Past", "http://127.0.0.1/p.mp4"}, r.Skip(2))
        Assert.Contains("|Next", Run("0063"))
        ' 0063 lists the coming show and not the past one.
        Assert.DoesNotContain("|Past", Run("0063"))
    End Sub

    <Fact>
    Public Sub LiveAndVideos()
        Sql("newcustomer", "delete from tbl_live where channel = 'ECH1'; insert into tbl_live values ('ECH1', 'Now', now() - interval 1 hour, now() + interval 1 hour, 'l1'), " &
            "('ECH1', 'Later', now() + interval 1 day, now() + interval 25 hour, 'l2'); replace into tbl_video values (9201, 'ECAT', 'A', 'a.mp4', now() - interval 1 day, 5), " &
            "(9202, 'ECAT', 'B', 'b.mp4', now() - interval 2 day, 99999999), (9203, 'ECAT', 'C', 'c.mp4', now() - interval 3 day, 1)")
        Dim live = Run("0050", "ECH1")
        Assert.StartsWith("ECH1|Now|", live)
        Assert.EndsWith("|http://127.0.0.1/l1", live)
        ' Asking for two videos gives 9201 and 9202, newest first; 9203 is cut.
        Assert.Equal({"9201", "9202"}, Run("0060", "ECAT|2").Split("^"c).Select(Function(r) r.Split("|"c)(0)))
        Assert.Equal("9201|ECAT|A|", Run("0066", "ECAT").Substring(0, 12))
        ' HTML011 puts 9202 first, the video with the largest last field.
        Assert.StartsWith("9202|", Run("HTML011"))
    End Sub
End Class
