' Builds an invoicing summary of house bills, grouped by transport mode and by import/export type,
' and shows it in a list control. Page_Load adds the query control's conditions to the AttSQL
' query-string filter and runs one aggregate SQL statement. It then appends a totals row and
' passes the table to CtlListViewMy1. On the first request the list is left idle, so data loads
' only on postback.
Imports System.Data
Imports WelraVio.CustomControls

Public Class FMSNoTicket
    Inherits WelraVio.SysPageBase
    Private strCaption As String
    Protected JsonString As String = "" '此处为Json的字符串

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' AttSQL is added word for word after the fixed WHERE conditions, so it must start with a
        ' connector such as "and".
        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim iQueryIndex As Integer = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))

        ' A missing or zero QueryIndex leaves the query control's own index unchanged.
        If iQueryIndex > 0 Then CtlQuery1.QryIdx = iQueryIndex


        CtlListViewMy1.DoNewUpdate = 936
        strCaption = "海空运[1000/0],进出口[1000/0],JOB单总票数[1500/1],确认未开票[1200/1],确认已开票[1200/1],确认未开票应收金额[1400/1],确认未开票应付金额[1400/1],确认已开票应收金额[1400/1],确认已开票应付金额[1400/1]"


        If Not IsPostBack Then
            CtlListViewMy1.Running = False
        Else

            Dim strSQL As String
            Dim row As DataRow
            Dim strNoTicket As String


            If CtlQuery1.GetQrySQL.Length > 0 Then
                strAttSQL = strAttSQL & CtlQuery1.GetQrySQL
            End If

            Dim m_DataTable As New DataTable

            strSQL = "select (case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ),(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end),COUNT(imextype),SUM(a.WKP),SUM(a.YKP),Convert(decimal(18,2),sum(dbo.Fun_FMSGetHBLMoney(SvcHBill.HBillID,1,1))),Convert(decimal(18,2),sum(dbo.Fun_FMSGetHBLMoney(SvcHBill.HBillID,0,1))),Convert(decimal(18,2),sum(dbo.Fun_FMSGetHBLMoney(SvcHBill.HBillID,1,2))),Convert(decimal(18,2),sum(dbo.Fun_FMSGetHBLMoney(SvcHBill.HBillID,0,2)))"
            ' Subquery a looks only at confirmed accounts: YKP is 1 when any confirmed account of
            ' a bill has InvoID > 0, otherwise WKP is 1. Bills with no confirmed account get NULL
            ' from the left join, which SUM skips, but COUNT still counts them.
            strSQL = strSQL & "from SvcHBill left join (select svchbill.HBillID,(case when isnull(sum(case when svcaccount.InvoID >0 then 1 else 0 end),0) >0 then 1 else 0 end)YKP,(case when isnull(sum(case when svcaccount.InvoID >0 then 1 else 0 end),0) >0 then 0 else 1 end)WKP  from svchbill left join SvcAccount on  SvcHBill.HBillID =SvcAccount.HBillID where SvcAccount.ConfirmFlag=1 group by SvcHBill.HBillID)a "
            strSQL = strSQL & "  on a.HBillID =SvcHBill.HBillID where SvcHBill.HBillID>0   and AirSeaType<>-1 and SvcHBill.DeleteFlag=0 " & strAttSQL & ""
            strSQL = strSQL & "  group by SvcHBill.AirSeaType,SvcHBill.ImExType order by AirSeaType,ImExType"

            m_DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)

            strNoTicket = "海运-出口/海运-进口/空运-进口/空运-出口/跨流程-单项报关/跨流程-单项仓储/跨流程-单项内贸"

            strNoTicket.Split("/").ToList().ForEach(
                Sub(c)

                End Sub)

            ' Example: two groups with bill counts 5 and 3 give 8 in column 2 of the appended
            ' Total row. Each cell goes through SB_MyVal before summing.
            If m_DataTable.Rows.Count > 0 Then
                row = m_DataTable.NewRow
                row(0) = "Total:"
                row(1) = ""
                row(2) = m_DataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r(2)))
                row(3) = m_DataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r(3)))
                row(4) = m_DataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r(4)))
                row(5) = m_DataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r(5)))
                row(6) = m_DataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r(6)))
                row(7) = m_DataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r(7)))
                row(8) = m_DataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r(8)))

                m_DataTable.Rows.Add(row)

                CtlListViewMy1.SetData(m_DataTable, True)
            Else
                ' When no group matches the filter, the list stays idle rather than showing a
                ' totals row on its own.
                CtlListViewMy1.Running = False
            End If
        End If

        ' The caption is set on every request, including the first load. Its entries name the
        ' columns in the same order as the SELECT list.
        CtlListViewMy1.CaptionString = strCaption

    End Sub


End Class
