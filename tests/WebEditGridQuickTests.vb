Imports Xunit

' Item grids (CtlEditGrid) that take their columns from the GridIdx of their markup (db/96_grids_quick_items.sql); the rows
' are posted as the grid's XML in CtlGridEdit1_ctlXml, one <row> per grid row with <c_N> for column N.
Public Class WebEditGridQuickTests
    Private ReadOnly m_oSite As New SiteSession

    ' TMSCargoItemQuick shows the order's cargo line in its grid and stores two posted rows as two lines of the order (the
    ' first row updates the line); an empty grid does not add up to the line and shows the page's message.
    <Fact>
    Public Sub CargoLineStoredAsTwoLines()
        Dim o = TestDB.Service()
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode,DeleteFlag) Values ('EGQ',0)")
        Dim lItem As Integer = o.DB_GetInsertID("Insert Into TrkCargoItem (OrderBillID,TrkCargoNo,CargoItemQty,CargoItemWT,CargoItemVol,ItemShipper,ItemActShipperName,ItemShipperTel,Consignee,ActConsignee,ConsigneeTel) Values (" & lOBL & ",'C1',10,100,2,'','','','','','')")
        m_oSite.Login("admin")
        Dim strPage As String = "TMSCargoItemQuick.aspx?OrderBillID=" & lOBL & "&TrkCargoItemID=" & lItem
        Dim strHtml As String = m_oSite.Send(strPage)
        Assert.Contains("value=""10"" name=""CtlGridEdit1$Ctl_0_2$ctlMain""", strHtml)
        Dim strXml As String = "<root><row><c_0>" & lItem & "</c_0><c_1>C1/</c_1><c_2>6</c_2><c_3>60</c_3><c_4>1.5</c_4></row>" &
            "<row><c_0>-1</c_0><c_1>C2/</c_1><c_2>4</c_2><c_3>40</c_3><c_4>0.5</c_4><c_8>CN2</c_8></row></root>"
        m_oSite.PostBack(strPage, strHtml, "BtnSave", "CtlGridEdit1_ctlXml=" & Uri.EscapeDataString(strXml))
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select TrkCargoNo,CargoItemQty,Consignee From TrkCargoItem Where OrderBillID=" & lOBL & " Order By TrkCargoItemID")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal({"C1", "C2"}, {CStr(dt.Rows(0)("TrkCargoNo")), CStr(dt.Rows(1)("TrkCargoNo"))})
        Assert.Equal({6D, 4D}, {CDec(dt.Rows(0)("CargoItemQty")), CDec(dt.Rows(1)("CargoItemQty"))})
        Assert.Equal("CN2", CStr(dt.Rows(1)("Consignee")))
        strHtml = m_oSite.Send(strPage)
        Assert.Contains("体积不可超出运单订单货物体积！", m_oSite.PostBack(strPage, strHtml, "BtnSave", "CtlGridEdit1_ctlXml=" & Uri.EscapeDataString("<root></root>")))
    End Sub

    ' FMSWMSInmainRec over a master bill shows a grid row per house bill with what is still outstanding (its pre-quantity
    ' less its sub-quantity); a master bill that is not there shows the page's message.
    <Fact>
    Public Sub MasterBillShowsHouseBillsOutstanding()
        Dim o = TestDB.Service()
        Dim strDR As String = "EGQ" & Now.Ticks.ToString
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (AirCarrierCode,DRCode,AirSeaType,DeleteFlag) Values ('999','" & strDR & "',1,0)")
        For I As Integer = 1 To 2
            Dim lQty As Integer = o.DB_GetInsertID("Insert Into SvcOrderQuantity (PackageNo) Values ('PK" & I & "')")
            Dim lSub As Integer = o.DB_GetInsertID("Insert Into SvcOrderQuantity (QuantityCount,WeightCount,VolumnCount) Values (" & I & "," & 10 * I & ",0)")
            Dim lStock As Integer = o.DB_GetInsertID("Insert Into SvcOrderStock (StockCompanyNo) Values ('')")
            o.DB_GetInsertID("Insert Into SvcHBill (OrderBillID,MasterCode,BLCode,PreQty,PreWT,PreVol,OrderQuantityID,OrderSubQtyID,OrderStockID,DeleteFlag) Values (" &
                             lOBL & ",'999-" & strDR & "','EGQH" & I & "'," & 10 * I & "," & 100 * I & ",1," & lQty & "," & lSub & "," & lStock & ",0)")
        Next
        m_oSite.Login("admin")
        Dim strHtml As String = m_oSite.Send("FMSWMSInmainRec.aspx?SelType=1&MBLCode=999" & strDR)
        Assert.Contains("value=""EGQH1"" name=""CtlGridEdit1$Ctl_0_2$ctlMain""", strHtml)
        Assert.Contains("value=""9"" name=""CtlGridEdit1$Ctl_0_4$ctlMain""", strHtml)
        Assert.Contains("value=""180"" name=""CtlGridEdit1$Ctl_1_5$ctlMain""", strHtml)
        Assert.Contains("value=""PK2"" name=""CtlGridEdit1$Ctl_1_7$ctlMain""", strHtml)
        Assert.Contains("未找到相关主单！", m_oSite.Send("FMSWMSInmainRec.aspx?SelType=1&MBLCode=999" & strDR & "0"))
    End Sub
End Class
