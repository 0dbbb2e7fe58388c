Imports Xunit

' 006 FennozaAWStoreMain: a store-in with items, saved through the part's own classes, raises the stock.
Public Class StoreTests
    <Fact>
    Public Sub StoreInWithItemsRaisesStock()
        Dim o = TestDB.Service()
        Dim strStock = "Select Sum(ItInQty-ItOutQty) From MyStoreInItem Where ItCargoNo='CARGO-T006'"
        Dim dBefore = o.SB_MyVal(o.DB_ExecSelectSQL(strStock).Fields(0).Value)

        Dim oMain As New Fennoza.AWStoreMain.MyStoreInMain
        Assert.True(oMain.SetService(o))
        oMain.StoreDate = Today
        oMain.WareHouseNo = "WH-T006"
        Assert.True(oMain.SaveToDB(), oMain.ErrorMessage)
        For Each lQty In {10, 5}
            Dim oItem As New Fennoza.AWStoreMain.MyStoreInItem
            oItem.SetService(o)
            oItem.MyInMainID = oMain.MyInMainID
            oItem.ItCargoNo = "CARGO-T006"
            oItem.ItInQty = lQty
            oItem.ItAmountPrice = lQty * 2
            Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        Next
        oMain.CaculateTotalFee()

        Assert.Equal(dBefore + 15, o.SB_MyVal(o.DB_ExecSelectSQL(strStock).Fields(0).Value))
        Dim oLoad As New Fennoza.AWStoreMain.MyStoreInMain
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oMain.MyInMainID), oLoad.ErrorMessage)
        Assert.Equal(30D, oLoad.VendorFee)
    End Sub
End Class
