Partial Public Class BizDAL

    ' A trade line order: an order on a symbol sent when the price crosses the line from (start_date, start_price) to
    ' (end_date, end_price), until expire_date. Its status is NEW, SENT, CANCEL, EXPIRED or what 0007 sets.
    Public Function SaveNewTradeLineOrder(ByVal strUserId As String, ByVal strAccountNo As String, ByVal strSymbol As String, ByVal strSide As String, ByVal strVolume As String, ByVal strStartDate As String, ByVal strStartPrice As String, ByVal strEndDate As String, ByVal strEndPrice As String, ByVal strExpireDate As String) As String
        Return ExecSql("NEWCUSTOMER", "insert into tbl_trade_line_order (user_id, account_no, symbol, side, volume, start_date, start_price, end_date, end_price, expire_date, status) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, 'NEW')",
                       strUserId, strAccountNo, strSymbol, strSide, strVolume, strStartDate, strStartPrice, strEndDate, strEndPrice, strExpireDate)
    End Function

    ' The user's orders, of one symbol or, when it is "", of all.
    Public Function GetTradeLineOrderByUserId(ByVal strUserId As String, ByVal strSymbol As String) As String
        Return GetRows("NEWCUSTOMER", "select * from tbl_trade_line_order where user_id = @p0 and (@p1 = '' or symbol = @p1) order by order_id", strUserId, strSymbol)
    End Function

    ' Each of the user's orders with its status.
    Public Function GetTradeLineOrderStatus(ByVal strUserId As String) As String
        Return GetRows("NEWCUSTOMER", "select order_id, status from tbl_trade_line_order where user_id = @p0 order by order_id", strUserId)
    End Function

    Public Function SaveTradeLineOrderStatus(ByVal strUserId As String, ByVal strOrderId As String, ByVal strStatus As String) As String
        Return ExecSql("NEWCUSTOMER", "update tbl_trade_line_order set status = @p2 where user_id = @p0 and order_id = @p1", strUserId, strOrderId, strStatus)
    End Function

    Public Function SaveSendTradeLineOrder(ByVal strUserId As String, ByVal strOrderId As String) As String
        Return SaveTradeLineOrderStatus(strUserId, strOrderId, "SENT")
    End Function

    Public Function CancelTradeLineOrder(ByVal strUserId As String, ByVal strOrderId As String) As String
        Return SaveTradeLineOrderStatus(strUserId, strOrderId, "CANCEL")
    End Function

    Public Function SaveExpriedTradeLineOrder(ByVal strUserId As String, ByVal strOrderId As String) As String
        Return SaveTradeLineOrderStatus(strUserId, strOrderId, "EXPIRED")
    End Function

    Public Function DeleteTradeLineOrder(ByVal strUserId As String, ByVal strOrderId As String) As String
        Return ExecSql("NEWCUSTOMER", "delete from tbl_trade_line_order where user_id = @p0 and order_id = @p1", strUserId, strOrderId)
    End Function

    Public Function KeepLogTradeLineOrderAcceptTerms(ByVal strUserId As String, ByVal strAccept As String) As String
        Return ExecSql("NEWCUSTOMER", "insert into tbl_log_trade_line_accept_terms (user_id, accept_flag, log_time) values (@p0, @p1, now())", strUserId, strAccept)
    End Function

End Class
