Imports Xunit

' 022 AWSvcMain: an order bill saved and loaded, a fee made from a fee-group rule with variables, an MT maintenance record saved and found.
Public Class AWSvcMainTests
    <Fact>
    Public Sub OrderBillSavesAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oBill As New AWSvcMain.SvcOrderBill
        Assert.True(oBill.SetService(o))
        oBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
        oBill.AirSeaType = 1
        oBill.ImExType = 0
        oBill.VessleName = "COSCO ASIA"
        oBill.Voyage = "V.018E"
        oBill.OrderBillNote = "测试订单"
        Assert.True(oBill.SaveToDB(), oBill.ErrorMessage)
        Assert.True(oBill.OrderBillID > 0)

        Dim oLoad As New AWSvcMain.SvcOrderBill
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oBill.OrderBillID), oLoad.ErrorMessage)
        Assert.Equal("COSCO ASIA", oLoad.VessleName)
        Assert.Equal("V.018E", oLoad.Voyage)
        Assert.Equal("测试订单", oLoad.OrderBillNote)
    End Sub

    <Fact>
    Public Sub FeeGroupRuleComputesAmountFromWeight()
        Dim o = TestDB.Service()
        Dim strGroup As String = "FG-T" & Environment.TickCount
        Assert.True(o.DB_ExecUpdateSQL("Insert Into TsInputFee (FeeTypeNo,FeeGroupNo,UnitPrice,Discount,FeeRule) Values ('OF','" & strGroup & "',10,0,'@Ret_Unit = @WT / 1000" & vbLf & "IF @Ret_Unit < 1 THEN @Ret_Unit = 1" & vbLf & "@Ret_UnitPrice = 12.5')"))
        Dim oMake As New AWSvcMain.FunMakeFee
        Assert.True(oMake.SetService(o))
        oMake.cWeight = 3400D
        Assert.True(oMake.LoadFromFeeGroup(strGroup, CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType08HBill, 0))
        Assert.Equal(1, oMake.PriceFeeItems.Count)
        Assert.Equal("OF", oMake.PriceFeeItems(0).FeeTypeNo)
        Assert.Equal(3.4D, oMake.PriceFeeItems(0).Unit)
        Assert.Equal(42.5D, oMake.PriceFeeItems(0).FeeAmount)
    End Sub

    <Fact>
    Public Sub MaintenanceObjectSavesAndIsFoundAgain()
        Dim o = TestDB.Service()
        Dim strNo As String = "T" & (Environment.TickCount Mod 100000000).ToString
        Dim oObj As New AWSvcMain.MTObject
        Assert.True(oObj.SetService(o))
        oObj.ObjectNo = strNo
        oObj.ObjectNameC = "上海测试物流"
        oObj.ObjectNameE = "SH TEST LOGISTICS"
        Assert.True(oObj.SaveToDB(), oObj.ErrorMessage)

        Dim oLoad As New AWSvcMain.MTObject
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(strNo), oLoad.ErrorMessage)
        Assert.Equal("上海测试物流", oLoad.ObjectNameC)
        Assert.Equal("SH TEST LOGISTICS", oLoad.ObjectNameE)
    End Sub
End Class
