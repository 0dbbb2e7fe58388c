Imports Xunit

' The web application through the running site (run-web.sh; run-tests.sh starts it and sets WEB_URL): login, first screen, a record page.
Public Class WebSiteTests
    Private ReadOnly m_oSite As New SiteSession

    <Fact>
    Public Sub WrongPasswordStaysOnLoginWithError()
        Dim strLocation As String = ""
        Dim strHtml As String = m_oSite.Login("wrong", strLocation)
        Assert.True(String.IsNullOrEmpty(strLocation))
        Assert.Matches("<span id=""lblMsg"">[^<]+</span>", strHtml)
        m_oSite.Send("SysMain.aspx", Nothing, strLocation)
        Assert.Contains("SysLogin.aspx", strLocation)                      ' not logged in: sent to the login page
        Assert.Contains("<span id=""lblMsg""></span>", m_oSite.Send("SysShowMsg.aspx?MSGID=987650001"))   ' unknown MSGID: empty message
    End Sub

    <Fact>
    Public Sub AdminReachesMenuAndSavesBCOrder()
        Dim strLocation As String = ""
        m_oSite.Login("admin", strLocation)
        Assert.Contains("SysMain.aspx", strLocation)
        Assert.Contains("'../SysForm/BCOrderRec.aspx'", m_oSite.Send("SysMain.aspx"))     ' the menu item of the first screen
        Dim strCode As String = "W" & Now.Ticks.ToString
        m_oSite.PostBack("BCOrderRec.aspx", m_oSite.Send("BCOrderRec.aspx"), "BtnSave", "txtBCOrderCode%24ctlMain=" & strCode & "&nmMakeCount%24ctlMain=3", strLocation)
        Dim strKey As String = Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
        Assert.NotEqual("", strKey)
        Assert.Contains("value=""" & strCode & """", m_oSite.Send("BCOrderRec.aspx?MainKey=" & strKey))
    End Sub

    ' A save ends with PageAfterSaveInit's redirect; the requests after it are answered (a caught redirect abort made later ones fail with 500).
    <Fact>
    Public Sub RequestsAfterSavesAnswer()
        m_oSite.Login("admin")
        For i As Integer = 1 To 20
            Dim strLocation As String = ""
            m_oSite.PostBack("../CargoFMS/FMScustomHBL.aspx", m_oSite.Send("../CargoFMS/FMScustomHBL.aspx"), "BtnSave", "txtBLCode%24ctlMain=H" & Now.Ticks.ToString & "&nmPreQty%24ctlMain=" & i, strLocation)
            Assert.Contains("MainKey=", strLocation)
            m_oSite.Send("MTEmployee.aspx")
        Next
    End Sub

    ' Editing a house bill to the BL code of another stored bill is refused, not saved.
    <Fact>
    Public Sub HouseBillEditKeepsItsCodeWhenTheCodeIsTaken()
        m_oSite.Login("admin")
        Dim strTaken As String = "H" & Now.Ticks.ToString, strOwn As String = strTaken & "B", strLocation As String = ""
        m_oSite.PostBack("../CargoFMS/FMScustomHBL.aspx", m_oSite.Send("../CargoFMS/FMScustomHBL.aspx"), "BtnSave", "txtBLCode%24ctlMain=" & strTaken, strLocation)
        m_oSite.PostBack("../CargoFMS/FMScustomHBL.aspx", m_oSite.Send("../CargoFMS/FMScustomHBL.aspx"), "BtnSave", "txtBLCode%24ctlMain=" & strOwn, strLocation)
        Dim strPage As String = "../CargoFMS/FMScustomHBL.aspx?MainKey=" & Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "txtBLCode%24ctlMain=" & strTaken)
        Assert.Equal(1, TestDB.Service().DB_ExecSelectSQLTable("Select HBillID From SvcHBill Where BLCode='" & strOwn & "'", False).Rows.Count)
    End Sub

    ' Pages that hand out master data, vehicle positions or run stored server scripts ask for a login first.
    <Fact>
    Public Sub DataAndScriptPagesAskForLogin()
        For Each strPage As String In {"GetDataMTDtl.aspx?MTType=1&KeyNo=X", "GPSMapCarTrack.aspx?Driver=D", "GPSMapLocationByCar.aspx", "GPSMapLocationByCarBill.aspx", "HandleAllOperate.aspx"}
            Dim strLocation As String = ""
            m_oSite.Send(strPage, Nothing, strLocation)
            Assert.Contains("SysLogin.aspx", strLocation)
        Next
    End Sub

    ' An export's download is the workbook alone: no script or page markup after its bytes.
    <Fact>
    Public Sub ExportsHoldOnlyTheWorkbook()
        m_oSite.Login("admin")
        Dim lBill As Integer = TestDB.Service().DB_GetInsertID("Insert Into SvcHBill (MasterCode,MBLCloseFlag,DeleteFlag,MakingDate) Values ('J" & Now.Ticks.ToString & "',1,0,'2026-03-05')")
        Dim lAcc As Integer = TestDB.Service().DB_GetInsertID("Insert Into SvcAccount (HBillID,CreditDebitType,ConfirmFlag,TotalFeeAmount,OverFeeAmount,AccountType,CurrencyType) Values (" & lBill & ",1,1,100,0,4,1)")
        TestDB.Service().DB_ExecUpdateSQL("Insert Into SysAccOverLog (AccountID,OverFee) Values (" & lAcc & ",0)", False)
        For Each strPage As String In {"JobUncollectedExl.aspx", "FMSPayTaxesExl.aspx"}
            Dim bFile() As Byte = m_oSite.SendBytes(strPage)
            Assert.Equal(&HD0, CInt(bFile(0)))
            Assert.DoesNotContain("</form>", Text.Encoding.ASCII.GetString(bFile))
        Next
    End Sub

    ' The internal-accounts check downloads as the workbook alone: no script or page markup after its bytes.
    <Fact>
    Public Sub InternalCheckExportHoldsOnlyTheWorkbook()
        m_oSite.Login("admin")
        Dim bFile() As Byte = m_oSite.SendBytes("InternalCheck.aspx")
        Assert.Equal(&HD0, CInt(bFile(0)))
        Assert.DoesNotContain("</form>", Text.Encoding.ASCII.GetString(bFile))
    End Sub

    ' The export a report page sends for the filter its MatchSQL hands it (Base64, as the report menus hand it).
    Private Function ExportOfFilter(ByVal strPage As String, ByVal strFilter As String) As Byte()
        Return m_oSite.SendBytes(strPage & "?MatchSQL=" & Uri.EscapeDataString(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(strFilter))))
    End Function

    ' The advanced-tax export, and the business analysis made of the same sheets, list only the bills their filter names.
    <Fact>
    Public Sub PayTaxesExportKeepsItsFilter()
        m_oSite.Login("admin")
        Dim o = TestDB.Service()
        For Each strPage As String In {"FMSPayTaxesExl.aspx", "BusinessAnalysis.aspx"}
            Dim strTag As String = "T" & Now.Ticks.ToString
            For Each strCode As String In {strTag, strTag & "B"}
                Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (MasterCode,MBLCloseFlag,DeleteFlag,MakingDate) Values ('" & strCode & "',1,0,'2026-03-05')")
                Dim lAcc As Integer = o.DB_GetInsertID("Insert Into SvcAccount (HBillID,CreditDebitType,ConfirmFlag,TotalFeeAmount,OverFeeAmount,AccountType,CurrencyType) Values (" & lBill & ",1,1,100,0,4,1)")
                o.DB_ExecUpdateSQL("Insert Into SysAccOverLog (AccountID,OverFee) Values (" & lAcc & ",30)", False)
            Next
            Dim oSheet = New NPOI.HSSF.UserModel.HSSFWorkbook(New IO.MemoryStream(ExportOfFilter(strPage, " and SvcHBill.MasterCode='" & strTag & "'"))).GetSheet("USD")
            ' title, header with the one month, the bill's row, the totals row: 70 still open
            Assert.Equal(3, oSheet.LastRowNum)
            Assert.Equal("202603", oSheet.GetRow(1).GetCell(2).ToString())
            Assert.Equal("70", oSheet.GetRow(3).GetCell(3).ToString())
        Next
    End Sub

    ' The locked-jobs uncollected export's fee detail sheet lists the receivables of locked jobs only, as its summary sheet does.
    <Fact>
    Public Sub LockedJobUncollectedDetailListsLockedJobsOnly()
        m_oSite.Login("admin")
        Dim o = TestDB.Service()
        Dim strTag As String = "K" & (Now.Ticks Mod 100000000).ToString
        Dim lCust As Integer = o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('C" & strTag & "')")
        For Each lLocked As Integer In {1, 0}
            Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (MasterCode,OrderCustomerID,MBLCloseFlag,DeleteFlag,MakingDate) Values ('" & strTag & "-" & lLocked & "'," & lCust & "," & lLocked & ",0,'2026-03-05')")
            o.DB_ExecUpdateSQL("Insert Into SvcAccount (HBillID,CreditDebitType,ConfirmFlag,TotalFeeAmount,OverFeeAmount,InnerFeeType,AccountType,CurrencyType) Values (" & lBill & ",1,1,100,0,0,1,0)", False)
        Next
        Dim oBook As New NPOI.HSSF.UserModel.HSSFWorkbook(New IO.MemoryStream(ExportOfFilter("JobUncollectedExl.aspx", " and SvcHBill.MasterCode like '" & strTag & "-%'")))
        Dim oSheet = oBook.GetSheetAt(oBook.NumberOfSheets - 1)     ' the fee detail sheet, made last
        Dim lstJobs As New List(Of String)
        For r As Integer = 2 To oSheet.LastRowNum
            lstJobs.Add(oSheet.GetRow(r).GetCell(0).ToString())
        Next
        Assert.Equal({strTag & "-1"}, lstJobs)
    End Sub

    ' The unlocked-jobs export of a new job strTag with a settled fee of 100 on each profit center named (numbered A, B ... & strTag).
    Private Function UnlockedJobExport(ByVal strTag As String, ByVal ParamArray strNames() As String) As Byte()
        m_oSite.Login("admin")
        Dim o = TestDB.Service()
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (MasterCode,MBLCloseFlag,DeleteFlag,MakingDate) Values ('" & strTag & "',0,0,'2026-03-05')")
        For i As Integer = 0 To strNames.Length - 1
            Dim strCC As String = Chr(65 + i) & strTag
            o.DB_ExecUpdateSQL("Insert Into MTProfitCenter (ProfitCenterNo,ProfitCenterNameC) Values ('" & strCC & "','" & strNames(i) & "')", False)
            o.DB_ExecUpdateSQL("Insert Into SvcAccount (HBillID,Costcenter,CreditDebitType,ConfirmFlag,TotalFeeAmount,OverFeeAmount,InnerFeeType,AccountType,MakingDate) Values (" & lBill & ",'" & strCC & "',0,1,100,100,0,1,'2026-03-05')", False)
        Next
        Return ExportOfFilter("UnlockedJobExl.aspx", " and SvcHBill.MasterCode='" & strTag & "'")
    End Function

    ' The unlocked-jobs export still downloads when two profit centers share a name.
    <Fact>
    Public Sub UnlockedJobExportTakesProfitCentersOfOneName()
        Dim strTag As String = "U" & (Now.Ticks Mod 100000000).ToString
        Dim bFile() As Byte = UnlockedJobExport(strTag, "PC" & strTag, "PC" & strTag)
        Assert.Equal(&HD0, CInt(bFile(0)))
    End Sub

    ' The unlocked-jobs export also downloads for a profit center whose name holds a character no sheet name may (Sea/Air).
    <Fact>
    Public Sub UnlockedJobExportTakesProfitCenterNameWithSlash()
        Dim oBook As New NPOI.HSSF.UserModel.HSSFWorkbook(New IO.MemoryStream(UnlockedJobExport("S" & (Now.Ticks Mod 100000000).ToString, "Sea/Air")))
        Assert.Equal(100.0, oBook.GetSheetAt(0).GetRow(2).GetCell(2).NumericCellValue)      ' the month's row, total column
    End Sub

    ' The overseas agents' open receivables/payables export has a month column for each month it sums, also for fees not yet
    ' invoiced: an agent's row adds up to its total.
    <Fact>
    Public Sub AgentOpenItemsExportShowsEveryMonthItSums()
        m_oSite.Login("admin")
        Dim o = TestDB.Service()
        Dim strTag As String = "R" & (Now.Ticks Mod 100000000).ToString
        o.DB_ExecUpdateSQL("Insert Into MTObject (ObjectNo,ObjectNameC,RemberCode,ObjTypeIdx) Values ('" & strTag & "','Agent " & strTag & "','" & strTag & "',8192)", False)
        Dim lCust As Integer = o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('" & strTag & "')")
        For Each strDate As String In {"2026-03-05", "2026-04-06"}
            Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (MasterCode,OrderCustomerID,DeleteFlag,MakingDate,ImExType,AirSeaType) Values ('" & strTag & "'," & lCust & ",0,'" & strDate & "',0,0)")
            For Each lDir As Integer In {1, 0}          ' March's fees are invoiced (on an id no other test's invoice reaches), April's not yet
                o.DB_ExecUpdateSQL("Insert Into SvcAccount (HBillID,CreditDebitType,ConfirmFlag,TotalFeeAmount,OverFeeAmount,InvoID,CurrencyType,AccountType,FeeObjectNo) Values (" & lBill & "," & lDir & ",1," & If(strDate.StartsWith("2026-03"), 100, 9) & ",0," & If(strDate.StartsWith("2026-03"), 999999, 0) & ",1,4,'" & strTag & "')", False)
            Next
        Next
        Dim oBook As New NPOI.HSSF.UserModel.HSSFWorkbook(New IO.MemoryStream(ExportOfFilter("ReceivablesExl.aspx", " and SvcHBill.MasterCode='" & strTag & "'")))
        For s As Integer = 0 To 1                       ' receivables, payables
            Dim oSheet = oBook.GetSheetAt(s)
            Assert.Equal("202603|202604|合计", String.Join("|", Enumerable.Range(2, 3).Select(Function(c) If(oSheet.GetRow(1).GetCell(c), "").ToString())))
            Assert.Equal({100.0, 9.0, 109.0}, Enumerable.Range(2, 3).Select(Function(c) oSheet.GetRow(2).GetCell(c).NumericCellValue).ToArray())
        Next
    End Sub

    ' The job export of a new job strTag of one cargo item, sales S<tag>, customer service C<tag>, with a fee of each fee type given.
    Private Function JobExport(ByVal strTag As String, ByVal ParamArray strFeeTypes() As String) As NPOI.SS.UserModel.ISheet
        m_oSite.Login("admin")
        Dim o = TestDB.Service()
        o.DB_ExecUpdateSQL("Insert Into MTObject (ObjectNo,ObjectNameC) Values ('" & strTag & "','" & strTag & "')", False)
        For Each strEmp As String In {"S", "C"}
            o.DB_ExecUpdateSQL("Insert Into MTEmployee (EmployeeNo,EmployeeNameC) Values ('" & strEmp & strTag & "','N" & strEmp & strTag & "')", False)
        Next
        Dim lOrder As Integer = o.DB_GetInsertID("Insert Into OMSLSOrder (FCLFlag,POSONo) Values (0,'P" & strTag & "')")
        o.DB_ExecUpdateSQL("Insert Into OMSLSOrderItem (OMSLSOrderID,CargoNameE,OrderNetWT) Values (" & lOrder & ",'Cargo',10)", False)
        Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcHBill (MasterCode,DeleteFlag,HBLSalesNo,CusPerNo,OMSLSOrderID,OrderCustomerID,OrderPortID,OrderSeaID,OrderBillID,OrderCustomID) Values ('" & strTag & "',0,'S" & strTag & "','C" & strTag & "'," & lOrder &
            "," & o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('" & strTag & "')") & "," & o.DB_GetInsertID("Insert Into SvcOrderPort (LoadAreaNo) Values ('')") & "," & o.DB_GetInsertID("Insert Into SvcOrderSea (ContainerCount) Values (0)") &
            "," & o.DB_GetInsertID("Insert Into SvcOrderBill (OrderBillCode) Values ('" & strTag & "')") & "," & o.DB_GetInsertID("Insert Into SvcOrderCustom (RDFlag) Values (0)") & ")")
        For Each strFeeType As String In strFeeTypes
            o.DB_ExecUpdateSQL("Insert Into SvcAccount (HBillID,FeeTypeNo,CreditDebitType,TotalFeeAmount) Values (" & lBill & ",'" & strFeeType & "',1,100)", False)
        Next
        Dim bFile() As Byte = ExportOfFilter("SvcImportJOBEXl.aspx", " and SvcHBill.MasterCode='" & strTag & "'")
        Return New NPOI.HSSF.UserModel.HSSFWorkbook(New IO.MemoryStream(bFile)).GetSheetAt(0)
    End Function

    ' The job export downloads also for a job of one row (one cargo item, one fee type).
    <Fact>
    Public Sub JobExportTakesAJobOfOneRow()
        Dim strTag As String = "JE" & (Now.Ticks Mod 100000000).ToString
        Dim oSheet = JobExport(strTag, "087")
        Assert.Equal(strTag, oSheet.GetRow(2).GetCell(0).ToString())
        Assert.Equal("100.0000", oSheet.GetRow(2).GetCell(14).ToString())
    End Sub

    ' The job export shows the job's customer service under 客服 (column 15) and its sales under 销售 (column 16).
    <Fact>
    Public Sub JobExportShowsServiceAndSalesUnderTheirHeads()
        Dim strTag As String = "JS" & (Now.Ticks Mod 100000000).ToString
        Dim oSheet = JobExport(strTag, "087", "057")
        Assert.Equal("客服|销售", oSheet.GetRow(1).GetCell(15).ToString() & "|" & oSheet.GetRow(1).GetCell(16).ToString())
        Assert.Equal("NC" & strTag & "|NS" & strTag, oSheet.GetRow(2).GetCell(15).ToString() & "|" & oSheet.GetRow(2).GetCell(16).ToString())
    End Sub

    ' A new house bill gets its job number also when the user's employee row has no department.
    <Fact>
    Public Sub HouseBillSavesForEmployeeWithoutDepartment()
        m_oSite.Login("admin")
        Dim strCode As String = "H" & Now.Ticks.ToString
        Dim strDep As String = TestDB.Service().DB_ExecSelectSQLTable("Select DepartmentNo From MTEmployee Where EmployeeNo='admin'", False).Rows(0)(0).ToString
        TestDB.Service().DB_ExecUpdateSQL("Update MTEmployee Set DepartmentNo=NULL Where EmployeeNo='admin'", False)
        Try
            m_oSite.PostBack("../CargoFMS/FMScustomHBL.aspx", m_oSite.Send("../CargoFMS/FMScustomHBL.aspx"), "BtnSave", "txtBLCode%24ctlMain=" & strCode)
        Finally
            TestDB.Service().DB_ExecUpdateSQL("Update MTEmployee Set DepartmentNo='" & strDep & "' Where EmployeeNo='admin'", False)
        End Try
        Assert.Equal(1, TestDB.Service().DB_ExecSelectSQLTable("Select HBillID From SvcHBill Where BLCode='" & strCode & "'", False).Rows.Count)
    End Sub

    ' The warehouse barcode pages, which list stock or change pallets and locations, ask for a login first.
    <Fact>
    Public Sub WarehouseBarcodePagesAskForLogin()
        For Each strPage As String In {"WMSOpInBarCodeList.aspx?InItemID=1", "WMSOpOutBarCodeList.aspx?OutPreItemID=1", "WMSOpOutBarCodeRec.aspx?OutPreItemID=1", "WMSOpPalletBarCode.aspx"}
            Dim strLocation As String = ""
            m_oSite.Send(strPage, Nothing, strLocation)
            Assert.Contains("SysLogin.aspx", strLocation)
        Next
    End Sub

    ' The business-department report of a new department (section) strTag with an order bill of 3 pieces for each fee
    ' given, "" for a bill with no fee booked.
    Private Function BusinessDepartmentReport(ByVal strTag As String, ByVal ParamArray strFees() As String) As String
        m_oSite.Login("admin")
        Dim o = TestDB.Service()
        o.DB_ExecUpdateSQL("Insert Into MTSection (SectionNo,SectionNameC) Values ('" & strTag & "','N" & strTag & "')", False)
        For Each strFee As String In strFees
            Dim lCust As Integer = o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('C" & strTag & "')")
            Dim lQty As Integer = o.DB_GetInsertID("Insert Into SvcOrderQuantity (QuantityCount,WeightCount,VolumnCount) Values (3,30,1)")
            Dim lShp As Integer = o.DB_GetInsertID("Insert Into SvcOrderShipper (Shipper) Values ('S" & strTag & "')")
            Dim lBill As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderCustomerID,OBLInnerType,OrderQuantityID,OrderShipperID,SectionNo,SubPayModeType,StatusOrderBillType,VANType,SingleType) Values (" & lCust & ",182," & lQty & "," & lShp & ",'" & strTag & "',1,0,0,1)")
            If strFee <> "" Then o.DB_ExecUpdateSQL("Insert Into SvcAccount (OrderBillID,FeeTypeNo,CreditDebitType,TotalFeeAmount) Values (" & lBill & ",'386',1," & strFee & ")", False)
        Next
        Dim strPage As String = "BusinessDepartment.aspx?AttSQL=" & Uri.EscapeDataString(" and SVCORDERBILL.SECTIONNO='" & strTag & "' ")
        Return m_oSite.PostBack(strPage, m_oSite.Send(strPage), "", "")
    End Function

    ' The business-department report lists a department's bills with a total row whose bill count is the departments' sum.
    <Fact>
    Public Sub BusinessDepartmentReportTotalsTheBillCount()
        Dim strTag As String = "D" & (Now.Ticks Mod 100000000).ToString
        Dim strHtml As String = BusinessDepartmentReport(strTag, "100", "50")
        Assert.Contains("<Row0><C0>N" & strTag & "</C0><C1>2</C1>", strHtml)
        Assert.Matches("<Row1><C0>[^<]+</C0><C1>2</C1>.*<C20>150</C20>", strHtml)     ' the total row: 2 bills, 150 receivable
    End Sub

    ' The business-department report also lists a department whose bill has no fees booked yet.
    <Fact>
    Public Sub BusinessDepartmentReportListsABillWithoutFees()
        Dim strTag As String = "F" & (Now.Ticks Mod 100000000).ToString
        Dim strHtml As String = BusinessDepartmentReport(strTag, "")
        Assert.Contains("<Row0><C0>N" & strTag & "</C0><C1>1</C1>", strHtml)
        Assert.Matches("<Row1><C0>[^<]+</C0><C1>1</C1><C2>0</C2><C3>0</C3><C4>3</C4>", strHtml)     ' the total row: 1 bill of 3 pieces
    End Sub
End Class

' A browser's session on the running site (WEB_URL, the address run-web.sh prints, without the page): cookies kept,
' redirects not followed (their Location can be checked), the page read in the charset its header names (GBK where none).
Public Class SiteSession
    Private ReadOnly m_oCookies As New Net.CookieContainer

    Public Function Send(ByVal strPage As String, Optional ByVal strPost As String = Nothing, Optional ByRef strLocation As String = "", Optional ByRef strType As String = "", Optional ByVal bBody() As Byte = Nothing, Optional ByVal strBodyType As String = "application/x-www-form-urlencoded") As String
        Dim strURL As String = Environment.GetEnvironmentVariable("WEB_URL")
        Assert.False(String.IsNullOrEmpty(strURL), "WEB_URL (the address run-web.sh prints, without the page) is not set")
        Dim oReq As Net.HttpWebRequest = Net.WebRequest.Create(strURL.TrimEnd("/"c) & "/SysForm/" & strPage)
        oReq.CookieContainer = m_oCookies
        oReq.AllowAutoRedirect = False
        If strPost IsNot Nothing Or bBody IsNot Nothing Then
            oReq.Method = "POST"
            oReq.ContentType = strBodyType
            Dim bData() As Byte = If(bBody, Text.Encoding.ASCII.GetBytes(strPost))
            oReq.GetRequestStream().Write(bData, 0, bData.Length)
        End If
        Using oResp As Net.HttpWebResponse = oReq.GetResponse()
            strLocation = oResp.Headers("Location")
            strType = oResp.ContentType
            Assert.True(oResp.StatusCode = Net.HttpStatusCode.OK Or oResp.StatusCode = Net.HttpStatusCode.Found, strPage & ": " & oResp.StatusCode)
            Dim strCharset As String = Text.RegularExpressions.Regex.Match(strType, "charset=([\w-]+)").Groups(1).Value
            Using oRd As New IO.StreamReader(oResp.GetResponseStream(), If(strCharset = "", Text.Encoding.GetEncoding(936), Text.Encoding.GetEncoding(strCharset)))
                Return oRd.ReadToEnd()
            End Using
        End Using
    End Function

    ' Posts the page's form back with its view state, as its button does (__doPostBack).
    Public Function PostBack(ByVal strPage As String, ByVal strHtml As String, ByVal strButton As String, ByVal strFields As String, Optional ByRef strLocation As String = "") As String
        Dim strVS As String = Text.RegularExpressions.Regex.Match(strHtml, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Return Send(strPage, "__VIEWSTATE=" & Uri.EscapeDataString(strVS) & "&__EVENTTARGET=" & strButton & "&__EVENTARGUMENT=&" & strFields, strLocation)
    End Function

    ' Posts the page's form back with a file in its SelectFile box, as its upload button does.
    Public Function PostFile(ByVal strPage As String, ByVal strButton As String, ByVal strFileName As String, ByVal bFile() As Byte) As String
        Dim strVS As String = Text.RegularExpressions.Regex.Match(Send(strPage), "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Dim oBody As New IO.MemoryStream()
        Dim bText() As Byte = Text.Encoding.ASCII.GetBytes("--B41" & vbCrLf & "Content-Disposition: form-data; name=""__VIEWSTATE""" & vbCrLf & vbCrLf & strVS & vbCrLf &
            "--B41" & vbCrLf & "Content-Disposition: form-data; name=""__EVENTTARGET""" & vbCrLf & vbCrLf & strButton & vbCrLf &
            "--B41" & vbCrLf & "Content-Disposition: form-data; name=""SelectFile""; filename=""" & strFileName & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
        oBody.Write(bText, 0, bText.Length)
        oBody.Write(bFile, 0, bFile.Length)
        bText = Text.Encoding.ASCII.GetBytes(vbCrLf & "--B41--" & vbCrLf)
        oBody.Write(bText, 0, bText.Length)
        Return Send(strPage, Nothing, "", "", oBody.ToArray(), "multipart/form-data; boundary=B41")
    End Function

    ' The answer's bytes (a PDF, a picture).
    Public Function SendBytes(ByVal strPage As String) As Byte()
        Dim oWeb As New Net.WebClient
        oWeb.Headers(Net.HttpRequestHeader.Cookie) = m_oCookies.GetCookieHeader(New Uri(Environment.GetEnvironmentVariable("WEB_URL")))
        Return oWeb.DownloadData(Environment.GetEnvironmentVariable("WEB_URL").TrimEnd("/"c) & "/SysForm/" & strPage)
    End Function

    Public Function Login(ByVal strPwd As String, Optional ByRef strLocation As String = "") As String
        Return PostBack("SysLogin.aspx", Send("SysLogin.aspx"), "BtnLogin", "txtUID=admin&txtPWD=" & strPwd, strLocation)
    End Function
End Class
