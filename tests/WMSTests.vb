' Exercises the warehouse business objects against the test database. Most tests seed their own
' rows with SQL or a saved object, call one method and read the tables back. SaveConfirmedInbound
' builds a committed and confirmed inbound order of 100 and 50 PCS, and the inbound, stock-fee and
' outbound-fee tests run on top of it. Where a test needs a number of its own per run, it appends
' DateTime.Now.Ticks modulo 1000000000 to a customer, cargo or warehouse number, so rows left by
' earlier runs do not match its queries.
Imports Xunit

' 008 AWWMSMain: a barcode order saved (flow number from flow 510) and loaded back.
Public Class WMSTests
    <Fact>
    Public Sub BarcodeOrderSavesAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oOrder As New Fennoza.AWWMSMain.BCOrder
        Assert.True(oOrder.SetService(o))
        oOrder.BCOrderObjectNo = "CUST-BC"
        oOrder.BCOrderCargoNo = "MAT-001"
        oOrder.MakeCount = 12
        oOrder.BCOrderNote = "条码订单测试"
        ' SaveToDB assigns a positive BCOrderID and, as the load below checks, a non-empty
        ' BCOrderFlowNo.
        Assert.True(oOrder.SaveToDB(), oOrder.ErrorMessage)
        Assert.True(oOrder.BCOrderID > 0)

        Dim oLoad As New Fennoza.AWWMSMain.BCOrder
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oOrder.BCOrderID), oLoad.ErrorMessage)
        ' The loaded flow number must equal the one the saving instance holds, so it is written
        ' once at save and not generated again on load.
        Assert.Equal(oOrder.BCOrderFlowNo, oLoad.BCOrderFlowNo)
        Assert.NotEqual("", oLoad.BCOrderFlowNo)
        Assert.Equal("MAT-001", oLoad.BCOrderCargoNo)
        Assert.Equal(12, oLoad.MakeCount)
        Assert.Equal("条码订单测试", oLoad.BCOrderNote)
    End Sub

    ' An inbound order (WMSInMain) with items of 100 and 50 PCS (WMSInItem), each on a pallet at a
    ' location, committed (MakeInCommit) and completed (MakeInConfirm) as 001's InMainConfirm does.
    Private Function SaveConfirmedInbound(o As CalvoBex.SysServer, strCust As String, dtIn As Date, strFeeGrp As String) As Integer
        Dim oIn As New Fennoza.AWWMSMain.WMSInMain
        Assert.True(oIn.SetService(o))
        oIn.WareHouseNo = "WH-IN"
        oIn.InCustomerNo = strCust
        oIn.InMainDate = dtIn
        oIn.WMSInnerType = 10
        oIn.InFeeGrpNo = strFeeGrp
        ' dtIn and strFeeGrp give the inbound date and fee group that the fee tests depend on;
        ' those tests pass their customer number as the fee group too.
        Assert.True(oIn.SaveToDB(), oIn.ErrorMessage)
        Dim lMain = oIn.InMainID
        ' The location number carries lMain, so each call gets a location of its own in WH-IN.
        o.DB_ExecUpdateSQL("INSERT INTO MTLocation (LocationNo,WareHouseNo) VALUES ('LC-IN" & lMain & "','WH-IN')", False)
        For Each dQty As Decimal In New Decimal() {100D, 50D}
            Dim oItem As New Fennoza.AWWMSMain.WMSInItem
            oItem.SetService(o)
            oItem.InMainID = lMain
            oItem.InItemCargoNo = "MAT-IN"
            oItem.InItemQty = dQty
            Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
            ' One pallet per item at that location, with a pallet line whose PalletInCount equals
            ' the item quantity, so all 150 PCS are on pallets before the commit.
            Dim lPlt = o.DB_GetInsertID("INSERT INTO WMSPallet (LocationNo,InMainID,ClearFlag) VALUES ('LC-IN" & lMain & "'," & lMain & ",0)", False)
            o.DB_ExecUpdateSQL("INSERT INTO WMSPalletDtl (PalletID,InItemID,PalletInCount) VALUES (" & lPlt & "," & oItem.InItemID & "," & CStr(dQty) & ")", False)
        Next
        ' MakeInCommit runs before MakeInConfirm. A failure of either shows its ErrorMessage.
        Assert.True(oIn.MakeInCommit(lMain), oIn.ErrorMessage)
        Assert.True(oIn.MakeInConfirm(lMain), oIn.ErrorMessage)
        ' Items are saved 100 first, then 50, so the lower InItemID of the returned order is the
        ' 100-PCS line.
        Return lMain
    End Function

    <Fact>
    Public Sub InboundOrderCommitsAndConfirmsStock()
        Dim o = TestDB.Service()
        ' The current time as inbound date and an empty fee group: no fee is involved here.
        Dim lMain = SaveConfirmedInbound(o, "CUST-IN", Now, "")
        Dim oLoad As New Fennoza.AWWMSMain.WMSInMain
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(lMain), oLoad.ErrorMessage)
        Assert.Equal(1, oLoad.CommitFlag)
        Assert.Equal(1, oLoad.ConfirmFlag)
        ' InMainQty totals the items: 100 + 50 = 150.
        Assert.Equal(150D, oLoad.InMainQty)
        ' Stock in hand is quantity minus shipped quantity over confirmed items. ISNULL counts a
        ' missing out quantity as 0, so with nothing shipped the sum is 150.
        Dim rs = o.DB_ExecSelectSQL("SELECT SUM(InItemQty-ISNULL(InItemOutQty,0)) FROM WMSInItem WHERE ConfirmFlag=1 AND InMainID=" & lMain, False)
        Assert.Equal(150D, CDec(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: a stock-fee make (WMSOPStkFeeMake.MakeInItem) over that stock for 10 days at
    ' 0.5 a PCS a day (TsInputFee type 202) gives 100*0.5*10 and 50*0.5*10.
    <Fact>
    Public Sub StockFeeMakeChargesStockQuantities()
        Dim o = TestDB.Service()
        Dim strCust = "CUST-F" & (DateTime.Now.Ticks Mod 1000000000L)
        ' The fee row's group is this run's customer: type 202 at 0.5 per unit per day for day
        ' counts 0 to 9999, a range that covers any holding length here.
        o.DB_ExecUpdateSQL("INSERT INTO TsInputFee (FeeTypeNo,FeeGroupNo,InputFeeType,UnitPrice,StkFromDayCount,StkToDayCount,UnitType) VALUES ('STK','" & strCust & "',202,0.5,0,9999,3)", False)
        ' The material is inserted only when absent, so repeated runs do not add it twice.
        o.DB_ExecUpdateSQL("IF NOT EXISTS (SELECT MaterialNo FROM MTMaterial WHERE MaterialNo='MAT-IN') INSERT INTO MTMaterial (MaterialNo,MaterialNameC) VALUES ('MAT-IN','入库货物')", False)
        ' The inbound date lies before the fee window, so the stock is held through the whole
        ' window.
        SaveConfirmedInbound(o, strCust, #1/5/2026#, strCust)

        Dim oMake As New Fennoza.AWWMSMain.WMSOPStkFeeMake
        oMake.SetService(o)
        oMake.WarehouseNo = "WH-IN"
        oMake.FeeCustomerNo = strCust
        oMake.FeeFromDate = #2/1/2026#
        ' The window's ends are nine days apart and both are counted, giving 10 days.
        oMake.FeeToDate = #2/10/2026#
        oMake.MultiCount = 1
        Assert.True(oMake.SaveToDB(), oMake.ErrorMessage)
        ' MakeInItem needs the StkFeeMakeID that SaveToDB assigns, so the save comes first.
        Assert.True(oMake.MakeInItem(oMake.StkFeeMakeID), oMake.ErrorMessage)

        ' Ordered by InItemID, so the 100-PCS line comes first: 100 × 0.5 × 10 = 500, then 50 ×
        ' 0.5 × 10 = 250.
        Dim rs = o.DB_ExecSelectSQL("SELECT TotalFee FROM WMSOPStkFeeMakeItem WHERE StkFeeMakeID=" & oMake.StkFeeMakeID & " ORDER BY InItemID", False)
        Assert.Equal(500D, CDec(rs.Fields(0).Value))
        rs.MoveNext()
        Assert.Equal(250D, CDec(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: barcode orders of one cargo on one day (dated with the time of day, for two
    ' objects) share the barcode prefix, so MakeBarCode continues one serial run: no barcode repeats.
    <Fact>
    Public Sub BarcodeOrdersOfOneCargoAndDayGetDistinctBarcodes()
        Dim o = TestDB.Service()
        Dim strCargo = "MAT-BC" & (DateTime.Now.Ticks Mod 1000000000L)
        ' The code type's value is the prefix the LIKE filter below looks for in the generated
        ' barcodes.
        Dim lType = o.DB_GetInsertID("INSERT INTO BCMTCodeType (CodeValue) VALUES ('ABCDEFGHIJKLM')", False)
        ' The rule ties this run's cargo to the code type, whose ID is stored as text.
        o.DB_ExecUpdateSQL("INSERT INTO BCMakeRule (MakeCargoNo,MakeType1No) VALUES ('" & strCargo & "','" & lType & "')", False)
        ' Starts at "0" so the IN list built below is never empty and every later ID joins with a
        ' leading comma.
        Dim strIDs = "0"
        ' Two orders for CUST-A and one for CUST-B, all of the same cargo on the same day, so they
        ' share the barcode prefix.
        For Each strObject In New String() {"CUST-A", "CUST-B", "CUST-A"}
            Dim oOrder As New Fennoza.AWWMSMain.BCOrder
            oOrder.SetService(o)
            oOrder.BCOrderObjectNo = strObject
            oOrder.BCOrderCargoNo = strCargo
            oOrder.MakeCount = 2
            Assert.True(oOrder.SaveToDB(), oOrder.ErrorMessage)
            ' MakeBarCode runs for each order right after its save, so each later order must
            ' continue after the barcodes already written.
            Assert.True(oOrder.MakeBarCode(oOrder.BCOrderID), oOrder.ErrorMessage)
            strIDs &= "," & oOrder.BCOrderID
        Next
        Dim rs = o.DB_ExecSelectSQL("SELECT COUNT(*),COUNT(DISTINCT DtlBarCode) FROM WMSInItemDtl WHERE ConBillID IN (" & strIDs & ") AND DtlBarCode LIKE 'ABCDEFGHIJKLM%'", False)
        ' Three orders of 2 give 6 barcode rows.
        Assert.Equal(6, CInt(rs.Fields(0).Value))
        ' Six distinct values mean no barcode repeats across the two objects or the two CUST-A
        ' orders.
        Assert.Equal(6, CInt(rs.Fields(1).Value))
    End Sub

    ' 008 AWWMSMain: a warehouse (MTWareHouse) whose number holds letters loads by that number, as
    ' 001's MTWareHouse page opens it.
    <Fact>
    Public Sub WareHouseWithLetteredNumberLoads()
        Dim o = TestDB.Service()
        Dim strNo = "WHL" & (DateTime.Now.Ticks Mod 1000000000L)
        ' The warehouse number begins with letters.
        o.DB_ExecUpdateSQL("INSERT INTO MTWareHouse (WareHouseNo,WareHouseNameC) VALUES ('" & strNo & "','Lettered')", False)
        Dim oWH As New Fennoza.AWWMSMain.MTWareHouse
        oWH.SetService(o)
        ' LoadFromDB receives the number as a string key.
        Assert.True(oWH.LoadFromDB(strNo), oWH.ErrorMessage)
        Assert.Equal("Lettered", oWH.WareHouseNameC)
    End Sub

    ' 008 AWWMSMain: MMSOutPreMain.MakeToOutMain sets each stock row's allocated quantity
    ' (InItemAllocQty) to what the allocations of every plan take from that row, as
    ' MMSInItem.CheckTotal does. Plan 1 takes 10 from A, 5 from B and 5 from C (3 in stock, so it
    ' stops at the stock check); plan 2 takes 20 from A.
    <Fact>
    Public Sub MMSOutPlanSetsEachStockRowsAllocation()
        Dim o = TestDB.Service()
        Dim lIn = o.DB_GetInsertID("INSERT INTO MMSInMain (WareHouseNo,InCustomerNo) VALUES ('WH-MMS','CUST-MMS')", False)
        ' Stock rows A and B hold 100 each; row C below holds only 3.
        Dim lA = o.DB_GetInsertID("INSERT INTO MMSInItem (InMainID,InItemQty,InItemOutQty,InItemAllocQty) VALUES (" & lIn & ",100,0,0)", False)
        Dim lB = o.DB_GetInsertID("INSERT INTO MMSInItem (InMainID,InItemQty,InItemOutQty,InItemAllocQty) VALUES (" & lIn & ",100,0,0)", False)
        Dim lC = o.DB_GetInsertID("INSERT INTO MMSInItem (InMainID,InItemQty,InItemOutQty,InItemAllocQty) VALUES (" & lIn & ",3,0,0)", False)
        ' Two plans, both with OutMainID -1.
        Dim lPlan1 = o.DB_GetInsertID("INSERT INTO MMSOutPreMain (WareHouseNo,OutMainID) VALUES ('WH-MMS',-1)", False)
        Dim lItem1 = o.DB_GetInsertID("INSERT INTO MMSOutPreItem (OutPreMainID,OutPreItemQty,ReadyItemQty) VALUES (" & lPlan1 & ",20,0)", False)
        Dim lPlan2 = o.DB_GetInsertID("INSERT INTO MMSOutPreMain (WareHouseNo,OutMainID) VALUES ('WH-MMS',-1)", False)
        ' Plan 2's line of 20 already has a ReadyItemQty of 20.
        Dim lItem2 = o.DB_GetInsertID("INSERT INTO MMSOutPreItem (OutPreMainID,OutPreItemQty,ReadyItemQty) VALUES (" & lPlan2 & ",20,20)", False)
        ' Plan 1 takes 10 from A, 5 from B and 5 from C; plan 2 takes 20 from A.
        o.DB_ExecUpdateSQL("INSERT INTO MMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty) VALUES (" & lItem1 & "," & lA & ",10)", False)
        o.DB_ExecUpdateSQL("INSERT INTO MMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty) VALUES (" & lItem1 & "," & lB & ",5)", False)
        o.DB_ExecUpdateSQL("INSERT INTO MMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty) VALUES (" & lItem1 & "," & lC & ",5)", False)
        o.DB_ExecUpdateSQL("INSERT INTO MMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty) VALUES (" & lItem2 & "," & lA & ",20)", False)

        Dim oPlan As New Fennoza.AWWMSMain.MMSOutPreMain
        oPlan.SetService(o)
        ' C is asked for 5 with only 3 in stock, so the call returns False. The allocated
        ' quantities are checked all the same.
        Assert.False(oPlan.MakeToOutMain(lPlan1))
        Dim rs = o.DB_ExecSelectSQL("SELECT InItemID,InItemAllocQty FROM MMSInItem WHERE InItemID IN (" & lA & "," & lB & ") ORDER BY InItemID", False)
        ' A holds 10 from plan 1 plus 20 from plan 2, so 30: the allocations of the other plan
        ' count too.
        Assert.Equal(30D, CDec(rs.Fields("InItemAllocQty").Value))
        rs.MoveNext()
        ' B holds plan 1's 5 only.
        Assert.Equal(5D, CDec(rs.Fields("InItemAllocQty").Value))
    End Sub

    ' 008 AWWMSMain: an approved credit (TsObjCredit.MakeConfirm) is refused by Delete and stays.
    <Fact>
    Public Sub ApprovedCreditIsNotDeleted()
        Dim o = TestDB.Service()
        Dim oCredit As New Fennoza.AWWMSMain.TsObjCredit
        Assert.True(oCredit.SetService(o))
        oCredit.CustomerNo = "CUST-CR"
        oCredit.CreditAmount = 1000D
        Assert.True(oCredit.SaveToDB(), oCredit.ErrorMessage)
        Dim lID = oCredit.TsObjCreditID
        ' MakeConfirm uses the TsObjCreditID that SaveToDB assigned.
        Assert.True(oCredit.MakeConfirm(lID), oCredit.ErrorMessage)
        Dim oDel As New Fennoza.AWWMSMain.TsObjCredit
        oDel.SetService(o)
        ' A fresh object refuses the delete by key, without the confirmed record being loaded.
        Assert.False(oDel.Delete(lID))
        ' EOF being false means the credit row still exists.
        Assert.False(o.DB_ExecSelectSQL("SELECT TsObjCreditID FROM TsObjCredit WHERE TsObjCreditID=" & lID, False).EOF)
    End Sub

    ' 008 AWWMSMain: a loaded quote (TsMatPrice) whose customer ID alone is changed writes it on SaveToDB.
    <Fact>
    Public Sub QuoteSavesChangedCustomerID()
        Dim o = TestDB.Service()
        Dim oPrice As New Fennoza.AWWMSMain.TsMatPrice
        Assert.True(oPrice.SetService(o))
        oPrice.TsMatCustomerID = 3
        oPrice.PriMaterialNo = "MAT-PR"
        oPrice.ObjStatus = 0
        Assert.True(oPrice.SaveToDB(), oPrice.ErrorMessage)
        Dim oLoad As New Fennoza.AWWMSMain.TsMatPrice
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oPrice.TsMatPriceID), oLoad.ErrorMessage)
        ' Only the customer ID changes on the loaded object, from 3 to 4.
        oLoad.TsMatCustomerID = 4
        Assert.True(oLoad.SaveToDB(), oLoad.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("SELECT TsMatCustomerID FROM TsMatPrice WHERE TsMatPriceID=" & oPrice.TsMatPriceID, False)
        ' The stored customer ID must be the changed value, 4.
        Assert.Equal(4, CInt(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: a copy (CopyFromDB) of the loaded work record (TsUseWorker) saves as a new row.
    <Fact>
    Public Sub WorkRecordCopySavesAsNewRow()
        Dim o = TestDB.Service()
        ' The source row is inserted by SQL and then loaded.
        Dim lID = o.DB_GetInsertID("INSERT INTO TsUseWorker (WorkerGroupNo,WorkPersonNo,WorkHour) VALUES ('GRP-CP','P-CP',8)", False)
        Dim oWork As New Fennoza.AWWMSMain.TsUseWorker
        Assert.True(oWork.SetService(o))
        Assert.True(oWork.LoadFromDB(lID), oWork.ErrorMessage)
        ' CopyFromDB makes the loaded object a copy, so the save below inserts a row instead of
        ' updating the source.
        Assert.True(oWork.CopyFromDB())
        Assert.True(oWork.SaveToDB(), oWork.ErrorMessage)
        ' The copy's key is above the source's, as identity keys grow.
        Assert.True(oWork.UseWorkerID > lID)
        Dim rs = o.DB_ExecSelectSQL("SELECT WorkerGroupNo FROM TsUseWorker WHERE UseWorkerID=" & oWork.UseWorkerID, False)
        ' The copy keeps the source's group number.
        Assert.Equal("GRP-CP", CStr(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: splitting 4 of 10 PCS off an advance line (WMSInPreItem.MakeSeperate, as
    ' 001's WMSInPreItemSepRec does) returns the new line's ID, which holds the 4; the source keeps 6.
    <Fact>
    Public Sub AdvanceLineSplitReturnsTheNewLine()
        Dim o = TestDB.Service()
        Dim oItem As New Fennoza.AWWMSMain.WMSInPreItem
        oItem.SetService(o)
        oItem.InPreItemCargoNo = "MAT-SEP"
        oItem.InPreQtyPerPackage = 1
        oItem.InPreItemQty = 10
        Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        ' Splits 4 PCS off the saved line; the return value is the new line's ID.
        Dim lNew = oItem.MakeSeperate(oItem.InPreItemID, "拆分", 4D, "B2", 0D, 0D)
        ' The failure message shows the returned value with ErrorMessage. The ID must be positive
        ' and differ from the source's.
        Assert.True(lNew > 0 AndAlso lNew <> oItem.InPreItemID, "MakeSeperate returned " & lNew & " " & oItem.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("SELECT InPreItemQty FROM WMSInPreItem WHERE InPreItemID=" & lNew, False)
        ' The new line holds the 4 PCS split off.
        Assert.Equal(4D, CDec(rs.Fields(0).Value))
        rs = o.DB_ExecSelectSQL("SELECT InPreItemQty FROM WMSInPreItem WHERE InPreItemID=" & oItem.InPreItemID, False)
        ' The source keeps 10 - 4 = 6.
        Assert.Equal(6D, CDec(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: an inbound item with 4 PCS shipped is not deleted by key through a fresh
    ' object (WMSInItem.Delete(lKey)), and the refusal names the shipped PCS.
    <Fact>
    Public Sub InboundItemWithShippedPcsIsNotDeletedByKey()
        Dim o = TestDB.Service()
        Dim oItem As New Fennoza.AWWMSMain.WMSInItem
        oItem.SetService(o)
        ' InMainID -1: the item belongs to no inbound order.
        oItem.InMainID = -1
        oItem.InItemCargoNo = "MAT-DEL"
        oItem.InItemQty = 10
        Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        ' The shipped quantity is written directly, so Delete sees 4 PCS out.
        o.DB_ExecUpdateSQL("UPDATE WMSInItem SET InItemOutQty=4 WHERE InItemID=" & oItem.InItemID, False)
        Dim oDel As New Fennoza.AWWMSMain.WMSInItem
        oDel.SetService(o)
        ' A fresh object refuses to delete the item by key.
        Assert.False(oDel.Delete(oItem.InItemID))
        ' The refusal message names the shipped count, 4, followed by PCS.
        Assert.Contains("4PCS出库", oDel.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("SELECT COUNT(*) FROM WMSInItem WHERE InItemID=" & oItem.InItemID, False)
        ' The item row is still there.
        Assert.Equal(1, CInt(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: splitting 30 of 100 PCS with 80 on pallets (WMSInItem.MakeInItemSeperate, as
    ' 001's WMSInItemSepRec does) is refused without adding a line, so the stock stays 100.
    <Fact>
    Public Sub InboundItemSplitBelowPalletQtyAddsNoStock()
        Dim o = TestDB.Service()
        Dim oSep As New Fennoza.AWWMSMain.WMSInItem
        oSep.SetService(o)
        oSep.InMainID = -1
        oSep.InItemCargoNo = "MAT-SEP"
        oSep.InItemQty = 100
        Assert.True(oSep.SaveToDB(), oSep.ErrorMessage)
        ' 80 of the 100 PCS are on a pallet line, leaving 20 off pallets, less than the 30 asked
        ' for below.
        o.DB_ExecUpdateSQL("INSERT INTO WMSPalletDtl (PalletID,InItemID,PalletInCount) VALUES (-1," & oSep.InItemID & ",80)", False)
        ' A negative return means the split was refused.
        Assert.True(oSep.MakeInItemSeperate(1, oSep.InItemID, 30D, "", "", "", -1) < 0)
        ' Sums the source and any line split from it (FromInItemID). An added line without a cut
        ' to the source would push the sum above 100.
        Dim rs = o.DB_ExecSelectSQL("SELECT SUM(InItemQty) FROM WMSInItem WHERE InItemID=" & oSep.InItemID & " OR FromInItemID=" & oSep.InItemID, False)
        Assert.Equal(100D, CDec(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: a line move (WMSInventory.MakeMovePalletDtl) on a pallet not yet in the
    ' stocktake creates its count pallet as a line move (PltOpType 1), so a second line of that
    ' pallet can be moved too.
    <Fact>
    Public Sub StocktakeLineMovesOnANewPalletAreRecorded()
        Dim o = TestDB.Service()
        ' The stocktake is open (OverFlag 0); the pallet of 100 has two lines of 60 and 40, and no
        ' stocktake pallet yet.
        Dim lInv = o.DB_GetInsertID("INSERT INTO WMSInventory (InventoryCode,OverFlag) VALUES ('INV-MV',0)", False)
        Dim lPlt = o.DB_GetInsertID("INSERT INTO WMSPallet (PalletBarCode,LocationNo,PalletPcsQty,OutPcsQty) VALUES ('PLT-MV','LC-A',100,0)", False)
        Dim lDtl1 = o.DB_GetInsertID("INSERT INTO WMSPalletDtl (PalletID,PalletInCount,OutPcsQty) VALUES (" & lPlt & ",60,0)", False)
        Dim lDtl2 = o.DB_GetInsertID("INSERT INTO WMSPalletDtl (PalletID,PalletInCount,OutPcsQty) VALUES (" & lPlt & ",40,0)", False)
        Dim oInv As New Fennoza.AWWMSMain.WMSInventory
        oInv.SetService(o)
        ' The first move creates the stocktake pallet for lPlt.
        Assert.True(oInv.MakeMovePalletDtl(lInv, lDtl1, "LC-B") > 0, oInv.ErrorMessage)
        ' The second line of the same pallet must move as well.
        Assert.True(oInv.MakeMovePalletDtl(lInv, lDtl2, "LC-B") > 0, oInv.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("SELECT PltOpType FROM WMSInventoryPallet WHERE InventoryID=" & lInv, False)
        ' Only the first stocktake pallet row is read; its PltOpType must be 1.
        Assert.Equal(1, CInt(rs.Fields(0).Value))
        rs = o.DB_ExecSelectSQL("SELECT COUNT(*) FROM WMSInventoryPalletDtl WHERE InventoryID=" & lInv, False)
        ' One stocktake detail row per moved line: 2.
        Assert.Equal(2, CInt(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: a process line's package ID is text (nvarchar): a code such as 007A loads back
    ' as it is and an update keeps it.
    <Fact>
    Public Sub ProcessLineKeepsATextPackageID()
        Dim o = TestDB.Service()
        Dim oDtl As New Fennoza.AWWMSMain.WMSMTPrcDetail
        oDtl.SetService(o)
        oDtl.WMSProcessID = 1
        oDtl.SubCargoNo = "MAT-PRC"
        ' Leading zeros and a letter: a numeric column would keep neither.
        oDtl.SubPackageID = "007A"
        Assert.True(oDtl.SaveToDB(), oDtl.ErrorMessage)
        Dim oLoad As New Fennoza.AWWMSMain.WMSMTPrcDetail
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oDtl.WMSPrcDetailID), oLoad.ErrorMessage)
        Assert.Equal("007A", oLoad.SubPackageID)
        ' Only the note changes; the update must write SubPackageID back unchanged.
        oLoad.PrcDetailNote = "edited"
        Assert.True(oLoad.SaveToDB(), oLoad.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("SELECT SubPackageID FROM WMSMTPrcDetail WHERE WMSPrcDetailID=" & oDtl.WMSPrcDetailID, False)
        Assert.Equal("007A", CStr(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: releasing 30 of a pledged line of 100 with 20 shipped (WMSOPMortgage.MakeRemovePalletDtl)
    ' leaves 30 released and 50 still pledged: the 80 in stock stay 80.
    <Fact>
    Public Sub MortgagePartialReleaseKeepsShippedLineStock()
        Dim o = TestDB.Service()
        Dim lMort = o.DB_GetInsertID("INSERT INTO WMSOPMortgage (CustomerNo) VALUES ('CUST-MORT')", False)
        Dim lPlt = o.DB_GetInsertID("INSERT INTO WMSPallet (InMainID) VALUES (-1)", False)
        ' Pledged line under lMort: 100 in, 20 out, 20 allocated, 10 packages.
        Dim lDtl = o.DB_GetInsertID("INSERT INTO WMSPalletDtl (PalletID,InItemID,PalletInCount,PackageQty,OutPcsQty,OutPkgQty,AllocateQty,MortgageID,PalletDtlFromID,FreezeFlag) VALUES (" & lPlt & ",-1,100,10,20,2,20," & lMort & ",-1,0)", False)
        Dim lOut = o.DB_GetInsertID("INSERT INTO WMSOutMain (OutMainType) VALUES (0)", False)
        ' The 20 out are recorded on an outbound item, and a plan allocation of 20 points at this
        ' line too.
        o.DB_ExecUpdateSQL("INSERT INTO WMSOutItem (OutMainID,PalletDtlID,OutItemQty,OutPackageQty) VALUES (" & lOut & "," & lDtl & ",20,2)", False)
        Dim lPre = o.DB_GetInsertID("INSERT INTO WMSOutPreMain (OrderBillID) VALUES (-1)", False)
        Dim lPreItem = o.DB_GetInsertID("INSERT INTO WMSOutPreItem (OutPreMainID) VALUES (" & lPre & ")", False)
        o.DB_ExecUpdateSQL("INSERT INTO WMSOutPreItemDtl (OutPreItemID,PrePalletDtlID,PreItemDtlQty) VALUES (" & lPreItem & "," & lDtl & ",20)", False)

        Dim oMort As New Fennoza.AWWMSMain.WMSOPMortgage
        oMort.SetService(o)
        ' Releases 30 PCS and 3 packages from the pledge.
        Assert.True(oMort.MakeRemovePalletDtl(lMort, -1, lDtl, 30, 3), oMort.ErrorMessage)
        ' In-count minus out per line of the pallet; the source has the lowest PalletDtlID, so it
        ' comes first.
        Dim rs = o.DB_ExecSelectSQL("SELECT PalletInCount-OutPcsQty FROM WMSPalletDtl WHERE PalletID=" & lPlt & " ORDER BY PalletDtlID", False)
        ' The source line now has 30 in stock.
        Assert.Equal(30D, CDec(rs.Fields(0).Value))
        rs.MoveNext()
        ' The line added by the call has 50; together they keep the 80 left after 100 - 20
        ' shipped.
        Assert.Equal(50D, CDec(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: the daily pallet count (WMSOpStkPallet.MakeStkPallet) of one customer and location class
    ' in two warehouses writes each warehouse's in-count to that warehouse's row of yesterday.
    <Fact>
    Public Sub DailyPalletInCountStaysPerWarehouse()
        Dim o = TestDB.Service()
        Dim strCust = "CUST-SP" & (DateTime.Now.Ticks Mod 1000000000L)
        ' Yesterday at midnight as text. The same string is inserted and queried, so the rows
        ' match exactly.
        Dim strYesterday = Format(Now.Date.AddDays(-1), "yyyy-MM-dd HH:mm:ss")
        For Each strWh In New String() {"WH-SPA", "WH-SPB"}
            Dim strLoc = "LC-" & strCust & strWh
            ' A class 77 location per warehouse; 77 is also the LocationStatus of the count rows
            ' below.
            o.DB_ExecUpdateSQL("INSERT INTO MTLocation (LocationNo,WareHouseNo,LocationClass) VALUES ('" & strLoc & "','" & strWh & "',77)", False)
            ' Two pallets of 10 in WH-SPA and one in WH-SPB.
            For i = 1 To If(strWh = "WH-SPA", 2, 1)
                Dim lItem = o.DB_GetInsertID("INSERT INTO WMSInItem (InItemQty) VALUES (10)", False)
                o.DB_ExecUpdateSQL("INSERT INTO WMSInMain (WareHouseNo,InCustomerNo,InItemID) VALUES ('" & strWh & "','" & strCust & "'," & lItem & ")", False)
                Dim lPlt = o.DB_GetInsertID("INSERT INTO WMSPallet (LocationNo,MakingDate) VALUES ('" & strLoc & "',GETDATE())", False)
                o.DB_ExecUpdateSQL("INSERT INTO WMSPalletDtl (PalletID,InItemID,PalletInCount,OutPcsQty) VALUES (" & lPlt & "," & lItem & ",10,0)", False)
            Next
            ' A row for yesterday with count 0 already exists for each warehouse, for
            ' MakeStkPallet to fill.
            o.DB_ExecUpdateSQL("INSERT INTO WMSOpStkPallet (CustomerNo,WareHouseNo,LocationStatus,MakingDate,PalletInCount) VALUES ('" & strCust & "','" & strWh & "',77,'" & strYesterday & "',0)", False)
        Next

        Dim oStk As New Fennoza.AWWMSMain.WMSOpStkPallet
        oStk.SetService(o)
        Assert.True(oStk.MakeStkPallet())
        ' Ordered by warehouse number: WH-SPA first, then WH-SPB.
        Dim rs = o.DB_ExecSelectSQL("SELECT PalletInCount FROM WMSOpStkPallet WHERE CustomerNo='" & strCust & "' AND MakingDate='" & strYesterday & "' ORDER BY WareHouseNo", False)
        ' 2 for WH-SPA and 1 for WH-SPB; a count merged across the warehouses would show 3 in
        ' both.
        Assert.Equal(2D, CDec(rs.Fields(0).Value))
        rs.MoveNext()
        Assert.Equal(1D, CDec(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: an outbound plan linked to the actual outbound with ID 1 is shipped, so
    ' WMSOutPreMain.Delete refuses it and the plan stays.
    <Fact>
    Public Sub ShippedOutboundPlanIsNotDeleted()
        Dim o = TestDB.Service()
        ' OutMainID 1 links the plan to an actual outbound.
        Dim lPlan = o.DB_GetInsertID("INSERT INTO WMSOutPreMain (WareHouseNo,PreOutCustomerNo,OutMainID) VALUES ('WH-OUT','CUST-OUT',1)", False)
        Dim oPlan As New Fennoza.AWWMSMain.WMSOutPreMain
        oPlan.SetService(o)
        Assert.False(oPlan.Delete(lPlan))
        ' The plan row is still there.
        Assert.Equal(1, CInt(o.DB_ExecSelectSQL("SELECT COUNT(*) FROM WMSOutPreMain WHERE OutPreMainID=" & lPlan, False).Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: the storage fee made at outbound (WMSOutMain.MakeFee) for 10 PCS received on
    ' 2026-01-01 and shipped on 2026-01-10 at 0.5 a PCS a day counts the 10 days, inbound day included.
    <Fact>
    Public Sub OutboundStorageFeeCountsTheDaysHeld()
        Dim o = TestDB.Service()
        Dim strCust = "CUST-O" & (DateTime.Now.Ticks Mod 1000000000L)
        ' The same fee row as in the stock-fee test, grouped by this run's customer.
        o.DB_ExecUpdateSQL("INSERT INTO TsInputFee (FeeTypeNo,FeeGroupNo,InputFeeType,UnitPrice,StkFromDayCount,StkToDayCount,UnitType) VALUES ('STK','" & strCust & "',202,0.5,0,9999,3)", False)
        Dim lIn = SaveConfirmedInbound(o, strCust, #1/1/2026#, strCust)
        ' MIN picks the 100-PCS item, which is saved first.
        Dim lInItem = CInt(o.DB_ExecSelectSQL("SELECT MIN(InItemID) FROM WMSInItem WHERE InMainID=" & lIn, False).Fields(0).Value)
        ' The outbound is dated nine days after the inbound day.
        Dim lOut = o.DB_GetInsertID("INSERT INTO WMSOutMain (WareHouseNo,OutCustomerNo,OutMainDate) VALUES ('WH-IN','" & strCust & "','2026-01-10')", False)
        ' Ships 10 PCS of that item.
        o.DB_ExecUpdateSQL("INSERT INTO WMSOutItem (OutMainID,InItemID,OutItemQty) VALUES (" & lOut & "," & lInItem & ",10)", False)

        Dim oOut As New Fennoza.AWWMSMain.WMSOutMain
        oOut.SetService(o)
        Assert.True(oOut.MakeFee(lOut, -1, False, False, ""), oOut.ErrorMessage)
        ' 10 × 0.5 × 10 days = 50 with both the inbound and outbound days counted; 9 days would
        ' give 45.
        Assert.Equal(50D, CDec(o.DB_ExecSelectSQL("SELECT FeeAmount FROM SvcOrderFee WHERE OutMainID=" & lOut, False).Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: an outbound plan line of a material without a package record (per-package
    ' quantity 0) takes the material's defaults, as WMSOutPreMainRecNew's save asks, without dividing by zero.
    <Fact>
    Public Sub PlanLineTakesDefaultsFromMaterialWithoutPackage()
        Dim o = TestDB.Service()
        Dim strCargo = "MAT-NP" & (DateTime.Now.Ticks Mod 1000000000L)
        ' The material has no package record, so its per-package quantity is 0.
        o.DB_ExecUpdateSQL("INSERT INTO MTMaterial (MaterialNo,MaterialNameC,ValidFlag) VALUES ('" & strCargo & "','无包装货物',1)", False)
        Dim oItem As New Fennoza.AWWMSMain.WMSOutPreItem
        oItem.SetService(o)
        oItem.OutPreItemCargoNo = strCargo
        ' A quantity of 5 that must not be divided by that zero per-package quantity.
        oItem.OutPreItemQty = 5
        ' The defaults are taken without error and the material name is copied onto the line.
        Assert.True(oItem.MakeDefFromMaterial())
        Assert.Equal("无包装货物", oItem.OutPreItemCargoName)
    End Sub

    ' 008 AWWMSMain: cancelling a plan line's allocation removes its floor-location allocation
    ' (stored without a pallet line) as well as its pallet allocation.
    <Fact>
    Public Sub AllocationCancelRemovesFloorAllocation()
        Dim o = TestDB.Service()
        Dim lMain = o.DB_GetInsertID("INSERT INTO WMSOutPreMain (PreOutCustomerNo,WareHouseNo,OutMainID) VALUES ('CUST-FL','WH-FL',-1)", False)
        Dim lItem = o.DB_GetInsertID("INSERT INTO WMSOutPreItem (OutPreMainID,OutPreItemCargoNo,OutPreItemQty) VALUES (" & lMain & ",'MAT-FL',10)", False)
        Dim lInItem = o.DB_GetInsertID("INSERT INTO WMSInItem (InMainID,InItemCargoNo,InItemQty) VALUES (-1,'MAT-FL',50)", False)
        ' A pallet line of 10 with 3 allocated.
        Dim lPltDtl = o.DB_GetInsertID("INSERT INTO WMSPalletDtl (PalletID,InItemID,PalletInCount,AllocateQty,OutPcsQty) VALUES (-1," & lInItem & ",10,3,0)", False)
        ' Pallet allocation of 3 (PreItemType 0) pointing at that pallet line.
        o.DB_ExecUpdateSQL("INSERT INTO WMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty,PrePalletDtlID,PreItemType) VALUES (" & lItem & "," & lInItem & ",3," & lPltDtl & ",0)", False)
        ' Floor allocation of 4 at LC-FL: PreItemType 1 and PrePalletDtlID -1, so no pallet line
        ' is involved.
        o.DB_ExecUpdateSQL("INSERT INTO WMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty,PrePalletDtlID,PreItemType,PreLocationNo,PreLocationQty) VALUES (" & lItem & "," & lInItem & ",4,-1,1,'LC-FL',4)", False)
        Dim oItem As New Fennoza.AWWMSMain.WMSOutPreItem
        oItem.SetService(o)
        Assert.True(oItem.MakeItemAllocateCancel(lItem), oItem.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("SELECT COUNT(*) FROM WMSOutPreItemDtl WHERE OutPreItemID=" & lItem, False)
        ' Both allocation rows of the line must be gone.
        Assert.Equal(0, CInt(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: deleting the barcode allocation that holds all of its line's quantity brings the line to 0.
    <Fact>
    Public Sub BarcodeAllocationDeleteClearsItsWholeLine()
        Dim o = TestDB.Service()
        ' An allocation line of 4.
        Dim lDtl = o.DB_GetInsertID("INSERT INTO WMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty,PrePalletDtlID,PreItemType) VALUES (-1,-1,4,-1,0)", False)
        ' A barcode allocation that holds all 4 of it.
        Dim lBC = o.DB_GetInsertID("INSERT INTO WMSOutPreItemDtlBC (OutPreItemDtlID,InItemDtlID,DtlBarCodeQty,MakeFromType) VALUES (" & lDtl & ",-1,4,0)", False)
        Dim oBC As New Fennoza.AWWMSMain.WMSOutPreItemDtlBC
        oBC.SetService(o)
        Assert.True(oBC.Delete(lBC), oBC.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("SELECT PreItemDtlQty FROM WMSOutPreItemDtl WHERE OutPreItemDtlID=" & lDtl, False)
        ' 4 - 4 = 0 left on the line.
        Assert.Equal(0D, CDec(rs.Fields(0).Value))
    End Sub

    ' A handheld's serial stock count (scan type 133) reaches its handler: the scanned serial gets
    ' its stocktake row at the scanned location.
    <Fact>
    Public Sub SerialStockCountScanRecordsTheSerial()
        Dim o = TestDB.Service()
        ' The location's barcode LOC133 differs from its number, so the result shows whether the
        ' number was looked up.
        o.DB_GetInsertID("Insert Into MTLocation (LocationNo,BarCode,ValidFlag) Values ('L-SC133','LOC133',1)")
        Dim lInvent = o.DB_GetInsertID("Insert Into WMSInventory (InventoryCode) Values ('INV133')")
        Dim lInItem = o.DB_GetInsertID("Insert Into WMSInItem (InItemQty,InItemOutQty) Values (1,0)")
        ' Serial SN133 of 1 PCS, not shipped (OutItemID -1).
        Dim lDtl = o.DB_GetInsertID("Insert Into WMSInItemDtl (InItemID,DtlBarCode,DtlQty,DtlAllocateQty,OutItemID) Values (" & lInItem & ",'SN133',1,0,-1)")
        Dim oRecv As New SysPrtTemplet.SysHandle.SysHandleRecv
        oRecv.SetService(o)
        ' Scan type 133 with the serial as BarCode1, the location barcode as BarCode2 and the
        ' stocktake ID; MakeXMLLoad must parse it.
        Assert.True(oRecv.MakeXMLLoad("<MethodPara><OPType>1</OPType><ScanType Value=""133""/><BarCode1 Value=""SN133""/><BarCode2 Value=""LOC133""/><InventoryID Value=""" & lInvent & """/></MethodPara>"))
        Dim oSend As New SysPrtTemplet.SysHandle.SysHandleSend
        Dim oHandle As New Fennoza.AWWMSMain.WMSFunHandle
        oHandle.SetService(o)
        ' HandlePrcMain dispatches on the scan type; oSend's ErrorMessage becomes the failure
        ' message.
        Assert.True(oHandle.HandlePrcMain(oRecv, oSend), oSend.ErrorMessage)
        ' The serial's stocktake row must hold the location number L-SC133, not the scanned
        ' barcode.
        Assert.Equal("L-SC133", o.DB_ExecSelectSQLTable("Select InItemDtlRealLoctionNo From WMSInventoryItemDtl Where InItemDtlID=" & lDtl).Rows(0)(0).ToString())
    End Sub

    ' 008 AWWMSMain: a serial-tracked line turned bad in full merges back onto the bad line it was
    ' split from (WMSPallet.MakePalletDtlStatus); its serial follows it there.
    <Fact>
    Public Sub StatusMergeBackMovesSerialsWithTheStock()
        Dim o = TestDB.Service()
        ' An item of 8 PCS with 2 serial-tracked.
        Dim lItem = o.DB_GetInsertID("Insert Into WMSInItem (InItemQty,InItemOutQty,InItemBarCodeQty) Values (8,0,2)", False)
        Dim lPlt = o.DB_GetInsertID("Insert Into WMSPallet (PalletBarCode,LocationNo) Values ('PLT-ST','')", False)
        ' Source line of 5 with status 1.
        Dim lSrc = o.DB_GetInsertID("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,OutPcsQty,AllocateQty,FreezeFlag,PalletDtlStatus,MortgageID,PalletDtlFromID) Values (" & lPlt & "," & lItem & ",5,0,0,0,1,-1,-1)", False)
        ' Line of 3 with status 0, split from the source (PalletDtlFromID = lSrc).
        Dim lDtl = o.DB_GetInsertID("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,OutPcsQty,AllocateQty,FreezeFlag,PalletDtlStatus,MortgageID,PalletDtlFromID) Values (" & lPlt & "," & lItem & ",3,0,0,0,0,-1," & lSrc & ")", False)
        o.DB_ExecUpdateSQL("Insert Into WMSInItemDtl (InItemID,PalletID,PalletDtlID,DtlBarCode,DtlQty,DtlOutQty,DtlAllocateQty,OutItemID) Values (" & lItem & "," & lPlt & "," & lSrc & ",'SN-ST1',5,0,0,-1)", False)
        ' One serial on each line.
        o.DB_ExecUpdateSQL("Insert Into WMSInItemDtl (InItemID,PalletID,PalletDtlID,DtlBarCode,DtlQty,DtlOutQty,DtlAllocateQty,OutItemID) Values (" & lItem & "," & lPlt & "," & lDtl & ",'SN-ST2',3,0,0,-1)", False)
        Dim oPallet As New Fennoza.AWWMSMain.WMSPallet
        oPallet.SetService(o)
        ' Changes lDtl's status; the True argument is passed along with the quantity 3.
        Assert.True(oPallet.MakePalletDtlStatus(lDtl, 3, "", True), oPallet.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("Select Count(*) From WMSInItemDtl Where PalletDtlID=" & lSrc, False)
        ' The source line now carries both serials, its own and the one from lDtl.
        Assert.Equal(2, CInt(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: serials moved by barcode (WMSPallet.MakeMoveInItemDtl, the handheld's barcode
    ' move) onto an existing pallet named by its barcode end up on that pallet.
    <Fact>
    Public Sub SerialMoveOntoAnExistingPalletMovesTheSerials()
        Dim o = TestDB.Service()
        o.DB_ExecUpdateSQL("Insert Into MTLocation (LocationNo,ValidFlag,MixCargoFlag,MixOrderFlag) Values ('LC-SMA',1,1,1)", False)
        ' Both locations have ValidFlag, MixCargoFlag and MixOrderFlag set to 1.
        o.DB_ExecUpdateSQL("Insert Into MTLocation (LocationNo,ValidFlag,MixCargoFlag,MixOrderFlag) Values ('LC-SMB',1,1,1)", False)
        Dim lItem = o.DB_GetInsertID("Insert Into WMSInItem (InItemQty,InItemOutQty,InItemBarCodeQty) Values (8,0,3)", False)
        Dim lPlt = o.DB_GetInsertID("Insert Into WMSPallet (PalletBarCode,LocationNo) Values ('PLT-SMA','LC-SMA')", False)
        Dim lTo = o.DB_GetInsertID("Insert Into WMSPallet (PalletBarCode,LocationNo) Values ('PLT-SMB','LC-SMB')", False)
        ' A 3-PCS line that carries the serials; the 5-PCS line below carries none.
        Dim lDtl = o.DB_GetInsertID("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,OutPcsQty,AllocateQty,FreezeFlag) Values (" & lPlt & "," & lItem & ",3,0,0,0)", False)
        o.DB_ExecUpdateSQL("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,OutPcsQty,AllocateQty,FreezeFlag) Values (" & lPlt & "," & lItem & ",5,0,0,0)", False)
        Dim lSN(2) As Integer
        For i = 0 To 2
            ' Three serials of 1 PCS each on lDtl.
            lSN(i) = o.DB_GetInsertID("Insert Into WMSInItemDtl (InItemID,PalletID,PalletDtlID,DtlBarCode,DtlQty,DtlOutQty,DtlAllocateQty,OutItemID) Values (" & lItem & "," & lPlt & "," & lDtl & ",'SN-SM" & i & "',1,0,0,-1)", False)
        Next
        Dim oPallet As New Fennoza.AWWMSMain.WMSPallet
        oPallet.SetService(o)
        ' Serial IDs joined by a comma: two of the three move to pallet PLT-SMB at LC-SMB.
        Assert.True(oPallet.MakeMoveInItemDtl(lSN(0) & "," & lSN(1), "LC-SMB", "PLT-SMB", ""), oPallet.ErrorMessage)
        Dim rs = o.DB_ExecSelectSQL("Select Count(*) From WMSInItemDtl Where PalletID=" & lTo, False)
        ' The target pallet now carries the 2 moved serials.
        Assert.Equal(2, CInt(rs.Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: a sale order from a railway row of 60 t (20 t in, 15 t moved) takes 25000 kg,
    ' the item unit that CheckTotal divides by 1000, and refuses 25500 kg.
    <Fact>
    Public Sub RailwaySaleOrderTakesKilogramsWithinTonBalance()
        Dim o = TestDB.Service()
        ' Railway row of 60 t with 20 t in and 15 t moved.
        Dim lRail = o.DB_GetInsertID("INSERT INTO WMSRailway (OMSLsOrderID,InPutDate,ContracCode,StockCustomerNo,WarehouseNo,ConsigneeNo,StockCode,TonageCount,CumInMainWeight,CumTransWeight) VALUES (-1,'2026-01-05','C-RW','CUST-RW','WH-RW','CUST-RW2','MAT-RW',60,20,15)", False)
        Dim oRail As New Fennoza.AWWMSMain.WMSRailway
        oRail.SetService(o)
        Dim lSale As Integer = -1
        ' 25500 kg divided by 1000 is 25.5 t, which is refused.
        Assert.False(oRail.MakeRailwayToWMSOrderOutSale(CStr(lRail), "25500", lSale))
        ' 25000 kg is 25 t, which is accepted; the ton balance therefore lies between 25 and 25.5.
        Assert.True(oRail.MakeRailwayToWMSOrderOutSale(CStr(lRail), "25000", lSale), oRail.ErrorMessage)
        ' lSale receives the new sale order's ID.
        Assert.True(lSale > 0)
    End Sub

    ' 008 AWWMSMain: deleting another import line through an object holding a loaded line leaves
    ' that line loaded under its own key.
    <Fact>
    Public Sub ImportLineDeleteOfAnotherRowKeepsTheLoadedLine()
        Dim o = TestDB.Service()
        Dim lA = o.DB_GetInsertID("INSERT INTO WMSTsImpStkDtl (ImpStkMainID,CustomerCode) VALUES (-1,'IMP-A')", False)
        Dim lB = o.DB_GetInsertID("INSERT INTO WMSTsImpStkDtl (ImpStkMainID,CustomerCode) VALUES (-1,'IMP-B')", False)
        Dim oDtl As New Fennoza.AWWMSMain.WMSTsImpStkDtl
        oDtl.SetService(o)
        Assert.True(oDtl.LoadFromDB(lA), oDtl.ErrorMessage)
        ' Deletes line B through the object that has line A loaded.
        Assert.True(oDtl.Delete(lB), oDtl.ErrorMessage)
        Assert.Equal(lA, oDtl.ImpStkDtlID)
        ' The loaded key and fields still belong to A.
        Assert.Equal("IMP-A", oDtl.CustomerCode)
    End Sub

    ' 008 AWWMSMain: declaring 25 of a bonded item's 60 PCS in stock (100 in, 40 out) for customs
    ' splits them off: the source keeps 75 PCS, the split row holds 25 with the new status.
    <Fact>
    Public Sub PartialBondedChangeCutsSourceOnce()
        Dim o = TestDB.Service()
        Dim lIn = o.DB_GetInsertID("INSERT INTO WMSInMain (WareHouseNo,InCustomerNo,ConfirmFlag) VALUES ('WH-BD','CUST-BD',1)", False)
        ' A confirmed item of 100 with 40 out and 40 allocated, match type 1.
        Dim lItem = o.DB_GetInsertID("INSERT INTO WMSInItem (InMainID,InItemCargoNo,InItemQty,InItemOutQty,InItemAllocateQty,InItemBarCodeQty,InItemMatch1Type,InQtyPerPackage,InPackageQty,ConfirmFlag) VALUES (" & lIn & ",'MAT-BD',100,40,40,0,1,1,100,1)", False)
        Dim lPlt = o.DB_GetInsertID("INSERT INTO WMSPallet (PalletBarCode,LocationNo) VALUES ('PLT-BD','LC-BD')", False)
        o.DB_ExecUpdateSQL("INSERT INTO WMSPalletDtl (PalletID,InItemID,PalletInCount,AllocateQty,OutPcsQty) VALUES (" & lPlt & "," & lItem & ",25,0,0)", False)
        ' Pallet lines of 25 and 35: the 60 in stock.
        o.DB_ExecUpdateSQL("INSERT INTO WMSPalletDtl (PalletID,InItemID,PalletInCount,AllocateQty,OutPcsQty) VALUES (" & lPlt & "," & lItem & ",35,0,0)", False)
        ' A customs declaration of 25 for the item.
        Dim lCustom = o.DB_GetInsertID("INSERT INTO WMSInItemCustom (InItemID,CustomQty) VALUES (" & lItem & ",25)", False)
        Dim oItem As New Fennoza.AWWMSMain.WMSInItem
        oItem.SetService(o)
        ' Changes the declared 25 to match type 11.
        Assert.True(oItem.MakeInItemCustom(lCustom, lItem, 11, 25), oItem.ErrorMessage)
        ' The source is cut once: 100 - 25 = 75. A second cut would leave 50.
        Assert.Equal(75D, CDec(o.DB_ExecSelectSQL("SELECT InItemQty FROM WMSInItem WHERE InItemID=" & lItem, False).Fields(0).Value))
        Dim rs = o.DB_ExecSelectSQL("SELECT InItemQty,InItemMatch1Type FROM WMSInItem WHERE FromInItemID=" & lItem, False)
        ' The split row, found by FromInItemID, holds the 25.
        Assert.Equal(25D, CDec(rs.Fields(0).Value))
        ' The split row carries the new type, 11.
        Assert.Equal(11, CInt(rs.Fields(1).Value))
    End Sub

    ' A handheld's check of a checked pallet barcode (scan type 8020) adds the allocated 5 PCS to
    ' the outbound line's 10 already out and replies with success.
    <Fact>
    Public Sub CheckedPalletScanAddsToOutQtyAndReportsSuccess()
        Dim o = TestDB.Service()
        Dim lMain = o.DB_GetInsertID("INSERT INTO WMSOutPreMain (PreOutCustomerNo,WareHouseNo,OutMainID) VALUES ('CUST-8020','WH-8020',-1)", False)
        ' A plan line of 20 with 10 already out.
        Dim lItem = o.DB_GetInsertID("INSERT INTO WMSOutPreItem (OutPreMainID,OutPreItemCargoNo,OutPreItemQty,OutPreItemOutQty) VALUES (" & lMain & ",'MAT-8020',20,10)", False)
        ' A pallet line of 5 with all 5 allocated.
        Dim lPltDtl = o.DB_GetInsertID("INSERT INTO WMSPalletDtl (PalletID,InItemID,PalletInCount,AllocateQty,OutPcsQty) VALUES (-1,-1,5,5,0)", False)
        ' A checked allocation (PreChkFlag 1) of 5 under container code PLT8020.
        o.DB_ExecUpdateSQL("INSERT INTO WMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty,PrePalletDtlID,PreItemType,PreChkFlag,PreContainerCode) VALUES (" & lItem & ",-1,5," & lPltDtl & ",0,1,'PLT8020')", False)
        Dim oRecv As New SysPrtTemplet.SysHandle.SysHandleRecv
        oRecv.SetService(o)
        ' Scan type 8020 with the pallet barcode and the plan ID.
        Assert.True(oRecv.MakeXMLLoad("<MethodPara><OPType>1</OPType><ScanType Value=""8020""/><BarCode1 Value=""PLT8020""/><OutPreMainID Value=""" & lMain & """/></MethodPara>"))
        Dim oSend As New SysPrtTemplet.SysHandle.SysHandleSend
        Dim oHandle As New Fennoza.AWWMSMain.WMSFunHandle
        oHandle.SetService(o)
        Assert.True(oHandle.HandlePrcMain(oRecv, oSend), oSend.ErrorMessage)
        Assert.True(oSend.IsOK)
        ' The reply note names the scanned pallet.
        Assert.Contains("PLT8020", oSend.RetNote)
        ' 10 already out + 5 allocated = 15.
        Assert.Equal(15D, CDec(o.DB_ExecSelectSQL("SELECT OutPreItemOutQty FROM WMSOutPreItem WHERE OutPreItemID=" & lItem, False).Fields(0).Value))
    End Sub

    ' 008 AWWMSMain: opening the lock of an approved, open unlock request reports success, and
    ' closing it afterwards does too.
    <Fact>
    Public Sub UnlockRequestOpensAndClosesWithSuccess()
        Dim o = TestDB.Service()
        ' An approved request, not yet unlocked or shut.
        Dim lReq = o.DB_GetInsertID("INSERT INTO SvcUnloking (WarehouseNo,ApprovalFlag,UnLokingFlag,ShutFlag) VALUES ('WH-UL',1,0,0)", False)
        Dim oReq As New Fennoza.AWWMSMain.SvcUnloking
        oReq.SetService(o)
        ' OpenLock must set UnLokingFlag to 1.
        Assert.True(oReq.OpenLock(lReq), oReq.ErrorMessage)
        Assert.Equal(1, CInt(o.DB_ExecSelectSQL("SELECT UnLokingFlag FROM SvcUnloking WHERE UnlokingID=" & lReq, False).Fields(0).Value))
        ' ClosLock runs after OpenLock and must set ShutFlag to 1.
        Assert.True(oReq.ClosLock(lReq), oReq.ErrorMessage)
        Assert.Equal(1, CInt(o.DB_ExecSelectSQL("SELECT ShutFlag FROM SvcUnloking WHERE UnlokingID=" & lReq, False).Fields(0).Value))
    End Sub
End Class
