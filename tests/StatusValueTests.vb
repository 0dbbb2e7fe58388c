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

    ' A finished check note with one fee: SvcInvoiceinfoChkAcc's BtnSave makes its invoice and points the fee's account at it.
    <Fact>
    Public Sub CheckNotePageMakesInvoiceFromFinishedCheckNote()
        Dim o = TestDB.Service()
        Dim strFlow As String = "CK" & (Now.Ticks Mod 100000000).ToString
        Dim lAcc As Integer = o.DB_GetInsertID("insert into SvcAccount (CreditDebitType,CurrencyType,FeeObjectNo,InnerFeeType,InvoID,TotalFeeAmount,TaxAmount,ExchangeRate,ConfirmFlag) values (1,0,'C1',0,-1,100,0,1,1)", False)
        o.DB_GetInsertID("insert into SvcOrderFee (AccountID,FeeTypeNo) values (" & lAcc & ",'F1')", False)
        Dim lChk As Integer = o.DB_GetInsertID("insert into SvcCheckNote (CheckNoteFlowCode,FinishFlag,ChkCdtDbtType,CheckObjectNo) values ('" & strFlow & "',1,1,'C1')", False)
        o.DB_GetInsertID("insert into SvcCheckNoteDetail (CheckNoteID,AccountID) values (" & lChk & "," & lAcc & ")", False)
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strPage As String = "SvcInvoiceinfoChkAcc.aspx?ChkID=" & lChk
        oSite.PostBack(strPage, oSite.Send(strPage), "BtnSave", "ctCurrencyType%24ctlMain=0&nmUSDExchangeRate%24ctlMain=1&ctInvoiceType%24ctlMain=1&ctTaxRate%24ctlMain=0")
        Dim dt As Data.DataTable = o.DB_ExecSelectSQLTable("select InvoiceID from SvcInvoice where ChkNoteFlowCode='" & strFlow & "'", False)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(dt.Rows(0)(0).ToString, o.DB_ExecSelectSQLTable("select InvoID from SvcAccount where AccountID=" & lAcc, False).Rows(0)(0).ToString)
    End Sub

    ' TestScript's Ajax-button form takes a cleared button for a new one by SYSOSEmpty (frmExecCode), its type and index set only then.
    <Fact>
    Public Sub ClearedFormListButtonIsNewForTestScriptsForm()
        Dim oBtn As New Fennoza.AWSysPrevlige.SysFormListBtn
        oBtn.ClearData()
        Assert.Equal(CalvoBex.SysConst.SysObjStatusConstants.SYSOSEmpty, oBtn.ObjStatus)
    End Sub
End Class
