' Exercises the EDI exporter over several message kinds: tax XML, shipping messages, accounting
' XML and booking XML. Each test seeds bill, voucher or container rows tagged with a random key
' and calls SetService before exporting. It then checks fragments of the text that comes back. Two
' tests reach module functions by reflection on the exporter's assembly, and each calls SetService
' on a fresh exporter instance first.
Imports Xunit

' 028 AlraVio: one EDI export, the tax-invoice XML of an income account (SysEDI.ExTax).
Public Class AlraVioTests
    <Fact>
    Public Sub ExportsIncomeAccountToTaxXML()
        Dim o = TestDB.Service()
        Dim strKey As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The master bill's DRCode, "MB" plus the key, is the value the TDH attribute must carry.
        Dim lOrder = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode,AirSeaType,ImExType,VessleName,Voyage) Values ('MB" & strKey & "',0,0,'COSCO','V01')")
        ' A TotalFeeAmount of 123.5 is expected back as "123.50", so the amount is written with
        ' two decimal places.
        Dim lAcc = o.DB_GetInsertID("Insert Into SvcAccount (OrderBillID,AccountType,CreditDebitType,AccExTaxFlag,CurrencyType,TotalFeeAmount) Values (" & lOrder & ",0,1,0,0,123.5)")
        Dim oEDI As New AlraVio.SysEDI
        Assert.True(oEDI.SetService(o))
        Dim oDoc As New Xml.XmlDocument
        ' ExTax takes the account id as a string and returns XML text; LoadXml fails the test if
        ' that text is not well-formed.
        oDoc.LoadXml(oEDI.ExTax(CStr(lAcc)))
        Dim oRow = oDoc.SelectSingleNode("//MainRow")
        Assert.Equal("123.50", oRow.Attributes("JSXMJEXJ").Value)
        Assert.Equal("MB" & strKey, oRow.Attributes("TDH").Value)
    End Sub

    ' Each house bill of the master becomes its own CNI group with its own code and
    ' parties; the dates carry the century that format 102 names; UNZ counts the one message; a
    ' "?" in party text is doubled.
    <Fact>
    Public Sub APCExportWritesEachHouseBillInItsOwnGroup()
        Dim o = TestDB.Service()
        Dim strKey As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The master bill's own shipper row; because house bills exist, the test later asserts
        ' that "MASTER" appears nowhere in the message.
        Dim lMstShp = o.DB_GetInsertID("Insert Into SvcOrderShipper (Shipper,Consignee) Values ('MASTER SHIPPER','MASTER CONSIGNEE')")
        ' The ShippingDate is checked as an eight-digit year-month-day value in the DTM+189
        ' segment, followed by format code 102.
        Dim lOrder = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode,AirSeaType,ImExType,ShippingDate,OrderShipperID) Values ('MB" & strKey & "',0,0,'2025-03-01'," & lMstShp & ")")
        ' The "?" in this shipper name is expected to come out doubled as "??".
        Dim lShp1 = o.DB_GetInsertID("Insert Into SvcOrderShipper (Shipper,Consignee) Values ('HOUSE ONE?','CONSIGNEE ONE')")
        Dim lShp2 = o.DB_GetInsertID("Insert Into SvcOrderShipper (Shipper,Consignee) Values ('HOUSE TWO','CONSIGNEE TWO')")
        ' There are two house bills, HA and HB, each with its own shipper row; HB is expected as
        ' CNI group 2, behind HA's group 1.
        o.DB_GetInsertID("Insert Into SvcHBill (OrderBillID,BLCode,OrderShipperID) Values (" & lOrder & ",'HA" & strKey & "'," & lShp1 & ")")
        o.DB_GetInsertID("Insert Into SvcHBill (OrderBillID,BLCode,OrderShipperID) Values (" & lOrder & ",'HB" & strKey & "'," & lShp2 & ")")
        Dim oEDI As New AlraVio.SysEDI
        Assert.True(oEDI.SetService(o))
        ' The first argument is 0 and the order id is passed as a string.
        Dim strMsg As String = oEDI.GetOBL(0, CStr(lOrder))
        Assert.Contains("DTM+189:20250301:102'", strMsg)
        Assert.Contains("NAD+CZ++HOUSE ONE??'NAD+CN++CONSIGNEE ONE'", strMsg)
        Assert.Contains("CNI+2+HB" & strKey & "'NAD+CZ++HOUSE TWO'NAD+CN++CONSIGNEE TWO'", strMsg)
        Assert.DoesNotContain("MASTER", strMsg)
        ' The message must end with the UNZ segment, a count of 1 and the reference "SHA" plus the
        ' order id.
        Assert.EndsWith("UNZ+1+SHA" & lOrder & "'", strMsg)
    End Sub

    ' A master bill without house bills fills its one CNI group from its own parties.
    <Fact>
    Public Sub APCExportWithoutHouseBillsUsesTheMasterParties()
        Dim o = TestDB.Service()
        Dim strKey As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim lMstShp = o.DB_GetInsertID("Insert Into SvcOrderShipper (Shipper,Consignee) Values ('MASTER SHIPPER','MASTER CONSIGNEE')")
        ' This master has no house bill rows, so its own shipper row is the only source of
        ' parties.
        Dim lOrder = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode,AirSeaType,ImExType,OrderShipperID) Values ('MB" & strKey & "',0,0," & lMstShp & ")")
        Dim oEDI As New AlraVio.SysEDI
        Assert.True(oEDI.SetService(o))
        ' The leading quote is the terminator of the segment before, so the CZ party must begin a
        ' new segment.
        Assert.Contains("'NAD+CZ++MASTER SHIPPER'NAD+CN++MASTER CONSIGNEE'", oEDI.GetOBL(0, CStr(lOrder)))
    End Sub

    ' Each U8 entry names its partner by the fee object's number, as the header does.
    <Fact>
    Public Sub U8ExportNamesTheEntryPartnerByItsNumber()
        Dim o = TestDB.Service()
        Dim strKey As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The department number, with StandarCode SC1, is passed to ExU8 as its third argument.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into MTDepartment (DepartmentNo,StandarCode) Values ('D" & strKey & "','SC1')"))
        ' VoucherObjNo and the fee's FeeObjectNo are both "C" plus the key, and the entry's
        ' cust_vendor_code must equal that number rather than the partner's name.
        Dim lVou = o.DB_GetInsertID("Insert Into FinVoucher (VoucherCode,VoucherObjNo) Values ('V" & strKey & "','C" & strKey & "')")
        o.DB_GetInsertID("Insert Into FinVoucherFee (VoucherID,FeeObjectNo,FeeOjbectName,FeeAmount,VouDebitFee,VouCreditFee) Values (" & lVou & ",'C" & strKey & "','Partner Name Ltd',100,100,0)")
        Dim oEDI As New AlraVio.SysEDI
        Assert.True(oEDI.SetService(o))
        Dim oDoc As New Xml.XmlDocument
        oDoc.LoadXml(oEDI.ExU8(0, CStr(lVou), "D" & strKey, 1))
        Assert.Equal("C" & strKey, oDoc.SelectSingleNode("//body/entry/cust_vendor_code").InnerText)
    End Sub
    ' The shipping-instruction message gives each house bill the 48 lines of its own containers.
    <Fact>
    Public Sub SHMessageGivesEachHouseBillItsOwnContainers()
        Dim o = TestDB.Service()
        Dim k As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim strIDs As String = ""
        ' Each entry is an insert cut short before its closing parenthesis; the loop closes it and
        ' collects the six new ids, each led by a comma, in the order of the six ID columns in the
        ' bill insert.
        For Each strTable In {"SvcOrderCargoName (CargoName) Values ('X'", "SvcOrderShipper (Shipper) Values ('X'", "SvcOrderQuantity (QuantityCount,WeightCount,VolumnCount) Values (1,1,1", "SvcOrderDisVslvoyage (DischargePortNo) Values ('X'", "SvcOrderCustomer (CustomerNo) Values ('X'", "SvcOrderPort (LoadingPortNo) Values ('X'"}
            strIDs = strIDs & "," & o.DB_GetInsertID("Insert Into " & strTable & ")")
        Next
        ' Substring(1) drops the leading comma from the collected id list.
        Dim lOrder = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderCargoNameID,OrderShipperID,OrderSubQtyID,OrderDisVslvoyageID,OrderCustomerID,OrderPortID,WholePartType,TransModeType,ShippingDate) Values (" & strIDs.Substring(1) & ",1,0,'2025-03-01')")
        ' A container line with HBillID -1 and type "A" plus the key belongs to no house bill; the
        ' assertions look only for the B and C types.
        o.DB_GetInsertID("Insert Into SvcOrderContainer (OrderBillID,HBillID,ContainerTypeNo,ContainerCount) Values (" & lOrder & ",-1,'A" & k & "',2)")
        For Each strType In {"B" & k, "C" & k}
            ' Each type gets a container-type row whose StandarCode equals its number, then a
            ' house bill, a container bill tied to both, and one container detail row.
            Assert.True(o.DB_ExecUpdateSQL("Insert Into MTContainerType (ContainerTypeNo,StandarCode) Values ('" & strType & "','" & strType & "')"))
            Dim lHBill = o.DB_GetInsertID("Insert Into SvcHBill (OrderBillID,MBLCode) Values (" & lOrder & ",'M" & strType & "')")
            Dim lCon = o.DB_GetInsertID("Insert Into SvcConBill (OrderBillID,HBillID,ContainerTypeNo) Values (" & lOrder & "," & lHBill & ",'" & strType & "')")
            o.DB_GetInsertID("Insert Into SvcConDetail (ConBillID,HBillID) Values (" & lCon & "," & lHBill & ")")
        Next
        Assert.True(New AlraVio.SysEDI().SetService(o))
        ' GetMethod without binding flags finds public methods only, and Invoke with Nothing as
        ' the target calls a shared module function with the order id and False.
        Dim strMsg = CStr(GetType(AlraVio.SysEDI).Assembly.GetType("AlraVio.modOBLSH").GetMethod("GetOrderBillSH").Invoke(Nothing, {lOrder, False}))
        ' Each house bill's own container type must appear in its "48:" line with the ":1:L"
        ' suffix.
        Assert.Contains("48:B" & k & ":1:L", strMsg)
        Assert.Contains("48:C" & k & ":1:L", strMsg)
    End Sub

    ' A house bill that does not load leaves the booking XML with its root and declaration only.
    <Fact>
    Public Sub XiaMenLCLBookingWithoutHouseBillGivesTheRootOnly()
        Dim o = TestDB.Service()
        ' This master bill has no house bill rows.
        Dim lOrder = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode,AirSeaType,ImExType) Values ('MB" & Guid.NewGuid.ToString("N").Substring(0, 8) & "',0,0)")
        Assert.True(New AlraVio.SysEDI().SetService(o))
        ' The arguments are 300L, the order id as a string, "0" and an empty string.
        Dim strXML = CStr(GetType(AlraVio.SysEDI).Assembly.GetType("AlraVio.modXiaMenLCL").GetMethod("GetXMLCLBooking").Invoke(Nothing, {300L, CStr(lOrder), "0", ""}))
        ' EndsWith leaves room for the XML declaration ahead of the self-closed root.
        Assert.EndsWith("<XIAPENBookingInstructionSet xmlns=""x-schema:XIAPENBookingInstruction.xml"" />", strXML)
    End Sub
End Class
