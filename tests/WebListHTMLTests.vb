Imports Xunit

' The handheld list pages' CtlListHTML by the FormIndex of their markup (db/98_lists_scan.sql), on the running site.
Public Class WebListHTMLTests
    Private ReadOnly m_oSite As New SiteSession

    ' ScanDriverOPList lists the processes of the order given to the driver given, each linking its record page by
    ' OrderProcessID and OrderBillID; another driver's process of that order is not listed.
    <Fact>
    Public Sub DriverProcessesOfOrderListed()
        Dim strLocation As String = ""
        m_oSite.Login("admin")
        m_oSite.PostBack("../TMS/TMSOrderRec.aspx", m_oSite.Send("../TMS/TMSOrderRec.aspx"), "BtnSave", "txtSubOderBillCode%24ctlMain=N" & Now.Ticks.ToString, strLocation)
        Dim strOrder As String = Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
        Dim strTag As String = "D" & (Now.Ticks Mod 100000000).ToString
        Dim lPrc As Integer = TestDB.Service().DB_GetInsertID("Insert Into SvcOrderProcess (OrderBillID,WorkCode,DriverPersonNo) Values (" & strOrder & ",'W" & strTag & "','" & strTag & "')")
        TestDB.Service().DB_GetInsertID("Insert Into SvcOrderProcess (OrderBillID,WorkCode,DriverPersonNo) Values (" & strOrder & ",'X" & strTag & "','O" & strTag & "')")
        Dim strHtml As String = m_oSite.Send("ScanDriverOPList.aspx?UID=" & strTag & "&OrderBillID=" & strOrder)
        Assert.Contains(">W" & strTag & "<", strHtml)
        Assert.Contains("ScanDriverOPRec.aspx?OrderProcessID=" & lPrc & "&OrderBillID=" & strOrder & "&UID=" & strTag, strHtml)
        Assert.DoesNotContain("X" & strTag, strHtml)
    End Sub

    ' ScanInMain lists the items saved on its inbound bill through WMSInItemRec, each with its InItemID, InMainID and
    ' ConfirmFlag in the bar code link's script; another bill's item is not listed.
    <Fact>
    Public Sub InboundItemsOfBillListed()
        Dim strLocation As String = ""
        Dim strMain(1) As String
        m_oSite.Login("admin")
        For i = 0 To 1
            m_oSite.PostBack("WMSInMainRec.aspx", m_oSite.Send("WMSInMainRec.aspx"), "BtnSave", "txtInMainCode%24ctlMain=IN" & i, strLocation)
            strMain(i) = Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
            Dim strPage As String = "WMSInItemRec.aspx?MyID=" & strMain(i)
            m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "txtInItemCargoModel%24ctlMain=M" & strMain(i) & "X&nmInItemQty%24ctlMain=5")
        Next
        Dim strHtml As String = m_oSite.Send("ScanInMain.aspx?UID=U1&MainKey=" & strMain(0))
        Assert.Contains(">M" & strMain(0) & "X<", strHtml)
        Assert.Matches("<InItemID Value=""\d+"" /><InMainID Value=""" & strMain(0) & """ /></MethodPara>';if\(0==0\)", strHtml)
        Assert.DoesNotContain("M" & strMain(1) & "X", strHtml)
    End Sub
End Class
