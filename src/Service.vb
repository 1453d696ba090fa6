Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.Script.Services
Imports MySql.Data.MySqlClient


''' <summary>
''' Each public method marked WebMethod below becomes an operation of this ASMX service. The binding
''' attribute declares WS-I Basic Profile 1.1 conformance for the generated service description.
''' </summary>
<WebService(Namespace:="http://10.88.40.3/webservices/")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Service
    Inherits System.Web.Services.WebService

    'Class construction
    Dim _biz As BizDAL = Nothing
    ''' <summary>
    ''' Holds the Key of the ReturnValue call in progress. Case "092_C" passes it back to
    ''' UnCompressData as the key for the raw Param, so it has to be assigned before the command
    ''' Select runs. ReturnValue does that right after recording the request.
    ''' </summary>
    Public strTempRequestKey As String = ""
    ' Set once Html5ReturnValue has found the web session: ReturnValue then takes the caller's own key.
    Dim bIsSessionChecked As Boolean = False
    ''' <summary>
    ''' Reuses one BizDAL kept in Application state, so every request served by this application
    ''' shares the same object. The first instance to find the slot empty creates it, passing
    ''' itself, and stores it; later instances cast the stored value back. Because of that sharing,
    ''' anything either WebMethod writes to _biz (request user, command, parameter, support flags,
    ''' index lists) stays on that object and is what the next request starts from.
    ''' </summary>
    Sub New()
        If Not Application("BizDAL") Is Nothing Then
            _biz = CType(Application("BizDAL"), BizDAL)
        Else
            _biz = New BizDAL(Me)
            Application("BizDAL") = _biz
        End If
    End Sub

    ''' <summary>
    ''' Entry point for HTML5 clients. It normalises the user id and session id, confirms the pair
    ''' against tbl_trans_authentication, and only then delegates to ReturnValue with the session
    ''' flag set. The reply is whatever ReturnValue returns, "ERROR_AUTHENTICATION_EXPIRED" when no
    ''' usable session row exists, or "" when anything inside the Try throws, because the Catch only
    ''' logs.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function Html5ReturnValue(ByVal strUserId As String, ByVal strSessionWebId As String, ByVal strKeyAuth As String, ByVal strCmd As String, ByVal strParam As String) As String
        Dim strreturn As String = ""
        Dim boolCheckCommandNoAuthen As Boolean = False
        Dim boolCheckSessionWebId As Boolean = False
        ' These two normalisations run before the Try, so a Nothing user id or session id raises
        ' NullReferenceException out of the method instead of being logged. The lowercased,
        ' trimmed id is both the one the session query uses and the one stored in
        ' _biz.strRequestUser.
        strUserId = strUserId.Trim.ToLower()
        strSessionWebId = strSessionWebId.Trim
        _biz.strRequestUser = strUserId
        Try

            ' A Nothing setting becomes "" and is then trimmed and uppercased. "Y" turns both
            ' SET50FF and SET100FF support on and "N" turns both off. Any other value, including
            ' "", leaves the two booleans as they already were on the shared _biz. ReturnValue
            ' repeats exactly this step, so callers that skip this method get the same handling.
            If _biz.strSupportSET50FF_SET100FF Is Nothing Then _biz.strSupportSET50FF_SET100FF = ""
            _biz.strSupportSET50FF_SET100FF = _biz.strSupportSET50FF_SET100FF.Trim.ToUpper
            If _biz.strSupportSET50FF_SET100FF = "Y" Then
                _biz.bIsSupportSET50FF = True
                _biz.bIsSupportSET100FF = True
            ElseIf _biz.strSupportSET50FF_SET100FF = "N" Then
                _biz.bIsSupportSET50FF = False
                _biz.bIsSupportSET100FF = False
            End If
            ' Forced True on every HTML5 request, whatever the configuration holds.
            _biz.bSupportBidOfferSet10Spread = True
            ' HTML014 skips the session lookup and goes straight to ReturnValue. bIsSessionChecked
            ' is still False at that point, so ReturnValue accepts HTML014 only when strKeyAuth
            ' equals _biz.KeyAuth exactly. With any other key the result is "Key Error". Example:
            ' a user key plus a valid session id still yields "Key Error" for HTML014.
            If strCmd = "HTML014" Then 'Cmd HTML014 don't check authen
                boolCheckCommandNoAuthen = True
                strreturn = ReturnValue(strKeyAuth, strCmd, strParam)
            End If
            ' Skipped for HTML014, whose result from ReturnValue has already been kept in
            ' strreturn.
            If boolCheckCommandNoAuthen = False Then
                ' The session query runs when the key equals _biz.KeyAuth (ignoring case and
                ' surrounding spaces) or when any non-blank key is supplied. A blank key skips the
                ' query, leaving boolCheckSessionWebId False, so the reply becomes
                ' "ERROR_AUTHENTICATION_EXPIRED". A Nothing key throws on Trim and is caught
                ' below, giving "".
                If (strKeyAuth.Trim.ToLower = _biz.KeyAuth.Trim.ToLower) OrElse (strKeyAuth.Trim <> "") Then

                    ' Both values pass through MySqlHelper.EscapeString before being spliced into
                    ' the quoted literals. The query only has to show that a row exists for this
                    ' exact user and session pair.
                    Dim strSql As String = "select session_web_id from tbl_trans_authentication where user_id='" + MySqlHelper.EscapeString(strUserId) + "' and session_web_id='" + MySqlHelper.EscapeString(strSessionWebId) + "';"
                    ' The nested Using blocks dispose the reader before its connection wrapper,
                    ' both on normal exit and when Execute or Read throws.
                    Using m_clsTmp_mysql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_HTML5_IP)
                        Using mysqlReader As MySQLDriverCS.MySQLDataReader = m_clsTmp_mysql.Execute(_biz.strDB_HTML5_NAME, strSql)
                            ' Only the first row matters. A Nothing reader or an empty result
                            ' leaves the session unconfirmed, and so does a row whose
                            ' session_web_id is an empty string.
                            If Not mysqlReader Is Nothing AndAlso mysqlReader.Read Then
                                If mysqlReader("session_web_id") <> "" Then
                                    boolCheckSessionWebId = True
                                End If
                            End If
                        End Using
                    End Using
                End If
            End If

            ' Trace: a normal command with a confirmed session sets bIsSessionChecked and runs
            ' ReturnValue. A normal command without one returns "ERROR_AUTHENTICATION_EXPIRED".
            ' For HTML014 neither branch runs, so the earlier ReturnValue result stands.
            If boolCheckCommandNoAuthen = False AndAlso boolCheckSessionWebId <> False Then
                bIsSessionChecked = True
                strreturn = ReturnValue(strKeyAuth, strCmd, strParam)
            ElseIf boolCheckCommandNoAuthen = False Then
                strreturn = "ERROR_AUTHENTICATION_EXPIRED"
            End If
        Catch ex As Exception
            ' Logged through _biz.DetectErrorMsg with the method signature prefixed to the
            ' message. The method then returns whatever strreturn held when the exception
            ' occurred, normally "".
            _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
        End Try
        Return strreturn
    End Function
    ''' <summary>
    ''' A Nothing smart-data switch becomes "N", and any value is trimmed and uppercased, so " y "
    ''' becomes "Y" and "n" becomes "N". ReturnValue calls this before dispatching so that its later
    ''' test for "N" on command 007 compares a clean value. Errors are only logged.
    ''' </summary>
    Private Sub SetDefaultConfigValue()
        Try
            If _biz.strSupporteFinSmartData Is Nothing Then _biz.strSupporteFinSmartData = "N"
            _biz.strSupporteFinSmartData = _biz.strSupporteFinSmartData.Trim.ToUpper
        Catch ex As Exception
            _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Central command dispatcher. The order of steps is: record the request on _biz, normalise
    ''' flags, drop blocked commands, rebuild index lists, check the key, split Param on "|" into
    ''' vValue, refuse byte-length-logged requests, then run the matching _biz call under a Select
    ''' on the command code. Results can be read from and written to the application cache. They are
    ''' compressed with the caller's key when the command carried "#" or the case set blnFlag.
    ''' Exceptions inside the main Try are logged and their message becomes the reply.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function ReturnValue(ByVal Key As String, ByVal Cmd As String, ByVal Param As String) As String
        ' Recive Param Connection
        _biz.strRequestCmd = Cmd
        ' Recorded before any check, so blocked, refused and key-rejected requests still leave
        ' their command, key and parameter on the shared _biz until the next call overwrites them.
        _biz.strRequestKeyAuth = Key
        _biz.strRequestParam = Param
        ' Same SET50FF/SET100FF normalisation as in Html5ReturnValue. "Y" sets both flags, "N"
        ' clears both, and anything else keeps them. It is repeated here because ReturnValue is
        ' also a public WebMethod reached without Html5ReturnValue.
        If _biz.strSupportSET50FF_SET100FF Is Nothing Then _biz.strSupportSET50FF_SET100FF = ""
        _biz.strSupportSET50FF_SET100FF = _biz.strSupportSET50FF_SET100FF.Trim.ToUpper
        If _biz.strSupportSET50FF_SET100FF = "Y" Then
            _biz.bIsSupportSET50FF = True
            _biz.bIsSupportSET100FF = True
        ElseIf _biz.strSupportSET50FF_SET100FF = "N" Then
            _biz.bIsSupportSET50FF = False
            _biz.bIsSupportSET100FF = False
        End If

        ' A local, Nothing-safe, uppercased copy of the disconnection switch. When it is "Y",
        ' refused requests close the HTTP response before returning "", instead of ending with an
        ' ordinary empty reply.
        Dim strReturnValueDisconnectionRequest As String = _biz.strReturnValueDisconnectionRequest
        If strReturnValueDisconnectionRequest Is Nothing Then strReturnValueDisconnectionRequest = ""
        strReturnValueDisconnectionRequest = strReturnValueDisconnectionRequest.Trim.ToUpper
        ' Forced True on every call, as in Html5ReturnValue.
        _biz.bSupportBidOfferSet10Spread = True
        ' Must be set before the Select, because case "092_C" decompresses Param with this field
        ' rather than with Key directly.
        strTempRequestKey = Key
        ' A Nothing command becomes "" so that Trim, IndexOf and the Select work. Matching
        ' afterwards is exact and case-sensitive, so "html001" does not reach case "HTML001".
        If Cmd Is Nothing Then Cmd = ""
        Cmd = Cmd.Trim

        ' Commands reported by _biz.CheckContainsBlockCmd are dropped before debug logging and
        ' before any key check. With the switch at "Y" the response is closed first. In both
        ' branches the caller gets "".
        If _biz.CheckContainsBlockCmd(Cmd) Then
            If strReturnValueDisconnectionRequest = "Y" Then
                Context.Response.Close()
                Return ""
            Else
                Return ""
            End If
        End If
        ' Runs for every request that was not blocked, including those that will fail the key gate
        ' below.
        _biz.DebugLog(Key, Cmd, Param)

        ' str collects the dispatch result and is the value returned. vValue receives the
        ' "|"-separated parameters. blnFlag marks that str must go through CompressData with Key
        ' before returning.
        Dim str As String = "", vValue() As String = Nothing
        Dim blnFlag As Boolean = False

        ' Set from KeepLogWhoRequestSmartWsByteLength; True means the request is refused after
        ' being logged.
        Dim bIsLogRequstSmartData As Boolean = False
        ' Runs before the Try so that strSupporteFinSmartData is already "Y"/"N"-normalised when
        ' command 007 is filtered below.
        SetDefaultConfigValue()
        Try

            ' This step can only switch the MAI industry display on. "Y" in any case, trimmed,
            ' sets _biz.bSupportDisplayIndustryMAI. No value here sets it back to False, so once
            ' enabled it stays on for the shared _biz.
            If _biz.strSupportDisplayIndustryMAI IsNot Nothing _
                AndAlso _biz.strSupportDisplayIndustryMAI <> "" Then
                If _biz.strSupportDisplayIndustryMAI.Trim.ToUpper = "Y" Then
                    _biz.bSupportDisplayIndustryMAI = True
                End If
            End If


        Catch ex As Exception
            _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
        End Try
        ' A Nothing or blank prefix falls back to "http". Otherwise the trimmed, lowercased value
        ' is used, so " HTTPS " becomes "https". It is then copied to strefinPrefixUri for the
        ' rest of the request.
        If _biz.strTempefinPrefixUri Is Nothing Then _biz.strTempefinPrefixUri = ""
        _biz.strTempefinPrefixUri = _biz.strTempefinPrefixUri.Trim.ToLower
        If _biz.strTempefinPrefixUri = "" Then _biz.strTempefinPrefixUri = "http"
        _biz.strefinPrefixUri = _biz.strTempefinPrefixUri

        ' Rebuilds the index list on every call in two forms: a comma-separated list of quoted
        ' names and a semicolon-separated list. The last base entry is either the literal
        ' "SETTHSI" or _biz.strSETTHSIUseName when the change-name switch is on. The SET50FF and
        ' SET100FF names are appended in that order when their flags are set. Example with both
        ' flags on and names A and B: m_SymbolMarket ends ";SETHD;SETTHSI;A;B" and strMainIndex
        ' ends ",'SETHD','SETTHSI','A','B'".
        Try
            If _biz.bIsSupportSETTHSIChangeName = True Then
                _biz.strMainIndex = "'SET','MAI','SET50','SET100','SSET','SETWB','SETCLMV','SETHD','" + _biz.strSETTHSIUseName + "'"
                _biz.m_SymbolMarket = "SET;MAI;SET50;SET100;SSET;SETWB;SETCLMV;SETHD;" + _biz.strSETTHSIUseName
            Else
                _biz.strMainIndex = "'SET','MAI','SET50','SET100','SSET','SETWB','SETCLMV','SETHD','SETTHSI'"
                _biz.m_SymbolMarket = "SET;MAI;SET50;SET100;SSET;SETWB;SETCLMV;SETHD;SETTHSI"
            End If
            If _biz.bIsSupportSET50FF = True Then
                _biz.strMainIndex = _biz.strMainIndex & ",'" & _biz.strSET50FFUseName & "'"
                _biz.m_SymbolMarket = _biz.m_SymbolMarket & ";" & _biz.strSET50FFUseName
            End If
            If _biz.bIsSupportSET100FF = True Then
                _biz.strMainIndex = _biz.strMainIndex & ",'" & _biz.strSET100FFUseName & "'"
                _biz.m_SymbolMarket = _biz.m_SymbolMarket & ";" & _biz.strSET100FFUseName
            End If
            ' Called after both index lists have been rebuilt for this request.
            _biz.SetSupportSymbolPrefix()

            If strReturnValueDisconnectionRequest Is Nothing Then strReturnValueDisconnectionRequest = ""
            strReturnValueDisconnectionRequest = strReturnValueDisconnectionRequest.Trim.ToUpper
            ' Key gate. It passes when Key equals _biz.KeyAuth exactly (case-sensitive, unlike the
            ' comparison in Html5ReturnValue). It also passes when Html5ReturnValue has confirmed
            ' the web session and Key is non-empty. Any other request gets "Key Error" and no
            ' command runs.
            If (Key = _biz.KeyAuth) OrElse (bIsSessionChecked AndAlso Key <> "") Then
                ' Split keeps empty fields, so "A||B" gives the three entries "A", "", "B". An
                ' empty Param yields a one-element array holding "", so vValue(0) is always
                ' readable. A case that indexes past the supplied fields throws
                ' IndexOutOfRangeException, and the outer Catch turns that into the exception
                ' message as the reply.
                If Param <> "" Then
                    vValue = Split(Param, "|")
                Else
                    vValue = New String(0) {}
                    vValue(0) = ""
                End If

                ' strCmdCache is both the Select key and the cache key. Several cases append
                ' parameters to it before reading the cache, and the final cache insert uses
                ' whatever value it holds by then.
                Dim strCmdCache As String = Cmd
                Dim intCacheSeconds As Integer = 0

                ' A "#" anywhere in the command turns on compression and is removed for matching.
                ' Example: "#011" runs case "011", and the reply is CompressData of its result
                ' using Key.
                If Cmd.IndexOf("#") <> -1 Then
                    blnFlag = True
                    strCmdCache = Cmd.Replace("#", "")
                End If

                'KeepLog
                _biz.KeepLogWhoRequestSmartWSWithOutBlock(Key, Cmd, Param, strCmdCache)


                ' With the smart-data switch at "N", command 007 returns "" before the byte-length
                ' check and without compression. The "#" has already been stripped, so a "#007"
                ' request arrives here as "007" as well.
                If _biz.strSupporteFinSmartData = "N" Then
                    If strCmdCache = "007" OrElse strCmdCache = "#007" Then
                        Return ""
                    End If
                End If

                ' A True result refuses the request the same way a blocked command is refused: the
                ' response is closed when the switch is "Y", and "" is returned in both branches.
                bIsLogRequstSmartData = _biz.KeepLogWhoRequestSmartWsByteLength(Key, Cmd, Param)
                If bIsLogRequstSmartData = True Then
                    If strReturnValueDisconnectionRequest = "Y" Then
                        Context.Response.Close()
                        Return ""
                    Else
                        Return ""
                    End If
                End If
                ' A command containing a comma is not dispatched. str stays "" and no cache time
                ' is set, so the reply is "", or its compressed form when "#" was present.
                If InStr(strCmdCache, ",", CompareMethod.Text) <> 0 Then ' Pattern XX,XX
                    str = ""
                Else ' Pattern XX
                    'Production
                    Select Case strCmdCache
                        ' Returns _biz.GetLastUpdated with no parameters used.
                        Case "100"
                            str = _biz.GetLastUpdated()

                        ' Chooses the GetUserPermission argument list by field count. Seven or
                        ' more fields pass field 6 and True. Six fields pass field 5, then False
                        ' and True. Five fill the type with TypeConcurrent.eFinSmartPortal. Four
                        ' also pass "" as the fifth value. Three pass "" for both the fourth and
                        ' fifth values. Fewer than three fields throw, and the reply becomes the
                        ' exception message.
                        Case "101"
                            If vValue.Length > 6 Then
                                str = _biz.GetUserPermission(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), True)
                            ElseIf vValue.Length > 5 Then
                                str = _biz.GetUserPermission(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), False, True)
                            ElseIf vValue.Length > 4 Then
                                str = _biz.GetUserPermission(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), BizDAL.TypeConcurrent.eFinSmartPortal, False, True)
                            ElseIf vValue.Length > 3 Then
                                str = _biz.GetUserPermission(vValue(0), vValue(1), vValue(2), vValue(3), "", BizDAL.TypeConcurrent.eFinSmartPortal, False, True)
                            Else
                                str = _biz.GetUserPermission(vValue(0), vValue(1), vValue(2), "", "", BizDAL.TypeConcurrent.eFinSmartPortal, False, True)
                            End If

                        ' The cache key is "102" plus field 0, plus "|" and field 1 when present.
                        ' Example: Param "SET|1" gives key "102SET|1", so each parameter
                        ' combination has its own 10-second entry. With a single field,
                        ' GetIndexValue receives False as its second argument.
                        Case "102"
                            Dim s As String = ""
                            strCmdCache = strCmdCache & vValue(0)
                            If (vValue.Length >= 2) Then strCmdCache = strCmdCache & "|" & vValue(1)
                            Try
                                ' CStr of a missing cache entry gives Nothing, and VB compares
                                ' Nothing equal to "". A miss and a cached empty string therefore
                                ' both lead to a fresh call.
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                If vValue.Length <= 1 Then
                                    str = _biz.GetIndexValue(vValue(0), False)
                                Else
                                    str = _biz.GetIndexValue(vValue(0), vValue(1))
                                End If
                                ' The cache time is set only on a miss, so a hit never refreshes
                                ' the entry. It expires at the absolute time fixed by the first
                                ' insert.
                                intCacheSeconds = 10
                            End If

                        Case "106"
                            ' Plain pass-through calls like this one return the _biz result
                            ' unchanged, apart from the optional compression at the end.
                            str = _biz.GetGraphCommandList

                        Case "107"
                            str = _biz.GetQuickLinkTab(vValue(0))

                        Case "108"
                            str = _biz.GetQuickMenuByQuickId(vValue(0), vValue(1))

                        ' The subscribe code is the trimmed text before the first "-" in field 0.
                        ' Codes "88", "79" and "78" go to GetAuthorizationBySubscribe and any
                        ' other code to GetAuthorization. Example: "79-ABC" gives "79" and the
                        ' subscribe variant. A missing second field is passed as "".
                        Case "109"
                            Dim strAPISubscribeCode As String() = vValue(0).Split("-")
                            Dim strSubscribeCodeApi As String = Trim(strAPISubscribeCode(0))
                            If strSubscribeCodeApi = "88" OrElse strSubscribeCodeApi = "79" OrElse strSubscribeCodeApi = "78" Then
                                If (vValue.Length > 1) Then
                                    str = _biz.GetAuthorizationBySubscribe(vValue(0), vValue(1))
                                Else
                                    str = _biz.GetAuthorizationBySubscribe(vValue(0), "")
                                End If
                            Else
                                If (vValue.Length > 1) Then
                                    str = _biz.GetAuthorization(vValue(0), vValue(1))
                                Else
                                    str = _biz.GetAuthorization(vValue(0), "")
                                End If
                            End If
                        ' Cached under the bare key "113" for 60 seconds. Context.Cache is
                        ' application-wide, so every caller receives the same cached list until it
                        ' expires.
                        Case "113"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetListIndexBroadTFEX
                                intCacheSeconds = 60
                            End If

                        Case "121"
                            ' No fields are used.
                            str = _biz.GetQueryMeaning


                        Case "122"
                            str = _biz.GetListedIR(vValue(0))

                        ' Needs two fields; with one field the call throws and the reply is the
                        ' exception message.
                        Case "123"
                            str = _biz.GetParamPermission(vValue(0), vValue(1))

                        Case "200"
                            str = _biz.GetCurrentDate


                        Case "201"
                            str = _biz.GetCurrentDateTime


                        Case "203"
                            str = _biz.GetApplicationData(vValue(0))
                        ' Writes the value and then reads it back, so the reply shows what
                        ' GetApplicationData returns after the write.
                        Case "204"
                            _biz.SetApplicationData(vValue(0), vValue(1))
                            str = _biz.GetApplicationData(vValue(0))

                        Case "205"
                            str = _biz.GetContextCacheData(vValue(0))
                        ' Same write-then-read pattern as "204", applied to the context-cache
                        ' store that _biz manages.
                        Case "206"
                            _biz.SetContextCacheData(vValue(0), vValue(1))
                            str = _biz.GetContextCacheData(vValue(0))


                        ' Case "301" has no statements. VB Select Case never falls through, so
                        ' "301" leaves str as "" rather than running the "302" branch.
                        Case "301"
                        Case "302"
                            str = _biz.EncodeSQL(vValue(0))
                        Case "303"
                            str = _biz.DecodeSQL(vValue(0))

                        ' Single-field helpers: each of "500" to "502" passes field 0 and returns
                        ' the helper's result directly.
                        Case "500"
                            str = _biz.NormalizeFormatDate(vValue(0))
                        Case "501"
                            str = _biz.CheckTwentyNineFeb(vValue(0))
                        Case "502"
                            str = _biz.GetComID(vValue(0))

                        ' Uses the cache key "000#" plus the trimmed Param. Example: "#000" with
                        ' Param "X|Y" uses key "000#X|Y". Only requests carrying "#" are served.
                        ' They get either the cached HTML or a fresh GetInitialDataNew result
                        ' stored for 15 seconds under that key. Without "#" the reply is the fixed
                        ' cancellation text, nothing is cached, and the Key is still required.
                        Case "000"
                            If strCmdCache Is Nothing Then strCmdCache = ""
                            strCmdCache = strCmdCache.Trim
                            If Param Is Nothing Then Param = ""
                            Param = Param.Trim
                            Dim sCachedHtml As String = ""
                            Dim strCache As String = strCmdCache & "#" & Param
                            Try
                                ' A failed cache read is ignored here without logging, unlike the
                                ' other cached cases, and leaves sCachedHtml empty.
                                sCachedHtml = CStr(Context.Cache(strCache))
                            Catch ex As Exception
                                'do nothing
                            End Try
                            If sCachedHtml Is Nothing Then sCachedHtml = ""
                            sCachedHtml = sCachedHtml.Trim
                            If blnFlag Then ' Cache Enabled 
                                If sCachedHtml <> "" Then
                                    str = sCachedHtml
                                Else
                                    str = _biz.GetInitialDataNew(vValue)
                                    If str Is Nothing Then str = ""
                                    str = str.Trim
                                    ' Switches the final insert to the parameter-specific key, so
                                    ' different Param values never share one cached page.
                                    strCmdCache = strCache
                                    intCacheSeconds = 15
                                End If
                            Else ' Cache Disabled
                                str = "This cmd was cancelled, Please contact administrator for more information."
                                intCacheSeconds = 0
                            End If

                        Case "001"
                            str = _biz.GetUserNewsSource(vValue(0))
                        Case "002"
                            str = _biz.GetNewsOptions
                        Case "003"
                            ' Fields 0 to 13 are required. Field 14 sets the row count (default
                            ' 50), field 15 a filter, and field 16 the day-show type (default 3).
                            ' rows and intDayShowNewsType are Integers, so a non-numeric field 14
                            ' or 16 throws InvalidCastException and ends the call with its
                            ' message. GetNewsSQL receives False in the position where "003COMMA"
                            ' passes True.
                            Dim rows As Integer = 50
                            If (vValue.Length - 1) >= 14 Then
                                rows = vValue(14)
                            End If
                            Dim strFilter As String = ""
                            If (vValue.Length - 1) >= 15 Then
                                rows = vValue(14)
                                strFilter = vValue(15)
                            End If

                            Dim intDayShowNewsType As Integer = 3
                            If (vValue.Length - 1) >= 16 Then
                                intDayShowNewsType = CInt(vValue(16))
                            End If

                            str = _biz.GetNewsSQL(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), vValue(7), vValue(8), vValue(9), vValue(10), vValue(11), vValue(12), vValue(13), rows, strFilter, False, Key, intDayShowNewsType)
                        ' Same field layout as "003", but the default day-show type depends on
                        ' _biz.CustomerID: "0" gives 3 and any other value gives 12. Field 16
                        ' still overrides that default. Field 13 is logged as a news symbol of
                        ' interest before the query runs.
                        Case "003COMMA"
                            Dim rows As Integer = 50
                            If (vValue.Length - 1) >= 14 Then
                                rows = vValue(14)
                            End If
                            Dim strFilter As String = ""
                            If (vValue.Length - 1) >= 15 Then
                                strFilter = vValue(15)
                            End If
                            Dim intDayShowNewsType As Integer
                            If _biz.CustomerID = "0" Then
                                intDayShowNewsType = 3
                            Else
                                intDayShowNewsType = 12
                            End If
                            If (vValue.Length - 1) >= 16 Then
                                intDayShowNewsType = CInt(vValue(16))
                            End If
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.News, vValue(13))
                            str = _biz.GetNewsSQL(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), vValue(7), vValue(8), vValue(9), vValue(10), vValue(11), vValue(12), vValue(13), rows, strFilter, True, Key, intDayShowNewsType)
                        ' Prices for the symbol in field 0 from GetPriceSET.
                        Case "004"
                            str = _biz.GetPriceSET(vValue(0))
                        Case "005"
                            ' Logs field 0 as a best bid/offer symbol of interest, then opens PRS
                            ' and PSIMS connectors for GetBidOfferSETNew. The Using blocks dispose
                            ' both connectors after the call, even when it throws. A second field
                            ' is passed as given; otherwise False is passed.
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.ThreeBestBidOffer, vValue(0))

                            Using clsPrs As New TorneRel.Libraries.Database.MySQLConnector(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                Using clsPsims As New TorneRel.Libraries.Database.MySQLConnector(_biz.strUsername, _biz.strPassword, _biz.strDB_PSIMS_IP)
                                    If vValue.Length >= 2 Then
                                        str = _biz.GetBidOfferSETNew(vValue(0), clsPrs, clsPsims, vValue(1))
                                    Else
                                        str = _biz.GetBidOfferSETNew(vValue(0), clsPrs, clsPsims, False)
                                    End If
                                End Using
                            End Using
                        Case "006"

                            ' "006", "008", "010", "017", "024" and "099" each open a PRS MySQL
                            ' wrapper only for the duration of their _biz call.
                            Using m_clsTmp_mysql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                str = _biz.GetSETData(m_clsTmp_mysql)
                            End Using
                        ' Graph request. Fields are: 0 symbol, 1 and 2 dates, 3 period, 4 sector,
                        ' 5 sequence, 6 record count, 7 group. If field 6 is missing or its number
                        ' is below 2, none of the later flags are read and no graph call is made,
                        ' so str stays "". Unlike "007", the symbol is passed exactly as sent,
                        ' without UCase.
                        Case "007_COMPRESS"
                            Dim strSector As String = ""
                            Dim strnumseq As String = ""
                            Dim strnumrecord As String = ""
                            Dim intGroup As Integer = 0
                            Dim blnIscharURL As Boolean = True
                            Dim IsHTMLLastUpdated As Boolean = True
                            Dim blnIsHTMLquoteData As Boolean = True
                            Dim blnIsHTMLGraphData As Boolean = True
                            Dim blnIsHTMLNewsData As Boolean = True
                            Dim blnIsHTMLNewsData_abstract As Boolean = True
                            Dim blnIsEncode As Boolean = True
                            Dim blnIsDisplaySymbol As Boolean = False
                            Dim IsGraphLog As Boolean = False
                            Dim strStartDate As String = ""
                            Dim strEndDate As String = ""
                            Dim blnIsCompare As Boolean = True
                            Dim blnIsGetData_VPD As Boolean = False
                            Dim bIsUseSymbolPicker As Boolean = False
                            Dim blnIsUseLastDateAsEndDate As Boolean = False
                            Dim blnIsSupportCreditBalance As Boolean = False
                            Dim blnIsRunHnxFromMTR As Boolean = False
                            Dim blnIsRunTrnFromMTR As Boolean = False
                            ' Sector and sequence are read together as a pair once the array
                            ' reaches index 4.
                            If vValue.GetUpperBound(0) >= 4 Then
                                strSector = vValue(4)
                                strnumseq = vValue(5)
                            End If
                            If vValue.GetUpperBound(0) >= 6 Then strnumrecord = vValue(6)
                            ' CInt on field 7 throws for non-numeric text, and the reply becomes
                            ' the exception message.
                            If (vValue.GetUpperBound(0) >= 7) Then intGroup = CInt(vValue(7))
                            ' CDbl accepts "2" or "2.0". Non-numeric text throws
                            ' InvalidCastException. Example: a record count of "5" reads the
                            ' display flags from field 8 onward, while "1" keeps all the defaults
                            ' declared above.
                            If strnumrecord <> "" AndAlso CDbl(strnumrecord) >= 2 Then
                                ' Fields 8 to 12 go through CBool, so they must be "True", "False"
                                ' or numeric text (0 is False, any other number True). Field 15
                                ' only has to exist to turn symbol display on; its content is
                                ' never read.
                                If vValue.GetUpperBound(0) >= 8 Then
                                    blnIscharURL = CBool(vValue(8))
                                    IsHTMLLastUpdated = CBool(vValue(9))
                                    blnIsHTMLquoteData = CBool(vValue(10))
                                    blnIsHTMLGraphData = CBool(vValue(11))
                                    blnIsHTMLNewsData = CBool(vValue(12))
                                    If vValue.Length >= 14 Then blnIsHTMLNewsData_abstract = CBool(vValue(13))
                                    If vValue.Length >= 15 Then blnIsEncode = CBool(vValue(14))
                                    If vValue.Length >= 16 Then blnIsDisplaySymbol = True
                                End If
                            End If
                            ' From field 16 on, mere non-empty text switches on the graph-log flag
                            ' (16), the main-index flag (20) and the last-date-as-end-date flag
                            ' (21). Fields 19, 22 to 24 and 26 to 30 are parsed with CBool when
                            ' non-empty. Fields 17 and 18 supply start and end dates when
                            ' non-empty.
                            If strnumrecord <> "" AndAlso CDbl(strnumrecord) >= 2 Then
                                If vValue.Length >= 17 Then
                                    If vValue(16) <> "" Then
                                        IsGraphLog = True
                                    End If
                                End If
                                If vValue.Length >= 18 Then
                                    If vValue(17) <> "" Then
                                        strStartDate = vValue(17)
                                    End If
                                End If

                                If vValue.Length >= 19 Then
                                    If vValue(18) <> "" Then
                                        strEndDate = vValue(18)
                                    End If
                                End If

                                If vValue.Length >= 20 Then
                                    If vValue(19) <> "" Then
                                        blnIsCompare = CBool(vValue(19))
                                    End If
                                End If

                                Dim blnIsUseMainIndex As Boolean = False
                                If vValue.Length >= 21 Then
                                    If vValue(20) <> "" Then
                                        blnIsUseMainIndex = True
                                    End If
                                End If
                                blnIsUseLastDateAsEndDate = False
                                If vValue.Length >= 22 Then
                                    If vValue(21) <> "" Then
                                        blnIsUseLastDateAsEndDate = True
                                    End If
                                End If

                                Dim blnIsSET100_50 As Boolean = False
                                If vValue.Length >= 23 Then
                                    If vValue(22) <> "" Then
                                        blnIsSET100_50 = CBool(vValue(22))
                                    End If
                                End If

                                Dim blnIsNewMarket As Boolean = False
                                If vValue.Length >= 24 Then
                                    If vValue(23) <> "" Then
                                        blnIsNewMarket = CBool(vValue(23))
                                    End If
                                End If

                                Dim blnIsExtraFlag As Boolean = False
                                If vValue.Length >= 25 Then
                                    If vValue(24) <> "" Then
                                        blnIsExtraFlag = CBool(vValue(24))
                                    End If
                                End If
                                ' The day-back count stays at the default "12" unless field 25 is
                                ' non-empty and IsNumeric, so a value like "abc" is ignored
                                ' instead of throwing.
                                Dim strNumDayBack As String = "12"
                                If vValue.Length >= 26 AndAlso vValue(25) <> "" AndAlso IsNumeric(vValue(25)) Then
                                    strNumDayBack = vValue(25)
                                End If

                                If vValue.Length >= 27 AndAlso vValue(26).Trim <> "" Then
                                    blnIsGetData_VPD = CBool(vValue(26).Trim)
                                End If
                                If vValue.Length >= 28 AndAlso vValue(27).Trim <> "" Then
                                    bIsUseSymbolPicker = CBool(vValue(27).Trim)
                                End If
                                If vValue.Length >= 29 AndAlso vValue(28).Trim <> "" Then
                                    blnIsSupportCreditBalance = CBool(vValue(28))
                                End If

                                If vValue.Length >= 30 AndAlso vValue(29).Trim <> "" Then
                                    blnIsRunHnxFromMTR = CBool(vValue(29))
                                End If
                                ' When field 30 is present it forces the HNX flag off, even if
                                ' field 29 set it. At most one of the two MTR flags therefore ends
                                ' up True.
                                If vValue.Length >= 31 AndAlso vValue(30).Trim <> "" Then
                                    blnIsRunHnxFromMTR = False
                                    blnIsRunTrnFromMTR = CBool(vValue(30))
                                End If

                                'clsGraphUser_2014
                                Dim blnLogUsageGraphIsSupport As Boolean = False
                                ' When strKeepLogGraphUser2014 is "Y" and both request dates parse
                                ' with CDate (using the current culture), the request is written
                                ' to temp_log_user. This happens only when the end date,
                                ' reformatted as yyyy-MM-dd, equals the fixed end-date literal in
                                ' the condition. Text values are escaped with
                                ' MySqlHelper.EscapeString, and the dates are re-emitted from
                                ' CDate. Any failure is logged and the graph request carries on.
                                Try
                                    If _biz.strKeepLogGraphUser2014 = "Y" Then
                                        Dim request As HttpRequest = Web.HttpContext.Current.Request
                                        ' The HTTP_CLIENT_IP server variable can be Nothing. The
                                        ' insert replaces it with "" through If(strUserIp, "").
                                        Dim strUserIp As String = request.ServerVariables("HTTP_CLIENT_IP")
                                        Dim StartDate As String = vValue(1).Trim
                                        Dim EndDate As String = vValue(2).Trim
                                        If EndDate <> "" AndAlso IsDate(EndDate) AndAlso StartDate <> "" AndAlso IsDate(StartDate) Then
                                            StartDate = CDate(StartDate).ToString("yyyy-MM-dd")
                                            EndDate = CDate(EndDate).ToString("yyyy-MM-dd")
                                            If EndDate = "2100-12-31" Then
                                                Dim strSql As String = "insert into temp_log_user set user_id='" & MySqlHelper.EscapeString(Key.Trim)

                                                strSql = strSql & "', symbol='" & MySqlHelper.EscapeString(vValue(0).Trim.ToUpper)

                                                strSql = strSql & "', period='" & MySqlHelper.EscapeString(vValue(3).Trim.ToLower) & "', start_date='" & StartDate & "', end_date='" & EndDate & "', client_ip_address='" & MySqlHelper.EscapeString(If(strUserIp, "")) & "', timestamp=date_format(now(),'%Y-%m-%d %T');"
                                                Using m_clsTmp_mysql = New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_NEWCUSTOMER_IP)
                                                    m_clsTmp_mysql.ExecuteNoQuery(_biz.strDB_NEWCUSTOMER_NAME, strSql)
                                                End Using
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                                End Try
                                ' Trap check. When strUseTrapFakeData is "Y" and strTrapIPAddress
                                ' is non-blank, the configured list is lowercased and split on
                                ' ";". The client's HTTP_CLIENT_IP value is then looked up with
                                ' List.Contains, which is an exact, case-sensitive match. A
                                ' request without that variable is never matched, because Split
                                ' never yields Nothing entries. Exceptions leave the flag False.
                                Dim blnIsTrapIPAddress As Boolean
                                Try
                                    If _biz.strUseTrapFakeData <> "" AndAlso _biz.strUseTrapFakeData.Trim.ToUpper = "Y" AndAlso _biz.strTrapIPAddress <> "" AndAlso _biz.strTrapIPAddress.Trim <> "" Then
                                        Dim IPAddress() As String = Split(_biz.strTrapIPAddress.Trim.ToLower, ";", , CompareMethod.Text)
                                        Dim KeyAuthen() As String = Split(_biz.strTrapKeyAuthen.Trim.ToLower, ";", , CompareMethod.Text)
                                        Dim ListIpAddress As New List(Of String)
                                        Dim ListKeyAuthen As New List(Of String)
                                        ListKeyAuthen.AddRange(KeyAuthen)
                                        ListIpAddress.AddRange(IPAddress)

                                        Dim request As HttpRequest = Web.HttpContext.Current.Request
                                        Dim strClientIpAddress As String = request.ServerVariables("HTTP_CLIENT_IP")
                                        If ListIpAddress.Contains(strClientIpAddress) Then
                                            blnIsTrapIPAddress = True
                                        End If
                                    End If
                                Catch ex As Exception
                                    _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                                End Try

                                ' Normal path: logs field 0 as a graph symbol of interest and
                                ' calls GetGraphNormalData_ImproveCache. A trapped client instead
                                ' gets output from the dummy methods, and no interest log is
                                ' written for it.
                                If blnIsTrapIPAddress = False Then
                                    _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.Graph, vValue(0))
                                    str = _biz.GetGraphNormalData_ImproveCache(vValue(0), vValue(1), vValue(2), vValue(3), strSector, strnumseq, strnumrecord, intGroup, blnIscharURL, IsHTMLLastUpdated, blnIsHTMLquoteData, blnIsHTMLGraphData, blnIsHTMLNewsData, blnIsHTMLNewsData_abstract, Key, blnIsEncode, blnIsDisplaySymbol, IsGraphLog, strStartDate, strEndDate, blnIsCompare, blnIsUseMainIndex, blnIsUseLastDateAsEndDate, blnIsSET100_50, blnIsNewMarket, blnIsExtraFlag, strNumDayBack, blnLogUsageGraphIsSupport, blnIsGetData_VPD, bIsUseSymbolPicker, blnIsSupportCreditBalance, blnIsRunHnxFromMTR, blnIsRunTrnFromMTR)
                                Else
                                    ' Server-local time as an HHmmss number. From 100000 to 170000
                                    ' inclusive it uses GetGraphNormalDummyData, for example
                                    ' 14:30:05 gives 143005. Outside that window, for example
                                    ' 09:59:59 gives 95959, it uses
                                    ' GetGraphNormalData_ImproveCacheDummy with False as its last
                                    ' argument.
                                    Dim ChangeTime As String = Now.ToString("HHmmss")
                                    If (CDbl(ChangeTime) >= 100000) AndAlso (CDbl(ChangeTime) <= 170000) Then
                                        str = _biz.GetGraphNormalDummyData(vValue(0).Trim.ToUpper, vValue(3))
                                    Else
                                        str = _biz.GetGraphNormalData_ImproveCacheDummy(UCase(vValue(0)), vValue(1), vValue(2), vValue(3), strSector, strnumseq, strnumrecord, intGroup, blnIscharURL, IsHTMLLastUpdated, blnIsHTMLquoteData, blnIsHTMLGraphData, blnIsHTMLNewsData, blnIsHTMLNewsData_abstract, Key, blnIsEncode, blnIsDisplaySymbol, IsGraphLog, strStartDate, strEndDate, blnIsCompare, blnIsUseMainIndex, blnIsUseLastDateAsEndDate, blnIsSET100_50, blnIsNewMarket, blnIsExtraFlag, strNumDayBack, blnLogUsageGraphIsSupport, False)
                                    End If

                                End If
                            End If

                        ' Same field parsing, date logging and trap handling as "007_COMPRESS".
                        ' The only difference is that the symbol is uppercased with UCase before
                        ' GetGraphNormalData_ImproveCache. Keep the two blocks in step whenever
                        ' field positions change.
                        Case "007"
                            Dim strSector As String = ""
                            Dim strnumseq As String = ""
                            Dim strnumrecord As String = ""
                            Dim intGroup As Integer = 0
                            Dim blnIscharURL As Boolean = True
                            Dim IsHTMLLastUpdated As Boolean = True
                            Dim blnIsHTMLquoteData As Boolean = True
                            Dim blnIsHTMLGraphData As Boolean = True
                            Dim blnIsHTMLNewsData As Boolean = True
                            Dim blnIsHTMLNewsData_abstract As Boolean = True
                            Dim blnIsEncode As Boolean = True
                            Dim blnIsDisplaySymbol As Boolean = False
                            Dim IsGraphLog As Boolean = False
                            Dim strStartDate As String = ""
                            Dim strEndDate As String = ""
                            Dim blnIsCompare As Boolean = True
                            Dim blnIsGetData_VPD As Boolean = False
                            Dim bIsUseSymbolPicker As Boolean = False
                            Dim blnIsUseLastDateAsEndDate As Boolean = False
                            Dim blnIsSupportCreditBalance As Boolean = False
                            Dim blnIsRunHnxFromMTR As Boolean = False
                            Dim blnIsRunTrnFromMTR As Boolean = False

                            If vValue.GetUpperBound(0) >= 4 Then
                                strSector = vValue(4)
                                strnumseq = vValue(5)
                            End If
                            If vValue.GetUpperBound(0) >= 6 Then strnumrecord = vValue(6)
                            ' As in "007_COMPRESS", a non-numeric group in field 7 throws and the
                            ' reply becomes the exception message.
                            If (vValue.GetUpperBound(0) >= 7) Then intGroup = CInt(vValue(7))
                            If strnumrecord <> "" AndAlso CDbl(strnumrecord) >= 2 Then
                                If vValue.GetUpperBound(0) >= 8 Then
                                    blnIscharURL = CBool(vValue(8))
                                    IsHTMLLastUpdated = CBool(vValue(9))
                                    blnIsHTMLquoteData = CBool(vValue(10))
                                    blnIsHTMLGraphData = CBool(vValue(11))
                                    blnIsHTMLNewsData = CBool(vValue(12))
                                    If vValue.Length >= 14 Then blnIsHTMLNewsData_abstract = CBool(vValue(13))
                                    If vValue.Length >= 15 Then blnIsEncode = CBool(vValue(14))
                                    If vValue.Length >= 16 Then blnIsDisplaySymbol = True
                                End If
                            End If
                            ' Every flag beyond field 15 is read only under the same record-count
                            ' condition as the display flags.
                            If strnumrecord <> "" AndAlso CDbl(strnumrecord) >= 2 Then
                                If vValue.Length >= 17 Then
                                    If vValue(16) <> "" Then
                                        IsGraphLog = True
                                    End If
                                End If
                                If vValue.Length >= 18 Then
                                    If vValue(17) <> "" Then
                                        strStartDate = vValue(17)
                                    End If
                                End If
                                If vValue.Length >= 19 Then
                                    If vValue(18) <> "" Then
                                        strEndDate = vValue(18)
                                    End If
                                End If

                                If vValue.Length >= 20 Then
                                    If vValue(19) <> "" Then
                                        blnIsCompare = CBool(vValue(19))
                                    End If
                                End If
                                Dim blnIsUseMainIndex As Boolean = False
                                If vValue.Length >= 21 Then
                                    If vValue(20) <> "" Then
                                        blnIsUseMainIndex = True
                                    End If
                                End If
                                blnIsUseLastDateAsEndDate = False
                                If vValue.Length >= 22 Then
                                    If vValue(21) <> "" Then
                                        blnIsUseLastDateAsEndDate = True
                                    End If
                                End If

                                Dim blnIsSET100_50 As Boolean = False
                                If vValue.Length >= 23 Then
                                    If vValue(22) <> "" Then
                                        blnIsSET100_50 = CBool(vValue(22))
                                    End If
                                End If

                                Dim blnIsNewMarket As Boolean = False
                                If vValue.Length >= 24 Then
                                    If vValue(23) <> "" Then
                                        blnIsNewMarket = CBool(vValue(23))
                                    End If
                                End If
                                Dim blnIsExtraFlag As Boolean = False
                                If vValue.Length >= 25 Then
                                    If vValue(24) <> "" Then
                                        blnIsExtraFlag = CBool(vValue(24))
                                    End If
                                End If
                                Dim strNumDayBack As String = "12"
                                If vValue.Length >= 26 AndAlso vValue(25) <> "" AndAlso IsNumeric(vValue(25)) Then
                                    strNumDayBack = vValue(25)
                                End If

                                If vValue.Length >= 27 AndAlso vValue(26).Trim <> "" Then
                                    blnIsGetData_VPD = CBool(vValue(26).Trim)
                                End If

                                If vValue.Length >= 28 AndAlso vValue(27).Trim <> "" Then
                                    bIsUseSymbolPicker = CBool(vValue(27).Trim)
                                End If
                                If vValue.Length >= 29 AndAlso vValue(28).Trim <> "" Then
                                    blnIsSupportCreditBalance = CBool(vValue(28))
                                End If

                                If vValue.Length >= 30 AndAlso vValue(29).Trim <> "" Then
                                    blnIsRunHnxFromMTR = CBool(vValue(29))
                                End If
                                ' Field 30 overrides field 29 here too, leaving at most one MTR
                                ' flag set.
                                If vValue.Length >= 31 AndAlso vValue(30).Trim <> "" Then
                                    blnIsRunHnxFromMTR = False
                                    blnIsRunTrnFromMTR = CBool(vValue(30))
                                End If

                                'clsGraphUser_2014
                                Dim blnLogUsageGraphIsSupport As Boolean = False
                                Try
                                    If _biz.strKeepLogGraphUser2014 = "Y" Then
                                        Dim request As HttpRequest = Web.HttpContext.Current.Request
                                        Dim strUserIp As String = request.ServerVariables("HTTP_CLIENT_IP")
                                        Dim StartDate As String = vValue(1).Trim
                                        Dim EndDate As String = vValue(2).Trim
                                        If EndDate <> "" AndAlso IsDate(EndDate) AndAlso StartDate <> "" AndAlso IsDate(StartDate) Then
                                            StartDate = CDate(StartDate).ToString("yyyy-MM-dd")
                                            EndDate = CDate(EndDate).ToString("yyyy-MM-dd")
                                            If EndDate = "2100-12-31" Then
                                                Dim strSql As String = "insert into temp_log_user set user_id='" & MySqlHelper.EscapeString(Key.Trim)

                                                strSql = strSql & "', symbol='" & MySqlHelper.EscapeString(vValue(0).Trim.ToUpper)

                                                strSql = strSql & "', period='" & MySqlHelper.EscapeString(vValue(3).Trim.ToLower) & "', start_date='" & StartDate & "', end_date='" & EndDate & "', client_ip_address='" & MySqlHelper.EscapeString(If(strUserIp, "")) & "', timestamp=date_format(now(),'%Y-%m-%d %T');"
                                                Using m_clsTmp_mysql = New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_NEWCUSTOMER_IP)
                                                    m_clsTmp_mysql.ExecuteNoQuery(_biz.strDB_NEWCUSTOMER_NAME, strSql)
                                                End Using
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                                End Try
                                Dim blnIsTrapIPAddress As Boolean
                                Try
                                    If _biz.strUseTrapFakeData <> "" AndAlso _biz.strUseTrapFakeData.Trim.ToUpper = "Y" AndAlso _biz.strTrapIPAddress <> "" AndAlso _biz.strTrapIPAddress.Trim <> "" Then
                                        Dim IPAddress() As String = Split(_biz.strTrapIPAddress.Trim.ToLower, ";", , CompareMethod.Text)
                                        Dim KeyAuthen() As String = Split(_biz.strTrapKeyAuthen.Trim.ToLower, ";", , CompareMethod.Text)
                                        Dim ListIpAddress As New List(Of String)
                                        Dim ListKeyAuthen As New List(Of String)
                                        ListKeyAuthen.AddRange(KeyAuthen)
                                        ListIpAddress.AddRange(IPAddress)

                                        Dim request As HttpRequest = Web.HttpContext.Current.Request
                                        Dim strClientIpAddress As String = request.ServerVariables("HTTP_CLIENT_IP")
                                        If ListIpAddress.Contains(strClientIpAddress) Then
                                            blnIsTrapIPAddress = True
                                        End If
                                    End If
                                Catch ex As Exception
                                    _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                                End Try

                                ' Trapped clients are chosen by the client-IP check above.
                                ' Everyone else gets the real graph with an uppercased symbol.
                                If blnIsTrapIPAddress = False Then
                                    _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.Graph, vValue(0))
                                    str = _biz.GetGraphNormalData_ImproveCache(UCase(vValue(0)), vValue(1), vValue(2), vValue(3), strSector, strnumseq, strnumrecord, intGroup, blnIscharURL, IsHTMLLastUpdated, blnIsHTMLquoteData, blnIsHTMLGraphData, blnIsHTMLNewsData, blnIsHTMLNewsData_abstract, Key, blnIsEncode, blnIsDisplaySymbol, IsGraphLog, strStartDate, strEndDate, blnIsCompare, blnIsUseMainIndex, blnIsUseLastDateAsEndDate, blnIsSET100_50, blnIsNewMarket, blnIsExtraFlag, strNumDayBack, blnLogUsageGraphIsSupport, blnIsGetData_VPD, bIsUseSymbolPicker, blnIsSupportCreditBalance, blnIsRunHnxFromMTR, blnIsRunTrnFromMTR)
                                Else
                                    Dim ChangeTime As String = Now.ToString("HHmmss")
                                    If (CDbl(ChangeTime) >= 100000) AndAlso (CDbl(ChangeTime) <= 170000) Then
                                        str = _biz.GetGraphNormalDummyData(vValue(0).Trim.ToUpper, vValue(3))
                                    Else
                                        str = _biz.GetGraphNormalData_ImproveCacheDummy(UCase(vValue(0)), vValue(1), vValue(2), vValue(3), strSector, strnumseq, strnumrecord, intGroup, blnIscharURL, IsHTMLLastUpdated, blnIsHTMLquoteData, blnIsHTMLGraphData, blnIsHTMLNewsData, blnIsHTMLNewsData_abstract, Key, blnIsEncode, blnIsDisplaySymbol, IsGraphLog, strStartDate, strEndDate, blnIsCompare, blnIsUseMainIndex, blnIsUseLastDateAsEndDate, blnIsSET100_50, blnIsNewMarket, blnIsExtraFlag, strNumDayBack, blnLogUsageGraphIsSupport, False)
                                    End If
                                End If
                            End If

                        ' Parses fields 0 to 25 like "007" but does no interest logging, no
                        ' temp_log_user insert and no trap check. Fields 26 to 30 are ignored.
                        ' Whenever the record count is at least 2, it always calls
                        ' GetGraphNormalData_ImproveCacheDummy with True as the last argument.
                        Case "007A"
                            Dim strSector As String = ""
                            Dim strnumseq As String = ""
                            Dim strnumrecord As String = ""
                            Dim intGroup As Integer = 0
                            Dim blnIscharURL As Boolean = True
                            Dim IsHTMLLastUpdated As Boolean = True
                            Dim blnIsHTMLquoteData As Boolean = True
                            Dim blnIsHTMLGraphData As Boolean = True
                            Dim blnIsHTMLNewsData As Boolean = True
                            Dim blnIsHTMLNewsData_abstract As Boolean = True
                            Dim blnIsEncode As Boolean = True
                            Dim blnIsDisplaySymbol As Boolean = False
                            Dim IsGraphLog As Boolean = False
                            Dim strStartDate As String = ""
                            Dim strEndDate As String = ""
                            Dim blnIsCompare As Boolean = True
                            If vValue.GetUpperBound(0) >= 4 Then
                                strSector = vValue(4)
                                strnumseq = vValue(5)
                            End If
                            If vValue.GetUpperBound(0) >= 6 Then strnumrecord = vValue(6)
                            If (vValue.GetUpperBound(0) >= 7) Then intGroup = CInt(vValue(7))
                            If strnumrecord <> "" AndAlso CDbl(strnumrecord) >= 2 Then
                                If vValue.GetUpperBound(0) >= 8 Then
                                    blnIscharURL = CBool(vValue(8))
                                    IsHTMLLastUpdated = CBool(vValue(9))
                                    blnIsHTMLquoteData = CBool(vValue(10))
                                    blnIsHTMLGraphData = CBool(vValue(11))
                                    blnIsHTMLNewsData = CBool(vValue(12))
                                    If vValue.Length >= 14 Then blnIsHTMLNewsData_abstract = CBool(vValue(13))
                                    If vValue.Length >= 15 Then blnIsEncode = CBool(vValue(14))
                                    If vValue.Length >= 16 Then blnIsDisplaySymbol = True
                                End If
                            End If
                            If strnumrecord <> "" AndAlso CDbl(strnumrecord) >= 2 Then
                                If vValue.Length >= 17 Then
                                    If vValue(16) <> "" Then
                                        IsGraphLog = True
                                    End If
                                End If
                                If vValue.Length >= 18 Then
                                    If vValue(17) <> "" Then
                                        strStartDate = vValue(17)
                                    End If
                                End If

                                If vValue.Length >= 19 Then
                                    If vValue(18) <> "" Then
                                        strEndDate = vValue(18)
                                    End If
                                End If

                                If vValue.Length >= 20 Then
                                    If vValue(19) <> "" Then
                                        blnIsCompare = CBool(vValue(19))
                                    End If
                                End If

                                Dim blnIsUseMainIndex As Boolean = False
                                If vValue.Length >= 21 Then
                                    If vValue(20) <> "" Then
                                        blnIsUseMainIndex = True
                                    End If
                                End If
                                ' Declared locally here, because this case has no outer
                                ' declaration of it.
                                Dim blnIsUseLastDateAsEndDate As Boolean = False
                                If vValue.Length >= 22 Then
                                    If vValue(21) <> "" Then
                                        blnIsUseLastDateAsEndDate = True
                                    End If
                                End If

                                Dim blnIsSET100_50 As Boolean = False
                                If vValue.Length >= 23 Then
                                    If vValue(22) <> "" Then
                                        blnIsSET100_50 = CBool(vValue(22))
                                    End If
                                End If

                                Dim blnIsNewMarket As Boolean = False
                                If vValue.Length >= 24 Then
                                    If vValue(23) <> "" Then
                                        blnIsNewMarket = CBool(vValue(23))
                                    End If
                                End If

                                Dim blnIsExtraFlag As Boolean = False
                                If vValue.Length >= 25 Then
                                    If vValue(24) <> "" Then
                                        blnIsExtraFlag = CBool(vValue(24))
                                    End If
                                End If
                                Dim strNumDayBack As String = "12"
                                If vValue.Length >= 26 AndAlso vValue(25) <> "" AndAlso IsNumeric(vValue(25)) Then
                                    strNumDayBack = vValue(25)
                                End If

                                Dim blnLogUsageGraphIsSupport As Boolean = False
                                ' The symbol is uppercased before the call, as in "007".
                                str = _biz.GetGraphNormalData_ImproveCacheDummy(UCase(vValue(0)), vValue(1), vValue(2), vValue(3), strSector, strnumseq, strnumrecord, intGroup, blnIscharURL, IsHTMLLastUpdated, blnIsHTMLquoteData, blnIsHTMLGraphData, blnIsHTMLNewsData, blnIsHTMLNewsData_abstract, Key, blnIsEncode, blnIsDisplaySymbol, IsGraphLog, strStartDate, strEndDate, blnIsCompare, blnIsUseMainIndex, blnIsUseLastDateAsEndDate, blnIsSET100_50, blnIsNewMarket, blnIsExtraFlag, strNumDayBack, blnLogUsageGraphIsSupport, True)
                            End If


                        Case "008"

                            Using m_clsTmp_mysql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                str = _biz.GetMAIData(m_clsTmp_mysql)
                            End Using
                        Case "010"
                            Using m_clsTmp_mysql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                str = _biz.GetIndustryInfo(m_clsTmp_mysql)
                            End Using
                        ' Cached under the key "011" for only 3 seconds. Callers within that
                        ' window share one GetMarketInfo result.
                        Case "011"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetMarketInfo()
                                intCacheSeconds = 3
                            End If

                        ' Five or more fields pass CBool(field 4). Four fields pass field 3 and
                        ' False. Three fields pass "" and False. Key is always passed through as
                        ' the fourth argument.
                        Case "012"
                            If vValue.Length >= 5 Then
                                str = _biz.GetMostActiveSET(vValue(0), vValue(1), vValue(2), Key, vValue(3), CBool(vValue(4)))
                            ElseIf vValue.Length > 3 Then
                                str = _biz.GetMostActiveSET(vValue(0), vValue(1), vValue(2), Key, vValue(3), False)
                            Else
                                str = _biz.GetMostActiveSET(vValue(0), vValue(1), vValue(2), Key, "", False)
                            End If

                        ' Sector impact, cached under the key "013" for 5 seconds.
                        Case "013"

                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else

                                str = _biz.GetSectorImpact()
                                intCacheSeconds = 5
                            End If
                        Case "014"
                            ' Opens a PRS connector just for GetSymbolImpactSET and disposes it
                            ' afterwards.
                            Using clsPrsL1 As New TorneRel.Libraries.Database.MySQLConnector(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                str = _biz.GetSymbolImpactSET(vValue(0), clsPrsL1)
                            End Using
                        Case "015"
                            str = _biz.GetImpactSET(vValue(0))
                        Case "016"
                            str = _biz.GetCompareAVG(vValue(0))
                        Case "017"
                            Using m_clsTmp_mysql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                str = _biz.GetSectorIndex(vValue(0), m_clsTmp_mysql)
                            End Using
                        Case "018"
                            str = _biz.GetIndustry()
                        Case "019"
                            str = _biz.GetPriceHighLow(vValue(0))
                        Case "020"
                            ' "020", "021" and "022" each cache their result for 5 seconds under
                            ' their own command code.
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s

                            Else

                                str = _biz.GetForeignIndex
                                intCacheSeconds = 5
                            End If
                        Case "021"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s

                            Else
                                str = _biz.GetForeignExchange
                                intCacheSeconds = 5
                            End If
                        Case "022"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s

                            Else
                                str = _biz.GetCommodities
                                intCacheSeconds = 5
                            End If
                        Case "023"
                            str = _biz.GetSectoralIndices()
                        Case "024"
                            Using m_clsTmp_mysql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                str = _biz.GetSectorBroadcast(m_clsTmp_mysql)
                            End Using
                        Case "025"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                intCacheSeconds = 300
                            End If
                        Case "026"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                ' Odd-lot data, cached 300 seconds under the key "026".
                                str = _biz.GetLastOddLot()
                                intCacheSeconds = 300
                            End If
                        Case "027"
                            str = _biz.GetSecReconcile(vValue(0))
                        Case "028"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                ' Comparison dates, cached 300 seconds under the key "028".
                                str = _biz.GetCompareDate()
                                intCacheSeconds = 300
                            End If
                        Case "029"
                            str = _biz.GetPriceSET50SET100(vValue(0))

                        ' Logs field 0 as a bid/offer volume symbol of interest before fetching.
                        Case "030"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.BidOfferVolume, vValue(0))
                            str = _biz.GetBidOfferVolSETNew(vValue(0))
                        Case "031"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.PriceANDFundamental, vValue(0))
                            str = _biz.GetPriceAndFundamentalNew(vValue(0))

                        ' GetWarrant receives the whole vValue array together with PRS and PSIMS
                        ' wrappers. Failures are logged and rethrown with the prefix "WebServices
                        ' Warrant[032]". The outer Catch then returns that text as the reply after
                        ' logging it a second time.
                        Case "032"
                            Try
                                Using m_clsTmp_mysql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                    Using clsMySQLPSIMS As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_PSIMS_IP)
                                        str = _biz.GetWarrant(vValue, m_clsTmp_mysql, clsMySQLPSIMS)
                                    End Using
                                End Using
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                                Throw New Exception("WebServices Warrant[032]" & ex.Message)
                            End Try


                        ' Passes the fixed trailing arguments "0", "", "" and 0, whereas "081"
                        ' passes fields 2 to 5 to the same method.
                        Case "033"
                            str = _biz.GetVolumeAtPrice(Key, vValue(0), vValue(1), "0", "", "", 0)
                        Case "034"
                            ' Logs field 0 as a SET portfolio symbol before returning its price.
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.PortfolioSET, vValue(0))
                            str = _biz.GetSymbolPrice(vValue(0))
                        Case "035"
                            str = _biz.GetBidOfferAFET(vValue(0))
                        Case "036"
                            str = _biz.GetMostActiveTFEX(vValue(0))

                        Case "037"
                            ' Logs field 0, then opens TFEX and PRS connectors for
                            ' GetBidOfferTFEXNew. Both are disposed after the call.
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.ThreeBestBidOfferTFEX, vValue(0))

                            Using clsTFEXL1 As New TorneRel.Libraries.Database.MySQLConnector(_biz.strUsername, _biz.strPassword, _biz.strDB_TFEX_IP)
                                Using clsPrs As New TorneRel.Libraries.Database.MySQLConnector(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                    str = _biz.GetBidOfferTFEXNew(vValue(0), clsTFEXL1, clsPrs)
                                End Using
                            End Using


                        Case "038"
                            str = _biz.GetPriceTFEX(vValue(0))
                        Case "039"
                            str = _biz.GetPriceAFET(vValue(0))
                        Case "040"
                            str = _biz.GetOpenInterestTFEX(vValue(0))
                        Case "041"
                            str = _biz.GetMixQuoteAFET(vValue(0))


                        ' Logs field 0 as a 246-2 form symbol of interest. Needs three fields.
                        Case "044"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.Form246_2, vValue(0))
                            str = _biz.Get246Data(vValue(0), vValue(1), vValue(2))
                        Case "045"
                            ' Spread data, cached 300 seconds under the key "045".
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetSpeard()
                                intCacheSeconds = 300
                            End If

                        Case "047"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.PortfolioTFEX, vValue(0))
                            str = _biz.GetLastPriceTFEX(vValue(0))
                        ' Field 0 holds ";"-separated "symbol,period" pairs. Each non-empty pair
                        ' appends GetDailyPriceTFEX followed by "*", and an empty pair appends
                        ' only "*". Example: "A,1;;B,2" gives r1 + "*" + "*" + r2 + "*". One TFEX
                        ' wrapper serves the whole loop. An empty field 0 leaves str "". A pair
                        ' without a comma throws. Failures are rethrown with the prefix
                        ' "WebServices PriceTFEX[048]".
                        Case "048"
                            Try
                                Dim result As New Text.StringBuilder
                                Dim aryData() As String = Nothing
                                Dim strSymbolPeriod() As String = Nothing
                                If vValue(0).Length > 0 Then
                                    strSymbolPeriod = vValue(0).Split(";")
                                    Using m_mySql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_TFEX_IP)
                                        For i As Integer = 0 To strSymbolPeriod.Length - 1
                                            With result
                                                If (strSymbolPeriod(i).Length > 0) Then
                                                    aryData = strSymbolPeriod(i).Split(",")
                                                    result.Append(_biz.GetDailyPriceTFEX(m_mySql, aryData(0), aryData(1)) & "*")
                                                Else
                                                    result.Append("*")
                                                End If
                                            End With
                                        Next
                                    End Using
                                    str = result.ToString
                                    _biz.NormalizeString(str)
                                End If

                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                                Throw New Exception("WebServices PriceTFEX[048]" & ex.Message)
                            End Try

                        ' TFEX portfolio constants, cached 300 seconds.
                        Case "049"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetTFEXPortfolioConstants()
                                intCacheSeconds = 300
                            End If
                        Case "050"
                            str = _biz.GetLastPriceAFETPortfolio(vValue(0))

                        Case "051"
                            str = _biz.GetMostActiveAFET(vValue(0))

                        ' Field 1, when present, goes through CBool; otherwise False is passed.
                        Case "052"
                            If vValue.Length >= 2 Then
                                str = _biz.GetMostActivePO(vValue(0), CBool(vValue(1)))
                            Else
                                str = _biz.GetMostActivePO(vValue(0), False)
                            End If
                        Case "055"
                            ' Needs seven fields, all passed positionally.
                            str = _biz.GetGraphReturnAnalysis_3_3_6(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6))

                        Case "056"
                            str = _biz.GetTradeLog(vValue(0), vValue(1), vValue(2))
                        ' "057" and "073" call the _old variants, while "085" and "086" call the
                        ' current ones with 300-second caching.
                        Case "057"
                            str = _biz.GetAtoAtcTime_old()

                        Case "058"
                            str = _biz.GetTopRanking(vValue(0), vValue(1))

                        Case "059"
                            str = _biz.GetNetProfit(vValue(0), vValue(1), vValue(2))

                        ' "062" and "063" each cache their result 300 seconds under the bare
                        ' command code.
                        Case "062"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetDefaultSymbol
                                intCacheSeconds = 300
                            End If
                        Case "063"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetSpreadPrice
                                intCacheSeconds = 300
                            End If
                        Case "064"
                            str = _biz.GetPrevSET50()
                        Case "065"
                            str = _biz.GetBroadcastServerIP()


                        ' With fewer than five fields, only fields 0 and 1 are used, followed by
                        ' False, "" and "".
                        Case "066"
                            If vValue.Length >= 5 Then
                                str = _biz.GetBrokerMessages(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4))
                            Else
                                str = _biz.GetBrokerMessages(vValue(0), vValue(1), False, "", "")
                            End If

                        Case "067"
                            str = _biz.GetBrokerAdminService

                        Case "068"
                            str = _biz.GetTradeLogTFEX(vValue(0), vValue(1), vValue(2))

                        Case "069"
                            ' Same fixed trailing arguments as "033", applied to TFEX.
                            str = _biz.GetVolumeAtPriceTFEX(Key, vValue(0), vValue(1), "0", "", "", 0)

                        Case "070"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.BidOfferVolumeTFEX, vValue(0))
                            str = _biz.GetBidOfferVolTFEX(vValue(0))
                        ' "071" and "072" cache board status for 300 seconds under their command
                        ' codes.
                        Case "071"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetIndexBoardRefStatus
                                intCacheSeconds = 300
                            End If
                        Case "072"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetIndexBoardMarketStatus
                                intCacheSeconds = 300
                            End If
                        Case "073"
                            str = _biz.GetTradingHours_old()
                        Case "074"
                            str = _biz.GetTradeLogCount(vValue(0), vValue(1), vValue(2), vValue(3))
                        Case "075"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetAlertSettingMemo()
                                intCacheSeconds = 300
                            End If

                        ' Max graph description, cached 300 seconds.
                        Case "077"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetGraphMaxDescription
                                intCacheSeconds = 300
                            End If
                        ' Logs field 0 for dividend analysis; needs three fields.
                        Case "078"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.DividendAnalysis, vValue(0))
                            str = _biz.GetDividendAnalysisNew(vValue(0), vValue(1), vValue(2))
                        Case "079"
                            str = _biz.GetOpenForm56(vValue(0))
                        Case "080"
                            str = _biz.GetTop30PE(vValue(0), vValue(1), vValue(2), vValue(3))
                        Case "081"
                            ' "081" and "082" log field 0 and pass Key and six fields to the
                            ' volume-at-price methods.
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.VolumeAnalysis, vValue(0))
                            str = _biz.GetVolumeAtPrice(Key, vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5))
                        Case "082"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.VolumeAnalysisTFEX, vValue(0))
                            str = _biz.GetVolumeAtPriceTFEX(Key, vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5))
                        ' The comparison operator defaults to ">=" and is replaced by field 7 when
                        ' non-empty. Field 6, when non-empty, goes through CBool. Fields 0 to 5
                        ' are required.
                        Case "083"
                            Dim blnIsBehindDate As Boolean = False
                            Dim strOp As String = ">="
                            If vValue.Length >= 8 Then
                                If vValue(7) <> "" Then
                                    strOp = vValue(7)
                                End If
                            End If
                            If vValue.Length >= 7 Then
                                If vValue(6) <> "" Then
                                    blnIsBehindDate = CBool(vValue(6))
                                End If
                            End If

                            str = _biz.GetCompareAvgVol5(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), blnIsBehindDate, strOp)
                        ' After the query, only keys other than _biz.KeyAuth get a superior-log
                        ' entry with code 304. In practice those are session-admitted user keys.
                        ' The same pattern appears in "090" to "093", "1009" and "0026" with their
                        ' own codes.
                        Case "084"
                            str = _biz.GetBuySellTrend(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5))
                            If (Key <> "") AndAlso (_biz.KeyAuth <> Key) Then
                                _biz.UpdateSuperiorLog(Key, 304)
                            End If


                        Case "085"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetAtoAtcTime()
                                intCacheSeconds = 300
                            End If
                        Case "086"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetTradingHours()
                                intCacheSeconds = 300
                            End If
                        Case "087"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.CombinationSeries, vValue(0))
                            str = _biz.GetCombinationSeries(vValue(0))
                            'Combination Future
                        Case "089"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.TFEXOptionQuote, vValue(0))
                            str = _biz.GetTFEXPriceOption(vValue(0))

                        Case "090"
                            str = _biz.GetBetaViewBySector(vValue(0), vValue(1), vValue(2))
                            If (Key <> "") AndAlso (Key <> _biz.KeyAuth) Then
                                'Superior Log
                                _biz.UpdateSuperiorLog(Key, 242)
                            End If

                        ' Writes the superior log only; str stays "".
                        Case "091"
                            If (Key <> "") AndAlso (Key <> _biz.KeyAuth) Then
                                'Superior Log
                                _biz.UpdateSuperiorLog(Key, 310)
                            End If
                        Case "092"
                            If (Key <> "") AndAlso (Key <> _biz.KeyAuth) Then
                                'Superior Log
                                _biz.UpdateSuperiorLog(Key, 312)
                            End If
                            ' A third field is passed as given; with only two fields, False is
                            ' passed.
                            If vValue.Length > 2 Then
                                str = _biz.GetPriceSETAdvance(vValue(0), vValue(1), vValue(2))
                            Else
                                str = _biz.GetPriceSETAdvance(vValue(0), vValue(1), False)
                            End If
                        ' The raw Param, not vValue, is decompressed as a whole using
                        ' strTempRequestKey, which equals Key for this call, and only then split
                        ' on "|". The decompressed text needs at least two fields, or the call
                        ' throws.
                        Case "092_C"
                            Dim vTemp() As String = Nothing
                            Dim strUncompressData As String = ""
                            strUncompressData = _biz.UnCompressData(Param, Me.strTempRequestKey)
                            vTemp = Split(strUncompressData, "|", , CompareMethod.Text)
                            If (Key <> "") AndAlso (Key <> _biz.KeyAuth) Then
                                'Superior Log
                                _biz.UpdateSuperiorLog(Key, 312)
                            End If
                            If vTemp.Length > 2 Then
                                str = _biz.GetPriceSETAdvance(vTemp(0), vTemp(1), vTemp(2))
                            Else
                                str = _biz.GetPriceSETAdvance(vTemp(0), vTemp(1), False)
                            End If
                        ' A result is produced only when exactly six fields are sent. Any other
                        ' count returns "" but still writes superior-log code 311.
                        Case "093"
                            If vValue.Length = 6 Then
                                str = _biz.GetAdvanceTechnicalScan(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5))
                            End If
                            If (Key <> "") AndAlso (Key <> _biz.KeyAuth) Then
                                'Superior Log
                                _biz.UpdateSuperiorLog(Key, 311)
                            End If
                        Case "094"
                            str = _biz.GetFundamental(vValue(0), vValue(1))
                        Case "095"
                            str = _biz.GetDetailForecast(vValue(0), vValue(1))
                            'Futures
                        Case "097"
                            str = _biz.GetFuturesAnalysis(vValue(0))

                        Case "099"
                            Using m_clsTmp_mysql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_PRS_IP)
                                str = _biz.GetDictSymbol(vValue(0), m_clsTmp_mysql)
                            End Using
                        ' Takes no parameters.
                        Case "1000"
                            str = _biz.GetTestProxyAuthen()

                        ' Same subscribe-code routing as "109": codes "88", "79" and "78" take the
                        ' BySubscribe variant, and a missing second field becomes "".
                        Case "1001"

                            Dim strAPISubscribeCode As String() = vValue(0).Split("-")

                            Dim strSubscribeCodeApi As String = Trim(strAPISubscribeCode(0))

                            If strSubscribeCodeApi = "88" OrElse strSubscribeCodeApi = "79" OrElse strSubscribeCodeApi = "78" Then
                                If vValue.Length >= 2 Then
                                    str = _biz.GetGroupConfigAuthenBySubScribe(vValue(0), vValue(1))
                                Else
                                    str = _biz.GetGroupConfigAuthenBySubScribe(vValue(0), "")
                                End If
                            Else
                                If vValue.Length >= 2 Then
                                    str = _biz.GetGroupConfigAuthen(vValue(0), vValue(1))
                                Else
                                    str = _biz.GetGroupConfigAuthen(vValue(0), "")
                                End If
                            End If
                        Case "1002"
                            str = _biz.GetStockQuarter(vValue(0), vValue(1), vValue(2), vValue(3))

                        Case "1003"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.BetaViewBySymbol, vValue(0))
                            str = _biz.GetBetaView(vValue(0), vValue(1), vValue(2))
                        Case "1004"
                            str = _biz.GetProbabilityAnalysis(vValue(0), vValue(1))

                        Case "1005"
                            str = _biz.CheckTradingDay()

                        Case "1006"
                            str = _biz.SetFlagKETrade(vValue(0))

                        ' Logs field 0 first. A single field uses 6 and False for the other two
                        ' arguments. Otherwise fields 1 and 2 are both required.
                        Case "1007"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.ShortFinancialAnalysis, vValue(0))
                            If vValue.Length = 1 Then
                                str = _biz.GetShortFinancial(vValue(0), 6, False)
                            Else
                                str = _biz.GetShortFinancial(vValue(0), vValue(1), vValue(2))
                            End If

                        Case "1008"
                            str = _biz.CheckSSO(vValue(0), vValue(1))

                        ' Ten or more fields pass field 9. Nine fields pass "" in its place. Eight
                        ' fields pass False and "". Fewer than eight throw.
                        Case "1009"
                            If vValue.Length > 9 Then
                                str = _biz.GetTotalScan(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), vValue(7), vValue(8), vValue(9))
                            ElseIf vValue.Length > 8 Then
                                str = _biz.GetTotalScan(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), vValue(7), vValue(8), "")
                            Else
                                str = _biz.GetTotalScan(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), vValue(7), False, "")
                            End If
                            If (Key <> "") AndAlso (Key <> _biz.KeyAuth) Then
                                'Superior Log
                                _biz.UpdateSuperiorLog(Key, 314)
                            End If

                        Case "1010"
                            str = _biz.GetBrokerList

                        Case "1011"
                            str = _biz.GetProductServices

                        Case "1012"
                            str = _biz.SetValueAutorun(vValue(0), vValue(1))


                        Case "0013"
                            str = _biz.GetTOP30MostActiveSET(vValue(0), vValue(1), vValue(2))

                        Case "0014"
                            str = _biz.GetSmartAlert(vValue(0))

                        Case "0015"
                            str = _biz.GetSmartAlertDetail(vValue(0), vValue(1), vValue(2), vValue(3))

                        Case "0016"
                            str = _biz.GetSmartAlertEmail(vValue(0))

                        Case "0017"
                            str = _biz.SettingSmartAlertEmail(vValue(0), vValue(1))

                        Case "0018"
                            str = _biz.GetListInterestTFEXAndCurrency(vValue(0))

                        Case "0019"
                            ' "0019" and "0020" log field 0 for trade-log features before the
                            ' cached trade-log queries.
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.TradeLog, vValue(0))
                            str = _biz.GetTradelogCache(vValue(0), vValue(1), vValue(2))

                        Case "0020"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.TradLogTFEX, vValue(0))
                            str = _biz.GetTradeLogTFEXCache(vValue(0), vValue(1), vValue(2))

                        ' The key is "0021" plus field 0, so each value of field 0 has its own
                        ' 1-hour (3600-second) entry.
                        Case "0021"
                            Dim s As String = ""
                            Try
                                strCmdCache = strCmdCache & vValue(0)
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetNewListIndexBroadTFEX(vValue(0))
                                intCacheSeconds = 3600
                            End If
                        ' All-symbol TFEX form data, cached for one hour under the key "0022".
                        Case "0022"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetTFEXCreateFormAllSymbol()
                                intCacheSeconds = 3600
                            End If

                        Case "0023"
                            str = _biz.GetPutThroughSummary()

                        Case "0024"
                            str = _biz.GetBlockTradeSummary()

                        ' The text "new" in field 1, in any case, is replaced by True, which the
                        ' String array stores as "True". Routing then follows the same
                        ' subscribe-code rule as "109". A single field passes False.
                        Case "0025"
                            If vValue.Length >= 2 AndAlso vValue(1).ToLower = "new" Then
                                vValue(1) = True
                            End If

                            Dim strAPISubscribeCode As String() = vValue(0).Split("-")

                            Dim strSubscribeCodeApi As String = Trim(strAPISubscribeCode(0))

                            If strSubscribeCodeApi = "88" OrElse strSubscribeCodeApi = "79" OrElse strSubscribeCodeApi = "78" Then
                                If vValue.Length >= 2 Then
                                    str = _biz.GetConfigTitleBySubscribe(vValue(0), vValue(1))
                                Else
                                    str = _biz.GetConfigTitleBySubscribe(vValue(0), False)
                                End If
                            Else
                                If vValue.Length >= 2 Then
                                    str = _biz.GetConfigTitle(vValue(0), vValue(1))
                                Else
                                    str = _biz.GetConfigTitle(vValue(0), False)
                                End If
                            End If
                        ' Writes superior-log code 310 for non-KeyAuth keys after the scan.
                        Case "0026"
                            str = _biz.GetScanTopFucdamental(vValue(0), vValue(1), vValue(2))
                            If (Key <> "") AndAlso (Key <> _biz.KeyAuth) Then
                                'Superior Log
                                _biz.UpdateSuperiorLog(Key, 310)
                            End If
                        Case "0027"
                            str = _biz.GetSupportSymbolPrefix(vValue(0))
                        Case "0028"
                            str = _biz.GetSymbolPrefixForSmartData
                        Case "0029"
                            str = _biz.GetRTD(vValue(0), vValue(1))
                        ' Compresses field 0 with a fixed literal key instead of Key, so the
                        ' output does not depend on the caller.
                        Case "0030"
                            str = _biz.CompressData(vValue(0), "@eft")
                        Case "0031"
                            str = _biz.UnCompressData(vValue(0), "")
                            'Upload / Download Data
                        Case "0032"
                            str = _biz.GetUploadDownloadTemplate(vValue(0), vValue(1), vValue(2))

                        Case "0033"
                            str = _biz.AddTemplate(vValue(0))
                        Case "0034"
                            str = _biz.EditTemplate(vValue(0))
                        Case "0035"
                            str = _biz.DeleteTemplate(vValue(0))
                            ' Setting Stamp Time Last Access
                        Case "0036"
                            str = _biz.CheckStampLastAccess(vValue(0))
                        Case "0037"
                            str = _biz.GetXDRanking(vValue(0))
                        Case "0038"
                            str = _biz.GetTop30Warrant(vValue(0), vValue(1), vValue(2))
                        Case "0039"
                            ' Writes a superior-log entry whose code is field 0 and returns "".
                            _biz.UpdateSuperiorLog(Key, vValue(0))
                        Case "0040"
                            str = _biz.GetMarketInfo_SmartPhone(vValue(0))
                        Case "0041"
                            str = _biz.GetMarketInfo_Symbols_SmartPhone()
                        Case "0042"
                            str = _biz.GetSourcesSymbol()
                        Case "0043"
                            str = _biz.CheckSessionWebID(vValue(0), vValue(1), vValue(2))
                        Case "0044"
                            str = _biz.LogoutFormeFinSmartPortal(vValue(0))
                        ' The key is "0045" plus field 0, cached for 3600 seconds.
                        Case "0045"
                            Dim s As String = ""
                            Try
                                strCmdCache = strCmdCache & vValue(0)
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetAllMarketCode(vValue(0))
                                intCacheSeconds = 3600
                            End If
                        Case "0046"
                            str = _biz.GetIndexBoardMarketStatusByMarketType(vValue(0))
                        ' The key is "0047" plus field 0, cached for 28800 seconds (8 hours).
                        Case "0047"
                            Dim s As String = ""
                            strCmdCache = strCmdCache & vValue(0)
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetIndexBoardRefStatusByMarketType(vValue(0))
                                intCacheSeconds = 28800
                            End If


                        Case "0048"
                            str = _biz.ExcuteLogs()
                        Case "0049"
                            str = _biz.GetTimeConfigeFinSmartCloud(vValue(0))

                        Case "0050"
                            str = _biz.GeteFinLive(vValue(0))
                        Case "0051"
                            str = _biz.GetAlleFinLive(vValue(0), vValue(1))
                        Case "0052"
                            str = _biz.GetNewsContent(vValue(0))
                        Case "0053"
                            str = _biz.GetLastestInvestorStation(vValue(0))
                        Case "0054"
                            str = _biz.GetInitialMobileConfig(vValue(0))
                        Case "0055"
                            ' A fourth field is passed as given; otherwise False is passed.
                            If vValue.Length > 3 Then
                                str = _biz.GetTop30ActiveFinSmartCloud(vValue(0), vValue(1), vValue(2), vValue(3))
                            Else
                                str = _biz.GetTop30ActiveFinSmartCloud(vValue(0), vValue(1), vValue(2), False)
                            End If

                        Case "0056"
                            str = _biz.GeteFinSpecial(vValue(0))
                        Case "0057"
                            str = _biz.GetSymbolForeFinOnMobile(vValue(0))
                        Case "0058"
                            ' Fields 0 to 2 are trimmed. With fewer than three fields, the missing
                            ' ones become "".
                            If vValue.Length >= 3 Then
                                str = _biz.GetTradeReportSummary(vValue(0).Trim, vValue(1).Trim, vValue(2).Trim)
                            Else
                                str = _biz.GetTradeReportSummary(vValue(0).Trim, "", "")
                            End If

                        Case "101SMARTCLOUD"
                            str = _biz.GetUserPermissionSmartCloud(vValue(0), "")
                        ' Four or more fields pass field 3; otherwise False is passed.
                        Case "0059"
                            'User,Key, Statu(Login/Logout), Time
                            If vValue.Length > 3 Then
                                str = _biz.StampSessionLogUser(vValue(0), vValue(1), vValue(2), vValue(3))
                            Else
                                str = _biz.StampSessionLogUser(vValue(0), vValue(1), vValue(2), False)
                            End If

                        Case "0061"
                            str = _biz.StampSessionLogUserSmartCloud(vValue(0))
                        Case "0062"
                            str = _biz.CheckStampLastAccessSmartCloud(vValue(0))
                        Case "0060"
                            If vValue.Length >= 3 Then
                                str = _biz.GetAllVideoOnMobile(vValue(0), vValue(1), vValue(2))
                            Else
                                str = _biz.GetAllVideoOnMobile(vValue(0), vValue(1), "")
                            End If

                        Case "0063"
                            str = _biz.GeteInvestorSchedule()
                        Case "0064"
                            ' A fifth field is passed when present; otherwise "".
                            If vValue.Length >= 5 Then
                                str = _biz.VerifyeFinAppUser(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4))
                            Else
                                str = _biz.VerifyeFinAppUser(vValue(0), vValue(1), vValue(2), vValue(3), "")
                            End If
                        Case "0065"
                            str = _biz.LogouteFinApp(vValue(0), vValue(1))
                        Case "0066"
                            str = _biz.GetLastVideoOnMobile(vValue(0))
                        ' Playback categories, cached for 50000 seconds (about 13.9 hours) under
                        ' "0067".
                        Case "0067"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetPlayBackCategory
                                intCacheSeconds = 50000
                            End If
                        Case "0068"
                            str = _biz.GeteFinAppRefreshNewsTime(vValue(0))
                        Case "0069"
                            str = _biz.GetTradingInformation(vValue(0))
                        Case "0070"
                            str = _biz.GetFundamentalInformation(vValue(0))
                        Case "0071"
                            ' Field 1 equal to "TH" in any case sets blnIsEng to False. A missing
                            ' or different field 1 keeps it True. "0072" applies the same rule to
                            ' GetDirectors.
                            Dim blnIsEng As Boolean = True
                            If UBound(vValue) > 0 AndAlso vValue(1).ToUpper = "TH" Then blnIsEng = False
                            str = _biz.GetCompanyName(vValue(0), blnIsEng)
                        Case "0072"
                            Dim blnIsEng As Boolean = True
                            If UBound(vValue) > 0 AndAlso vValue(1).ToUpper = "TH" Then blnIsEng = False
                            str = _biz.GetDirectors(vValue(0), blnIsEng)
                        Case "0073"
                            ' Passes Nothing for the two trailing arguments.
                            str = _biz.GetSymbolType(vValue(0), Nothing, Nothing)
                        Case "0074"
                            str = _biz.GetValueData(vValue(0), vValue(1))
                        Case "0075"
                            str = _biz.GetNetProfit_FiscalYearEnd_4_2_5_Up(vValue(0), vValue(1), vValue(2))
                        Case "0076"
                            ' Logs field 0 for net-profit analysis before the query.
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.NetProfileAnalysis, vValue(0))
                            str = _biz.GetNetProfit_Support_FiscalYearEnd(vValue(0), vValue(1), vValue(2))

                        ' Timestamp of the most-active list, cached 300 seconds.
                        Case "0077"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetMostActiveSETTimestamp
                                intCacheSeconds = 300
                            End If
                        Case "0078"
                            str = _biz.GetBrokerListeFinanceThaiApp(vValue(0))
                        Case "0079"
                            str = _biz.GetUserAccount_i2Trade(vValue(0))
                        ' Fewer than two fields return "0" without calling _biz.
                        Case "0080"
                            If vValue.Length >= 2 Then
                                str = _biz.GetAuthen_i2Trade_ForLaunch(vValue(0), vValue(1))
                            Else
                                str = "0"
                            End If

                        Case "0081"
                            str = _biz.GetNickNameAndFullName_i2Trade_Forlaunch(vValue(0))
                        Case "0082"
                            ' Logs field 0. Fields 0 to 2 are required, and field 3 defaults to
                            ' "".
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.PePbvAvgAnalysis, vValue(0))
                            If vValue.Length > 3 Then
                                str = _biz.GetPePbvAvgAnalysis(vValue(0), vValue(1), vValue(2), vValue(3))
                            Else
                                str = _biz.GetPePbvAvgAnalysis(vValue(0), vValue(1), vValue(2), "")
                            End If

                        Case "0083"
                            str = _biz.GetNewsStockInsight(vValue(0), vValue(1), vValue(2), vValue(3))

                        Case "0084"
                            str = _biz.GetStatusMarketSetAndTfex()
                        ' SET/TFEX symbols, cached for 100000 seconds (about 27.8 hours) under
                        ' "0085".
                        Case "0085"
                            Dim s As String = ""

                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetSymBolSetTfex()
                                intCacheSeconds = 100000
                            End If
                        ' Needs five fields; Key is appended as the sixth argument.
                        Case "0086"
                            str = _biz.GetShortFinDetail(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), Key)
                        ' Latest mobile videos, cached for 60000 seconds (about 16.7 hours).
                        Case "0087"
                            Dim s As String = ""

                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetLastVideoOnMobileNew()
                                intCacheSeconds = 60000
                            End If
                        ' "0088" has no statements and returns "", because VB Select Case does not
                        ' fall through.
                        Case "0088"
                        Case "0089"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.RevenueAnalysis, vValue(0))
                            str = _biz.GetRevenue(vValue(0), vValue(1), vValue(2))
                        Case "0090"
                            str = _biz.VertifyHTML5i2Trade(vValue(0))
                        Case "0091"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.PerNetProfitMarginAnalysis, vValue(0))
                            str = _biz.GetPercentNetProfitMargin(vValue(0), vValue(1), vValue(2))
                        ' Total-scan information, cached for 1800000 seconds (about 20.8 days)
                        ' under "0092".
                        Case "0092"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetTotalScanInformations
                                intCacheSeconds = 1800000
                            End If
                        Case "0093"
                            str = _biz.GetUserAccount_i2Trade_Real(vValue(0), vValue(1))
                        Case "0093N"
                            str = _biz.GetUserAccounti2TradeNew(vValue(0), vValue(1))
                        ' Needs seven fields; the platform name is passed as the literal
                        ' "Android".
                        Case "0094"
                            'Android
                            str = _biz.SendMessageBox(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), "Android")
                        Case "0097"
                            'iOS
                            str = _biz.SendMessageBoxForiOS(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6))
                        ' An empty field 0 does nothing. Otherwise "SMA", "HHV" and "LLV",
                        ' compared in upper case, pick the indicator query. Any other value leaves
                        ' str "".
                        Case "0098"
                            Select Case vValue(0)
                                Case ""
                                Case Else
                                    Select Case vValue(0).ToUpper
                                        Case "SMA"
                                            str = _biz.GetDataTechnicalIndicator()
                                        Case "HHV"
                                            str = _biz.GetDataTechnicalIndicatorHHV()
                                        Case "LLV"
                                            str = _biz.GetDataTechnicalIndicatorLLV()
                                    End Select
                            End Select
                        Case "0099"
                            str = _biz.GetSectorByShare(vValue(0))
                        Case "0100"
                            str = _biz.GetFeatureTypeHtml5(vValue(0))
                        Case "0101"
                            str = _biz.GetNewsColimnist(vValue(0))
                        Case "0102"
                            str = _biz.GetShortFinancialQuarter(vValue(0), vValue(1), vValue(2))
                        Case "HTML001"
                            If vValue.Length >= 3 Then
                                str = _biz.SetTemplateHTML5(vValue(0), vValue(1), vValue(2))
                            Else
                                str = _biz.SetTemplateHTML5(vValue(0), vValue(1), "N")
                            End If
                        Case "HTML002"
                            str = _biz.SetHtml5GeneralConfig(vValue(0), vValue(1))
                        Case "HTML003"
                            str = _biz.GetHtml5GeneralConfig(vValue(0))
                        Case "HTML004"
                            str = _biz.GetHtml5UserTemplate(vValue(0))
                        Case "HTML005"
                            str = _biz.GetHTML5SetFlow(vValue(0))
                        Case "HTML006"
                            str = _biz.SetCustomizeTemplateWindowStartUp(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4))
                        Case "HTML007"
                            str = _biz.GetCustomizeTemplateWindowStartUp(vValue(0))
                        Case "HTML008"
                            str = _biz.DeleteCustomizeTemplateWindowStartUp(vValue(0), vValue(1))
                        Case "HTML009"
                            str = _biz.DeleteCustomizeTemplateWindow(vValue(0), vValue(1))
                        ' Same field layout and day-type default as "003COMMA", plus field 17 as a
                        ' news type (default ""). No interest symbol is logged.
                        Case "HTML010"
                            Dim rows As Integer = 50
                            If (vValue.Length - 1) >= 14 Then
                                rows = vValue(14)
                            End If
                            Dim strFilter As String = ""
                            If (vValue.Length - 1) >= 15 Then
                                strFilter = vValue(15)
                            End If
                            Dim intDayShowNewsType As Integer
                            If _biz.CustomerID = "0" Then
                                intDayShowNewsType = 3
                            Else
                                intDayShowNewsType = 12
                            End If

                            If (vValue.Length - 1) >= 16 Then
                                intDayShowNewsType = CInt(vValue(16))
                            End If
                            Dim strTypeNews As String = ""
                            If (vValue.Length - 1) >= 17 Then
                                strTypeNews = vValue(17)
                            End If
                            str = _biz.GetNewsSQLForHtml5(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), vValue(7), vValue(8), vValue(9), vValue(10), vValue(11), vValue(12), vValue(13), rows, strFilter, True, Key, intDayShowNewsType, strTypeNews)
                        Case "HTML011"
                            str = _biz.GetPopularVideo()
                        Case "HTML012"
                            str = _biz.GetHtml5StandardTemplate(vValue(0))
                        Case "HTML013"
                            str = _biz.DeleteCustomizeTemplate(vValue(0), vValue(1))
                        ' Reachable from Html5ReturnValue without a session check, but ReturnValue
                        ' still requires Key to equal _biz.KeyAuth for this case to run.
                        Case "HTML014"
                            str = _biz.SetHtml5IdentificationUserId(vValue(0), vValue(1))
                        Case "HTML015"
                            str = _biz.SetHtml5StandardTemplate(vValue(0), vValue(1))
                        Case "0103"
                            str = _biz.GetNewMarketInfoTfexStructure()
                        Case "0104"
                            str = _biz.GetNewMarketInfoTfexData()
                        Case "0105"
                            str = _biz.GetNewMarketInfoTfexStatus()
                        Case "0106"
                            str = _biz.GetIndicatorMaker()
                        Case "0107"
                            str = _biz.GetAllServerVariables()(vValue(0))

                        Case "0108"
                            If vValue.Length >= 5 Then
                                str = _biz.GetNVDRCostAvgAnalysis(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4))
                            Else
                                str = _biz.GetNVDRCostAvgAnalysis(vValue(0), vValue(1), vValue(2), vValue(3), "")
                            End If

                        ' With two fields, the remaining arguments default to "previous", "", ""
                        ' and "". With more, fields 2 to 5 are all required.
                        Case "0109"
                            If vValue.Length <= 2 Then
                                str = _biz.GetAccumulateNVDRRanking(vValue(0), vValue(1), "previous", "", "", "")
                            Else
                                str = _biz.GetAccumulateNVDRRanking(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5))
                            End If
                        Case "0110"
                            str = _biz.GetShortFinancialQuarterOfYear(vValue(0), vValue(1))
                        Case "0111"
                            If vValue.Length >= 2 Then
                                str = _biz.GetMostActiveDW(vValue(0), vValue(1))
                            Else
                                str = _biz.GetMostActiveDW(vValue(0), False)
                            End If
                        Case "0112"
                            str = _biz.GetElementForTotalScan()
                        Case "0113"
                            str = _biz.GetFundamentalStatusDetail(vValue(0))
                        Case "0114"
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.FundamentalStatus, vValue(0))
                            str = _biz.GetFundamentalStatusValue(vValue(0), vValue(1), vValue(2))
                        Case "0115"
                            str = _biz.GetLastPriceForIRPlus(vValue(0))

                        Case "0116"
                            str = _biz.GetFundamentalGradeRanking(vValue(0), vValue(1), vValue(2))


                        Case "0117"
                            str = _biz.GetLastPriceSET()
                        Case "0118"
                            str = _biz.GetIndustryMAI()
                        Case "0119"
                            str = _biz.StampLogNews(vValue(0), vValue(1), vValue(2), vValue(3), "")
                        Case "0120"
                            ' Handles zero, one or two fields. Because Split always yields at
                            ' least one entry, the final Else branch is reached only if vValue is
                            ' somehow empty.
                            If vValue.Length >= 2 Then
                                str = _biz.GetSymbolHoliday(vValue(0), vValue(1))
                            ElseIf vValue.Length >= 1 Then
                                str = _biz.GetSymbolHoliday(vValue(0), "")
                            Else
                                str = _biz.GetSymbolHoliday("", "")
                            End If
                        Case "0121"
                            ' Receives the whole vValue array.
                            str = _biz.GetUserPermissionNew(vValue)
                        Case "0122"
                            str = _biz.CheckTakeOverSmartPortalWitheFinMobile(vValue(0), vValue(1))
                        Case "0123"
                            str = _biz.SetSessionForTakeOver(vValue(0), vValue(1))
                        Case "0124"
                            ' Passes the original trimmed Cmd, which still contains any "#",
                            ' rather than strCmdCache.
                            str = _biz.GetFundamentalRanking(Cmd, vValue(0), vValue(1), vValue(2))
                        Case "0125"
                            str = _biz.GetComparatiiveRelativeStrength(vValue(0), vValue(1))
                        Case "0126"
                            str = _biz.GetBidOfferSymbol(vValue(0))
                            'GetVersionAppDeploy
                        Case "TEMPLATE001"
                            str = _biz.GetVersionAppDeploy(vValue(0), vValue(1))

                        Case "0127"
                            str = _biz.GetNDVRTradeValueRanking(vValue(0), vValue(1))
                        Case "0128"
                            str = _biz.GetDateTimeStampPrev5NDVRTradeValueRanking()
                        Case "0129"
                            ' A single field passes "" as the second argument.
                            If vValue.Length <= 1 Then
                                str = _biz.GetTotalScanParameter(vValue(0), "")
                            Else
                                str = _biz.GetTotalScanParameter(vValue(0), vValue(1))
                            End If
                        Case "0130"
                            ' Logs field 0. Two fields pass False as the third argument, and three
                            ' or more pass field 2.
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.FScoreGScoreAnalysis, vValue(0))
                            If vValue.Length <= 2 Then
                                str = _biz.GetFGScore(vValue(0), vValue(1), False)
                            Else
                                str = _biz.GetFGScore(vValue(0), vValue(1), vValue(2))
                            End If
                        ' Total-scan parameter names, cached for 1800000 seconds under "0131".
                        Case "0131"
                            Dim s As String = ""
                            Try
                                s = CStr(Context.Cache(strCmdCache))
                            Catch ex As Exception
                                _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                            End Try
                            If s <> "" Then
                                str = s
                            Else
                                str = _biz.GetTotalScanParamChangeName
                                intCacheSeconds = 1800000
                            End If
                        Case "0132"
                            ' Uses the AFET server address, unlike the PRS wrappers used
                            ' elsewhere.
                            Using m_clsTmp_mysql As New TorneRel.Libraries.Database.MySQL(_biz.strUsername, _biz.strPassword, _biz.strDB_AFET_IP)
                                str = _biz.GetSymbolTORU_2016(m_clsTmp_mysql)
                            End Using
                        Case "0133"
                            str = _biz.InsertAcceptedTradeDiscliamer(vValue(0), vValue(1))
                        Case "0134"
                            str = _biz.InsertLogHorizontalTrade(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), vValue(7))

                        Case "GARDALIO_001"
                            str = _biz.GetNewsForGARDALIO(vValue(0))
                        Case "GARDALIO_002"
                            str = _biz.GetMasterTable()
                        Case "GARDALIO_003"
                            ' Exactly two fields are used as given. Any other count calls with two
                            ' empty strings.
                            If vValue.Length = 2 Then
                                str = _biz.GetDataToday(vValue(0), vValue(1))
                            Else
                                str = _biz.GetDataToday("", "")
                            End If
                        Case "0135"
                            str = _biz.KeepLogSendOrder(vValue(0))
                        Case "0136"
                            str = _biz.KeepLogGraphUsingIndicator(vValue(0), Key)
                        Case "0137"
                            ' Logs field 0 for PE/PBV zone analysis; needs six fields.
                            _biz.KeepLogUserInterestSymbol(Key, BizDAL.FeatureType.PePbvZoneAnalysis, vValue(0))
                            str = _biz.GetPE_PBVZoneNew(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5))
                        Case "0138"
                            str = _biz.EfinStockPickUpLog(vValue(0), vValue(1))
                        Case "0139"
                            str = _biz.CheckRemindUserExpired(vValue(0))
                        Case "0140"
                            str = _biz.GetNewsFrIdxCategory(vValue(0))
                        Case "0141"
                            ' A second field is passed as given; otherwise False is passed.
                            If vValue.Length >= 2 Then
                                str = _biz.GetPriceFundNormal(vValue(0), vValue(1))
                            Else
                                str = _biz.GetPriceFundNormal(vValue(0), False)
                            End If

                        Case "0142"
                            str = _biz.GetFundBrokerList(Nothing)
                        Case "0143"
                            str = _biz.GetFundCategory(Nothing)
                        Case "0144"
                            ' Four or more fields pass field 3 and skip field 2. Fewer fields pass
                            ' False.
                            If vValue.Length >= 4 Then 'Update
                                str = _biz.GetPriceFundAdvance(vValue(0), vValue(1), vValue(3))
                            Else
                                str = _biz.GetPriceFundAdvance(vValue(0), vValue(1), False)
                            End If
                        ' Up to three fields pass "" as the fourth argument. All values are
                        ' trimmed.
                        Case "0145"
                            If vValue.Length <= 3 Then
                                str = _biz.GetFundRanking(vValue(0).Trim, vValue(1).Trim, vValue(2).Trim, "")
                            Else
                                str = _biz.GetFundRanking(vValue(0).Trim, vValue(1).Trim, vValue(2).Trim, vValue(3).Trim)
                            End If
                        Case "HTML097"
                            str = _biz.InsertLogToCassandra()
                        ' The FUND_ and most TRADE_LINE cases set blnFlag, so their results are
                        ' compressed with Key even without "#". TRADE_LINE_0005 does not set it,
                        ' so its reply stays plain text.
                        Case "FUND_SCREENER_PARAMETERS"
                            blnFlag = True
                            If vValue.Length = 2 Then
                                str = _biz.GetFundScreenerParameters(vValue(0), vValue(1))
                            Else
                                str = _biz.GetFundScreenerParameters(vValue(0), "")
                            End If

                        Case "FUND_SCREENING_DATA"
                            blnFlag = True
                            str = _biz.GetFundScreeningData(Key, vValue(0))

                        Case "GET_FUND_FACT_SHEET_URL"
                            str = _biz.GetFundFactSheetUrl()
                            blnFlag = True
                        Case "0146"
                            str = _biz.GetLogUserUsageFeatureToJenkins(vValue(0))
                        Case "0147"
                            str = _biz.GetLogUserUsageGraphUsingIndicatorToJenkins(vValue(0))
                        Case "0148"
                            str = _biz.GetLogFundTagRequest(vValue(0))
                        Case "0149"
                            ' A missing second field is passed as "".
                            If vValue.Length >= 2 Then
                                str = _biz.GetLauncherConfigStockPickUp(vValue(0), vValue(1))
                            Else
                                str = _biz.GetLauncherConfigStockPickUp(vValue(0), "")
                            End If
                            'TRADE_LINE
                        Case "TRADE_LINE_0001"
                            str = _biz.GetTradeLineOrderByUserId(vValue(0), vValue(1))
                            blnFlag = True
                        Case "TRADE_LINE_0002"
                            ' Needs ten fields, passed positionally.
                            str = _biz.SaveNewTradeLineOrder(vValue(0), vValue(1), vValue(2), vValue(3), vValue(4), vValue(5), vValue(6), vValue(7), vValue(8), vValue(9))
                            blnFlag = True
                        Case "TRADE_LINE_0003"
                            str = _biz.CancelTradeLineOrder(vValue(0), vValue(1))
                            blnFlag = True
                        Case "TRADE_LINE_0004"
                            str = _biz.SaveExpriedTradeLineOrder(vValue(0), vValue(1))
                            blnFlag = True
                        Case "TRADE_LINE_0005"
                            str = _biz.GetTradeLineOrderStatus(vValue(0))
                        Case "TRADE_LINE_0006"
                            str = _biz.DeleteTradeLineOrder(vValue(0), vValue(1))
                            blnFlag = True
                        Case "TRADE_LINE_0007"
                            str = _biz.SaveTradeLineOrderStatus(vValue(0), vValue(1), vValue(2))
                            blnFlag = True
                        Case "TRADE_LINE_0008"
                            str = _biz.SaveSendTradeLineOrder(vValue(0), vValue(1))
                            blnFlag = True
                        Case "TRADE_LINE_0009"
                            str = _biz.KeepLogTradeLineOrderAcceptTerms(vValue(0), vValue(1))
                            blnFlag = True

                    End Select
                End If

                ' Caching happens before compression, so the stored text is always the plain
                ' result, and each cache hit is compressed again with the current caller's Key.
                ' The entry has an absolute expiry of intCacheSeconds from now and no sliding
                ' expiry (TimeSpan.Zero). A Nothing result is stored as "".
                If intCacheSeconds > 0 Then
                    Try
                        If str Is Nothing Then str = ""
                        str = str.Trim
                        Context.Cache.Insert(strCmdCache, str, Nothing, DateTime.Now.AddSeconds(intCacheSeconds), TimeSpan.Zero)
                    Catch ex As Exception
                        _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
                    End Try
                End If

                ' Runs for both cached and fresh results, so a "#" request never receives
                ' uncompressed text.
                If blnFlag Then
                    str = _biz.CompressData(str, Key)
                End If
                Return str

            Else
                ' Returned without compression and without any cache write.
                str = ""
                Return ("Key Error")
            End If
        Catch ex As Exception
            ' Catches everything thrown inside the Try, including the rethrown "032" and "048"
            ' exceptions and IndexOutOfRangeException from short parameter lists. After logging,
            ' the raw exception message is returned in place of data.
            _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
            Return (ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the bytes of StandardTheme\&lt;name&gt;.xml under the application folder. They are
    ''' cached in Application state under "xml." plus the name and kept there for the application's
    ''' lifetime. On any failure, such as a missing file or a name that resolves outside the folder,
    ''' the error is logged and Nothing is returned.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function GetThemeBinaryFile(ByVal NameTheme As String) As Byte()
        Dim iFileLen As Integer
        ' With iFileLen still 0 this starts as a one-byte array. Both branches below replace it.
        Dim sReturn(iFileLen) As Byte
        Try

            If HttpContext.Current.Application("xml." & NameTheme) IsNot Nothing Then
                sReturn = CType(HttpContext.Current.Application("xml." & NameTheme), Byte())
            Else
                ' The path goes through GetPathInsideFolder, so a name whose ".." segments lead
                ' outside StandardTheme throws FileNotFoundException and the method returns
                ' Nothing.
                Dim fs As New System.IO.FileStream(GetPathInsideFolder(HttpContext.Current.Request.PhysicalApplicationPath & "StandardTheme\", NameTheme & ".xml"), IO.FileMode.Open, IO.FileAccess.Read)
                iFileLen = fs.Length
                ' Sized to exactly the file length. For an empty file this gives ReDim
                ' sReturn(-1), a zero-length array.
                ReDim sReturn(iFileLen - 1)
                fs.Read(sReturn, 0, iFileLen)
                fs.Close()
                ' Stored only after a successful read, so a failed load is retried on the next
                ' call.
                HttpContext.Current.Application("xml." & NameTheme) = sReturn
            End If

        Catch ex As Exception
            _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
            sReturn = Nothing
        End Try
        Return (sReturn)
    End Function

    ''' <summary>
    ''' Same read-once-and-cache pattern as GetThemeBinaryFile, but for
    ''' StandardTheme\&lt;name&gt;.jpg under the Application key "pic." plus the name.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function GetPictureThemeBinaryFile(ByVal NameTheme As String) As Byte()
        Dim iFileLen As Integer
        Dim sReturn(iFileLen) As Byte
        Try

            If HttpContext.Current.Application("pic." & NameTheme) IsNot Nothing Then
                sReturn = CType(HttpContext.Current.Application("pic." & NameTheme), Byte())
            Else
                Dim fs As New System.IO.FileStream(GetPathInsideFolder(HttpContext.Current.Request.PhysicalApplicationPath & "StandardTheme\", NameTheme & ".jpg"), IO.FileMode.Open, IO.FileAccess.Read)
                iFileLen = fs.Length
                ReDim sReturn(iFileLen - 1)
                fs.Read(sReturn, 0, iFileLen)
                fs.Close()
                HttpContext.Current.Application("pic." & NameTheme) = sReturn
            End If

        Catch ex As Exception
            _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
            sReturn = Nothing
        End Try
        Return (sReturn)
    End Function


    ''' <summary>
    ''' Reads a file from the images folder. NamePicture must include its extension. The Application
    ''' key is the picture name itself with no prefix, so it shares the key space with other
    ''' Application entries such as "BizDAL".
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function GetPictureBinaryFile(ByVal NamePicture As String) As Byte()
        Dim iFileLen As Integer
        Dim sReturn(iFileLen) As Byte
        Try

            If HttpContext.Current.Application(NamePicture) IsNot Nothing Then
                sReturn = CType(HttpContext.Current.Application(NamePicture), Byte())
            Else
                ' Containment in images\ is enforced by GetPathInsideFolder before the file is
                ' opened.
                Dim fs As New System.IO.FileStream(GetPathInsideFolder(HttpContext.Current.Request.PhysicalApplicationPath & "images\", NamePicture), IO.FileMode.Open, IO.FileAccess.Read)
                iFileLen = fs.Length
                ReDim sReturn(iFileLen - 1)
                fs.Read(sReturn, 0, iFileLen)
                fs.Close()
                HttpContext.Current.Application(NamePicture) = sReturn
            End If

        Catch ex As Exception
            _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
            sReturn = Nothing
        End Try
        Return (sReturn)
    End Function

    ''' <summary>
    ''' NameTemplate is either a plain name or "name|width|height". With at least three parts, the
    ''' sum of width and height picks a size subfolder: 2500 or more gives "Large", 2000 or more
    ''' gives "Normal", and anything less gives "Small". The bytes are cached in Application state
    ''' under "&lt;name&gt;_&lt;size&gt;", or under the plain name when fewer than three parts are
    ''' sent. Failures return Nothing.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Function GetTemplateBinaryFile(ByVal NameTemplate As String) As Byte()
        Dim vTemp() As String
        Dim iFileLen As Integer
        Dim sReturn(iFileLen) As Byte
        Dim strTemplateSize As String
        Dim iSummary As Integer = 0
        Dim strTemplateFolder As String
        Dim strTemplate As String
        Dim strCheckSize As String = ""
        strTemplateSize = ""
        Try

            ' Only the first part names the template. The folder variable is taken from it but the
            ' path is built from NameTemplate further down.
            vTemp = Split(NameTemplate, "|")
            strTemplateFolder = vTemp(0).Trim()

            If vTemp.Length >= 3 Then

                ' Example: "Main|1280|1024" sums to 2304, which gives "Normal". The file is
                ' StandardTemplate\Normal\Main.xml and the cache key is "Main_Normal". When width
                ' or height is blank or non-numeric, strCheckSize stays "", so the key becomes
                ' "Main_" and the relative path starts with a bare separator.
                If vTemp(1).Trim <> "" AndAlso vTemp(2).Trim <> "" AndAlso IsNumeric(vTemp(1)) AndAlso IsNumeric(vTemp(2)) Then
                    iSummary = CInt(vTemp(1).Trim) + CInt(vTemp(2).Trim)
                    If iSummary >= 2500 Then
                        strCheckSize = "Large"
                    ElseIf iSummary >= 2000 Then
                        strCheckSize = "Normal"
                    Else
                        strCheckSize = "Small"
                    End If
                End If
                strTemplate = vTemp(0).Trim() & "_" & strCheckSize
                strTemplateSize = strCheckSize & "\"
                ' NameTemplate is cut back to the bare name so the file name excludes the size
                ' fields.
                NameTemplate = vTemp(0).Trim()
            Else
                strTemplate = NameTemplate
            End If
            ' Different sizes of the same template are cached under separate keys, while a plain
            ' name without size fields has its own key.
            If HttpContext.Current.Application(strTemplate) IsNot Nothing Then
                sReturn = CType(HttpContext.Current.Application(strTemplate), Byte())
            Else
                Dim fs As New System.IO.FileStream(GetPathInsideFolder(HttpContext.Current.Request.PhysicalApplicationPath & "StandardTemplate\", strTemplateSize & NameTemplate & ".xml"), IO.FileMode.Open, IO.FileAccess.Read)
                iFileLen = fs.Length
                ReDim sReturn(iFileLen - 1)
                fs.Read(sReturn, 0, iFileLen)
                fs.Close()
                HttpContext.Current.Application(strTemplate) = sReturn
            End If

        Catch ex As Exception
            _biz.DetectErrorMsg(ex, System.Reflection.MethodBase.GetCurrentMethod.ToString() & " : " & ex.Message)
            sReturn = Nothing
        End Try
        Return (sReturn)
    End Function

    ''' <summary>
    ''' Resolves strRelativePath against strBaseFolder and returns the full path only if it stays
    ''' inside that folder. Otherwise it throws FileNotFoundException, which every caller catches
    ''' and turns into Nothing. Example: base "C:\app\images\" with "..\web.config" resolves to
    ''' "C:\app\web.config", fails the prefix test and throws.
    ''' </summary>
    Private Shared Function GetPathInsideFolder(ByVal strBaseFolder As String, ByVal strRelativePath As String) As String
        Dim strBase As String = System.IO.Path.GetFullPath(strBaseFolder)
        ' The trailing separator makes the prefix test match whole folder names. Without it,
        ' "C:\app\images" would also accept "C:\app\imagesX\file".
        If Not strBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then strBase &= System.IO.Path.DirectorySeparatorChar
        ' GetFullPath collapses "." and ".." segments. Path.Combine returns a rooted relative path
        ' unchanged, so such a path is judged on its own location.
        Dim strFull As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(strBase, strRelativePath))
        ' Compared case-insensitively, matching Windows path semantics.
        If Not strFull.StartsWith(strBase, StringComparison.OrdinalIgnoreCase) Then
            Throw New System.IO.FileNotFoundException("File not found.", strRelativePath)
        End If
        Return strFull
    End Function

End Class
