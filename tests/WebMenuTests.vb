Imports Xunit

' The menu's record pages through the running site (run-tests.sh starts it and sets WEB_URL).
Public Class WebMenuTests
    Private ReadOnly m_oCookies As New Net.CookieContainer

    ' One request, redirects not followed; the page is read in the charset its header names.
    Private Function Send(ByVal strPage As String, Optional ByVal strPost As String = Nothing, Optional ByRef strLocation As String = "", Optional ByRef strType As String = "") As String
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
            strType = oResp.ContentType
            Dim strCharset As String = Text.RegularExpressions.Regex.Match(strType, "charset=([\w-]+)").Groups(1).Value
            Using oRd As New IO.StreamReader(oResp.GetResponseStream(), Text.Encoding.GetEncoding(If(strCharset = "", "iso-8859-1", strCharset)))
                Return oRd.ReadToEnd()
            End Using
        End Using
    End Function

    ' Posts the form back with its view state, as the page's button does; text fields as a browser sends them from a GBK page.
    Private Function PostBack(ByVal strPage As String, ByVal strHtml As String, ByVal strButton As String, ByVal strFields As String, Optional ByRef strLocation As String = "") As String
        Dim strVS As String = Text.RegularExpressions.Regex.Match(strHtml, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Return Send(strPage, "__VIEWSTATE=" & Uri.EscapeDataString(strVS) & "&__EVENTTARGET=" & strButton & "&__EVENTARGUMENT=&" & strFields, strLocation)
    End Function

    Private Shared Function GBK(ByVal strText As String) As String
        Return String.Concat(Text.Encoding.GetEncoding(936).GetBytes(strText).Select(Function(b) "%" & b.ToString("X2")))
    End Function

    <Fact>
    Public Sub FlowNoSavedFromItsPageWithChineseAndReopened()
        Dim strLocation As String = "", strType As String = ""
        PostBack("SysLogin.aspx", Send("SysLogin.aspx"), "BtnLogin", "txtUID=admin&txtPWD=admin")
        Dim strIdx As String = CStr(100000000 + (Now.Ticks \ 10000000) Mod 1000000000)
        Dim strDesc As String = "流水号" & strIdx
        PostBack("SysFlowNoRec.aspx", Send("SysFlowNoRec.aspx"), "BtnSave", "nmFlowNoIndex%24ctlMain=" & strIdx & "&txtDescription%24ctlMain=" & GBK(strDesc) & "&txtFlowNoLength%24ctlMain=4&ctFlowIndex2%24ctlMain=7", strLocation)
        Assert.Contains("MainKey=" & strIdx, strLocation)                      ' the new record saved: sent on to it
        Dim strHtml As String = Send("SysFlowNoRec.aspx?MainKey=" & strIdx, Nothing, "", strType)
        Assert.Contains("charset=gb2312", strType)
        Assert.Contains("value=""" & strDesc & """", strHtml)
        Assert.Matches("ctFlowIndex2_ctlMain""[^>]*>\s*(<option[^>]*>[^<]*</option>\s*)*<option selected=""selected"" value=""7"">", strHtml)
    End Sub
End Class
