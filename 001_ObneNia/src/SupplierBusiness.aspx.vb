' Two report pages run grouped SQL aggregate queries over order, carrier-bill and account tables,
' then show the result with an appended totals row in a CtlListViewMy list. Both follow the same
' path on each request. They read an SQL filter fragment from the AttSQL query-string value and a
' QueryIndex selector, and build the caption string. Only on postback do they append the CtlQuery1
' filter and run the query. The first page counts orders per carrier name by status, exception,
' goods and vehicle type; the second splits cost, income, profit and margin by month, carrier, fee
' type and customer. In each page, SELECT column order, caption order and the indexes used for the
' totals row must stay aligned.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic


Imports AWBusiness.CommonService
Imports AWBusiness.WFService
Imports AWBusiness.FTFService
Imports Newtonsoft.Json
Imports AWBusiness.SystemService
Imports System.Web.UI.HtmlControls

''' <summary>
''' Per-carrier shipment summary page: one row per carrier name, fourteen numeric columns, then a
''' totals row.
''' </summary>
Public Class SupplierBusiness
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents CtlQuery1 As Global.WelraVio.CustomControls.CtlQuery

    Protected WithEvents CtlListViewMy1 As Global.WelraVio.CustomControls.CtlListViewMy

    ''' <summary>
    ''' Comma-separated column captions handed to the list control; entries follow SELECT column
    ''' order one for one.
    ''' </summary>
    Dim strCaption As String




    Protected JsonString As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim AttSQL As String

        Dim i As Integer


        ' AttSQL is appended verbatim after the WHERE clause, so it must be empty or begin with a
        ' connective such as AND.
        AttSQL = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        ' i holds the parsed QueryIndex; only a positive value is passed to CtlQuery1. Later, i is
        ' reused as the row index of the totals loop.
        i = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        If (i > 0) Then
            CtlQuery1.QryIdx = i
        End If

        CtlListViewMy1.DoNewUpdate = MO_BusiClass.C_DOC_SuppilerBusinessDetail

        strCaption = "运输公司[1800/0]"
        strCaption = strCaption & ",票数[1300/0]"
        strCaption = strCaption & ",件数[1300/0]"
        strCaption = strCaption & ",重量[1300/0]"
        strCaption = strCaption & ",体积[1300/0]"
        strCaption = strCaption & ",成本[1300/0]"

        strCaption = strCaption & ",已签收票数[1300/0]"
        strCaption = strCaption & ",未签收票数[1300/0]"
        strCaption = strCaption & ",异常票数[1300/0]"

        strCaption = strCaption & ",危险品票数[1300/0]"
        strCaption = strCaption & ",普货票数[1300/0]"

        strCaption = strCaption & ",整车票数[1300/0]"
        strCaption = strCaption & ",零担票数[1300/0]"
        strCaption = strCaption & ",包车票数[1300/0]"
        strCaption = strCaption & ",保温车票数[1300/0]"

        ' On the first request the list is switched off and no query runs; data appears only after
        ' the query form posts back.
        If IsPostBack = False Then
            CtlListViewMy1.Running = False
        Else
            ' The query control's own conditions are appended after the query-string fragment, so
            ' both filters apply together.
            If (CtlQuery1.GetQrySQL.Length > 0) Then
                AttSQL += CtlQuery1.GetQrySQL()

            End If
            Dim dt As DataTable
            Dim strSQL As String
            Dim dr As DataRow
            dt = New DataTable
            ' Column 0 is the carrier name and column 1 counts order rows. Columns 2 to 4 sum
            ' quantity, weight and volume.
            strSQL = "SELECT TRKCARRIER.OBJECTNAMEC,COUNT(SVCORDERBILL.ORDERBILLID),SUM(QUANTITYCOUNT),SUM(WEIGHTCOUNT),SUM(VOLUMNCOUNT),"
            ' Negative COPEWITH totals count as zero. Status >= 200 and status < 200 are
            ' complementary, so columns 6 and 7 add up to column 1 for every carrier.
            strSQL &= " SUM(CASE WHEN COPEWITH>=0 THEN COPEWITH ELSE 0 END),SUM(CASE WHEN STATUSORDERBILLTYPE>=200  THEN 1 ELSE 0 END),SUM(CASE WHEN STATUSORDERBILLTYPE>=200  THEN 0 ELSE 1 END),"
            ' Column 8 adds each order's accident count from the YC subquery, so one order with 3
            ' accident rows adds 3, not 1. Columns 9 and 10 count SUBPAYMODETYPE values 2 and 1.
            strSQL &= " SUM(CASE WHEN YC.SUMYC>0 THEN YC.SUMYC ELSE 0 END ),SUM(CASE WHEN SUBPAYMODETYPE =2  THEN 1 ELSE 0 END),SUM(CASE WHEN SUBPAYMODETYPE =1  THEN 1 ELSE 0 END),"
            ' Columns 11 to 14 count VANTYPE 0, 1, 4 and 2 in that order, matching the last four
            ' captions.
            strSQL &= " SUM(CASE WHEN VANTYPE =0  THEN 1 ELSE 0 END),SUM(CASE WHEN VANTYPE =1  THEN 1 ELSE 0 END),SUM(CASE WHEN VANTYPE =4  THEN 1 ELSE 0 END),SUM(CASE WHEN VANTYPE =2  THEN 1 ELSE 0 END) FROM TRKCARBILL"
            strSQL &= " LEFT JOIN MTOBJECT AS TRKCARRIER ON TRKCARRIER.OBJECTNO =TRKCARBILL.TRUCKCARRIERNO"
            strSQL &= " INNER JOIN TRKTRANSBILL ON TRKTRANSBILL.TRKCARBILLID=TRKCARBILL.TRKCARBILLID"
            strSQL &= " INNER JOIN SVCORDERBILL ON SVCORDERBILL.ORDERBILLID=TRKTRANSBILL.ORDERBILLID"
            strSQL &= " INNER JOIN SVCORDERPORT ON SVCORDERBILL.ORDERPORTID=SVCORDERPORT.ORDERPORTID"
            strSQL &= " INNER JOIN SVCORDERQUANTITY ON SVCORDERQUANTITY.ORDERQUANTITYID=SVCORDERBILL.ORDERQUANTITYID"
            ' Accidents are pre-grouped per order so the LEFT JOIN adds at most one row per order
            ' and does not multiply the sums.
            strSQL &= " LEFT JOIN (SELECT ORDERBILLID,COUNT(ORDERBILLID) AS SUMYC  FROM TRKACCIDENT   GROUP BY ORDERBILLID) AS YC ON YC.ORDERBILLID=SVCORDERBILL.ORDERBILLID "
            ' COPEWITH is the per-order total of TOTALFEEAMOUNT over account rows with
            ' CREDITDEBITTYPE 0. Orders with no account rows give NULL, which the CASE in column 5
            ' turns into 0.
            strSQL &= " LEFT JOIN (SELECT ORDERBILLID,SUM(CASE WHEN SVCACCOUNT.CREDITDEBITTYPE=0 THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END) AS COPEWITH FROM SVCACCOUNT "
            strSQL &= " LEFT JOIN MTFEETYPE ON SVCACCOUNT.FEETYPENO=MTFEETYPE.FEETYPENO GROUP BY ORDERBILLID) AS A ON A.ORDERBILLID=SVCORDERBILL.ORDERBILLID  "

            ' "1=1" keeps the WHERE clause valid when AttSQL and the query control add nothing.
            strSQL = strSQL & "Where 1=1 " & AttSQL
            strSQL = strSQL & "   GROUP BY OBJECTNAMEC"

            dt = G_objService.DB_ExecSelectSQLTable(strSQL)

            ' An empty result disables the list instead of showing a lone totals row.
            If dt.Rows.Count > 0 Then
                ' Index k of SumPackQty holds the total of result column k+1, for fourteen running
                ' sums.
                Dim SumPackQty(13) As Decimal

                For i = 0 To dt.Rows.Count - 1
                    SumPackQty(0) = SumPackQty(0) + dt.Rows(i)(1)
                    SumPackQty(1) = SumPackQty(1) + dt.Rows(i)(2)
                    SumPackQty(2) = SumPackQty(2) + dt.Rows(i)(3)
                    SumPackQty(3) = SumPackQty(3) + dt.Rows(i)(4)
                    SumPackQty(4) = SumPackQty(4) + dt.Rows(i)(5)
                    SumPackQty(5) = SumPackQty(5) + dt.Rows(i)(6)
                    SumPackQty(6) = SumPackQty(6) + dt.Rows(i)(7)
                    SumPackQty(7) = SumPackQty(7) + dt.Rows(i)(8)
                    SumPackQty(8) = SumPackQty(8) + dt.Rows(i)(9)
                    SumPackQty(9) = SumPackQty(9) + dt.Rows(i)(10)
                    SumPackQty(10) = SumPackQty(10) + dt.Rows(i)(11)
                    SumPackQty(11) = SumPackQty(11) + dt.Rows(i)(12)
                    SumPackQty(12) = SumPackQty(12) + dt.Rows(i)(13)
                    SumPackQty(13) = SumPackQty(13) + dt.Rows(i)(14)
                Next

                ' The totals row goes into the same DataTable, so it is shown as the last line
                ' below the per-carrier rows.
                dr = dt.NewRow
                dr(0) = "合计"
                dr(1) = SumPackQty(0)
                dr(2) = SumPackQty(1)
                dr(3) = SumPackQty(2)
                dr(4) = SumPackQty(3)
                dr(5) = SumPackQty(4)
                dr(6) = SumPackQty(5)
                dr(7) = SumPackQty(6)
                dr(8) = SumPackQty(7)
                dr(9) = SumPackQty(8)
                dr(10) = SumPackQty(9)
                dr(11) = SumPackQty(10)
                dr(12) = SumPackQty(11)
                dr(13) = SumPackQty(12)
                dr(14) = SumPackQty(13)
                dt.Rows.Add(dr)

                CtlListViewMy1.SetData(dt, False)
            Else
                CtlListViewMy1.Running = False
            End If

        End If

        ' The captions are set on every request, including the first load when no data is bound.
        CtlListViewMy1.CaptionString = strCaption


    End Sub

