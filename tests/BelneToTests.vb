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
        Assert.True(oLoad.LoadFromDB(oIn.StkInMainID), oLoad.ErrorMessage)
        Assert.Equal(12D, oLoad.StkElseQty)
        Assert.Equal(30.5D, oLoad.StkElseWht)
        Assert.True(oLoad.StkFeeItemID > 0)
    End Sub
End Class
