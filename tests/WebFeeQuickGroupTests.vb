Imports Xunit

' FMSHBLFeeQuickGroup: its Page_Load takes the order and the fee direction from the request.
Public Class WebFeeQuickGroupTests
    Private ReadOnly m_oSite As New SiteSession

    ' A grid row is saved as a fee on the house bill with the order and direction of the request; without OrderBillID the page refuses.
    <Fact>
    Public Sub FeeRowSavedOnRequestOrderAndDirection()
        Dim o = TestDB.Service()
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode) Values ('FQG')")
        Dim lHBL As Integer = o.DB_GetInsertID("Insert Into SvcHBill (OrderBillID,MakingDate,MBLCloseFlag,DeleteFlag) Values (" & lOBL & ",'2026-01-01',0,0)")
        m_oSite.Login("admin")
        Dim strPage As String = "FMSHBLFeeQuickGroup.aspx?OrderBillID=" & lOBL & "&HBillID=" & lHBL & "&CreditDebitType=1"
        Dim strRow As String = "GD_RowCount_CtlGridEdit1=1&CtlGridEdit1%24Ctl_0_0=-1&CtlGridEdit1%24Ctl_0_1%24ctlNo=OBJ1&CtlGridEdit1%24Ctl_0_1%24ctlMain=OBJ1" &
            "&CtlGridEdit1%24Ctl_0_2%24ctlNo=FT1&CtlGridEdit1%24Ctl_0_2%24ctlMain=FT1&CtlGridEdit1%24Ctl_0_3%24ctlMain=50&CtlGridEdit1%24Ctl_0_4%24ctlMain=2" &
            "&CtlGridEdit1%24Ctl_0_5%24ctlMain=100&CtlGridEdit1%24Ctl_0_6%24ctlMain=0&CtlGridEdit1%24Ctl_0_7%24ctlMain=1&CtlGridEdit1%24Ctl_0_8%24ctlMain=0" &
            "&CtlGridEdit1%24Ctl_0_9%24ctlMain=0&CtlGridEdit1%24Ctl_0_10%24ctlMain=0&CtlGridEdit1%24Ctl_0_11%24ctlMain=CC1&CtlGridEdit1%24Ctl_0_12%24ctlMain=N1"
        Assert.Contains("Save Successfully!", m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", strRow))
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select OrderBillID,CreditDebitType,FeeAmount From SvcOrderFee Where HBillID=" & lHBL)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(lOBL, CInt(dt.Rows(0)("OrderBillID")))
        Assert.Equal(1, CInt(dt.Rows(0)("CreditDebitType")))
        Assert.Equal(100D, CDec(dt.Rows(0)("FeeAmount")))
        Dim strHtml As String = m_oSite.Send("FMSHBLFeeQuickGroup.aspx?HBillID=" & lHBL)
        Assert.Contains("参数OrderBillID不能为空!", strHtml)
        Assert.Matches("<input[^>]*name=""BtnSave""[^>]*disabled", strHtml)
    End Sub

    ' WMSInItemQuickGroup caps every grid row at what is left of the line: two rows of 20 on a line of 30 put 30 on pallets.
    <Fact>
    Public Sub InItemRowsCappedAtWhatIsLeft()
        Dim o = TestDB.Service()
        Dim lInMain As Integer = o.DB_GetInsertID("Insert Into WMSInMain (InMainCode) Values ('QG')")
        Dim lItem As Integer = o.DB_GetInsertID("Insert Into WMSInItem (InMainID,InItemCargoNo,InItemQty,InQtyPerPackage) Values (" & lInMain & ",'QG1',30,10)")
        m_oSite.Login("admin")
        Dim strPage As String = "WMSInItemQuickGroup.aspx?InItemID=" & lItem
        Dim strHtml As String = m_oSite.PostBack(strPage, m_oSite.Send(strPage), "", "GD_RowCount_CtlGridEdit1=2")    ' the grid shown with a second row
        m_oSite.PostBack(strPage, strHtml, "BtnSave", "GD_RowCount_CtlGridEdit1=2&CtlGridEdit1%24Ctl_0_3%24ctlMain=20&CtlGridEdit1%24Ctl_0_5%24ctlMain=LA&CtlGridEdit1%24Ctl_1_3%24ctlMain=20&CtlGridEdit1%24Ctl_1_5%24ctlMain=LB")
        Assert.Equal(30D, CDec(o.DB_ExecSelectSQLTable("Select SUM(PalletInCount) From WMSPalletDtl Where InItemID=" & lItem, False).Rows(0)(0)))
    End Sub
End Class
