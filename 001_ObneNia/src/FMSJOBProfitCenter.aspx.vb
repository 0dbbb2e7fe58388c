' Builds a job profit report for the freight system: on postback it runs one grouped SQL query
' over account lines joined to house bills, shows the rows in a list view with a totals row added,
' and can stream the same query to an Excel file. Page_Load always runs before the export button's
' click handler on a postback, so it rebuilds the sql and JsonString fields that
' BtnSave_ServerClick then reads. The filter typed into the query control is appended to the WHERE
' clause.
Imports System.Web
Imports AWSysPrevlige
Imports DorneZo

Public Class FMSJOBProfitCenter
    Inherits WelraVio.SysPageBase

    Private strCaption As String
    ''' <summary>
    ''' Export column headers: the caption names without their bracketed pairs, in the same order as
    ''' the 27 columns of the query.
    ''' </summary>
    Protected JsonString As String = ""
    ''' <summary>
    ''' Filled only on postback in Page_Load and read by the export handler in the same request; it
    ''' is empty on first load.
    ''' </summary>
    Public sql As String = ""
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The extra filter text is pasted straight after the fixed WHERE conditions, so it must
        ' begin with a connector such as AND.
        Dim strAttSql As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim intQueryIndex As Integer = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))

        ' Zero or a missing value leaves the query control's own index unchanged.
        If intQueryIndex > 0 Then CtlQuery1.QryIdx = intQueryIndex
        Dim Str_SQL As String
        Dim dt As DataTable

        Dim r As DataRow

        Str_SQL = " select * from mtemployee where employeeNo='" & G_objService.LG_GetParaStr(LGParaStr.EmployeeNo) & "'"

        CtlListViewMy1.DoNewUpdate = EM_AWFrame.UpdateFnType.Wri_Rep


        ' One entry per query column, 27 in all, each with a bracketed pair that is handed to the
        ' list view as is; the order must match the SELECT list.
        strCaption = "JOBNO[1800/0],票数[1000/1],海空运[1000/0],进出口[1000/0],委托客户[2500/0],业务部门[1000/0],操作分公司[3000/0]," & _
                      "EUR应收[1800/1],EUR应付[1800/1],USD应收[1800/1],USD应付[1800/1],CNY应收[1800/1],CNY应付[1800/1],本位币应收[1800/1],本位币应付[1800/1],本位币利润[1800/1]," & _
                      "件数(单)[1000/1],重量(单)[1800/1],体积(单)[1800/1],计费重量(单)[1800/1],TEU[1800/1]," & _
                       "建JOB时间[1200/0],业务时间[1300/0],主单编号[1000/0],利润中心[1000/0],销售[2500/0],锁费时间[1200/0]"
        JsonString = "JOBNO,票数,海空运,进出口,委托客户,业务部门,操作分公司,EUR应收,EUR应付,USD应收,USD应付,CNY应收,CNY应付,本位币应收,本位币应付,本位币利润," & _
                      "件数(单),重量(单),体积(单),计费重量(单),TEU," & _
                       "建JOB时间,业务时间,主单编号,利润中心,销售,锁费时间"
        ' On first load nothing is queried and the list view is switched off until the user
        ' submits a filter.
        If Me.IsPostBack = False Then
            CtlListViewMy1.Running = False
        Else
            If CtlQuery1.GetQrySQL.Length > 0 Then strAttSql += CtlQuery1.GetQrySQL
            dt = New DataTable

            ' Each row holds the master code, a literal 1 used as the ticket count, and mode and
            ' direction labels. EUR, USD and CNY receivable and payable columns come from
            ' CURRENCYTYPE 3, 1 and 0, with CREDITDEBITTYPE 1 receivable and 0 payable. Base
            ' amounts multiply by the exchange rate, with a rate of 0 or less treated as 1: amount
            ' 100 at rate 7.1 gives 710, at rate 0 gives 100. Profit is base receivable minus base
            ' payable.
            sql = "SELECT DISTINCT(SVCHBILL.MASTERCODE),1,(case when SVCHBILL.AIRSEATYPE=0 then '海运'" & _
                  " when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end )," & _
                  "(case when SVCHBILL.IMEXTYPE=0 then '出口'" & _
                  " when  SVCHBILL.IMEXTYPE=3 then '单项报关'" & _
                  " when  SVCHBILL.IMEXTYPE=4 then '单项仓储'" & _
                  " when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end),isnull(CUSTOMEROBJECT.OBJECTNAMEC,''),isnull(OPSESSIONNO.SECTIONNAMEC,''),isnull(OPDEPNO.DEPARTMENTNAMEC,'')," & _
                  "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))," & _
                  "sum(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))," & _
                  "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))," & _
                  "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1 AND SVCACCOUNT.CREDITDEBITTYPE =0 AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))," & _
                  "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))," & _
                  "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =0  AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))," & _
                  "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))," & _
                  "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))," & _
                  "Convert(decimal(18,2),(SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2 " & _
                  " AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 " & _
                  " THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))))," & _
                  "Max(Convert(decimal(18,0),SVCHBILL.PREQTY)),Max(Convert(decimal(18,2),SVCHBILL.PREWT)),Max(Convert(decimal(18,3),SVCHBILL.PREVOL)),Max(Convert(decimal(18,2),SVCHBILL.PREFEEWEIGHTCOUNT)),DBO.FUN_FMSGETEQUALTOCOUNT(SVCHBILL.HBILLID)," & _
                  "( case  when SvcHBill.MAKINGDATE >'1900-01-01 00:00:00.000' then CONVERT(varchar(100),SvcHBill.MAKINGDATE,120) else ''" & _
                  " end)," & _
                  "(CASE WHEN SVCHBILL.IMEXTYPE =0 THEN (case when SVCHBILL.ETDDATE ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETDDATE,120) end)" & _
                  " ELSE (case when SVCHBILL.ETADate ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETADate,120) end) END ),ltrim(SvcOrderBill.AirCarrierCode)+LTRIM(SvcOrderBill.DRCode),Costcenter.ProfitCenterNameC,HBLSalesNo.EmployeeNameC,ISNULL(SvcAccount.LockFeeDate,'1900-01-01 00:00:00.000') " & _
                  " FROM SVCACCOUNT LEFT JOIN SVCHBILL " & _
                  " ON SVCACCOUNT.HBILLID =SVCHBILL.HBILLID" & _
                  " LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID "
            sql += " LEFT JOIN MTOBJECT AS CUSTOMEROBJECT ON SVCORDERCUSTOMER.CUSTOMERNO = CUSTOMEROBJECT.OBJECTNO "
            sql += " LEFT JOIN MTSECTION AS OPSESSIONNO ON SVCHBILL.OPSESSIONNO = OPSESSIONNO.SECTIONNO  "
            sql += " LEFT JOIN MTSECTION AS SECTIONNO ON SVCHBILL.SECTIONNO = SECTIONNO.SECTIONNO " & _
                   " LEFT JOIN MTDEPARTMENT AS OPDEPNO ON SVCHBILL.OPDEPNO = OPDEPNO.DEPARTMENTNO  "
            sql += " LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID  left join MTProfitCenter as Costcenter ON SvcAccount.Costcenter=Costcenter.ProfitCenterNo "
            sql += "left join svcorderbill on svchbill.orderbillID=svcorderbill.orderbillID LEFT join  OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID left join MTEmployee as HBLSalesNo on SvcHBill.HBLSalesNo=HBLSalesNo.EmployeeNo"
            ' INNERFEETYPE 2 and ACCOUNTTYPE 4 are dropped here as well as inside each CASE, and
            ' deleted bills are excluded.
            sql += " WHERE SVCHBILL.HBILLID>0 AND SVCHBILL.DELETEFLAG<>1 and " & _
                        "  SVCACCOUNT.INNERFEETYPE <>2 AND SVCACCOUNT.ACCOUNTTYPE<>4  " & strAttSql
            ' The grouping includes HBillID, LockFeeDate and the profit centre name, so one bill
            ' whose account lines carry two lock dates or two cost centres appears as two rows.
            sql += " GROUP BY SVCHBILL.MasterCode,SVCHBILL.AirSeaType,SVCHBILL.ImExType,CUSTOMEROBJECT.OBJECTNAMEC,OPSESSIONNO.SECTIONNAMEC,OPDEPNO.DEPARTMENTNAMEC,SVCHBILL.HBillID,SVCHBILL.MakingDate,SVCHBILL.ETDDate,SVCHBILL.ETADate,svcorderbill.AirCarrierCode,svcorderbill.DRCode,OMSLSOrder.CustomerCode,SVCHBILL.BLCode,OMSLSOrder.POSONo,SvcAccount.LockFeeDate,Costcenter.ProfitCenterNameC,HBLSalesNo.EmployeeNameC "

            dt = G_objService.DB_ExecSelectSQLTable(sql, False)


            ' The totals row is built only when data exists; otherwise the list view is switched
            ' off.
            If dt.Rows.Count > 0 Then
                r = dt.NewRow
                r(0) = "合计："
                ' Column 1 is the literal 1 per row, so this total is the row count: three rows
                ' give 3.
                r(1) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(1))), 2)
                r(2) = ""
                r(3) = ""
                r(4) = ""
                r(5) = ""
                r(6) = ""
                r(7) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(7))), 2)
                r(8) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(8))), 2)
                r(9) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(9))), 2)
                r(10) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(10))), 2)
                r(11) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(11))), 2)
                r(12) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(12))), 2)
                r(13) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(13))), 2)
                r(14) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(14))), 2)
                ' Profit and the piece, weight and volume totals in columns 15 to 18 are summed
                ' without rounding, unlike the others.
                r(15) = dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(15)))
                r(16) = dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(16)))
                r(17) = dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(17)))
                r(18) = dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(18)))
                r(19) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(19))), 2)
                r(20) = Math.Round(dt.AsEnumerable().Sum(Function(row) G_objService.SB_MyVal(row(20))), 2)
                ' Date and master bill columns 21 to 23 are blanked, while columns 24 to 26 are
                ' left as DBNull in the totals row.
                r(21) = ""
                r(22) = ""
                r(23) = ""
                dt.Rows.Add(r)
                ' The totals row is already in the table when it is passed to the list view, so it
                ' shows as the last row.
                CtlListViewMy1.SetData(dt, True)
            Else
                CtlListViewMy1.Running = False
            End If
        End If
        ' Set on every request, including first load and empty results.
        CtlListViewMy1.CaptionString = strCaption
    End Sub

    ''' <summary>
    ''' Runs after Page_Load on the same postback, so sql already holds the query built from the
    ''' current filter.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim hssfworkbook As NPOI.HSSF.UserModel.HSSFWorkbook = New NPOI.HSSF.UserModel.HSSFWorkbook

        Dim rep As SvcCBPartBill
        rep = New SvcCBPartBill
        rep.SetService(G_objService)
        ' The same SQL feeds the workbook, using JsonString as the header row and the given sheet
        ' name.
        rep.Obj_HBill.ImPortExcel(sql, hssfworkbook, JsonString, "利润报表")
        Dim FileName As String
        FileName = "利润报表" & ".xls"
        ' If the workbook comes back as Nothing, an alert script is written and the export stops
        ' before any file headers are sent.
        If hssfworkbook Is Nothing Then
            Response.Write("<script>alert('一览无数据，请检查!');</script>")
            Exit Sub
        End If

        Try
            Response.Clear()
            Response.ContentType = "application/x-excel"
            Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
            ' The file name is URL-encoded as UTF-8 so its Chinese characters survive in the
            ' header.
            Response.AddHeader("Content-Disposition", "attachment;filename=" & HttpUtility.UrlEncode(FileName, System.Text.Encoding.UTF8))
            hssfworkbook.Write(Response.OutputStream)
        Catch ex As Exception
            ' A failure while writing is only logged, and the response still ends below.
            G_objService.Sys_WriteDebug("ex", ex.Message)
        End Try

        hssfworkbook = Nothing
        ' Ending the response keeps the page markup from being appended after the binary workbook.
        Response.End()
    End Sub

End Class
