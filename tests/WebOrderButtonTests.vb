Imports Xunit

' The order buttons on the running site (WEB_URL), on an order TMSOrderRec saves (its SvcOrderNode and
' SvcOrderOperate rows made with it): TMSOrderStatusType2 writes the posted node flags, ScanOrderOperateRec's four
' buttons complete steps 11 to 14.
Public Class WebOrderButtonTests
    Private Shared Function NewOrder(ByVal oSite As SiteSession) As String
        Dim strLocation As String = ""
        oSite.PostBack("../TMS/TMSOrderRec.aspx", oSite.Send("../TMS/TMSOrderRec.aspx"), "BtnSave", "txtSubOderBillCode%24ctlMain=N" & Now.Ticks.ToString, strLocation)
        Return Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
    End Function

    ' BtnSave reloads the order's node row and writes the posted flags; an order without one shows the save error.
    <Fact>
    Public Sub NodeFlagsSaved()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strKey As String = NewOrder(oSite)
        Dim strPage As String = "TMSOrderStatusType2.aspx?MainKey=" & strKey
        Dim strHtml As String = oSite.PostBack(strPage, oSite.Send(strPage), "BtnSave", "ctOrderNode1Flag%24ctlMain=1&ctOrderNode2Flag%24ctlMain=1&ctOrderNode10Flag%24ctlMain=1")
        Dim dt As DataTable = TestDB.Service().DB_ExecSelectSQLTable("Select OrderNode1Flag,OrderNode2Flag,OrderNode3Flag,OrderNode10Flag From SvcOrderNode Where OrderBillID=" & strKey)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("1,1,0,1", String.Join(",", dt.Rows(0).ItemArray))
        Assert.DoesNotContain("Save Data Error!", strHtml)
        Assert.Contains("Save Data Error!", oSite.PostBack("TMSOrderStatusType2.aspx?MainKey=987654", oSite.Send("TMSOrderStatusType2.aspx?MainKey=987654"), "BtnSave", "ctOrderNode2Flag%24ctlMain=1"))
    End Sub

    ' Each image button completes its step on the order's SvcOrderOperate row with the posted date and note; a step
    ' already done is not done again.
    <Fact>
    Public Sub OperateStepsWritten()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strKey As String = NewOrder(oSite)
        Dim strPage As String = "ScanOrderOperateRec.aspx?UID=U25&OrderBillID=" & strKey
        For i As Integer = 1 To 4
            oSite.PostBack(strPage, oSite.Send(strPage), "", "dtOp1" & i & "Date%24ctlMain=2026-12-1" & i & "&txtOp1" & i & "Note%24ctlMain=n" & i & "&ImageButton" & i & ".x=1&ImageButton" & i & ".y=1")
        Next
        oSite.PostBack(strPage, oSite.Send(strPage), "", "dtOp12Date%24ctlMain=2026-12-01&txtOp12Note%24ctlMain=again&ImageButton2.x=1&ImageButton2.y=1")
        Dim dt As DataTable = TestDB.Service().DB_ExecSelectSQLTable("Select Op11Flag,Op11Note,Op12Flag,Op12Note,Op12Date,Op12PersonNo,Op13Note,Op14Flag,Op14Note From SvcOrderOperate o,SvcOrderBill b Where o.OrderOperateID=b.OrderOperateID And b.OrderBillID=" & strKey)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("1,n1,1,n2,2026-12-12,U25,n3,1,n4", String.Join(",", dt.Rows(0).ItemArray.Select(Function(o) If(TypeOf o Is Date, CDate(o).ToString("yyyy-MM-dd"), o.ToString()))))
    End Sub
End Class
