' Builds a monthly ledger of income against cost per customer, supplier and fee name. Income
' (CreditDebitType=1) and cost (CreditDebitType=0) account lines are each pre-aggregated by month,
' bill, fee type and fee object. The two sides are then left-joined on bill, fee type and month
' and regrouped by month, party names and fee name. Each group gets tax-inclusive and
' tax-exclusive amounts, profit, margin percentage and settlement status. A total row is appended
' on the page side before the table goes to the list view.
Imports System.Web.UI
Imports System.Web.UI.WebControls


Public Class StandingBookReport
    Inherits WelraVio.SysPageBase
    Dim strCaption As String
    Protected JsonString As String = ""
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim iQueryIdx As Integer = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        If iQueryIdx > 0 Then CtlQuery1.QryIdx = iQueryIdx

        Me.CtlListViewMy1.DoNewUpdate = 936
        strCaption = "月份[1000/0],客户[2500/0],供应商[2500/0],费用名称[1000/1],含税收入金额[1500/1]," &
            "含税成本金额[1500/1],含税利润金额[1500/1],不含税收入金额[1500/1],不含税成本金额[1500/1]," &
            "不含税利润金额[1500/1],毛利百分比[1500/1],收款情况[1000/1],付款情况[1000/1]"

        ' Rows are only queried on postback, and the first request leaves the list view idle.
        If Not Page.IsPostBack Then
            Me.CtlListViewMy1.Running = False
        Else
            If CtlQuery1.GetQrySQL.Length > 0 Then strAttSQL = strAttSQL & CtlQuery1.GetQrySQL

            Dim dt As DataTable
            Dim strSQL As String

            strSQL = ""
            strSQL = strSQL & " select a.rq,isnull(obj1.ObjectNameC,'') KH,isnull(obj2.ObjectNameC,'')GYS,MTFeeType.FeeTypeNameC YFMC,"
            strSQL = strSQL & " isnull(SUM(a.TotalFeeAmount),0)HSSR,isnull(SUM(b.TotalFeeAmount),0)HSCB,"
            strSQL = strSQL & " isnull(SUM(a.TotalFeeAmount),0)-isnull(SUM(b.TotalFeeAmount),0)HSLR,"
            strSQL = strSQL & " isnull(SUM(a.TotalFeeAmount-a.TaxAmount),0)BHSSR,isnull(SUM(b.TotalFeeAmount-b.TaxAmount),0) BHSCB,"
            strSQL = strSQL & " isnull(SUM(a.TotalFeeAmount-a.TaxAmount),0)-isnull(SUM(b.TotalFeeAmount-b.TaxAmount),0) BHSRL,"
            ' The margin is profit divided by tax-inclusive income, times 100, rounded to two
            ' places. Zero income yields 0 instead of dividing by zero. For example, income 200
            ' and cost 150 give 25.00.
            strSQL = strSQL & " Convert(decimal(18,2),(CASE when isnull(SUM(a.TotalFeeAmount),0) >0 then(isnull(SUM(a.TotalFeeAmount),0)-isnull(SUM(b.TotalFeeAmount),0))/isnull(SUM(a.TotalFeeAmount),0)else 0 end)*100)MLBFB,"
            ' The income side is fully settled when its OverFeeAmount total equals a positive
            ' TotalFeeAmount. It is blank when there is no income, partial when some OverFeeAmount
            ' exists, and unsettled otherwise. For example, total 100 with 40 settled gives 部分收.
            strSQL = strSQL & " (case when isnull(SUM(a.TotalFeeAmount),0)=isnull(SUM(a.OverFeeAmount),0) and isnull(SUM(a.TotalFeeAmount),0)>0 then '已收' when isnull(SUM(a.TotalFeeAmount),0)=0 then '' " & _
                 " when isnull(SUM(a.OverFeeAmount),0)<>0 then '部分收' else '未收' end),"
            strSQL = strSQL & " (case when isnull(SUM(b.TotalFeeAmount),0)=isnull(SUM(b.OverFeeAmount),0)and isnull(SUM(b.TotalFeeAmount),0)>0 then '已付' when isnull(SUM(b.TotalFeeAmount),0)=0 then '' " & _
                 "when isnull(SUM(b.OverFeeAmount),0)<>0 then '部分付' else '未付' end) "
            ' The first seven characters of style-21 text give the year and month as yyyy-mm,
            ' which acts as the month key on both sides.
            strSQL = strSQL & " from (select   left(convert(varchar,svcaccount.MakingDate,21),7) RQ,OrderBillID,FeeTypeNo,SvcAccount.FeeObjectNo,SUM(SvcAccount.TotalFeeAmount) TotalFeeAmount,"
            ' The same filter is appended inside both the income and cost subqueries. It therefore
            ' has to use SvcAccount columns and start with a connector such as AND.
            strSQL = strSQL & " SUM(SvcAccount.TaxAmount) TaxAmount,SUM(OverFeeAmount) OverFeeAmount from  SvcAccount   where InnerType=100 and SvcAccount.CreditDebitType=1 " & strAttSQL & " group by left(convert(varchar,svcaccount.MakingDate,21),7),OrderBillID,FeeTypeNo,SvcAccount.FeeObjectNo)a"
            ' With a LEFT JOIN, income lines without a matching cost line still appear with cost
            ' treated as 0 through isnull. Cost lines with no matching income line do not appear.
            strSQL = strSQL & " left join (select   left(convert(varchar,svcaccount.MakingDate,21),7) RQ,OrderBillID,FeeTypeNo,SvcAccount.FeeObjectNo,SUM(SvcAccount.TotalFeeAmount) TotalFeeAmount,"
            strSQL = strSQL & "SUM(SvcAccount.TaxAmount) TaxAmount,SUM(OverFeeAmount) OverFeeAmount from  SvcAccount   where InnerType=100 and SvcAccount.CreditDebitType=0 " & strAttSQL & " group by left(convert(varchar,svcaccount.MakingDate,21),7),OrderBillID,FeeTypeNo,SvcAccount.FeeObjectNo)b"
            strSQL = strSQL & " on a.OrderBillID=b.OrderBillID and a.FeeTypeNo =b.FeeTypeNo and a.RQ =b.RQ left join MTObject obj1 on obj1.ObjectNo=a.FeeObjectNo left join MTObject obj2 on obj2.ObjectNo=b.FeeObjectNo left join MTFeeType on MTFeeType.FeeTypeNo=a.FeeTypeNo"

            strSQL = strSQL & " group  by a.rq,obj1.ObjectNameC,obj2.ObjectNameC,MTFeeType.FeeTypeNameC"


            dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If dt.Rows.Count > 0 Then

                Dim tRowNew As DataRow
                tRowNew = dt.NewRow
                tRowNew(0) = "Total:"
                tRowNew(1) = ""
                tRowNew(2) = ""
                tRowNew(3) = ""
                ' The column sums run before Rows.Add, so the new total row is not counted in its
                ' own totals.
                tRowNew(4) = dt.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(4)))
                tRowNew(5) = dt.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(5)))
                tRowNew(6) = dt.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(6)))
                tRowNew(7) = dt.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(7)))
                tRowNew(8) = dt.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(8)))
                tRowNew(9) = dt.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(9)))
                ' The total margin is recomputed from total income and total cost rather than by
                ' summing per-row percentages. For example, totals of 1000 and 700 give "30.00".
                If CDbl(tRowNew(4)) <> 0 Then
                    tRowNew(10) = Format((tRowNew(4) - tRowNew(5)) / tRowNew(4) * 100, "0.00")
                Else
                    tRowNew(10) = "0.00"
                End If
                ' Settlement status has no meaning for the aggregate row, so it is left blank.
                tRowNew(11) = ""
                tRowNew(11) = ""
                tRowNew(12) = ""
                dt.Rows.Add(tRowNew)

                Me.CtlListViewMy1.SetData(dt, True)
            Else
                Me.CtlListViewMy1.Running = False
            End If
        End If

        Me.CtlListViewMy1.CaptionString = strCaption
    End Sub
End Class
