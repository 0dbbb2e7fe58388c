' Each test builds a business object, calls SetService with the TestDB connection before any save
' or load, writes it, and then reads it back through a second instance or raw SQL, so values come
' from the database rather than from memory. Updates are checked the same way: a changed field is
' saved through one instance and seen through another. One test also runs a local HttpListener to
' catch an outbound EDI post.
Imports Xunit

' Classes the web pages (001) name that stand in the other parts: used as the pages use them, against the SQL Server stand-in.
Public Class WebTypesTests

    <Fact>
    Public Sub SiteSavedUnderItsNumberLoadsAndUpdates()
        Dim o = TestDB.Service()
        ' A fresh number per run makes the first SaveToDB insert a new row, and lets the count at
        ' 162 expect exactly one.
        Dim strNo As String = "S" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim oSite As New Fennoza.AWTruckBase.MTSite
        oSite.SetService(o)
        oSite.SiteNo = strNo
        oSite.SiteNameC = "北站"
        oSite.SiteType = 2
        Assert.True(oSite.SaveToDB(), oSite.ErrorMessage)
        ' A second instance loaded by SiteNo proves the values reached the table; saving it again
        ' must update that row, not add one, or the count at 162 would be 2.
        Dim oLoad As New Fennoza.AWTruckBase.MTSite
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(strNo), oLoad.ErrorMessage)
        Assert.Equal("北站", oLoad.SiteNameC)
        Assert.Equal(2, oLoad.SiteType)
        oLoad.SiteNameC = "南站"
        Assert.True(oLoad.SaveToDB(), oLoad.ErrorMessage)
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select SiteNameC From MTSite Where SiteNo='" & strNo & "'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("南站", dt.Rows(0)(0))
    End Sub

    <Fact>
    Public Sub AccidentRegisteredAtSigningIsClosed()
        Dim o = TestDB.Service()
        Dim oAcd As New Fennoza.AWTruckMain.TrkAccident
        oAcd.SetService(o)
        ' The record is cleared before its fields are set, and the test depends on SaveToDB then
        ' inserting and filling TrkAccidentID for the close call and the reload.
        oAcd.ClearData(False)
        oAcd.AcdEventNo = 2
        oAcd.AcdDescription = "运输破损登记"
        oAcd.Deduction = 100
        Assert.True(oAcd.SaveToDB(), oAcd.ErrorMessage)
        Dim oClose As New Fennoza.AWTruckMain.TrkAccident
        oClose.SetService(o)
        ' The close runs on another instance by ID only, so reloading oAcd shows what reached the
        ' database: status 30, with the description left as entered.
        Assert.True(oClose.MakeCloseAccident(oAcd.TrkAccidentID), oClose.ErrorMessage)
        Assert.True(oAcd.LoadFromDB(oAcd.TrkAccidentID))
        Assert.Equal(30, oAcd.AcdStatusType)
        Assert.Equal("运输破损登记", oAcd.AcdDescription)
    End Sub

    <Fact>
    Public Sub PrivilegeQueryItemKeepsTableFieldAndDefaultSql()
        Dim o = TestDB.Service()
        Dim oItem As New Fennoza.AWSysPrevlige.SysPreviligeItem
        oItem.SetService(o)
        oItem.Description = "部门"
        oItem.PrvTableName = "SvcOrderBill"
        oItem.PrvFieldName = "DepartmentNo"
        oItem.DefOperator = 1
        oItem.DefSQL = "Select DepartmentNo From MTEmployee Where EmployeeNo='A'"
        Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        Dim oLoad As New Fennoza.AWSysPrevlige.SysPreviligeItem
        oLoad.SetService(o)
        ' PrvItemIndex was filled in on oItem by its SaveToDB and is the only key used here.
        Assert.True(oLoad.LoadFromDB(oItem.PrvItemIndex), oLoad.ErrorMessage)
        Assert.Equal("DepartmentNo", oLoad.PrvFieldName)
        Assert.Equal(1, oLoad.DefOperator)
        Assert.Equal(oItem.DefSQL, oLoad.DefSQL)
        oLoad.PrvTableName = "TrkCarBill"
        Assert.True(oLoad.SaveToDB(), oLoad.ErrorMessage)
        ' Reloading the first instance shows the table name saved through oLoad.
        Assert.True(oItem.LoadFromDB(oItem.PrvItemIndex))
        Assert.Equal("TrkCarBill", oItem.PrvTableName)
    End Sub

    <Fact>
    Public Sub DeliveryBillPushSendsTheBillMarksItAndLogsTheCall()
        Dim o = TestDB.Service()
        Dim lCarID As Integer = o.DB_GetInsertID("Insert Into TrkCarBill (CarBillCode,CarAirSeaType) Values ('CB-H5-01',0)")
        o.DB_ExecUpdateSQL("Insert Into SysEDIOpMTType (EDIOpTypeIdx,EDIOpMethod,MTSendURL,MTSendParaData,ValidFlag) Values (9501,'TMS.SetDeliverybill','http://127.0.0.1:18335/','Select CarBillCode From TrkCarBill Where TrkCarBillID=@KeyID',1)")
        Dim strGot As String = ""
        Using oListen As New System.Net.HttpListener
            oListen.Prefixes.Add("http://127.0.0.1:18335/")
            oListen.Start()
            ' The task serves exactly one request: GetContext blocks until EDIExecMethod posts,
            ' then the body is form-decoded, with + turned to a space before unescaping, and a
            ' small JSON reply is sent.
            Dim t = Task.Run(Sub()
                                 Dim c = oListen.GetContext()
                                 strGot = Uri.UnescapeDataString(New IO.StreamReader(c.Request.InputStream).ReadToEnd().Replace("+", " "))
                                 Dim b = Text.Encoding.UTF8.GetBytes("{""OK"":true}")
                                 c.Response.OutputStream.Write(b, 0, b.Length)
                                 c.Response.Close()
                             End Sub)
            Dim oIf As New Fennoza.SysInterface.EDIInterface
            oIf.SetService(o)
            Dim oRec As New Fennoza.SysInterface.EDIReceive
            oRec.Method = "TMS.SetDeliverybill"
            oRec.KeyID = lCarID
            Dim oRet As New Fennoza.SysInterface.EDIResult
            Assert.True(oIf.EDIExecMethod(oRec, oRet), oRet.ErrorMessage)
            ' Waits up to 5 seconds so strGot is set before the listener is disposed and the
            ' asserts run.
            t.Wait(5000)
        End Using
        Assert.Contains("CB-H5-01", strGot)
        ' CarAirSeaType was inserted as 0, so a 1 shows the push marked the bill.
        Assert.Equal(1, CInt(o.DB_ExecSelectSQLTable("Select CarAirSeaType From TrkCarBill Where TrkCarBillID=" & lCarID).Rows(0)(0)))
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select EDIOpMainID From SysEDIOpMain Where EDIType=9501 And EDIResult=1 And MainID=" & lCarID).Rows.Count)
    End Sub

    <Fact>
    Public Sub SignedGoodsBookedIntoStockWithBadAndShortQuantities()
        Dim o = TestDB.Service()
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (ClassNo,SubDepNo) Values ('P1','D1')")
        Dim lCargo As Integer = o.DB_GetInsertID("Insert Into TrkCargoItem (OrderBillID,CargoItemPerWT,CargoItemPerVol) Values (" & lOBL & ",10,0.1)")
        Dim lTrans As Integer = o.DB_GetInsertID("Insert Into TrkTransBill (TrkCarBillID,OrderBillID) Values (-1," & lOBL & ")")
        Dim lItem As Integer = o.DB_GetInsertID("Insert Into TrkTransItem (TrkTransBillID,TrkCargoItemID,TransItemQty,TransArriQty,TransItemWT,TransItemVol) Values (" & lTrans & "," & lCargo & ",10,0,100,1)")
        Dim oStock As New Fennoza.AWTruckMain.TrkStock
        oStock.SetService(o)
        ' The item shipped 10 units of 10 kg each; the call books 7 into stock, 1 bad (10 kg) and
        ' 2 short (0.2 volume), and 7 + 1 + 2 = 10.
        Assert.True(oStock.MakeStkInTransItem("S-H5", 0, lItem, 7, 70, 0.7, 1, 10, 0.1, 2, 20, 0.2), oStock.ErrorMessage)
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select StockDtlQty,StockDtlBadQty,StockDtlBadWT,StickDtlSmallQty,StockDtlSmallVol From TrkStockDetail Where TrkTransItemID=" & lItem)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(7D, CDec(dt.Rows(0)("StockDtlQty")))
        Assert.Equal(1D, CDec(dt.Rows(0)("StockDtlBadQty")))
        Assert.Equal(10D, CDec(dt.Rows(0)("StockDtlBadWT")))
        Assert.Equal(2D, CDec(dt.Rows(0)("StickDtlSmallQty")))
        Assert.Equal(0.2D, CDec(dt.Rows(0)("StockDtlSmallVol")))
    End Sub

End Class
