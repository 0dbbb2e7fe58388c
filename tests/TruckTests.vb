' Builds trucking records through their business objects and reads them back. The first test saves
' a car bill, a transport bill on it, and cargo items tied to the transport bill through transport
' items. Every object receives the shared test service through SetService before saving. Child
' objects take the IDs their parents get from SaveToDB, so saves must run parent first. The second
' test seeds a stock holding one inbound detail and checks what MakeStowageStock writes for it.
Imports Xunit

' 018 FennozaAWTruckMain: a car bill with cargo items loaded onto it (transport bill and items), saved and read back with its totals.
Public Class TruckTests
    <Fact>
    Public Sub CarBillWithCargoItemsSavesAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oCar As New Fennoza.AWTruckMain.TrkCarBill
        ' SetService's result is asserted only here; the later objects call it without a check.
        Assert.True(oCar.SetService(o))
        oCar.CarBillType = 1
        oCar.CarCode = "沪A12345"
        oCar.DriverName1 = "李四"
        ' SaveToDB fills TrkCarBillID, which the transport bill below needs, so the car bill has
        ' to be saved first.
        Assert.True(oCar.SaveToDB(), oCar.ErrorMessage)

        Dim oTrans As New Fennoza.AWTruckMain.TrkTransBill
        oTrans.SetService(o)
        oTrans.TrkCarBillID = oCar.TrkCarBillID
        oTrans.OrderBillID = 7001
        ' The order ID 7001 is a fixed number shared with the cargo items below and not seeded as
        ' a row.
        Assert.True(oTrans.SaveToDB(), oTrans.ErrorMessage)
        Dim lCargoIDs As New List(Of Integer)
        ' Two loads of 10 and 5 with weights qty / 10, that is 1 and 0.5, so the car bill should
        ' total 15 in quantity and 1.5 in weight.
        For Each dQty As Decimal In {10D, 5D}
            Dim oCargo As New Fennoza.AWTruckMain.TrkCargoItem
            oCargo.SetService(o)
            oCargo.OrderBillID = 7001
            oCargo.TrkCargoName = "钢材"
            oCargo.CargoItemQty = dQty
            oCargo.CargoItemWT = dQty / 10
            ' The cargo item is saved before its transport item, because the transport item stores
            ' TrkCargoItemID.
            Assert.True(oCargo.SaveToDB(), oCargo.ErrorMessage)
            lCargoIDs.Add(oCargo.TrkCargoItemID)
            Dim oItem As New Fennoza.AWTruckMain.TrkTransItem
            oItem.SetService(o)
            oItem.TrkTransBillID = oTrans.TrkTransBillID
            oItem.TrkCargoItemID = oCargo.TrkCargoItemID
            oItem.TransItemQty = dQty
            oItem.TransItemWT = dQty / 10
            Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        Next

        Dim oLoad As New Fennoza.AWTruckMain.TrkCarBill
        oLoad.SetService(o)
        ' A fresh object loads the bill, so the totals below come from the database rather than
        ' from the instance that saved it.
        Assert.True(oLoad.LoadFromDB(oCar.TrkCarBillID), oLoad.ErrorMessage)
        Assert.Equal("沪A12345", oLoad.CarCode)
        Assert.Equal(15D, oLoad.CarTotalQty)
        Assert.Equal(1.5D, oLoad.CarTotalWT)
        Dim oCargoLoad As New Fennoza.AWTruckMain.TrkCargoItem
        oCargoLoad.SetService(o)
        ' lCargoIDs(1) is the second cargo item, the one with quantity 5.
        Assert.True(oCargoLoad.LoadFromDB(lCargoIDs(1)), oCargoLoad.ErrorMessage)
        Assert.Equal(5D, oCargoLoad.CargoItemQty)
        Assert.Equal("钢材", oCargoLoad.TrkCargoName)
    End Sub

    ' Whole-stock load (quantity, weight and volume all -1, as MakeStowageStock passes them) puts the whole remaining stock on the waybill.
    <Fact>
    Public Sub WholeStockLoadPutsTheRemainingStockOnTheWaybill()
        Dim o = TestDB.Service()
        ' A new order per run, so the stock rows below belong only to this run.
        Dim lOrder As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OBLInnerType,OrderBillCode) Values (182,'TRKWS1')")
        Dim oCargo As New Fennoza.AWTruckMain.TrkCargoItem
        oCargo.SetService(o)
        oCargo.OrderBillID = lOrder
        oCargo.TrkCargoName = "钢材"
        oCargo.CargoItemQty = 10
        oCargo.CargoItemWT = 100
        Assert.True(oCargo.SaveToDB(), oCargo.ErrorMessage)
        Dim oStock As New Fennoza.AWTruckMain.TrkStock
        oStock.SetService(o)
        oStock.OrderBillID = lOrder
        oStock.StockSiteNo = "S1"
        ' The stock is saved first because its TrkStockID is needed by the stock item and the
        ' detail.
        Assert.True(oStock.SaveToDB(), oStock.ErrorMessage)
        Dim oItem As New Fennoza.AWTruckMain.TrkStockItem
        oItem.SetService(o)
        oItem.TrkStockID = oStock.TrkStockID
        oItem.TrkCargoItemID = oCargo.TrkCargoItemID
        Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        Dim oIn As New Fennoza.AWTruckMain.TrkStockDetail
        oIn.SetService(o)
        oIn.TrkStockID = oStock.TrkStockID
        oIn.TrkStockItemID = oItem.TrkStockItemID
        oIn.TrkCargoItemID = oCargo.TrkCargoItemID
        oIn.StockDtlQty = 10
        oIn.StockDtlWT = 100
        ' One inbound detail of 10 with weight 100, the whole cargo item placed at site S1.
        Assert.True(oIn.SaveToDB(), oIn.ErrorMessage)
        Dim oCar As New Fennoza.AWTruckMain.TrkCarBill
        oCar.SetService(o)
        oCar.CarBillType = 1
        Assert.True(oCar.SaveToDB(), oCar.ErrorMessage)

        ' Loads the whole stock of oStock onto the car bill, naming site S2.
        Assert.True(oCar.MakeStowageStock(oCar.TrkCarBillID, oStock.TrkStockID, "S2"), oCar.ErrorMessage)
        ' Reads the in-out type 1 rows of the stock item. Exactly one must exist, and it must
        ' carry the full 10 and 100.
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select StockDtlQty,StockDtlWT From TrkStockDetail Where StockDtlInOutType=1 And TrkStockItemID=" & oItem.TrkStockItemID)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(10D, CDec(dt.Rows(0)("StockDtlQty")))
        Assert.Equal(100D, CDec(dt.Rows(0)("StockDtlWT")))
    End Sub
End Class
