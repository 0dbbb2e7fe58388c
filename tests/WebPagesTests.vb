Imports Xunit

' Two record pages through ASP.NET's page cycle on the running site (WEB_URL, as WebSiteTests): MTLinerRec's Me.Load shows
' a liner stored through its entity class; CRMBaseRec's BtnSave.ServerClick saves a new customer into CRMBase.
Public Class WebPagesTests
    Private ReadOnly m_oCookies As New Net.CookieContainer

    ' One request, redirects not followed (their Location carries the saved record's key).
    Private Function Send(ByVal strPage As String, Optional ByVal strPost As String = Nothing, Optional ByRef strLocation As String = "") As String
        Dim strURL As String = Environment.GetEnvironmentVariable("WEB_URL")
        Assert.False(String.IsNullOrEmpty(strURL), "WEB_URL (the address run-web.sh prints, without the page) is not set")
        Dim oReq As Net.HttpWebRequest = Net.WebRequest.Create(strURL.TrimEnd("/"c) & "/SysForm/" & strPage)
        oReq.CookieContainer = m_oCookies
        oReq.AllowAutoRedirect = False
        If strPost IsNot Nothing Then
            oReq.Method = "POST"
            oReq.ContentType = "application/x-www-form-urlencoded"
            Dim bData() As Byte = Text.Encoding.ASCII.GetBytes(strPost)
            oReq.GetRequestStream().Write(bData, 0, bData.Length)
        End If
        Using oResp As Net.HttpWebResponse = oReq.GetResponse()
            strLocation = oResp.Headers("Location")
            Using oRd As New IO.StreamReader(oResp.GetResponseStream(), Text.Encoding.GetEncoding(936))
                Return oRd.ReadToEnd()
            End Using
        End Using
    End Function

    ' Posts the form back with its view state, as the button's __doPostBack does.
    Private Function PostBack(ByVal strPage As String, ByVal strHtml As String, ByVal strButton As String, ByVal strFields As String, Optional ByRef strLocation As String = "") As String
        Dim strVS As String = Text.RegularExpressions.Regex.Match(strHtml, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Return Send(strPage, "__VIEWSTATE=" & Uri.EscapeDataString(strVS) & "&__EVENTTARGET=" & strButton & "&__EVENTARGUMENT=&" & strFields, strLocation)
    End Function

    Private Sub LoginAdmin()
        Dim strLocation As String = ""
        PostBack("SysLogin.aspx", Send("SysLogin.aspx"), "BtnLogin", "txtUID=admin&txtPWD=admin", strLocation)
        Assert.Contains("SysMain.aspx", strLocation)
    End Sub

    <Fact>
    Public Sub MTLinerRecLoadShowsStoredLiner()
        Dim strNo As String = "WL" & Now.Ticks.ToString
        Dim oLiner As New AWSvcMain.MTLiner
        oLiner.SetService(TestDB.Service())
        oLiner.LinerNo = strNo
        oLiner.LinerNameE = "Liner " & strNo
        oLiner.StandarCode = "SC" & strNo
        oLiner.LinerType = 1
        oLiner.ValidFlag = 1
        Assert.True(oLiner.SaveToDB(), oLiner.ErrorMessage)
        LoginAdmin()
        Dim strHtml As String = Send("MTLinerRec.aspx?MainKey=" & strNo)
        Assert.Contains("value=""" & strNo & """ name=""txtLinerNo$ctlMain""", strHtml)
        Assert.Contains("value=""Liner " & strNo & """ name=""txtLinerNameE$ctlMain""", strHtml)
        Assert.Contains("value=""SC" & strNo & """ name=""txtStandarCode$ctlMain""", strHtml)
        Assert.Matches("<select name=""ctLinerType\$ctlMain""[^>]*>\s*<option value=""0"">[^<]*</option>\s*<option selected=""selected"" value=""1"">", strHtml)
    End Sub

    <Fact>
    Public Sub CRMBaseRecSaveStoresNewCustomer()
        LoginAdmin()
        Dim strName As String = "WC" & Now.Ticks.ToString
        Dim strLocation As String = ""
        PostBack("CRMBaseRec.aspx", Send("CRMBaseRec.aspx"), "BtnSave", "txtCRMBaseNameC%24ctlMain=" & strName & "&txtTaxCode%24ctlMain=TX" & strName, strLocation)
        Dim strKey As String = Text.RegularExpressions.Regex.Match(strLocation & "", "MainKey=(\w+)").Groups(1).Value
        Assert.NotEqual("", strKey)
        Dim dt As DataTable = TestDB.Service().DB_ExecSelectSQLTable("Select CRMBaseNameC,TaxCode,ValidFlag,LastPersonNo From CRMBase Where CRMBaseNo='" & strKey & "'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(strName, dt.Rows(0)("CRMBaseNameC"))
        Assert.Equal("TX" & strName, dt.Rows(0)("TaxCode"))
        Assert.Equal(1, CInt(dt.Rows(0)("ValidFlag")))
        Assert.Equal("admin", dt.Rows(0)("LastPersonNo").ToString.ToLower)     ' the logged-in user, set by the button's handler
    End Sub
End Class
