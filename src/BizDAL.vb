' Data access for Service: settings, the request pipeline and the logs it keeps, and every command's data.
Public Class BizDAL

    Public Enum TypeConcurrent
        eFinSmartPortal
    End Enum

    Public Enum FeatureType
        BetaViewBySymbol
        BidOfferVolume
        BidOfferVolumeTFEX
        CombinationSeries
        DividendAnalysis
        FScoreGScoreAnalysis
        Form246_2
        FundamentalStatus
        Graph
        NetProfileAnalysis
        News
        PePbvAvgAnalysis
        PePbvZoneAnalysis
        PerNetProfitMarginAnalysis
        PortfolioSET
        PortfolioTFEX
        PriceANDFundamental
        RevenueAnalysis
        ShortFinancialAnalysis
        TFEXOptionQuote
        ThreeBestBidOffer
        ThreeBestBidOfferTFEX
        TradLogTFEX
        TradeLog
        VolumeAnalysis
        VolumeAnalysisTFEX
    End Enum

    ' Settings: every public String or Boolean field is read from web.config appSettings under its own name.
    Public KeyAuth, CustomerID, strUsername, strPassword As String
    Public strDB_PRS_IP, strDB_PRS_NAME, strDB_PSIMS_IP, strDB_PSIMS_NAME, strDB_TFEX_IP, strDB_TFEX_NAME As String
    Public strDB_AFET_IP, strDB_AFET_NAME, strDB_HTML5_IP, strDB_HTML5_NAME, strDB_NEWCUSTOMER_IP, strDB_NEWCUSTOMER_NAME As String
    Public strSupportSET50FF_SET100FF, strReturnValueDisconnectionRequest, strKeepLogGraphUser2014 As String
    Public strUseTrapFakeData, strTrapIPAddress, strTrapKeyAuthen As String
    Public strSupportDisplayIndustryMAI, strSupporteFinSmartData, strTempefinPrefixUri As String
    Public strSET50FFUseName, strSET100FFUseName, strSETTHSIUseName As String
    Public bIsSupportSETTHSIChangeName As Boolean
    ' Commands refused outright, joined by ";"; the longest Param in bytes; "Y" writes each request to the log.
    Public strBlockCmd, strMaxRequestLength, strDebugLog As String

    ' Set by Service on each request.
    Public strRequestCmd, strRequestKeyAuth, strRequestParam, strRequestUser As String
    Public bIsSupportSET50FF, bIsSupportSET100FF, bSupportBidOfferSet10Spread, bSupportDisplayIndustryMAI As Boolean
    Public strMainIndex, m_SymbolMarket, strefinPrefixUri As String
    Public lstSupportSymbolPrefix As New List(Of String)

    ' Requests kept by KeepLogWhoRequestSmartWSWithOutBlock until ExcuteLogs writes them: key, command, param, time.
    Public lstRequestLog As New List(Of String())
    Private ReadOnly objService As Service

    Sub New(ByVal service As Service)
        objService = service
        For Each f In GetType(BizDAL).GetFields()
            If f.FieldType IsNot GetType(String) AndAlso f.FieldType IsNot GetType(Boolean) Then Continue For
            Dim strValue As String = System.Web.Configuration.WebConfigurationManager.AppSettings(f.Name)
            If strValue IsNot Nothing Then
                f.SetValue(Me, CTypeDynamic(strValue, f.FieldType))
            ElseIf f.FieldType Is GetType(String) Then
                f.SetValue(Me, "")
            End If
        Next
    End Sub

    ' strDB is PRS, PSIMS, TFEX, AFET, HTML5 or NEWCUSTOMER; strKind is IP or NAME.
    Private Function DBSetting(ByVal strDB As String, ByVal strKind As String) As String
        Return CStr(GetType(BizDAL).GetField("strDB_" & strDB & "_" & strKind).GetValue(Me))
    End Function

    ' The rows of a query, each as its fields' text; none when the query fails. Values in args bind to @p0, @p1, …
    Public Function GetList(ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As List(Of String())
        Using db As New TorneRel.Libraries.Database.MySQL(strUsername, strPassword, DBSetting(strDB, "IP"))
            Return GetList(db, strDB, strSql, args)
        End Using
    End Function

    ' The same through a connection that the caller holds.
    Public Function GetList(ByVal db As TorneRel.Libraries.Database.MySQL, ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As List(Of String())
        Dim lst As New List(Of String())
        Try
            Using rdr = db.Execute(DBSetting(strDB, "NAME"), strSql, args)
                While rdr.Read
                    Dim row(rdr.FieldCount - 1) As String
                    For i As Integer = 0 To row.Length - 1
                        row(i) = rdr(i)
                    Next
                    lst.Add(row)
                End While
            End Using
        Catch ex As Exception
            DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
        End Try
        Return lst
    End Function

    ' Fields joined by "|", rows by "^".
    Public Function JoinRows(ByVal lst As List(Of String())) As String
        Return String.Join("^", lst.ConvertAll(Function(row) String.Join("|", row)))
    End Function

    Public Function GetRows(ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As String
        Return JoinRows(GetList(strDB, strSql, args))
    End Function

    ' Runs a statement; answers the number of rows it changed, as text.
    Public Function ExecSql(ByVal strDB As String, ByVal strSql As String, ByVal ParamArray args() As Object) As String
        Try
            Using db As New TorneRel.Libraries.Database.MySQL(strUsername, strPassword, DBSetting(strDB, "IP"))
                Return CStr(db.ExecuteNoQuery(DBSetting(strDB, "NAME"), strSql, args))
            End Using
        Catch ex As Exception
            DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
            Return "0"
        End Try
    End Function

    Public Function CheckContainsBlockCmd(ByVal Cmd As String) As Boolean
        Return Array.IndexOf(strBlockCmd.Split(";"c), Cmd) >= 0
    End Function

    Public Sub DebugLog(ByVal Key As String, ByVal Cmd As String, ByVal Param As String)
        If strDebugLog = "Y" Then Console.Error.WriteLine(Now.ToString("yyyy-MM-dd HH:mm:ss") & " REQUEST " & Key & " " & Cmd & " " & Param)
    End Sub

    Public Sub DetectErrorMsg(ByVal ex As Exception, ByVal strWhere As String)
        Console.Error.WriteLine(Now.ToString("yyyy-MM-dd HH:mm:ss") & " ERROR " & strWhere & vbLf & ex.ToString())
    End Sub

    Public Sub KeepLogWhoRequestSmartWSWithOutBlock(ByVal Key As String, ByVal Cmd As String, ByVal Param As String, ByVal strCmdCache As String)
        SyncLock lstRequestLog
            lstRequestLog.Add(New String() {Key, strCmdCache, Param, Now.ToString("yyyy-MM-dd HH:mm:ss")})
        End SyncLock
    End Sub

    ' True, with a row in the log, when Param is longer than strMaxRequestLength bytes.
    Public Function KeepLogWhoRequestSmartWsByteLength(ByVal Key As String, ByVal Cmd As String, ByVal Param As String) As Boolean
        Dim intLength As Integer = Text.Encoding.UTF8.GetByteCount(If(Param, ""))
        If Not IsNumeric(strMaxRequestLength) OrElse intLength <= CInt(strMaxRequestLength) Then Return False
        ExecSql("NEWCUSTOMER", "insert into tbl_log_request_length (key_auth, cmd, byte_length, log_time) values (@p0, @p1, @p2, now())", Key, Cmd, intLength)
        Return True
    End Function

    Public Sub SetSupportSymbolPrefix()
        lstSupportSymbolPrefix = New List(Of String)(m_SymbolMarket.Split(";"c))
    End Sub

    Public Sub KeepLogUserInterestSymbol(ByVal Key As String, ByVal eFeature As FeatureType, ByVal strSymbol As String)
        ExecSql("NEWCUSTOMER", "insert into tbl_log_user_interest_symbol (key_auth, feature, symbol, log_time) values (@p0, @p1, @p2, now())", Key, eFeature.ToString(), strSymbol)
    End Sub

    Public Sub UpdateSuperiorLog(ByVal Key As String, ByVal intCode As Integer)
        ExecSql("NEWCUSTOMER", "insert into tbl_log_superior (key_auth, code, log_time) values (@p0, @p1, now())", Key, intCode)
    End Sub

End Class
