' Lists one customer's open receivables aged into five buckets, with one row per job number and
' operating section and a total row at the end. The customer comes from MainKey and is added to
' the filter on every request, but the query runs only on a postback. On the first load the list
' view is switched off instead.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Data
Imports System.Data.SqlClient 'Must added
Imports ADODB

Partial Public Class FMSYWZLMX
Inherits WelraVio.SysPageBase

    Dim strCaption As String 'ListView Header
    Protected JsonString As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim iQueryIndex As Integer = CInt(G_objService.SB_MyVal(Request.QueryString("QueryIndex")))
        Dim mainky = G_objService.SB_MyTrim(Request.QueryString("MainKey"))
        ' Single quotes are doubled so the customer number stays inside its SQL literal. The
        ' filter then applies both inside the aging subquery and to the outer bills.
        strAttSQL += " and SvcOrderCustomer.CustomerNo='" & Replace(mainky, "'", "''") & "'"

        CtlListViewMy1.DoNewUpdate = 288

        ' Seven headings that match the seven selected columns: the section, the job number, then
        ' the five aging buckets.
        strCaption = "业务部门[2000/0],JOBNO[2500/0],账龄<=30[1800/1]," _
       + "账龄>30and账龄<=60[2100/1]," _
       + "账龄>60and账龄<=90[2100/1]," _
        + "账龄>90and账龄<=120[2100/1]," _
        + "账龄>120[1000/1]"

        If Page.IsPostBack = True Then
            Dim rData As DataTable = New DataTable

            Dim strSQL As String = "select  MTSection.SectionNameC, SvcHBill.MasterCode, Convert(decimal(18,2),isnull(SUM(A1),0)) a, Convert(decimal(18,2),isnull(SUM(A2),0)),Convert(decimal(18,2),isnull(SUM(A3),0)),Convert(decimal(18,2),isnull(SUM(A4),0)),Convert(decimal(18,2),isnull(SUM(A5),0)) from SvcHBill left join SvcOrderCustomer on  SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID   "
            ' Each open line, its fee minus OverFeeAmount with nulls read as 0, lands in exactly
            ' one bucket by RECEIVABLE. Upper bounds are inclusive, so 30 goes to A1 and 60 to A2.
            ' For example, RECEIVABLE 45 with fee 500 and OverFeeAmount 200 puts 300 in A2.
            ' Negative values fall in A1, and a NULL RECEIVABLE matches no bucket.
            strSQL += " left join (SELECT SVCHBILL.HBILLID,(case when SVCACCOUNT.RECEIVABLE<=30 then(isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end) A1,(case when SVCACCOUNT.RECEIVABLE<=60 and SVCACCOUNT.RECEIVABLE>30  then(isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end) A2,(case when SVCACCOUNT.RECEIVABLE<=90 and SVCACCOUNT.RECEIVABLE>60then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end) A3,  "
            strSQL += "  (case when SVCACCOUNT.RECEIVABLE<=120 and SVCACCOUNT.RECEIVABLE>90 then(isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end) A4,(case when SVCACCOUNT.RECEIVABLE>120 then(isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end) A5  "
            ' Only CreditDebitType 1 lines with OverFlag 0 on undeleted bills are aged, excluding
            ' InnerFeeType 2 and AccountType 4.
            strSQL += "  from  SVCHBILL left join SVCACCOUNT on  SVCHBILL.HBILLID =SVCACCOUNT.HBILLID left join svcordercustomer on svcordercustomer.ordercustomerID =svchbill.ordercustomerID  where SVCACCOUNT.CREDITDEBITTYPE = 1 And SVCACCOUNT.OVERFLAG = 0  AND SVCACCOUNT.INNERFEETYPE <>2 AND SVCACCOUNT.ACCOUNTTYPE<>4 and SvcHBill.DeleteFlag <>1    " + strAttSQL + " "
            strSQL += " )ZL on zl.HBillID =SvcHBill.HBillID"

            strSQL += "  left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo  left join MTSection on MTSection.SectionNo=SvcHBill.OPSessionNo "
            ' Bills with no qualifying lines still appear, because isnull turns their empty sums
            ' into 0.
            strSQL += "  where SvcHBill.HBillID>0 and SvcHBill.DeleteFlag <>1 " + strAttSQL + " "
            strSQL += " group by SvcHBill.MasterCode,MTSection.SectionNameC "

            Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)

            rData = G_objService.DB_ExecSelectSQLTable(strSQL, False)

            If rData.Rows.Count > 0 Then
                Dim rTotal = rData.NewRow
                ' The buckets in columns 2 to 6 are totalled into a row labelled 合计 (total).
                rTotal(0) = "合计："
                rTotal(1) = ""
                rTotal(2) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(2)))
                rTotal(3) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(3)))
                rTotal(4) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(4)))
                rTotal(5) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(5)))
                rTotal(6) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(6)))
                rData.Rows.Add(rTotal)
                CtlListViewMy1.SetData(rData, True)
            Else
                CtlListViewMy1.Running = False
            End If

        Else
            CtlListViewMy1.Running = False
        End If

        CtlListViewMy1.CaptionString = strCaption
    End Sub
End Class
