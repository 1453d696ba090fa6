''' <summary>
''' Checks the fund commands against three seeded funds: NAV history, newest NAV, return ranking
''' within a fund type and compressed screening data. PutFunds deletes and rewrites the funds' NAV
''' rows, so each seeding test sees the same prices. The tag log test needs no seed.
''' </summary>
Public Class FundTests

    Private Sub PutFunds()
        Sql("psims", "replace into tbl_fund values ('NF1', 'Fund one', 'NEQ', 'NB1'), ('NF2', 'Fund two', 'NEQ', 'NB2'), ('NF3', 'Fund three', 'NBOND', 'NB1'); " &
            "delete from tbl_fund_nav where fund_code in ('NF1', 'NF2', 'NF3'); insert into tbl_fund_nav values ('NF1', '2024-01-02', 10), ('NF1', '2024-06-28', 11), " &
            "('NF1', '2024-12-30', 12), ('NF2', '2024-01-02', 20), ('NF2', '2024-12-30', 30), ('NF3', '2024-01-02', 5), ('NF3', '2024-12-30', 6)")
    End Sub

    <Fact>
    Public Sub FundNavHistoryAndNewest()
        PutFunds()
        Assert.Equal("2024-01-02|10.0000^2024-06-28|11.0000^2024-12-30|12.0000", Run("0141", "NF1"))
        Assert.Equal("2024-12-30|12.0000", Run("0141", "NF1|True"))
    End Sub

    <Fact>
    Public Sub FundRankingByReturn()
        PutFunds()
        ' NF2 goes from 20 to 30 (50.00) and NF1 from 10 to 12 (20.00), highest first; NF3 is
        ' NBOND and stays out.
        Assert.Equal("NF2|Fund two|50.00^NF1|Fund one|20.00", Run("0145", "NEQ|2024-01-01|2024-12-31"))
        ' Within this window NF1 goes from 10 to 11, 10.00 percent; NF2 has one NAV in the window,
        ' so its start and end are both 20 and it gets 0.00.
        Assert.Equal("NF1|Fund one|10.00^NF2|Fund two|0.00", Run("0145", "NEQ|2024-01-01|2024-07-01"))
        ' A window with no NAV rows gives an empty answer.
        Assert.Equal("", Run("0145", "NEQ|2024-07-01|2024-12-01"))
    End Sub

    <Fact>
    Public Sub FundScreeningData()
        PutFunds()
        Assert.Equal("NF3|Fund three|NBOND|NB1|2024-12-30|6.0000", Unzip(Run("FUND_SCREENING_DATA", "NBOND")))
    End Sub

    <Fact>
    Public Sub FundTagLog()
        Assert.Equal("1", Run("0148", "NTAG1"))
    End Sub
End Class
