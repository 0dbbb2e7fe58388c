' Three tests cover FennozaAWStoreMain stock bookkeeping. Stock for a cargo is read straight from
' MyStoreInItem as the sum of ItInQty − ItOutQty, so a store-in raises it, an out lowers it, and
' editing an out line moves it back. Each test saves a main record first and then item records
' that point at its ID. A fee is checked only after CaculateTotalFee has run and the record has
' been reloaded.
Imports Xunit

' 006 FennozaAWStoreMain: a store-in with items, saved through the part's own classes, raises the stock.
Public Class StoreTests
    <Fact>
    Public Sub StoreInWithItemsRaisesStock()
        Dim o = TestDB.Service()
        ' Stock is summed over every in-item row of this cargo, so both in-quantities and
        ' out-quantities feed into the result.
        Dim strStock = "Select Sum(ItInQty-ItOutQty) From MyStoreInItem Where ItCargoNo='CARGO-T006'"
        ' The cargo code is fixed and rows from earlier runs stay, so the test compares the change
        ' in stock rather than an absolute figure.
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
            ' The line amount is twice the quantity, so the two lines carry 20 and 10.
            oItem.ItAmountPrice = lQty * 2
            Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        Next
        ' The main record's total is worked out from its saved items, so this call has to follow
        ' the item saves.
        oMain.CaculateTotalFee()

        Assert.Equal(dBefore + 15, o.SB_MyVal(o.DB_ExecSelectSQL(strStock).Fields(0).Value))
        Dim oLoad As New Fennoza.AWStoreMain.MyStoreInMain
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oMain.MyInMainID), oLoad.ErrorMessage)
        ' The vendor fee is expected to be the sum of the line amounts: 20 + 10 = 30.
        Assert.Equal(30D, oLoad.VendorFee)
    End Sub

    <Fact>
    Public Sub PlannedOutSplitOverTwoStockRowsKeepsItsAmount()
        ' 10 planned out of stock rows of 6 and 8: the two out lines share the line's amount of 20.
        Dim o = TestDB.Service()
        Dim strCargo = "CARGO-T006S" & Now.Ticks.ToString
        Dim oMain As New Fennoza.AWStoreMain.MyStoreInMain
        oMain.SetService(o)
        oMain.WareHouseNo = "WH-T006"
        Assert.True(oMain.SaveToDB(), oMain.ErrorMessage)
        ' Two in-rows of 6 and 8 give 14 in stock. A planned out of 10 cannot come from one row
        ' alone, so it has to be split across both.
        For Each lQty In {6, 8}
            Dim oItem As New Fennoza.AWStoreMain.MyStoreInItem
            oItem.SetService(o)
            oItem.MyInMainID = oMain.MyInMainID
            oItem.ItCargoNo = strCargo
            oItem.ItInQty = lQty
            Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        Next
        Dim oPre As New Fennoza.AWStoreMain.MyStoreOutPreMain
        oPre.SetService(o)
        Assert.True(oPre.SaveToDB(), oPre.ErrorMessage)
        Dim oPreItem As New Fennoza.AWStoreMain.MyStoreOutPreItem
        oPreItem.SetService(o)
        oPreItem.MyOutPreMainID = oPre.MyOutPreMainID
        oPreItem.CargoNo = strCargo
        oPreItem.PreOutQty = 10
        oPreItem.OutAmountPrice = 20
        Assert.True(oPreItem.SaveToDB(), oPreItem.ErrorMessage)

        ' The return value is the new store-out's ID, and a value of 0 or below counts as failure,
        ' with the reason in ErrorMessage.
        Dim lOutMainID = oPre.MakeToStoreOutMain(oPre.MyOutPreMainID)
        Assert.True(lOutMainID > 0, oPre.ErrorMessage)
        ' After the out, 14 − 10 = 4 should remain across the two rows.
        Assert.Equal(4.0, o.SB_MyVal(o.DB_ExecSelectSQL("Select Sum(ItInQty-ItOutQty) From MyStoreInItem Where ItCargoNo='" & strCargo & "'").Fields(0).Value))
        Dim oOut As New Fennoza.AWStoreMain.MyStoreOutMain
        oOut.SetService(o)
        ' The total is recalculated before the reload, so the loaded BuyerFee reflects the out
        ' lines.
        Assert.True(oOut.CaculateTotalFee(lOutMainID))
        Assert.True(oOut.LoadFromDB(lOutMainID), oOut.ErrorMessage)
        ' The two out lines together keep the planned amount of 20; the split loses none of it.
        Assert.Equal(20D, oOut.BuyerFee)
    End Sub

    <Fact>
    Public Sub ChangingAnOutLinesQuantityRestoresTheStock()
        Dim o = TestDB.Service()
        Dim strCargo = "CARGO-T006Q" & Now.Ticks.ToString
        Dim oItem As New Fennoza.AWStoreMain.MyStoreInItem
        oItem.SetService(o)
        ' The in-item is attached to main ID 1, since this test only looks at the item and its out
        ' line.
        oItem.MyInMainID = 1
        oItem.ItCargoNo = strCargo
        oItem.ItInQty = 10
        Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        ' This takes 6 out of the 10 in the new in-item, which leaves 4.
        Assert.True(oItem.StoreOut(oItem.MyInItemID, 1, 6), oItem.ErrorMessage)

        Dim oOut As New Fennoza.AWStoreMain.MyStoreOutItem
        oOut.SetService(o)
        ' Max(MyOutItemID) picks the out line that the StoreOut call above just wrote for this
        ' in-item.
        Assert.True(oOut.LoadFromDB(o.SB_MyVal(o.DB_ExecSelectSQL("Select Max(MyOutItemID) From MyStoreOutItem Where MyInItemID=" & oItem.MyInItemID).Fields(0).Value)), oOut.ErrorMessage)
        ' Lowering the out from 6 to 4 should give 2 back to the in-item on save.
        oOut.MyOutQty = 4
        Assert.True(oOut.SaveToDB(), oOut.ErrorMessage)
        ' The expected stock is 10 − 4 = 6. It is checked on this single row, by its ID.
        Assert.Equal(6.0, o.SB_MyVal(o.DB_ExecSelectSQL("Select ItInQty-ItOutQty From MyStoreInItem Where MyInItemID=" & oItem.MyInItemID).Fields(0).Value))
    End Sub
End Class
