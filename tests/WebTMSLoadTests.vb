Imports Xunit

' TMS record pages whose own Page_Load their constructor wires (issue 19), through the running site (WEB_URL).
Public Class WebTMSLoadTests
    ' TMSOrderRec: a new order is saved (its services bound by Page_Load), reopened by MainKey with its values, and a
    ' change to it saved; a save on a key that does not load stores nothing.
    <Fact>
    Public Sub OrderSavedReopenedAndChanged()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strCode As String = "S" & Now.Ticks.ToString
        Dim strLocation As String = ""
        oSite.PostBack("../TMS/TMSOrderRec.aspx", oSite.Send("../TMS/TMSOrderRec.aspx"), "BtnSave", "txtSubOderBillCode%24ctlMain=" & strCode & "&txtOrderBillNote%24ctlMain=first", strLocation)
        Dim strKey As String = Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
        Assert.NotEqual("", strKey)
        Dim strPage As String = "../TMS/TMSOrderRec.aspx?MainKey=" & strKey
        Dim strHtml As String = oSite.Send(strPage)
        Assert.Contains("value=""" & strCode & """", strHtml)
        Assert.Contains("value=""first""", strHtml)
        oSite.PostBack(strPage, strHtml, "BtnSave", "txtSubOderBillCode%24ctlMain=" & strCode & "&txtOrderBillNote%24ctlMain=second")
        strHtml = oSite.Send(strPage)
        Assert.Contains("value=""second""", strHtml)
        Assert.Contains("value=""" & strCode & """", strHtml)
        oSite.PostBack("../TMS/TMSOrderRec.aspx?MainKey=987654", oSite.Send("../TMS/TMSOrderRec.aspx?MainKey=987654"), "BtnSave", "txtSubOderBillCode%24ctlMain=X" & strCode)
        Assert.Equal(0, TestDB.Service().DB_ExecSelectSQLTable("Select OrderBillID From SvcOrderBill Where SubOrderBillCode='X" & strCode & "'").Rows.Count)
    End Sub
End Class
