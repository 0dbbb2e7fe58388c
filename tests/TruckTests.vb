Imports Xunit

' 018 FennozaAWTruckMain: a car bill with cargo items loaded onto it (transport bill and items), saved and read back with its totals.
Public Class TruckTests
    <Fact>
    Public Sub CarBillWithCargoItemsSavesAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oCar As New Fennoza.AWTruckMain.TrkCarBill
        Assert.True(oCar.SetService(o))
        oCar.CarBillType = 1
        oCar.CarCode = "沪A12345"
        oCar.DriverName1 = "李四"
        Assert.True(oCar.SaveToDB(), oCar.ErrorMessage)

        Dim oTrans As New Fennoza.AWTruckMain.TrkTransBill
        oTrans.SetService(o)
        oTrans.TrkCarBillID = oCar.TrkCarBillID
        oTrans.OrderBillID = 7001
        Assert.True(oTrans.SaveToDB(), oTrans.ErrorMessage)
        Dim lCargoIDs As New List(Of Integer)
        For Each dQty As Decimal In {10D, 5D}
            Dim oCargo As New Fennoza.AWTruckMain.TrkCargoItem
            oCargo.SetService(o)
            oCargo.OrderBillID = 7001
            oCargo.TrkCargoName = "钢材"
            oCargo.CargoItemQty = dQty
            oCargo.CargoItemWT = dQty / 10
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
        Assert.True(oLoad.LoadFromDB(oCar.TrkCarBillID), oLoad.ErrorMessage)
        Assert.Equal("沪A12345", oLoad.CarCode)
        Assert.Equal(15D, oLoad.CarTotalQty)
        Assert.Equal(1.5D, oLoad.CarTotalWT)
        Dim oCargoLoad As New Fennoza.AWTruckMain.TrkCargoItem
        oCargoLoad.SetService(o)
        Assert.True(oCargoLoad.LoadFromDB(lCargoIDs(1)), oCargoLoad.ErrorMessage)
        Assert.Equal(5D, oCargoLoad.CargoItemQty)
        Assert.Equal("钢材", oCargoLoad.TrkCargoName)
    End Sub
End Class