End Class


''' <summary>
''' Monthly cost, income and profit page, grouped by carrier, fee type, customer and settlement
''' unit.
''' </summary>
Public Class TMSFeeFinanceProfit
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents CtlQuery1 As Global.WelraVio.CustomControls.CtlQuery

    Protected WithEvents CtlListViewMy1 As Global.WelraVio.CustomControls.CtlListViewMy

    Dim strCaption As String

    ''' <summary>
    ''' The same column names as strCaption, comma-separated and without the bracketed parts.
    ''' </summary>
    Protected JsonString As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim AttSQL As String
        Dim i As Integer


        AttSQL = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        i = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        If (i > 0) Then
            CtlQuery1.QryIdx = i
        End If

        CtlListViewMy1.DoNewUpdate = MO_BusiClass.C_DOC_宏源收支明细

        strCaption = "年-月份[1500/0]"
        strCaption = strCaption & ",指定承运[3500/0]"
        strCaption = strCaption & ",费用名称[1500/0]"
        strCaption = strCaption & ",成本含税金额[2500/0]"
        strCaption = strCaption & ",成本不含税金额[2500/0]"
        strCaption = strCaption & ",委托客户[3500/0]"
        strCaption = strCaption & ",结算单位[3500/0]"
        strCaption = strCaption & ",费用名称[1500/0]"
        strCaption = strCaption & ",收入含税金额[2500/0]"
        strCaption = strCaption & ",收入不含税金额[2500/0]"
        strCaption = strCaption & ",利润含税金额[2500/0]"
        strCaption = strCaption & ",利润不含税金额[2500/0]"
        strCaption = strCaption & ",毛利率[1500/0]"

        ' Space(0) adds no characters, so the string is just the names joined by commas.
        JsonString = Space(0)
        JsonString = JsonString & "年-月份" & Space(0) & ",指定承运"
        JsonString = JsonString & Space(0) & ",费用名称" & Space(0) & ",成本含税金额"
        JsonString = JsonString & Space(0) & ",成本不含税金额" & Space(0) & ",委托客户"
        JsonString = JsonString & Space(0) & ",结算单位" & Space(0) & ",费用名称" & Space(0) & ",收入含税金额"
        JsonString = JsonString & Space(0) & ",收入不含税金额" & Space(0) & ",利润含税金额"
        JsonString = JsonString & Space(0) & ",利润不含税金额" & Space(0) & ",毛利率" & Space(0)


        If IsPostBack = False Then
            CtlListViewMy1.Running = False

        Else
            If (CtlQuery1.GetQrySQL.Length > 0) Then
                AttSQL += CtlQuery1.GetQrySQL()

            End If
            Dim dt As DataTable
            Dim strSQL As String
            Dim dr As DataRow


            ' i is compared with G_SYS_DefMenuID_MTInvoiceMainList in four places below before the
            ' totals loop overwrites it. When equal, months come from InvoiceDate, otherwise from
            ' the order's MakingDate.
            dt = Nothing
            strSQL = ""
            strSQL = strSQL & vbCrLf & "Select "
            If i = G_SYS_DefMenuID_MTInvoiceMainList Then
                ' The period is built as text from year and month. The same expression must appear
                ' in SELECT, GROUP BY and ORDER BY for SQL Server to accept the grouping.
                strSQL = strSQL & vbCrLf & "	CONVERT(varchar(50),year(InvoiceDate))+'-'+CONVERT(varchar(50), month(InvoiceDate))"

            Else
                strSQL = strSQL & vbCrLf & "	CONVERT(varchar(50),year(SvcOrderBill.MakingDate))+'-'+CONVERT(varchar(50), month(SvcOrderBill.MakingDate))"

            End If
            strSQL = strSQL & vbCrLf & "	,TruckCarrierNo.ObjectNameC"
            strSQL = strSQL & vbCrLf & "	,MTFeeType.FeeTypeNameC"
            ' CreditDebitType 0 rows feed the cost columns (3 and 4) and type 1 rows feed the
            ' income columns (8 and 9). The TotalTaxAmount sums fill the "without tax" columns.
            strSQL = strSQL & vbCrLf & "	,SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalFeeAmount Else 0 End ) As '成本金额'"
            strSQL = strSQL & vbCrLf & "	,SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalTaxAmount Else 0 End ) As '成本不含税金额'"

            strSQL = strSQL & vbCrLf & "	,CustomerNo.ObjectNameC"
            strSQL = strSQL & vbCrLf & "	,SubCustomerNo.ObjectNameC"
            strSQL = strSQL & vbCrLf & "	,MTFeeType.FeeTypeNameC"
            strSQL = strSQL & vbCrLf & "	,SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalFeeAmount Else 0 End ) As '收入金额'"
            strSQL = strSQL & vbCrLf & "	,SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End ) As '收入不含税金额'"
            strSQL = strSQL & vbCrLf & "	"
            ' Profit is income minus cost per group. With income 1200 and cost 900, column 10 is
            ' 300.
            strSQL = strSQL & vbCrLf & "	,SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalFeeAmount Else 0 End ) - SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalFeeAmount Else 0 End ) As '利润含税金额'"
            strSQL = strSQL & vbCrLf & "	,SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End ) - SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalTaxAmount Else 0 End ) As '利润不含税金额/毛利'"
            ' The margin is (income TotalTaxAmount minus cost TotalTaxAmount) divided by income
            ' TotalTaxAmount, kept to 4 decimals. It is 0 when the income sum is zero, so no
            ' division by zero occurs.
            strSQL = strSQL & vbCrLf & "	,convert(decimal(18,4),Case When "
            strSQL = strSQL & vbCrLf & "		SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End )=0 Then 0 "
            strSQL = strSQL & vbCrLf & "	Else "
            strSQL = strSQL & vbCrLf & "		(SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End ) - SUM(Case When SvcAccount.CreditDebitType = 0 Then SvcAccount.TotalTaxAmount Else 0 End )) / (SUM(Case When SvcAccount.CreditDebitType = 1 Then SvcAccount.TotalTaxAmount Else 0 End )) End) As '毛利率'"
            strSQL = strSQL & vbCrLf & "From"
            strSQL = strSQL & vbCrLf & "	SvcOrderBill"
            strSQL = strSQL & vbCrLf & "	Inner Join SvcAccount On SvcOrderBill.OrderBillID = SvcAccount.OrderBillID"
            strSQL = strSQL & vbCrLf & "	Inner Join SvcOrderFee On SvcAccount.AccountID = SvcOrderFee.AccountID"
            ' In invoice mode the inner join keeps only account rows linked to an invoice with a
            ' real InvoiceDate and FirstSHFlag = 1.
            If i = G_SYS_DefMenuID_MTInvoiceMainList Then
                strSQL = strSQL & vbCrLf & "	Inner Join SvcInvoice on SvcAccount.InvoID = SvcInvoice.InvoiceID"
                strSQL = strSQL & vbCrLf & "	And InvoiceDate>'1900-01-01'  and FirstSHFlag=1"
            End If
            strSQL = strSQL & vbCrLf & "	left Join MTFeeType On SvcAccount.FeeTypeNo = MTFeeType.FeeTypeNo"
            strSQL = strSQL & vbCrLf & "	left Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            strSQL = strSQL & vbCrLf & "	left Join MTObject As CustomerNo On SvcOrderCustomer.CustomerNo = CustomerNo.ObjectNo"
            strSQL = strSQL & vbCrLf & "	left Join MTObject As SubCustomerNo On SvcOrderCustomer.SubCustomerNo = SubCustomerNo.ObjectNo"
            strSQL = strSQL & vbCrLf & "	left Join MTObject As TruckCarrierNo On SvcOrderCustomer.FixCarrierNo = TruckCarrierNo.ObjectNo"
            strSQL = strSQL & vbCrLf & "Where"
            ' Only orders with this inner type are reported; AttSQL must start with AND or be
            ' empty.
            strSQL = strSQL & vbCrLf & "	 SvcOrderBill.OBLInnerType=182 " & AttSQL
            strSQL = strSQL & vbCrLf & "	 "
            ' Fee type name appears twice in the SELECT list but is grouped once; both output
            ' columns carry the same value.
            strSQL = strSQL & vbCrLf & "Group by "
            strSQL = strSQL & vbCrLf & "	TruckCarrierNo.ObjectNameC"
            strSQL = strSQL & vbCrLf & "	,MTFeeType.FeeTypeNameC"
            strSQL = strSQL & vbCrLf & "	,CustomerNo.ObjectNameC"
            strSQL = strSQL & vbCrLf & "	,SubCustomerNo.ObjectNameC"
            If i = G_SYS_DefMenuID_MTInvoiceMainList Then
                strSQL = strSQL & vbCrLf & "	,CONVERT(varchar(50),year(InvoiceDate))+'-'+CONVERT(varchar(50), month(InvoiceDate))"
            Else
                strSQL = strSQL & vbCrLf & "	,CONVERT(varchar(50),year(SvcOrderBill.MakingDate))+'-'+CONVERT(varchar(50), month(SvcOrderBill.MakingDate))"
            End If
            ' The period sorts as text, so month 10 comes before month 9 of the same year.
            strSQL = strSQL & vbCrLf & "Order By "
            If i = G_SYS_DefMenuID_MTInvoiceMainList Then
                strSQL = strSQL & vbCrLf & "	CONVERT(varchar(50),year(InvoiceDate))+'-'+CONVERT(varchar(50), month(InvoiceDate))"
            Else
                strSQL = strSQL & vbCrLf & "	CONVERT(varchar(50),year(SvcOrderBill.MakingDate))+'-'+CONVERT(varchar(50), month(SvcOrderBill.MakingDate))"
            End If
            strSQL = strSQL & vbCrLf & "    ,TruckCarrierNo.ObjectNameC"
            strSQL = strSQL & vbCrLf & ""



            dt = G_objService.DB_ExecSelectSQLTable(strSQL)

            If dt.Rows.Count > 0 Then
                ' Slots 0 to 5 total columns 3, 4, 8, 9, 10 and 11; slot 6 holds the overall
                ' margin.
                Dim SumPackQty(6) As Decimal

                For i = 0 To dt.Rows.Count - 1
                    SumPackQty(0) = SumPackQty(0) + dt.Rows(i)(3)
                    SumPackQty(1) = SumPackQty(1) + dt.Rows(i)(4)
                    SumPackQty(2) = SumPackQty(2) + dt.Rows(i)(8)
                    SumPackQty(3) = SumPackQty(3) + dt.Rows(i)(9)
                    SumPackQty(4) = SumPackQty(4) + dt.Rows(i)(10)
                    SumPackQty(5) = SumPackQty(5) + dt.Rows(i)(11)
                Next
                ' The overall margin is recomputed from totals rather than summing row margins.
                ' With column 9 totalling 1000 and column 11 totalling 250, it is 0.25; a zero
                ' total gives 0.
                SumPackQty(6) = If(SumPackQty(3) = 0D, 0D, Math.Round(SumPackQty(5) / SumPackQty(3), 4))

                ' Text columns of the totals row get fixed text or empty strings so only the money
                ' columns and the margin show numbers.
                dr = dt.NewRow
                dr(0) = "合计："
                dr(1) = "："
                dr(2) = ""
                dr(3) = SumPackQty(0)
                dr(4) = SumPackQty(1)
                dr(5) = ""
                dr(6) = ""
                dr(7) = ""
                dr(8) = SumPackQty(2)
                dr(9) = SumPackQty(3)
                dr(10) = SumPackQty(4)
                dr(11) = SumPackQty(5)
                dr(12) = SumPackQty(6)
                dt.Rows.Add(dr)

                ' An empty result leaves the list switched off, as on the first load.
                CtlListViewMy1.SetData(dt, True)
            Else
                CtlListViewMy1.Running = False
            End If

        End If

        ' Captions are applied on every request, whether or not data was bound.
        CtlListViewMy1.CaptionString = strCaption


    End Sub
End Class
