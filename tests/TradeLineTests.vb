''' <summary>
''' Checks the trade-line order life and terms acceptance, unzipping the answers that come
''' compressed. The order reads NEW, then SENT after 0008, then CANCEL after 0003, and is gone after
''' 0006.
''' </summary>
Public Class TradeLineTests

    <Fact>
    Public Sub OrderLife()
        Sql("newcustomer", "delete from tbl_trade_line_order where user_id = 'quser1'")
        Assert.Equal("1", Unzip(Run("TRADE_LINE_0002", "quser1|Q100|QSYM1|B|100|2024-01-02|10.5|2024-02-01|12|2024-03-01")))
        Dim strRow = Unzip(Run("TRADE_LINE_0001", "quser1|QSYM1"))
        ' The service assigns the order id, which is read back from the first field.
        Dim strId = strRow.Split("|"c)(0)
        Assert.Equal(strId & "|quser1|Q100|QSYM1|B|100|2024-01-02|10.50|2024-02-01|12.00|2024-03-01|NEW", strRow)
        Assert.Equal("1", Unzip(Run("TRADE_LINE_0008", "quser1|" & strId)))
        ' An empty symbol still finds the order.
        Assert.EndsWith("|SENT", Unzip(Run("TRADE_LINE_0001", "quser1|")))
        ' 0005 answers in plain text, with no Unzip.
        Assert.Equal(strId & "|SENT", Run("TRADE_LINE_0005", "quser1"))
        Assert.Equal("1", Unzip(Run("TRADE_LINE_0003", "quser1|" & strId)))
        Assert.EndsWith("|CANCEL", Unzip(Run("TRADE_LINE_0001", "quser1|QSYM1")))
        Assert.Equal("1", Unzip(Run("TRADE_LINE_0006", "quser1|" & strId)))
        Assert.Equal("", Unzip(Run("TRADE_LINE_0001", "quser1|")))
    End Sub

    <Fact>
    Public Sub AcceptTerms()
        Sql("newcustomer", "delete from tbl_log_trade_line_accept_terms where user_id = 'quser2'")
        Assert.Equal("1", Unzip(Run("TRADE_LINE_0009", "quser2|Y")))
        Assert.Equal("Y", Sql("newcustomer", "select accept_flag from tbl_log_trade_line_accept_terms where user_id = 'quser2'"))
    End Sub
End Class
