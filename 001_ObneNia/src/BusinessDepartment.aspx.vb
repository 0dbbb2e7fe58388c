' Builds a per-department shipment and fee summary report. The first request only sets up an idle
' list view. On postback, the query-string filter and the query control's SQL are joined into one
' WHERE fragment, and an aggregate query grouped by section name is run. A grand-total row is
' appended before the table is handed to CtlListViewMy1. The caption string is assigned on every
' request, and its header order has to match the SELECT column order.
Imports System.Web.UI
Imports System.Web.UI.WebControls


Public Class BusinessDepartment
    Inherits WelraVio.SysPageBase
    Dim strCaption As String
    Protected JsonString As String = ""
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The fragment is pasted after "Where 1=1 ", so any condition it carries has to begin with
        ' a connector such as AND.
        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim iQueryIdx As Integer = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        ' Only a positive index overrides the query control's own selection.
        If iQueryIdx > 0 Then CtlQuery1.QryIdx = iQueryIdx

        Me.CtlListViewMy1.DoNewUpdate = 936
        ' The 23 headers map one-to-one onto the 23 SELECT columns by position. Reordering either
        ' side without the other mislabels the grid.
        strCaption = "业务部门[1800/0]" & _
         ",票数[1500/0]" &
         ",加急票数[1500/0]" &
         ",危险品票数[1500/0]" &
         ",件数[1800/0]" &
         ",重量[1800/0]" &
         ",体积[1800/0]" &
         ",正常票数[1500/0]" &
         ",零担票数[1500/0]" &
         ",包车票数[1500/0]" &
         ",保温车票数[1500/0]" &
         ",普货件数[1800/0]" &
         ",普货重量[1800/0]" &
         ",普货体积[1800/0]" &
         ",危险品件数[1800/0]" &
         ",危险品重量[1800/0]" &
         ",危险品体积[1800/0]" &
         ",运费[2000/0]" &
         ",加急费[2000/0]" &
         ",其他费用[2000/0]" &
         ",应收[2000/0]" &
         ",已签收票数[1300/0]" &
         ",未签收票数[1300/0]"
        ' Data is built only on postback, so the first view stays empty until a query is
        ' submitted.
        If Not Page.IsPostBack Then
            Me.CtlListViewMy1.Running = False
        Else
            ' The query control's conditions go after the query-string filter, and the whole
            ' string is appended as one block.
            If CtlQuery1.GetQrySQL.Length > 0 Then strAttSQL = strAttSQL & CtlQuery1.GetQrySQL

            Dim dt As New DataTable
            Dim strSQL As String

            strSQL = ""
            strSQL = strSQL & "SELECT "
            strSQL = strSQL & "	SECTIONNO.SECTIONNAMEC,"
            strSQL = strSQL & "	COUNT(SVCORDERBILL.ORDERBILLID),"
            ' Each CASE sums 1 or 0 per joined row, so these columns are counts and are never NULL
            ' for a non-empty group.
            strSQL = strSQL & "	SUM(CASE WHEN SINGLETYPE =2  THEN 1 ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN SUBPAYMODETYPE =2  THEN 1 ELSE 0 END),"
            strSQL = strSQL & "	SUM(QUANTITYCOUNT),SUM(WEIGHTCOUNT),SUM(VOLUMNCOUNT),"
            strSQL = strSQL & "	SUM(CASE WHEN VANTYPE =0  THEN 1 ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN VANTYPE =1  THEN 1 ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN VANTYPE =4  THEN 1 ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN VANTYPE =2  THEN 1 ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN SUBPAYMODETYPE =1  THEN QUANTITYCOUNT ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN SUBPAYMODETYPE =1  THEN WEIGHTCOUNT ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN SUBPAYMODETYPE =1  THEN VOLUMNCOUNT ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN SUBPAYMODETYPE =2  THEN QUANTITYCOUNT ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN SUBPAYMODETYPE =2  THEN WEIGHTCOUNT ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN SUBPAYMODETYPE =2  THEN VOLUMNCOUNT ELSE 0 END),"
            strSQL = strSQL & "	SUM(YFEE),SUM(JFEE),SUM(OFEE),SUM(RECEIVABLE),"
            ' A row with status below 200, or with a NULL status, falls into the ELSE of one of
            ' these two columns. Together they therefore cover every joined row.
            strSQL = strSQL & "	SUM(CASE WHEN STATUSORDERBILLTYPE>=200  THEN 1 ELSE 0 END),"
            strSQL = strSQL & "	SUM(CASE WHEN STATUSORDERBILLTYPE>=200  THEN 0 ELSE 1 END) "
            strSQL = strSQL & "FROM "
            strSQL = strSQL & "	SVCORDERBILL"
            strSQL = strSQL & "	INNER JOIN SVCORDERCUSTOMER ON SVCORDERBILL.ORDERCUSTOMERID=SVCORDERCUSTOMER.ORDERCUSTOMERID "
            ' Because this predicate sits in the inner join, bills whose join row does not have
            ' OBLINNERTYPE=182 are excluded entirely.
            strSQL = strSQL & "	AND OBLINNERTYPE=182 "
            strSQL = strSQL & "	INNER JOIN SVCORDERQUANTITY ON SVCORDERQUANTITY.ORDERQUANTITYID=SVCORDERBILL.ORDERQUANTITYID"
            strSQL = strSQL & "	INNER JOIN SVCORDERSHIPPER ON SVCORDERBILL.ORDERSHIPPERID=SVCORDERSHIPPER.ORDERSHIPPERID"
            ' A LEFT JOIN keeps bills with no matching section. They are grouped together under a
            ' NULL section name.
            strSQL = strSQL & "	LEFT JOIN MTSECTION AS SECTIONNO ON SVCORDERBILL.SECTIONNO=SECTIONNO.SECTIONNO"
            ' Fees are summed per bill inside the derived table before joining. This keeps a bill
            ' with several account lines from being counted several times in the ticket columns.
            ' Bills with no account lines get NULL fee columns.
            strSQL = strSQL & "	LEFT JOIN ("
            strSQL = strSQL & "		SELECT "
            strSQL = strSQL & "			ORDERBILLID,"
            strSQL = strSQL & "			SUM (CASE WHEN MTFEETYPE.FEETYPENO = '386'  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END) AS YFEE,"
            strSQL = strSQL & "			SUM(CASE WHEN MTFEETYPE.FEETYPENO = '397'  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END) AS JFEE,"
            ' Other fees are every amount whose fee type is neither of the two named ones. Because
            ' MTFEETYPE is left-joined, lines with no matching fee type also land here.
            strSQL = strSQL & "			SUM(CASE WHEN MTFEETYPE.FEETYPENO = '397'  THEN 0 " &
                              " WHEN MTFEETYPE.FEETYPENO = '386'  THEN 0 " &
                              " ELSE SVCACCOUNT.TOTALFEEAMOUNT END) AS OFEE,"
            strSQL = strSQL & "			SUM(CASE WHEN SVCACCOUNT.CREDITDEBITTYPE=1 THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END) AS RECEIVABLE "
            strSQL = strSQL & "		FROM "
            strSQL = strSQL & "			SVCACCOUNT "
            strSQL = strSQL & "			LEFT JOIN MTFEETYPE ON SVCACCOUNT.FEETYPENO=MTFEETYPE.FEETYPENO  "
            strSQL = strSQL & "			GROUP BY ORDERBILLID) AS A ON A.ORDERBILLID=SVCORDERBILL.ORDERBILLID "
            strSQL = strSQL & "Where 1=1 " & strAttSQL

            ' GROUP BY comes after the appended filter, so the filter must not contain its own
            ' GROUP BY.
            strSQL = strSQL & "GROUP BY SECTIONNO.SECTIONNAMEC"

            dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)

            If dt.Rows.Count > 0 Then
                ' SumRow(k) accumulates result column k+2 for k from 0 to 20. SumRow(21) holds
                ' column 1, the bill count.
                Dim SumRow(21) As Decimal
                For i As Integer = 0 To dt.Rows.Count - 1
                    SumRow(0) += CDbl(dt.Rows(i)(2))
                    SumRow(1) += CDbl(dt.Rows(i)(3))
                    ' Plain sums of quantities and fees can be NULL, so they go through SB_MyVal.
                    ' The 1/0 counts are read with CDbl.
                    SumRow(2) += G_objService.SB_MyVal(dt.Rows(i)(4))
                    SumRow(3) += G_objService.SB_MyVal(dt.Rows(i)(5))
                    SumRow(4) += G_objService.SB_MyVal(dt.Rows(i)(6))
                    SumRow(5) += CDbl(dt.Rows(i)(7))
                    SumRow(6) += CDbl(dt.Rows(i)(8))
                    SumRow(7) += CDbl(dt.Rows(i)(9))
                    SumRow(8) += CDbl(dt.Rows(i)(10))
                    SumRow(9) += G_objService.SB_MyVal(dt.Rows(i)(11))
                    SumRow(10) += G_objService.SB_MyVal(dt.Rows(i)(12))
                    SumRow(11) += G_objService.SB_MyVal(dt.Rows(i)(13))
                    SumRow(12) += G_objService.SB_MyVal(dt.Rows(i)(14))
                    SumRow(13) += G_objService.SB_MyVal(dt.Rows(i)(15))
                    SumRow(14) += G_objService.SB_MyVal(dt.Rows(i)(16))
                    SumRow(15) += G_objService.SB_MyVal(dt.Rows(i)(17))
                    SumRow(16) += G_objService.SB_MyVal(dt.Rows(i)(18))
                    SumRow(17) += G_objService.SB_MyVal(dt.Rows(i)(19))
                    SumRow(18) += G_objService.SB_MyVal(dt.Rows(i)(20))
                    SumRow(19) += CDbl(dt.Rows(i)(21))
                    SumRow(20) += CDbl(dt.Rows(i)(22))
                    ' For example, two departments with counts 3 and 5 give 8 in the total row's
                    ' column 1.
                    SumRow(21) += CDbl(dt.Rows(i)(1))
                Next
                Dim tRowNew As DataRow
                tRowNew = dt.NewRow
                ' The label occupies the department-name column of the appended total row.
                tRowNew(0) = "合计："
                tRowNew(2) = SumRow(0)
                tRowNew(3) = SumRow(1)
                tRowNew(4) = SumRow(2)
                tRowNew(5) = SumRow(3)
                tRowNew(6) = SumRow(4)
                tRowNew(7) = SumRow(5)
                tRowNew(8) = SumRow(6)
                tRowNew(9) = SumRow(7)
                tRowNew(10) = SumRow(8)
                tRowNew(11) = SumRow(9)
                tRowNew(12) = SumRow(10)
                tRowNew(13) = SumRow(11)
                tRowNew(14) = SumRow(12)
                tRowNew(15) = SumRow(13)
                tRowNew(16) = SumRow(14)
                tRowNew(17) = SumRow(15)
                tRowNew(18) = SumRow(16)
                tRowNew(19) = SumRow(17)
                tRowNew(20) = SumRow(18)
                tRowNew(21) = SumRow(19)
                tRowNew(22) = SumRow(20)
                tRowNew(1) = SumRow(21)

                dt.Rows.Add(tRowNew)
                Me.CtlListViewMy1.SetData(dt, False)
            Else
                ' An empty result leaves the list view idle instead of showing a lone total row.
                Me.CtlListViewMy1.Running = False
            End If
        End If

        Me.CtlListViewMy1.CaptionString = strCaption
    End Sub
End Class
