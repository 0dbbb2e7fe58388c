' Saves container yard gate records through ConYInOut and checks what they leave behind. One test
' reads a record back by id. The other two follow the links a save makes to orders and the fees it
' posts against them.
Imports Xunit

' 023 container yard: a container's gate-in is recorded and reads back.
Public Class ConYardTests
    <Fact>
    Public Sub GateInIsRecordedAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oIn As New Fennoza.AWConYard.ConYInOut
        Assert.True(oIn.SetService(o))
        oIn.ContainerCode = "TGHU1234567"
        oIn.ContainerTypeNo = "20GP"
        ' Only the date part is compared after loading.
        oIn.InOutDate = New Date(2026, 3, 1)
        oIn.TruckCode = "沪A12345"
        Assert.True(oIn.SaveToDB(), oIn.ErrorMessage)
        Dim oBack As New Fennoza.AWConYard.ConYInOut
        oBack.SetService(o)
        Assert.True(oBack.LoadFromDB(oIn.ConYInOutID), oBack.ErrorMessage)
        Assert.Equal("TGHU1234567", oBack.ContainerCode)
        Assert.Equal("沪A12345", oBack.TruckCode)
        Assert.Equal(New Date(2026, 3, 1), oBack.InOutDate.Date)
    End Sub

    ' A gate-in that matches a free container line on an order is linked to that order once: one fee per slot, one
    ' claimed line, and the object holds the stored link afterwards.
    <Fact>
    Public Sub GateInMatchingAFreeLinePostsItsFeeOnceAndKeepsTheLink()
        Dim o = TestDB.Service()
        ' The TickCount tag keeps the bill code and vessel name unique to this run.
        Dim strTag As String = "Y" & Environment.TickCount
        Dim lCus As Integer = o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('C01')", False)
        ' OBLInnerType 300, with a vessel, voyage and customer that match the gate-in's
        ' OutVessleName, OutVoyage and CustomerNo.
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderBillCode,OrderCustomerID,OBLInnerType,VessleName,Voyage) Values ('" & strTag & "'," & lCus & ",300,'V" & strTag & "','001')", False)
        ' The free line has StatusCon 0 and the same container code and type as the gate-in.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SvcOrderContainer (OrderBillID,ContainerCode,ContainerTypeNo,ContainerCount,StatusCon) Values (" & lBill & ",'TGHU7654321','20GP',1,0)"))
        Dim oIn As New Fennoza.AWConYard.ConYInOut
        Assert.True(oIn.SetService(o))
        oIn.ContainerCode = "TGHU7654321"
        oIn.ContainerTypeNo = "20GP"
        oIn.InOutStatus = 1
        oIn.OutVessleName = "V" & strTag
        oIn.OutVoyage = "001"
        oIn.CustomerNo = "C01"
        oIn.Fee1No = "YF"
        oIn.Fee1Amout = 150
        Assert.True(oIn.SaveToDB(), oIn.ErrorMessage)
        ' After the save, the object carries the linked bill's id and code.
        Assert.Equal(lBill, oIn.OrderBillID)
        Assert.Equal(strTag, oIn.OrderBillCode)
        ' Out1ID ties fees to this gate record; exactly one fee is expected for the one filled
        ' slot, Fee1.
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select Count(*) From SvcOrderFee Where Out1ID=" & oIn.ConYInOutID)
        Assert.Equal(1, CInt(dt.Rows(0)(0)))
        ' There is still one container line, so the match claimed the existing line and did not
        ' add one.
        dt = o.DB_ExecSelectSQLTable("Select Count(*) From SvcOrderContainer Where OrderBillID=" & lBill)
        Assert.Equal(1, CInt(dt.Rows(0)(0)))
    End Sub

    ' A gate-out linked only to an out order posts its fee against that order.
    <Fact>
    Public Sub FeeOfARowWithOnlyAnOutOrderGoesToTheOutOrder()
        Dim o = TestDB.Service()
        ' An out order with OBLInnerType 350 and no customer or vessel.
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderBillCode,OBLInnerType) Values ('O" & Environment.TickCount & "',350)", False)
        Dim oOut As New Fennoza.AWConYard.ConYInOut
        Assert.True(oOut.SetService(o))
        oOut.ContainerCode = "TGHU1112223"
        oOut.ContainerTypeNo = "40HQ"
        ' Only OutOrderBillID is set as a link, so the fee has no other order to go to.
        oOut.OutConYStatus = 2
        oOut.OutOrderBillID = lBill
        oOut.CustomerNo = "C02"
        oOut.Fee1No = "YF"
        oOut.Fee1Amout = 80
        Assert.True(oOut.SaveToDB(), oOut.ErrorMessage)
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select OrderBillID From SvcOrderFee Where Out1ID=" & oOut.ConYInOutID)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(lBill, CInt(dt.Rows(0)(0)))
    End Sub
End Class
