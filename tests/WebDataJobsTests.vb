Imports Xunit

' Jobs that rest on db/'s rows and the site's files, through the running site (WEB_URL).
Public Class WebDataJobsTests
    Private ReadOnly m_oSite As New SiteSession

    ' The master-data lookup reads SysMT's "Select ... From Table": as a list (XML) and as json (the table name is its last word).
    <Fact>
    Public Sub LookupAnswersMasterDataAsListAndJson()
        m_oSite.Login("admin")
        Dim strList As String = m_oSite.Send("../SysBase/SysData/GetDataMTReq.aspx?ParaMTType=4")
        Assert.Contains("<C0>admin</C0>", strList)
        Dim strJson As String = m_oSite.Send("../SysBase/SysData/GetDataMTReq.aspx?ParaMTType=4&ResType=json&rows=10&page=1")
        Dim oJson = Newtonsoft.Json.Linq.JObject.Parse(strJson)
        Assert.Equal(CInt(TestDB.Service().DB_ExecSelectSQLTable("Select Count(*) From MTEmployee Where ValidFlag=1").Rows(0)(0)), CInt(oJson("total")))
        Assert.Contains("admin", oJson("rows").Select(Function(o) CStr(o("C0"))))
        Assert.Contains("<Recordset />", m_oSite.Send("../SysBase/SysData/GetDataMTReq.aspx?ParaMTType=4&ParaSQL=" & Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("nobody"))))
    End Sub

    ' TMSOrderPickUpNotice: template 2327, the header picture under C:\AWService and the CJK font: a PDF with the car bill's number.
    <Fact>
    Public Sub PickUpNoticeIsAPdfWithTheCarBillNumber()
        Dim o = TestDB.Service()
        Dim strNo As String = "CD" & Now.Ticks.ToString
        o.DB_ExecUpdateSQL("Insert Into MTObject (ObjectNo,ObjectNameC,ValidFlag) Values ('PU-C',N'客户甲',1)", False)
        Dim lCar As Integer = o.DB_GetInsertID("Insert Into TrkCarBill (CarBillFlowNo,TruckCarrierNo) Values ('" & strNo & "','PU-C')")
        Dim lShipper As Integer = o.DB_GetInsertID("Insert Into SvcOrderShipper (Shipper,Consignee,ActConsigneeNo,ConsigneeTel) Values (N'发货人',N'收货人','A1','123')")
        Dim lCust As Integer = o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('PU-C')")
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OBLInnerType,OrderShipperID,OrderCustomerID) Values (182," & lShipper & "," & lCust & ")")
        o.DB_GetInsertID("Insert Into TrkTransBill (TrkCarBillID,OrderBillID) Values (" & lCar & "," & lOBL & ")")
        m_oSite.Login("admin")
        Dim bPDF() As Byte = m_oSite.SendBytes("TMSOrderPickUpNotice.aspx?TrkCarBillID=" & lCar)
        Using oDoc = UglyToad.PdfPig.PdfDocument.Open(bPDF)
            Assert.Contains(strNo, oDoc.GetPage(1).Text)
        End Using
    End Sub

    ' SvcSysOperate's PalletBarCodeRemove (OPType 66): items taken off two pallet details lower each detail's count by one.
    <Fact>
    Public Sub PalletBarCodeRemoveLowersEachItemsDetail()
        Dim o = TestDB.Service()
        Dim lDtl(1), lItem(1) As Integer
        For i As Integer = 0 To 1
            lDtl(i) = o.DB_GetInsertID("Insert Into WMSPalletDtl (PalletID,PalletInCount) Values (-66,10)")
            lItem(i) = o.DB_GetInsertID("Insert Into WMSInItemDtl (PalletID,PalletDtlID) Values (-66," & lDtl(i) & ")")
        Next
        m_oSite.Login("admin")
        Assert.Contains("<Result>1</Result>", m_oSite.Send("SvcSysOperate.aspx", "<MethodPara><OPType>66</OPType><Para1 Value='" & lItem(0) & "," & lItem(1) & "'/></MethodPara>"))
        For i As Integer = 0 To 1
            Assert.Equal(9D, CDec(o.DB_ExecSelectSQLTable("Select PalletInCount From WMSPalletDtl Where PalletDtlID=" & lDtl(i)).Rows(0)(0)))
        Next
    End Sub

    ' A backslash in a master-data name comes back in the lookup's json as that backslash.
    <Fact>
    Public Sub LookupJsonKeepsABackslash()
        Dim strNo As String = "BS" & Now.Ticks.ToString
        TestDB.Service().DB_ExecUpdateSQL("Insert Into MTEmployee (EmployeeNo,EmployeeNameC,ValidFlag) Values ('" & strNo & "','A\B',1)", False)
        m_oSite.Login("admin")
        Dim oJson = Newtonsoft.Json.Linq.JObject.Parse(m_oSite.Send("../SysBase/SysData/GetDataMTReq.aspx?ParaMTType=4&ResType=json&rows=10&page=1&q=" & strNo))
        Assert.Equal("A\B", CStr(oJson("rows")(0)("C2")))
    End Sub

    ' The lookup's json is sent in the utf-8 its header names: a Chinese name reads as stored.
    <Fact>
    Public Sub LookupJsonKeepsAChineseName()
        Dim strNo As String = "CN" & Now.Ticks.ToString
        TestDB.Service().DB_ExecUpdateSQL("Insert Into MTEmployee (EmployeeNo,EmployeeNameC,ValidFlag) Values ('" & strNo & "',N'张三',1)", False)
        m_oSite.Login("admin")
        Dim oJson = Newtonsoft.Json.Linq.JObject.Parse(m_oSite.Send("../SysBase/SysData/GetDataMTReq.aspx?ParaMTType=4&ResType=json&rows=10&page=1&q=" & strNo))
        Assert.Equal("张三", CStr(oJson("rows")(0)("C2")))
    End Sub
End Class
