' Each test seeds warehouse rows through TestDB.Service(), drives a page through SiteSession, and
' asserts on the returned HTML or, after a save, on the rows the save wrote. Tags made from
' Now.Ticks keep codes and locations apart from other runs. One test adds a button row to a form
' list and deletes it in a Finally block, so the button does not stay on later pages whether the
' test passes or fails.
Imports Xunit

' List views whose FormIndex the markup gives (db/98_lists_sys_wms.sql), through the running site.
Public Class WebListViewWMSTests
    <Fact>
    Public Sub OutLocationListShowsStockMatchingPreShipmentLine()
        Dim o = TestDB.Service()
        Dim strTag As String = "L" & Now.Ticks.ToString
        Dim lPreMain = o.DB_GetInsertID("Insert Into WMSOutPreMain (WareHouseNo,PreOutCustomerNo) Values ('WH" & strTag & "','C" & strTag & "')")
        ' The pre-shipment line's cargo and its empty match, style and code fields equal those of
        ' the received item below, so the item's stock matches the line.
        Dim lPreItem = o.DB_GetInsertID("Insert Into WMSOutPreItem (OutPreMainID,OutPreItemCargoNo,OutPreItemMatch1No,OutPreItemStyleNo,OutPreItemCodeNo) Values (" & lPreMain & ",'G" & strTag & "','','','')")
        Dim lInMain = o.DB_GetInsertID("Insert Into WMSInMain (InMainCode,WareHouseNo,InCustomerNo,ConfirmFlag) Values ('IN" & strTag & "','WH" & strTag & "','C" & strTag & "',1)")
        Dim lInItem = o.DB_GetInsertID("Insert Into WMSInItem (InMainID,InItemCargoNo,InItemMatch1No,InItemStyleNo,InItemCodeNo,ItemLock,ConfirmFlag) Values (" & lInMain & ",'G" & strTag & "','','','',0,1)")
        ' Each pair is the location prefix and the pieces shipped of a 10-piece pallet: A keeps 10
        ' − 4 = 6, B keeps 10 − 10 = 0 and must not be listed.
        For Each a In {({"A", "4"}), ({"B", "10"})}                          ' LOC-B's pallet is all shipped
            Dim lPallet = o.DB_GetInsertID("Insert Into WMSPallet (LocationNo,InMainID) Values ('" & a(0) & strTag & "'," & lInMain & ")")
            o.DB_GetInsertID("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,OutPcsQty) Values (" & lPallet & "," & lInItem & ",10," & a(1) & ")")
        Next
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strHtml As String = oSite.Send("WMSOutLocationLst.aspx?OutPreItemID=" & lPreItem)
        ' The data island's name proves list 3101 was run for the line.
        Assert.Contains("xmlDataListViewMy3101", strHtml)
        Assert.Contains("A" & strTag, strHtml)
        Assert.DoesNotContain("B" & strTag, strHtml)
        Assert.DoesNotContain("xmlDataListViewMy3101", oSite.Send("WMSOutLocationLst.aspx?OutPreItemID=0"))   ' no such line: the list is not run
    End Sub

    ' AnalysisWMS: 20 then 50 in, 30 out leaves 40 (mode 500); the last key of the ledger keeps its row (mode 502).
    <Fact>
    Public Sub StockReportCarriesOutboundAndKeepsLastLedgerRow()
        Dim o = TestDB.Service()
        Dim strTag As String = "A" & Now.Ticks.ToString
        o.DB_ExecUpdateSQL("Insert Into MTMaterial (MaterialNo) Values ('GA" & strTag & "'),('GB" & strTag & "')")
        ' Each triple is date, cargo prefix and quantity: GA receives 20 and then 50, and GB
        ' receives 7 on the first day.
        For Each a In {({"2025-03-01", "GA", "20"}), ({"2025-03-02", "GA", "50"}), ({"2025-03-01", "GB", "7"})}
            Dim lIn = o.DB_GetInsertID("Insert Into WMSInMain (WareHouseNo,InCustomerNo,InMainDate,ConfirmFlag) Values ('W" & strTag & "','C" & strTag & "','" & a(0) & "',1)")
            o.DB_ExecUpdateSQL("Insert Into WMSInItem (InMainID,InItemCargoNo,InItemQty) Values (" & lIn & ",'" & a(1) & strTag & "'," & a(2) & ")")
        Next
        Dim lOut = o.DB_GetInsertID("Insert Into WMSOutMain (WareHouseNo,OutCustomerNo,OutMainDate) Values ('W" & strTag & "','C" & strTag & "','2025-03-03')")
        ' 30 of GA goes out, so mode 500 expects 20 + 50 − 30 = 40 in C8.
        o.DB_ExecUpdateSQL("Insert Into WMSOutItem (OutMainID,OutItemCargoNo,OutItemQty) Values (" & lOut & ",'GA" & strTag & "',30)")
        Dim oSite As New SiteSession
        oSite.Login("admin")
        ' The posted range covers every inbound and outbound date seeded above, and the warehouse
        ' field limits the report to this run's rows.
        Dim strFields As String = "mtWareHouseNo%24ctlNo=W" & strTag & "&dtDateFrom%24ctlMain=2025-03-01&dtDateTo%24ctlMain=2025-03-05"
        ' WeekIndex picks the report mode; the page is fetched with the same query string before
        ' posting back so its form state matches.
        Assert.Contains("<C8>40</C8>", oSite.PostBack("AnalysisWMS.aspx?WeekIndex=500", oSite.Send("AnalysisWMS.aspx?WeekIndex=500"), "", strFields))
        ' GB's only movement falls on the first day, so its row checks that mode 502 keeps the
        ' ledger's last cargo.
        Assert.Contains("<C2>GB" & strTag & "</C2>", oSite.PostBack("AnalysisWMS.aspx?WeekIndex=502", oSite.Send("AnalysisWMS.aspx?WeekIndex=502"), "", strFields))
    End Sub

    ' WMSOPStkFeeAllMake: the warehouse and period the user posts are the ones the button makes the fees for.
    <Fact>
    Public Sub StorageFeeForAllKeepsThePostedPeriod()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        ' BtnSave is posted with warehouse WF1 and a one-month period; the rendered page must show
        ' both dates again as input values.
        Dim strHtml As String = oSite.PostBack("WMSOPStkFeeAllMake.aspx", oSite.Send("WMSOPStkFeeAllMake.aspx"), "BtnSave", "mtWarehouseNo%24ctlNo=WF1&dtFeeFromDate%24ctlMain=2025-03-01&dtFeeToDate%24ctlMain=2025-03-31")
        Assert.Contains("value=""2025-03-01""", strHtml)
        Assert.Contains("value=""2025-03-31""", strHtml)
    End Sub

    ' WMSPalletMoveRec: 4 of a detail's 10 pieces to an empty location: the location holds the new pallet, the new line weighs 4 pieces.
    <Fact>
    Public Sub PalletMoveMarksTargetAndWeighsMovedPieces()
        Dim o = TestDB.Service()
        Dim strTag As String = "M" & Now.Ticks.ToString
        Dim lInMain = o.DB_GetInsertID("Insert Into WMSInMain (WareHouseNo,InCustomerNo) Values ('W" & strTag & "','C" & strTag & "')")
        ' Ten pieces at one per package and 2.5 per piece; moving 4 pieces should give 4 × 2.5 =
        ' 10 on the new item line.
        Dim lInItem = o.DB_GetInsertID("Insert Into WMSInItem (InMainID,InItemCargoNo,InItemQty,InQtyPerPackage,InItemWeight) Values (" & lInMain & ",'G" & strTag & "',10,1,2.5)")
        ' The target location starts empty: LCStatus 0, PalletID -1, and mixing of cargo and
        ' orders allowed.
        o.DB_ExecUpdateSQL("Insert Into MTLocation (LocationNo,LCStatus,PalletID,MixCargoFlag,MixOrderFlag) Values ('T" & strTag & "',0,-1,1,1)")
        Dim lPallet = o.DB_GetInsertID("Insert Into WMSPallet (LocationNo,InMainID,ClearFlag) Values ('F" & strTag & "'," & lInMain & ",1)")
        Dim lDtl = o.DB_GetInsertID("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,OutPcsQty) Values (" & lPallet & "," & lInItem & ",10,0)")
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strPage As String = "WMSPalletMoveRec.aspx?Type=0&PalletID=" & lPallet & "&PalletDtlID=" & lDtl
        ' The target location is posted in both its ctlNo and ctlMain fields.
        oSite.PostBack(strPage, oSite.Send(strPage), "BtnSave", "nmPalletPCS%24ctlMain=4&mtToLocationNo%24ctlNo=T" & strTag & "&mtToLocationNo%24ctlMain=T" & strTag)
        ' Rows(0) fails the test here if the move made no pallet at the target.
        Dim lNewPallet As Integer = CInt(o.DB_ExecSelectSQLTable("Select PalletID From WMSPallet Where LocationNo='T" & strTag & "'").Rows(0)(0))
        Assert.Equal(lNewPallet, CInt(o.DB_ExecSelectSQLTable("Select PalletID From MTLocation Where LocationNo='T" & strTag & "'").Rows(0)(0)))
        ' The new item line is found by FromInItemID pointing back to the moved item.
        Assert.Equal(10D, CDec(o.DB_ExecSelectSQLTable("Select InItemTolWt From WMSInItem Where FromInItemID=" & lInItem).Rows(0)(0)))
    End Sub

    ' WMSOutPoList for an outbound forecast already made into an outbound bill shows its list's buttons disabled; for a
    ' forecast not yet shipped they stay enabled.
    <Fact>
    Public Sub OutPoListLockedForShippedForecast()
        Dim o = TestDB.Service()
        Dim strTag As String = "P" & Now.Ticks.ToString
        Dim lOutMain As Integer = o.DB_GetInsertID("Insert Into WMSOutMain (OutMainCode) Values ('" & strTag & "')")
        ' The button is added to list 3109 with a tag-based name so the markup for exactly this
        ' button can be found.
        Dim lBtn As Integer = o.DB_GetInsertID("Insert Into SysFormListBtn (FormListIndex,ValidFlag,ListBtnType,OrderIdx,BtnName,FunctionName,BtnCaption,DisableType,PrvLockType) Values (3109,1,0,0,'B" & strTag & "','',N'Pick',0,0)")
        Try
            Dim oSite As New SiteSession
            oSite.Login("admin")
            ' -1 stands for a forecast not yet made into an outbound bill; lOutMain is an existing
            ' outbound bill.
            For Each lMain As Integer In {-1, lOutMain}
                Dim lPre As Integer = o.DB_GetInsertID("Insert Into WMSOutPreMain (WareHouseNo,PreOutCustomerNo,OutMainID) Values ('W" & strTag & "','C" & strTag & "'," & lMain & ")")
                ' The expected data-options is disabled:true only when the forecast points at the
                ' real outbound bill, and empty otherwise.
                Assert.Contains("data-options=""" & If(lMain > 0, "disabled:true", "") & """ id='B" & strTag & "'", oSite.Send("WMSOutPoList.aspx?OutPreMainID=" & lPre))
            Next
        Finally
            ' Deleting the button here keeps it off list 3109 in later runs even when an assertion
            ' above fails.
            o.DB_ExecUpdateSQL("Delete From SysFormListBtn Where FormListBtnID=" & lBtn, False)
        End Try
    End Sub

    ' JXCOutPreMainAddStkList lists the stock of its pre-order's customer in its warehouse, not another customer's.
    <Fact>
    Public Sub JXCAddStkListShowsPreOrderCustomersStock()
        Dim o = TestDB.Service()
        Dim strTag As String = "K" & Now.Ticks.ToString
        Dim lPre As Integer = o.DB_GetInsertID("Insert Into MMSOutPreMain (WareHouseNo,PreOutCustomerNo) Values ('W" & strTag & "','C" & strTag & "')")
        ' Customers C and D each receive the same cargo into the pre-order's warehouse; only C is
        ' the pre-order's customer.
        For Each strCust As String In {"C", "D"}
            Dim lIn As Integer = o.DB_GetInsertID("Insert Into MMSInMain (InMainCode,WareHouseNo,InCustomerNo) Values ('" & strCust & "IN" & strTag & "','W" & strTag & "','" & strCust & strTag & "')")
            o.DB_ExecUpdateSQL("Insert Into MMSInItem (InMainID,InItemCargoNo,InItemQty) Values (" & lIn & ",'G" & strTag & "',5)", False)
        Next
        Dim oSite As New SiteSession
        oSite.Login("admin")
        ' Only C's in-bill code may appear; D's shares warehouse and cargo, so its absence shows
        ' the customer filter.
        Dim strHtml As String = oSite.Send("JXCOutPreMainAddStkList.aspx?OutPreMainID=" & lPre)
        Assert.Contains("CIN" & strTag, strHtml)
        Assert.DoesNotContain("DIN" & strTag, strHtml)
    End Sub
End Class
