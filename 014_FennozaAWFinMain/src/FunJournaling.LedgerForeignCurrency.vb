' Builds a subject ledger for posted vouchers (VOverFlag=1), showing original-currency and local
' amounts with a running balance. The first pass turns each grouped voucher line into a detail
' row, with the balance carried per subject and currency. Two more passes over monthly totals add,
' for each month, an opening row when close data matches, a row with day "32" and a row with day
' "33". All rows go into one string-typed table, which is then sorted. The running balances only
' work because each query sorts by subject and then currency, so a change in either key means a
' new group.
Imports LanleTec
Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill
    ''' <summary>
    ''' ATTSQL filters FinMonthlyCloseDetail and strattsql filters the voucher queries. Both are
    ''' pasted verbatim after existing where conditions, so each must be empty or start with a
    ''' connector such as "and". The result has one row per grouped voucher line, plus the extra
    ''' monthly rows, in a single table.
    ''' </summary>
    Public Function getKMYE(ByVal ATTSQL As String, ByVal strattsql As String) As DataTable
        ' jfybje and dfybje sum FeeAmount by CreditDebitType (0 counts as debit, 1 as credit),
        ' giving original-currency amounts. jfje and dfje sum the already-split local amounts
        ' VouDebitFee and VouCreditFee.
        Dim sql As String = "select finvoucherfee.FinFeeTypeNo, FinVoucher.VoucherID,FinVoucher.VoucherDate,FinVoucher.VoucherCode,FeeNote,CurrencyType,VouExchRate,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) jfybje,SUM(VouDebitFee) jfje,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) dfybje,SUM(VouCreditFee) dfje,"
        sql = sql & "FinItemCDType,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC,VouSessionNo,VouDepartmentNo,VouObjectNo,VouCostCenterNo,VouUserNo,FinFeeTypeNo,FinItemProjectType from FinVoucherFee "
        sql = sql & ",FinVoucher,MTFinItem,MTPROFITCENTER AS VOUCOSTCENTERNO,MTOBJECT AS VOUOBJECTNO,MTDEPARTMENT AS VOUDEPARTMENTNO,MTSECTION AS VOUSESSIONNO,MTEMPLOYEE AS VOUUSERNO where finvoucherfee.VoucherID =FinVoucher.VoucherID and MTFinItem.FinItemNo=FinVoucherFee.FinFeeTypeNo "
        ' "*=" is the legacy SQL Server left outer join, so a fee line with no cost center,
        ' object, department, section or employee still appears, with a null name. Only posted
        ' vouchers (VOverFlag=1) are counted.
        sql = sql & "and FINVOUCHERFEE.VOUCOSTCENTERNO *= VOUCOSTCENTERNO.PROFITCENTERNO AND FINVOUCHERFEE.VOUOBJECTNO *= VOUOBJECTNO.OBJECTNO AND FINVOUCHERFEE.VOUDEPARTMENTNO *= VOUDEPARTMENTNO.DEPARTMENTNO AND FINVOUCHERFEE.VOUSESSIONNO *= VOUSESSIONNO.SECTIONNO AND FINVOUCHERFEE.VOUUSERNO *= VOUUSERNO.EMPLOYEENO  and finvoucher.VOverFlag=1  " & strattsql
        ' The order by subject, then currency, then date, then code is what the running balance
        ' loop below depends on. Adjacent rows with the same subject and currency form one balance
        ' chain.
        sql = sql & " group by finVoucher.VoucherDate,FinVoucher.VoucherCode,FeeNote,CurrencyType,VouExchRate,FinItemCDType,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC ,VouSessionNo,VouDepartmentNo,VouObjectNo,VouCostCenterNo,VouUserNo,FinFeeTypeNo,FinVoucher.VoucherID,FinItemProjectType order by FinFeeTypeNo,CurrencyType,finVoucher.VoucherDate,Vouchercode"
        Dim DT0 As DataTable = G_objService.DB_ExecSelectSQLTable(sql, False)

        ' Close detail rows give each subject and currency its starting balance in the detail
        ' pass.
        Dim CloseFinItemsql As String = "select * " & " from FinMonthlyCloseDetail where  1=1 " & ATTSQL
        Dim DTCloseFinItem As DataTable = G_objService.DB_ExecSelectSQLTable(CloseFinItemsql, False)

        ' No column gets a type, so every value stored here is a string, including amounts already
        ' formatted as "0.00".
        Dim dt2 As DataTable = New DataTable
        dt2.Columns.Add("VoucherDate")
        dt2.Columns.Add("FinFeeTypeNo")
        dt2.Columns.Add("VoucherCode")
        dt2.Columns.Add("FeeNote")
        dt2.Columns.Add("VouExchRate")
        dt2.Columns.Add("CurrencyType")
        dt2.Columns.Add("jfybje")
        dt2.Columns.Add("jfje")
        dt2.Columns.Add("dfybje")
        dt2.Columns.Add("dfje")
        dt2.Columns.Add("FinItemCDType")

        dt2.Columns.Add("yeybje")
        dt2.Columns.Add("yeje")
        dt2.Columns.Add("OtherSubjects")
        dt2.Columns.Add("PROFITCENTERNAMEC")
        dt2.Columns.Add("OBJECTNAMEC")
        dt2.Columns.Add("DEPARTMENTNAMEC")
        dt2.Columns.Add("SECTIONNAMEC")
        dt2.Columns.Add("EMPLOYEENAMEC")
        dt2.Columns.Add("FinItemProjectType")
        ' jfnum carries the running original-currency balance and dfnum the running local balance.
        ' Both persist across iterations and are reset whenever subject or currency changes.
        Dim jfnum As Decimal = 0
        Dim dfnum As Decimal = 0
        For i As Integer = 0 To DT0.Rows.Count - 1
            ' Matches close rows on subject and currency only, comparing both through SB_MyVal, so
            ' the debit or credit direction of the close row plays no part.
            Dim MO = From a In DTCloseFinItem Where G_objService.SB_MyVal(a("CloseFinItem").ToString()) = G_objService.SB_MyVal(DT0.Rows(i)("FinFeeTypeNo").ToString()) And G_objService.SB_MyVal(a("CloseCurrency").ToString()) = G_objService.SB_MyVal(DT0.Rows(i)("CurrencyType").ToString()) Select a


            ' Issues one extra query per detail row to list the other subjects posted in the same
            ' voucher.
            Dim subjectsdt As String = " select finvoucherFee.FinFeeTypeNo FinFeeTypeN,MTFinItem.FinItemNameC  FeeTypeNam from finvoucherFee,MTFinItem,FinVoucher where finvoucher.voucherid =finvoucherfee.voucherID and  MTFinItem.FinItemNo=FinVoucherFee.FinFeeTypeNo  and finvoucher.voucherID='" & G_objService.SB_MyVal(DT0.Rows(i)("VoucherID").ToString()) & "'"
            Dim dtsubjects As DataTable = G_objService.DB_ExecSelectSQLTable(subjectsdt, False)
            Dim dtother = From a In dtsubjects Where G_objService.SB_MyVal(a("FinFeeTypeN").ToString()) <> G_objService.SB_MyVal(DT0.Rows(i)("FinFeeTypeNo").ToString()) Select a
            Dim othersubjects1 As String = ""
            ' Subjects other than the current one are joined with a trailing slash. For example,
            ' two other names A and B give "A/B/", and none gives "".
            If dtother.Count > 0 Then dtother.ToList.ForEach(Sub(x) othersubjects1 = othersubjects1 + x("FeeTypeNam") & "/")

            Dim yeybje, yeje As Decimal

            yeje = 0
            yeybje = 0
            ' When several close rows match, only the first supplies the opening amounts. With no
            ' match the opening stays 0.
            If MO.Count > 0 Then
                yeybje = MO.First.Field(Of Decimal)("CloseinitOrgAmt")
                yeje = MO.First.Field(Of Decimal)("CloseinitAmt")
            End If

            ' A subject whose FinItemCDType is 0 accumulates debit minus credit; any other value
            ' accumulates credit minus debit. So the balance is always signed toward the subject's
            ' normal side.
            If G_objService.SB_MyVal(DT0.Rows(i)("FinItemCDType").ToString()) = 0 Then
                If i > 0 Then
                    ' The chain continues only when both currency and subject equal the previous
                    ' row's. Otherwise, and for the first row, it restarts from this row's amounts
                    ' alone.
                    If Val(DT0.Rows(i)("CurrencyType").ToString()) = Val(DT0.Rows(i - 1)("CurrencyType").ToString()) And Val(DT0.Rows(i)("FinFeeTypeNo").ToString()) = Val(DT0.Rows(i - 1)("FinFeeTypeNo").ToString()) Then
                        ' Example on a debit-type subject: row one has debit original 100 and
                        ' local 700, giving 100/700. Row two has credit original 30 and local 210,
                        ' giving 70/490. An opening of 50/350 then shows as 120/840.
                        jfnum = jfnum + Val(DT0.Rows(i)("jfybje").ToString()) - Val(DT0.Rows(i)("dfybje").ToString())
                        dfnum = dfnum + Val(DT0.Rows(i)("jfje").ToString()) - Val(DT0.Rows(i)("dfje").ToString())
                    Else
                        jfnum = Val(DT0.Rows(i)("jfybje").ToString()) - Val(DT0.Rows(i)("dfybje").ToString())
                        dfnum = Val(DT0.Rows(i)("jfje").ToString()) - Val(DT0.Rows(i)("dfje").ToString())
                    End If

                Else
                    jfnum = Val(DT0.Rows(i)("jfybje").ToString()) - Val(DT0.Rows(i)("dfybje").ToString())
                    dfnum = Val(DT0.Rows(i)("jfje").ToString()) - Val(DT0.Rows(i)("dfje").ToString())
                End If
            Else
                If i > 0 Then
                    If Val(DT0.Rows(i)("CurrencyType").ToString()) = Val(DT0.Rows(i - 1)("CurrencyType").ToString()) And Val(DT0.Rows(i)("FinFeeTypeNo").ToString()) = Val(DT0.Rows(i - 1)("FinFeeTypeNo").ToString()) Then
                        jfnum = jfnum + Val(DT0.Rows(i)("dfybje").ToString()) - Val(DT0.Rows(i)("jfybje").ToString())
                        dfnum = dfnum + Val(DT0.Rows(i)("dfje").ToString()) - Val(DT0.Rows(i)("jfje").ToString())
                    Else
                        jfnum = Val(DT0.Rows(i)("dfybje").ToString()) - Val(DT0.Rows(i)("jfybje").ToString())
                        dfnum = Val(DT0.Rows(i)("dfje").ToString()) - Val(DT0.Rows(i)("jfje").ToString())
                    End If
                Else
                    jfnum = Val(DT0.Rows(i)("dfybje").ToString()) - Val(DT0.Rows(i)("jfybje").ToString())
                    dfnum = Val(DT0.Rows(i)("dfje").ToString()) - Val(DT0.Rows(i)("jfje").ToString())
                End If
            End If

            Dim dr2 As DataRow = dt2.NewRow
            ' Real dates are written as yyyy-MM-dd with a two-digit day. This is what lets the
            ' synthetic day suffixes "0", "32" and "33" sort before or after them as strings.
            dr2("VoucherDate") = Format(CDate(DT0.Rows(i)("VoucherDate").ToString()), "yyyy-MM-dd")
            dr2("FinFeeTypeNo") = DT0.Rows(i)("FinFeeTypeNo").ToString()
            dr2("VoucherCode") = DT0.Rows(i)("VoucherCode").ToString()

            dr2("FeeNote") = DT0.Rows(i)("FeeNote").ToString()
            dr2("VouExchRate") = DT0.Rows(i)("VouExchRate").ToString()
            ' The stored currency is the display text from GetCurr, not the numeric code. The
            ' final sort orders by this text.
            dr2("CurrencyType") = GetCurr(Val(DT0.Rows(i)("CurrencyType").ToString()))
            dr2("jfybje") = Format(Val(DT0.Rows(i)("jfybje").ToString()), "0.00")
            dr2("jfje") = Format(Val(DT0.Rows(i)("jfje").ToString()), "0.00")
            dr2("dfybje") = Format(Val(DT0.Rows(i)("dfybje").ToString()), "0.00")
            dr2("dfje") = Format(Val(DT0.Rows(i)("dfje").ToString()), "0.00")
            dr2("FinItemCDType") = Getcdt(Val(DT0.Rows(i)("FinItemCDType").ToString()))

            ' The displayed balance is the running chain plus the opening amounts from the matched
            ' close row.
            dr2("yeybje") = Format(jfnum + yeybje, "0.00")
            dr2("yeje") = Format(dfnum + yeje, "0.00")
            ' A negative local balance is shown as a positive amount on the opposite side. Both
            ' amounts are negated and the direction label swaps between "借" and "贷". Only the
            ' local amount's sign triggers the swap.
            If dr2("yeje") < 0 Then
                dr2("yeybje") = 0 - dr2("yeybje")
                dr2("yeje") = 0 - dr2("yeje")

                If dr2("FinItemCDType") = "借" Then
                    dr2("FinItemCDType") = "贷"
                Else
                    dr2("FinItemCDType") = "借"
                End If

            End If

            dr2("OtherSubjects") = othersubjects1
            dr2("PROFITCENTERNAMEC") = DT0.Rows(i)("PROFITCENTERNAMEC").ToString()
            dr2("OBJECTNAMEC") = DT0.Rows(i)("OBJECTNAMEC").ToString()
            dr2("DEPARTMENTNAMEC") = DT0.Rows(i)("DEPARTMENTNAMEC").ToString()
            dr2("SECTIONNAMEC") = DT0.Rows(i)("SECTIONNAMEC").ToString()
            dr2("EMPLOYEENAMEC") = DT0.Rows(i)("EMPLOYEENAMEC").ToString()
            dr2("FinItemProjectType") = DT0.Rows(i)("FinItemProjectType").ToString()
            dt2.Rows.Add(dr2)


        Next

        ' Totals the same posted, filtered voucher lines per subject, currency, year and month.
        ' They are ordered so that each subject and currency form a contiguous run of months.
        Dim sqlrepayb As String
        sqlrepayb = "select FinItemCDType, FinFeeTypeNo a1,year(FinVoucher.VoucherDate) a2,month(FinVoucher.VoucherDate) a3,CurrencyType,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) jfybje,"
        sqlrepayb = sqlrepayb & "SUM(VouDebitFee) jfje,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) dfybje,SUM(VouCreditFee) dfje from FinVoucherFee ,FinVoucher,MTFinItem,"
        sqlrepayb = sqlrepayb & "MTPROFITCENTER AS VOUCOSTCENTERNO,MTOBJECT AS VOUOBJECTNO,MTDEPARTMENT AS VOUDEPARTMENTNO,MTSECTION AS VOUSESSIONNO,MTEMPLOYEE AS VOUUSERNO where finvoucherfee.VoucherID =FinVoucher.VoucherID "
        sqlrepayb = sqlrepayb & "and MTFinItem.FinItemNo=FinVoucherFee.FinFeeTypeNo and FINVOUCHERFEE.VOUCOSTCENTERNO *= VOUCOSTCENTERNO.PROFITCENTERNO AND FINVOUCHERFEE.VOUOBJECTNO *= VOUOBJECTNO.OBJECTNO"
        sqlrepayb = sqlrepayb & " AND FINVOUCHERFEE.VOUDEPARTMENTNO *= VOUDEPARTMENTNO.DEPARTMENTNO AND FINVOUCHERFEE.VOUSESSIONNO *= VOUSESSIONNO.SECTIONNO AND FINVOUCHERFEE.VOUUSERNO *= VOUUSERNO.EMPLOYEENO    and finvoucher.VOverFlag=1  " & strattsql
        sqlrepayb = sqlrepayb & "group by year(FinVoucher.VoucherDate),FinFeeTypeNo,CurrencyType,month(FinVoucher.VoucherDate),FinItemCDType order by FinFeeTypeNo,CurrencyType,year(FinVoucher.VoucherDate),month(FinVoucher.VoucherDate)"
        Dim DT1 As DataTable = G_objService.DB_ExecSelectSQLTable(sqlrepayb, False)

        ' For each subject, currency and direction found in the filtered vouchers, attaches the
        ' summed close opening amounts. ISNULL turns a missing close entry into 0, so each voucher
        ' group has one row.
        Dim sqlclose As String
        sqlclose = "select  a1 b1,finitemcdtype CloseFinItemDRType,CurrencyType CloseCurrency,ISNULL(endOriginal,0) endOriginal,ISNULL(endchange,0) endchange "
        sqlclose = sqlclose & " from (select FinItemCDType, FinFeeTypeNo a1,CurrencyType"
        sqlclose = sqlclose & "  from FinVoucherFee  inner join  FinVoucher on finvoucherfee.VoucherID =FinVoucher.VoucherID "
        sqlclose = sqlclose & "  inner join  MTFinItem on MTFinItem.FinItemNo=FinVoucherFee.FinFeeTypeNo "
        sqlclose = sqlclose & "  left join MTPROFITCENTER AS VOUCOSTCENTERNO on FINVOUCHERFEE.VOUCOSTCENTERNO = VOUCOSTCENTERNO.PROFITCENTERNO  "
        sqlclose = sqlclose & "  left join MTOBJECT AS VOUOBJECTNO on FINVOUCHERFEE.VOUOBJECTNO = VOUOBJECTNO.OBJECTNO  "
        sqlclose = sqlclose & "  left join MTDEPARTMENT AS VOUDEPARTMENTNO on FINVOUCHERFEE.VOUDEPARTMENTNO = VOUDEPARTMENTNO.DEPARTMENTNO "
        sqlclose = sqlclose & "  left join MTSECTION AS VOUSESSIONNO on FINVOUCHERFEE.VOUSESSIONNO = VOUSESSIONNO.SECTIONNO "
        sqlclose = sqlclose & "  left join MTEMPLOYEE AS VOUUSERNO on FINVOUCHERFEE.VOUUSERNO = VOUUSERNO.EMPLOYEENO  "
        sqlclose = sqlclose & "  where finvoucher.VOverFlag=1   and finvoucher.VOverFlag=1  " & strattsql
        sqlclose = sqlclose & "  group by CurrencyType,FinFeeTypeNo,FinItemCDType)a "
        sqlclose = sqlclose & "  left join (select CloseFinItem b1,CloseFinItemDRType,CloseCurrency,sum(CloseInitOrgAmt) endOriginal,"
        sqlclose = sqlclose & "  sum(CloseInitAmt) endchange  from FinMonthlyCloseDetail where  1=1 " & ATTSQL
        sqlclose = sqlclose & "  group by CloseFinItem,CloseFinItemDRType,CloseCurrency)b on a.CurrencyType =b.CloseCurrency "
        sqlclose = sqlclose & "  and a.a1 =b.b1 and a.FinItemCDType =b.CloseFinItemDRType"
        Dim DTClose As DataTable = G_objService.DB_ExecSelectSQLTable(sqlclose, False)


        ' A separate pair of accumulators, so this monthly chain does not mix with the detail-row
        ' balance above.
        Dim jfnum1 As Decimal = 0
        Dim dfnum1 As Decimal = 0

        For i As Integer = 0 To DT1.Rows.Count - 1
            ' As in the detail pass, the match ignores direction. When a subject has close rows
            ' for both directions, First picks whichever the query returned first.
            Dim MC = From o In DTClose Where G_objService.SB_MyVal(o("b1").ToString()) = G_objService.SB_MyVal(DT1.Rows(i)("a1").ToString()) And G_objService.SB_MyVal(o("CloseCurrency").ToString()) = G_objService.SB_MyVal(DT1.Rows(i)("CurrencyType").ToString()) Select o

            Dim yeybje1, yeje1 As Decimal


            yeje1 = 0
            yeybje1 = 0

            Dim month As String = ""
            ' Pads the month to two digits, so 3 becomes "03" and 11 stays "11". This keeps the
            ' string dates sortable.
            If Val(DT1.Rows(i)("a3").ToString()) > 9 Then
                month = Val(DT1.Rows(i)("a3").ToString())
            Else
                month = "0" & Val(DT1.Rows(i)("a3").ToString())
            End If

            ' An opening row is emitted for every month that has a matching close row, not only
            ' for the first month of a subject.
            If MC.Count > 0 Then
                yeybje1 = MC.First.Field(Of Decimal)("endOriginal")
                yeje1 = MC.First.Field(Of Decimal)("endchange")

                Dim dr10 As DataRow = dt2.NewRow
                ' Day "0" makes this row sort before every real date of that month. For example,
                ' "-03-0" is a prefix of "-03-05", so it sorts first.
                dr10("VoucherDate") = DT1.Rows(i)("a2").ToString() & "-" & month & "-0"
                dr10("FinFeeTypeNo") = DT1.Rows(i)("a1").ToString()
                dr10("VoucherCode") = ""
                dr10("FeeNote") = ""
                dr10("VouExchRate") = ""

                dr10("CurrencyType") = GetCurr(Val(DT1.Rows(i)("CurrencyType").ToString()))
                dr10("FinItemCDType") = Getcdt(Val(DT1.Rows(i)("FinItemCDType").ToString()))
                ' The opening amounts go on the debit columns or the credit columns according to
                ' the subject's direction label.
                If dr10("FinItemCDType") = "借" Then
                    dr10("jfybje") = Format(yeybje1, "0.00")
                    dr10("jfje") = Format(yeje1, "0.00")
                    dr10("dfybje") = Format(0, "0.00")
                    dr10("dfje") = Format(0, "0.00")
                Else
                    dr10("jfybje") = Format(0, "0.00")
                    dr10("jfje") = Format(0, "0.00")
                    dr10("dfybje") = Format(yeybje1, "0.00")
                    dr10("dfje") = Format(yeje1, "0.00")
                End If
                dr10("yeybje") = Format(yeybje1, "0.00")

                dr10("yeje") = Format(yeje1, "0.00")
                dr10("OtherSubjects") = ""
                dr10("PROFITCENTERNAMEC") = ""
                dr10("OBJECTNAMEC") = ""
                dr10("DEPARTMENTNAMEC") = ""
                dr10("SECTIONNAMEC") = ""
                dr10("EMPLOYEENAMEC") = ""
                dr10("FinItemProjectType") = ""
                dt2.Rows.Add(dr10)
            End If

            ' Same chaining and sign rules as the detail pass, applied to monthly totals instead
            ' of single vouchers.
            If G_objService.SB_MyVal(DT1.Rows(i)("FinItemCDType").ToString()) = 0 Then
                If i > 0 Then
                    If Val(DT1.Rows(i)("CurrencyType").ToString()) = Val(DT1.Rows(i - 1)("CurrencyType").ToString()) And Val(DT1.Rows(i)("a1").ToString()) = Val(DT1.Rows(i - 1)("a1").ToString()) Then
                        jfnum1 = jfnum1 + Val(DT1.Rows(i)("jfybje").ToString()) - Val(DT1.Rows(i)("dfybje").ToString())
                        dfnum1 = dfnum1 + Val(DT1.Rows(i)("jfje").ToString()) - Val(DT1.Rows(i)("dfje").ToString())
                    Else
                        jfnum1 = Val(DT1.Rows(i)("jfybje").ToString()) - Val(DT1.Rows(i)("dfybje").ToString())
                        dfnum1 = Val(DT1.Rows(i)("jfje").ToString()) - Val(DT1.Rows(i)("dfje").ToString())
                    End If
                Else
                    jfnum1 = Val(DT1.Rows(i)("jfybje").ToString()) - Val(DT1.Rows(i)("dfybje").ToString())
                    dfnum1 = Val(DT1.Rows(i)("jfje").ToString()) - Val(DT1.Rows(i)("dfje").ToString())
                End If
            Else
                If i > 0 Then
                    If Val(DT1.Rows(i)("CurrencyType").ToString()) = Val(DT1.Rows(i - 1)("CurrencyType").ToString()) And Val(DT1.Rows(i)("a1").ToString()) = Val(DT1.Rows(i - 1)("a1").ToString()) Then
                        jfnum1 = jfnum1 + Val(DT1.Rows(i)("dfybje").ToString()) - Val(DT1.Rows(i)("jfybje").ToString())
                        dfnum1 = dfnum1 + Val(DT1.Rows(i)("dfje").ToString()) - Val(DT1.Rows(i)("jfje").ToString())
                    Else
                        jfnum1 = Val(DT1.Rows(i)("dfybje").ToString()) - Val(DT1.Rows(i)("jfybje").ToString())
                        dfnum1 = Val(DT1.Rows(i)("dfje").ToString()) - Val(DT1.Rows(i)("jfje").ToString())
                    End If
                Else
                    jfnum1 = Val(DT1.Rows(i)("dfybje").ToString()) - Val(DT1.Rows(i)("jfybje").ToString())
                    dfnum1 = Val(DT1.Rows(i)("dfje").ToString()) - Val(DT1.Rows(i)("jfje").ToString())
                End If
            End If


            Dim dr As DataRow = dt2.NewRow
            ' Day "32" is greater than any real day, so this monthly total row sorts after all the
            ' detail rows of its month.
            dr("VoucherDate") = DT1.Rows(i)("a2").ToString() & "-" & month & "-32"
            dr("FinFeeTypeNo") = DT1.Rows(i)("a1").ToString()
            dr("VoucherCode") = ""
            dr("FeeNote") = ""
            dr("VouExchRate") = ""

            dr("CurrencyType") = GetCurr(Val(DT1.Rows(i)("CurrencyType").ToString()))
            dr("jfybje") = Format(Val(DT1.Rows(i)("jfybje").ToString()), "0.00")
            dr("jfje") = Format(Val(DT1.Rows(i)("jfje").ToString()), "0.00")
            dr("dfybje") = Format(Val(DT1.Rows(i)("dfybje").ToString()), "0.00")
            dr("dfje") = Format(Val(DT1.Rows(i)("dfje").ToString()), "0.00")
            dr("FinItemCDType") = Getcdt(Val(DT1.Rows(i)("FinItemCDType").ToString()))
            ' yeybje1 and yeje1 hold the matched close amounts, or 0 when there is no match. They
            ' are added to the running chain exactly as in the detail pass.
            dr("yeybje") = Format(jfnum1 + yeybje1, "0.00")
            dr("yeje") = Format(dfnum1 + yeje1, "0.00")
            If dr("yeje") < 0 Then
                dr("yeybje") = 0 - dr("yeybje")
                dr("yeje") = 0 - dr("yeje")

                If dr("FinItemCDType") = "借" Then
                    dr("FinItemCDType") = "贷"
                Else
                    dr("FinItemCDType") = "借"
                End If

            End If

            dr("OtherSubjects") = ""
            dr("PROFITCENTERNAMEC") = ""
            dr("OBJECTNAMEC") = ""
            dr("DEPARTMENTNAMEC") = ""
            dr("SECTIONNAMEC") = ""
            dr("EMPLOYEENAMEC") = ""
            dr("FinItemProjectType") = ""
            dt2.Rows.Add(dr)

        Next

        ' Repeats the monthly computation with fresh accumulators and without opening rows. Each
        ' month therefore gets a second row with the same amounts and balance, tagged with day
        ' "33".
        Dim jfnum2 As Decimal = 0
        Dim dfnum2 As Decimal = 0


        For i As Integer = 0 To DT1.Rows.Count - 1


            Dim MC = From o In DTClose Where G_objService.SB_MyVal(o("b1").ToString()) = G_objService.SB_MyVal(DT1.Rows(i)("a1").ToString()) And G_objService.SB_MyVal(o("CloseCurrency").ToString()) = G_objService.SB_MyVal(DT1.Rows(i)("CurrencyType").ToString()) Select o

            Dim yeybje2, yeje2 As Decimal


            yeje2 = 0
            yeybje2 = 0
            If MC.Count > 0 Then


                yeybje2 = MC.First.Field(Of Decimal)("endOriginal")
                yeje2 = MC.First.Field(Of Decimal)("endchange")
            End If

            Dim month As String = ""
            If Val(DT1.Rows(i)("a3").ToString()) > 9 Then
                month = Val(DT1.Rows(i)("a3").ToString())
            Else
                month = "0" & Val(DT1.Rows(i)("a3").ToString())
            End If
            If G_objService.SB_MyVal(DT1.Rows(i)("FinItemCDType").ToString()) = 0 Then
                If i > 0 Then
                    If Val(DT1.Rows(i)("CurrencyType").ToString()) = Val(DT1.Rows(i - 1)("CurrencyType").ToString()) And Val(DT1.Rows(i)("a1").ToString()) = Val(DT1.Rows(i - 1)("a1").ToString()) Then
                        jfnum2 = jfnum2 + Val(DT1.Rows(i)("jfybje").ToString()) - Val(DT1.Rows(i)("dfybje").ToString())
                        dfnum2 = dfnum2 + Val(DT1.Rows(i)("jfje").ToString()) - Val(DT1.Rows(i)("dfje").ToString())
                    Else
                        jfnum2 = Val(DT1.Rows(i)("jfybje").ToString()) - Val(DT1.Rows(i)("dfybje").ToString())
                        dfnum2 = Val(DT1.Rows(i)("jfje").ToString()) - Val(DT1.Rows(i)("dfje").ToString())
                    End If
                Else
                    jfnum2 = Val(DT1.Rows(i)("jfybje").ToString()) - Val(DT1.Rows(i)("dfybje").ToString())
                    dfnum2 = Val(DT1.Rows(i)("jfje").ToString()) - Val(DT1.Rows(i)("dfje").ToString())
                End If

            Else
                If i > 0 Then
                    If Val(DT1.Rows(i)("CurrencyType").ToString()) = Val(DT1.Rows(i - 1)("CurrencyType").ToString()) And Val(DT1.Rows(i)("a1").ToString()) = Val(DT1.Rows(i - 1)("a1").ToString()) Then
                        jfnum2 = jfnum2 + Val(DT1.Rows(i)("dfybje").ToString()) - Val(DT1.Rows(i)("jfybje").ToString())
                        dfnum2 = dfnum2 + Val(DT1.Rows(i)("dfje").ToString()) - Val(DT1.Rows(i)("jfje").ToString())
                    Else
                        jfnum2 = Val(DT1.Rows(i)("dfybje").ToString()) - Val(DT1.Rows(i)("jfybje").ToString())
                        dfnum2 = Val(DT1.Rows(i)("dfje").ToString()) - Val(DT1.Rows(i)("jfje").ToString())
                    End If

                Else
                    jfnum2 = Val(DT1.Rows(i)("dfybje").ToString()) - Val(DT1.Rows(i)("jfybje").ToString())
                    dfnum2 = Val(DT1.Rows(i)("dfje").ToString()) - Val(DT1.Rows(i)("jfje").ToString())
                End If
            End If

            Dim dr1 As DataRow = dt2.NewRow
            ' Day "33" sorts just after the "32" row of the same month and before the next month's
            ' rows.
            dr1("VoucherDate") = DT1.Rows(i)("a2").ToString() & "-" & month & "-33"
            dr1("FinFeeTypeNo") = DT1.Rows(i)("a1").ToString()
            dr1("VoucherCode") = ""
            dr1("FeeNote") = ""
            dr1("VouExchRate") = ""

            dr1("CurrencyType") = GetCurr(Val(DT1.Rows(i)("CurrencyType").ToString()))
            dr1("jfybje") = Format(Val(DT1.Rows(i)("jfybje").ToString()), "0.00")
            dr1("jfje") = Format(Val(DT1.Rows(i)("jfje").ToString()), "0.00")
            dr1("dfybje") = Format(Val(DT1.Rows(i)("dfybje").ToString()), "0.00")
            dr1("dfje") = Format(Val(DT1.Rows(i)("dfje").ToString()), "0.00")
            dr1("FinItemCDType") = Getcdt(Val(DT1.Rows(i)("FinItemCDType").ToString()))
            dr1("yeybje") = Format(jfnum2 + yeybje2, "0.00")
            dr1("yeje") = Format(dfnum2 + yeje2, "0.00")
            If dr1("yeje") < 0 Then
                dr1("yeybje") = 0 - dr1("yeybje")
                dr1("yeje") = 0 - dr1("yeje")

                If dr1("FinItemCDType") = "借" Then
                    dr1("FinItemCDType") = "贷"
                Else
                    dr1("FinItemCDType") = "借"
                End If

            End If

            dr1("OtherSubjects") = ""
            dr1("PROFITCENTERNAMEC") = ""
            dr1("OBJECTNAMEC") = ""
            dr1("DEPARTMENTNAMEC") = ""
            dr1("SECTIONNAMEC") = ""
            dr1("EMPLOYEENAMEC") = ""
            dr1("FinItemProjectType") = ""
            dt2.Rows.Add(dr1)

        Next
        ' Sorts as strings on subject number, currency text, the date string (with its synthetic
        ' days) and voucher code. This interleaves the opening, detail and monthly rows. Because
        ' subject numbers compare as text, "10" sorts before "9".
        Dim Query = From s In dt2 Order By s("FinFeeTypeNo").ToString(), s("CurrencyType").ToString(), s("VoucherDate").ToString(), s("VoucherCode").ToString()
        ' Clone copies only the column layout. ImportRow then copies each sorted row into the
        ' returned table in query order.
        Dim dtsum1 As DataTable = dt2.Clone
        Query.ToList.ForEach(Sub(x) dtsum1.ImportRow(x))
        Return dtsum1

    End Function


End Class
