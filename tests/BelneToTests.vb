' Saves stock-in, stock-in item and stock-out records through the warehouse classes, then reads
' them back through LoadFromDB or a direct select. The checks cover derived values: stock left,
' fee item ids, and a receipt's totals built from its items.
Imports Xunit

' 011 BelneTo: a stock-in saved through StkInMain keeps its quantity as stock left and books its fee item.
Public Class BelneToTests
    <Fact>
    Public Sub StockInKeepsQuantityAsStockLeft()
        Dim o = TestDB.Service()
        Dim oIn As New BelneTo.StkInMain
        Assert.True(oIn.SetService(o))
        oIn.StkCustomerNo = "CUST-T011"
        oIn.StkSubCargoName = "钢管"
        oIn.StkSubQuantity = 12
        oIn.StkSubWeight = 30.5D
        Assert.True(oIn.SaveToDB(), oIn.ErrorMessage)

        Dim oLoad As New BelneTo.StkInMain
        oLoad.SetService(o)
        ' A fresh instance loads by the id that SaveToDB set on oIn.
        Assert.True(oLoad.LoadFromDB(oIn.StkInMainID), oLoad.ErrorMessage)
        ' Stock left starts equal to the saved quantity, 12, and weight, 30.5.
        Assert.Equal(12D, oLoad.StkElseQty)
        Assert.Equal(30.5D, oLoad.StkElseWht)
        Assert.True(oLoad.StkFeeItemID > 0)
    End Sub

    <Fact>
    Public Sub SavedItemsAreTotalledOnTheirReceiptByTheStoredProcedure()
        Dim o = TestDB.Service()
        Dim oIn As New BelneTo.StkInMain
        Assert.True(oIn.SetService(o))
        oIn.StkCustomerNo = "CUST-T011B"
        Assert.True(oIn.SaveToDB(), oIn.ErrorMessage)
        ' Items of 7 and 5 with weights of 10.5 and 7.5 should total 12 and 18 on the receipt.
        For Each lQty In {7, 5}
            Dim oItem As New BelneTo.StkInItem
            oItem.SetService(o)
            oItem.StkInMainID = oIn.StkInMainID
            oItem.ItQuantity = lQty
            oItem.ItWeight = lQty * 1.5D
            Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        Next
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select StkSubQuantity,StkSubWeight From StkInMain Where StkInMainID=" & oIn.StkInMainID)
        Assert.Equal(12, CInt(dt.Rows(0)("StkSubQuantity")))
        Assert.Equal(18D, CDec(dt.Rows(0)("StkSubWeight")))
    End Sub

    <Fact>
    Public Sub StockOutClearedForANewRecordGetsItsOwnFeeItem()
        Dim o = TestDB.Service()
        Dim oOut As New BelneTo.StkOutMain
        Assert.True(oOut.SetService(o))
        oOut.StkOutQuantity = 5
        Assert.True(oOut.SaveToDB(), oOut.ErrorMessage)
        Dim lFirstFee As Integer = oOut.StkFeeItemID
        ' After ClearData the next save must create a new record with a new fee item rather than
        ' reuse the first one.
        oOut.ClearData()
        oOut.StkOutQuantity = 3
        Assert.True(oOut.SaveToDB(), oOut.ErrorMessage)
        Assert.NotEqual(lFirstFee, oOut.StkFeeItemID)
    End Sub
End Class
