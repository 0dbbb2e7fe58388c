' Builds a month-by-month sales and margin comparison for one year. It fills the caller's dt by
' comparing actual figures with plan figures and with the same months of the previous year. First
' it checks that the range stays inside one year with the start month not after the end month.
' Then it runs SQL aggregations over voucher fees, SvcAccount amounts and SvcSalesPlan rows, for
' the selected months and year-to-date, in the current and previous year. It merges these per cost
' center and month into the intermediate table pdtEntry. It then sums them into the "amoney" & i
' columns of dt, derives percentage rows, and finally copies the "totalmoney" column from
' NewPlanReport.
Imports CalvoBex
Imports System.Data.SqlClient
Imports LanleTec
Imports DorneZo

Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill
    ''ltype=0:完工进度
    ''ltype=1:收入成本预测
    ''ltype=2:合同及合作情况
    Public Function PlanReport(ByVal ltype As Integer, ByVal Begintime As String, _
                             ByVal Overtime As String, ByVal StrAddsql As String, _
                             ByRef dt As DataTable, Optional ByRef Eorr As String = "", _
                               Optional ByVal StrAddsqls As String = "") As Boolean
        ' Two-digit month that follows the end month; it is the exclusive upper bound of every
        ' date filter below.
        Dim strNew As String
        ' Year of that exclusive upper bound; it differs from the end year only when the end month
        ' is 12.
        Dim Strlasts As String
        Dim StrDate As String
        Dim strsales As String
        Dim StrFee2 As String
        Dim StrFee3 As String

        ' The first four characters are taken as the year and the last two as the month, so
        ' Begintime and Overtime are expected in a form such as "yyyy-MM".
        Dim Stime As String = Microsoft.VisualBasic.Left(Begintime, 4)
        Dim Month As String
        ' Number of months in the range, e.g. start "03" and end "05" give 3; it sizes dt through
        ' getNewdt and bounds the column loops at the end.
        Dim Begin As Integer
        '''<<收入成本>>
        Dim Str2 As String
        Dim Str2Last As String
        ' Voucher fee sums per cost center and month for the range, each joined to that center's
        ' year-to-date sums.
        Dim dtland As DataTable
        ' SvcAccount TotalFeeAmount sums per cost center and month for the range (m1), joined to
        ' the year-to-date sum (m2).
        Dim dtland1 As DataTable

        ' Plan rows per session for months 1 through the end month, joined to the matching
        ' previous-year plan rows.
        Dim dtlandds As DataTable
        ' Whole-year plan totals per session for the current year.
        Dim dtsalesPlan1 As DataTable
        Dim StrsalesPlan1 As String
        Dim StrsalesPlan2 As String
        Dim StrsalesPlan3 As String


        ' End year; it must equal Stime, because all later filters and plan queries use Stime
        ' alone for the current year.
        Dim LfTime As String = Microsoft.VisualBasic.Left(Overtime, 4)

        ' Same query shape as dtland, but run over the previous-year window.
        Dim dtlandAdd As DataTable
        ' Same query shape as dtland1, but run over the previous-year window.
        Dim dtlandAddds As DataTable
        ' Previous-year range filter; the variable is assigned twice, first for voucherdate and
        ' then for lockfeedate.
        Dim StrAddsNext As String
        ' Previous-year year-to-date filter; it is reassigned the same way as StrAddsNext.
        Dim sTRaDD As String

        ' Plan per session and month within the range, joined to the previous year's plan for the
        ' same session and month.
        Dim dtsalesPlan As DataTable
        ' Intermediate table with one row per dtland row; all of its columns are untyped, so
        ' numbers are stored as text and read back with Val.
        Dim pdtEntry As DataTable
        Dim drentry As DataRow


        ' Years are compared numerically with Val, so "2x" style text that is not a number becomes
        ' 0 on both sides only when both are non-numeric.
        If Val(Stime) <> Val(LfTime) Then
            Eorr = "请检查检索条件，范围开始年份需要和范围结束年份相等"
            Return False
        End If

        ' Kept as text with its leading zero so it can be placed directly into the date literals.
        Month = Microsoft.VisualBasic.Right(Begintime, 2)

        Dim LatMonth As String = Microsoft.VisualBasic.Right(Overtime, 2)


        ' Rejects a start month later than the end month; equal months are allowed and give Begin
        ' = 1.
        If Val(Month) > Val(LatMonth) Then
            Eorr = "请检查检索条件，开始月份不能小于结束月份"
            Return False
        Else
            ' Example: months 03 to 05 give 5 - 3 + 1 = 3.
            Begin = Val(LatMonth) - Val(Month) + 1


        End If

        strNew = ""
        Strlasts = ""


        ' The upper-bound year defaults to the end year and only changes in the December branch.
        Strlasts = LfTime

        ' Val(LatMonth) + 1 is evaluated before the & concatenation, so end month "05" gives "0" &
        ' 6 = "06".
        If Val(LatMonth) < 9 Then
            strNew = "0" & Val(LatMonth) + 1 & ""
        ElseIf Val(LatMonth) = 9 Then
            ' Month 9 is handled on its own so that the padding does not produce "010".
            strNew = "10"
        ElseIf Val(LatMonth) < 12 Then
            ' End months 10 and 11 give "11" and "12" without padding.
            strNew = "" & Val(LatMonth) + 1 & ""
        Else
            ' A December end rolls the bound to January 1 of the next year, so the half-open
            ' interval still covers all of December.
            strNew = "01"
            Strlasts = "" & Val(LfTime) + 1 & ""

        End If
        ' Half-open interval from the first day of the start month to the first day of the month
        ' after the end month. StrAddsql is appended verbatim, so it must be a complete
        ' continuation of the WHERE clause.
        StrDate = " and finvoucher.voucherdate>='" & Stime & "-" & Month & "-01 00:00:00.000' and finvoucher.voucherdate<'" & Strlasts & "-" & strNew & "-01 00:00:00.000'" & StrAddsql & ""
        ' Same upper bound, but starting at January 1, which gives the year-to-date window used
        ' for the cumulative columns.
        strsales = " and finvoucher.voucherdate>='" & Stime & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & Strlasts & "-" & strNew & "-01 00:00:00.000'" & StrAddsql & ""

        ''年度收入
        StrFee2 = "select  * from " & _
                      "(select  VouCostCenterNo v1,year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end)" & _
                      " zhushounew,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew," & _
                      "  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew,sum(case when FinFeeTypeNo like '%5402%' then" & _
                      " VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and " & _
                      "   FinVoucherFee.VoucherID =FinVoucher.VoucherID  " & _
                      "  " & StrDate & "  group by VouCostCenterNo,year(finvoucher.voucherdate),month(finvoucher.voucherdate) )a right join" & _
                      " (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income," & _
                      " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost" & _
                      " from FinVoucherFee ,FinVoucher ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and " & _
                      "  FinVoucherFee.VoucherID =FinVoucher.VoucherID  " & _
                      "    " & strsales & "   group by VouCostCenterNo)b on a.v1=b.v2    order by a.d1,a.d2"

        ' Subquery a groups by cost center, year and month within the range, and b gives each
        ' center's year-to-date sums. The right join keeps every center in b, so a center with no
        ' vouchers in the range comes back with null v1, d1, d2 and null monthly columns. Fee
        ' types are matched by substring with LIKE. The 5101 and 5102 groups take credit minus
        ' debit, while the 5401 and 5402 groups take debit minus credit.
        dtland = G_objService.DB_ExecSelectSQLTable(StrFee2, False)

        ' Without any voucher rows the method stops here, before the remaining queries run, and
        ' reports the reason in Eorr.
        If dtland.Rows.Count = 0 Then
            Eorr = "无数据源，请重新输入数据检索条件"
            Return False
        Else


            ' The same window is rebuilt on SvcAccount.lockfeedate; StrAddsql is not appended to
            ' these two filters.
            StrDate = " and svcaccount.lockfeedate>='" & Stime & "-" & Month & "-01 00:00:00.000' and svcaccount.lockfeedate<'" & Strlasts & "-" & strNew & "-01 00:00:00.000'" & ""
            strsales = " and svcaccount.lockfeedate>='" & Stime & "-01-01 00:00:00.000' and svcaccount.lockfeedate<'" & Strlasts & "-" & strNew & "-01 00:00:00.000'" & ""

            ''预收
            Str2 = "select * from (select  Costcenter VouCostCenterNo,year(svcaccount.lockfeedate) d1,month(svcaccount.lockfeedate) d2,SUM(TotalFeeAmount)" & _
                      " m1 from SvcAccount,FinVoucher"
            ' Only SvcAccount rows with CreditDebitType 0 and FeeObjectNo '4429' whose voucher
            ' exists in FinVoucher are summed.
            Str2 = Str2 & " ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID" & _
                    " and  CreditDebitType=0 and FeeObjectNo='4429' " & StrDate & ""

            ' Left join from the monthly rows, so a monthly sum appears only for months that have
            ' entries; m2 is the center's year-to-date total.
            Str2 = Str2 & " group by Costcenter,year(svcaccount.lockfeedate),month(svcaccount.lockfeedate) )a left join (select" & _
                      "  Costcenter Costcenter1,SUM(TotalFeeAmount)" & _
                      " m2 from SvcAccount,FinVoucher "
            Str2 = Str2 & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & strsales & _
                "group by Costcenter)b on a.VouCostCenterNo=b.Costcenter1 "


            ' dtland1 is matched later on VouCostCenterNo, year and month; its m1 is added to the
            ' monthly sales and margin.
            dtland1 = G_objService.DB_ExecSelectSQLTable(Str2, False)

            ' Stime - 1 and Strlasts - 1 turn the text years into numbers through late binding,
            ' giving the previous year. Month and strNew are reused, so the previous-year window
            ' mirrors the current one, including the December rollover.
            StrAddsNext = " and finvoucher.voucherdate>='" & Stime - 1 & "-" & Month & "-01 00:00:00.000' and finvoucher.voucherdate<'" & Strlasts - 1 & "-" & strNew & "-01 00:00:00.000'" & ""
            sTRaDD = " and finvoucher.voucherdate>='" & Stime - 1 & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & Strlasts - 1 & "-" & strNew & "-01 00:00:00.000'" & ""

            ''年度收入
            StrFee3 = "select  * from " & _
                          "(select  VouCostCenterNo v1,year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end)" & _
                          " zhushounew,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew," & _
                          "  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew,sum(case when FinFeeTypeNo like '%5402%' then" & _
                          " VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and " & _
                          "   FinVoucherFee.VoucherID =FinVoucher.VoucherID  " & _
                          "  " & StrAddsNext & "  group by VouCostCenterNo,year(finvoucher.voucherdate) ,month(finvoucher.voucherdate) )a right join" & _
                          " (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income," & _
                          " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost" & _
                          " from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and " & _
                          "  FinVoucherFee.VoucherID =FinVoucher.VoucherID " & _
                          "    " & sTRaDD & "   group by VouCostCenterNo)b on a.v1=b.v2   order by a.d1,a.d2"

            ' Query text is identical to StrFee2 except for the previous-year filters, so the
            ' column names v2, d2, zhushounew and so on are the same.
            dtlandAdd = G_objService.DB_ExecSelectSQLTable(StrFee3, False)


            ''预收

            StrAddsNext = " and svcaccount.lockfeedate>='" & Stime - 1 & "-" & Month & "-01 00:00:00.000' and svcaccount.lockfeedate<'" & Strlasts - 1 & "-" & strNew & "-01 00:00:00.000'" & ""
            ' Previous-year year-to-date filter on lockfeedate, used by the b side of Str2Last.
            sTRaDD = " and svcaccount.lockfeedate>='" & Stime - 1 & "-01-01 00:00:00.000' and svcaccount.lockfeedate<'" & Strlasts - 1 & "-" & strNew & "-01 00:00:00.000'" & ""


            ' Mirrors Str2 for the previous-year window; the result is matched by cost center and
            ' month only.
            Str2Last = "select * from (select  Costcenter VouCostCenterNo,year(svcaccount.lockfeedate) d1,month(svcaccount.lockfeedate) d2,SUM(TotalFeeAmount)" & _
                      " m1 from SvcAccount,FinVoucher"

            Str2Last = Str2Last & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & StrAddsNext & ""
            Str2Last = Str2Last & " group by Costcenter,year(svcaccount.lockfeedate),month(svcaccount.lockfeedate))a left join (select" & _
                      "  Costcenter Costcenter1,SUM(TotalFeeAmount)" & _
                      " m2 from SvcAccount,FinVoucher "

            Str2Last = Str2Last & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & sTRaDD & _
                "group by Costcenter)b on a.VouCostCenterNo=b.Costcenter1"

            ' dtlandAddds supplies the previous-year m1 that is added to onsalesmoney and
            ' onmarginmoney.
            dtlandAddds = G_objService.DB_ExecSelectSQLTable(Str2Last, False)

            '''计划
            StrsalesPlan1 = ""


            ' Current-year plan rows for the selected months, summed per session, year and month.
            ' StrAddsqls is appended verbatim to both the current-year and previous-year
            ' subqueries.
            StrsalesPlan1 = "select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,SalesPlanMonth SalesPlanMonth from SvcSalesPlan " & _
                  "  ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and  SalesPlanYear='" & Stime & "' and SalesPlanMonth>='" & Val(Month) & "' and SalesPlanMonth<='" & Val(LatMonth) & "'" & StrAddsqls

            ' The left join keeps every current-year plan row even when the previous year has no
            ' plan for it.
            StrsalesPlan1 = StrsalesPlan1 & " group by SalesPlansessionNo,SalesPlanYear,SvcSalesPlan.SalesPlanMonth)SvcSalesPlan left join (select SalesPlansessionNo" & _
                      " onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"


            ' Same month range, but SalesPlanYear is Stime - 1, which provides the previous-year
            ' plan on the right side.
            StrsalesPlan1 = StrsalesPlan1 & " SalesPlanYear onSalesPlanYear,SalesPlanMonth onSalesPlanMonth from SvcSalesPlan " & _
                 "  ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and  " & _
                 " SalesPlanYear='" & Stime - 1 & "' and SalesPlanMonth>='" & Val(Month) & "' and SalesPlanMonth<='" & Val(LatMonth) & "'" & StrAddsqls & _
                " group by SalesPlansessionNo,SalesPlanYear,SvcSalesPlan.SalesPlanMonth)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "

            ' Rows pair on session, month and a year one lower, so each current row finds at most
            ' one previous-year group.
            StrsalesPlan1 = StrsalesPlan1 & " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"




            ' Read later by session and month to fill plansalesmoney and marginPlanmoney.
            dtsalesPlan = G_objService.DB_ExecSelectSQLTable(StrsalesPlan1, False)

            ''''年度
            StrsalesPlan2 = "select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth)" & _
                      " SalesPlanMonth from SvcSalesPlan  " & _
                      "  ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & Stime & "' and SalesPlanMonth>='1' and SalesPlanMonth<='" & Val(LatMonth) & "'" & StrAddsqls
            ' The grouping still includes SalesPlanMonth, so dtlandds can hold several rows per
            ' session, one for each month from 1 to the end month.
            StrsalesPlan2 = StrsalesPlan2 & " group by SalesPlansessionNo,SalesPlanYear,SvcSalesPlan.SalesPlanMonth)SvcSalesPlan left join (select SalesPlansessionNo" & _
                      " onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"

            ' Previous-year side of the year-to-date plan join, restricted to the same months.
            StrsalesPlan2 = StrsalesPlan2 & " SalesPlanYear onSalesPlanYear,sum(SalesPlanMonth) onSalesPlanMonth from SvcSalesPlan  " & _
                     " ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   " & _
                     "SalesPlanYear='" & Stime - 1 & "' and SalesPlanMonth>='1' and SalesPlanMonth<='" & Val(LatMonth) & "'" & StrAddsqls & _
                    " group by SalesPlansessionNo,SalesPlanYear,SvcSalesPlan.SalesPlanMonth)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "

            ' Same pairing rule as StrsalesPlan1: session, month, and year plus one.
            StrsalesPlan2 = StrsalesPlan2 & " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"

            ' Only the first row found for a session is read back at the plan lookup below.
            dtlandds = G_objService.DB_ExecSelectSQLTable(StrsalesPlan2, False)

            ''年度预收
            StrsalesPlan3 = "select  SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan " & _
               " ,mtprofitcenter  where MTProfitCenter.ProfitCenterNo=SalesPlansessionNo and SalesPlanYear='" & Stime & "' " & StrAddsqls & _
             " group by SalesPlansessionNo,SalesPlanYear"

            ' No month filter is applied, so each session gets one row with all plan rows of Stime
            ' summed.
            dtsalesPlan1 = G_objService.DB_ExecSelectSQLTable(StrsalesPlan3, False)


            ' New table for the current call, built fresh so nothing carries over between calls.
            pdtEntry = New DataTable

            ' getNewdt receives dt, the year and the month count. The code below then writes dt
            ' rows 0 through 18 in columns "amoney0" onward and "totalmoney", so the table must
            ' already have those rows and columns.
            getNewdt(dt, Stime, Begin)
            '''销售收入,合同费率
            pdtEntry.Columns.Add("Session")
            ' Year and Month come from d1 and d2 and drive the row filter when dt is filled.
            pdtEntry.Columns.Add("Year")
            pdtEntry.Columns.Add("Month")
            '''''本月实际
            pdtEntry.Columns.Add("salesmoney")
            ''''本月计划
            pdtEntry.Columns.Add("plansalesmoney")
            '''''上月实际
            pdtEntry.Columns.Add("onsalesmoney")
            ''''毛利额
            pdtEntry.Columns.Add("marginmoney")

            ' Plan margin for the month and previous-year margin for the month, filled in the
            ' second pass.
            pdtEntry.Columns.Add("marginPlanmoney")
            ' Starts at 0 and is set only when a previous-year voucher row exists for the same
            ' session and month.
            pdtEntry.Columns.Add("onmarginmoney")


            ''累计实际
            pdtEntry.Columns.Add("totalSalesMoney")
            ''''累计计划
            pdtEntry.Columns.Add("totalPlanMoney")
            '''''上月实际
            pdtEntry.Columns.Add("ontotalSalesMoney")
            ''''''年度收入
            pdtEntry.Columns.Add("annualsalesplan")


            ''''毛利额
            pdtEntry.Columns.Add("totalmarginmoney")
            ' Year-to-date plan margin and previous-year cumulative margin, defaulted to 0 below.
            pdtEntry.Columns.Add("totalmarginPlanmoney")
            ' This column is defaulted to 0 below and no later step in this method changes it.
            pdtEntry.Columns.Add("ontotalmarginMoney")
            ''''预计全年实现
            pdtEntry.Columns.Add("annualMarginplan")
            '''''获取营销费用和成本

            For i As Integer = 0 To dtland.Rows.Count - 1

                ' The first pass creates one pdtEntry row per dtland row, with raw amounts that
                ' are not yet scaled.
                drentry = pdtEntry.NewRow()

                ' Session comes from v2, the right-join side, so it is filled even when the center
                ' has no monthly rows.
                drentry("Session") = Trim(dtland.Rows(i)("V2").ToString)

                ' For session "044" the monthly figures leave out incomenew, while the
                ' year-to-date figures still include income. Example: zhushounew 100, incomenew
                ' 20, costnew 10, zhuninew 30 give salesmoney 90 and marginmoney 60 for "044", but
                ' 110 and 80 for any other session.
                If drentry("Session") = "044" Then


                    ' Monthly sales for this session are zhushounew minus costnew.
                    drentry("salesmoney") = Val(dtland.Rows(i)("zhushounew").ToString) - Val(dtland.Rows(i)("costnew").ToString)

                    ''累计
                    drentry("totalSalesMoney") = Val(dtland.Rows(i)("zhushou").ToString) + Val(dtland.Rows(i)("income").ToString) - Val(dtland.Rows(i)("cost").ToString)

                    ''毛利额
                    drentry("marginmoney") = Val(dtland.Rows(i)("zhushounew").ToString) - Val(dtland.Rows(i)("costnew").ToString) - Val(dtland.Rows(i)("zhuninew").ToString)
                    ''累计
                    drentry("totalmarginMoney") = Val(dtland.Rows(i)("zhushou").ToString) + Val(dtland.Rows(i)("income").ToString) - Val(dtland.Rows(i)("cost").ToString) - Val(dtland.Rows(i)("zhuni").ToString)
                Else

                    ' Monthly sales for other sessions are zhushounew plus incomenew minus
                    ' costnew; margin also subtracts zhuninew.
                    drentry("salesmoney") = Val(dtland.Rows(i)("zhushounew").ToString) + Val(dtland.Rows(i)("incomenew").ToString) - Val(dtland.Rows(i)("costnew").ToString)
                    ''累计
                    drentry("totalSalesMoney") = Val(dtland.Rows(i)("zhushou").ToString) + Val(dtland.Rows(i)("income").ToString) - Val(dtland.Rows(i)("cost").ToString)

                    ''毛利额
                    drentry("marginmoney") = Val(dtland.Rows(i)("zhushounew").ToString) + Val(dtland.Rows(i)("incomenew").ToString) - Val(dtland.Rows(i)("costnew").ToString) - Val(dtland.Rows(i)("zhuninew").ToString)
                    ''累计
                    drentry("totalmarginMoney") = Val(dtland.Rows(i)("zhushou").ToString) + Val(dtland.Rows(i)("income").ToString) - Val(dtland.Rows(i)("cost").ToString) - Val(dtland.Rows(i)("zhuni").ToString)
                End If
                ' d1 and d2 are null for centers with no vouchers in the range, and Val of empty
                ' text gives 0. Such rows get Year 0 and Month 0, so the month filter at the end
                ' never selects them.
                drentry("Year") = Val(dtland.Rows(i)("d1").ToString)
                drentry("Month") = Val(dtland.Rows(i)("d2").ToString)
                ' Plan and previous-year columns start at 0 so that the Val reads in later steps
                ' work when no matching row is found.
                drentry("plansalesmoney") = 0
                drentry("onsalesmoney") = 0


                drentry("marginPlanmoney") = 0
                drentry("onmarginmoney") = 0

                ''累计计划
                drentry("totalPlanMoney") = 0
                ''''上月实际
                drentry("ontotalSalesMoney") = 0

                ''''预计全年实现
                drentry("annualsalesplan") = 0

                ''上月实际
                drentry("totalmarginPlanmoney") = 0
                ''''上月实际
                drentry("ontotalmarginMoney") = 0

                ''''预计全年实现
                drentry("annualMarginplan") = 0
                ' Rows are added in dtland order, sorted by year and month through a.d1 and a.d2.
                pdtEntry.Rows.Add(drentry)
            Next

            ' Reused as the result of each of the five lookups; only the First() element of each
            ' match is read.
            Dim SvrRows() As DataRow

            ' The second pass adds matching SvcAccount amounts, scales the actual amounts to units
            ' of ten thousand with two decimals, and attaches plan and previous-year values.
            For i As Integer = 0 To pdtEntry.Rows.Count - 1


                ''年度收入

                SvrRows = (From dr In dtland1 Where dr.Field(Of String)("VouCostCenterNo") = pdtEntry.Rows(i).Item("Session").ToString AndAlso Val(dr.Item("d1").ToString) = Val(pdtEntry.Rows(i).Item("Year").ToString) AndAlso Val(dr.Item("d2").ToString) = Val(pdtEntry.Rows(i).Item("Month").ToString) Select dr).ToArray()
                ' m1 is added only to the monthly sales and margin, not to the year-to-date
                ' totals. Example: salesmoney 150000 plus m1 50000 becomes "20.00".
                If (From dr In SvrRows Select dr).ToList().Count > 0 Then

                    pdtEntry.Rows(i).Item("salesmoney") = Format((Val(pdtEntry.Rows(i).Item("salesmoney")) + Val(SvrRows.First().Item("m1").ToString)) / 10000, "0.00")
                    ' Both branches divide by 10000 exactly once, so every row leaves this block
                    ' in units of ten thousand.
                    pdtEntry.Rows(i).Item("totalSalesMoney") = Format((Val(pdtEntry.Rows(i).Item("totalSalesMoney"))) / 10000, "0.00")

                    pdtEntry.Rows(i).Item("marginmoney") = Format((Val(pdtEntry.Rows(i).Item("marginmoney")) + Val(SvrRows.First().Item("m1").ToString)) / 10000, "0.00")
                    pdtEntry.Rows(i).Item("totalmarginMoney") = Format((Val(pdtEntry.Rows(i).Item("totalmarginMoney"))) / 10000, "0.00")
                Else

                    ' Without a SvcAccount match, the amounts are scaled and formatted unchanged.
                    pdtEntry.Rows(i).Item("salesmoney") = Format((Val(pdtEntry.Rows(i).Item("salesmoney"))) / 10000, "0.00")
                    pdtEntry.Rows(i).Item("totalSalesMoney") = Format((Val(pdtEntry.Rows(i).Item("totalSalesMoney"))) / 10000, "0.00")


                    pdtEntry.Rows(i).Item("marginmoney") = Format((Val(pdtEntry.Rows(i).Item("marginmoney"))) / 10000, "0.00")
                    pdtEntry.Rows(i).Item("totalmarginMoney") = Format((Val(pdtEntry.Rows(i).Item("totalmarginMoney"))) / 10000, "0.00")

                End If
                ''上月收入
                SvrRows = (From dr In dtlandAdd Where dr.Field(Of String)("v2") = pdtEntry.Rows(i).Item("Session").ToString AndAlso Val(dr.Item("d2").ToString) = Val(pdtEntry.Rows(i).Item("Month").ToString) Select dr).ToArray()
                ' Without a match, onsalesmoney and onmarginmoney keep their 0 default until the
                ' next block formats them.
                If (From dr In SvrRows Select dr).ToList().Count > 0 Then
                    ' The same "044" rule as in the first pass keeps the previous-year figures
                    ' comparable with the current ones.
                    If pdtEntry.Rows(i).Item("Session").ToString = "044" Then
                        pdtEntry.Rows(i).Item("onsalesmoney") = Val(SvrRows.First().Item("zhushounew").ToString) - Val(SvrRows.First().Item("costnew").ToString)

                        pdtEntry.Rows(i).Item("onmarginmoney") = Val(SvrRows.First().Item("zhushounew").ToString) - Val(SvrRows.First().Item("costnew").ToString) - Val(SvrRows.First().Item("zhuninew").ToString)
                    Else
                        pdtEntry.Rows(i).Item("onsalesmoney") = Val(SvrRows.First().Item("zhushounew").ToString) + Val(SvrRows.First().Item("incomenew").ToString) - Val(SvrRows.First().Item("costnew").ToString)

                        pdtEntry.Rows(i).Item("onmarginmoney") = Val(SvrRows.First().Item("zhushounew").ToString) + Val(SvrRows.First().Item("incomenew").ToString) - Val(SvrRows.First().Item("costnew").ToString) - Val(SvrRows.First().Item("zhuninew").ToString)
                    End If

                End If


                ' Previous-year SvcAccount amounts matched by cost center and month.
                SvrRows = (From dr In dtlandAddds Where dr.Field(Of String)("VouCostCenterNo") = pdtEntry.Rows(i).Item("Session").ToString AndAlso Val(dr.Item("d2").ToString) = Val(pdtEntry.Rows(i).Item("Month").ToString) Select dr).ToArray()
                ' Scaling by 10000 happens in both branches, so previous-year figures end up in
                ' the same unit as the current actuals.
                If (From dr In SvrRows Select dr).ToList().Count > 0 Then


                    ' Example: an onsalesmoney of 80000 plus an m1 of 20000 becomes "10.00".
                    pdtEntry.Rows(i).Item("onsalesmoney") = Format((Val(pdtEntry.Rows(i).Item("onsalesmoney")) + Val(SvrRows.First().Item("m1").ToString)) / 10000, "0.00")

                    pdtEntry.Rows(i).Item("onmarginmoney") = Format((Val(pdtEntry.Rows(i).Item("onmarginmoney")) + Val(SvrRows.First().Item("m1").ToString)) / 10000, "0.00")
                Else
                    pdtEntry.Rows(i).Item("onsalesmoney") = Format((Val(pdtEntry.Rows(i).Item("onsalesmoney"))) / 10000, "0.00")


                    pdtEntry.Rows(i).Item("onmarginmoney") = Format((Val(pdtEntry.Rows(i).Item("onmarginmoney"))) / 10000, "0.00")
                End If


                '计划
                SvrRows = (From dr In dtlandds Where dr.Field(Of String)("SalesPlansessionNo") = pdtEntry.Rows(i).Item("Session").ToString Select dr).ToArray()
                ' Year-to-date plan values are formatted to two decimals but not divided by 10000.
                If (From dr In SvrRows Select dr).ToList().Count > 0 Then


                    ' The key is spelled "totalplanMoney", which reaches the "totalPlanMoney"
                    ' column because DataTable column lookup falls back to a case-insensitive
                    ' match.
                    pdtEntry.Rows(i).Item("totalplanMoney") = Format((Val(SvrRows.First().Item("SalesPlanAmount").ToString)), "0.00")


                    pdtEntry.Rows(i).Item("totalmarginPlanmoney") = Format((Val(SvrRows.First().Item("SalesPlanMarginAcount").ToString)), "0.00")
                End If


                ' Monthly plan matched by session and month; SalesPlanMonth is compared
                ' numerically through Val.
                SvrRows = (From dr In dtsalesPlan Where dr.Field(Of String)("SalesPlansessionNo") = pdtEntry.Rows(i).Item("Session").ToString AndAlso Val(dr.Item("SalesPlanMonth").ToString) = Val(pdtEntry.Rows(i).Item("Month").ToString) Select dr).ToArray()
                If (From dr In SvrRows Select dr).ToList().Count > 0 Then


                    ' Like the year-to-date plan, the monthly plan values are formatted to two
                    ' decimals without scaling.
                    pdtEntry.Rows(i).Item("plansalesmoney") = Format((Val(SvrRows.First().Item("SalesPlanAmount").ToString)), "0.00")


                    pdtEntry.Rows(i).Item("marginPlanmoney") = Format((Val(SvrRows.First().Item("SalesPlanMarginAcount").ToString)), "0.00")
                End If

            Next

            ' Totals are built in dt column by column. Each "amoney" & i column sums all sessions
            ' for the month that lies i months after the start month.
            If pdtEntry.Rows.Count > 0 Then
                Dim dtResult As DataTable
                ' Val(Month + i) turns the text month into a number, so start "03" with i = 1
                ' filters on Month = 4. The year is compared as text against the stored Year
                ' string.
                For i As Integer = 0 To Begin
                    pdtEntry.DefaultView.RowFilter = "year ='" & Stime & "' and Month=" & Val(Month + i) & " "

                    ' ToTable takes a snapshot of the filtered rows, and the next pass changes the
                    ' filter again.
                    dtResult = pdtEntry.DefaultView.ToTable()

                    For iX As Integer = 0 To dtResult.Rows.Count - 1
                        ' Rows 0, 1, 3, 7, 8 and 10 of dt collect actual sales, planned sales,
                        ' previous-year sales, margin, planned margin and previous-year margin,
                        ' summed across sessions.
                        dt.Rows(0)("amoney" & i & "") = Val(dt.Rows(0)("amoney" & i & "")) + Val(dtResult.Rows(iX).Item("salesmoney"))
                        dt.Rows(1)("amoney" & i & "") = Val(dt.Rows(1)("amoney" & i & "")) + Val(dtResult.Rows(iX).Item("plansalesmoney"))

                        dt.Rows(3)("amoney" & i & "") = Val(dt.Rows(3)("amoney" & i & "")) + Val(dtResult.Rows(iX).Item("onsalesmoney"))

                        dt.Rows(7)("amoney" & i & "") = Val(dt.Rows(7)("amoney" & i & "")) + Val(dtResult.Rows(iX).Item("marginmoney"))
                        dt.Rows(8)("amoney" & i & "") = Val(dt.Rows(8)("amoney" & i & "")) + Val(dtResult.Rows(iX).Item("marginPlanmoney"))

                        dt.Rows(10)("amoney" & i & "") = Val(dt.Rows(10)("amoney" & i & "")) + Val(dtResult.Rows(iX).Item("onmarginmoney"))
                    Next

                Next
                ' When a denominator is 0, IIf divides by 1 instead. Example: actual 12 against
                ' plan 10 gives row 2 = "120.00".
                For i As Integer = 0 To Begin - 1
                    dt.Rows(2)("amoney" & i & "") = Format((Val(dt.Rows(0)("amoney" & i & "")) / IIf(Val(dt.Rows(1)("amoney" & i & "")) = 0, 1, dt.Rows(1)("amoney" & i & ""))) * 100 _
                                                        , "0.00")

                    ' Change against the previous year in percent: actual 12 against previous 10
                    ' gives 12 / 10 * 100 - 100 = "20.00".
                    dt.Rows(4)("amoney" & i & "") = Format((Val(dt.Rows(0)("amoney" & i & "")) / IIf(Val(dt.Rows(3)("amoney" & i & "")) = 0, 1, dt.Rows(3)("amoney" & i & ""))) * 100 - 100 _
                                                     , "0.00")
                    ' Row 9 is the margin against the planned margin, in percent.
                    dt.Rows(9)("amoney" & i & "") = Format((Val(dt.Rows(7)("amoney" & i & "")) / IIf(Val(dt.Rows(8)("amoney" & i & "")) = 0, 1, dt.Rows(8)("amoney" & i & ""))) * 100 _
                                      , "0.00")

                    ' Row 11 is the margin change against the previous-year margin, in percent.
                    dt.Rows(11)("amoney" & i & "") = Format((Val(dt.Rows(7)("amoney" & i & "")) / IIf(Val(dt.Rows(10)("amoney" & i & "")) = 0, 1, dt.Rows(10)("amoney" & i & ""))) * 100 - 100 _
                                                    , "0.00")

                    ' Rows 14 and 15 are the actual and planned margin rates (margin over sales),
                    ' and row 16 is their difference in points.
                    dt.Rows(14)("amoney" & i & "") = Format((Val(dt.Rows(7)("amoney" & i & "")) / IIf(Val(dt.Rows(0)("amoney" & i & "")) = 0, 1, dt.Rows(0)("amoney" & i & ""))) * 100, "0.00")
                    ' The planned margin rate is planned margin divided by planned sales, times
                    ' 100.
                    dt.Rows(15)("amoney" & i & "") = Format((Val(dt.Rows(8)("amoney" & i & "")) / IIf(Val(dt.Rows(1)("amoney" & i & "")) = 0, 1, dt.Rows(1)("amoney" & i & ""))) * 100, "0.00")
                    ' Rows 14 and 15 are still plain numbers here, because the "%" suffix is added
                    ' only afterwards.
                    dt.Rows(16)("amoney" & i & "") = Format(Val(dt.Rows(14)("amoney" & i & "")) - Val(dt.Rows(15)("amoney" & i & "")), "0.00")


                    '''上月本月毛利率同比

                    dt.Rows(17)("amoney" & i & "") = Format((Val(dt.Rows(10)("amoney" & i & "")) / IIf(Val(dt.Rows(3)("amoney" & i & "")) = 0, 1, dt.Rows(3)("amoney" & i & ""))) * 100, "0.00")

                    ' Row 17 divides the previous-year margin by the previous-year sales; row 18
                    ' is the current margin rate minus that rate.
                    dt.Rows(18)("amoney" & i & "") = Format(Val(dt.Rows(14)("amoney" & i & "")) - Val(dt.Rows(17)("amoney" & i & "")), "0.00")

                    ' The "%" suffix is appended after all of the arithmetic, because rows 16 and
                    ' 18 read rows 14, 15 and 17 as numbers above.
                    dt.Rows(2)("amoney" & i & "") = "" & dt.Rows(2)("amoney" & i & "") & "%"
                    dt.Rows(4)("amoney" & i & "") = "" & dt.Rows(4)("amoney" & i & "") & "%"

                    dt.Rows(9)("amoney" & i & "") = "" & dt.Rows(9)("amoney" & i & "") & "%"
                    dt.Rows(11)("amoney" & i & "") = "" & dt.Rows(11)("amoney" & i & "") & "%"
                    dt.Rows(14)("amoney" & i & "") = "" & dt.Rows(14)("amoney" & i & "") & "%"
                    dt.Rows(15)("amoney" & i & "") = "" & dt.Rows(15)("amoney" & i & "") & "%"
                    dt.Rows(16)("amoney" & i & "") = "" & dt.Rows(16)("amoney" & i & "") & "%"
                    dt.Rows(17)("amoney" & i & "") = "" & dt.Rows(17)("amoney" & i & "") & "%"
                    dt.Rows(18)("amoney" & i & "") = "" & dt.Rows(18)("amoney" & i & "") & "%"
                Next
                ' A fresh table that NewPlanReport fills with its own "totalmoney" results.
                Dim dtNewDt As New DataTable

                ' Both the return value and the error text of NewPlanReport are ignored here, and
                ' the same range and filters are passed through.
                NewPlanReport(ltype, Begintime, Overtime, StrAddsql, dtNewDt, "", StrAddsqls)
                ' If NewPlanReport returns no rows, dt's totalmoney column keeps whatever getNewdt
                ' put there.
                If dtNewDt.Rows.Count > 0 Then
                    ' Each pass copies the same cells 0 to 18, so dtNewDt must have at least 19
                    ' rows whenever it has any.
                    For i As Integer = 0 To dtNewDt.Rows.Count - 1

                        ''''累计
                        dt.Rows(0)("totalmoney") = dtNewDt.Rows(0)("totalmoney")
                        ''''预计全年实现
                        dt.Rows(1)("totalmoney") = dtNewDt.Rows(1)("totalmoney")

                        dt.Rows(2)("totalmoney") = dtNewDt.Rows(2)("totalmoney")
                        dt.Rows(3)("totalmoney") = dtNewDt.Rows(3)("totalmoney")
                        dt.Rows(4)("totalmoney") = dtNewDt.Rows(4)("totalmoney")
                        dt.Rows(5)("totalmoney") = dtNewDt.Rows(5)("totalmoney")
                        dt.Rows(6)("totalmoney") = dtNewDt.Rows(6)("totalmoney")
                        dt.Rows(7)("totalmoney") = dtNewDt.Rows(7)("totalmoney")
                        dt.Rows(8)("totalmoney") = dtNewDt.Rows(8)("totalmoney")
                        dt.Rows(9)("totalmoney") = dtNewDt.Rows(9)("totalmoney")
                        dt.Rows(10)("totalmoney") = dtNewDt.Rows(10)("totalmoney")
                        dt.Rows(11)("totalmoney") = dtNewDt.Rows(11)("totalmoney")
                        dt.Rows(12)("totalmoney") = dtNewDt.Rows(12)("totalmoney")
                        dt.Rows(13)("totalmoney") = dtNewDt.Rows(13)("totalmoney")
                        dt.Rows(14)("totalmoney") = dtNewDt.Rows(14)("totalmoney")
                        dt.Rows(15)("totalmoney") = dtNewDt.Rows(15)("totalmoney")
                        dt.Rows(16)("totalmoney") = dtNewDt.Rows(16)("totalmoney")
                        dt.Rows(17)("totalmoney") = dtNewDt.Rows(17)("totalmoney")
                        dt.Rows(18)("totalmoney") = dtNewDt.Rows(18)("totalmoney")

                    Next
                End If
                ' dt now holds the monthly columns and the totalmoney column; True signals that
                ' the report was produced.
                Return True
            Else
                ' This branch is taken when pdtEntry has no rows; Eorr is left unchanged.
                Return False
            End If
        End If

    End Function
End Class
