' Runs the WXMain follower sync against a local HTTP server that answers like the WeChat API, then
' checks the stored user and token. A customer row with a random key is inserted, and a thread
' answers token, ticket, user-list and user-info requests. The library host is pointed at that
' server, and WXGetAllUser fills WXMTUser for the customer.
Imports Xunit

' 020 WXMain: the follower sync through stubs/SenparcWeixin, answered by a WeChat API stand-in on 127.0.0.1.
Public Class WeiXinTests
    <Fact>
    Public Sub SyncsFollowersIntoWXMTUser()
        Dim o = TestDB.Service()
        Dim strKey = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim lID = o.DB_GetInsertID("Insert Into WXMTCustomer (ValidFlag,CustomerNo,AppType,AppToken,AppID,AppSecret) Values (1,'C" & strKey & "',1,'T','APP" & strKey & "','SEC')")
        ' Binding port 0 lets the OS pick a free port, which is read and then released so the
        ' HttpListener can take it.
        Dim oPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oPort.Start()
        Dim lPort = CType(oPort.LocalEndpoint, Net.IPEndPoint).Port
        oPort.Stop()
        ' What the WeChat API answers, by path; the user calls must carry the token it gave out.
        Dim oAnswers As New Dictionary(Of String, String) From {
            {"/cgi-bin/token", "{""access_token"":""TOK" & strKey & """,""expires_in"":7200}"},
            {"/cgi-bin/ticket/getticket", "{""errcode"":0,""ticket"":""TCK" & strKey & """}"},
            {"/cgi-bin/user/get", "{""total"":1,""count"":1,""data"":{""openid"":[""OID" & strKey & """]},""next_openid"":""""}"},
            {"/cgi-bin/user/info", "{""openid"":""OID" & strKey & """,""nickname"":""Nick" & strKey & """,""sex"":1,""city"":""Xiamen"",""country"":""CN"",""province"":""Fujian"",""language"":""zh_CN"",""headimgurl"":"""",""subscribe_time"":86400}"}}
        Dim oHttp As New Net.HttpListener
        oHttp.Prefixes.Add("http://127.0.0.1:" & lPort & "/")
        oHttp.Start()
        ' A background thread, so a blocked GetContext cannot keep the test process alive; once
        ' the listener stops, GetContext throws, the empty Catch swallows it and the loop ends on
        ' IsListening.
        Dim oServe As New Threading.Thread(Sub()
                                               While oHttp.IsListening
                                                   Try
                                                       Dim c = oHttp.GetContext()
                                                       Dim strBody = "{""errcode"":40001,""errmsg"":""invalid credential""}"
                                                       ' An unknown path, or a user call whose access_token
                                                       ' is not the issued one, gets the invalid-credential
                                                       ' reply, so the sync only passes if it fetched the
                                                       ' token and passed it on.
                                                       If oAnswers.ContainsKey(c.Request.Url.AbsolutePath) AndAlso (c.Request.Url.AbsolutePath.StartsWith("/cgi-bin/token") OrElse c.Request.QueryString("access_token") = "TOK" & strKey) Then strBody = oAnswers(c.Request.Url.AbsolutePath)
                                                       Dim b = Text.Encoding.UTF8.GetBytes(strBody)
                                                       c.Response.OutputStream.Write(b, 0, b.Length)
                                                       c.Response.Close()
                                                   Catch
                                                   End Try
                                               End While
                                           End Sub) With {.IsBackground = True}
        oServe.Start()
        Try
            ' Sends the library's API calls to the local server instead of the public host.
            Senparc.Weixin.ApiHost.Host = "http://127.0.0.1:" & lPort
            Dim oWX As New Fennoza.AWWeiXin.WXMain
            Assert.True(oWX.SetService(o))
            Assert.True(oWX.WXGetAllUser(lID), oWX.ErrorMessage)
        Finally
            oHttp.Stop()
        End Try
        Dim dt = o.DB_ExecSelectSQLTable("Select NickName,City,ValidFlag From WXMTUser Where OpenID='OID" & strKey & "'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("Nick" & strKey, dt.Rows(0)("NickName"))
        Assert.Equal("Xiamen", dt.Rows(0)("City"))
        Assert.Equal(1, CInt(dt.Rows(0)("ValidFlag")))
        ' The token handed out by /cgi-bin/token must be saved on the customer row.
        Assert.Equal("TOK" & strKey, o.DB_ExecSelectSQLTable("Select AppAccessToken From WXMTCustomer Where WXCustomerID=" & lID).Rows(0)(0))
    End Sub
End Class
