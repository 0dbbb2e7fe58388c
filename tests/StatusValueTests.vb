Imports Xunit

' Saves that rest on an object's status: the master bill's DR-code check (FMSMBLSERec through the site) and the
' status a caller sets on another class's object (SvcInvoice after ClearData, as the check-note pages set it).
Public Class StatusValueTests
    <Fact>
    Public Sub SeaMasterBillSavesNewAndRefusesRepeatedDRCode()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strCode As String = "S" & (Now.Ticks Mod 10000000).ToString
        oSite.PostBack("FMSMBLSERec.aspx", oSite.Send("FMSMBLSERec.aspx"), "BtnSave", "txtDRCode%24ctlMain=" & strCode)
        Dim o = TestDB.Service()
        Dim strSQL As String = "select count(*) from SvcOrderBill where DeleteFlag<>1 and AirSeaType=0 and DRCode='" & strCode & "'"
        Assert.Equal(1, CInt(o.DB_ExecSelectSQLTable(strSQL, False).Rows(0)(0)))
        Dim strHtml As String = oSite.PostBack("FMSMBLSERec.aspx", oSite.Send("FMSMBLSERec.aspx"), "BtnSave", "txtDRCode%24ctlMain=" & strCode)
        Assert.Contains("海运主单填写重复", strHtml)
        Assert.Equal(1, CInt(o.DB_ExecSelectSQLTable(strSQL, False).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub InvoiceClearedAndSetAsThePagesSetItIsInserted()
        Dim o = TestDB.Service()
        Dim oInvo As New Fennoza.AWFinMain.SvcInvoice
        oInvo.SetService(o)
        oInvo.ClearData(False)
        oInvo.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatNoChanged
        oInvo.InvoiceCode = "T" & Now.Ticks.ToString
        Assert.True(oInvo.SaveToDB(), oInvo.ErrorMessage)
        Assert.True(oInvo.InvoiceID > 0)
        Assert.Equal(oInvo.InvoiceCode, o.DB_ExecSelectSQLTable("select InvoiceCode from SvcInvoice where InvoiceID=" & oInvo.InvoiceID, False).Rows(0)(0).ToString)
    End Sub
End Class
