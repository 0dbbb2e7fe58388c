' Builds a monthly transport cost, revenue and profit report and shows it in a list view control.
' On the first request Page_Load only sets the column captions and stops the list. On postbacks it
' joins the query-string filter and the query control's filter onto one SQL statement, runs it
' through the page service, adds a totals row and binds the table. Cost and revenue come from the
' same account rows, split by CreditDebitType 0 and 1, and grouped by month, carrier, fee type and
' customer.
Imports AWClass
Imports AWComFun
Imports ObneNiaPara
Imports System.Web
Imports System.Web.Services
Imports Newtonsoft.Json.JsonConvert
''' <summary>
''' 月运输成本报表
''' </summary>
Public Class TMSFeeProfit
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Comma-separated column captions, each followed by a bracketed setting; rebuilt on every
    ''' load.
    ''' </summary>
    Dim strCaption As String
    Protected JsonString As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strQrySQL As String
        Dim intQueryIdx As Integer
        Dim dsT As DataTable
        Dim rowSum As DataRow '总计值
        Dim Values(6) As Decimal
        Dim i As Integer
        Dim strSQL As String

        ' AttSQL is raw SQL text placed after the WHERE clause's 1=1, so it must begin with a
        ' connective such as And.
        strQrySQL = Me.G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        intQueryIdx = Me.G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        ' A QueryIndex of 0 or less leaves the query control's own index in place.
        If intQueryIdx > 0 Then
            CtlQuery1.QryIdx = intQueryIdx
        End If

        CtlListViewMy1.DoNewUpdate = 936

        '按行写Caption文字，排序顺序与数据行一致
        strCaption = "年-月份[1500/0]"
        strCaption = strCaption & ",运输公司[3500/0]"
        strCaption = strCaption & ",费用名称[1500/0]"
        strCaption = strCaption & ",成本含税金额[2500/0]"
        strCaption = strCaption & ",成本不含税金额[2500/0]"
        strCaption = strCaption & ",客户名称[3500/0]"
        strCaption = strCaption & ",费用名称[1500/0]"
        strCaption = strCaption & ",收入含税金额[2500/0]"
        strCaption = strCaption & ",收入不含税金额[2500/0]"
        strCaption = strCaption & ",利润含税金额[2500/0]"
        strCaption = strCaption & ",利润不含税金额[2500/0]"
        strCaption = strCaption & ",毛利率[1500/0]"

        ' First load shows only the captions, with the list stopped; no query runs until a
        ' postback.
        If Page.IsPostBack = False Then
            CtlListViewMy1.Running = False
            CtlListViewMy1.CaptionString = strCaption
            Exit Sub
        End If

        ' The query control's condition text is appended after the query-string condition, so both
        ' filters apply together.
        If CtlQuery1.GetQrySQL.Length > 0 Then
            strQrySQL = strQrySQL & CtlQuery1.GetQrySQL
        End If

        dsT = Nothing
        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select "
        ' The month key is text without zero padding, and Order By sorts this text, so within one
        ' year the order runs Y-1, Y-10, Y-11, Y-12, Y-2.
        strSQL = strSQL & vbCrLf & vbTab & "CONVERT(varchar(50),year(CarActArrDate))+'-'+CONVERT(varchar(50), month(CarActArrDate))"
        strSQL = strSQL & vbCrLf & vbTab & ",TruckCarrierNo.ObjectNameC"
        strSQL = strSQL & vbCrLf & vbTab & ",MTFeeType.FeeTypeNameC"
        ' Result columns 3 and 4 sum rows with CreditDebitType 0 as cost, once from TotalFeeAmount
        ' and once from TotalTaxAmount; rows of any other type contribute 0.
        strSQL = strSQL & vbCrLf & vbTab & ",SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalFeeAmount Else 0 End ) As '成本金额'"
        strSQL = strSQL & vbCrLf & vbTab & ",SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalTaxAmount Else 0 End ) As '成本不含税金额'"
        ' Adds only whitespace; the select list continues with column 5.
        strSQL = strSQL & vbCrLf & vbTab
        strSQL = strSQL & vbCrLf & vbTab & ",CustomerNo.ObjectNameC"
        strSQL = strSQL & vbCrLf & vbTab & ",MTFeeType.FeeTypeNameC"
        ' Columns 7 and 8 sum CreditDebitType 1 rows the same way, so a group's cost and revenue
        ' land on the same result row.
        strSQL = strSQL & vbCrLf & vbTab & ",SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalFeeAmount Else 0 End ) As '收入金额'"
        strSQL = strSQL & vbCrLf & vbTab & ",SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End ) As '收入不含税金额'"
        strSQL = strSQL & vbCrLf & vbTab
        ' Profit is revenue minus cost for each amount kind; for example, revenue 1000 and cost
        ' 800 give 200.
        strSQL = strSQL & vbCrLf & vbTab & ",SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalFeeAmount Else 0 End ) - SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalFeeAmount Else 0 End ) As '利润含税金额'"
        strSQL = strSQL & vbCrLf & vbTab & ",SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End ) - SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalTaxAmount Else 0 End ) As '利润不含税金额/毛利'"
        ' Column 11 divides the TotalTaxAmount profit by the TotalTaxAmount revenue and yields 0
        ' when that revenue is 0; a profit of 200 on revenue of 1000 gives 0.2000 in
        ' decimal(18,4).
        strSQL = strSQL & vbCrLf & vbTab & ",convert(decimal(18,4),Case When "
        strSQL = strSQL & vbCrLf & vbTab & vbTab & "SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End )=0 Then 0 "
        strSQL = strSQL & vbCrLf & vbTab & "Else "
        strSQL = strSQL & vbCrLf & vbTab & vbTab & "(SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End ) - SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalTaxAmount Else 0 End )) / (SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End )) End) As '毛利率'"
        strSQL = strSQL & vbCrLf & "From"
        'Truck Main
        'Trk Car Bill
        strSQL = strSQL & vbCrLf & vbTab & "TrkCarBill Inner Join TrkTransBill On TrkCarBill.TrkCarBillID = TrkTransBill.TrkCarBillID"
        'OrderBillID
        strSQL = strSQL & vbCrLf & vbTab & "Inner Join SvcOrderBill On TrkTransBill.OrderBillID = SvcOrderBill.OrderBillID"
        ' Only order bills of inner type 182 are reported; for an inner join, a filter in the join
        ' condition has the same effect as one in WHERE.
        strSQL = strSQL & vbCrLf & vbTab & "And SvcOrderBill.OBLInnerType=" & 182
        'Account Fee
        strSQL = strSQL & vbCrLf & vbTab & "Inner Join SvcAccount On SvcOrderBill.OrderBillID = SvcAccount.OrderBillID"
        'Order Fee
        strSQL = strSQL & vbCrLf & vbTab & "Inner Join SvcOrderFee On SvcAccount.AccountID = SvcOrderFee.AccountID"
        ' The sums run over joined rows, so an account's amounts are added once for each
        ' SvcOrderFee row that matches both its AccountID and its order bill.
        strSQL = strSQL & vbCrLf & vbTab & "And SvcOrderFee.OrderBillID = SvcOrderBill.OrderBillID"
        ' Inner joins to the carrier and customer master rows drop any record whose code has no
        ' MTObject match.
        strSQL = strSQL & vbCrLf & vbTab & "Inner Join MTObject As TruckCarrierNo On TrkCarBill.TruckCarrierNo = TruckCarrierNo.ObjectNo"
        strSQL = strSQL & vbCrLf & vbTab & "Inner Join MTFeeType On SvcAccount.FeeTypeNo = MTFeeType.FeeTypeNo"
        strSQL = strSQL & vbCrLf & vbTab & "Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
        strSQL = strSQL & vbCrLf & vbTab & "Inner Join MTObject As CustomerNo On SvcOrderCustomer.CustomerNo = CustomerNo.ObjectNo"
        strSQL = strSQL & vbCrLf & "Where"
        ' 1=1 keeps the WHERE clause valid when strQrySQL is empty.
        strSQL = strSQL & vbCrLf & vbTab & " 1=1 " & strQrySQL
        strSQL = strSQL & vbCrLf & vbTab & " "
        ' The group keys match the select columns that are not aggregated; the fee type name is
        ' selected twice, as columns 2 and 6, from a single key.
        strSQL = strSQL & vbCrLf & "Group by "
        strSQL = strSQL & vbCrLf & vbTab & "TruckCarrierNo.ObjectNameC"
        strSQL = strSQL & vbCrLf & vbTab & ",MTFeeType.FeeTypeNameC"
        strSQL = strSQL & vbCrLf & vbTab & ",CustomerNo.ObjectNameC"
        strSQL = strSQL & vbCrLf & vbTab & ",CONVERT(varchar(50),year(CarActArrDate))+'-'+CONVERT(varchar(50), month(CarActArrDate))"
        strSQL = strSQL & vbCrLf & "Order By "
        strSQL = strSQL & vbCrLf & vbTab & "CONVERT(varchar(50),year(CarActArrDate))+'-'+CONVERT(varchar(50), month(CarActArrDate)),TruckCarrierNo.ObjectNameC"
        strSQL = strSQL & vbCrLf & ""
        strSQL = strSQL & vbCrLf & ""
        ' The result columns follow the select order, and the index-based totals below depend on
        ' that order.
        dsT = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dsT.Rows.Count > 0 Then
            ' Values(0) to Values(6) hold running totals for result columns 3, 4, 7, 8, 9, 10 and
            ' 11.
            For i = 0 To 6
                Values(i) = 0
            Next
            For i = 0 To dsT.Rows.Count - 1
                ' Each cell is added as an Object through late-bound conversion to Decimal. The
                ' loop finishes before the totals row is added, so that row never counts itself.
                Values(0) = Values(0) + dsT.Rows(i).Item(3)
                Values(1) = Values(1) + dsT.Rows(i).Item(4)
                Values(2) = Values(2) + dsT.Rows(i).Item(7)
                Values(3) = Values(3) + dsT.Rows(i).Item(8)
                Values(4) = Values(4) + dsT.Rows(i).Item(9)
                Values(5) = Values(5) + dsT.Rows(i).Item(10)
                Values(6) = Values(6) + dsT.Rows(i).Item(11)
            Next
            rowSum = dsT.NewRow
            ' Text columns of the totals row get a label or blanks; numeric columns take the
            ' summed values.
            rowSum.Item(0) = "合计："
            rowSum.Item(1) = "："
            rowSum.Item(2) = ""
            rowSum.Item(3) = Values(0)
            rowSum.Item(4) = Values(1)
            rowSum.Item(5) = ""
            rowSum.Item(6) = ""
            rowSum.Item(7) = Values(2)
            rowSum.Item(8) = Values(3)
            rowSum.Item(9) = Values(4)
            rowSum.Item(10) = Values(5)
            ' Total margin is recomputed from the summed profit and revenue, not from the row
            ' margins. Rows with revenue/profit of 100/50 and 900/90 give 140/1000 = 0.14, and a
            ' zero revenue total gives 0, matching the SQL rule.
            rowSum.Item(11) = If(Values(3) = 0, 0D, Math.Round(Values(5) / Values(3), 4))

            dsT.Rows.Add(rowSum)
            CtlListViewMy1.SetData(dsT, False)
        Else
            ' With no rows, the list is stopped, so no lone totals row is shown.
            CtlListViewMy1.Running = False
        End If
        ' Captions are set after binding on every postback.
        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
