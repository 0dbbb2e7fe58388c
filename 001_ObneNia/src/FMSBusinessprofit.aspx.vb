''' <summary>
''' Builds a per-job summary report that runs only on postback. The page merges the query-string
''' filter with the query control's filter, splices that filter into one grouped SQL statement and
''' its four container-count subqueries, and appends a totals row. It then hands the table to the
''' list view. The caption string lists the sixteen result columns by position, so the SELECT list,
''' the caption entries and the totals indexes must stay in the same order.
''' </summary>
Public Class FMSBusinessprofit
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the sixteen comma-separated column captions, one for each SELECT column in order.
    ''' </summary>
    Dim strCaption As String
    Protected JsonString As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '提取查询条件
        Dim strAttSql As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim nQueryIndex As Integer = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        ' A zero or missing QueryIndex leaves the query control's own index unchanged.
        If nQueryIndex > 0 Then
            CtlQuery1.QryIdx = nQueryIndex
        End If
        CtlListViewMy1.DoNewUpdate = 936

        strCaption = "JOBNO[2500/0],委托客户[2500/0],接单分公司[2500/0],危险品票数[1000/1],20整[1000/1],40整[1000/1],20拼[1000/1],40拼[1000/1],件数整[1300/1],件数拼[1300/1],重量整[1300/1],重量拼[1300/1],体积整[1300/1],体积拼[1300/1],TEU[1000/1],计费重量[1000/1]"
        ' The query is built and run only on postback; the first request just switches the list
        ' view's Running flag off.
        If Not IsPostBack Then
            CtlListViewMy1.Running = False
        Else
            ' The query control's condition is appended to the query-string condition, so both
            ' filters apply together.
            If CtlQuery1.GetQrySQL().Length > 0 Then
                strAttSql = strAttSql & CtlQuery1.GetQrySQL()
            End If

            Dim d As DataTable = New DataTable
            Dim SQL As String

            ' Column 3 counts the rows whose CargoType is 1 or 3, and columns 4-7 come from the
            ' joined subqueries, with ISNULL turning a missing match into 0.
            SQL = "SELECT svchbill.MasterCode,CUSTOMEROBJECT.OBJECTNAMEC,MTDepartment.departmentNamec,sum(case when SvcOrderQuantity.CargoType=1 or SvcOrderQuantity.CargoType=3 then 1 else 0 end ) aa,ISNULL(GP2.G2,0),ISNULL(GP4.G4,0),ISNULL(GP2s.G2s,0),ISNULL(GP4s.G4s,0),"
            ' Columns 8-13 split quantity, weight and volume into pairs by FCLFlag 0 versus 1, and
            ' a null FCLFlag counts as 0.
            SQL += "Convert(int,SUM((case when isnull(OMSLSOrder.FCLFlag,0) =0 then ISNULL(SVCHBILL.PREQTY,0) else 0 end))) d,Convert(int,SUM((case when isnull(OMSLSOrder.FCLFlag,0) =1 then ISNULL(SVCHBILL.PREQTY,0) else 0 end))) d1,"
            SQL += "Convert(decimal(18,2),SUM( (case when isnull(OMSLSOrder.FCLFlag,0) =0 then ISNULL(SVCHBILL.PREWT,0) else 0 end))) e,Convert(decimal(18,2),SUM( (case when isnull(OMSLSOrder.FCLFlag,0) =1 then ISNULL(SVCHBILL.PREWT,0) else 0 end))) e1,"
            SQL += "Convert(decimal(18,3),SUM((case when isnull(OMSLSOrder.FCLFlag,0) =0 then ISNULL(SVCHBILL.PREVOL,0) else 0 end))) f ,Convert(decimal(18,3),SUM((case when isnull(OMSLSOrder.FCLFlag,0) =1 then ISNULL(SVCHBILL.PREVOL,0) else 0 end))) f1"
            SQL += ",SUM(SVCORDERSEA.CONTAINERCOUNT),PreFeeWeightCount FROM SVCHBILL "
            SQL += " LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID"
            SQL += " LEFT JOIN SVCORDERQUANTITY ON SVCHBILL.ORDERSUBQTYID=SVCORDERQUANTITY.ORDERQUANTITYID   "
            SQL += " LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID LEFT JOIN  MTOBJECT AS CUSTOMEROBJECT ON SVCORDERCUSTOMER.CUSTOMERNO = CUSTOMEROBJECT.OBJECTNO "
            ' Each subquery groups by MasterCode, so it yields at most one row per job and the
            ' join cannot multiply SVCHBILL rows; the four subqueries differ only in FCLFlag (0/1)
            ' and EQUALTOCOUNT (1/2). The filter is repeated inside each subquery, so its column
            ' references must resolve there too.
            SQL += " LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G2,svcHBill.MasterCode FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,OMSLSOrder,SvcOrderCustomer WHERE  " &
                " SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID and SvcOrderCustomer.OrderCustomerID=SvcHBill.OrderCustomerID  and OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID and OMSLSOrder.FCLFlag=0 AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=1 " & strAttSql & " GROUP BY svcHBill.MasterCode)GP2 ON GP2.MasterCode =SvcHBill.MasterCode"
            SQL += "  LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G4,svcHBill.MasterCode FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,OMSLSOrder,SvcOrderCustomer WHERE   " &
                " SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID and SvcOrderCustomer.OrderCustomerID=SvcHBill.OrderCustomerID and OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID and OMSLSOrder.FCLFlag=0 AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=2 " & strAttSql & " GROUP BY svcHBill.MasterCode)GP4 ON GP4.MasterCode =SvcHBill.MasterCode"
            SQL += "   LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G2s,svcHBill.MasterCode FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,OMSLSOrder,SvcOrderCustomer WHERE   " &
                " SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID and SvcOrderCustomer.OrderCustomerID=SvcHBill.OrderCustomerID and OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID and OMSLSOrder.FCLFlag=1 AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=1 " & strAttSql & " GROUP BY svcHBill.MasterCode)GP2s ON GP2s.MasterCode =SvcHBill.MasterCode"
            SQL += " LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G4s,svcHBill.MasterCode FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,OMSLSOrder,SvcOrderCustomer WHERE   " &
                " SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID and SvcOrderCustomer.OrderCustomerID=SvcHBill.OrderCustomerID  and OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID and OMSLSOrder.FCLFlag=1 AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=2 " & strAttSql & " GROUP BY svcHBill.MasterCode)GP4s ON GP4s.MasterCode =SvcHBill.MasterCode"

            SQL += "  left join MTDepartment on MTDepartment.departmentNo=svchbill.departmentNo"
            SQL += "  left join OMSLSOrder on OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID"
            ' Requiring CUSTOMEROBJECT.ValidFlag=1 drops rows with no matched customer, even
            ' though that table is left-joined.
            SQL += "  WHERE  SVCHBILL.DELETEFLAG<>1  and CUSTOMEROBJECT.ValidFlag=1 AND SVCHBILL.HBILLID>0   " & strAttSql
            ' The non-aggregated subquery counts and PreFeeWeightCount must appear here, or SQL
            ' Server rejects the SELECT.
            SQL += " GROUP BY SVCHBILL.MasterCode,CUSTOMEROBJECT.OBJECTNAMEC,MTDepartment.DepartmentNameC,GP2s.G2s,GP2.G2,GP4.G4,GP4s.G4s,SVCHBILL.PreFeeWeightCount"
            d = G_objService.DB_ExecSelectSQLTable(SQL, False)
            ' An empty result gets no totals row, and the list view is switched off instead.
            If d.Rows.Count > 0 Then
                Dim sunrow As DataRow = d.NewRow()
                sunrow.Item(0) = "Total:"
                sunrow.Item(1) = ""
                sunrow.Item(2) = ""
                ' Totals are read by column position; for example, column-3 values of 2 and 3 in
                ' two rows give 5, and SB_MyVal converts each cell before summing.
                sunrow.Item(3) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(3)))
                sunrow.Item(4) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(4)))
                sunrow.Item(5) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(5)))
                sunrow.Item(6) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(6)))
                sunrow.Item(7) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(7)))
                sunrow.Item(8) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(8)))
                sunrow.Item(9) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(9)))
                sunrow.Item(10) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(10)))
                sunrow.Item(11) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(11)))
                sunrow.Item(12) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(12)))
                sunrow.Item(13) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(13)))
                sunrow.Item(14) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(14)))
                sunrow.Item(15) = d.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(15)))
                ' The totals row is added last, so it appears after every job row.
                d.Rows.Add(sunrow)
                CtlListViewMy1.SetData(d, True)
            Else
                CtlListViewMy1.Running = False
            End If
        End If
        ' This runs on every request, including the first, so the captions are set even when no
        ' data is loaded.
        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
