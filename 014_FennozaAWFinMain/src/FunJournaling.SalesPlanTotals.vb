' Builds a sales revenue and margin report for a month range within one year by running seven
' queries through G_objService. Two cover voucher totals for the selected period and year-to-date,
' now and one year earlier. Two cover SvcAccount amounts with fee object '4429' for both years,
' and three cover SvcSalesPlan plan amounts for the period, year-to-date and full year. Results
' are merged per profit center into a scratch table ans, keyed by the center numbers returned by
' the current-year voucher query. They are then summed into fixed rows of the caller's dt, from
' which ratio rows are derived and given a percent sign. Failures return False with a message in
' Eorr.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.OleDb


Imports CalvoBex
Imports CalvoBex.FunEnum
Imports AWSysPrevlige
Imports LanleTec
Imports LanleTec.FunEnum

Partial Public Class FunJournaling
    Inherits SvcHBill

    '销售收入报表
    Public Function NewPlanReport(ByVal ltype As Integer, ByVal Begintime As String, ByVal Overtime As String _
                                     , ByVal StrAddsql As String, ByRef dt As DataTable, Optional ByRef Eorr As String = "", Optional ByVal StrAddsqls As String = "") As Boolean
        ' Begintime and Overtime are split by position only: the first four characters give the
        ' year and the last two the month, so the month part must be exactly two digits.
        Dim yearstr As String = Left(Begintime, 4)  '开始年份
        Dim monthstr As String  '开始月份
        Dim monthstrs As String      '结束月份的下一月
        Dim Overmonthstr As String  '结束月份
        Dim Overmonthstrs As String      '结束月份下一月所在的年份
        Dim overstr As String = Left(Overtime, 4)  '结束年份
        Dim str1 As String     '计算收入的时间
        Dim str2 As String
        ' str4 holds the period plan query first and is then reused for the year-to-date plan
        ' query, so each must be executed before str4 is overwritten.
        Dim str4 As String     '查询计划金额的
        Dim str5 As String
        Dim str6 As String
        Dim str8 As String
        Dim str9 As String
        Dim str10 As String
        Dim str11 As String
        Dim str12 As String

        ' The report covers months of a single year, so a range crossing years is rejected before
        ' any query runs.
        If Val(yearstr) <> Val(overstr) Then
            Eorr = "请检查检索条件，范围开始年份需要和范围结束年份相等"
            Return False
        End If
        monthstr = Right(Begintime, 2)
        Overmonthstr = Right(Overtime, 2)
        ' A start month after the end month is rejected; equal months are allowed and give a
        ' one-month period.
        If Val(monthstr) > Val(Overmonthstr) Then
            Eorr = "请检查检索条件，开始月份不能小于结束月份"
            Return False
        End If

        ' monthstrs and Overmonthstrs form the exclusive upper bound: the first day of the month
        ' after the end month. End month "06" gives "07" with the year unchanged, "09" gives "10",
        ' and "11" gives "12". For "12" the result is "01" with Overmonthstrs set to the next
        ' year, so the bound rolls over. The zero padding keeps the bound in yyyy-MM-dd form.
        monthstrs = "" '缓存月份加1
        Overmonthstrs = "" '缓存结束年份
        Overmonthstrs = overstr
        If Val(Overmonthstr) < 9 Then
            monthstrs = "0" & CStr(Val(Overmonthstr) + 1) & ""
        ElseIf Val(Overmonthstr) = 9 Then
            monthstrs = "10"
        ElseIf Val(Overmonthstr) < 12 Then
            monthstrs = "" & CStr(Val(Overmonthstr) + 1) & ""
        Else
            monthstrs = "01"
            Overmonthstrs = "" & CStr(Val(overstr) + 1) & ""
        End If

        '计算本月的金额
        str1 = " and finvoucher.voucherdate>='" & yearstr & "-" & monthstr & "-01 00:00:00.000' and finvoucher.voucherdate<'" & Overmonthstrs & "-" & monthstrs & "-01 00:00:00.000'" & StrAddsql
        ' str1 (above) is the selected period and str2 the year-to-date window from January 1.
        ' Both end before the first of the month after Overtime. Example: start "03" and end "06"
        ' of year Y give Y-03-01 up to before Y-07-01, and Y-01-01 up to before Y-07-01. StrAddsql
        ' is appended as-is, so it must continue the WHERE clause.
        str2 = " and finvoucher.voucherdate>='" & yearstr & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & Overmonthstrs & "-" & monthstrs & "-01 00:00:00.000'" & StrAddsql
        ' Two subqueries grouped by VouCostCenterNo, each inner-joined to MTProfitCenter: a for
        ' the period (columns ending in "new") and b for year-to-date. Each sums credit minus
        ' debit for fee types containing 5101 and 5102, and debit minus credit for those
        ' containing 5401 and 5402. The right join keeps every center with year-to-date rows. A
        ' center with nothing in the period gets null a columns, which Val later reads as 0.
        Dim sssss As String = "select  * from (select  VouCostCenterNo v1,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushounew,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew," _
            & "  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and    FinVoucherFee.VoucherID =FinVoucher.VoucherID  " _
            & "  " & str1 & "  group by VouCostCenterNo)a right join (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income," _
            & " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost from FinVoucherFee ,FinVoucher ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and   FinVoucherFee.VoucherID =FinVoucher.VoucherID  " _
            & "    " & str2 & "   group by VouCostCenterNo)b on a.v1=b.v2   order by a.v1"
        ' dtstr decides which centers appear in the report. If it has no rows, the method stops
        ' here with a message and none of the later queries run.
        Dim dtstr As DataTable = Me.G_objService.DB_ExecSelectSQLTable(sssss, False)  '计算的
        If dtstr.Rows.Count <= 0 Then
            Eorr = "无数据源，请重新输入数据检索条件"
            Return False
        End If

        '查询课辅收入
        str5 = " and svcaccount.lockfeedate>='" & yearstr & "-" & monthstr & "-01 00:00:00.000' and svcaccount.lockfeedate<'" & Overmonthstrs & "-" & monthstrs & "-01 00:00:00.000'"
        ' str5 (above) and str6 apply the same period and year-to-date windows to
        ' svcaccount.lockfeedate. StrAddsql is not appended to these two.
        str6 = " and svcaccount.lockfeedate>='" & yearstr & "-01-01 00:00:00.000' and svcaccount.lockfeedate<'" & Overmonthstrs & "-" & monthstrs & "-01 00:00:00.000'"
        ' Sums TotalFeeAmount per Costcenter for rows with CreditDebitType 0 and FeeObjectNo
        ' '4429': m1 for the period and m2 for year-to-date. The period side is aliased
        ' VouCostCenterNo, which is the key matched against Session later.
        Dim str00 As String = "select * from (select  Costcenter VouCostCenterNo,SUM(TotalFeeAmount) m1 from SvcAccount,FinVoucher"
        str00 &= " ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & str5
        str00 &= " group by Costcenter)a right join (select  Costcenter Costcenter1,SUM(TotalFeeAmount) m2 from SvcAccount,FinVoucher "
        str00 &= "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & str6
        str00 &= "group by Costcenter)b on a.VouCostCenterNo=b.Costcenter1"
        Dim dtstr2 As DataTable = Me.G_objService.DB_ExecSelectSQLTable(str00, False)          '课辅的

        '计算去年的收入
        str8 = " and finvoucher.voucherdate>='" & yearstr - 1 & "-" & monthstr & "-01 00:00:00.000' and finvoucher.voucherdate<'" & Overmonthstrs - 1 & "-" & monthstrs & "-01 00:00:00.000'" & StrAddsql
        ' For the prior-year windows, yearstr - 1 and Overmonthstrs - 1 rely on VB converting the
        ' strings to numbers. For a December end, Overmonthstrs is Y+1, so the prior-year bound
        ' becomes Y-01-01, the end of the previous year.
        str9 = " and finvoucher.voucherdate>='" & yearstr - 1 & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & Overmonthstrs - 1 & "-" & monthstrs & "-01 00:00:00.000'" & StrAddsql
        ' Same query shape as the current-year voucher query, applied to the prior-year windows.
        ' Its rows are matched later by v1, the period side.
        Dim sssss11 As String = "select  * from (select  VouCostCenterNo v1,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushounew,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew," _
            & "  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and    FinVoucherFee.VoucherID =FinVoucher.VoucherID  " _
            & "  " & str8 & "  group by VouCostCenterNo)a right join (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income," _
            & " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and   FinVoucherFee.VoucherID =FinVoucher.VoucherID " _
            & "    " & str9 & "   group by VouCostCenterNo)b on a.v1=b.v2   order by a.v1"
        Dim dtstr22 As DataTable = Me.G_objService.DB_ExecSelectSQLTable(sssss11, False)

        '计算去年的课辅收入
        str10 = " and svcaccount.lockfeedate>='" & yearstr - 1 & "-" & monthstr & "-01 00:00:00.000' and svcaccount.lockfeedate<'" & Overmonthstrs - 1 & "-" & monthstrs & "-01 00:00:00.000'"
        ' Prior-year windows for SvcAccount, built the same way as the voucher ones.
        str11 = " and svcaccount.lockfeedate>='" & yearstr - 1 & "-01-01 00:00:00.000' and svcaccount.lockfeedate<'" & Overmonthstrs - 1 & "-" & monthstrs & "-01 00:00:00.000'"
        ' Same query shape as the current-year SvcAccount query, giving prior-year m1 and m2 per
        ' center.
        Dim strs11 As String = "select * from (select  Costcenter VouCostCenterNo,SUM(TotalFeeAmount) m1 from SvcAccount,FinVoucher"
        strs11 &= "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & str10
        strs11 &= " group by Costcenter)a right join (select  Costcenter Costcenter1,SUM(TotalFeeAmount) m2 from SvcAccount,FinVoucher "
        strs11 &= "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & str11
        strs11 &= "group by Costcenter)b on a.VouCostCenterNo=b.Costcenter1"

        Dim dtstrs3 As DataTable = Me.G_objService.DB_ExecSelectSQLTable(strs11, False)          '课辅的

        str4 = ""
        ' Period plan per center and year. Months are compared against Val of the month strings,
        ' so "03" becomes 3. A left join attaches the prior-year group for the same center whose
        ' summed month value is equal and whose year is one less. StrAddsqls is appended to both
        ' sides. Later code reads only SalesPlanAmount and SalesPlanMarginAcount from the
        ' current-year side.
        str4 = "select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and  SalesPlanYear='" & yearstr & "' and SalesPlanMonth>='" & Val(monthstr) & "' and SalesPlanMonth<='" & Val(Overmonthstr) & "'" & StrAddsqls
        str4 = str4 & " group by SalesPlansessionNo,SalesPlanYear)SvcSalesPlan left join (select SalesPlansessionNo onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"
        str4 = str4 & " SalesPlanYear onSalesPlanYear,sum(SalesPlanMonth) onSalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & yearstr - 1 & "' and SalesPlanMonth>='" & Val(monthstr) & "' and SalesPlanMonth<='" & Val(Overmonthstr) & "'" & StrAddsqls
        str4 = str4 & " group by SalesPlansessionNo,SalesPlanYear)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "
        str4 = str4 & " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"
        '执行查询
        Dim dtstr4 As DataTable = Me.G_objService.DB_ExecSelectSQLTable(str4, False)


        '切片查询一年的计划
        str4 = "select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan    ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & yearstr & "' and SalesPlanMonth>='1' and SalesPlanMonth<='" & Val(Overmonthstr) & "'" & StrAddsqls
        ' Same shape as the period plan query, but months run from 1 through the end month, giving
        ' year-to-date plan values read into dtstr44.
        str4 = str4 & " group by SalesPlansessionNo,SalesPlanYear)SvcSalesPlan left join (select SalesPlansessionNo onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"
        str4 = str4 & " SalesPlanYear onSalesPlanYear,sum(SalesPlanMonth) onSalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & yearstr - 1 & "' and SalesPlanMonth>='1' and SalesPlanMonth<='" & Val(Overmonthstr) & "'" & StrAddsqls
        str4 = str4 & " group by SalesPlansessionNo,SalesPlanYear)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "
        str4 = str4 & " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"
        '执行查询
        Dim dtstr44 As DataTable = Me.G_objService.DB_ExecSelectSQLTable(str4, False)

        '查询全年数据
        str12 = "select  SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan  ,mtprofitcenter  where MTProfitCenter.ProfitCenterNo=SalesPlansessionNo and SalesPlanYear='" & yearstr & "' " & StrAddsqls & " group by SalesPlansessionNo,SalesPlanYear"
        ' Full-year plan per center with no month filter. It is read per center for the annual
        ' columns and also summed over all its rows into dt.
        Dim dtstr00 As DataTable = Me.G_objService.DB_ExecSelectSQLTable(str12, False)


        '共用变量
        Dim oRow As DataRow
        ' ans holds one row per center in untyped (string) columns. Every value written to it is
        ' read back through Val.
        Dim ans As DataTable
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        ans = New DataTable
        ' getNewdt is given dt and the year before any totals are added. The code after it indexes
        ' dt rows 0 to 18 and adds into their amoney and totalmoney columns through Val of the
        ' current contents.
        getNewdt(dt, yearstr)


        ' Column naming: no prefix is the selected period, "total" is year-to-date, "on" is the
        ' prior year, "Plan" is the plan amount, and "annual" is the full-year plan.
        ans.Columns.Add("Session")
        ans.Columns.Add("salesmoney")
        ans.Columns.Add("plansalesmoney")
        ans.Columns.Add("onsalesmoney")
        ans.Columns.Add("marginmoney")
        ans.Columns.Add("marginPlanmoney")
        ans.Columns.Add("onmarginmoney")
        ans.Columns.Add("totalSalesMoney")
        ans.Columns.Add("totalPlanMoney")
        ans.Columns.Add("ontotalSalesMoney")
        ans.Columns.Add("annualsalesplan")
        ans.Columns.Add("totalmarginmoney")
        ans.Columns.Add("totalmarginPlanmoney")
        ans.Columns.Add("ontotalmarginMoney")
        ans.Columns.Add("annualMarginplan")

        ' One ans row per dtstr row. Session comes from V2, the year-to-date side, because the
        ' right join guarantees it is filled.
        For i = 0 To dtstr.Rows.Count - 1
            oRow = ans.NewRow
            oRow("Session") = dtstr.Rows(i).Item("V2").ToString
            ' For center "044" the 5102 sums are left out. For every other center, sales = 5101 +
            ' 5102 − 5402, and margin subtracts the 5401 sum as well. Example: zhushounew 500,
            ' incomenew 100, costnew 50 and zhuninew 300 give sales 550 and margin 250; for "044"
            ' they give 450 and 150.
            If oRow("Session") = "044" Then
                oRow("salesmoney") = Val(dtstr.Rows(i).Item("zhushounew").ToString) - Val(dtstr.Rows(i).Item("costnew").ToString)
                oRow("totalSalesMoney") = Val(dtstr.Rows(i).Item("zhushou").ToString) - Val(dtstr.Rows(i).Item("cost").ToString)
                oRow("marginmoney") = Val(dtstr.Rows(i).Item("zhushounew").ToString) - Val(dtstr.Rows(i).Item("costnew").ToString) - Val(dtstr.Rows(i).Item("zhuninew").ToString)
                oRow("totalmarginMoney") = Val(dtstr.Rows(i).Item("zhushou").ToString) - Val(dtstr.Rows(i).Item("cost").ToString) - Val(dtstr.Rows(i).Item("zhuni").ToString)
            Else
                oRow("salesmoney") = Val(dtstr.Rows(i).Item("zhushounew").ToString) + Val(dtstr.Rows(i).Item("incomenew").ToString) - Val(dtstr.Rows(i).Item("costnew").ToString)
                oRow("totalSalesMoney") = Val(dtstr.Rows(i).Item("zhushou").ToString) + Val(dtstr.Rows(i).Item("income").ToString) - Val(dtstr.Rows(i).Item("cost").ToString)
                oRow("marginmoney") = Val(dtstr.Rows(i).Item("zhushounew").ToString) + Val(dtstr.Rows(i).Item("incomenew").ToString) - Val(dtstr.Rows(i).Item("costnew").ToString) - Val(dtstr.Rows(i).Item("zhuninew").ToString)
                oRow("totalmarginMoney") = Val(dtstr.Rows(i).Item("zhushou").ToString) + Val(dtstr.Rows(i).Item("income").ToString) - Val(dtstr.Rows(i).Item("cost").ToString) - Val(dtstr.Rows(i).Item("zhuni").ToString)
            End If
            ' Plan and prior-year columns start at 0, so centers with no match in the later
            ' lookups still hold numbers for the summing step.
            oRow("plansalesmoney") = 0
            oRow("onsalesmoney") = 0
            oRow("marginPlanmoney") = 0
            oRow("onmarginmoney") = 0
            oRow("totalPlanMoney") = 0
            oRow("ontotalSalesMoney") = 0
            oRow("annualsalesplan") = 0
            oRow("totalmarginPlanmoney") = 0
            oRow("ontotalmarginMoney") = 0
            oRow("annualMarginplan") = 0
            ans.Rows.Add(oRow)
        Next
        '加入计算课辅

        For j As Integer = 0 To ans.Rows.Count - 1
            ' Adds the current-year SvcAccount amounts for the same center: m1 to period sales and
            ' margin, m2 to the year-to-date ones. Each result is then divided by 10000 and
            ' formatted to two decimals. Example: salesmoney 550 plus m1 450 gives 1000, stored as
            ' "0.10".
            Dim aRows = From row In dtstr2 _
                Where (row.Item("VouCostCenterNo").ToString = ans.Rows(j).Item("Session").ToString)
            If aRows.ToList.Count > 0 Then
                ans.Rows(j).Item("salesmoney") = Format((Val(ans.Rows(j).Item("salesmoney")) + Val(aRows.First().Item("m1").ToString)) / 10000, "0.00")
                ans.Rows(j).Item("totalSalesMoney") = Format((Val(ans.Rows(j).Item("totalSalesMoney")) + Val(aRows.First().Item("m2").ToString)) / 10000, "0.00")

                ans.Rows(j).Item("marginmoney") = Format((Val(ans.Rows(j).Item("marginmoney")) + Val(aRows.First().Item("m1").ToString)) / 10000, "0.00")
                ans.Rows(j).Item("totalmarginMoney") = Format((Val(ans.Rows(j).Item("totalmarginMoney")) + Val(aRows.First().Item("m2").ToString)) / 10000, "0.00")
            Else
                ' The no-match branch still divides by 10000, so every actual value is scaled
                ' exactly once whether or not a match exists.
                ans.Rows(j).Item("salesmoney") = Format(Val(ans.Rows(j).Item("salesmoney")) / 10000, "0.00")
                ans.Rows(j).Item("totalSalesMoney") = Format(Val(ans.Rows(j).Item("totalSalesMoney")) / 10000, "0.00")
                ans.Rows(j).Item("marginmoney") = Format(Val(ans.Rows(j).Item("marginmoney")) / 10000, "0.00")
                ans.Rows(j).Item("totalmarginMoney") = Format(Val(ans.Rows(j).Item("totalmarginMoney")) / 10000, "0.00")
            End If

            ' Prior-year voucher values for the center, matched on v1 and using the same "044"
            ' rule as the current year. Without a match, the "on" columns keep their 0.
            Dim bRows = From row In dtstr22 _
                Where (row.Item("v1").ToString = ans.Rows(j).Item("Session").ToString)
            If bRows.ToList.Count > 0 Then
                '年度历史数据
                If ans.Rows(j).Item("Session").ToString = "044" Then
                    ans.Rows(j).Item("onsalesmoney") = Val(bRows.First()("zhushounew").ToString) - Val(bRows.First()("costnew").ToString)
                    ans.Rows(j).Item("ontotalSalesMoney") = Val(bRows.First()("zhushou").ToString) - Val(bRows.First()("cost").ToString)

                    ans.Rows(j).Item("onmarginmoney") = Val(bRows.First()("zhushounew").ToString) - Val(bRows.First()("costnew").ToString) - Val(bRows.First()("zhuninew").ToString)
                    ans.Rows(j).Item("ontotalmarginMoney") = Val(bRows.First()("zhushou").ToString) - Val(bRows.First()("cost").ToString) - Val(bRows.First()("zhuni").ToString)
                Else
                    ans.Rows(j).Item("onsalesmoney") = Val(bRows.First()("zhushounew").ToString) + Val(bRows.First()("incomenew").ToString) - Val(bRows.First()("costnew").ToString)
                    ans.Rows(j).Item("ontotalSalesMoney") = Val(bRows.First()("zhushou").ToString) + Val(bRows.First()("income").ToString) - Val(bRows.First()("cost").ToString)

                    ans.Rows(j).Item("onmarginmoney") = Val(bRows.First()("zhushounew").ToString) + Val(bRows.First()("incomenew").ToString) - Val(bRows.First()("costnew").ToString) - Val(bRows.First()("zhuninew").ToString)
                    ans.Rows(j).Item("ontotalmarginMoney") = Val(bRows.First()("zhushou").ToString) + Val(bRows.First()("income").ToString) - Val(bRows.First()("cost").ToString) - Val(bRows.First()("zhuni").ToString)
                End If
            End If
            ' Adds prior-year SvcAccount m1 and m2 to the "on" columns, then divides by 10000 and
            ' formats, mirroring the current-year step. Unmatched rows become "0.00".
            Dim sRows = From row In dtstrs3 _
                Where (row.Item("VouCostCenterNo").ToString = ans.Rows(j).Item("Session").ToString)
            If sRows.ToList.Count > 0 Then

                ans.Rows(j).Item("onsalesmoney") = Format((Val(ans.Rows(j).Item("onsalesmoney")) + Val(sRows.First().Item("m1").ToString)) / 10000, "0.00")
                ans.Rows(j).Item("ontotalSalesMoney") = Format((ans.Rows(j).Item("ontotalSalesMoney") + Val(sRows.First().Item("m2").ToString)) / 10000, "0.00")

                ans.Rows(j).Item("onmarginmoney") = Format((Val(ans.Rows(j).Item("onmarginmoney")) + Val(sRows.First().Item("m1").ToString)) / 10000, "0.00")
                ans.Rows(j).Item("ontotalmarginMoney") = Format((ans.Rows(j).Item("ontotalmarginMoney") + Val(sRows.First().Item("m2").ToString)) / 10000, "0.00")
            Else
                ans.Rows(j).Item("onsalesmoney") = Format(Val(ans.Rows(j).Item("onsalesmoney")) / 10000, "0.00")
                ans.Rows(j).Item("ontotalSalesMoney") = Format((ans.Rows(j).Item("ontotalSalesMoney")) / 10000, "0.00")

                ans.Rows(j).Item("onmarginmoney") = Format(Val(ans.Rows(j).Item("onmarginmoney")) / 10000, "0.00")
                ans.Rows(j).Item("ontotalmarginMoney") = Format(Val(ans.Rows(j).Item("ontotalmarginMoney")) / 10000, "0.00")
            End If


            '查找年数据
            Dim cRows = From row In dtstr00 _
                Where (row.Item("SalesPlansessionNo").ToString = ans.Rows(j).Item("Session").ToString)
            ' Full-year plan values are copied with two decimals and are not divided by 10000.
            If cRows.ToList.Count > 0 Then
                ans.Rows(j).Item("annualsalesplan") = Format(Val(cRows.First()("SalesPlanAmount").ToString), "0.00")
                ans.Rows(j).Item("annualMarginplan") = Format(Val(cRows.First()("SalesPlanMarginAcount").ToString), "0.00")
            End If

            ' Year-to-date plan values. "totalplanMoney" resolves to the totalPlanMoney column
            ' because DataTable column lookup falls back to a case-insensitive match.
            Dim fRows = From row In dtstr44 _
                Where (row.Item("SalesPlansessionNo").ToString = ans.Rows(j).Item("Session").ToString)
            If fRows.ToList.Count > 0 Then
                ans.Rows(j).Item("totalplanMoney") = Format(Val(fRows.First()("SalesPlanAmount").ToString), "0.00")
                ans.Rows(j).Item("totalmarginPlanmoney") = Format(Val(fRows.First()("SalesPlanMarginAcount").ToString), "0.00")
            End If

            ' Plan values for the selected period, also unscaled.
            Dim dRows = From row In dtstr4 _
                Where (row.Item("SalesPlansessionNo").ToString = ans.Rows(j).Item("Session").ToString)
            If dRows.ToList.Count > 0 Then
                ans.Rows(j).Item("plansalesmoney") = Format(Val(dRows.First()("SalesPlanAmount").ToString), "0.00")
                ans.Rows(j).Item("marginPlanmoney") = Format(Val(dRows.First()("SalesPlanMarginAcount").ToString), "0.00")
            End If
        Next


        '汇总为部门月的报表
        If ans.Rows.Count > 0 Then
            ' Sums every center into dt: row 0 sales, row 1 plan, row 3 prior-year sales, row 7
            ' margin, row 8 margin plan and row 10 prior-year margin. The amoney column takes the
            ' period figure and totalmoney the year-to-date figure.
            For k = 0 To ans.Rows.Count - 1
                dt.Rows(0).Item("amoney") = Val(dt.Rows(0).Item("amoney")) + Val(ans.Rows(k).Item("salesmoney"))
                dt.Rows(1).Item("amoney") = Val(dt.Rows(1).Item("amoney")) + Val(ans.Rows(k).Item("plansalesmoney"))
                dt.Rows(3).Item("amoney") = Val(dt.Rows(3).Item("amoney")) + Val(ans.Rows(k).Item("onsalesmoney"))

                dt.Rows(7).Item("amoney") = Val(dt.Rows(7).Item("amoney")) + Val(ans.Rows(k).Item("marginmoney"))
                dt.Rows(8).Item("amoney") = Val(dt.Rows(8).Item("amoney")) + Val(ans.Rows(k).Item("marginPlanmoney"))
                dt.Rows(10).Item("amoney") = Val(dt.Rows(10).Item("amoney")) + Val(ans.Rows(k).Item("onmarginmoney"))

                dt.Rows(0).Item("totalmoney") = Val(dt.Rows(0).Item("totalmoney")) + Val(ans.Rows(k).Item("totalsalesmoney"))
                dt.Rows(1).Item("totalmoney") = Val(dt.Rows(1).Item("totalmoney")) + Val(ans.Rows(k).Item("totalPlanMoney"))
                dt.Rows(3).Item("totalmoney") = Val(dt.Rows(3).Item("totalmoney")) + Val(ans.Rows(k).Item("ontotalSalesMoney"))

                dt.Rows(7).Item("totalmoney") = Val(dt.Rows(7).Item("totalmoney")) + Val(ans.Rows(k).Item("totalmarginmoney"))
                dt.Rows(8).Item("totalmoney") = Val(dt.Rows(8).Item("totalmoney")) + Val(ans.Rows(k).Item("totalmarginPlanmoney"))
                dt.Rows(10).Item("totalmoney") = Val(dt.Rows(10).Item("totalmoney")) + Val(ans.Rows(k).Item("ontotalmarginMoney"))

            Next

            ' Rows 5 and 12 (totalmoney only) get the full-year sales and margin plans of every
            ' row in dtstr00, including centers that have no row in ans.
            For m = 0 To dtstr00.Rows.Count - 1
                dt.Rows(5).Item("totalmoney") = Val(dt.Rows(5).Item("totalmoney")) + Val(dtstr00.Rows(m).Item("SalesPlanAmount"))
                dt.Rows(12).Item("totalmoney") = Val(dt.Rows(12).Item("totalmoney")) + Val(dtstr00.Rows(m).Item("SalesPlanMarginAcount"))

            Next
            '加数据

            dt.Rows(2).Item("amoney") = Format((Val(dt.Rows(0).Item("amoney")) / IIf(Val(dt.Rows(1).Item("amoney")) <> 0, dt.Rows(1).Item("amoney"), 1)) * 100, "0.00")
            ' Row 2 is actual as a percent of plan (row 0 / row 1 × 100). A zero denominator is
            ' replaced by 1, so the result becomes the numerator × 100. Example: 120 against a
            ' plan of 100 gives "120.00"; 5 against a plan of 0 gives "500.00".
            dt.Rows(2).Item("totalmoney") = Format((Val(dt.Rows(0).Item("totalmoney")) / IIf(Val(dt.Rows(1).Item("totalmoney")) <> 0, dt.Rows(1).Item("totalmoney"), 1)) * 100, "0.00")

            ' Row 4 is growth over the prior year: row 0 / row 3 × 100 − 100. Example: 120 against
            ' 80 gives "50.00".
            dt.Rows(4).Item("amoney") = Format(((Val(dt.Rows(0).Item("amoney")) / IIf(Val(dt.Rows(3).Item("amoney")) <> 0, dt.Rows(3).Item("amoney"), 1)) * 100) - 100, "0.00")
            dt.Rows(4).Item("totalmoney") = Format(((Val(dt.Rows(0).Item("totalmoney")) / IIf(Val(dt.Rows(3).Item("totalmoney")) <> 0, dt.Rows(3).Item("totalmoney"), 1)) * 100) - 100, "0.00")

            ' Row 6 compares year-to-date sales with the full-year plan, so it exists only in
            ' totalmoney.
            dt.Rows(6).Item("totalmoney") = Format((Val(dt.Rows(0).Item("totalmoney")) / IIf(Val(dt.Rows(5).Item("totalmoney")) <> 0, dt.Rows(5).Item("totalmoney"), 1)) * 100, "0.00")

            ' Row 9 is margin as a percent of margin plan (row 7 / row 8), with the same zero
            ' guard.
            dt.Rows(9).Item("amoney") = Format((Val(dt.Rows(7).Item("amoney")) / IIf(Val(dt.Rows(8).Item("amoney")) <> 0, dt.Rows(8).Item("amoney"), 1)) * 100, "0.00")
            dt.Rows(9).Item("totalmoney") = Format((Val(dt.Rows(7).Item("totalmoney")) / IIf(Val(dt.Rows(8).Item("totalmoney")) <> 0, dt.Rows(8).Item("totalmoney"), 1)) * 100, "0.00")

            ' Row 11 is margin growth over the prior year (row 7 / row 10 × 100 − 100).
            dt.Rows(11).Item("amoney") = Format(((Val(dt.Rows(7).Item("amoney")) / IIf(Val(dt.Rows(10).Item("amoney")) <> 0, dt.Rows(10).Item("amoney"), 1)) * 100) - 100, "0.00")
            dt.Rows(11).Item("totalmoney") = Format(((Val(dt.Rows(7).Item("totalmoney")) / IIf(Val(dt.Rows(10).Item("totalmoney")) <> 0, dt.Rows(10).Item("totalmoney"), 1)) * 100) - 100, "0.00")

            ' Row 13 is year-to-date margin against the full-year margin plan (row 7 / row 12),
            ' totalmoney only.
            dt.Rows(13).Item("totalmoney") = Format((Val(dt.Rows(7).Item("totalmoney")) / IIf(Val(dt.Rows(12).Item("totalmoney")) <> 0, dt.Rows(12).Item("totalmoney"), 1)) * 100, "0.00")

            ' Row 14 is the margin rate, margin as a percent of sales (row 7 / row 0).
            dt.Rows(14).Item("amoney") = Format((Val(dt.Rows(7).Item("amoney")) / IIf(Val(dt.Rows(0).Item("amoney")) <> 0, dt.Rows(0).Item("amoney"), 1)) * 100, "0.00")
            dt.Rows(14).Item("totalmoney") = Format((Val(dt.Rows(7).Item("totalmoney")) / IIf(Val(dt.Rows(0).Item("totalmoney")) <> 0, dt.Rows(0).Item("totalmoney"), 1)) * 100, "0.00")

            ' Row 15 is the planned margin rate (row 8 / row 1).
            dt.Rows(15).Item("amoney") = Format((Val(dt.Rows(8).Item("amoney")) / IIf(Val(dt.Rows(1).Item("amoney")) <> 0, dt.Rows(1).Item("amoney"), 1)) * 100, "0.00")
            dt.Rows(15).Item("totalmoney") = Format((Val(dt.Rows(8).Item("totalmoney")) / IIf(Val(dt.Rows(1).Item("totalmoney")) <> 0, dt.Rows(1).Item("totalmoney"), 1)) * 100, "0.00")

            '差异
            dt.Rows(16).Item("amoney") = Format(Val(dt.Rows(14).Item("amoney")) - Val(dt.Rows(15).Item("amoney")), "0.00")
            ' Row 16 is the actual rate minus the planned rate, in percentage points. Example:
            ' 25.00 − 20.00 gives "5.00".
            dt.Rows(16).Item("totalmoney") = Format(Val(dt.Rows(14).Item("totalmoney")) - Val(dt.Rows(15).Item("totalmoney")), "0.00")

            ' Row 17 is the prior-year margin rate (row 10 / row 3).
            dt.Rows(17).Item("amoney") = Format((Val(dt.Rows(10).Item("amoney")) / IIf(Val(dt.Rows(3).Item("amoney")) <> 0, dt.Rows(3).Item("amoney"), 1)) * 100, "0.00")
            dt.Rows(17).Item("totalmoney") = Format((Val(dt.Rows(10).Item("totalmoney")) / IIf(Val(dt.Rows(3).Item("totalmoney")) <> 0, dt.Rows(3).Item("totalmoney"), 1)) * 100, "0.00")

            ' Row 18 is the current margin rate minus the prior-year rate.
            dt.Rows(18).Item("amoney") = Format((Val(dt.Rows(14).Item("amoney")) - Val(dt.Rows(17).Item("amoney"))), "0.00")
            dt.Rows(18).Item("totalmoney") = Format((Val(dt.Rows(14).Item("totalmoney")) - Val(dt.Rows(17).Item("totalmoney"))), "0.00")

            dt.Rows(2).Item("amoney") = "" & dt.Rows(2).Item("amoney") & "%"
            ' Percent signs are appended only after every ratio row has been computed and read as
            ' a number. Rows 0, 1, 3, 5, 7, 8, 10 and 12 stay plain numbers. Rows 6 and 13 get the
            ' suffix only in totalmoney, the one column they fill.
            dt.Rows(2).Item("totalmoney") = "" & dt.Rows(2).Item("totalmoney") & "%"

            dt.Rows(4).Item("amoney") = "" & dt.Rows(4).Item("amoney") & "%"
            dt.Rows(4).Item("totalmoney") = "" & dt.Rows(4).Item("totalmoney") & "%"

            dt.Rows(6).Item("totalmoney") = "" & dt.Rows(6).Item("totalmoney") & "%"

            dt.Rows(9).Item("amoney") = "" & dt.Rows(9).Item("amoney") & "%"
            dt.Rows(9).Item("totalmoney") = "" & dt.Rows(9).Item("totalmoney") & "%"

            dt.Rows(11).Item("amoney") = "" & dt.Rows(11).Item("amoney") & "%"
            dt.Rows(11).Item("totalmoney") = "" & dt.Rows(11).Item("totalmoney") & "%"

            dt.Rows(13).Item("totalmoney") = "" & dt.Rows(13).Item("totalmoney") & "%"

            dt.Rows(14).Item("amoney") = "" & dt.Rows(14).Item("amoney") & "%"
            dt.Rows(14).Item("totalmoney") = "" & dt.Rows(14).Item("totalmoney") & "%"

            dt.Rows(15).Item("amoney") = "" & dt.Rows(15).Item("amoney") & "%"
            dt.Rows(15).Item("totalmoney") = "" & dt.Rows(15).Item("totalmoney") & "%"

            dt.Rows(16).Item("amoney") = "" & dt.Rows(16).Item("amoney") & "%"
            dt.Rows(16).Item("totalmoney") = "" & dt.Rows(16).Item("totalmoney") & "%"

            dt.Rows(17).Item("amoney") = "" & dt.Rows(17).Item("amoney") & "%"
            dt.Rows(17).Item("totalmoney") = "" & dt.Rows(17).Item("totalmoney") & "%"

            dt.Rows(18).Item("amoney") = "" & dt.Rows(18).Item("amoney") & "%"
            dt.Rows(18).Item("totalmoney") = "" & dt.Rows(18).Item("totalmoney") & "%"
            ' dt now holds the summed and derived rows for the caller.
            Return True
        Else
            ' Reached only when ans has no rows, and dt is left with whatever getNewdt put there.
            Return False
        End If

    End Function


End Class
