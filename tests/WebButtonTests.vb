' Drives five site pages through one logged-in SiteSession. Each fact seeds rows with
' TestDB.Service, logs in, and usually fetches a page before posting, because PostBack and the
' multipart preview both reuse state from that earlier answer. The result is then checked either
' in the database tables the page writes to or in the returned HTML. Grid cells are posted as
' fields named Ctl_row_column, with %24 standing for the '$' in control names.
Imports Xunit

' The buttons on the running site (WEB_URL): TMSFeeInputGrp's fee group (db/99_fee_rows.sql, its picker MTType 12)
' gives the grid whose rows become fees; SysAllOperate answers once; FMSAddBox stores its posted grid rows; a required
' column set on SysEDIObjFieldRec is refused by SysAllExcelImp's preview on an empty cell.
Public Class WebButtonTests
    ''' <summary>
    ''' xUnit builds a new class instance for each fact, so every test gets its own session and its
    ''' own login.
    ''' </summary>
    Private ReadOnly m_oSite As New SiteSession

    <Fact>
    Public Sub FeeGroupGridWritesAFeePerRow()
        Dim o = TestDB.Service()
        Dim lCust As Integer = o.DB_GetInsertID("Insert Into SvcOrderCustomer (CustomerNo) Values ('C25')")
        ' The order points at the new customer, so the page's picker filter has an order customer
        ' to use.
        Dim lOrder As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (OrderCustomerID,HBillID) Values (" & lCust & ",-1)")
        m_oSite.Login("admin")
        Dim strPage As String = "TMSFeeInputGrp.aspx?FromType=0&OrderBillID=" & lOrder
        Dim strHtml As String = m_oSite.Send(strPage)
        ' the group as the picker lists it: its MT type and the page's filter (the order's customer or none)
        Dim strType As String = Text.RegularExpressions.Regex.Match(strHtml, "SelFromMT\(&#39;mtFeeGroupNo&#39;,(\d+)").Groups(1).Value
        ' The hidden ctlSQL value is the picker's filter; it is escaped because it travels in the
        ' lookup's query string.
        Dim strAtt As String = Text.RegularExpressions.Regex.Match(strHtml, "name=""mtFeeGroupNo\$ctlSQL""[^>]*value=""([^""]*)""").Groups(1).Value
        ' The first <C0> in the lookup's answer is taken as the group's number.
        Dim strGroup As String = Text.RegularExpressions.Regex.Match(m_oSite.Send("../SysBase/SysData/GetDataMTReq.aspx?ParaMTType=" & strType & "&AttSQL=" & Uri.EscapeDataString(strAtt)), "<C0>([^<]+)</C0>").Groups(1).Value
        ' An empty match means the picker offered no group, so the test stops before posting
        ' anything.
        Assert.NotEqual("", strGroup)
        ' The first postback has no event target and only selects the group, so the answer carries
        ' that group's grid and its row count.
        strHtml = m_oSite.PostBack(strPage, strHtml, "", "mtFeeGroupNo%24ctlNo=" & strGroup)
        ' Column 0's ctlNo holds the fee type and column 9's ctlMain the amount: row 0 is F01 at
        ' 100 and row 1 is F02 at 50.
        strHtml = m_oSite.PostBack(strPage, strHtml, "BtnSave", "mtFeeGroupNo%24ctlNo=" & strGroup & "&GD_RowCount_CtlGridEdit1=" & Text.RegularExpressions.Regex.Match(strHtml, "GD_RowCount_CtlGridEdit1' value='(\d+)'").Groups(1).Value &
            "&CtlGridEdit1%24Ctl_0_0%24ctlNo=F01&CtlGridEdit1%24Ctl_0_9%24ctlMain=100&CtlGridEdit1%24Ctl_1_0%24ctlNo=F02&CtlGridEdit1%24Ctl_1_9%24ctlMain=50")
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select FeeTypeNo,FeeAmount From SvcOrderFee Where OrderBillID=" & lOrder & " Order By FeeTypeNo")
        Assert.Equal(2, dt.Rows.Count)
        ' Ordering by FeeTypeNo puts F02 at index 1.
        Assert.Equal("F02", dt.Rows(1)("FeeTypeNo"))
        Assert.Equal(50D, CDec(dt.Rows(1)("FeeAmount")))
        Assert.Contains("参数ID不能为空!", m_oSite.Send("TMSFeeInputGrp.aspx?FromType=0"))   ' no order: refused
    End Sub

    <Fact>
    Public Sub AjaxButtonAnswersOnce()
        ' The button's server script has two statements joined by CR LF, and it answers with its
        ' first parameter plus 2.
        Dim lBtn As Integer = TestDB.Service().DB_GetInsertID("Insert Into SysFormListBtn (ServerBody,ValidFlag) Values ('Dim oRet As Fennoza.SysScript.SysBaseAjax = oRetPara(0)' + CHAR(13) + CHAR(10) + 'oRet.AddRetPara(""Sum"", CStr(CInt(oArrPara(0)) + 2))',1)")
        m_oSite.Login("admin")
        ' Ten calls in a row give an intermittent second answer a chance to appear.
        For i As Integer = 1 To 10      ' under Mono the caught abort let the second answer through now and then
            Dim oRet As New Xml.XmlDocument     ' a second answer would be a second root element
            ' Para1 carries 40, so the expected Sum is 42.
            oRet.LoadXml(m_oSite.Send("SysAllOperate.aspx", "<MethodPara><OPType>" & lBtn & "</OPType><Para1 Value=""40""/></MethodPara>"))
            Assert.Equal("42", oRet.SelectSingleNode("XMLMethodRet/Sum").InnerText)
        Next
    End Sub

    <Fact>
    Public Sub BoxGridStoresPostedRows()
        ' Random.Next(9999) returns 0 to 9998, so the key falls between 25000 and 34998.
        Dim lHBL As Integer = 25000 + New Random().Next(9999)
        m_oSite.Login("admin")
        Dim strPage As String = "FMSAddBox.aspx?MainKey=" & lHBL
        ' The row count says 5, but only rows 0 and 1 are filled; two stored rows show that the
        ' empty ones are skipped.
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "GD_RowCount_CtlGridEdit1=5&CtlGridEdit1%24Ctl_0_1%24ctlMain=CONU2500001&CtlGridEdit1%24Ctl_0_4%24ctlMain=7&CtlGridEdit1%24Ctl_1_1%24ctlMain=CONU2500002")
        Dim dt As DataTable = TestDB.Service().DB_ExecSelectSQLTable("Select ContainerCode,TotalQty From SvcConBill Where HBillID=" & lHBL & " Order By ContainerCode")
        Assert.Equal(2, dt.Rows.Count)
        ' Ordered by code, row 0 is CONU2500001, the only row posted with quantity 7.
        Assert.Equal(7D, CDec(dt.Rows(0)("TotalQty")))
        Assert.Equal("CONU2500002", dt.Rows(1)("ContainerCode"))
    End Sub

    <Fact>
    Public Sub RequiredImportColumnRefusesEmptyCell()
        Dim lRuleIdx As Integer = 25000 + New Random().Next(9999)
        Dim lObjID As Integer = TestDB.Service().DB_GetInsertID("Insert Into SysEDIObject (EDIRuleIdx,EDIType,RowStart,SheetIdx,ValidFlag,ObjectName,ObjectClass) Values (" & lRuleIdx & ",0,1,0,1,'WMSMTPackage','Fennoza.AWWMSMain.WMSMTPackage')")
        m_oSite.Login("admin")
        ' MatchColIdx 0 with MustFlag 1 makes the sheet's first column required.
        m_oSite.PostBack("SysEDIObjFieldRec.aspx", m_oSite.Send("SysEDIObjFieldRec.aspx"), "BtnSave", "nmEDIObjectID%24ctlMain=" & lObjID &
            "&nmMatchColIdx%24ctlMain=0&ctDataType%24ctlMain=0&ctMustFlag%24ctlMain=1&ctValidFlag%24ctlMain=1&txtObjPropertyName%24ctlMain=PackageNo&txtFieldName%24ctlMain=PackageNo")
        Dim oBook As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim oSheet = oBook.CreateSheet("S1")
        oSheet.CreateRow(0).CreateCell(0).SetCellValue("包装编号")
        ' Row 1 is the first data row (RowStart 1) and sets only cell 1.
        oSheet.CreateRow(1).CreateCell(1).SetCellValue("纸箱")       ' the required first cell left empty
        Dim oFile As New IO.MemoryStream()
        oBook.Write(oFile)
        Dim strPage As String = "SysAllExcelImp.aspx?MainKey=" & lRuleIdx
        ' The preview post must carry this view state to count as a postback.
        Dim strVS As String = Text.RegularExpressions.Regex.Match(m_oSite.Send(strPage), "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Dim oBody As New IO.MemoryStream()
        ' The multipart headers are plain ASCII; the workbook's bytes are appended raw after the
        ' file part's blank line.
        Dim bText() As Byte = Text.Encoding.ASCII.GetBytes("--B25" & vbCrLf & "Content-Disposition: form-data; name=""__VIEWSTATE""" & vbCrLf & vbCrLf & strVS & vbCrLf &
            "--B25" & vbCrLf & "Content-Disposition: form-data; name=""__EVENTTARGET""" & vbCrLf & vbCrLf & "BtnPreview" & vbCrLf &
            "--B25" & vbCrLf & "Content-Disposition: form-data; name=""SelectFile""; filename=""p.xls""" & vbCrLf & "Content-Type: application/vnd.ms-excel" & vbCrLf & vbCrLf)
        oBody.Write(bText, 0, bText.Length)
        oFile.WriteTo(oBody)
        ' The closing boundary ends with "--".
        bText = Text.Encoding.ASCII.GetBytes(vbCrLf & "--B25--" & vbCrLf)
        oBody.Write(bText, 0, bText.Length)
        Dim strHtml As String = m_oSite.Send(strPage, Nothing, "", "", oBody.ToArray(), "multipart/form-data; boundary=B25")
        Assert.Contains("初始数据检查错误!", strHtml)
        Assert.DoesNotContain("id=""BtnSave""", strHtml)     ' nothing to save
    End Sub

    ' TMSTsMatWarnRule_Import reads an .xlsx whose data rows have an empty row between them, and a price computed by a
    ' formula: every data row is listed.
    <Fact>
    Public Sub WarnRuleImportReadsRowsPastAnEmptyRow()
        Dim oBook As New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim oSheet = oBook.CreateSheet("S1")
        oSheet.CreateRow(0).CreateCell(0).SetCellValue("费用模板名称")
        oSheet.GetRow(0).CreateCell(14).SetCellValue("单价(主)")
        oSheet.CreateRow(1).CreateCell(0).SetCellValue("R1x")
        oSheet.CreateRow(3).CreateCell(0).SetCellValue("R3x")
        ' Row 2 is never created, which leaves the empty row between the two data rows.
        oSheet.GetRow(3).CreateCell(14).SetCellFormula("2*3")
        Dim oFile As New IO.MemoryStream()
        oBook.Write(oFile)
        m_oSite.Login("admin")
        Dim strHtml As String = m_oSite.PostFile("TMSTsMatWarnRule_Import.aspx", "BtnSave", "r.xlsx", oFile.ToArray())
        Assert.Contains("R1x", strHtml)
        Assert.Contains("R3x", strHtml)
    End Sub
End Class
