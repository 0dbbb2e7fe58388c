' Builds a profit and volume report with one row per customer and department, and hands it to a
' list-view control. On the first load no query runs. On postback, filter text from the query
' string and from the query control is spliced into one SQL statement that joins house bills to
' customers, departments, container counts and fee totals. The returned table gets a total row
' added before it is bound. The caption string is set on every request.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.Page
Imports AWSys.SysTatic
Imports AWSys.BaseService
Imports WelraVio.CustomControls
Imports AWB2C.Tatic

''' <summary>
''' The page works with two controls: CtlQuery1 supplies extra filter text, and CtlListViewMy1
''' receives the result table and the caption.
''' </summary>
Public Class FMSCustomerprofit
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Holds nineteen comma-separated column titles, one for each SELECT column in order, so adding
    ''' or removing a query column needs a matching change here.
    ''' </summary>
    Dim strCaption As String
    Protected JsonString As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' AttSQL is condition text that gets appended into the SQL after existing WHERE
        ' conditions, so it must be valid at that point as it stands.
        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim intQryIdx As Integer = CInt(G_objService.SB_MyVal(Request.QueryString("QueryIndex")))
        ' A QueryIndex that yields zero or less leaves the query control's own index unchanged.
        If intQryIdx > 0 Then
            CtlQuery1.QryIdx = intQryIdx
        End If
        CtlListViewMy1.DoNewUpdate = 936
        strCaption = "委托客户[2500/0],接单分公司[2500/0],JOB票数[1000/1],危险品票数[1000/1],本位币应收[1800/1],本位币应付[1800/1],利润[1800/1],20整[1000/1],40整[1000/1],20拼[1000/1],40拼[1000/1],件数整[1300/1],件数拼[1300/1],重量整[1300/1],重量拼[1300/1],体积整[1300/1],体积拼[1300/1],TEU[1000/1],空白[500/1]"

        ' On the first request the list view is switched off and the database is not touched. Data
        ' appears only after a postback.
        If IsPostBack = False Then
            CtlListViewMy1.Running = False
        Else
            ' The query control's text is concatenated straight after the query-string filter. The
            ' combined text is inserted into all four container subqueries and the outer WHERE, so
            ' it may only name tables present in each of those FROM lists.
            If CtlQuery1.GetQrySQL.Length > 0 Then
                strAttSQL = strAttSQL + CtlQuery1.GetQrySQL
            End If
            Dim dtb As DataTable = New DataTable
            ' Column order matters to the caption and the total row: name, department, bill count,
            ' a count of rows whose CargoType is 1 or 3, receivable, payable, profit, the four
            ' container counts, then pieces, weight and volume pairs, container count and a blank.
            Dim strAwsSQL As String = "SELECT CUSTOMEROBJECT.OBJECTNAMEC,MTDepartment.departmentNamec,COUNT(SVCORDERCUSTOMER.CUSTOMERNO),sum(case when SvcOrderQuantity.CargoType=1 or SvcOrderQuantity.CargoType=3 then 1 else 0 end ) aa,sum(isNUll(a.come,0)),sum(isNUll(a.go,0)),sum(isNUll(a.money,0)),ISNULL(GP2.G2,0),ISNULL(GP4.G4,0),ISNULL(GP2s.G2s,0),ISNULL(GP4s.G4s,0),"
            ' A null FCLFlag counts as 0, so such bills land in the first column of each pieces,
            ' weight and volume pair and never in the second.
            strAwsSQL &= "Convert(int,SUM((case when isnull(OMSLSOrder.FCLFlag,0) =0 then ISNULL(SVCHBILL.PREQTY,0) else 0 end))) d,Convert(int,SUM((case when isnull(OMSLSOrder.FCLFlag,0) =1 then ISNULL(SVCHBILL.PREQTY,0) else 0 end))) d1,"
            strAwsSQL &= "Convert(decimal(18,2),SUM( (case when isnull(OMSLSOrder.FCLFlag,0) =0 then ISNULL(SVCHBILL.PREWT,0) else 0 end))) e,Convert(decimal(18,2),SUM( (case when isnull(OMSLSOrder.FCLFlag,0) =1 then ISNULL(SVCHBILL.PREWT,0) else 0 end))) e1,"
            strAwsSQL &= "Convert(decimal(18,3),SUM((case when isnull(OMSLSOrder.FCLFlag,0) =0 then ISNULL(SVCHBILL.PREVOL,0) else 0 end))) f ,Convert(decimal(18,3),SUM((case when isnull(OMSLSOrder.FCLFlag,0) =1 then ISNULL(SVCHBILL.PREVOL,0) else 0 end))) f1"
            strAwsSQL &= ",SUM(SVCORDERSEA.CONTAINERCOUNT),'' FROM SVCHBILL "
            strAwsSQL &= " LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID"
            strAwsSQL &= " LEFT JOIN SVCORDERQUANTITY ON SVCHBILL.ORDERSUBQTYID=SVCORDERQUANTITY.ORDERQUANTITYID   "
            strAwsSQL &= " LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID LEFT JOIN  MTOBJECT AS CUSTOMEROBJECT ON SVCORDERCUSTOMER.CUSTOMERNO = CUSTOMEROBJECT.OBJECTNO "
            ' Each of the four subqueries counts container rows for one customer and department.
            ' They differ only by FCLFlag 0 or 1 and EQUALTOCOUNT 1 or 2. The join compares
            ' departments with ISNULL to '', so bills with no department still match.
            strAwsSQL &= " LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G2,SVCORDERCUSTOMER.CUSTOMERNO,SVCHBILL.DEPARTMENTNO FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,SVCORDERCUSTOMER,OMSLSOrder WHERE  SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID AND  SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID and OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID and OMSLSOrder.FCLFlag=0 AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=1 " & strAttSQL & " GROUP BY SVCORDERCUSTOMER.CUSTOMERNO,SVCHBILL.DEPARTMENTNO)GP2 ON GP2.CUSTOMERNO =SVCORDERCUSTOMER.CUSTOMERNO AND ISNULL(GP2.DEPARTMENTNO,'')=ISNULL(SVCHBILL.DEPARTMENTNO,'')"
            strAwsSQL &= "  LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G4,SVCORDERCUSTOMER.CUSTOMERNO,SVCHBILL.DEPARTMENTNO FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,SVCORDERCUSTOMER,OMSLSOrder WHERE  SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID AND  SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID and OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID and OMSLSOrder.FCLFlag=0 AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=2 " & strAttSQL & " GROUP BY SVCORDERCUSTOMER.CUSTOMERNO,SVCHBILL.DEPARTMENTNO)GP4 ON GP4.CUSTOMERNO =SVCORDERCUSTOMER.CUSTOMERNO AND ISNULL(GP4.DEPARTMENTNO,'')=ISNULL(SVCHBILL.DEPARTMENTNO,'')"
            strAwsSQL &= "   LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G2s,SVCORDERCUSTOMER.CUSTOMERNO,SVCHBILL.DEPARTMENTNO FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,SVCORDERCUSTOMER,OMSLSOrder WHERE  SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID AND  SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID and OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID and OMSLSOrder.FCLFlag=1 AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=1 " & strAttSQL & " GROUP BY SVCORDERCUSTOMER.CUSTOMERNO,SVCHBILL.DEPARTMENTNO)GP2s ON GP2s.CUSTOMERNO =SVCORDERCUSTOMER.CUSTOMERNO AND ISNULL(GP2s.DEPARTMENTNO,'')=ISNULL(SVCHBILL.DEPARTMENTNO,'')"
            strAwsSQL &= " LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G4s,SVCORDERCUSTOMER.CUSTOMERNO,SVCHBILL.DEPARTMENTNO FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,SVCORDERCUSTOMER,OMSLSOrder WHERE  SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID AND  SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID and OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID and OMSLSOrder.FCLFlag=1 AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=2 " & strAttSQL & " GROUP BY SVCORDERCUSTOMER.CUSTOMERNO,SVCHBILL.DEPARTMENTNO)GP4s ON GP4s.CUSTOMERNO =SVCORDERCUSTOMER.CUSTOMERNO AND ISNULL(GP4s.DEPARTMENTNO,'')=ISNULL(SVCHBILL.DEPARTMENTNO,'')"
            strAwsSQL &= "  left join MTDepartment on MTDepartment.departmentNo=svchbill.departmentNo"
            strAwsSQL &= "  left join OMSLSOrder on OMSLSOrder.OMSLSOrderID=SvcHBill.OMSLSOrderID "
            ' Fees are totalled per house bill. A fee is counted only if INNERFEETYPE is not 2 and
            ' ACCOUNTTYPE is not 3 or 4, and it is multiplied by its rate when the rate is
            ' positive, otherwise by 1. Example: an amount of 100 at rate 6.5 adds 650, while at
            ' rate 0 it adds 100. CREDITDEBITTYPE 1 feeds come, 0 feeds go, and money is come
            ' minus go.
            strAwsSQL &= "  left join (select  Convert(decimal(18,2),SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) come,Convert(decimal(18,2),SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) go,"
            strAwsSQL &= " Convert(decimal(18,2),(SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))) money,SvcHBill.HBillID from SvcAccount ,SvcHBill where SvcAccount.HBillID =SvcHBill.HBillID  and SvcHBill.DeleteFlag<>1 and SvcHBill.HBillID>0 group by SvcHBill.HBillID) a on a.HBillID =SvcHBill.HBillID "
            ' Requiring ValidFlag=1 on the customer object drops every bill whose customer has no
            ' matching object, even though that join is a LEFT JOIN.
            strAwsSQL &= "  WHERE  SVCHBILL.DELETEFLAG<>1  and CUSTOMEROBJECT.ValidFlag=1 AND SVCHBILL.HBILLID>0   " & strAttSQL
            ' The container counts must appear here because they are ungrouped outer columns. Each
            ' subquery yields at most one row per customer and department, so they do not split
            ' groups further.
            strAwsSQL &= " GROUP BY SVCORDERCUSTOMER.CUSTOMERNO,CUSTOMEROBJECT.OBJECTNAMEC,GP2.G2,GP4.G4,MTDepartment.DepartmentNameC,GP2s.G2s,GP4s.G4s"
            dtb = G_objService.DB_ExecSelectSQLTable(strAwsSQL)
            ' An empty result gets no total row, and the list view is switched off instead.
            If dtb.Rows.Count > 0 Then
                ' The total row puts "Total:" in the name column and leaves the department blank.
                ' Only columns 2 through 17 are summed.
                Dim drNew As DataRow = dtb.NewRow()
                drNew(0) = "Total:"
                drNew(1) = ""
                ' Each cell goes through SB_MyVal before summing. For example, bill counts of 3
                ' and 5 on two rows give 8 in the total.
                drNew(2) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(2)))
                drNew(3) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(3)))
                drNew(4) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(4)))
                drNew(5) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(5)))
                drNew(6) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(6)))
                drNew(7) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(7)))
                drNew(8) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(8)))
                drNew(9) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(9)))
                drNew(10) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(10)))
                drNew(11) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(11)))
                drNew(12) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(12)))
                drNew(13) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(13)))
                drNew(14) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(14)))
                drNew(15) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(15)))
                drNew(16) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(16)))
                drNew(17) = dtb.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(17)))
                dtb.Rows.Add(drNew)
                CtlListViewMy1.SetData(dtb, False)
            Else
                CtlListViewMy1.Running = False
            End If
        End If

        ' This runs on both first load and postback, so the caption is in place even when no data
        ' was bound.
        CtlListViewMy1.CaptionString = strCaption
    End Sub
  
End Class
