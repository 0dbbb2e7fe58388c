' Builds a monthly plan-versus-actual business report for a month range within one year, writing
' it into a caller-supplied DataTable prepared by getNewdt. PlanReport first runs SQL aggregates
' over voucher fees, service-account amounts and sales plans. It covers the requested months, the
' year to date, and the same windows one year earlier. It merges these per cost center and month
' into an intermediate table, sums them into numbered rows of dt under amoneyN columns, and then
' derives percentage and difference rows. Whole-period totals come from NewPlanReport and fee rows
' from PlanReportfee, both called afterwards with the same date range and filters.
Imports CalvoBex.SysBaseCargo
Imports AWSvcMain
Imports LanleTec

Partial Public Class FinBusinessAnalysis
    Inherits LanleTec.SvcHBill
   
    ''' <summary>
    ''' Begintime and Overtime are read as a year in the first four characters and a month in the
    ''' last two, so "2023-03" and "202303" both give 2023 and 03. StrAddsql is appended to every
    ''' voucher query and passed to both helper reports. StrAddsqls is appended to every sales-plan
    ''' query, and strsql1 only reaches PlanReportfee. The method returns False with a message in
    ''' Eorr on a bad range or when the first query finds nothing.
    ''' </summary>
    Public Function PlanReport(ByVal ltype As Integer, _
                          ByVal Begintime As String, _
                          ByVal Overtime As String, _
                          ByVal StrAddsql As String, _
                          ByRef dt As DataTable, _
                          Optional ByRef Eorr As String = "", _
                          Optional ByVal StrAddsqls As String = "", _
                          Optional ByVal strsql1 As String = "") As Boolean
        ' Intermediate table with one row per record of the first voucher query, holding actual,
        ' plan and previous-year figures by cost center and month.
        Dim dtbusiness As DataTable
        Dim yearb As String
        Dim monthb As String
        Dim yeare As String
        Dim monthe As String
        ' Left and Right cut by position only, so the separator between year and month is never
        ' inspected.
        yearb = Microsoft.VisualBasic.Left(Begintime, 4)
        monthb = Microsoft.VisualBasic.Right(Begintime, 2)
        yeare = Microsoft.VisualBasic.Left(Overtime, 4)
        monthe = Microsoft.VisualBasic.Right(Overtime, 2)
        ' Val returns 0 for non-numeric text, so two unreadable years compare equal here; the
        ' IsNumeric test below is what rejects them. The message asks for the start year to equal
        ' the end year.
        If Microsoft.VisualBasic.Val(yearb) <> Microsoft.VisualBasic.Val(yeare) Then
            Eorr = "请检查检索条件，范围开始年份需要和范围结束年份相等"
            Return False
        End If
        ' Rejects a start month later than the end month; equal months, meaning a single-month
        ' report, pass.
        If Microsoft.VisualBasic.Val(monthb) > Microsoft.VisualBasic.Val(monthe) Then
            Eorr = "请检查检索条件，开始月份不能小于结束月份"
            Return False
        End If
        ' Runs after the range checks, so a non-numeric start year or start month is caught only
        ' here; the end month is not tested.
        If Not IsNumeric(yearb) Or Not IsNumeric(monthb) Or Not IsNumeric(yeare) Then
            Eorr = "请检查检索条件，日期格式不正确"
            Return False
        End If
        Dim linker1 As Integer
        ' Number of months in the range, counted inclusively: 03 to 05 gives 3. It is passed to
        ' getNewdt and bounds the month loops below.
        linker1 = Microsoft.VisualBasic.Val(monthe) - Microsoft.VisualBasic.Val(monthb) + 1
        Dim strmtime As String = ""
        Dim strmtimeb As String = ""
        ' strmtimeb and strmtime together form the first day of the month after the end month,
        ' which every date filter uses as an exclusive upper bound.
        strmtimeb = yeare
        ' & binds more loosely than arithmetic, so "0" & 3 - 1 + 2 gives "04". Months 1 to 8
        ' become "02" to "09", 9 becomes "10", 10 and 11 become "11" and "12", and 12 rolls over
        ' to "01" of the next year. For example, Overtime "2023-12" yields the bound 2024-01-01.
        If Microsoft.VisualBasic.Val(monthe) < 9 Then
            strmtime = "0" & Microsoft.VisualBasic.Val(monthe) - 1 + 2 & ""
        Else
            If Microsoft.VisualBasic.Val(monthe) = 9 Then
                strmtime = "10"
            Else
                If Microsoft.VisualBasic.Val(monthe) < 12 Then
                    strmtime = "" & Microsoft.VisualBasic.Val(monthe) - 1 + 2 & ""
                Else
                    strmtime = "01"
                    strmtimeb = "" & Microsoft.VisualBasic.Val(yeare) + 1 & ""
                End If
            End If

        End If
        ' Window for the requested months: from the first of the start month up to, but not
        ' including, the first of the month after the end month, followed by the caller's extra
        ' condition.
        Dim StrAddsqlsb() As String = New String() {" and finvoucher.voucherdate>='", yearb, "-", monthb, "-01 00:00:00.000' and finvoucher.voucherdate<'", strmtimeb, "-", strmtime, "-01 00:00:00.000'", StrAddsql}
        Dim StrAddsqlyear As String = String.Concat(StrAddsqlsb)
        ' Year-to-date window with the same exclusive end, starting on 1 January of the report
        ' year.
        Dim Straddsqlzhual() As String = New String() {" and finvoucher.voucherdate>='", yearb, "-01-01 00:00:00.000' and finvoucher.voucherdate<'", strmtimeb, "-", strmtime, "-01 00:00:00.000'", StrAddsql}
        Dim StrAddsqlyearb As String = String.Concat(Straddsqlzhual)
        Dim strsqlb As String
        ' The left part groups voucher fees by cost center, year and month within the requested
        ' window. Its four sums take credit minus debit for fee types whose number contains 5101
        ' or 5102, and debit minus credit for those containing 5401 or 5402.
        strsqlb = "select  * from (select  VouCostCenterNo v1,year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushounew,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew,"
        strsqlb += "  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and    FinVoucherFee.VoucherID =FinVoucher.VoucherID  "
        ' The right join onto year-to-date sums per cost center keeps every center with
        ' year-to-date postings. A center with nothing in the requested months still yields a row,
        ' with empty d1 and d2.
        strsqlb += "  " & StrAddsqlyear & "  group by VouCostCenterNo,year(finvoucher.voucherdate),month(finvoucher.voucherdate) )a right join (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income,"
        strsqlb += " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost from FinVoucherFee ,FinVoucher ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and   FinVoucherFee.VoucherID =FinVoucher.VoucherID  "
        strsqlb += "    " & StrAddsqlyearb & "   group by VouCostCenterNo)b on a.v1=b.v2    order by a.d1,a.d2"

        Dim dtsessionplan As DataTable
        ' Each row of this result later becomes one row of dtbusiness, with Session taken from v2
        ' on the year-to-date side.
        dtsessionplan = G_objService.DB_ExecSelectSQLTable(strsqlb, False)
        ' An empty result ends the method with a message asking for new search conditions; nothing
        ' further is queried and dt is left as passed in.
        If dtsessionplan.Rows.Count = 0 Then
            Eorr = "无数据源，请重新输入数据检索条件"
            Return False
        End If
        Dim Strsvcl As String
        Dim StrAddsqlsbl() As String = New String() {" and svcaccount.lockfeedate>='", yearb, "-", monthb, "-01 00:00:00.000' and svcaccount.lockfeedate<'", strmtimeb, "-", strmtime, "-01 00:00:00.000'"}
        Dim strsvclb As String = String.Concat(StrAddsqlsbl)
        Dim StrAddsqlsz() As String = New String() {" and svcaccount.lockfeedate>='", yearb, "-01-01 00:00:00.000' and svcaccount.lockfeedate<'", strmtimeb, "-", strmtime, "-01 00:00:00.000'"}
        Dim strsvcz As String = String.Concat(StrAddsqlsz)
        ' Service-account amounts with CreditDebitType 0 and FeeObjectNo '4429', linked to
        ' vouchers and profit centers. They are summed per cost center and lock-fee month as m1,
        ' with the year-to-date total m2 left-joined on. Only m1 is read later, where it is added
        ' to monthly sales and margin. StrAddsql is not applied to this query.
        Strsvcl = "select * from (select  Costcenter VouCostCenterNo,year(svcaccount.lockfeedate) d1,month(svcaccount.lockfeedate) d2,SUM(TotalFeeAmount) m1 from SvcAccount,FinVoucher"
        Strsvcl += " ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & strsvclb
        Strsvcl += " group by Costcenter,year(svcaccount.lockfeedate),month(svcaccount.lockfeedate) )a left join (select  Costcenter Costcenter1,SUM(TotalFeeAmount) m2 from SvcAccount,FinVoucher "
        Strsvcl += "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & strsvcz
        Strsvcl += "group by Costcenter)b on a.VouCostCenterNo=b.Costcenter1 "
        Dim dtsessionaccsvc As DataTable
        ' No emptiness check here; rows without a service-account match simply skip the m1
        ' addition.
        dtsessionaccsvc = G_objService.DB_ExecSelectSQLTable(Strsvcl, False)
        ''上年的当期内的累计数以及上年的当期内的费用
        Dim StrAddsqlsbs() As String = New String() {" and finvoucher.voucherdate>='", yearb - 1, "-", monthb, "-01 00:00:00.000' and finvoucher.voucherdate<'", strmtimeb - 1, "-", strmtime, "-01 00:00:00.000'", StrAddsql}
        ' yearb - 1 and strmtimeb - 1 convert the strings to numbers implicitly, shifting both
        ' windows back one year. For Overtime "2023-12" the previous-year end bound becomes
        ' 2023-01-01.
        Dim StrAddsqlyears As String = String.Concat(StrAddsqlsbs)
        Dim Straddsqlzhuals As String
        Dim StrAddsqlsbls() As String = New String() {" and finvoucher.voucherdate>='", yearb - 1, "-01-01 00:00:00.000' and finvoucher.voucherdate<'", strmtimeb - 1, "-", strmtime, "-01 00:00:00.000'", StrAddsql}
        Straddsqlzhuals = String.Concat(StrAddsqlsbls)
        Dim strsql As String
        ' Same query shape as strsqlb, run over the previous year's windows. Its rows are matched
        ' later by session, year minus one and month.
        strsql = "select  * from (select  VouCostCenterNo v1,year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushounew,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew,"
        strsql += "  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and    FinVoucherFee.VoucherID =FinVoucher.VoucherID  "
        strsql += "  " & StrAddsqlyears & "  group by VouCostCenterNo,year(finvoucher.voucherdate) ,month(finvoucher.voucherdate) )a right join (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income,"
        strsql += " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and   FinVoucherFee.VoucherID =FinVoucher.VoucherID "
        strsql += "    " & Straddsqlzhuals & "   group by VouCostCenterNo)b on a.v1=b.v2   order by a.d1,a.d2"
        Dim dtsessiondateweitb As DataTable
        ' No emptiness check; previous-year figures stay 0 where nothing matches.
        dtsessiondateweitb = G_objService.DB_ExecSelectSQLTable(strsql, False)
        Dim Strsvcls As String
        ' Previous-year counterpart of the service-account query, feeding the m1 adjustment of the
        ' previous-year figures.
        Dim StrAddsqlsbls1() As String = New String() {" and svcaccount.lockfeedate>='", yearb - 1, "-", monthb, "-01 00:00:00.000' and svcaccount.lockfeedate<'", strmtimeb - 1, "-", strmtime, "-01 00:00:00.000'"}
        Dim strsvclbs As String = String.Concat(StrAddsqlsbls1)
        Dim StrAddsqlsls1() As String = New String() {" and svcaccount.lockfeedate>='", yearb - 1, "-01-01 00:00:00.000' and svcaccount.lockfeedate<'", strmtimeb - 1, "-", strmtime, "-01 00:00:00.000'"}
        Dim strsvcls1 As String = String.Concat(StrAddsqlsls1)
        Strsvcls = "select * from (select  Costcenter VouCostCenterNo,year(svcaccount.lockfeedate) d1,month(svcaccount.lockfeedate) d2,SUM(TotalFeeAmount) m1 from SvcAccount,FinVoucher"
        Strsvcls = Strsvcls & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & strsvclbs
        Strsvcls += " group by Costcenter,year(svcaccount.lockfeedate),month(svcaccount.lockfeedate))a left join (select  Costcenter Costcenter1,SUM(TotalFeeAmount) m2 from SvcAccount,FinVoucher "
        Strsvcls += "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & strsvcls1
        Strsvcls += "group by Costcenter)b on a.VouCostCenterNo=b.Costcenter1"
        Dim dtsessiondateweitds As DataTable
        dtsessiondateweitds = G_objService.DB_ExecSelectSQLTable(Strsvcls, False)
        ''计划值
        Dim strplan As String = ""
        ' Current-year plan per session and month within the range, left-joined to the previous
        ' year's plan for the same session and month. The months are written through Val, so "03"
        ' becomes '3' in the SQL. StrAddsqls filters both halves.
        Dim StrAddsqlsplan() As String = New String() {"select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,SalesPlanMonth SalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and  SalesPlanYear='", yearb, "' and SalesPlanMonth>='", Val(monthb), "' and SalesPlanMonth<='", Val(monthe), "'", StrAddsqls}
        strplan = String.Concat(StrAddsqlsplan)
        strplan = strplan & " group by SalesPlansessionNo,SalesPlanYear,SvcSalesPlan.SalesPlanMonth)SvcSalesPlan left join (select SalesPlansessionNo onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"
        Dim StrAddsqlsplans() As String = New String() {strplan, " SalesPlanYear onSalesPlanYear,SalesPlanMonth onSalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='", yearb - 1, "' and SalesPlanMonth>='", Val(monthb), "' and SalesPlanMonth<='", Val(monthe), "'", StrAddsqls}
        strplan = String.Concat(StrAddsqlsplans)
        strplan = strplan & " group by SalesPlansessionNo,SalesPlanYear,SvcSalesPlan.SalesPlanMonth)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "
        ' This join condition pairs each plan year with the year before it.
        strplan = strplan & " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"
        Dim dtsessiondateplan As DataTable
        dtsessiondateplan = G_objService.DB_ExecSelectSQLTable(strplan, False)
        'The annual sales and profit margins plan
        Dim strans As String
        ' Same pairing as strplan but from month 1 through the end month, still grouped per month.
        ' Later, only the first matching row per session is read, for the year-to-date plan
        ' columns.
        Dim StrAddsqlsans() As String = New String() {"select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan    ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='", yearb, "' and SalesPlanMonth>='1' and SalesPlanMonth<='", Val(monthe), "'", StrAddsqls}
        strans = String.Concat(StrAddsqlsans)
        strans = strans & " group by SalesPlansessionNo,SalesPlanYear,SvcSalesPlan.SalesPlanMonth)SvcSalesPlan left join (select SalesPlansessionNo onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"
        Dim StrAddsqlsansb() As String = New String() {strans, " SalesPlanYear onSalesPlanYear,sum(SalesPlanMonth) onSalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='", yearb - 1, "' and SalesPlanMonth>='1' and SalesPlanMonth<='", Val(monthe), "'", StrAddsqls}
        strans = String.Concat(StrAddsqlsansb)
        strans = strans & " group by SalesPlansessionNo,SalesPlanYear,SvcSalesPlan.SalesPlanMonth)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "
        strans = strans & " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"
        Dim dtsessiondateplantotal As DataTable
        dtsessiondateplantotal = G_objService.DB_ExecSelectSQLTable(strans, False)
        Dim strplantotal As String
        ' Whole-year plan per session for the report year, with no month filter.
        Dim StrAddsqlsplantotal() As String = {"select  SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan  ,mtprofitcenter  where MTProfitCenter.ProfitCenterNo=SalesPlansessionNo and SalesPlanYear='", yearb, "' ", StrAddsqls, " group by SalesPlansessionNo,SalesPlanYear"}

        strplantotal = String.Concat(StrAddsqlsplantotal)
        Dim dtsessiondateplantotals As DataTable
        dtsessiondateplantotals = G_objService.DB_ExecSelectSQLTable(strplantotal, False)
        dtbusiness = New DataTable
        ' Every later write addresses fixed rows 0 to 42 and columns named amoney0 upwards and
        ' totalmoney, so the table getNewdt produces in dt must have that shape.
        Call getNewdt(dt, yearb, linker1)
        ' Columns are added without a type, so every value is stored as text. Arithmetic below
        ' therefore goes through Val, and the row filters quote the year.
        dtbusiness.Columns.Add("Session")
        dtbusiness.Columns.Add("Year")
        dtbusiness.Columns.Add("Month")
        dtbusiness.Columns.Add("salesmoney")
        dtbusiness.Columns.Add("plansalesmoney")
        dtbusiness.Columns.Add("onsalesmoney")
        dtbusiness.Columns.Add("marginmoney")
        dtbusiness.Columns.Add("marginPlanmoney")
        dtbusiness.Columns.Add("onmarginmoney")
        dtbusiness.Columns.Add("totalSalesMoney")
        dtbusiness.Columns.Add("totalPlanMoney")
        dtbusiness.Columns.Add("ontotalSalesMoney")
        dtbusiness.Columns.Add("annualsalesplan")
        dtbusiness.Columns.Add("totalmarginmoney")
        dtbusiness.Columns.Add("totalmarginPlanmoney")
        dtbusiness.Columns.Add("ontotalmarginMoney")
        dtbusiness.Columns.Add("annualMarginplan")
        ' One row per voucher-query record. Session comes from the year-to-date side, which the
        ' right join always fills.
        For abe As Integer = 0 To dtsessionplan.Rows.Count - 1
            Dim rows As DataRow = dtbusiness.NewRow
            ' Trim strips padding so the "044" test and the later session matches compare bare
            ' codes.
            rows("Session") = Trim(dtsessionplan.Rows(abe)("V2").ToString)
            ' For session "044" the monthly figures leave out incomenew, while its year-to-date
            ' totals still include income.
            If rows("Session") = "044" Then
                ' Sales is zhushounew minus costnew, and margin additionally subtracts zhuninew.
                ' The year-to-date pair follows the same pattern on the unsuffixed sums.
                rows("salesmoney") = Val(dtsessionplan.Rows(abe)("zhushounew").ToString) - Val(dtsessionplan.Rows(abe)("costnew").ToString)
                rows("totalSalesMoney") = Val(dtsessionplan.Rows(abe)("zhushou").ToString) + Val(dtsessionplan.Rows(abe)("income").ToString) - Val(dtsessionplan.Rows(abe)("cost").ToString)
                rows("marginmoney") = Val(dtsessionplan.Rows(abe)("zhushounew").ToString) - Val(dtsessionplan.Rows(abe)("costnew").ToString) - Val(dtsessionplan.Rows(abe)("zhuninew").ToString)
                rows("totalmarginMoney") = Val(dtsessionplan.Rows(abe)("zhushou").ToString) + Val(dtsessionplan.Rows(abe)("income").ToString) - Val(dtsessionplan.Rows(abe)("cost").ToString) - Val(dtsessionplan.Rows(abe)("zhuni").ToString)
            Else
                rows("salesmoney") = Val(dtsessionplan.Rows(abe)("zhushounew").ToString) + Val(dtsessionplan.Rows(abe)("incomenew").ToString) - Val(dtsessionplan.Rows(abe)("costnew").ToString)
                rows("totalSalesMoney") = Val(dtsessionplan.Rows(abe)("zhushou").ToString) + Val(dtsessionplan.Rows(abe)("income").ToString) - Val(dtsessionplan.Rows(abe)("cost").ToString)
                rows("marginmoney") = Val(dtsessionplan.Rows(abe)("zhushounew").ToString) + Val(dtsessionplan.Rows(abe)("incomenew").ToString) - Val(dtsessionplan.Rows(abe)("costnew").ToString) - Val(dtsessionplan.Rows(abe)("zhuninew").ToString)
                rows("totalmarginMoney") = Val(dtsessionplan.Rows(abe)("zhushou").ToString) + Val(dtsessionplan.Rows(abe)("income").ToString) - Val(dtsessionplan.Rows(abe)("cost").ToString) - Val(dtsessionplan.Rows(abe)("zhuni").ToString)
            End If
            rows("Year") = Val(dtsessionplan.Rows(abe)("d1").ToString)
            ' Year and Month are stored as numbers converted to text, so month 3 is "3" rather
            ' than "03". This matches the numeric Month filter used later.
            rows("Month") = Val(dtsessionplan.Rows(abe)("d2").ToString)
            ' Plan and previous-year columns start at 0, so rows without a later match still carry
            ' a number.
            rows("plansalesmoney") = 0
            rows("onsalesmoney") = 0
            rows("marginPlanmoney") = 0
            rows("onmarginmoney") = 0
            rows("totalPlanMoney") = 0
            rows("ontotalSalesMoney") = 0
            rows("annualsalesplan") = 0
            rows("totalmarginPlanmoney") = 0
            rows("ontotalmarginMoney") = 0
            rows("annualMarginplan") = 0
            dtbusiness.Rows.Add(rows)
        Next
        ' Second pass over each row: adds service-account amounts, scales actual figures by
        ' 1/10000, and attaches previous-year and plan values.
        For ac As Integer = 0 To dtbusiness.Rows.Count - 1
            ' Matches on cost center, year and month; when several rows match, only the first is
            ' used.
            Dim rows = From Rs In dtsessionaccsvc Where
                Rs.Item("VouCostCenterNo") = dtbusiness.Rows(ac)("Session") And Rs.Item("d1") = dtbusiness.Rows(ac)("Year") _
            And Rs.Item("d2") = dtbusiness.Rows(ac)("Month")
            If rows.ToList.Count > 0 Then
                ' m1 is added before dividing by 10000 and formatting to two decimals. For
                ' example, salesmoney 1,250,000 with m1 50,000 becomes "130.00". Year-to-date
                ' totals are scaled without the m1 addition.
                dtbusiness.Rows(ac)("salesmoney") = Format((Val(dtbusiness.Rows(ac)("salesmoney")) + Val(rows.First.Item("m1").ToString)) / 10000, "0.00")
                dtbusiness.Rows(ac)("totalSalesMoney") = Format(Val(dtbusiness.Rows(ac)("totalSalesMoney")) / 10000, "0.00")
                dtbusiness.Rows(ac)("marginmoney") = Format((Val(dtbusiness.Rows(ac)("marginmoney")) + Val(rows.First.Item("m1").ToString)) / 10000, "0.00")
                dtbusiness.Rows(ac)("totalmarginMoney") = Format(Val(dtbusiness.Rows(ac)("totalmarginMoney")) / 10000, "0.00")
            Else
                ' Every row is scaled in one branch or the other, so all four actual columns end
                ' up in units of 10000.
                dtbusiness.Rows(ac)("salesmoney") = Format(Val(dtbusiness.Rows(ac)("salesmoney")) / 10000, "0.00")
                dtbusiness.Rows(ac)("totalSalesMoney") = Format(Val(dtbusiness.Rows(ac)("totalSalesMoney")) / 10000, "0.00")
                dtbusiness.Rows(ac)("marginmoney") = Format(Val(dtbusiness.Rows(ac)("marginmoney")) / 10000, "0.00")
                dtbusiness.Rows(ac)("totalmarginMoney") = Format(Val(dtbusiness.Rows(ac)("totalmarginMoney")) / 10000, "0.00")
            End If
            ' Previous-year voucher row for the same session and month, found with year minus one.
            Dim rowsheji = From Rs In dtsessiondateweitb Where
                Rs.Item("v2") = dtbusiness.Rows(ac)("Session") And Rs.Item("d1") = Val(dtbusiness.Rows(ac)("Year")) - 1 _
            And Rs.Item("d2") = dtbusiness.Rows(ac)("Month")
            If rowsheji.ToList.Count > 0 Then
                ' Same "044" rule as above: previous-year monthly figures skip incomenew for that
                ' session.
                If dtbusiness.Rows(ac)("Session").ToString = "044" Then
                    dtbusiness.Rows(ac)("onsalesmoney") = Val(rowsheji.First.Item("zhushounew").ToString) - Val(rowsheji.First.Item("costnew").ToString)
                    dtbusiness.Rows(ac)("onmarginmoney") = Val(rowsheji.First.Item("zhushounew").ToString) - Val(rowsheji.First.Item("costnew").ToString) - Val(rowsheji.First.Item("zhuninew").ToString)
                Else
                    dtbusiness.Rows(ac)("onsalesmoney") = Val(rowsheji.First.Item("zhushounew").ToString) + Val(rowsheji.First.Item("incomenew").ToString) - Val(rowsheji.First.Item("costnew").ToString)
                    dtbusiness.Rows(ac)("onmarginmoney") = Val(rowsheji.First.Item("zhushounew").ToString) + Val(rowsheji.First.Item("incomenew").ToString) - Val(rowsheji.First.Item("costnew").ToString) - Val(rowsheji.First.Item("zhuninew").ToString)
                End If
            End If
            ' Previous-year service-account row for the same session and month.
            Dim rowsauc = From Rs In dtsessiondateweitds Where
                         Rs.Item("VouCostCenterNo") = dtbusiness.Rows(ac)("Session") And Rs.Item("d1") = Val(dtbusiness.Rows(ac)("Year")) - 1 _
                       And Rs.Item("d2") = dtbusiness.Rows(ac)("Month")
            ' Previous-year figures are scaled by 10000 whether or not a service-account row
            ' matched. Without any voucher match they stay 0 and become "0.00".
            If rowsauc.ToList.Count > 0 Then
                dtbusiness.Rows(ac)("onsalesmoney") = Format((Val(dtbusiness.Rows(ac)("onsalesmoney")) + Val(rowsauc.First.Item("m1").ToString)) / 10000, "0.00")
                dtbusiness.Rows(ac)("onmarginmoney") = Format((Val(dtbusiness.Rows(ac)("onmarginmoney")) + Val(rowsauc.First.Item("m1").ToString)) / 10000, "0.00")
            Else
                dtbusiness.Rows(ac)("onsalesmoney") = Format(Val(dtbusiness.Rows(ac)("onsalesmoney")) / 10000, "0.00")
                dtbusiness.Rows(ac)("onmarginmoney") = Format(Val(dtbusiness.Rows(ac)("onmarginmoney")) / 10000, "0.00")
            End If

            ' Year-to-date plan from the first matching plan row for the session. Plan values are
            ' formatted but not divided by 10000.
            Dim fee = From Rs In dtsessiondateplantotal _
                      Where Rs.Item("salesplansessionno") = dtbusiness.Rows(ac)("Session")
            If fee.ToList.Count > 0 Then
                ' DataRow lookup by name falls back to a case-insensitive match, so
                ' "totalplanMoney" reaches the declared totalPlanMoney column.
                dtbusiness.Rows(ac)("totalplanMoney") = Format(Val(fee.First.Item("SalesPlanAmount").ToString), "0.00")
                dtbusiness.Rows(ac)("totalmarginPlanmoney") = Format(Val(fee.First.Item("SalesPlanMarginAcount").ToString), "0.00")
            End If
            ' Monthly plan for the row's session and month. Val on both sides lets "03" and 3
            ' match.
            Dim fees = From Rs In dtsessiondateplan _
                      Where Rs.Item("SalesPlansessionNo") = dtbusiness.Rows(ac)("Session") _
                      And Val(Rs.Item("SalesPlanMonth").ToString) = Val(dtbusiness.Rows(ac)("Month"))
            If fees.ToList.Count > 0 Then
                dtbusiness.Rows(ac)("plansalesmoney") = Format(Val(fees.First.Item("SalesPlanAmount").ToString), "0.00")
                dtbusiness.Rows(ac)("marginPlanmoney") = Format(Val(fees.First.Item("SalesPlanMarginAcount").ToString), "0.00")
            End If
        Next
        ' From here dtbusiness is folded into dt by month, and then ratio, total and fee rows are
        ' derived.
        If dtbusiness.Rows.Count > 0 Then
            ' abr runs from 0 to linker1 inclusive. monthb + abr adds an Integer to a String,
            ' which VB performs numerically, so start month "03" with abr 2 filters month 5 into
            ' column amoney2.
            For abr As Integer = 0 To linker1
                Dim dtview As DataView = dtbusiness.DefaultView
                Dim StrAddsqlss() As String = {"year ='", yearb, "' and Month=", Val(monthb + abr), " "}
                ' Setting RowFilter on DefaultView changes the table's shared view, and ToTable
                ' copies only the filtered rows. Each iteration replaces the filter, for example
                ' with year ='2023' and Month=5.
                dtview.RowFilter = String.Concat(StrAddsqlss)
                Dim dtfuhe As DataTable = dtbusiness.DefaultView.ToTable
                For dd As Integer = 0 To dtfuhe.Rows.Count - 1
                    ' Rows 0, 1 and 3 accumulate actual, plan and previous-year sales; rows 7, 8
                    ' and 10 do the same for margin. Each is summed over all cost centers in that
                    ' month.
                    dt.Rows(0)("amoney" & CStr(abr) & "") = Val(dt.Rows(0)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("salesmoney")) 'sales
                    dt.Rows(1)("amoney" & CStr(abr) & "") = Val(dt.Rows(1)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("plansalesmoney")) 'sales
                    dt.Rows(3)("amoney" & CStr(abr) & "") = Val(dt.Rows(3)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("onsalesmoney")) 'sales
                    dt.Rows(7)("amoney" & CStr(abr) & "") = Val(dt.Rows(7)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("marginmoney")) 'Profit margin
                    dt.Rows(8)("amoney" & CStr(abr) & "") = Val(dt.Rows(8)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("marginPlanmoney")) 'Profit margin
                    dt.Rows(10)("amoney" & CStr(abr) & "") = Val(dt.Rows(10)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("onmarginmoney")) 'Profit margin
                Next
            Next
            ' Ratio pass over the first linker1 month columns. Any divisor equal to 0 is replaced
            ' by 1 through IIf.
            For abrt As Integer = 0 To linker1 - 1
                ' Row 2 is actual over plan sales as a percentage: 120 against 100 gives "120.00".
                dt.Rows(2)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(0)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(1)("amoney" & CStr(abrt) & "")) <> 0, dt.Rows(1)("amoney" & CStr(abrt) & ""), 1)) * 100, "0.00")
                ' Row 4 is growth on the previous year: 120 against 100 gives 120 - 100, that is
                ' "20.00".
                dt.Rows(4)("amoney" & CStr(abrt) & "") = Format(((Val(dt.Rows(0)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(3)("amoney" & CStr(abrt) & "")) <> 0, dt.Rows(3)("amoney" & CStr(abrt) & ""), 1)) * 100) - 100, "0.00")
                dt.Rows(9)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(7)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(8)("amoney" & CStr(abrt) & "")) <> 0, dt.Rows(8)("amoney" & CStr(abrt) & ""), 1)) * 100, "0.00")
                dt.Rows(11)("amoney" & CStr(abrt) & "") = Format(((Val(dt.Rows(7)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(10)("amoney" & CStr(abrt) & "")) <> 0, dt.Rows(10)("amoney" & CStr(abrt) & ""), 1)) * 100) - 100, "0.00")
                ' Row 14 is margin over sales and row 15 planned margin over planned sales, with
                ' row 16 their difference. Rows 17 and 18 do the same against the previous year's
                ' margin rate.
                dt.Rows(14)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(7)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(0)("amoney" & CStr(abrt) & "")) <> 0, dt.Rows(0)("amoney" & CStr(abrt) & ""), 1)) * 100, "0.00")
                dt.Rows(15)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(8)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(1)("amoney" & CStr(abrt) & "")) <> 0, dt.Rows(1)("amoney" & CStr(abrt) & ""), 1)) * 100, "0.00")
                dt.Rows(16)("amoney" & CStr(abrt) & "") = Format(Val(dt.Rows(14)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(15)("amoney" & CStr(abrt) & "")), "0.00")
                dt.Rows(17)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(10)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(3)("amoney" & CStr(abrt) & "")) <> 0, dt.Rows(3)("amoney" & CStr(abrt) & ""), 1)) * 100, "0.00")
                dt.Rows(18)("amoney" & CStr(abrt) & "") = Format(Val(dt.Rows(14)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(17)("amoney" & CStr(abrt) & "")), "0.00")
                ' The % sign is added only after every ratio in this column is computed, because
                ' rows 16 and 18 read rows 14, 15 and 17 as numbers.
                dt.Rows(2)("amoney" & CStr(abrt) & "") = "" & dt.Rows(2)("amoney" & CStr(abrt) & "") & "%"
                dt.Rows(4)("amoney" & CStr(abrt) & "") = "" & dt.Rows(4)("amoney" & CStr(abrt) & "") & "%"
                dt.Rows(9)("amoney" & CStr(abrt) & "") = "" & dt.Rows(9)("amoney" & CStr(abrt) & "") & "%"
                dt.Rows(11)("amoney" & CStr(abrt) & "") = "" & dt.Rows(11)("amoney" & CStr(abrt) & "") & "%"
                dt.Rows(14)("amoney" & CStr(abrt) & "") = "" & dt.Rows(14)("amoney" & CStr(abrt) & "") & "%"
                dt.Rows(15)("amoney" & CStr(abrt) & "") = "" & dt.Rows(15)("amoney" & CStr(abrt) & "") & "%"
                dt.Rows(16)("amoney" & CStr(abrt) & "") = "" & dt.Rows(16)("amoney" & CStr(abrt) & "") & "%"
                dt.Rows(17)("amoney" & CStr(abrt) & "") = "" & dt.Rows(17)("amoney" & CStr(abrt) & "") & "%"
                dt.Rows(18)("amoney" & CStr(abrt) & "") = "" & dt.Rows(18)("amoney" & CStr(abrt) & "") & "%"
            Next
            Dim dtplantotal As DataTable
            dtplantotal = New DataTable
            ' NewPlanReport runs over the same range into a fresh table, with its last two
            ' arguments empty. Its totalmoney values for rows 0 to 18 are copied into dt. ltype is
            ' used only in this call.
            Call NewPlanReport(ltype, Begintime, Overtime, StrAddsql, dtplantotal, "", "")
            ' The copy reads rows 0 to 18, so dtplantotal needs at least 19 rows once it has any.
            If dtplantotal.Rows.Count > 0 Then
                For aebs As Integer = 0 To dtplantotal.Rows.Count - 1
                    dt.Rows(0)("totalmoney") = dtplantotal.Rows(0)("totalmoney")
                    dt.Rows(1)("totalmoney") = dtplantotal.Rows(1)("totalmoney")
                    dt.Rows(2)("totalmoney") = dtplantotal.Rows(2)("totalmoney")
                    dt.Rows(3)("totalmoney") = dtplantotal.Rows(3)("totalmoney")
                    dt.Rows(4)("totalmoney") = dtplantotal.Rows(4)("totalmoney")
                    dt.Rows(5)("totalmoney") = dtplantotal.Rows(5)("totalmoney")
                    dt.Rows(6)("totalmoney") = dtplantotal.Rows(6)("totalmoney")
                    dt.Rows(7)("totalmoney") = dtplantotal.Rows(7)("totalmoney")
                    dt.Rows(8)("totalmoney") = dtplantotal.Rows(8)("totalmoney")
                    dt.Rows(9)("totalmoney") = dtplantotal.Rows(9)("totalmoney")
                    dt.Rows(10)("totalmoney") = dtplantotal.Rows(10)("totalmoney")
                    dt.Rows(11)("totalmoney") = dtplantotal.Rows(11)("totalmoney")
                    dt.Rows(12)("totalmoney") = dtplantotal.Rows(12)("totalmoney")
                    dt.Rows(13)("totalmoney") = dtplantotal.Rows(13)("totalmoney")
                    dt.Rows(14)("totalmoney") = dtplantotal.Rows(14)("totalmoney")
                    dt.Rows(15)("totalmoney") = dtplantotal.Rows(15)("totalmoney")
                    dt.Rows(16)("totalmoney") = dtplantotal.Rows(16)("totalmoney")
                    dt.Rows(17)("totalmoney") = dtplantotal.Rows(17)("totalmoney")
                    dt.Rows(18)("totalmoney") = dtplantotal.Rows(18)("totalmoney")
                Next
            End If
            Dim dtplantotalfee As DataTable
            dtplantotalfee = New DataTable
            ' PlanReportfee gets 0 where ltype would go and strsql1 as its last argument. Its rows
            ' are filtered by year and Month like dtbusiness and carry per-month and total fee
            ' amounts.
            Call PlanReportfee(0, Begintime, Overtime, StrAddsql, dtplantotalfee, "", strsql1)
            ' When PlanReportfee yields nothing or no rows, the fee rows 19 to 42 of dt are not
            ' written.
            If Not dtplantotalfee Is Nothing Then
                If dtplantotalfee.Rows.Count > 0 Then
                    For abr As Integer = 0 To linker1
                        Dim dtview As DataView = dtplantotalfee.DefaultView
                        Dim StrAddsqlss() As String = {"year ='", yearb, "' and Month=", Val(monthb + abr), " "}
                        dtview.RowFilter = String.Concat(StrAddsqlss)
                        Dim dtfuhe As DataTable = dtplantotalfee.DefaultView.ToTable
                        For dd As Integer = 0 To dtfuhe.Rows.Count - 1
                            ' Fee rows use the same month-column scheme as sales, and each amount
                            ' is divided by 10000 before adding, so 35,000 adds 3.50. Rows 19, 20
                            ' and 22 hold actual, plan and previous-year FeeTaxMoney; 24, 25 and
                            ' 27 hold ManagementMoney; 29, 30 and 32 hold OperationMoney. Rows 39
                            ' and 40 hold BonusMoney and its previous-year value.
                            dt.Rows(19)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(19)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("FeeTaxMoney")) / 10000, "0.00")
                            dt.Rows(20)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(20)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("PlanFeeTaxMoney")) / 10000, "0.00")
                            dt.Rows(22)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(22)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("onFeeTaxMoney")) / 10000, "0.00")
                            dt.Rows(24)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(24)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("ManagementMoney")) / 10000, "0.00")
                            dt.Rows(25)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(25)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("PlanManagementMoney")) / 10000, "0.00")
                            dt.Rows(27)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(27)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("onManagementMoney")) / 10000, "0.00")
                            dt.Rows(29)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(29)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("OperationMoney")) / 10000, "0.00")
                            dt.Rows(30)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(30)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("PlanOperationMoney")) / 10000, "0.00")
                            dt.Rows(32)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(32)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("onOperationMoney")) / 10000, "0.00")
                            dt.Rows(39)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(39)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("BonusMoney")) / 10000, "0.00")
                            dt.Rows(40)("amoney" & CStr(abr) & "") = Format(Val(dt.Rows(40)("amoney" & CStr(abr) & "")) + Val(dtfuhe.Rows(dd)("onBonusMoney")) / 10000, "0.00")

                            ' At the end month's last filtered row, the totalmoney cells of the
                            ' fee rows are set from the Total columns of dtplantotalfee, scaled by
                            ' 10000 in the same way.
                            If monthb + abr = monthe And dd = dtfuhe.Rows.Count - 1 Then
                                dt.Rows(19)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("TotalFeeTaxMoney")) / 10000, "0.00")
                                dt.Rows(20)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("TotalPlanFeeTaxMoney")) / 10000, "0.00")
                                dt.Rows(22)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("onTotalFeeTaxMoney")) / 10000, "0.00")
                                dt.Rows(24)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("TotalManagementMoney")) / 10000, "0.00")
                                dt.Rows(25)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("TotalPlanManagementMoney")) / 10000, "0.00")
                                dt.Rows(27)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("onTotalManagementMoney")) / 10000, "0.00")
                                dt.Rows(29)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("TotalOperationMoney")) / 10000, "0.00")
                                dt.Rows(30)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("TotalPlanOperationMoney")) / 10000, "0.00")
                                dt.Rows(32)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("onTotalOperationMoney")) / 10000, "0.00")
                                dt.Rows(39)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("TotalBonusMoney")) / 10000, "0.00")
                                dt.Rows(40)("totalmoney") = Format(Val(dtplantotalfee.Rows(dd)("onTotalBonusMoney")) / 10000, "0.00")
                            End If

                        Next
                    Next
                    ' Fee ratios per month: rows 21, 26 and 31 are actual over plan for the three
                    ' fee kinds, and rows 23, 28 and 33 are growth over the previous year, minus
                    ' 100.
                    For abrt As Integer = 0 To linker1 - 1
                        dt.Rows(21)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(19)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(20)("amoney" & CStr(abrt) & "")) <> 0, Val(dt.Rows(20)("amoney" & CStr(abrt) & "")), 1)) * 100, "0.00")
                        dt.Rows(23)("amoney" & CStr(abrt) & "") = Format(((Val(dt.Rows(19)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(22)("amoney" & CStr(abrt) & "")) <> 0, Val(dt.Rows(22)("amoney" & CStr(abrt) & "")), 1)) * 100) - 100, "0.00")
                        dt.Rows(26)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(24)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(25)("amoney" & CStr(abrt) & "")) <> 0, Val(dt.Rows(25)("amoney" & CStr(abrt) & "")), 1)) * 100, "0.00")
                        dt.Rows(28)("amoney" & CStr(abrt) & "") = Format(((Val(dt.Rows(24)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(27)("amoney" & CStr(abrt) & "")) <> 0, Val(dt.Rows(27)("amoney" & CStr(abrt) & "")), 1)) * 100) - 100, "0.00")
                        dt.Rows(31)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(29)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(30)("amoney" & CStr(abrt) & "")) <> 0, Val(dt.Rows(30)("amoney" & CStr(abrt) & "")), 1)) * 100, "0.00")
                        dt.Rows(33)("amoney" & CStr(abrt) & "") = Format(((Val(dt.Rows(29)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(32)("amoney" & CStr(abrt) & "")) <> 0, Val(dt.Rows(32)("amoney" & CStr(abrt) & "")), 1)) * 100) - 100, "0.00")
                        ' Row 34 is margin minus the three actual fee kinds, so margin 130 less
                        ' fees 20, 15 and 5 gives "90.00". Row 35 does the same on plan figures
                        ' and row 37 on previous-year figures.
                        dt.Rows(34)("amoney" & CStr(abrt) & "") = Format(Val(dt.Rows(7)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(19)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(24)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(29)("amoney" & CStr(abrt) & "")), "0.00")
                        dt.Rows(35)("amoney" & CStr(abrt) & "") = Format(Val(dt.Rows(8)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(20)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(25)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(30)("amoney" & CStr(abrt) & "")), "0.00")
                        ' Row 36 compares row 34 with plan, row 38 compares it with the previous
                        ' year, and row 41 compares bonus with its previous-year value.
                        dt.Rows(36)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(34)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(35)("amoney" & CStr(abrt) & "")) <> 0, Val(dt.Rows(35)("amoney" & CStr(abrt) & "")), 1)) * 100, "0.00")
                        dt.Rows(37)("amoney" & CStr(abrt) & "") = Format(Val(dt.Rows(10)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(22)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(27)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(32)("amoney" & CStr(abrt) & "")), "0.00")
                        dt.Rows(38)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(34)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(37)("amoney" & CStr(abrt) & "")) <> 0, Val(dt.Rows(37)("amoney" & CStr(abrt) & "")), 1)) * 100, "0.00")
                        dt.Rows(41)("amoney" & CStr(abrt) & "") = Format((Val(dt.Rows(39)("amoney" & CStr(abrt) & "")) / IIf(Val(dt.Rows(40)("amoney" & CStr(abrt) & "")) <> 0, Val(dt.Rows(40)("amoney" & CStr(abrt) & "")), 1)) * 100, "0.00")
                        ' Row 42 is row 34's result with bonus row 39 also subtracted; it carries
                        ' no % sign.
                        dt.Rows(42)("amoney" & CStr(abrt) & "") = Format(Val(dt.Rows(7)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(19)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(24)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(29)("amoney" & CStr(abrt) & "")) - Val(dt.Rows(39)("amoney" & CStr(abrt) & "")), "0.00")
                        dt.Rows(21)("amoney" & CStr(abrt) & "") = "" & dt.Rows(21)("amoney" & CStr(abrt) & "") & "%"
                        dt.Rows(23)("amoney" & CStr(abrt) & "") = "" & dt.Rows(23)("amoney" & CStr(abrt) & "") & "%"
                        dt.Rows(26)("amoney" & CStr(abrt) & "") = "" & dt.Rows(26)("amoney" & CStr(abrt) & "") & "%"
                        dt.Rows(28)("amoney" & CStr(abrt) & "") = "" & dt.Rows(28)("amoney" & CStr(abrt) & "") & "%"
                        dt.Rows(31)("amoney" & CStr(abrt) & "") = "" & dt.Rows(31)("amoney" & CStr(abrt) & "") & "%"
                        dt.Rows(33)("amoney" & CStr(abrt) & "") = "" & dt.Rows(33)("amoney" & CStr(abrt) & "") & "%"
                        dt.Rows(36)("amoney" & CStr(abrt) & "") = "" & dt.Rows(36)("amoney" & CStr(abrt) & "") & "%"
                        dt.Rows(38)("amoney" & CStr(abrt) & "") = "" & dt.Rows(38)("amoney" & CStr(abrt) & "") & "%"
                        dt.Rows(41)("amoney" & CStr(abrt) & "") = "" & dt.Rows(41)("amoney" & CStr(abrt) & "") & "%"
                        dt.Rows(42)("amoney" & CStr(abrt) & "") = dt.Rows(42)("amoney" & CStr(abrt) & "")
                    Next
                    ' The same formulas are applied to the totalmoney column, whose rows 7, 8 and
                    ' 10 came from NewPlanReport and whose fee rows came from the end-month pass
                    ' above.
                    dt.Rows(21)("totalmoney") = Format(Val(dt.Rows(19)("totalmoney")) / IIf(Val(dt.Rows(20)("totalmoney")) <> 0, Val(dt.Rows(20)("totalmoney")), 1) * 100, "0.00")
                    dt.Rows(23)("totalmoney") = Format(((Val(dt.Rows(19)("totalmoney")) / IIf(Val(dt.Rows(22)("totalmoney")) <> 0, Val(dt.Rows(22)("totalmoney")), 1)) * 100) - 100, "0.00")
                    dt.Rows(26)("totalmoney") = Format((Val(dt.Rows(24)("totalmoney")) / IIf(Val(dt.Rows(25)("totalmoney")) <> 0, Val(dt.Rows(25)("totalmoney")), 1)) * 100, "0.00")
                    dt.Rows(28)("totalmoney") = Format(((Val(dt.Rows(24)("totalmoney")) / IIf(Val(dt.Rows(27)("totalmoney")) <> 0, Val(dt.Rows(27)("totalmoney")), 1)) * 100) - 100, "0.00")
                    dt.Rows(31)("totalmoney") = Format((Val(dt.Rows(29)("totalmoney")) / IIf(Val(dt.Rows(30)("totalmoney")) <> 0, Val(dt.Rows(30)("totalmoney")), 1)) * 100, "0.00")
                    dt.Rows(33)("totalmoney") = Format(((Val(dt.Rows(29)("totalmoney")) / IIf(Val(dt.Rows(32)("totalmoney")) <> 0, Val(dt.Rows(32)("totalmoney")), 1)) * 100) - 100, "0.00")
                    dt.Rows(34)("totalmoney") = Format(Val(dt.Rows(7)("totalmoney")) - Val(dt.Rows(19)("totalmoney")) - Val(dt.Rows(24)("totalmoney")) - Val(dt.Rows(29)("totalmoney")), "0.00")
                    dt.Rows(35)("totalmoney") = Format(Val(dt.Rows(8)("totalmoney")) - Val(dt.Rows(20)("totalmoney")) - Val(dt.Rows(25)("totalmoney")) - Val(dt.Rows(30)("totalmoney")), "0.00")
                    dt.Rows(36)("totalmoney") = Format((Val(dt.Rows(34)("totalmoney")) / IIf(Val(dt.Rows(35)("totalmoney")) <> 0, dt.Rows(35)("totalmoney"), 1)) * 100, "0.00")
                    dt.Rows(37)("totalmoney") = Format(Val(dt.Rows(10)("totalmoney")) - Val(dt.Rows(22)("totalmoney")) - Val(dt.Rows(27)("totalmoney")) - Val(dt.Rows(32)("totalmoney")), "0.00")
                    dt.Rows(38)("totalmoney") = Format((Val(dt.Rows(34)("totalmoney")) / IIf(Val(dt.Rows(37)("totalmoney")) <> 0, Val(dt.Rows(37)("totalmoney")), 1)) * 100, "0.00")
                    dt.Rows(41)("totalmoney") = Format((Val(dt.Rows(39)("totalmoney")) / IIf(Val(dt.Rows(40)("totalmoney")) <> 0, Val(dt.Rows(40)("totalmoney")), 1)) * 100, "0.00")
                    dt.Rows(42)("totalmoney") = Format(Val(dt.Rows(7)("totalmoney")) - Val(dt.Rows(19)("totalmoney")) - Val(dt.Rows(24)("totalmoney")) - Val(dt.Rows(29)("totalmoney")) - Val(dt.Rows(39)("totalmoney")), "0.00")
                    dt.Rows(21)("totalmoney") = "" & dt.Rows(21)("totalmoney") & "%"
                    dt.Rows(23)("totalmoney") = "" & dt.Rows(23)("totalmoney") & "%"
                    dt.Rows(26)("totalmoney") = "" & dt.Rows(26)("totalmoney") & "%"
                    dt.Rows(28)("totalmoney") = "" & dt.Rows(28)("totalmoney") & "%"
                    dt.Rows(31)("totalmoney") = "" & dt.Rows(31)("totalmoney") & "%"
                    dt.Rows(33)("totalmoney") = "" & dt.Rows(33)("totalmoney") & "%"
                    dt.Rows(36)("totalmoney") = "" & dt.Rows(36)("totalmoney") & "%"
                    dt.Rows(38)("totalmoney") = "" & dt.Rows(38)("totalmoney") & "%"
                    dt.Rows(41)("totalmoney") = "" & dt.Rows(41)("totalmoney") & "%"
                    dt.Rows(42)("totalmoney") = dt.Rows(42)("totalmoney")
                End If
            End If
            ' True is returned whether or not the fee section ran.
            Return True
        Else
            ' Returns False without setting a message in Eorr.
            Return False
        End If
    End Function




End Class
