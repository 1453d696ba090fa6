''' <summary>
''' Checks the index commands against rows seeded in the index, stock and member tables. Seed puts
''' GSYM1 and GSYM2 in both sector GSEC and list GX50, and GSYM3 in GSEC2, so a sector index and a
''' member-list index can be compared.
''' </summary>
Public Class IndexTests

    Private Sub Seed()
        Sql("prs", "replace into tbl_index (symbol,prior,last) values ('GSEC',100,102.5),('GX50',100,102.5),('GSEC2',50,50),('GIND',200,205);" &
            "replace into tbl_stock (symbol,market,sector,industry,prior,last,listed_share) values " &
            "('GSYM1','SET','GSEC','GIND',10,11,1000),('GSYM2','SET','GSEC','GIND',20,19,500),('GSYM3','SET','GSEC2','GIND',5,5,100);replace into tbl_index_member values ('GX50','GSYM1'),('GX50','GSYM2')")
    End Sub

    <Fact>
    Public Sub IndexValueNowAndBeforeTodayAndLastUpdated()
        Sql("prs", "replace into tbl_index (symbol,prior,open,high,low,last,volume,value,last_update) values ('GIDX',100,99,103,98,102.5,7,8,'2099-01-02 03:04:05');" &
            "replace into tbl_daily_price (symbol,trade_date,close) values ('GIDX',curdate(),102),('GIDX',curdate()-interval 2 day,101),('GIDX',curdate()-interval 5 day,99)")
        Assert.Equal("GIDX|100.00|102.50|2.50|2.50|99.00|103.00|98.00|7|8.00|2099-01-02 03:04:05", Run("102", "GIDX"))
        ' The before-today form skips today's close and answers the close from two days back, 101,
        ' with the other fields empty.
        Assert.Equal("GIDX|" & Today.AddDays(-2).ToString("yyyy-MM-dd") & "||||101.00||", Run("102", "GIDX|True"))
        ' Command 100 answers the newest update time, which the far-future GIDX time wins.
        Assert.Equal("2099-01-02 03:04:05", Run("100"))
        ' Removing GIDX keeps its far-future time from winning in later runs.
        Sql("prs", "delete from tbl_index where symbol='GIDX'")
    End Sub

    <Fact>
    Public Sub SectorIndicesOfAnIndustryAndIndustryIndices()
        Seed()
        ' Both sector indices of industry GIND are listed; a change of 2.50 on a prior of 100.00
        ' is 2.50 percent.
        Assert.Equal("GSEC|100.00|102.50|2.50|2.50|||||^GSEC2|50.00|50.00|0.00|0.00|||||", Run("017", "GIND"))
        Assert.Contains("^GIND|200.00|205.00|5.00|2.50|||||", "^" & Run("018"))
    End Sub

    <Fact>
    Public Sub ImpactOfEachMemberOnTheIndexAndTheirSum()
        Seed()
        ' Members' prior market value 20000: (11-10)*1000*100/20000 and (19-20)*500*100/20000.
        Assert.Equal("GSYM1|5.00^GSYM2|-2.50", Run("015", "GSEC"))
        Assert.Equal("GSEC|2.50|2.50", Run("027", "GSEC"))
        Assert.Equal("GSYM1|5.00^GSYM2|-2.50", Run("015", "GX50"))
        ' GX50 has the same two members as GSEC, so its impacts and their sum match GSEC's.
        Assert.Equal("GX50|2.50|2.50", Run("027", "GX50"))
    End Sub

    <Fact>
    Public Sub ForeignIndicesOnly()
        Sql("prs", "replace into tbl_world_market values ('GWI1','I',100,110,'2024-05-01 10:00:00'),('GWX1','X',35.5,35.25,'2024-05-01 10:00:00')")
        Dim str = Run("020")
        Assert.Contains("GWI1|100.0000|110.0000|10.0000|10.00|2024-05-01 10:00:00", str)
        ' The X-type row GWX1 is left out of the foreign indices.
        Assert.DoesNotContain("GWX1", str)
    End Sub
End Class
