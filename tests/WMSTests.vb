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
        Assert.True(oOrder.SaveToDB(), oOrder.ErrorMessage)
        Assert.True(oOrder.BCOrderID > 0)

        Dim oLoad As New Fennoza.AWWMSMain.BCOrder
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oOrder.BCOrderID), oLoad.ErrorMessage)
        Assert.Equal(oOrder.BCOrderFlowNo, oLoad.BCOrderFlowNo)
        Assert.NotEqual("", oLoad.BCOrderFlowNo)
        Assert.Equal("MAT-001", oLoad.BCOrderCargoNo)
        Assert.Equal(12, oLoad.MakeCount)
        Assert.Equal("条码订单测试", oLoad.BCOrderNote)
    End Sub
End Class
