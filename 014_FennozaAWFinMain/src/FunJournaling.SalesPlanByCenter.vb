' Builds a per-profit-center report that compares ledger actuals and sales plans for a month range
' with the same range one year earlier, in one of three layouts chosen by ltype. salesPlanReport
' first validates the range and derives exclusive end dates. It then runs a fixed series of
' aggregate queries: ledger sums for the period and year-to-date, service-account amounts, and
' sales-plan totals, for both the current and prior year. Finally it fills a string-column
' DataTable by looking up each center's code in those results, scales amounts to units of 10000,
' computes percentages, swaps codes for names and returns the table sorted through dt.
Option Strict Off
Imports LanleTec.FunBase
Imports LanleTec
Imports System.Math
Imports System.IO.File

Partial Public Class FunJournaling
    Inherits SvcHBill
    ''' <summary>
    ''' Returns True with the report in dt for ltype 1, 2 or 3. Returns False with a message in Eorr
    ''' when the range is invalid or the period ledger query finds no centers. Returns False with dt
    ''' and Eorr unchanged for any other ltype. Begintime and Overtime are read by position: the
    ''' first four characters are the year and the last two the month. StrAddsql is appended
    ''' verbatim to the voucher queries and StrAddsqls to the sales-plan queries, so each must start
    ''' with AND.
    ''' </summary>
    Public Function salesPlanReport(ByVal ltype As Integer, ByVal Begintime As String, ByVal Overtime As String, ByVal StrAddsql As String, ByRef dt As DataTable, Optional ByRef Eorr As String = "", Optional ByVal StrAddsqls As String = "") As Boolean

        Dim rptTable As DataTable
        ' Several of these strings are reassigned later to hold unrelated queries, so read each
        ' one at its latest assignment.
        Dim YsqlWhere, YesqlWhere, ThsqlWhere, sql, onsql, sqls, YsqlWheres, YesqlWheres, ThsqlWheres, ThsqlWhereI, YsqlWhereI, strinsert As String
        Dim Syear As String = Strings.Left(Begintime, 4)
        Dim S_month, Beginmonth As String
        Dim SEYear As String = Strings.Left(Overtime, 4)
        Dim E_month, overmonth As String

        ' The range must lie within one year, because the year-to-date and prior-year bounds below
        ' are built from Syear alone.
        If Val(Syear) <> Val(SEYear) Then
            Eorr = "请检查检索条件，范围开始年份需要和范围结束年份相等"
            Return False
        End If
        S_month = Strings.Right(Begintime, 2)
        E_month = Strings.Right(Overtime, 2)
        ' Equal months pass this check and give a one-month range.
        If Val(S_month) > Val(E_month) Then
            Eorr = "请检查检索条件，开始月份不能小于结束月份"
            Return False
        End If
        overmonth = ""
        Beginmonth = ""
        Beginmonth = SEYear
        ' overmonth is the month after E_month, kept two characters wide, and Beginmonth is the
        ' year that month falls in; together they form an exclusive upper bound. E_month 08 gives
        ' 2023-09-01, 09 gives 2023-10-01, and 12 rolls over to the next year's 01.
        If Val(E_month) < 9 Then
            overmonth = "0" & (Val(E_month) + 1) & ""
        ElseIf Val(E_month) = 9 Then
            overmonth = "10"
        ElseIf Val(E_month) < 12 Then
            overmonth = "" & (Val(E_month) + 1) & ""
        Else
            overmonth = "01"
            Beginmonth = "" & (Val(SEYear) + 1) & ""
        End If
        ' YsqlWheres covers only the selected months, while YsqlWhere runs from January 1 of Syear
        ' to the same end, giving year-to-date figures.
        YsqlWheres = " and finvoucher.voucherdate>='" & Syear & "-" & S_month & "-01 00:00:00.000' and finvoucher.voucherdate<'" & Beginmonth & "-" & overmonth & "-01 00:00:00.000'" & StrAddsql
        YsqlWhere = " and finvoucher.voucherdate>='" & Syear & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & Beginmonth & "-" & overmonth & "-01 00:00:00.000'" & StrAddsql
        ' For each cost center, subquery a sums the period and subquery b sums year-to-date. The
        ' 5101 and 5102 columns are net credit, and the 5401 and 5402 columns are net debit, on
        ' fee types containing those digits. Joining MTProfitCenter keeps only centers listed
        ' there, and the left join keeps every center active in the period.
        sql = "select  * from (select  VouCostCenterNo v1,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushounew,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew,"
        sql = sql & "  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and    FinVoucherFee.VoucherID =FinVoucher.VoucherID  "
        sql = sql & " and VouCostCenterNo <> '' " & YsqlWheres & "  group by VouCostCenterNo)a left join (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income,"
        sql = sql & " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost from FinVoucherFee ,FinVoucher ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and   FinVoucherFee.VoucherID =FinVoucher.VoucherID  "
        sql = sql & "   and VouCostCenterNo <> '' " & YsqlWhere & "   group by VouCostCenterNo)b on a.v1=b.v2  where v1<>'' order by a.v1"

        ' An empty period result ends the call for every ltype, including ltype 2, even though it
        ' builds its rows from plan data.
        Dim dsTable As DataTable = G_objService.DB_ExecSelectSQLTable(sql, False)
        If dsTable.Rows.Count = 0 Then
            Eorr = "无数据源，请重新输入数据检索条件"
            Return False
        End If

        ' Service-account rows are bounded by lockfeedate rather than voucherdate, over the same
        ' period and year-to-date windows, and StrAddsql is not applied to them.
        YsqlWhereI = " and svcaccount.lockfeedate>='" & Syear & "-" & S_month & "-01 00:00:00.000' and svcaccount.lockfeedate<'" & Beginmonth & "-" & overmonth & "-01 00:00:00.000'"
        YesqlWhere = " and svcaccount.lockfeedate>='" & Syear & "-01-01 00:00:00.000' and svcaccount.lockfeedate<'" & Beginmonth & "-" & overmonth & "-01 00:00:00.000'"

        ' Sums TotalFeeAmount per cost center for rows with CreditDebitType 0 and FeeObjectNo
        ' 4429: m1 for the period, m2 year-to-date. Each layout adds these to the ledger-based
        ' actuals of the matching center.
        onsql = "select * from (select  Costcenter VouCostCenterNo,SUM(TotalFeeAmount) m1 from SvcAccount,FinVoucher"
        onsql = onsql & " ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & YsqlWhereI
        onsql = onsql & " group by Costcenter)a left join (select  Costcenter Costcenter1,SUM(TotalFeeAmount) m2 from SvcAccount,FinVoucher "
        onsql = onsql & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & YesqlWhere
        onsql = onsql & "group by Costcenter)b on a.VouCostCenterNo=b.Costcenter1"
        Dim onTable As DataTable = G_objService.DB_ExecSelectSQLTable(onsql, False)

        ' The same windows shifted back one year: a range of 2023-03 to 2023-05 becomes 2022-03-01
        ' up to 2022-06-01. A December end has already moved Beginmonth forward a year, so the
        ' shifted bound becomes 2023-01-01.
        ThsqlWhere = " and finvoucher.voucherdate>='" & CDbl(Syear) - 1 & "-" & S_month & "-01 00:00:00.000' and finvoucher.voucherdate<'" & CDbl(Beginmonth) - 1 & "-" & overmonth & "-01 00:00:00.000'" & StrAddsql
        ThsqlWhereI = " and finvoucher.voucherdate>='" & CDbl(Syear) - 1 & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & CDbl(Beginmonth) - 1 & "-" & overmonth & "-01 00:00:00.000'" & StrAddsql
        ' dsTables has the same columns as dsTable but covers the prior-year windows. An empty
        ' result here is not rejected, and centers missing from it simply keep zeros.
        strinsert = "select  * from (select  VouCostCenterNo v1,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushounew,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew,"
        strinsert = strinsert & "  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and    FinVoucherFee.VoucherID =FinVoucher.VoucherID  "
        strinsert = strinsert & " and VouCostCenterNo <> '' " & ThsqlWhere & "  group by VouCostCenterNo)a left join (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income,"
        strinsert = strinsert & " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and   FinVoucherFee.VoucherID =FinVoucher.VoucherID "
        strinsert = strinsert & "   and VouCostCenterNo <> '' " & ThsqlWhereI & "   group by VouCostCenterNo)b on a.v1=b.v2  where v1<>''  order by a.v1"
        Dim dsTables As DataTable = G_objService.DB_ExecSelectSQLTable(strinsert, False)

        ' YsqlWheres and YesqlWheres are reused here for the prior-year service-account windows;
        ' nextTable then holds prior-year m1 and m2 per center.
        YsqlWheres = " and svcaccount.lockfeedate>='" & CDbl(Syear) - 1 & "-" & S_month & "-01 00:00:00.000' and svcaccount.lockfeedate<'" & CDbl(Beginmonth) - 1 & "-" & overmonth & "-01 00:00:00.000'"
        YesqlWheres = " and svcaccount.lockfeedate>='" & CDbl(Syear) - 1 & "-01-01 00:00:00.000' and svcaccount.lockfeedate<'" & CDbl(Beginmonth) - 1 & "-" & overmonth & "-01 00:00:00.000'"

        sqls = "select * from (select  Costcenter VouCostCenterNo,SUM(TotalFeeAmount) m1 from SvcAccount,FinVoucher"
        sqls = sqls & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & YsqlWheres
        sqls = sqls & " group by Costcenter)a left join (select  Costcenter Costcenter1,SUM(TotalFeeAmount) m2 from SvcAccount,FinVoucher "
        sqls = sqls & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & YesqlWheres
        sqls = sqls & "group by Costcenter)b on a.VouCostCenterNo=b.Costcenter1"
        Dim nextTable As DataTable = G_objService.DB_ExecSelectSQLTable(sqls, False)

        ThsqlWheres = ""

        ' Plan totals per session number for Syear, months S_month to E_month, left-joined to the
        ' same months of the previous year. The join requires equal sums of month numbers and
        ' consecutive years, so prior-year columns are filled only when both years' plans cover
        ' months adding up to the same total; otherwise they are null.
        ThsqlWheres = "select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and  SalesPlanYear='" & Syear & "' and SalesPlanMonth>='" & Val(S_month) & "' and SalesPlanMonth<='" & Val(E_month) & "'" & StrAddsqls
        ThsqlWheres = ThsqlWheres & " group by SalesPlansessionNo,SalesPlanYear)SvcSalesPlan left join (select SalesPlansessionNo onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"
        ThsqlWheres = ThsqlWheres & " SalesPlanYear onSalesPlanYear,sum(SalesPlanMonth) onSalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & CDbl(Syear) - 1 & "' and SalesPlanMonth>='" & Val(S_month) & "' and SalesPlanMonth<='" & Val(E_month) & "'" & StrAddsqls
        ThsqlWheres = ThsqlWheres & " group by SalesPlansessionNo,SalesPlanYear)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "
        ThsqlWheres = ThsqlWheres & " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"

        Dim nextYTable As DataTable = G_objService.DB_ExecSelectSQLTable(ThsqlWheres, False)

        ' Same query as above but starting from month 1, so nextsYTable holds year-to-date plan
        ' totals for both years.
        ThsqlWhereI = "select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan    ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & Syear & "' and SalesPlanMonth>='1' and SalesPlanMonth<='" & Val(E_month) & "'" & StrAddsqls
        ThsqlWhereI = ThsqlWhereI & " group by SalesPlansessionNo,SalesPlanYear)SvcSalesPlan left join (select SalesPlansessionNo onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"
        ThsqlWhereI = ThsqlWhereI & " SalesPlanYear onSalesPlanYear,sum(SalesPlanMonth) onSalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & CDbl(Syear) - 1 & "' and SalesPlanMonth>='1' and SalesPlanMonth<='" & Val(E_month) & "'" & StrAddsqls
        ThsqlWhereI = ThsqlWhereI & " group by SalesPlansessionNo,SalesPlanYear)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "
        ThsqlWhereI = ThsqlWhereI & " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"
        Dim nextsYTable As DataTable = G_objService.DB_ExecSelectSQLTable(ThsqlWhereI, False)


        ' Whole-year plan amount per session for Syear, with no month filter, no MTProfitCenter
        ' join and no StrAddsqls. It feeds the annualplan column.
        YsqlWheres = "select  SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan  where SalesPlanYear='" & Syear & "'  group by SalesPlansessionNo,SalesPlanYear"


        Dim YearPlanTable As DataTable = G_objService.DB_ExecSelectSQLTable(YsqlWheres, False)

        ' Columns are added without a type, so every cell holds a string. The arithmetic and > 0
        ' comparisons below rely on Option Strict Off converting these strings at run time.
        rptTable = New DataTable
        If ltype = 1 Then
            rptTable.Columns.Add("Session")
            rptTable.Columns.Add("salesmoney")
            rptTable.Columns.Add("onsalesmoney")
            rptTable.Columns.Add("regulation")
            rptTable.Columns.Add("totalSalesMoney")
            rptTable.Columns.Add("ontotalSalesMoney")
            rptTable.Columns.Add("totalregulation")
            rptTable.Columns.Add("annualplan")
            rptTable.Columns.Add("percentage")
            ' First pass: one candidate row per center from dsTable, holding unscaled period and
            ' year-to-date amounts.
            For v1 As Integer = 0 To dsTable.Rows.Count - 1
                Dim drgrd As DataRow
                drgrd = rptTable.NewRow
                drgrd("Session") = dsTable.Rows(v1)("v1").ToString
                ' Center 044 leaves out the 5102 sum, while every other center adds it. For
                ' example, zhushounew 800000, incomenew 50000 and costnew 20000 give 830000, or
                ' 780000 for 044.
                If drgrd("Session") = "044" Then
                    drgrd("salesmoney") = Val(dsTable.Rows(v1)("zhushounew").ToString) - Val(dsTable.Rows(v1)("costnew").ToString)
                    drgrd("totalSalesMoney") = Val(dsTable.Rows(v1)("zhushou").ToString) - Val(dsTable.Rows(v1)("cost").ToString)
                Else
                    drgrd("salesmoney") = Val(dsTable.Rows(v1)("zhushounew").ToString) + Val(dsTable.Rows(v1)("incomenew").ToString) - Val(dsTable.Rows(v1)("costnew").ToString)
                    drgrd("totalSalesMoney") = Val(dsTable.Rows(v1)("zhushou").ToString) + Val(dsTable.Rows(v1)("income").ToString) - Val(dsTable.Rows(v1)("cost").ToString)
                End If
                drgrd("onsalesmoney") = 0
                drgrd("regulation") = 0
                drgrd("ontotalSalesMoney") = 0
                drgrd("totalregulation") = 0
                drgrd("annualplan") = 0
                drgrd("percentage") = 0
                ' Centers whose period amount is zero or negative are dropped here, before any
                ' service-account amount is added.
                If Val(drgrd("salesmoney")) > 0 Then
                    rptTable.Rows.Add(drgrd)
                End If

            Next

            ' Second pass: every lookup compares Session with center codes, so the code must stay
            ' in Session until it is replaced by the name at the end of each iteration.
            For I As Integer = 0 To rptTable.Rows.Count - 1

                Dim dt11 As List(Of DataRow) = (From dtrow In onTable Where dtrow.Field(Of String)("VouCostCenterNo") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                If dt11.Count > 0 Then
                    ' m1 and m2 are added before the result is scaled to units of 10000 with two
                    ' decimals: 1234567 plus 15433 gives 125.00. Without a service-account match,
                    ' the amounts are only scaled.
                    rptTable.Rows(I)("salesmoney") = Format((Val(rptTable.Rows(I)("salesmoney")) + Val(dt11(0)("m1").ToString)) / 10000, "0.00")
                    rptTable.Rows(I)("totalSalesMoney") = Format((Val(rptTable.Rows(I)("totalSalesMoney")) + Val(dt11(0)("m2").ToString)) / 10000, "0.00")
                Else
                    rptTable.Rows(I)("salesmoney") = Format(Val(rptTable.Rows(I)("salesmoney")) / 10000, "0.00")
                    rptTable.Rows(I)("totalSalesMoney") = Format(Val(rptTable.Rows(I)("totalSalesMoney")) / 10000, "0.00")
                End If
                ' Prior-year ledger amounts follow the same 044 rule. A center with no prior-year
                ' row keeps 0, which is still scaled below.
                Dim onsalt As List(Of DataRow) = (From dtrow In dsTables Where dtrow.Field(Of String)("v2") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                If onsalt.Count > 0 Then
                    If rptTable.Rows(I)("Session").ToString = "044" Then
                        rptTable.Rows(I)("onsalesmoney") = Val(onsalt(0)("zhushounew").ToString) - Val(onsalt(0)("costnew").ToString)
                        rptTable.Rows(I)("ontotalSalesMoney") = Val(onsalt(0)("zhushou").ToString) - Val(onsalt(0)("cost").ToString)
                    Else
                        rptTable.Rows(I)("onsalesmoney") = Val(onsalt(0)("zhushounew").ToString) + Val(onsalt(0)("incomenew").ToString) - Val(onsalt(0)("costnew").ToString)
                        rptTable.Rows(I)("ontotalSalesMoney") = Val(onsalt(0)("zhushou").ToString) + Val(onsalt(0)("income").ToString) - Val(onsalt(0)("cost").ToString)
                    End If
                End If


                Dim onrak As List(Of DataRow) = (From dtrow In nextTable Where dtrow.Field(Of String)("VouCostCenterNo") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                If onrak.Count > 0 Then
                    rptTable.Rows(I)("onsalesmoney") = Format((Val(rptTable.Rows(I)("onsalesmoney")) + Val(onrak(0)("m1").ToString)) / 10000, "0.00")
                    rptTable.Rows(I)("ontotalSalesMoney") = Format((rptTable.Rows(I)("ontotalSalesMoney") + Val(onrak(0)("m2").ToString)) / 10000, "0.00")
                Else
                    rptTable.Rows(I)("onsalesmoney") = Format(Val(rptTable.Rows(I)("onsalesmoney")) / 10000, "0.00")
                    rptTable.Rows(I)("ontotalSalesMoney") = Format(rptTable.Rows(I)("ontotalSalesMoney") / 10000, "0.00")
                End If
                '计划模块
                '年度计划
                Dim planrak As List(Of DataRow) = (From dtrow In YearPlanTable Where dtrow.Field(Of String)("SalesPlansessionNo") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                ' annualplan is copied unscaled from YearPlanTable. percentage expresses
                ' totalSalesMoney as a percent of it, dividing by 1 when the plan is zero or
                ' negative; for example, 125.00 against a plan of 500 gives 25.00.
                If planrak.Count > 0 Then
                    rptTable.Rows(I)("annualplan") = Format(Val(planrak(0)("SalesPlanAmount").ToString), "0.00")

                    rptTable.Rows(I)("percentage") = Format((rptTable.Rows(I)("totalSalesMoney") / (IIf(rptTable.Rows(I)("annualplan") > 0, rptTable.Rows(I)("annualplan"), 1))) * 100, "0.00")
                End If
                ' Replaces the code with the value from GetSessionName, so this must come after
                ' every lookup that matches on the code.
                rptTable.Rows(I)("Session") = GetSessionName(rptTable.Rows(I)("Session").ToString)
                '同比
                rptTable.Rows(I)("totalregulation") = Format((((Val(rptTable.Rows(I)("totalSalesMoney")) - Val(rptTable.Rows(I)("ontotalSalesMoney"))) / (IIf(rptTable.Rows(I)("ontotalSalesMoney") > 0, rptTable.Rows(I)("ontotalSalesMoney"), 1))) * 100), "0.00")
                rptTable.Rows(I)("regulation") = Format((((Val(rptTable.Rows(I)("salesmoney")) - Val(rptTable.Rows(I)("onsalesmoney"))) / (IIf(rptTable.Rows(I)("onsalesmoney") > 0, rptTable.Rows(I)("onsalesmoney"), 1))) * 100), "0.00")
            Next


            Dim rptView As DataView = rptTable.DefaultView

            ' Rows are ordered by the name string and copied into a new table, which is returned
            ' through dt.
            Dim erydt As EnumerableRowCollection(Of DataRow) = From dtrow In rptTable Order By (dtrow("Session").ToString) Select dtrow
            rptView = erydt.AsDataView()
            dt = rptView.ToTable
            Return True
        ElseIf ltype = 2 Then
            rptTable.Columns.Add("Session")
            rptTable.Columns.Add("salesmoney")
            rptTable.Columns.Add("plansalesmoney")
            rptTable.Columns.Add("salesachieve")
            rptTable.Columns.Add("onsalesmoney")
            rptTable.Columns.Add("regulation")
            rptTable.Columns.Add("totalplanMoney")
            rptTable.Columns.Add("ontotalplanMoney")
            rptTable.Columns.Add("totalregulation")
            rptTable.Columns.Add("annualplan")
            rptTable.Columns.Add("percentage")

            ' Rows come from the period plan table: plansalesmoney holds this year's plan and
            ' onsalesmoney last year's. regulation is their plain ratio times 100, not a growth
            ' rate, so 120 against 100 gives 120.00.
            For v1 As Integer = 0 To nextYTable.Rows.Count - 1
                Dim drgrd As DataRow
                drgrd = rptTable.NewRow
                drgrd("Session") = nextYTable.Rows(v1)("SalesPlansessionNo").ToString
                drgrd("salesmoney") = 0
                drgrd("plansalesmoney") = Format(Val(nextYTable.Rows(v1)("SalesPlanAmount").ToString), "0.00")
                drgrd("salesachieve") = 0
                drgrd("onsalesmoney") = Format(Val(nextYTable.Rows(v1)("onSalesPlanAmount").ToString), "0.00")
                drgrd("regulation") = Format(Val(drgrd("plansalesmoney")) / (IIf(Val(drgrd("onsalesmoney")) > 0, Val(drgrd("onsalesmoney")), 1)) * 100, "0.00")
                drgrd("totalplanMoney") = 0
                drgrd("ontotalplanMoney") = 0
                drgrd("totalregulation") = 0
                drgrd("annualplan") = 0
                drgrd("percentage") = 0
                ' Centers without a positive period plan are skipped.
                If drgrd("plansalesmoney") > 0 Then
                    rptTable.Rows.Add(drgrd)
                End If

            Next

            For I As Integer = 0 To rptTable.Rows.Count - 1
                Dim dt1 As List(Of DataRow) = (From dtrow In nextsYTable Where dtrow.Field(Of String)("SalesPlansessionNo") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                ' Year-to-date plan and prior-year year-to-date plan come from nextsYTable, and
                ' totalregulation is again a plain ratio. Centers missing from nextsYTable keep
                ' zeros.
                If dt1.Count > 0 Then
                    rptTable.Rows(I)("totalplanMoney") = Format(Val(dt1(0)("SalesPlanAmount").ToString), "0.00")
                    rptTable.Rows(I)("ontotalplanMoney") = Format(Val(dt1(0)("onSalesPlanAmount").ToString), "0.00")
                    rptTable.Rows(I)("totalregulation") = Format((rptTable.Rows(I)("totalplanMoney") / (IIf(rptTable.Rows(I)("ontotalplanMoney") > 0, rptTable.Rows(I)("ontotalplanMoney"), 1)) * 100), "0.00")

                End If
                ' The actual period amount comes from the ledger, follows the 044 rule and is
                ' scaled to units of 10000. Centers absent from dsTable keep 0.
                Dim dt11 As List(Of DataRow) = (From dtrow In dsTable Where dtrow.Field(Of String)("v1") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                If dt11.Count > 0 Then
                    If rptTable.Rows(I)("Session").ToString = "044" Then
                        rptTable.Rows(I)("salesmoney") = Format((Val(dt11(0)("zhushounew").ToString) - Val(dt11(0)("costnew").ToString)) / 10000, "0.00")
                    Else
                        rptTable.Rows(I)("salesmoney") = Format((Val(dt11(0)("zhushounew").ToString) + Val(dt11(0)("incomenew").ToString) - Val(dt11(0)("costnew").ToString)) / 10000, "0.00")
                    End If
                End If
                Dim dt12 As List(Of DataRow) = (From dtrow In onTable Where dtrow.Field(Of String)("VouCostCenterNo") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                ' The period service-account amount m1 is scaled on its own here, because the
                ' ledger figure it is added to is already scaled.
                If dt12.Count > 0 Then
                    rptTable.Rows(I)("salesmoney") = Format((Val(rptTable.Rows(I)("salesmoney")) + (Val(dt12(0)("m1").ToString) / 10000)), "0.00")
                End If
                ' salesachieve is the gap between actual and plan as a percent of the plan: an
                ' actual of 90 against a plan of 100 gives -10.00.
                rptTable.Rows(I)("salesachieve") = Format(((Val(rptTable.Rows(I)("salesmoney")) - Val(rptTable.Rows(I)("plansalesmoney"))) / (IIf(rptTable.Rows(I)("plansalesmoney") > 0, rptTable.Rows(I)("plansalesmoney"), 1))) * 100, "0.00")

                Dim dtg As List(Of DataRow) = (From dtrow In YearPlanTable Where dtrow.Field(Of String)("SalesPlansessionNo") = rptTable.Rows(I)("Session") Select dtrow).ToList()

                If dtg.Count > 0 Then
                    ' annualplan comes from YearPlanTable, and percentage is the year-to-date
                    ' plan's difference from it, expressed as a percent of the annual plan.
                    rptTable.Rows(I)("annualplan") = Format(Val(dtg(0)("SalesPlanAmount").ToString), "0.00")
                    rptTable.Rows(I)("percentage") = Format(((Val(rptTable.Rows(I)("totalplanMoney")) - Val(rptTable.Rows(I)("annualplan"))) / (IIf(rptTable.Rows(I)("annualplan") > 0, rptTable.Rows(I)("annualplan"), 0))) * 100, "0.00")

                End If
                rptTable.Rows(I)("Session") = GetSessionName(rptTable.Rows(I)("Session").ToString)
            Next


            Dim rptView As DataView = rptTable.DefaultView

            Dim erydt As EnumerableRowCollection(Of DataRow) = From dtrow In rptTable Order By (dtrow("Session").ToString) Select dtrow
            rptView = erydt.AsDataView()
            dt = rptView.ToTable
            Return True
        ElseIf ltype = 3 Then
            rptTable.Columns.Add("Session")
            rptTable.Columns.Add("marginmoney")
            rptTable.Columns.Add("onmarginmoney")
            rptTable.Columns.Add("regulation")
            rptTable.Columns.Add("totalmarginMoney")
            rptTable.Columns.Add("ontotalmarginMoney")
            rptTable.Columns.Add("totalregulation")
            ' The margin also subtracts the 5401 sum, and 044 again omits the 5102 sum: 800000 +
            ' 50000 - 20000 - 300000 gives 530000. Unlike ltype 1, every center is kept whatever
            ' the sign.
            For v1 As Integer = 0 To dsTable.Rows.Count - 1
                Dim drgrd As DataRow
                drgrd = rptTable.NewRow
                drgrd("Session") = dsTable.Rows(v1)("v1").ToString
                If drgrd("Session") = "044" Then
                    drgrd("marginmoney") = Val(dsTable.Rows(v1)("zhushounew").ToString) - Val(dsTable.Rows(v1)("costnew").ToString) - Val(dsTable.Rows(v1)("zhuninew").ToString)
                    drgrd("totalmarginMoney") = Val(dsTable.Rows(v1)("zhushou").ToString) - Val(dsTable.Rows(v1)("cost").ToString) - Val(dsTable.Rows(v1)("zhuni").ToString)
                Else
                    drgrd("marginmoney") = Val(dsTable.Rows(v1)("zhushounew").ToString) + Val(dsTable.Rows(v1)("incomenew").ToString) - Val(dsTable.Rows(v1)("costnew").ToString) - Val(dsTable.Rows(v1)("zhuninew").ToString)
                    drgrd("totalmarginMoney") = Val(dsTable.Rows(v1)("zhushou").ToString) + Val(dsTable.Rows(v1)("income").ToString) - Val(dsTable.Rows(v1)("cost").ToString) - Val(dsTable.Rows(v1)("zhuni").ToString)
                End If
                drgrd("onmarginmoney") = 0
                drgrd("regulation") = 0
                drgrd("ontotalmarginMoney") = 0
                drgrd("totalregulation") = 0
                rptTable.Rows.Add(drgrd)
            Next

            ' Applies the same service-account additions, scaling and prior-year lookups as ltype
            ' 1, here to the margin columns.
            For I As Integer = 0 To rptTable.Rows.Count - 1
                Dim dt11 As List(Of DataRow) = (From dtrow In onTable Where dtrow.Field(Of String)("VouCostCenterNo") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                If dt11.Count > 0 Then
                    rptTable.Rows(I)("marginmoney") = Format((Val(rptTable.Rows(I)("marginmoney")) + Val(dt11(0)("m1").ToString)) / 10000, "0.00")
                    rptTable.Rows(I)("totalmarginMoney") = Format((Val(rptTable.Rows(I)("totalmarginMoney")) + Val(dt11(0)("m2").ToString)) / 10000, "0.00")
                Else
                    rptTable.Rows(I)("marginmoney") = Format(Val(rptTable.Rows(I)("marginmoney")) / 10000, "0.00")
                    rptTable.Rows(I)("totalmarginMoney") = Format(Val(rptTable.Rows(I)("totalmarginMoney")) / 10000, "0.00")

                End If
                Dim onsalt As List(Of DataRow) = (From dtrow In dsTables Where dtrow.Field(Of String)("v2") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                If onsalt.Count > 0 Then
                    ' The 044 test is written inverted here, but it produces the same split as the
                    ' current-year branch.
                    If rptTable.Rows(I)("Session").ToString <> "044" Then
                        rptTable.Rows(I)("onmarginmoney") = Val(onsalt(0)("zhushounew").ToString) + Val(onsalt(0)("incomenew").ToString) - Val(onsalt(0)("costnew").ToString) - Val(onsalt(0)("zhuninew").ToString)
                        rptTable.Rows(I)("ontotalmarginMoney") = Val(onsalt(0)("zhushou").ToString) + Val(onsalt(0)("income").ToString) - Val(onsalt(0)("cost").ToString) - Val(onsalt(0)("zhuni").ToString)
                    Else
                        rptTable.Rows(I)("onmarginmoney") = Val(onsalt(0)("zhushounew").ToString) - Val(onsalt(0)("costnew").ToString) - Val(onsalt(0)("zhuninew").ToString)
                        rptTable.Rows(I)("ontotalmarginMoney") = Val(onsalt(0)("zhushou").ToString) - Val(onsalt(0)("cost").ToString) - Val(onsalt(0)("zhuni").ToString)

                    End If

                End If
                Dim dtg As List(Of DataRow) = (From dtrow In nextTable Where dtrow.Field(Of String)("VouCostCenterNo") = rptTable.Rows(I)("Session") Select dtrow).ToList()
                If dtg.Count > 0 Then
                    rptTable.Rows(I)("onmarginmoney") = Format((Val(rptTable.Rows(I)("onmarginmoney")) + Val(dtg(0)("m1").ToString)) / 10000, "0.00")
                    rptTable.Rows(I)("ontotalmarginMoney") = Format((rptTable.Rows(I)("ontotalmarginMoney") + Val(dtg(0)("m2").ToString)) / 10000, "0.00")
                Else
                    rptTable.Rows(I)("onmarginmoney") = Format(Val(rptTable.Rows(I)("onmarginmoney")) / 10000, "0.00")
                    rptTable.Rows(I)("ontotalmarginMoney") = Format(rptTable.Rows(I)("ontotalmarginMoney") / 10000, "0.00")

                End If
                ' Margin growth against last year is computed as in ltype 1, with a prior value of
                ' zero or less treated as 1.
                rptTable.Rows(I)("regulation") = Format((Val(rptTable.Rows(I)("marginmoney")) - Val(rptTable.Rows(I)("onmarginmoney"))) / (IIf(rptTable.Rows(I)("onmarginmoney") > 0, rptTable.Rows(I)("onmarginmoney"), 1)) * 100, "0.00")
                rptTable.Rows(I)("totalregulation") = Format((Val(rptTable.Rows(I)("totalmarginMoney")) - Val(rptTable.Rows(I)("ontotalmarginMoney"))) / (IIf(rptTable.Rows(I)("ontotalmarginMoney") > 0, rptTable.Rows(I)("ontotalmarginMoney"), 1)) * 100, "0.00")

                rptTable.Rows(I)("Session") = GetSessionName(rptTable.Rows(I)("Session").ToString)
            Next


            Dim rptView As DataView = rptTable.DefaultView

            Dim erydt As EnumerableRowCollection(Of DataRow) = From dtrow In rptTable Order By (dtrow("Session").ToString) Select dtrow
            rptView = erydt.AsDataView()
            dt = rptView.ToTable
            Return True
        Else
            ' Any other ltype returns False without touching dt or setting Eorr, and only after
            ' all the queries above have already run.
            Return False
        End If

    End Function

End Class
