' Builds a per-job profit report page: on postback it runs one grouped query over job bills and
' their account rows, appends a totals row, and hands the table to the list control; on the first
' load the list is left idle. The query text is kept in the page field sql so the export button,
' whose handler runs after Page_Load in the same postback, can rebuild the same data as an Excel
' workbook with the headings in JsonString. Extra filter text comes from the AttSQL query-string
' value plus the query control's saved condition, and is applied both to the main query and to the
' two container-count subqueries.
Imports System.Web.UI
Imports DorneZo
Imports NPOI
Imports NPOI.HSSF.UserModel
Public Class FMSJOBProfit
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' List header text, one entry per result column in SELECT order; each entry is a heading
    ''' followed by two bracketed numbers.
    ''' </summary>
    Private strCaption As String
    ''' <summary>
    ''' The same 30 headings as strCaption without the bracketed numbers, passed to the Excel
    ''' export.
    ''' </summary>
    Protected JsonString As String = ""
    ''' <summary>
    ''' Set only on postback by Page_Load; BtnSave_ServerClick reads it, so the export depends on
    ''' Page_Load having rebuilt it earlier in the same request.
    ''' </summary>
    Public sql As String = ""
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ':获取查询参数
        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        ' Zero or a negative value leaves the query control's current scheme unchanged.
        Dim QueryIndex As Integer = CInt(G_objService.SB_MyVal(Request.QueryString("QueryIndex")))
        '//防错处理，首次启动查询方案
        If QueryIndex > 0 Then CtlQuery1.QryIdx = QueryIndex
        '/:END
        '--1.拼组SQL语句
        Dim strSQL As String = " select * from mtemployee where employeeNo='" & G_objService.LG_GetParaStr(101) & "'"
        Dim RsTemp As DataTable
        '--2.创建一览
        CtlListViewMy1.DoNewUpdate = 936
        ' 30 entries, matching the 30 SELECT columns and the 30 names in JsonString one for one;
        ' adding a column means changing all three together.
        strCaption = "JOBNO[1800/0],票数[1000/1],海空运[1000/0],进出口[1000/0],委托客户[2500/0],业务部门[1000/0],操作分公司[3000/0]," &
        "EUR应收[1800/1],EUR应付[1800/1],USD应收[1800/1],USD应付[1800/1],CNY应收[1800/1],CNY应付[1800/1],本位币应收[1800/1],本位币应付[1800/1],本位币利润[1800/1],20[1800/1],40[1800/1]" &
        ",件数(单)[1000/1],重量(单)[1800/1],体积(单)[1800/1],计费重量(单)[1800/1],TEU[1800/1],建JOB时间[1200/0],业务时间[1300/0],主单编号[1000/0],客户编号[1000/0],分单编号[1000/0],PO NO[1000/0],销售[2500/0]"
        JsonString = "JOBNO,票数,海空运,进出口,委托客户,业务部门,操作分公司,EUR应收,EUR应付,USD应收,USD应付,CNY应收,CNY应付,本位币应收,本位币应付,本位币利润,20,40,件数(单),重量(单),体积(单),计费重量(单),TEU,建JOB时间,业务时间,主单编号,客户编号,分单编号,PO NO,销售"
        '--2.单击查询按钮
        If Page.IsPostBack = False Then
            '//当前不是刷新
            CtlListViewMy1.Running = False
        Else
            '//提取查询历史SQL
            If CtlQuery1.GetQrySQL().Length > 0 Then strAttSQL = strAttSQL + CtlQuery1.GetQrySQL()
            RsTemp = New DataTable
            ' Column 1 is the constant 1, so its total counts jobs. Every money sum skips
            ' INNERFEETYPE 2 and ACCOUNTTYPE 3 and 4. The base-currency sums multiply each amount
            ' by its exchange rate, or by 1 when the rate is not above zero: 100 at rate 7.1 adds
            ' 710, 100 at rate 0 adds 100. Profit is the CREDITDEBITTYPE 1 sum minus the
            ' CREDITDEBITTYPE 0 sum.
            sql = "SELECT SVCHBILL.MASTERCODE,1,(case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ),(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end),isnull(CUSTOMEROBJECT.OBJECTNAMEC,''),isnull(OPSESSIONNO.SECTIONNAMEC,''),isnull(OPDEPNO.DEPARTMENTNAMEC,'')," &
                    "Convert(decimal(18,2),SUM(ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))),Convert(decimal(18,2),SUM(ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))),Convert(decimal(18,2),SUM(ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))),Convert(decimal(18,2),SUM(ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1 AND SVCACCOUNT.CREDITDEBITTYPE =0 AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))),Convert(decimal(18,2),SUM(ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))),Convert(decimal(18,2),SUM(ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =0  AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))),Convert(decimal(18,2),SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))),Convert(decimal(18,2),SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))),Convert(decimal(18,2),(SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))),ISNULL(GP2.G2,0),ISNULL(GP4.G4,0)," &
                    "Convert(decimal(18,0),SVCHBILL.PREQTY),Convert(decimal(18,2),SVCHBILL.PREWT),Convert(decimal(18,3),SVCHBILL.PREVOL),Convert(decimal(18,2),SVCHBILL.PREFEEWEIGHTCOUNT),DBO.FUN_FMSGETEQUALTOCOUNT(SVCHBILL.HBILLID),( case  when SvcHBill.MAKINGDATE >'1900-01-01 00:00:00.000' then CONVERT(varchar(100),SvcHBill.MAKINGDATE,120) else '' end),(CASE WHEN SVCHBILL.IMEXTYPE =0 THEN (case when SVCHBILL.ETDDATE ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETDDATE,120) end) ELSE (case when SVCHBILL.ETADate ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETADATE,120) end) END ),ltrim(SvcOrderBill.AirCarrierCode)+LTRIM(SvcOrderBill.DRCode),OMSLSOrder.CustomerCode ,SvcHBill.BLCode,OMSLSOrder.POSONo,HBLSalesNo.EmployeeNameC FROM SVCHBILL " &
                    " LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID "
            sql &= " LEFT JOIN MTOBJECT AS CUSTOMEROBJECT ON SVCORDERCUSTOMER.CUSTOMERNO = CUSTOMEROBJECT.OBJECTNO"
            sql &= " LEFT JOIN MTSECTION AS OPSESSIONNO ON SVCHBILL.OPSESSIONNO = OPSESSIONNO.SECTIONNO  "
            sql &= " LEFT JOIN MTSECTION AS SECTIONNO ON SVCHBILL.SECTIONNO = SECTIONNO.SECTIONNO " &
                    " LEFT JOIN MTDEPARTMENT AS OPDEPNO ON SVCHBILL.OPDEPNO = OPDEPNO.DEPARTMENTNO LEFT JOIN SVCACCOUNT ON SVCACCOUNT.HBILLID =SVCHBILL.HBILLID "
            sql &= " LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID "
            ' Counts distinct container bills whose container type has EQUALTOCOUNT 1 for each
            ' bill, applying the same strAttSQL filter so the count covers only bills the outer
            ' query can return; ISNULL in the SELECT turns a missing match into 0.
            sql = sql & " Left Join (SELECT COUNT(DISTINCT SVCCONBILL.CONBILLID) G2,SVCHBILL.HBILLID FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,svcordercustomer,SvcAccount,svcorderbill WHERE svcorderbill.orderbillID=svchbill.orderbillID and svchbill.ordercustomerID =svcordercustomer.ordercustomerID and SvcAccount.HBillID=SvcHBill.HBillID and  SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID " & strAttSQL & "  AND SVCHBILL.DELETEFLAG =0   AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=1  GROUP BY SVCHBILL.HBILLID)GP2 ON GP2.HBILLID =SVCHBILL.HBILLID"
            ' Same as GP2 but for container types with EQUALTOCOUNT 2, giving the second container
            ' column.
            sql = sql & " Left Join (SELECT COUNT(DISTINCT SVCCONBILL.CONBILLID) G4,SVCHBILL.HBILLID FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,svcordercustomer,SvcAccount,svcorderbill WHERE svcorderbill.orderbillID=svchbill.orderbillID and  svchbill.ordercustomerID =svcordercustomer.ordercustomerID and SvcAccount.HBillID=SvcHBill.HBillID and  SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID " & strAttSQL & "  AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=2  GROUP BY SVCHBILL.HBILLID)GP4 ON GP4.HBILLID =SVCHBILL.HBILLID "
            sql &= "left join svcorderbill on svchbill.orderbillID=svcorderbill.orderbillID LEFT join  OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID left join MTEmployee as HBLSalesNo on SvcHBill.HBLSalesNo=HBLSalesNo.EmployeeNo"
            ' strAttSQL is appended last in the WHERE clause, so an empty value leaves only the
            ' HBILLID and DELETEFLAG conditions.
            sql = sql & " WHERE SVCHBILL.HBILLID>0 AND SVCHBILL.DELETEFLAG<>1  " & strAttSQL
            ' Every column that is selected without an aggregate must appear here; HBILLID is a
            ' key, so different bills never merge, and the account rows joined to one bill
            ' collapse into the SUM columns.
            sql &= " GROUP BY GP2.G2,GP4.G4,SVCORDERSEA.CON20GPCOUNT,SVCORDERSEA.CON40GPCOUNT," &
                    "SVCORDERSEA.CON40HCCOUNT,SVCHBILL.PREFEEWEIGHTCOUNT,SVCHBILL.ETADATE,SVCHBILL.MASTERCODE,SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE,CUSTOMEROBJECT.OBJECTNAMEC,OPSESSIONNO.SECTIONNAMEC,SECTIONNO.SECTIONNAMEC,OPDEPNO.DEPARTMENTNAMEC,SVCHBILL.HBILLID," &
                    "SVCHBILL.MAKINGDATE,SVCHBILL.ETDDATE,SVCHBILL.PREQTY,SVCHBILL.PREWT,SVCHBILL.PREVOL,svcorderbill.DRCode,SvcOrderBill.AirCarrierCode, OMSLSOrder.CustomerCode " &
                    " ,SVCHBILL.BLCode,OMSLSOrder.POSONo ,HBLSalesNo.EmployeeNameC"

            RsTemp = G_objService.DB_ExecSelectSQLTable(sql, False)
            ' A totals row is built only when there is data; an empty result stops the list
            ' instead.
            If RsTemp.Rows.Count > 0 Then
                Dim datarowt As DataRow '建立DATAROW
                datarowt = RsTemp.NewRow() '从RsTemp中创建空行
                ' The first column carries a label instead of a job number, which marks the last
                ' row as the total.
                datarowt(0) = "合计："
                ' Summing the constant column counts rows: three jobs give 3.
                datarowt(1) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(1))), 2)
                ' Text columns 2 to 6 hold no meaningful total, so they are blanked.
                datarowt(2) = ""
                datarowt(3) = ""
                datarowt(4) = ""
                datarowt(5) = ""
                datarowt(6) = ""
                datarowt(7) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(7))), 2)
                datarowt(8) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(8))), 2)
                datarowt(9) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(9))), 2)
                datarowt(10) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(10))), 2)
                datarowt(11) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(11))), 2)
                datarowt(12) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(12))), 2)
                datarowt(13) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(13))), 2)
                datarowt(14) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(14))), 2)
                ' Profit total is the plain sum without rounding; each row's value is already cast
                ' to two decimals by the query.
                datarowt(15) = RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(15)))
                ' Columns 16 and 17 hold the two container counts; only the second is rounded, to
                ' three places.
                datarowt(16) = RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(16)))
                datarowt(17) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(17))), 3)
                ' Quantity, weight, volume and chargeable weight, at indices 18 to 21, are each
                ' rounded to a fixed number of places after summing.
                datarowt(18) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(18))), 3)
                datarowt(19) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(19))), 2)
                datarowt(20) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(20))), 2)
                datarowt(21) = Math.Round(RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(21))), 2)
                ' Index 22 is the value returned by the FUN_FMSGETEQUALTOCOUNT database function
                ' per bill, summed without rounding.
                datarowt(22) = RsTemp.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(22)))
                ' Date and master-number columns are blanked; indices 26 to 29 are never assigned,
                ' so the new row keeps DataTable's default for them.
                datarowt(23) = ""
                datarowt(24) = ""
                datarowt(25) = ""
                ' Added after all sums are taken, so the totals row does not count itself.
                RsTemp.Rows.Add(datarowt) '增加到rstemp中
                CtlListViewMy1.SetData(RsTemp, True)
            Else
                ' No rows means the list is stopped rather than shown empty.
                CtlListViewMy1.Running = False
            End If
        End If
        '--4.写列表
        CtlListViewMy1.CaptionString = strCaption
    End Sub

    ''' <summary>
    ''' Relies on sql having been rebuilt by Page_Load during this postback, so the file matches the
    ''' filter currently applied.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim workbook As NPOI.HSSF.UserModel.HSSFWorkbook = New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim objsvc As New SvcCBPartBill
        objsvc.SetService(G_objService)
        ' Passes the query text, the heading list and a sheet name so the workbook is filled from
        ' the same query the list shows.
        objsvc.Obj_HBill.ImPortExcel(sql, workbook, JsonString, "利润报表")
        Dim fileName As String = "利润报表.xls"

        ' The alert branch runs when the workbook variable is Nothing after the export call;
        ' otherwise the workbook is streamed back.
        If workbook Is Nothing Then
            Response.Write("<script>alert('一览无数据，请检查!');</script>")
        Else
            Try
                ' Clearing first drops any page markup already buffered so only the workbook bytes
                ' reach the browser.
                Response.Clear()
                Response.ContentType = "application/x-excel"
                Response.ContentEncoding = System.Text.Encoding.GetEncoding("GB2312")
                ' The file name is URL-encoded as UTF-8 so its non-ASCII characters survive in the
                ' header.
                Response.AddHeader("Content-Disposition", "attachment;filename=" + System.Web.HttpUtility.UrlEncode(fileName, System.Text.Encoding.UTF8))
                workbook.Write(Response.OutputStream)
            Catch ex As Exception
                ' A failure while writing is only logged; the response is still ended below.
                G_objService.Sys_WriteDebug("ex", ex.Message)
            End Try
            workbook = Nothing
            ' Ends the request so no page HTML is appended after the file data.
            Response.End()
        End If
    End Sub
End Class
