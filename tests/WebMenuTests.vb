Imports Xunit

' The menu's record pages through the running site (run-tests.sh starts it and sets WEB_URL).
Public Class WebMenuTests
    Private ReadOnly m_oSite As New SiteSession

    ' Text fields as a browser sends them from a GBK page.
    Private Shared Function GBK(ByVal strText As String) As String
        Return String.Concat(Text.Encoding.GetEncoding(936).GetBytes(strText).Select(Function(b) "%" & b.ToString("X2")))
    End Function

    <Fact>
    Public Sub FlowNoSavedFromItsPageWithChineseAndReopened()
        Dim strLocation As String = "", strType As String = ""
        m_oSite.Login("admin")
        Dim strIdx As String = CStr(100000000 + (Now.Ticks \ 10000000) Mod 1000000000)
        Dim strDesc As String = "流水号" & strIdx
        m_oSite.PostBack("SysFlowNoRec.aspx", m_oSite.Send("SysFlowNoRec.aspx"), "BtnSave", "nmFlowNoIndex%24ctlMain=" & strIdx & "&txtDescription%24ctlMain=" & GBK(strDesc) & "&txtFlowNoLength%24ctlMain=4&ctFlowIndex2%24ctlMain=7", strLocation)
        Assert.Contains("MainKey=" & strIdx, strLocation)                      ' the new record saved: sent on to it
        Dim strHtml As String = m_oSite.Send("SysFlowNoRec.aspx?MainKey=" & strIdx, Nothing, "", strType)
        Assert.Contains("charset=gb2312", strType)
        Assert.Contains("value=""" & strDesc & """", strHtml)
        Assert.Matches("ctFlowIndex2_ctlMain""[^>]*>\s*(<option[^>]*>[^<]*</option>\s*)*<option selected=""selected"" value=""7"">", strHtml)
    End Sub
End Class
