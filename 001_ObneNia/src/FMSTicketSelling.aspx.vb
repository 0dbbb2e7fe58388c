' Builds a summary grid of house bills per transport mode and import/export type. For each group
' it counts invoiced, open and settled bills and sums the receivable and payable amounts. The
' query runs only on a postback, after the query-string filter is merged with the query control's
' filter. A total row is then appended and the table goes to the list view; on the first load the
' list view is switched off. Captions are set on every request.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Data
Imports System.Data.SqlClient 'Must added
Imports ADODB

Partial Public Class FMSTicketSelling
Inherits WelraVio.SysPageBase

    Dim strCaption As String 'ListView Header
    ''' <summary>
    ''' Set on postback to the mode part of a mode/type pair found in the results; it stays empty on
    ''' the first load or when no listed pair appears.
    ''' </summary>
    Protected JsonString As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' AttSQL is pasted after existing conditions in four WHERE clauses, so it must start with
        ' a connector such as AND and name only columns visible in every one of them.
        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim iQueryIndex As Integer = CInt(G_objService.SB_MyVal(Request.QueryString("QueryIndex")))

        ' Only a positive index overrides the query control's selection; zero or a negative value
        ' leaves it as it is.
        If iQueryIndex > 0 Then
            CtlQuery1.QryIdx = iQueryIndex
        End If

        CtlListViewMy1.DoNewUpdate = 936

        ' One heading per selected column, in the same order, twelve in all; a column added to the
        ' query needs a matching entry here.
        strCaption = "海空运[1000/0],进出口[1000/0],总票数[1500/1],已开票[1200/1]," _
        + "未销[1200/1],已销[1200/1]," _
       + "已开票应收[1400/1],未销应收[1400/1],已销应收[1400/1]," _
       + "已开票应付[1400/1],未销应付[1400/1],已销应付[1400/1]"

        If Page.IsPostBack = True Then
            Dim rData As DataTable

            If CtlQuery1.GetQrySQL.Length > 0 Then
                strAttSQL += CtlQuery1.GetQrySQL
            End If

            rData = New DataTable

            ' Subquery a keeps only confirmed, invoiced accounts, and an account counts as open
            ' when its fee minus its summed OverFee is above zero. YKP flags a bill that has any
            ' such account, cut is 1 when all of them are open, and cut1 is 1 when at least one is
            ' not. Bills with no match in a join as NULL and add nothing to these sums.
            Dim strSQL As String = "select (case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ),(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end),COUNT(ImExType),sum(YKP),SUM(cut),SUM(cut1)"
            strSQL += "  ,Convert(decimal(18,2),sum(dbo.Fun_FMSGetHBLMoney(SvcHBill.HBillID,1,1))),Convert(decimal(18,2),sum(wx)),Convert(decimal(18,2),sum(yx)),Convert(decimal(18,2),sum(dbo.Fun_FMSGetHBLMoney(SvcHBill.HBillID,0,1))),Convert(decimal(18,2),sum(wx1)),Convert(decimal(18,2),sum(yx1)) from SvcHBill left join " _
            + "(select SvcHBill.HBillID,(case when SUM(cut)=SUM(a) then 1 else 0 end)cut,(case when SUM(cut)<>SUM(a) then 1 else 0 end)cut1,(case when isnull(sum(case when svcaccount.InvoID >0 then 1 else 0 end),0) >0 then 1 else 0 end)YKP from svchbill left join svcaccount on svcaccount.HBillID =svchbill.HBillID " _
            + "left join (select SvcAccount.accountid,1 a,(case when (SvcAccount.TotalFeeAmount-SUM(isNull(SysAccOverLog.OverFee,0)))>0 then  1 else 0 end) cut from svchbill" _
            + "   left join SvcAccount on  SvcHBill.HBillID =SvcAccount.HBillID left join SysAccOverLog on SysAccOverLog.AccountID =SvcAccount.AccountID  where SvcAccount.InvoID>0 and SvcAccount.ConfirmFlag=1 group by SvcAccount.accountid,SvcAccount.TotalFeeAmount)b on b.AccountID=SvcAccount.AccountID where  SvcAccount.InvoID>0 and SvcAccount.ConfirmFlag=1 " + strAttSQL + "" _
            + "   group by  SvcHBill.HBillID)a on a.HBillID =SvcHBill.HBillID "

            ' Subquery x sums CreditDebitType 1 lines for the receivable headings. A positive
            ' balance goes to wx, otherwise the OverFee total goes to yx, both multiplied by
            ' ExchangeRate, or by 1 when the rate is not positive. For example, fee 100 with
            ' OverFee 30 and 20 at rate 0 gives wx 50 and yx 0; with OverFee totalling 100 it
            ' gives wx 0 and yx 100.
            strSQL += " left join (select SvcHBill.hbillid, SUM(wx)wx,SUM(yx)yx from svchbill right join (select SVCHBILL.hbilliD,(case when (SvcAccount.TotalFeeAmount-SUM(ISNULL(sysaccoverlog.overfee,0)))>0 then (SvcAccount.TotalFeeAmount-SUM(ISNULL(sysaccoverlog.overfee,0)))*(case  when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end)  else 0 end) wx," _
            + " (case when (SvcAccount.TotalFeeAmount-SUM(ISNULL(sysaccoverlog.overfee,0)))<=0 then SUM(ISNULL(sysaccoverlog.overfee,0))*(case  when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end)yx from SvcHBill left join SvcAccount on SvcAccount.HBillID =SvcHBill.HBillID" _
            + "  LEFt join SysAccOverLog on SysAccOverLog.AccountID =SvcAccount.accountid where SvcAccount.ConfirmFlag=1 and InvoID>0  and SvcAccount.CreditDebitType=1 group by SVCHBILL.hbilliD,SvcAccount.AccountID,SvcAccount.TotalFeeAmount,SvcAccount.ExchangeRate)a on A.HBillID =SvcHBill.HBillID " + strAttSQL + " group by SvcHBill.HBillID)x on x.HBillID =SvcHBill.HBillID"

            ' Same as x but for CreditDebitType 0, whose sums wx1 and yx1 fill the payable
            ' headings.
            strSQL += " left join (select SvcHBill.hbillid, SUM(wx)wx1,SUM(yx)yx1 from svchbill right join (select SVCHBILL.hbilliD,(case when (SvcAccount.TotalFeeAmount-SUM(ISNULL(sysaccoverlog.overfee,0)))>0 then (SvcAccount.TotalFeeAmount-SUM(ISNULL(sysaccoverlog.overfee,0)))*(case  when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end)  else 0 end) wx," _
            + " (case when (SvcAccount.TotalFeeAmount-SUM(ISNULL(sysaccoverlog.overfee,0)))<=0 then SUM(ISNULL(sysaccoverlog.overfee,0))*(case  when SvcAccount.ExchangeRate>0 then SvcAccount.ExchangeRate else 1 end) else 0 end)yx from SvcHBill left join SvcAccount on SvcAccount.HBillID =SvcHBill.HBillID" _
            + " LEFt join SysAccOverLog on SysAccOverLog.AccountID =SvcAccount.accountid where SvcAccount.ConfirmFlag=1 and InvoID>0  and SvcAccount.CreditDebitType=0 group by SVCHBILL.hbilliD,SvcAccount.AccountID,SvcAccount.TotalFeeAmount,SvcAccount.ExchangeRate)a on A.HBillID =SvcHBill.HBillID " + strAttSQL + " group by SvcHBill.HBillID)x1 on x1.HBillID =SvcHBill.HBillID"

            ' Bills with AirSeaType -1 and deleted bills are dropped, and the extra filter applies
            ' to the outer rows here as well.
            strSQL += " where SvcHBill.HBillID>0   and AirSeaType<>-1 and SvcHBill.DeleteFlag=0 " + strAttSQL

            strSQL += "  group by SvcHBill.AirSeaType,SvcHBill.ImExType order by AirSeaType,ImExType"

            rData = G_objService.DB_ExecSelectSQLTable(strSQL, False)

            Dim strImImEx As String = "海运-出口/海运-进口/空运-进口/空运-出口/跨流程-单项报关/跨流程-单项仓储/跨流程-单项内贸"
            Dim mList = strImImEx.Split("/"c).ToList
            ' Pairs are checked in list order and each one found overwrites JsonString, so the
            ' last found pair wins. For example, with rows for 海运-出口 and 空运-进口 it ends as 空运. This
            ' runs before the total row exists.
            mList.ForEach(Sub(s) If rData.AsEnumerable.Select(Function(a) G_objService.SB_MyTrim(a(0)) & "-" & G_objService.SB_MyTrim(a(1))).Contains(s) Then JsonString = s.Split("-"c)(0))

            ' Columns 2 to 11 are summed into a total row; the label goes in column 0, column 1
            ' stays blank, and the row becomes the last row of the grid.
            If rData.Rows.Count > 0 Then
                Dim rTotal = rData.NewRow
                rTotal(0) = "Total:"
                rTotal(1) = ""
                rTotal(2) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(2)))
                rTotal(3) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(3)))
                rTotal(4) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(4)))
                rTotal(5) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(5)))
                rTotal(6) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(6)))
                rTotal(7) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(7)))
                rTotal(8) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(8)))
                rTotal(9) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(9)))
                rTotal(10) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(10)))
                rTotal(11) = rData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(11)))
                rData.Rows.Add(rTotal)
                CtlListViewMy1.SetData(rData, True)
            Else
                ' An empty result stops the list view rather than showing a lone total row.
                CtlListViewMy1.Running = False
            End If

        Else
            CtlListViewMy1.Running = False
        End If


        CtlListViewMy1.CaptionString = strCaption

    End Sub
End Class
