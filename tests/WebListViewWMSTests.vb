Imports Xunit

' List views whose FormIndex the markup gives (db/98_lists_sys_wms.sql), through the running site.
Public Class WebListViewWMSTests
    <Fact>
    Public Sub OutLocationListShowsStockMatchingPreShipmentLine()
        Dim o = TestDB.Service()
        Dim strTag As String = "L" & Now.Ticks.ToString
        Dim lPreMain = o.DB_GetInsertID("Insert Into WMSOutPreMain (WareHouseNo,PreOutCustomerNo) Values ('WH" & strTag & "','C" & strTag & "')")
        Dim lPreItem = o.DB_GetInsertID("Insert Into WMSOutPreItem (OutPreMainID,OutPreItemCargoNo,OutPreItemMatch1No,OutPreItemStyleNo,OutPreItemCodeNo) Values (" & lPreMain & ",'G" & strTag & "','','','')")
        Dim lInMain = o.DB_GetInsertID("Insert Into WMSInMain (InMainCode,WareHouseNo,InCustomerNo,ConfirmFlag) Values ('IN" & strTag & "','WH" & strTag & "','C" & strTag & "',1)")
        Dim lInItem = o.DB_GetInsertID("Insert Into WMSInItem (InMainID,InItemCargoNo,InItemMatch1No,InItemStyleNo,InItemCodeNo,ItemLock,ConfirmFlag) Values (" & lInMain & ",'G" & strTag & "','','','',0,1)")
        For Each a In {({"A", "4"}), ({"B", "10"})}                          ' LOC-B's pallet is all shipped
            Dim lPallet = o.DB_GetInsertID("Insert Into WMSPallet (LocationNo,InMainID) Values ('" & a(0) & strTag & "'," & lInMain & ")")
            o.DB_GetInsertID("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,OutPcsQty) Values (" & lPallet & "," & lInItem & ",10," & a(1) & ")")
        Next
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strHtml As String = oSite.Send("WMSOutLocationLst.aspx?OutPreItemID=" & lPreItem)
        Assert.Contains("xmlDataListViewMy3101", strHtml)
        Assert.Contains("A" & strTag, strHtml)
        Assert.DoesNotContain("B" & strTag, strHtml)
        Assert.DoesNotContain("xmlDataListViewMy3101", oSite.Send("WMSOutLocationLst.aspx?OutPreItemID=0"))   ' no such line: the list is not run
    End Sub
End Class
