Imports Xunit

' The handheld list pages' CtlListHTML by the FormIndex of their markup (db/98_lists_scan.sql), and the rating page their list
' links, on the running site.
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

    ' ScanInMainCombine lists its bill's items summed by cargo (name and quantity) in the form list's columns, with the
    ' bar code link carrying the bill's InMainID; another bill's item is not listed.
    <Fact>
    Public Sub InboundCargoOfBillCombined()
        Dim o = TestDB.Service()
        Dim strTag As String = (Now.Ticks Mod 100000000).ToString
        o.DB_ExecUpdateSQL("Insert Into MTMaterial (MaterialNo,MaterialNameC,SubLevel) Values ('A" & strTag & "','CargoA" & strTag & "',3),('B" & strTag & "','CargoB" & strTag & "',3)")
        Dim lMain As Integer = o.DB_GetInsertID("Insert Into WMSInMain (InMainCode) Values ('C" & strTag & "')")
        Dim lOther As Integer = o.DB_GetInsertID("Insert Into WMSInMain (InMainCode) Values ('D" & strTag & "')")
        o.DB_ExecUpdateSQL("Insert Into WMSInItem (InMainID,InItemCargoNo,InItemQty) Values (" & lMain & ",'A" & strTag & "',4),(" & lMain & ",'A" & strTag & "',3),(" & lMain & ",'B" & strTag & "',6),(" & lOther & ",'B" & strTag & "',9)")
        Dim strHtml As String = m_oSite.Send("ScanInMainCombine.aspx?MainKey=" & lMain)
        Assert.Matches(">CargoA" & strTag & "<.*?>7\.0000<", strHtml)
        Assert.Matches(">CargoB" & strTag & "<.*?>6\.0000<", strHtml)
        Assert.Contains("<InMainID Value=""" & lMain & """ />", strHtml)
        Assert.DoesNotContain(">9.0000<", strHtml)
    End Sub

    ' ScanAttitudeRec stores the picked attitude, quality and score of a process with its note; a post with nothing
    ' picked stores 0 for each.
    <Fact>
    Public Sub ProcessRatingStored()
        Dim lPrc As Integer = TestDB.Service().DB_GetInsertID("Insert Into SvcOrderProcess (OrderBillID,WorkCode) Values (1,'R" & Now.Ticks.ToString & "')")
        Dim strPage As String = "../WMSHandle/ScanAttitudeRec.aspx?OrderProcessID=" & lPrc & "&OrderBillID=1&UID=D1"
        Dim strForm As String = m_oSite.Send(strPage)
        For Each strPost In {"RdbSvcAttitudeFlag=4&RdbSvcQualityFlag=2&RdbSvcScoreFlag=5&txtPrcNote%24ctlMain=Good", "txtPrcNote%24ctlMain=None"}
            m_oSite.PostBack(strPage, strForm, "", strPost & "&ImageButton1.x=1&ImageButton1.y=1")
            Dim oRow = TestDB.Service().DB_ExecSelectSQLTable("Select SvcAttitudeFlag,SvcQualityFlag,SvcScoreFlag,PrcNote From SvcOrderProcess Where OrderProcessID=" & lPrc, False).Rows(0)
            Assert.Equal(If(strPost.StartsWith("Rdb"), "4 2 5 Good", "0 0 0 None"), String.Join(" ", oRow.ItemArray))
        Next
    End Sub
End Class
