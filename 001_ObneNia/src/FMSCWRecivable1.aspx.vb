' Drills the aging report down to the customers of one department, using the OPSessionNo query
' value as a quoted filter. On postback, one grouped query buckets each bill's open,
' exchange-rate-converted amount by RECEIVABLE days for each customer, and Ctype selects the
' CREDITDEBITTYPE value read. A totals row summing the count and amount columns is appended and
' the table is passed to CtlListViewMy1. The first request only stops the list.
Imports System.Web
Imports System.Web.Services
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.Math
Imports WelraVio

Partial Public Class FMSCWRecivable1 : Inherits SysPageBase
    Private strCaption As String
    '输出到页面的json 串
    Protected JsonString As String = ""
    ''' <summary>
    ''' This holds the parsed Ctype on the first request; on postback it is overwritten with the
    ''' CREDITDEBITTYPE value used in the query, 0 or 1.
    ''' </summary>
    Public Createtype As Integer = 1
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim intQueryIndex As Integer = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        Dim OPSessionNo As String = G_objService.SB_MyTrim(Request.QueryString("OPSessionNo"))
        Createtype = G_objService.SB_MyVal(Request("Ctype"))
        ' Quotes are doubled so the value stays one SQL literal, so A'1 becomes 'A''1'. The clause
        ' is added even when OPSessionNo is empty and is used in both the subquery and the outer
        ' WHERE.
        strAttSQL = strAttSQL & " and SvcHBill.OPSessionNo='" & Replace(OPSessionNo, "'", "''") & "'"
        CtlListViewMy1.DoNewUpdate = 288
        strCaption = "业务编号[0/0],编号[0/0],委托客户[2000/0],票数[1000/1],总金额[1000/0],账龄<=30[1800/1],%[1000/1],账龄>30and账龄<=60[2100/1],%[1000/1],账龄>60and账龄<=90[2100/1],%[1000/1],账龄>90and账龄<=120[2100/1],%[1000/1],账龄>120[1000/1],%[1000/1]"
        If Page.IsPostBack = False Then
            CtlListViewMy1.Running = False
        Else
            Dim QUERYHTD As New DataTable
            Dim strSQL As String
            Dim recItem As Recordset
            '账期内金额 = 未到期的金额（业务时限--和应收日期对比） 应收金额-已结算金额>0
            If Createtype = 2 Then
                Createtype = 0
            Else
                Createtype = 1
            End If

            '总票数
            strSQL = "select SvcHBill.OPSessionNo, MTObject.objectNo,MTObject.ObjectNameC,COUNT(svcordercustomer.customerNo),Convert(decimal(18,2),ISNULL(sum(a6),0)),Convert(decimal(18,2),isnull(SUM(A1),0)),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A1),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),"
            strSQL = strSQL & "Convert(decimal(18,2),isnull(SUM(A2),0)),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A2),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),Convert(decimal(18,2),isnull(SUM(A3),0)),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A3),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),Convert(decimal(18,2),isnull(SUM(A4),0)),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A4),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),"
            strSQL = strSQL & " Convert(decimal(18,2),isnull(SUM(A5),0)),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A5),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end))  from SvcHBill left join SvcOrderCustomer on  SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID   "
            strSQL = strSQL & " inner join (SELECT SVCHBILL.HBILLID, sum((case when SVCACCOUNT.RECEIVABLE<=30 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A1,sum((case when SVCACCOUNT.RECEIVABLE<=60 and SVCACCOUNT.RECEIVABLE>30  then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A2,"
            strSQL = strSQL & "sum((case when SVCACCOUNT.RECEIVABLE<=90 and SVCACCOUNT.RECEIVABLE>60 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A3,sum((case when SVCACCOUNT.RECEIVABLE<=120 and SVCACCOUNT.RECEIVABLE>90 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A4, sum((case when SVCACCOUNT.RECEIVABLE>120 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A5 ,sum((isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))*svcaccount.ExchangeRate) A6"
            strSQL = strSQL & "  from  SVCHBILL left join SVCACCOUNT on  SVCHBILL.HBILLID =SVCACCOUNT.HBILLID left join svcordercustomer on svcordercustomer.ordercustomerID =svchbill.ordercustomerID"
            strSQL = strSQL & " where SVCACCOUNT.CREDITDEBITTYPE = '" & Createtype & "'"
            strSQL = strSQL & "And SVCACCOUNT.OVERFLAG <>2  AND SVCACCOUNT.INNERFEETYPE <>2 AND SVCACCOUNT.ACCOUNTTYPE<>4 and SvcHBill.DeleteFlag <>1    and SvcAccount.ConfirmFlag=1   and (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))>0   " & strAttSQL & " "
            ' HAVING keeps only bills whose open total stays positive after ExchangeRate is
            ' applied, so only those count toward the bill count.
            strSQL = strSQL & " GROUP BY SVCHBILL.HBILLID having sum((isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))*svcaccount.ExchangeRate)>0)ZL on zl.HBillID =SvcHBill.HBillID"
            strSQL = strSQL & "  left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo "
            strSQL = strSQL & "  where SvcHBill.HBillID>0 and SvcHBill.DeleteFlag <>1 " & strAttSQL & " "
            ' The grouping includes the customer number, so customers with no MTObject match still
            ' get their own row, with null number and name.
            strSQL = strSQL & " group by MTObject.ObjectNo,MTObject.ObjectNameC,SvcHBill.OPSessionNo,svcordercustomer.customerNo"
            recItem = G_objService.DB_ExecSelectSQL(strSQL, False)
            '获取合计信息
            QUERYHTD = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If QUERYHTD.Rows.Count > 0 Then
                Dim RW1 As DataRow
                RW1 = QUERYHTD.NewRow()
                RW1(0) = ""
                RW1(1) = ""
                RW1(2) = "合计："
                ' The count is summed as is, while amounts are summed via SB_MyVal and rounded to
                ' 2 places with Math.Round's to-even midpoint rule, so 0.125 becomes 0.12.
                RW1(3) = QUERYHTD.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(3)))
                RW1(4) = Round(QUERYHTD.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(4))), 2)
                RW1(5) = Round(QUERYHTD.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(5))), 2)
                RW1(7) = Round(QUERYHTD.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(7))), 2)

                ' Share columns 6, 8, 10, 12 and 14 are never assigned, so the totals row leaves
                ' them DBNull.
                RW1(9) = Round(QUERYHTD.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(9))), 2)
                RW1(11) = Round(QUERYHTD.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(11))), 2)
                RW1(13) = Round(QUERYHTD.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(13))), 2)
                QUERYHTD.Rows.Add(RW1)
                CtlListViewMy1.SetData(QUERYHTD, True)
            Else
                ' With no customer rows, the list is stopped and no totals row is built.
                CtlListViewMy1.Running = False
            End If
        End If
        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
