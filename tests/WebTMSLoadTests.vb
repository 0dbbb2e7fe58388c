Imports Xunit

' TMS record pages whose own Page_Load their constructor wires, through the running site (WEB_URL).
Public Class WebTMSLoadTests
    ' TMSOrderRec: a new order is saved (its services bound by Page_Load), reopened by MainKey with its values, and a
    ' change to it saved; a save on a key that does not load stores nothing.
    <Fact>
    Public Sub OrderSavedReopenedAndChanged()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strCode As String = "S" & Now.Ticks.ToString
        Dim strLocation As String = ""
        oSite.PostBack("../TMS/TMSOrderRec.aspx", oSite.Send("../TMS/TMSOrderRec.aspx"), "BtnSave", "txtSubOderBillCode%24ctlMain=" & strCode & "&txtOrderBillNote%24ctlMain=first", strLocation)
        Dim strKey As String = Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
        Assert.NotEqual("", strKey)
        Dim strPage As String = "../TMS/TMSOrderRec.aspx?MainKey=" & strKey
        Dim strHtml As String = oSite.Send(strPage)
        Assert.Contains("value=""" & strCode & """", strHtml)
        Assert.Contains("value=""first""", strHtml)
        oSite.PostBack(strPage, strHtml, "BtnSave", "txtSubOderBillCode%24ctlMain=" & strCode & "&txtOrderBillNote%24ctlMain=second")
        strHtml = oSite.Send(strPage)
        Assert.Contains("value=""second""", strHtml)
        Assert.Contains("value=""" & strCode & """", strHtml)
        oSite.PostBack("../TMS/TMSOrderRec.aspx?MainKey=987654", oSite.Send("../TMS/TMSOrderRec.aspx?MainKey=987654"), "BtnSave", "txtSubOderBillCode%24ctlMain=X" & strCode)
        Assert.Equal(0, TestDB.Service().DB_ExecSelectSQLTable("Select OrderBillID From SvcOrderBill Where SubOrderBillCode='X" & strCode & "'").Rows.Count)
    End Sub

    ' TMSInvoiceNum: a range of one number (7 to 7) is stored after the typed account code.
    <Fact>
    Public Sub InvoiceRangeOfOneNumberStored()
        Dim o = TestDB.Service()
        Dim lInvoice As Integer = o.DB_GetInsertID("Insert Into SvcInvoice (AccountCode) Values ('A1')")
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strPage As String = "TMSInvoiceNum.aspx?MainKey=" & lInvoice
        oSite.PostBack(strPage, oSite.Send(strPage), "BtnSave", "txtAccountCode%24ctlMain=A1&nmInvoiceFrom%24ctlMain=7&numInvoiceTo%24ctlMain=7")
        Assert.Equal("A1/7", CStr(o.DB_ExecSelectSQLTable("Select AccountCode From SvcInvoice Where InvoiceID=" & lInvoice).Rows(0)(0)))
    End Sub

    ' TMSCarFeeRec: a trip fee split over two orders of 5 each with a unit total of 12 stores units that add up to 12.
    <Fact>
    Public Sub CarFeeSplitUnitsAddUpToTotal()
        Dim o = TestDB.Service()
        Dim lCar As Integer = o.DB_GetInsertID("Insert Into TrkCarBill (CarBillNote) Values ('FS')")
        Dim strOrders As String = ""
        For i As Integer = 1 To 2
            Dim lOrder As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode) Values ('FS')")
            o.DB_ExecUpdateSQL("Insert Into TrkTransBill (TrkCarBillID,OrderBillID,TransBillWT,TansBillBadWT) Values (" & lCar & "," & lOrder & ",5,0)")
            strOrders &= IIf(strOrders = "", "", ",") & lOrder
        Next
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strPage As String = "TMSCarFeeRec.aspx?TrkCarBillID=" & lCar & "&CreditDebitType=0&AccountType=0"
        Assert.Contains("Save data successfully!", oSite.PostBack(strPage, oSite.Send(strPage), "BtnSave", "nmUnit%24ctlMain=12&nmTotalFeeAmount%24ctlMain=100&nmUnitPrice%24ctlMain=1&mtFeeTypeNo%24ctlNo=F1&mtFeeObjectNo%24ctlNo=C1"))
        Assert.Equal(12D, CDec(o.DB_ExecSelectSQLTable("Select Sum(Unit) From SvcAccount Where InnerType=100 And OrderBillID In (" & strOrders & ")").Rows(0)(0)))
    End Sub

    ' TMSCargoItem: an .xlsx upload whose two rows are parted by a blank row stores both as cargo lines of the order.
    <Fact>
    Public Sub CargoUploadReadsRowsPastBlankRow()
        Dim o = TestDB.Service()
        Dim strCode As String = "K" & Now.Ticks.ToString
        Dim lOrder As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode) Values ('CGI')")
        o.DB_ExecUpdateSQL("Insert Into MTMaterial (MaterialNo,MaterialBarCode) Values ('" & strCode & "','" & strCode & "')")
        Dim oBook As New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim oSheet = oBook.CreateSheet("S1")
        Dim oRow = oSheet.CreateRow(0)
        oRow.CreateCell(0).SetCellValue("物料唯一码")
        oRow.CreateCell(1).SetCellValue("物料品名")
        oRow.CreateCell(2).SetCellValue("重量(kg)")
        For Each lRow As Integer In {1, 3}          ' row 2 left blank
            oRow = oSheet.CreateRow(lRow)
            oRow.CreateCell(0).SetCellValue(strCode)
            oRow.CreateCell(1).SetCellValue("N" & lRow)
            oRow.CreateCell(2).SetCellValue(lRow)
        Next
        Dim oFile As New IO.MemoryStream()
        oBook.Write(oFile)
        Dim oSite As New SiteSession
        oSite.Login("admin")
        oSite.PostFile("TMSCargoItem.aspx?OrderBillID=" & lOrder, "BtnSave", "c.xlsx", oFile.ToArray())          ' the workbook closes its stream
        Assert.Equal(2, o.DB_ExecSelectSQLTable("Select TrkCargoItemID From TrkCargoItem Where OrderBillID=" & lOrder).Rows.Count)
    End Sub

    ' TrkTraceCarBillRec: a new record opened without a bill is saved; a saved record of a bill, changed by MainKey,
    ' writes the change for the bill's order too.
    <Fact>
    Public Sub TraceSavedWithoutBillAndChangeReachesOrders()
        Dim o = TestDB.Service()
        Dim strAddr As String = "T" & Now.Ticks.ToString
        Dim lCar As Integer = o.DB_GetInsertID("Insert Into TrkCarBill (CarBillFlowNo) Values ('" & strAddr & "')")
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OBLInnerType) Values (182)")
        o.DB_GetInsertID("Insert Into TrkTransBill (TrkCarBillID,OrderBillID) Values (" & lCar & "," & lOBL & ")")
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strFields As String = "ctCurrCBLStatus%24ctlMain=1&dtMakingDate%24ctlMain=2026-12-01&dtShowDate%24ctlMain=2026-12-01&txtTraceAddress%24ctlMain="
        oSite.PostBack("TrkTraceCarBillRec.aspx", oSite.Send("TrkTraceCarBillRec.aspx"), "BtnSave", strFields & "A" & strAddr)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select TrkTraceID From TrkTrace Where TraceAddress='A" & strAddr & "'").Rows.Count)
        Dim strPage As String = "TrkTraceCarBillRec.aspx?CarBillID=" & lCar
        oSite.PostBack(strPage, oSite.Send(strPage), "BtnSave", strFields & "B" & strAddr)
        strPage = "TrkTraceCarBillRec.aspx?MainKey=" & o.DB_ExecSelectSQLTable("Select TrkTraceID From TrkTrace Where TrkCarBillID=" & lCar).Rows(0)(0).ToString
        oSite.PostBack(strPage, oSite.Send(strPage), "BtnSave", strFields & "C" & strAddr)
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select TrkTraceID From TrkTrace Where OrderBillID=" & lOBL & " And TraceAddress='C" & strAddr & "'").Rows.Count)
    End Sub
End Class
