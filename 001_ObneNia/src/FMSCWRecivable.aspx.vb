' Builds a department-level aging report of open receivables and hands it to CtlListViewMy1, but
' only on postback. Page_Load merges the AttSQL query-string filter with CtlQuery1's SQL and runs
' one grouped query. That query buckets each bill's unsettled, exchange-rate-converted amount by
' its RECEIVABLE day count. A totals row is then computed in code and appended before SetData,
' while CaptionString is set on every request.
Imports System.Web
Imports System.Web.Services
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB
Imports WelraVio

Partial Public Class FMSCWRecivable : Inherits SysPageBase
    ''' <summary>
    ''' Its 15 comma-separated entries match the 15 select columns by position.
    ''' </summary>
    Private strCaption As String
    '输出到页面的json 串
    Protected JsonString As String = ""
    Protected Sub Page_Load(ByVal sender As Object, _
     ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim intQueryIndex As Integer = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        ' Only a positive index is pushed into CtlQuery1, so a missing or zero QueryIndex leaves
        ' the control's index untouched.
        If intQueryIndex > 0 Then
            CtlQuery1.QryIdx = intQueryIndex
        End If
        CtlListViewMy1.DoNewUpdate = 936
        '账期内金额
        ' TotalFeeAmount 应收总金额
        ' OverFeeAmount 已结算(收)金额
        '应收总金额-已结算金额>0  总票数
        strCaption = "业务编号[0/0],业务部门[2500/0],票数[1000/1],总金额[1800/1],账期内金额[1500/1],账龄<=30[1800/1],%[1000/1],账龄>30and账龄<=60[2100/1],%[1000/1],账龄>60and账龄<=90[2100/1],%[1000/1],账龄>90and账龄<=120[2100/1],%[1000/1],账龄>120[1000/1],%[1000/1]"
        If Page.IsPostBack = False Then
            CtlListViewMy1.Running = False
        Else
            If CtlQuery1.GetQrySQL.Length > 0 Then

                ' The combined filter is inserted twice, inside the ZL subquery and in the outer
                ' WHERE. Any condition it holds must therefore start with AND and name only tables
                ' joined in both scopes, such as SvcHBill or SvcOrderCustomer.
                strAttSQL += CtlQuery1.GetQrySQL()
            End If
            Dim QUERYHTD As New DataTable
            Dim strSQL As String
            '按合同金额190611
            Dim recItem As Recordset
            '账期内金额 = 未到期的金额（业务时限--和应收日期对比） 应收金额-已结算金额>0
            '总票数
            strSQL = "select MtSection.SectionNO, MTSection.SectionNameC,COUNT(SectionNameC),Convert(decimal(18,2),ISNULL(sum(a6),0)),Convert(decimal(18,2),ISNULL(sum(a7),0)),isnull(SUM(A1),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A1),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),"
            strSQL = strSQL & "isnull(SUM(A2),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A2),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),isnull(SUM(A3),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A3),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),isnull(SUM(A4),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A4),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),"
            strSQL = strSQL & " isnull(SUM(A5),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A5),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)) from SvcHBill left join SvcOrderCustomer on  SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID    "
            ' An account's open amount is TotalFeeAmount minus OverFeeAmount (nulls as 0) times
            ' ExchangeRate, and RECEIVABLE picks one bucket with inclusive upper edges, so 30
            ' lands in A1, 31 in A2 and 121 in A5. A7 counts the amount only when ContractDate is
            ' 1 to RECEIVABLE days after today.
            strSQL = strSQL & " inner join (SELECT SVCHBILL.HBILLID, sum((case when SVCACCOUNT.RECEIVABLE<=30 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A1,sum((case when SVCACCOUNT.RECEIVABLE<=60 and SVCACCOUNT.RECEIVABLE>30  then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A2,sum((case when SVCACCOUNT.RECEIVABLE<=90 and SVCACCOUNT.RECEIVABLE>60then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A3,sum((case when SVCACCOUNT.RECEIVABLE<=120 and SVCACCOUNT.RECEIVABLE>90 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A4, sum((case when SVCACCOUNT.RECEIVABLE>120 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A5 ,sum((isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))*svcaccount.ExchangeRate) A6,sum((case when DATEDIFF(D,GETDATE(),ContractDate) <=Receivable and  DATEDIFF(D,GETDATE(),ContractDate)>0 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A7 FROM SVCHBILL left join SVCACCOUNT on  SVCHBILL.HBILLID =SVCACCOUNT.HBILLID left join SvcOrderCustomer on SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo  where SVCACCOUNT.CREDITDEBITTYPE = 1 "
            strSQL = strSQL & "  AND SVCACCOUNT.INNERFEETYPE <>2 AND SVCACCOUNT.ACCOUNTTYPE<>4  and SvcAccount.OverFlag<>2 and SvcHBill.DeleteFlag <>1   and SvcAccount.ConfirmFlag=1   and (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))>0  " & strAttSQL & " "
            strSQL = strSQL & " GROUP BY SVCHBILL.HBILLID,MTObject.ContractDate)ZL on zl.HBillID =SvcHBill.HBillID"
            'group by所有部门
            strSQL = strSQL & "  left join MTSection on MTSection.SectionNo =SvcHBill.OPSessionNo  "
            ' These MTSection checks drop any bill whose OPSessionNo has no valid, undeleted
            ' section, despite the LEFT JOIN.
            strSQL = strSQL & "  where SvcHBill.HBillID>0 and MTSection.DeleteFlag <>1 and MTSection.ValidFlag=1 and SvcHBill.DeleteFlag <>1  " & strAttSQL & " "
            strSQL = strSQL & " group by SectionNameC,MTSection.SectionNo "

            recItem = G_objService.DB_ExecSelectSQL(strSQL, False)
            '获取合计信息
            QUERYHTD = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If QUERYHTD.Rows.Count > 0 Then
                ' Slots 0-7 accumulate columns 2, 3, 4, 5, 7, 9, 11 and 13; the share columns are
                ' recomputed rather than summed.
                Dim TotalFeeAMT(7) As Decimal
                For I = 0 To QUERYHTD.Rows.Count - 1
                    TotalFeeAMT(0) += Convert.ToDouble(QUERYHTD.Rows(I).Item(2))
                    TotalFeeAMT(1) += Convert.ToDouble(QUERYHTD.Rows(I).Item(3))
                    TotalFeeAMT(2) += Convert.ToDouble(QUERYHTD.Rows(I).Item(4))
                    TotalFeeAMT(3) += Convert.ToDouble(QUERYHTD.Rows(I).Item(5))
                    TotalFeeAMT(4) += Convert.ToDouble(QUERYHTD.Rows(I).Item(7))
                    TotalFeeAMT(5) += Convert.ToDouble(QUERYHTD.Rows(I).Item(9))
                    TotalFeeAMT(6) += Convert.ToDouble(QUERYHTD.Rows(I).Item(11))
                    TotalFeeAMT(7) += Convert.ToDouble(QUERYHTD.Rows(I).Item(13))
                Next
                Dim RW1 As DataRow
                RW1 = QUERYHTD.NewRow()
                RW1(0) = "合计："
                RW1(1) = "："
                RW1(2) = TotalFeeAMT(0)
                RW1(3) = TotalFeeAMT(1)
                RW1(4) = TotalFeeAMT(2)
                RW1(5) = TotalFeeAMT(3)
                ' A totals share is a bucket sum over the grand A6, not a sum of row shares:
                ' 250/1000 and 1500/3000 give 1750/4000*100 = 43.75. A zero grand total makes this
                ' Decimal division throw.
                RW1(6) = Format(TotalFeeAMT(3) / TotalFeeAMT(1) * 100, "0.00")
                RW1(7) = TotalFeeAMT(4)
                RW1(8) = Format(TotalFeeAMT(4) / TotalFeeAMT(1) * 100, "0.00")
                RW1(9) = TotalFeeAMT(5)
                RW1(10) = Format(TotalFeeAMT(5) / TotalFeeAMT(1) * 100, "0.00")
                RW1(11) = TotalFeeAMT(6)
                RW1(12) = Format(TotalFeeAMT(6) / TotalFeeAMT(1) * 100, "0.00")
                RW1(13) = TotalFeeAMT(7)
                RW1(14) = Format(TotalFeeAMT(7) / TotalFeeAMT(1) * 100, "0.00")
                QUERYHTD.Rows.Add(RW1)
                CtlListViewMy1.SetData(QUERYHTD, True)
            Else
                ' With no section rows, the list is stopped and no totals row is built.
                CtlListViewMy1.Running = False
            End If
        End If
        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
