' Builds a one-year summary table from voucher fee lines, SvcAccount totals and SvcSalesPlan rows,
' comparing a month range and its year-to-date span with the same spans one year earlier. The
' single method first validates the range and works out an exclusive end date. It then runs seven
' SQL queries through G_objService and merges their results, keyed by profit-center session, into
' the working table NHReports. Finally it adds the per-session values into fixed rows of the
' caller's dt and derives percentage rows from those totals, so dt must already have its row
' layout when the sums begin.
Imports CalvoBex

Imports LanleTec


Partial Public Class FinBusinessAnalysis
    Inherits SvcHBill


    ''' <summary>
    ''' Begintime and Overtime are read only through their first four characters (year) and last two
    ''' (month). StrAddsql is appended to every voucher-date filter but not to the lockfeedate
    ''' filters, and StrAddsqls is appended to every plan query. On success dt is filled and True is
    ''' returned; on a rejected range or an empty first query, Eorr is set and False is returned.
    ''' </summary>
    Function NewPlanReport(ltype As Integer, Begintime As String, Overtime As String, StrAddsql As String, ByRef dt As DataTable, Optional ByRef Eorr As String = "", Optional ByVal StrAddsqls As String = "") As Boolean
        Dim Sql1 As String
        Dim Sql21 As String
        Dim Sql15 As String
        Dim Sql16 As String
        Dim Sql18 As String
        Dim Sql19 As String
        Dim Sql3 As String
        Dim Sql5 As String
        Dim Sql6 As String
        Dim Sql7 As String
        Dim Sql8 As String
        Dim beginyear As String
        Dim overyear As String
        Dim beginmonth As String
        Dim overmonth As String
        Dim abegandyear As String
        Dim NHReports As DataTable
        beginyear = Left(Begintime, 4) '**********xx**********起的年份
        overyear = Left(Overtime, 4)
        ' Val compares the years as numbers. Because both years must match, beginyear serves as
        ' the current-year value throughout, and beginyear - 1 serves as the prior year.
        If Val(beginyear) <> Val(overyear) Then
            Eorr = "请检查检索条件，范围开始年份需要和范围结束年份相等"
            Return False
        Else
            beginmonth = Right(Begintime, 2) '*******月份****起
            overmonth = Right(Overtime, 2)
            ' A start month later than the end month is rejected, while equal months give a
            ' one-month range.
            If Val(beginmonth) > Val(overmonth) Then
                Eorr = "请检查检索条件，开始月份不能小于结束月份"
                Return False
            Else

                Dim nowtrtime1 As String ' ***加一个月
                nowtrtime1 = ""
                abegandyear = ""
                ' abegandyear starts as the end year and changes only when the end month is 12,
                ' because the exclusive upper bound then rolls into the next year.
                abegandyear = overyear
                ' nowtrtime1 becomes the two-digit month after the end month. Since + binds
                ' tighter than &, "0" & Val("03") + 1 gives "04"; "09" gives "10", "11" gives
                ' "12", and "12" gives "01" with the year raised by one.
                If Val(overmonth) < 9 Then
                    nowtrtime1 = "0" & Val(overmonth) + 1 & ""
                ElseIf Val(overmonth) = 9 Then
                    nowtrtime1 = "10" & ""
                ElseIf Val(overmonth) < 12 Then
                    nowtrtime1 = "" & Val(overmonth) + 1 & ""
                Else
                    nowtrtime1 = "01"
                    abegandyear = "" & Val(overyear) + 1 & ""
                End If

                ' Sets the period filter. For example, with year 2023, begin month 03 and end
                ' month 05, it becomes voucherdate >= '2023-03-01 00:00:00.000' and < '2023-06-01
                ' 00:00:00.000', so the whole end month is included.
                Sql15 = " and finvoucher.voucherdate>='" & beginyear & "-" & beginmonth & "-01 00:00:00.000' and finvoucher.voucherdate<'" & abegandyear & "-" & nowtrtime1 & "-01 00:00:00.000'" & StrAddsql
                ' Sets the year-to-date filter, which runs from 1 January of the year up to the
                ' same exclusive bound as the period filter.
                Sql16 = " and finvoucher.voucherdate>='" & beginyear & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & abegandyear & "-" & nowtrtime1 & "-01 00:00:00.000'" & StrAddsql
                ' Sets the prior-year year-to-date filter. beginyear - 1 relies on implicit
                ' string-to-number conversion, so 2023 gives 2022. With end month 12, abegandyear
                ' is 2024, so abegandyear - 1 yields the bound 2023-01-01.
                Sql18 = " and finvoucher.voucherdate>='" & beginyear - 1 & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & abegandyear - 1 & "-" & nowtrtime1 & "-01 00:00:00.000'" & StrAddsql

                ' Builds the same period and year-to-date bounds on svcaccount.lockfeedate (Sql19
                ' and Sql5), without StrAddsql.
                Sql19 = " and svcaccount.lockfeedate>='" & beginyear & "-" & beginmonth & "-01 00:00:00.000' and svcaccount.lockfeedate<'" & abegandyear & "-" & nowtrtime1 & "-01 00:00:00.000'"
                Sql5 = " and svcaccount.lockfeedate>='" & beginyear & "-01-01 00:00:00.000' and svcaccount.lockfeedate<'" & abegandyear & "-" & nowtrtime1 & "-01 00:00:00.000'"

                ' Subquery a sums the period (v1, *new columns) and subquery b sums the year to
                ' date (v2), both per VouCostCenterNo limited to centers in MTProfitCenter. Types
                ' matching 5101/5102 take credit minus debit, and types matching 5401/5402 take
                ' debit minus credit; LIKE matches the code anywhere in FinFeeTypeNo. The right
                ' join keeps every center with year-to-date vouchers, and centers without period
                ' vouchers get null a-columns, which read as 0 through ToString and Val.
                Sql1 = "select  * from (select  VouCostCenterNo v1,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushounew," _
                    & "sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew,  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew," _
                    & "sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and    FinVoucherFee.VoucherID =FinVoucher.VoucherID  " _
                    & "  " & Sql15 & "  " _
                    & "group by VouCostCenterNo)a" _
                    & " right join (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income," _
                    & " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost from FinVoucherFee ,FinVoucher ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and   FinVoucherFee.VoucherID =FinVoucher.VoucherID  " _
                    & "    " & Sql16 & "   group by VouCostCenterNo)b" _
                    & " on a.v1=b.v2   order by a.v1"
                Dim oneTable As DataTable
                oneTable = G_objService.DB_ExecSelectSQLTable(Sql1)
                ' Only an empty result here stops the report; every later query may return no
                ' rows, and the affected columns then keep their zero defaults.
                If oneTable.Rows.Count <= 0 Then
                    Eorr = "无数据源，请重新输入数据检索条件"
                    Return False
                End If


                ' Sums TotalFeeAmount per Costcenter over SvcAccount rows linked to a voucher,
                ' with CreditDebitType 0 and FeeObjectNo '4429': m1 covers the period and m2 the
                ' year to date. The right join keeps the year-to-date side, whose key is
                ' Costcenter1.
                Sql3 = "select * from (select  Costcenter VouCostCenterNo,SUM(TotalFeeAmount) m1 from SvcAccount,FinVoucher" _
                    & " ,MTProfitCenter" _
                    & " where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & Sql19 & " group by Costcenter)a" _
                    & " right join (select  Costcenter Costcenter1,SUM(TotalFeeAmount) m2 from SvcAccount,FinVoucher " _
                    & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & Sql5 & "group by Costcenter)b " _
                    & "on a.VouCostCenterNo=b.Costcenter1"
                Dim twoTable As DataTable
                twoTable = G_objService.DB_ExecSelectSQLTable(Sql3)

                ' Sets the prior-year period filter. For 2023-03..05 it gives 2022-03-01 up to but
                ' not including 2022-06-01.
                Sql21 = " and finvoucher.voucherdate>='" & beginyear - 1 & "-" & beginmonth & "-01 00:00:00.000' and finvoucher.voucherdate<'" & abegandyear - 1 & "-" & nowtrtime1 & "-01 00:00:00.000'" & StrAddsql
                ' Uses the same shape as the first query, with the prior-year period in subquery a
                ' and the prior-year year to date in subquery b, so the column names are
                ' identical.
                Sql6 = "select  * from (select  VouCostCenterNo v1,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushounew," _
                    & "sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) incomenew,  sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end) zhuninew," _
                    & "sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) costnew from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and    FinVoucherFee.VoucherID =FinVoucher.VoucherID  " _
                    & "  " & Sql21 & "  " _
                    & "group by VouCostCenterNo)a" _
                    & " right join (select  VouCostCenterNo v2,sum(case when FinFeeTypeNo like '%5101%' then VouCreditFee-VouDebitFee else 0 end) zhushou,sum(case when FinFeeTypeNo like '%5102%' then VouCreditFee-VouDebitFee else 0 end) income," _
                    & " sum(case when FinFeeTypeNo like '%5401%' then VouDebitFee-VouCreditFee else 0 end)zhuni,sum(case when FinFeeTypeNo like '%5402%' then VouDebitFee-VouCreditFee else 0 end ) cost from FinVoucherFee ,FinVoucher   ,MTProfitCenter where VouCostCenterNo=MTProfitCenter.ProfitCenterNo and   FinVoucherFee.VoucherID =FinVoucher.VoucherID " _
                    & "    " & Sql18 & "   group by VouCostCenterNo)b" _
                    & " on a.v1=b.v2   order by a.v1"
                Dim threeTable As DataTable
                threeTable = G_objService.DB_ExecSelectSQLTable(Sql6)

                Sql8 = " and svcaccount.lockfeedate>='" & beginyear - 1 & "-" & beginmonth & "-01 00:00:00.000' and svcaccount.lockfeedate<'" & abegandyear - 1 & "-" & nowtrtime1 & "-01 00:00:00.000'"
                Sql7 = " and svcaccount.lockfeedate>='" & beginyear - 1 & "-01-01 00:00:00.000' and svcaccount.lockfeedate<'" & abegandyear - 1 & "-" & nowtrtime1 & "-01 00:00:00.000'"

                Dim fourtable As DataTable

                ' Runs the SvcAccount query again for the prior year: m1 is the prior-year period
                ' and m2 the prior-year year to date.
                Sql8 = "select * from (select  Costcenter VouCostCenterNo,SUM(TotalFeeAmount) m1 from SvcAccount,FinVoucher" _
                    & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & Sql8 & " group by Costcenter)a" _
                    & " right join (select  Costcenter Costcenter1,SUM(TotalFeeAmount) m2 from SvcAccount,FinVoucher " _
                    & "  ,MTProfitCenter where Costcenter=MTProfitCenter.ProfitCenterNo and  SvcAccount.AccVoucherID =FinVoucher.VoucherID and  CreditDebitType=0 and FeeObjectNo='4429' " & Sql7 & "group by Costcenter)b " _
                    & "on a.VouCostCenterNo=b.Costcenter1"

                fourtable = G_objService.DB_ExecSelectSQLTable(Sql8)


                Sql1 = ""
                ' Sums each session's plan rows for beginyear whose SalesPlanMonth lies between
                ' the begin and end months. Val strips the leading zero, so "03" becomes '3' in
                ' the SQL.
                Sql19 = "select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and  SalesPlanYear='" & beginyear & "' and SalesPlanMonth>='" & Val(beginmonth) & "' and SalesPlanMonth<='" & Val(overmonth) & "'" & StrAddsqls
                Sql19 &= " group by SalesPlansessionNo,SalesPlanYear)SvcSalesPlan"
                Sql19 &= " left join (select SalesPlansessionNo onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"
                Sql19 &= " SalesPlanYear onSalesPlanYear,sum(SalesPlanMonth) onSalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & beginyear - 1 & "' and SalesPlanMonth>='" & Val(beginmonth) & "' and SalesPlanMonth<='" & Val(overmonth) & "'" & StrAddsqls
                ' Left-joins the prior year's plan rows on session, a year difference of one, and
                ' equal summed SalesPlanMonth. Each side is grouped by session and year, so the
                ' join cannot duplicate current-year rows, and only the current-year columns are
                ' read later.
                Sql19 &= " group by SalesPlansessionNo,SalesPlanYear)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "
                Sql19 &= " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"
                Dim nextable As DataTable
                nextable = G_objService.DB_ExecSelectSQLTable(Sql19)


                ' Runs the same plan query with months 1 through the end month, giving
                ' year-to-date plan figures per session.
                Sql1 = "select * from (select SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan    ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & beginyear & "' and SalesPlanMonth>='1' and SalesPlanMonth<='" & Val(overmonth) & "'" & StrAddsqls
                Sql1 &= " group by SalesPlansessionNo,SalesPlanYear)SvcSalesPlan"
                Sql1 &= " left join (select SalesPlansessionNo onSalesPlansessionNo,sum(SalesPlanAmount)  onSalesPlanAmount,sum(SalesPlanMarginAcount) onSalesPlanMarginAcount,"
                Sql1 &= " SalesPlanYear onSalesPlanYear,sum(SalesPlanMonth) onSalesPlanMonth from SvcSalesPlan   ,MTProfitCenter where SvcSalesPlan.SalesPlansessionNo =MTProfitCenter.ProfitCenterNo and   SalesPlanYear='" & beginyear - 1 & "' and SalesPlanMonth>='1' and SalesPlanMonth<='" & Val(overmonth) & "'" & StrAddsqls
                Sql1 &= " group by SalesPlansessionNo,SalesPlanYear)nexts on SvcSalesPlan. SalesPlanMonth=nexts.onSalesPlanMonth "
                Sql1 &= " and SvcSalesPlan.SalesPlansessionNo=nexts.OnSalesPlansessionNo and SvcSalesPlan.SalesPlanYear =nexts.onSalesPlanYear+1"
                Dim fiveTable As DataTable
                fiveTable = G_objService.DB_ExecSelectSQLTable(Sql1)

                ' Sums all plan months of beginyear per session, without a month filter; these
                ' rows feed the annual plan columns and dt rows 5 and 12.
                Sql21 = "select  SalesPlansessionNo,sum(SalesPlanAmount)  SalesPlanAmount,sum(SalesPlanMarginAcount) SalesPlanMarginAcount,SalesPlanYear,sum(SalesPlanMonth) SalesPlanMonth from SvcSalesPlan  ,mtprofitcenter  where MTProfitCenter.ProfitCenterNo=SalesPlansessionNo and SalesPlanYear='" & beginyear & "' " & StrAddsqls
                Sql21 &= " group by SalesPlansessionNo,SalesPlanYear"

                Dim seventable As DataTable
                seventable = G_objService.DB_ExecSelectSQLTable(Sql21)

                Dim ll As Integer
                Dim g As Integer

                Dim drNewReports As DataRow = Nothing
                Dim oneDrs As EnumerableRowCollection(Of DataRow)
                Dim twoDrs As EnumerableRowCollection(Of DataRow)
                Dim threeDrs As EnumerableRowCollection(Of DataRow)
                Dim fourdrs As EnumerableRowCollection(Of DataRow)
                Dim fivedrs As EnumerableRowCollection(Of DataRow)
                Dim sixdrs As EnumerableRowCollection(Of DataRow)


                ' Columns.Add with only a name creates String columns, so every number stored in
                ' NHReports becomes text and is read back with Val.
                NHReports = New DataTable
                ' From here on the code writes to dt rows 0 through 18 in the columns amoney and
                ' totalmoney, so dt must hold those rows and columns after this call.
                getNewdt(dt, beginyear)
                NHReports.Columns.Add("Session")
                NHReports.Columns.Add("salesmoney")
                NHReports.Columns.Add("plansalesmoney")
                NHReports.Columns.Add("onsalesmoney")
                NHReports.Columns.Add("marginmoney")
                NHReports.Columns.Add("marginPlanmoney")
                NHReports.Columns.Add("onmarginmoney")
                NHReports.Columns.Add("totalSalesMoney")
                NHReports.Columns.Add("totalPlanMoney")
                NHReports.Columns.Add("ontotalSalesMoney")
                NHReports.Columns.Add("annualsalesplan")
                NHReports.Columns.Add("totalmarginmoney")
                NHReports.Columns.Add("totalmarginPlanmoney")
                NHReports.Columns.Add("ontotalmarginMoney")
                NHReports.Columns.Add("annualMarginplan")


                ' Creates one NHReports row per center in the first query. Session comes from the
                ' right-join side, so it is always filled, and the "V2" lookup finds column v2
                ' because DataRow column names are case-insensitive.
                For ll = 0 To oneTable.Rows.Count - 1
                    drNewReports = NHReports.NewRow()
                    drNewReports("Session") = oneTable.Rows(ll)("V2").ToString
                    ' Session "044" leaves out income/incomenew. For example, with zhushounew 500,
                    ' incomenew 100, costnew 50 and zhuninew 200, salesmoney is 550 and
                    ' marginmoney is 350, while for "044" they are 450 and 250.
                    If drNewReports("Session") = "044" Then
                        drNewReports("salesmoney") = Val(oneTable.Rows(ll)("zhushounew").ToString) - Val(oneTable.Rows(ll)("costnew").ToString)
                        drNewReports("totalSalesMoney") = Val(oneTable.Rows(ll)("zhushou").ToString) - Val(oneTable.Rows(ll)("cost").ToString)
                        drNewReports("marginmoney") = Val(oneTable.Rows(ll)("zhushounew").ToString) - Val(oneTable.Rows(ll)("costnew").ToString) - Val(oneTable.Rows(ll)("zhuninew").ToString)
                        drNewReports("totalmarginMoney") = Val(oneTable.Rows(ll)("zhushou").ToString) - Val(oneTable.Rows(ll)("cost").ToString) - Val(oneTable.Rows(ll)("zhuni").ToString)
                    Else
                        drNewReports("salesmoney") = Val(oneTable.Rows(ll)("zhushounew").ToString) + Val(oneTable.Rows(ll)("incomenew").ToString) - Val(oneTable.Rows(ll)("costnew").ToString)
                        drNewReports("totalSalesMoney") = Val(oneTable.Rows(ll)("zhushou").ToString) + Val(oneTable.Rows(ll)("income").ToString) - Val(oneTable.Rows(ll)("cost").ToString)
                        drNewReports("marginmoney") = Val(oneTable.Rows(ll)("zhushounew").ToString) + Val(oneTable.Rows(ll)("incomenew").ToString) - Val(oneTable.Rows(ll)("costnew").ToString) - Val(oneTable.Rows(ll)("zhuninew").ToString)
                        drNewReports("totalmarginMoney") = Val(oneTable.Rows(ll)("zhushou").ToString) + Val(oneTable.Rows(ll)("income").ToString) - Val(oneTable.Rows(ll)("cost").ToString) - Val(oneTable.Rows(ll)("zhuni").ToString)
                    End If
                    ' Zero defaults keep Val and the later sums valid for sessions that no other
                    ' table matches.
                    drNewReports("plansalesmoney") = 0
                    drNewReports("onsalesmoney") = 0
                    drNewReports("marginPlanmoney") = 0
                    drNewReports("onmarginmoney") = 0
                    drNewReports("totalPlanMoney") = 0
                    drNewReports("ontotalSalesMoney") = 0
                    drNewReports("annualsalesplan") = 0
                    drNewReports("totalmarginPlanmoney") = 0
                    drNewReports("ontotalmarginMoney") = 0
                    drNewReports("annualMarginplan") = 0
                    NHReports.Rows.Add(drNewReports)
                Next


                ' For each session, the first matching row of each other table is looked up by
                ' Session and only First is used. Block order matters because later blocks read
                ' values written by earlier ones.
                For g = 0 To NHReports.Rows.Count - 1

                    ' Matching uses Costcenter1, the year-to-date side, so m1 may be null (read as
                    ' 0). m1 is added to both period sales and margin, and m2 to both year-to-date
                    ' columns, before dividing by 10000; for example, (550 + 9450) / 10000 gives
                    ' "1.00". The else branch divides as well, so every row ends up in the same
                    ' unit.
                    oneDrs = From dr In twoTable Where dr.Item("Costcenter1").ToString = NHReports.Rows(g).Item("Session").ToString Select dr
                    If oneDrs.ToList.Count > 0 Then
                        NHReports.Rows(g).Item("salesmoney") = Format((Val(NHReports.Rows(g).Item("salesmoney")) + Val(oneDrs.First.Item("m1").ToString)) / 10000, "0.00")
                        NHReports.Rows(g).Item("totalSalesMoney") = Format((Val(NHReports.Rows(g).Item("totalSalesMoney")) + Val(oneDrs.First.Item("m2").ToString)) / 10000, "0.00")
                        NHReports.Rows(g).Item("marginmoney") = Format((Val(NHReports.Rows(g).Item("marginmoney")) + Val(oneDrs.First.Item("m1").ToString)) / 10000, "0.00")
                        NHReports.Rows(g).Item("totalmarginMoney") = Format((Val(NHReports.Rows(g).Item("totalmarginMoney")) + Val(oneDrs.First.Item("m2").ToString)) / 10000, "0.00")

                    Else
                        NHReports.Rows(g).Item("salesmoney") = Format(Val(NHReports.Rows(g).Item("salesmoney")) / 10000, "0.00")
                        NHReports.Rows(g).Item("totalSalesMoney") = Format(Val(NHReports.Rows(g).Item("totalSalesMoney")) / 10000, "0.00")
                        NHReports.Rows(g).Item("marginmoney") = Format(Val(NHReports.Rows(g).Item("marginmoney")) / 10000, "0.00")
                        NHReports.Rows(g).Item("totalmarginMoney") = Format(Val(NHReports.Rows(g).Item("totalmarginMoney")) / 10000, "0.00")

                    End If


                    ' Prior-year figures use the same formulas as the current year and are matched
                    ' on v1, the period side. A session without prior-year period vouchers
                    ' therefore keeps zero for its prior-year year-to-date columns too. Division
                    ' happens in the next block.
                    twoDrs = From dr In threeTable Where dr.Item("v1").ToString = NHReports.Rows(g).Item("Session").ToString Select dr
                    If twoDrs.ToList.Count > 0 Then
                        If NHReports.Rows(g).Item("Session").ToString = "044" Then
                            NHReports.Rows(g).Item("onsalesmoney") = Val(twoDrs.First.Item("zhushounew").ToString) - Val(twoDrs.First.Item("costnew").ToString)
                            NHReports.Rows(g).Item("ontotalSalesMoney") = Val(twoDrs.First.Item("zhushou").ToString) - Val(twoDrs.First.Item("cost").ToString)
                            NHReports.Rows(g).Item("onmarginmoney") = Val(twoDrs.First.Item("zhushounew").ToString) - Val(twoDrs.First.Item("costnew").ToString) - Val(twoDrs.First.Item("zhuninew").ToString)
                            NHReports.Rows(g).Item("ontotalmarginMoney") = Val(twoDrs.First.Item("zhushou").ToString) - Val(twoDrs.First.Item("cost").ToString) - Val(twoDrs.First.Item("zhuni").ToString)

                        Else
                            NHReports.Rows(g).Item("onsalesmoney") = Val(twoDrs.First.Item("zhushounew").ToString) + Val(twoDrs.First.Item("incomenew").ToString) - Val(twoDrs.First.Item("costnew").ToString)
                            NHReports.Rows(g).Item("ontotalSalesMoney") = Val(twoDrs.First.Item("zhushou").ToString) + Val(twoDrs.First.Item("income").ToString) - Val(twoDrs.First.Item("cost").ToString)
                            NHReports.Rows(g).Item("onmarginmoney") = Val(twoDrs.First.Item("zhushounew").ToString) + Val(twoDrs.First.Item("incomenew").ToString) - Val(twoDrs.First.Item("costnew").ToString) - Val(twoDrs.First.Item("zhuninew").ToString)
                            NHReports.Rows(g).Item("ontotalmarginMoney") = Val(twoDrs.First.Item("zhushou").ToString) + Val(twoDrs.First.Item("income").ToString) - Val(twoDrs.First.Item("cost").ToString) - Val(twoDrs.First.Item("zhuni").ToString)
                        End If
                    End If


                    ' This block must follow the previous one because it adds the prior-year
                    ' SvcAccount sums to the values just set, then divides by 10000. When there is
                    ' no match, it still divides the raw values.
                    threeDrs = From dr In fourtable Where dr.Item("Costcenter1").ToString = NHReports.Rows(g).Item("Session").ToString Select dr
                    If threeDrs.ToList.Count > 0 Then
                        NHReports.Rows(g).Item("onsalesmoney") = Format((Val(NHReports.Rows(g).Item("onsalesmoney")) + Val(threeDrs.First.Item("m1").ToString)) / 10000, "0.00")
                        NHReports.Rows(g).Item("ontotalSalesMoney") = Format((NHReports.Rows(g).Item("ontotalSalesMoney") + Val(threeDrs.First.Item("m2").ToString)) / 10000, "0.00")
                        NHReports.Rows(g).Item("onmarginmoney") = Format((Val(NHReports.Rows(g).Item("onmarginmoney")) + Val(threeDrs.First.Item("m1").ToString)) / 10000, "0.00")
                        NHReports.Rows(g).Item("ontotalmarginMoney") = Format((NHReports.Rows(g).Item("ontotalmarginMoney") + Val(threeDrs.First.Item("m2").ToString)) / 10000, "0.00")

                    Else
                        NHReports.Rows(g).Item("onsalesmoney") = Format(Val(NHReports.Rows(g).Item("onsalesmoney")) / 10000, "0.00")
                        NHReports.Rows(g).Item("ontotalSalesMoney") = Format(NHReports.Rows(g).Item("ontotalSalesMoney") / 10000, "0.00")
                        NHReports.Rows(g).Item("onmarginmoney") = Format(Val(NHReports.Rows(g).Item("onmarginmoney")) / 10000, "0.00")
                        NHReports.Rows(g).Item("ontotalmarginMoney") = Format(Val(NHReports.Rows(g).Item("ontotalmarginMoney")) / 10000, "0.00")

                    End If

                    ' Annual plan amounts are only formatted to two decimals, without the 10000
                    ' division applied to the voucher figures.
                    fourdrs = From dr In seventable Where dr.Item("SalesPlansessionNo").ToString = NHReports.Rows(g).Item("Session").ToString Select dr
                    If fourdrs.ToList.Count > 0 Then
                        NHReports.Rows(g).Item("annualsalesplan") = Format(Val(fourdrs.First.Item("SalesPlanAmount").ToString), "0.00")
                        NHReports.Rows(g).Item("annualMarginplan") = Format(Val(fourdrs.First.Item("SalesPlanMarginAcount").ToString), "0.00")
                    End If


                    ' Year-to-date plan figures from fiveTable fill totalPlanMoney and
                    ' totalmarginPlanmoney (the column lookup ignores case).
                    fivedrs = From dr In fiveTable Where dr.Item("SalesPlansessionNo").ToString = NHReports.Rows(g).Item("Session").ToString Select dr
                    If fivedrs.ToList.Count > 0 Then
                        NHReports.Rows(g).Item("totalplanMoney") = Format(Val(fivedrs.First.Item("SalesPlanAmount").ToString), "0.00")
                        NHReports.Rows(g).Item("totalmarginPlanmoney") = Format(Val(fivedrs.First.Item("SalesPlanMarginAcount").ToString), "0.00")
                    End If

                    ' Period plan figures from nextable fill plansalesmoney and marginPlanmoney.
                    sixdrs = From dr In nextable Where dr.Item("SalesPlansessionNo").ToString = NHReports.Rows(g).Item("Session").ToString Select dr
                    If sixdrs.ToList.Count > 0 Then
                        NHReports.Rows(g).Item("plansalesmoney") = Format(Val(sixdrs.First.Item("SalesPlanAmount").ToString), "0.00")
                        NHReports.Rows(g).Item("marginPlanmoney") = Format(Val(sixdrs.First.Item("SalesPlanMarginAcount").ToString), "0.00")
                    End If


                Next


                If NHReports.Rows.Count > 0 Then

                    ' Adds each session into fixed dt rows, with amoney for the period and
                    ' totalmoney for the year to date: row 0 sales, 1 plan, 3 prior year, 7
                    ' margin, 8 margin plan, and 10 prior-year margin. Existing dt values are read
                    ' with Val and added to.
                    For ll = 0 To NHReports.Rows.Count - 1
                        dt.Rows(0).Item("amoney") = Val(dt.Rows(0).Item("amoney")) + Val(NHReports.Rows(ll).Item("salesmoney"))
                        dt.Rows(1).Item("amoney") = Val(dt.Rows(1).Item("amoney")) + Val(NHReports.Rows(ll).Item("plansalesmoney"))
                        dt.Rows(3).Item("amoney") = Val(dt.Rows(3).Item("amoney")) + Val(NHReports.Rows(ll).Item("onsalesmoney"))
                        dt.Rows(7).Item("amoney") = Val(dt.Rows(7).Item("amoney")) + Val(NHReports.Rows(ll).Item("marginmoney"))
                        dt.Rows(8).Item("amoney") = Val(dt.Rows(8).Item("amoney")) + Val(NHReports.Rows(ll).Item("marginPlanmoney"))
                        dt.Rows(10).Item("amoney") = Val(dt.Rows(10).Item("amoney")) + Val(NHReports.Rows(ll).Item("onmarginmoney"))

                        dt.Rows(0).Item("totalmoney") = Val(dt.Rows(0).Item("totalmoney")) + Val(NHReports.Rows(ll).Item("totalsalesmoney"))
                        dt.Rows(1).Item("totalmoney") = Val(dt.Rows(1).Item("totalmoney")) + Val(NHReports.Rows(ll).Item("totalPlanMoney"))
                        dt.Rows(3).Item("totalmoney") = Val(dt.Rows(3).Item("totalmoney")) + Val(NHReports.Rows(ll).Item("ontotalSalesMoney"))
                        dt.Rows(7).Item("totalmoney") = Val(dt.Rows(7).Item("totalmoney")) + Val(NHReports.Rows(ll).Item("totalmarginmoney"))
                        dt.Rows(8).Item("totalmoney") = Val(dt.Rows(8).Item("totalmoney")) + Val(NHReports.Rows(ll).Item("totalmarginPlanmoney"))
                        dt.Rows(10).Item("totalmoney") = Val(dt.Rows(10).Item("totalmoney")) + Val(NHReports.Rows(ll).Item("ontotalmarginMoney"))


                    Next

                    '年内计划销售
                    For ll = 0 To seventable.Rows.Count - 1
                        ' Rows 5 and 12 sum every seventable row, including plan sessions that
                        ' have no NHReports row.
                        dt.Rows(5).Item("totalmoney") = Val(dt.Rows(5).Item("totalmoney")) + Val(seventable.Rows(ll).Item("SalesPlanAmount"))
                        dt.Rows(12).Item("totalmoney") = Val(dt.Rows(12).Item("totalmoney")) + Val(seventable.Rows(ll).Item("SalesPlanMarginAcount"))
                    Next
                    ' Row 2 is row 0 as a percentage of row 1, and a zero divisor is replaced by
                    ' 1. For example, 120 over 100 gives "120.00", while 120 over 0 gives
                    ' "12000.00".
                    dt.Rows(2).Item("amoney") = Format(Val(dt.Rows(0).Item("amoney")) / IIf(Val(dt.Rows(1).Item("amoney")) <> 0, dt.Rows(1).Item("amoney"), 1) * 100, "0.00")
                    dt.Rows(2).Item("totalmoney") = Format(Val(dt.Rows(0).Item("totalmoney")) / IIf(Val(dt.Rows(1).Item("totalmoney")) <> 0, dt.Rows(1).Item("totalmoney"), 1) * 100, "0.00")
                    ' Row 4 is the change of row 0 against row 3; for example, 120 against 100
                    ' gives "20.00".
                    dt.Rows(4).Item("amoney") = Format(Val(dt.Rows(0).Item("amoney")) / IIf(Val(dt.Rows(3).Item("amoney")) <> 0, dt.Rows(3).Item("amoney"), 1) * 100 - 100, "0.00")
                    dt.Rows(4).Item("totalmoney") = Format(Val(dt.Rows(0).Item("totalmoney")) / IIf(Val(dt.Rows(3).Item("totalmoney")) <> 0, dt.Rows(3).Item("totalmoney"), 1) * 100 - 100, "0.00")
                    ' Row 6 has only totalmoney, because the annual plan sum exists only in that
                    ' column.
                    dt.Rows(6).Item("totalmoney") = Format(Val(dt.Rows(0).Item("totalmoney")) / IIf(Val(dt.Rows(5).Item("totalmoney")) <> 0, dt.Rows(5).Item("totalmoney"), 1) * 100, "0.00")
                    ' Rows 9, 11 and 13 repeat the same pattern on the margin rows: 7 over 8, 7
                    ' against 10, and 7 over 12 (totalmoney only).
                    dt.Rows(9).Item("amoney") = Format(Val(dt.Rows(7).Item("amoney")) / IIf(Val(dt.Rows(8).Item("amoney")) <> 0, dt.Rows(8).Item("amoney"), 1) * 100, "0.00")
                    dt.Rows(9).Item("totalmoney") = Format(Val(dt.Rows(7).Item("totalmoney")) / IIf(Val(dt.Rows(8).Item("totalmoney")) <> 0, dt.Rows(8).Item("totalmoney"), 1) * 100, "0.00")
                    dt.Rows(11).Item("amoney") = Format(Val(dt.Rows(7).Item("amoney")) / IIf(Val(dt.Rows(10).Item("amoney")) <> 0, dt.Rows(10).Item("amoney"), 1) * 100 - 100, "0.00")
                    dt.Rows(11).Item("totalmoney") = Format(Val(dt.Rows(7).Item("totalmoney")) / IIf(Val(dt.Rows(10).Item("totalmoney")) <> 0, dt.Rows(10).Item("totalmoney"), 1) * 100 - 100, "0.00")
                    dt.Rows(13).Item("totalmoney") = Format(Val(dt.Rows(7).Item("totalmoney")) / IIf(Val(dt.Rows(12).Item("totalmoney")) <> 0, dt.Rows(12).Item("totalmoney"), 1) * 100, "0.00")

                    ' Row 14 is margin as a percentage of sales (row 7 over row 0), and row 15 is
                    ' margin plan over sales plan (row 8 over row 1).
                    dt.Rows(14).Item("amoney") = Format(Val(dt.Rows(7).Item("amoney")) / IIf(Val(dt.Rows(0).Item("amoney")) <> 0, dt.Rows(0).Item("amoney"), 1) * 100, "0.00")
                    dt.Rows(14).Item("totalmoney") = Format(Val(dt.Rows(7).Item("totalmoney")) / IIf(Val(dt.Rows(0).Item("totalmoney")) <> 0, dt.Rows(0).Item("totalmoney"), 1) * 100, "0.00")
                    dt.Rows(15).Item("amoney") = Format(Val(dt.Rows(8).Item("amoney")) / IIf(Val(dt.Rows(1).Item("amoney")) <> 0, dt.Rows(1).Item("amoney"), 1) * 100, "0.00")
                    dt.Rows(15).Item("totalmoney") = Format(Val(dt.Rows(8).Item("totalmoney")) / IIf(Val(dt.Rows(1).Item("totalmoney")) <> 0, dt.Rows(1).Item("totalmoney"), 1) * 100, "0.00")

                    ' Row 16 is the difference of rows 14 and 15, so it must be computed after
                    ' both of them and before the percent suffix is added.
                    dt.Rows(16).Item("amoney") = Format(Val(dt.Rows(14).Item("amoney")) - Val(dt.Rows(15).Item("amoney")), "0.00")
                    dt.Rows(16).Item("totalmoney") = Format(Val(dt.Rows(14).Item("totalmoney")) - Val(dt.Rows(15).Item("totalmoney")), "0.00")
                    ' Row 17 is the prior-year margin share (row 10 over row 3), and row 18
                    ' subtracts it from row 14.
                    dt.Rows(17).Item("amoney") = Format(Val(dt.Rows(10).Item("amoney")) / IIf(Val(dt.Rows(3).Item("amoney")) <> 0, dt.Rows(3).Item("amoney"), 1) * 100, "0.00")
                    dt.Rows(17).Item("totalmoney") = Format(Val(dt.Rows(10).Item("totalmoney")) / IIf(Val(dt.Rows(3).Item("totalmoney")) <> 0, dt.Rows(3).Item("totalmoney"), 1) * 100, "0.00")
                    dt.Rows(18).Item("amoney") = Format(Val(dt.Rows(14).Item("amoney")) - Val(dt.Rows(17).Item("amoney")), "0.00")
                    dt.Rows(18).Item("totalmoney") = Format(Val(dt.Rows(14).Item("totalmoney")) - Val(dt.Rows(17).Item("totalmoney")), "0.00")

                    ' The percent sign is appended only after all the arithmetic above has read
                    ' these rows as numbers. Only ratio cells are changed, and rows 6 and 13 get
                    ' it only in totalmoney.
                    dt.Rows(2).Item("amoney") = "" & dt.Rows(2).Item("amoney") & "%"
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
                    ' dt now holds the summed amounts and the percentage rows.
                    Return True


                Else
                    ' This path returns False without setting Eorr.
                    Return False
                End If
            End If

        End If

    End Function

End Class
