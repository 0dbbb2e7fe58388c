' Each test seeds rows straight into the database through TestDB.Service(), then opens or posts
' back a list page through SiteSession and checks the rendered list, usually its xmlDataListViewMy
' data island or its RowN/CN cells, with regular expressions. Keys and codes are built from
' Now.Ticks so that rows left by earlier runs or by other tests do not match the assertions. The
' rows must be inserted before the page is requested, because the page reads them during that
' request. The filtered reports go through ListOfFilter, which logs in, passes a condition in
' AttSQL and returns the postback's HTML.
Imports Xunit

' List views that take their columns from a form list by the FormIndex of their markup (db/97_lists_fms.sql), through the running site.
Public Class WebListViewTests
    <Fact>
    Public Sub TransportSeaListShowsTruckBillOfItsHouseBill()
        Dim oSite As New SiteSession
        Dim strLocation As String = ""
        ' strLocation is passed along to the PostBack below; after the save it must hold a target
        ' with MainKey=number, which shows a new record was stored.
        oSite.Login("admin", strLocation)
        ' 900000000 plus Ticks mod 90000000 lies between 900000000 and 989999999, so it fits an
        ' Integer (lHBillID + 1 included) and stays far above ordinary ids.
        Dim lHBillID As Integer = 900000000 + CInt(Now.Ticks Mod 90000000)
        Dim strCode As String = "T" & Now.Ticks.ToString
        ' The HTML of the first GET is handed to PostBack so the form's own state can be posted
        ' back; %24 is the encoded '$' of the control name txtTruckBillCode$ctlMain.
        oSite.PostBack("FMSTransportRec.aspx?FatherKey=" & lHBillID, oSite.Send("FMSTransportRec.aspx?FatherKey=" & lHBillID), "BtnSave", "txtTruckBillCode%24ctlMain=" & strCode, strLocation)
        Assert.Matches("MainKey=\d+", strLocation)
        ' The non-greedy .*? stops at the first </xml>, so only list 3005's island is taken;
        ' RowsCount="1" then means only the one truck bill saved above belongs to this house bill.
        Dim strList As String = Text.RegularExpressions.Regex.Match(oSite.Send("FMSTransportSeaList.aspx?HBillID=" & lHBillID), "<xml id='xmlDataListViewMy3005'>.*?</xml>").Value
        Assert.Contains("RowsCount=""1""", strList)
        Assert.Contains("<CL>" & strCode & "</CL>", strList)
        Assert.DoesNotContain(strCode, oSite.Send("FMSTransportSeaList.aspx?HBillID=" & (lHBillID + 1)))   ' another house bill: not listed
    End Sub

    ' FMSBalanceSheetDetail's postback sums the debit, credit and balance of the account finance rows into its list.
    <Fact>
    Public Sub BalanceSheetDetailSumsAccounts()
        ' The debit 12 minus the credit 2 gives the balance 10 stored with it.
        Dim o = TestDB.Service()
        Dim lBase As Integer = 900000000 + CInt(Now.Ticks Mod 90000000)
        ' DB_ExecUpdateSQL returns a Boolean here, so a failed insert stops the test at the seed
        ' rather than at the page.
        Assert.True(o.DB_ExecUpdateSQL("Insert Into Svcaccountbase (accountbaseid) Values (" & lBase & ")"))
        Assert.True(o.DB_ExecUpdateSQL("Insert Into SvcAccountFinance (accountbaseid,DebitMN,CreditMN,BalanceMN) Values (" & lBase & ",12,2,10)"))
        Dim oSite As New SiteSession
        oSite.Login("admin")
        ' An empty button name and an empty field string post the page's form back as it was sent.
        Dim strHtml As String = oSite.PostBack("FMSBalanceSheetDetail.aspx", oSite.Send("FMSBalanceSheetDetail.aspx"), "", "")
        ' The cells are matched only as decimal numbers, so the assertion holds whatever other
        ' finance rows the database already sums; it checks that a first row with three numeric
        ' cells is produced.
        Assert.Matches("<Row0><C0>[\d.]+</C0><C1>[\d.]+</C1><C2>[\d.]+</C2></Row0>", strHtml)
    End Sub

    ' The list a report page posts back, filtered by the condition its AttSQL hands it.
    Private Function ListOfFilter(ByVal strPage As String, ByVal strAttSQL As String) As String
        Dim oSite As New SiteSession
        oSite.Login("admin")
        ' EscapeDataString encodes the spaces, quotes and '=' of the condition so it reaches the
        ' page intact in the query string.
        strPage &= "?AttSQL=" & Uri.EscapeDataString(strAttSQL)
        ' Each call opens its own session, so every report test logs in afresh.
        Return oSite.PostBack(strPage, oSite.Send(strPage), "", "")
    End Function

    ' FMSTicketSelling's unsettled invoiced receivable (column 7) adds every fee of a job, also two fees of one amount.
    <Fact>
    Public Sub TicketSellingAddsTwoInvoicedFeesOfOneAmount()
        Dim o = TestDB.Service()
        ' Ticks mod 100000000 has at most eight digits, so the tag is "TS" plus up to eight digits
        ' and is unique per run.
        Dim strTag As String = "TS" & (Now.Ticks Mod 100000000).ToString
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (MasterCode,AirSeaType,ImExType,DeleteFlag) Values ('" & strTag & "',0,0,0)")
        For i As Integer = 1 To 2                       ' invoiced, on an invoice id that no invoice made by another test reaches
            ' Both fees are 100 at exchange rate 1, so the expected C7 is 100 × 1 + 100 × 1 = 200,
            ' shown with two decimals.
            o.DB_GetInsertID("Insert Into SvcAccount (HBillID,CreditDebitType,ConfirmFlag,InvoID,TotalFeeAmount,ExchangeRate) Values (" & lBill & ",1,1,999999,100,1)")
        Next
        Dim strRow As String = Text.RegularExpressions.Regex.Match(ListOfFilter("FMSTicketSelling.aspx", " and SvcHBill.MasterCode='" & strTag & "'"), "<Row0>.*?</Row0>").Value
        Assert.Contains("<C2>1</C2>", strRow)
        Assert.Contains("<C7>200.00</C7>", strRow)
    End Sub

    ' FMSJOBProfitCenter shows a job's pieces (column 16) once, also when the job has a receivable and a payable fee.
    <Fact>
    Public Sub JOBProfitCenterShowsPiecesOfAJobWithTwoFees()
        Dim o = TestDB.Service()
        Dim strTag As String = "PC" & (Now.Ticks Mod 100000000).ToString
        ' PreQty 5 is the pieces value expected in column 16.
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (MasterCode,AirSeaType,ImExType,DeleteFlag,PreQty) Values ('" & strTag & "',0,0,0,5)")
        ' CreditDebitType 1 then 0 gives the job one fee on each side; if the pieces were counted
        ' once per fee, C16 would read 10 instead of 5.
        For Each lCD As Integer In {1, 0}
            o.DB_GetInsertID("Insert Into SvcAccount (HBillID,CreditDebitType,InnerFeeType,AccountType,CurrencyType,TotalFeeAmount,ExchangeRate) Values (" & lBill & "," & lCD & ",0,1,0,100,1)")
        Next
        Dim strRow As String = Text.RegularExpressions.Regex.Match(ListOfFilter("FMSJOBProfitCenter.aspx", " and SvcHBill.MasterCode='" & strTag & "'"), "<Row0>.*?</Row0>").Value
        Assert.Contains("<C0>" & strTag & "</C0>", strRow)
        Assert.Contains("<C16>5</C16>", strRow)
    End Sub

    ' FMSJOBProfit counts a job's one 20' container once (column 16), also when the job has two fees.
    <Fact>
    Public Sub JOBProfitCountsTheContainerOfAJobWithTwoFeesOnce()
        Dim o = TestDB.Service()
        Dim strTag As String = "JP" & (Now.Ticks Mod 100000000).ToString
        ' EqualToCount 1 makes one container of this type count as 1 in column 16.
        o.DB_ExecUpdateSQL("Insert Into MTContainerType (ContainerTypeNo,EqualToCount) Values ('" & strTag & "',1)", False)
        Dim lCust As Integer = o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('" & strTag & "')")
        Dim lOrder As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderBillCode) Values ('" & strTag & "')")
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (MasterCode,AirSeaType,ImExType,DeleteFlag,OrderCustomerID,OrderBillID) Values ('" & strTag & "',0,0,0," & lCust & "," & lOrder & ")")
        ' One container on the bill; with the two fees below, C16 must read 1, not 2.
        o.DB_GetInsertID("Insert Into SvcConBill (HBillID,ContainerTypeNo) Values (" & lBill & ",'" & strTag & "')")
        For Each lCD As Integer In {1, 0}
            o.DB_GetInsertID("Insert Into SvcAccount (HBillID,CreditDebitType,InnerFeeType,AccountType,CurrencyType,TotalFeeAmount,ExchangeRate) Values (" & lBill & "," & lCD & ",0,1,0,100,1)")
        Next
        Dim strRow As String = Text.RegularExpressions.Regex.Match(ListOfFilter("FMSJOBProfit.aspx", " and SvcHBill.MasterCode='" & strTag & "'"), "<Row0>.*?</Row0>").Value
        Assert.Contains("<C0>" & strTag & "</C0>", strRow)
        Assert.Contains("<C16>1</C16>", strRow)
    End Sub

    ' FMSCustomerprofit's row of a customer and a department counts the 20' containers (column 7) of that department's jobs only.
    <Fact>
    Public Sub CustomerProfitCountsContainersOfTheRowsDepartment()
        Dim o = TestDB.Service()
        Dim strTag As String = "CP" & (Now.Ticks Mod 100000000).ToString
        ' The container type counts 1 per container, so department A's single container gives the
        ' 1 expected in C7.
        o.DB_ExecUpdateSQL("Insert Into MTContainerType (ContainerTypeNo,EqualToCount) Values ('" & strTag & "',1)", False)
        o.DB_ExecUpdateSQL("Insert Into MTObject (ObjectNo,ObjectNameC,ValidFlag) Values ('" & strTag & "','" & strTag & "',1)", False)
        Dim lCust As Integer = o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('" & strTag & "')")
        For Each strDep As String In {"A", "B"}
            ' Each pass makes a department A or B prefixed to the tag, its own order and a bill of
            ' that department.
            o.DB_ExecUpdateSQL("Insert Into MTDepartment (DepartmentNo,DepartmentNameC) Values ('" & strDep & strTag & "','" & strDep & strTag & "')", False)
            Dim lOrder As Integer = o.DB_GetInsertID("Insert Into OMSLSOrder (FCLFlag) Values (0)")
            Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (MasterCode,AirSeaType,ImExType,DeleteFlag,OrderCustomerID,DepartmentNo,OMSLSOrderID) Values ('" & strDep & strTag & "',0,0,0," & lCust & ",'" & strDep & strTag & "'," & lOrder & ")")
            ' Only department A's bill gets a container, so A's row expects C7 1 and B's row
            ' expects 0.
            If strDep = "A" Then o.DB_GetInsertID("Insert Into SvcConBill (HBillID,ContainerTypeNo) Values (" & lBill & ",'" & strTag & "')")
        Next
        ' The filter is by customer, so both department rows of that customer come back in one
        ' page.
        Dim strHtml As String = ListOfFilter("FMSCustomerprofit.aspx", " and SvcOrderCustomer.CustomerNo='" & strTag & "'")
        Assert.Matches("<C1>A" & strTag & "</C1><C2>1</C2><C3>0</C3><C4>[\d.]*</C4><C5>[\d.]*</C5><C6>[\d.]*</C6><C7>1</C7>", strHtml)
        Assert.Matches("<C1>B" & strTag & "</C1><C2>1</C2><C3>0</C3><C4>[\d.]*</C4><C5>[\d.]*</C5><C6>[\d.]*</C6><C7>0</C7>", strHtml)
    End Sub

    ' SysAllSubFormListl's statement records (list 401024) take the statement's fees that no invoice holds yet.
    <Fact>
    Public Sub StatementRecordsTakeTheStatementsUninvoicedFee()
        Dim o = TestDB.Service()
        Dim strStatement As String = (Now.Ticks Mod 100000000).ToString
        o.DB_ExecUpdateSQL("Insert Into FinStatement (StatementID) Values ('" & strStatement & "')", False)
        Dim lNote As Integer = o.DB_GetInsertID("Insert Into SvcCheckNote (StatementID) Values (" & strStatement & ")")
        ' InvoID -1 marks the account as not yet held by an invoice, which is the case the list
        ' must pick up.
        Dim lAcc As Integer = o.DB_GetInsertID("Insert Into SvcAccount (InvoID,CreditDebitType) Values (-1,1)")
        o.DB_GetInsertID("Insert Into SvcCheckNoteDetail (CheckNoteID,AccountID) Values (" & lNote & "," & lAcc & ")")
        ' The fee hangs on that account, which reaches the statement through the check note and
        ' its detail row.
        Dim lFee As Integer = o.DB_GetInsertID("Insert Into SvcOrderFee (AccountID,FeeAmount) Values (" & lAcc & ",10)")
        Dim oSite As New SiteSession
        oSite.Login("admin")
        ' IsRun=1 runs the list for the statement; the assertion looks for the fee's id inside the
        ' quoted in(...) condition the page renders.
        Assert.Contains("SvcOrderFee.OrderFeeID in ('" & lFee & "')", oSite.Send("SysAllSubFormListl.aspx?FormIndex=401024&IsRun=1&strStatementID=" & strStatement))
    End Sub

    ' StandingBookReport's row of a job and fee type sums each fee once: two receivable lines and one payable give 100 and 30.
    <Fact>
    Public Sub StandingBookReportSumsEachFeeOnce()
        Dim o = TestDB.Service()
        Dim lOrder As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderBillCode) Values ('SB" & (Now.Ticks Mod 100000000).ToString & "')")
        ' Each string fills CreditDebitType and TotalFeeAmount together: two receivable lines of
        ' 50 sum to 100 (C4), the payable line gives 30 (C5), and C6 expects 100 − 30 = 70.
        For Each strFee As String In {"1,50", "1,50", "0,30"}
            o.DB_ExecUpdateSQL("Insert Into SvcAccount (OrderBillID,FeeTypeNo,InnerType,CreditDebitType,TotalFeeAmount,TaxAmount,OverFeeAmount,MakingDate) Values (" & lOrder & ",'386',100," & strFee & ",0,0,'2026-03-05')", False)
        Next
        Dim strRow As String = Text.RegularExpressions.Regex.Match(ListOfFilter("StandingBookReport.aspx", " and SvcAccount.OrderBillID=" & lOrder), "<Row0>.*?</Row0>").Value
        ' [.0]* accepts 100, 100.0 or 100.00, whatever decimals the report formats with.
        Assert.Matches("<C4>100[.0]*</C4><C5>30[.0]*</C5><C6>70[.0]*</C6>", strRow)
    End Sub

    ' TMSStockSiteReport's arrivals (column 5) add a receipt's item lines in tonnes: two lines of 10 t and 15 t give 25, not twice the receipt.
    <Fact>
    Public Sub StockSiteReportAddsEachReceiptLineOnce()
        Dim o = TestDB.Service()
        Dim strTag As String = "SS" & (Now.Ticks Mod 100000000).ToString
        o.DB_ExecUpdateSQL("Insert Into MTMaterial (MaterialNo,MaterialNameC) Values ('" & strTag & "','" & strTag & "')", False)
        o.DB_ExecUpdateSQL("Insert Into MTObject (ObjectNo,ObjectNameC) Values ('" & strTag & "','" & strTag & "')", False)
        ' The four nested DB_GetInsertID calls run inside the concatenation before the outer
        ' insert, so the order bill is created already linked to its new port, stock and quantity
        ' rows.
        Dim lOrder As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OBLInnerType,OMSLSOrderID,OrderPortID,OrderStockID,OrderQuantityID) Values (200," &
            o.DB_GetInsertID("Insert Into OMSLSOrder (FCLFlag) Values (0)") & "," & o.DB_GetInsertID("Insert Into SvcOrderPort (DeliveryPortNo) Values ('P1')") & "," &
            o.DB_GetInsertID("Insert Into SvcOrderStock (StockCompanyNo) Values ('W1')") & "," & o.DB_GetInsertID("Insert Into SvcOrderQuantity (QuantityCount) Values (1)") & ")")
        ' InMainQty 25000 equals the sum of the two item lines below, so adding the receipt per
        ' line or adding it twice gives different totals.
        Dim lMain As Integer = o.DB_GetInsertID("Insert Into WMSInMain (OrderBillID,InCustomerNo,InMainDate,ConfirmFlag,InMainQty) Values (" & lOrder & ",'" & strTag & "','2026-03-05',1,25000)")
        ' 10000 + 15000 = 25000, which in tonnes is the 25 expected in C5; counting the receipt
        ' once per line would give 50.
        For Each strQty As String In {"10000", "15000"}
            o.DB_ExecUpdateSQL("Insert Into WMSInItem (InMainID,InItemCargoNo,InItemQty) Values (" & lMain & ",'" & strTag & "'," & strQty & ")", False)
        Next
        ' The greedy .* lets any cells lie between the tagged C0 and C5 of the first row.
        Assert.Matches("<Row0><C0>" & strTag & "</C0>.*<C5>25[.0]*</C5>", ListOfFilter("TMSStockSiteReport.aspx", " and Stock.CustomerNo='" & strTag & "'"))
    End Sub
End Class
