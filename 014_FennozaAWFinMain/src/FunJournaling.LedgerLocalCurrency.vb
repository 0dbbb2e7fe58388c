' Builds a ledger report table from the fee lines of vouchers whose VOverFlag is 1. Each fee line
' becomes a detail row carrying a running balance per item. Each item-month gets an opening row
' and two closing rows. Four fixed queries feed it: grouped fee lines, month-close details,
' monthly sums and opening amounts. One further query runs per detail row to list the other items
' on the same voucher. All values are stored as text, and month rows get the day suffixes -0, -32
' and -33, so the final date-first string sort puts opening rows before a month's details and
' closing rows after them.
Imports CalvoBex
Imports CalvoBex.XmlFun
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Security.Cryptography
Imports CalvoBex.SysPrevlige.FunUserPrevlige

Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill

    ''' <summary>
    ''' Returns the sorted report table. ATTSQL is appended after "where 1=1" of the
    ''' FinMonthlyCloseDetail queries, so it must be empty or begin with an AND condition. strattsql
    ''' is appended after the fee-line join conditions, so it has the same requirement. It must also
    ''' end in whitespace, because the monthly query puts "group by" directly after it.
    ''' </summary>
    Public Function getKMYEwbz(ByVal ATTSQL As String, ByVal strattsql As String) As DataTable
        ' Amounts come in two forms. jfybje and dfybje sum FeeAmount for CreditDebitType 0 and 1.
        ' jfje and dfje sum VouDebitFee and VouCreditFee. The report's amount columns and balances
        ' use jfje and dfje.
        Dim strsql As String = "select finvoucherfee.FinFeeTypeNo, FinVoucher.VoucherID,FinVoucher.VoucherDate,FinVoucher.VoucherCode,FeeNote,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) jfybje,SUM(VouDebitFee) jfje,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) dfybje,SUM(VouCreditFee) dfje,"

        strsql = strsql & "FinItemCDType,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC,VouSessionNo,VouDepartmentNo,VouObjectNo,VouCostCenterNo,VouUserNo,FinFeeTypeNo,FinItemProjectType from FinVoucherFee "
        strsql = strsql & ",FinVoucher,MTFinItem,MTPROFITCENTER AS VOUCOSTCENTERNO,MTOBJECT AS VOUOBJECTNO,MTDEPARTMENT AS VOUDEPARTMENTNO,MTSECTION AS VOUSESSIONNO,MTEMPLOYEE AS VOUUSERNO where finvoucherfee.VoucherID =FinVoucher.VoucherID and MTFinItem.FinItemNo=FinVoucherFee.FinFeeTypeNo "

        ' The *= conditions are outer joins. They keep fee lines whose cost center, object,
        ' department, section or employee code has no master row, and leave the matching name
        ' columns null.
        strsql = strsql & "and FINVOUCHERFEE.VOUCOSTCENTERNO *= VOUCOSTCENTERNO.PROFITCENTERNO AND FINVOUCHERFEE.VOUOBJECTNO *= VOUOBJECTNO.OBJECTNO AND FINVOUCHERFEE.VOUDEPARTMENTNO *= VOUDEPARTMENTNO.DEPARTMENTNO AND FINVOUCHERFEE.VOUSESSIONNO *= VOUSESSIONNO.SECTIONNO AND FINVOUCHERFEE.VOUUSERNO *= VOUUSERNO.EMPLOYEENO  and finvoucher.VOverFlag=1  " & strattsql

        ' Ordering by FinFeeTypeNo first is required. The loop below restarts its running balance
        ' whenever a row's item number differs from the previous row's.
        strsql = strsql & " group by finVoucher.VoucherDate,FinVoucher.VoucherCode,FeeNote,FinItemCDType,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC ,VouSessionNo,VouDepartmentNo,VouObjectNo,VouCostCenterNo,VouUserNo,FinFeeTypeNo,FinVoucher.VoucherID,FinItemProjectType order by finvoucherfee.FinFeeTypeNo,finVoucher.VoucherDate,Vouchercode"
        Dim T_VOUCHERFEE As DataTable = G_objService.DB_ExecSelectSQLTable(strsql, False)

        ' The close details are read once and then filtered in memory for each fee row.
        Dim strsqlendOriginal As String = "select *  from FinMonthlyCloseDetail where  1=1 " & ATTSQL

        Dim DTclose As DataTable = G_objService.DB_ExecSelectSQLTable(strsqlendOriginal, False)

        ' These columns are added without a type, so every value is stored as text. Amounts are
        ' written already formatted with two decimals.
        Dim dt As New DataTable
        dt.Columns.Add("VoucherDate")
        dt.Columns.Add("FinFeeTypeNo")
        dt.Columns.Add("VoucherCode")
        dt.Columns.Add("FeeNote")
        dt.Columns.Add("jfje")
        dt.Columns.Add("dfje")
        dt.Columns.Add("FinItemCDType")
        dt.Columns.Add("yeje")
        dt.Columns.Add("OtherSubjects")
        dt.Columns.Add("PROFITCENTERNAMEC")
        dt.Columns.Add("OBJECTNAMEC")
        dt.Columns.Add("DEPARTMENTNAMEC")
        dt.Columns.Add("SECTIONNAMEC")
        dt.Columns.Add("EMPLOYEENAMEC")
        dt.Columns.Add("FinItemProjectType")
        ' endchange carries the running balance from one fee row to the next. It is only reset
        ' when the item number changes.
        Dim endOriginal As Decimal = 0
        Dim endchange As Decimal = 0
        For I As Integer = 0 To T_VOUCHERFEE.Rows.Count - 1
            ' Finds close-detail rows for this item and side whose CloseDate2 equals this voucher
            ' id. Only the first match is used, and the query is evaluated again on each Count and
            ' First call.
            Dim linq = From c In DTclose
                       Where c("CloseFinItem").ToString() = T_VOUCHERFEE.Rows(I)("FinFeeTypeNo").ToString() And _
                 c("CloseFinItemDRType").ToString() = G_objService.SB_MyVal(T_VOUCHERFEE.Rows(I)("FinItemCDType").ToString()) And _
                 c("CloseDate2").ToString() = G_objService.SB_MyVal(T_VOUCHERFEE.Rows(I)("VoucherID").ToString())
                       Select c

            ' Runs one query per fee row, listing every fee line on the same voucher together with
            ' its item name.
            Dim strVoucherid As String = " select finvoucherFee.FinFeeTypeNo FinFeeTypeN,MTFinItem.FinItemNameC  FeeTypeNam from finvoucherFee,MTFinItem,FinVoucher where finvoucher.voucherid =finvoucherfee.voucherID and  MTFinItem.FinItemNo=FinVoucherFee.FinFeeTypeNo  and finvoucher.voucherID='" & G_objService.SB_MyVal(T_VOUCHERFEE.Rows(I)("VoucherID").ToString()) & "'"
            Dim DTVOUCHER As DataTable = G_objService.DB_ExecSelectSQLTable(strVoucherid, False)

            ' Lines are compared with the current item as text, and lines of the same item are
            ' dropped. A voucher holding only this item therefore leaves OtherSubjects empty.
            Dim linqdetail = From c In DTVOUCHER
                             Where c("FinFeeTypeN").ToString() <> T_VOUCHERFEE.Rows(I)("FinFeeTypeNo").ToString()
                             Select c

            Dim othersubject As String = ""
            If linqdetail.Count > 0 Then
                ' Names are joined with 、 in query order. An item that appears on several lines is
                ' listed that many times. Example: a voucher with items 1001, 2201 and 6601 gives
                ' the 1001 row the names of 2201 and 6601, separated by 、.
                linqdetail.ToList().ForEach(Sub(s)
                                                If Len(othersubject) <= 0 Then
                                                    othersubject = s("FeeTypeNam")
                                                Else
                                                    othersubject = othersubject + "、" + s("FeeTypeNam")
                                                End If

                                            End Sub)
            End If
            ' Both stay zero when no close row matches. Field(Of Decimal) throws on DBNull, so
            ' matched close rows need non-null CloseinitOrgAmt and CloseinitAmt.
            Dim percloseInitOrgAmt As Decimal = 0
            Dim percloseInitAmt As Decimal = 0
            If linq.Count > 0 Then
                percloseInitOrgAmt = linq.First().Field(Of Decimal)("CloseinitOrgAmt")
                percloseInitAmt = linq.First().Field(Of Decimal)("CloseinitAmt")
            End If

            ' Side 0 measures the balance as debit minus credit; any other side uses credit minus
            ' debit. The balance accumulates while the item number equals the previous row's,
            ' compared with Val, so 1001 and 01001 count as one item. It restarts from this row
            ' alone on the first row or a new item. Example for side 0: jfje 100 and dfje 30 give
            ' 70; the next row of the same item with dfje 20 gives 50.
            If G_objService.SB_MyVal(T_VOUCHERFEE.Rows(I)("FinItemCDType").ToString()) = 0 Then
                If I > 0 Then
                    If Val(T_VOUCHERFEE.Rows(I)("FinFeeTypeNo").ToString()) = Val(T_VOUCHERFEE.Rows(I - 1)("FinFeeTypeNo").ToString()) Then
                        endOriginal = endOriginal + Val(T_VOUCHERFEE.Rows(I)("jfybje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("dfybje").ToString())
                        endchange = endchange + Val(T_VOUCHERFEE.Rows(I)("jfje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("dfje").ToString())
                    Else
                        endOriginal = Val(T_VOUCHERFEE.Rows(I)("jfybje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("dfybje").ToString())
                        endchange = Val(T_VOUCHERFEE.Rows(I)("jfje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("dfje").ToString())
                    End If
                Else
                    endOriginal = Val(T_VOUCHERFEE.Rows(I)("jfybje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("dfybje").ToString())
                    endchange = Val(T_VOUCHERFEE.Rows(I)("jfje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("dfje").ToString())
                End If
            Else
                If I > 0 Then
                    If Val(T_VOUCHERFEE.Rows(I)("FinFeeTypeNo").ToString()) = Val(T_VOUCHERFEE.Rows(I - 1)("FinFeeTypeNo").ToString()) Then
                        endOriginal = endOriginal + Val(T_VOUCHERFEE.Rows(I)("dfybje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("jfybje").ToString())
                        endchange = endchange + Val(T_VOUCHERFEE.Rows(I)("dfje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("jfje").ToString())
                    Else
                        endOriginal = Val(T_VOUCHERFEE.Rows(I)("dfybje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("jfybje").ToString())
                        endchange = Val(T_VOUCHERFEE.Rows(I)("dfje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("jfje").ToString())
                    End If
                Else
                    endOriginal = Val(T_VOUCHERFEE.Rows(I)("dfybje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("jfybje").ToString())
                    endchange = Val(T_VOUCHERFEE.Rows(I)("dfje").ToString()) - Val(T_VOUCHERFEE.Rows(I)("jfje").ToString())
                End If
            End If
            Dim ndrow As DataRow = dt.NewRow()
            ' CDate needs a parsable date text. The yyyy-MM-dd form makes the final string sort
            ' chronological.
            ndrow("VoucherDate") = Format(CDate(T_VOUCHERFEE.Rows(I)("VoucherDate").ToString()), "yyyy-MM-dd")
            ndrow("FinFeeTypeNo") = T_VOUCHERFEE.Rows(I)("FinFeeTypeNo").ToString()
            ndrow("VoucherCode") = T_VOUCHERFEE.Rows(I)("VoucherCode").ToString()
            ndrow("FeeNote") = T_VOUCHERFEE.Rows(I)("FeeNote").ToString()
            ndrow("jfje") = Format(Val(T_VOUCHERFEE.Rows(I)("jfje").ToString()), "0.00")
            ndrow("dfje") = Format(Val(T_VOUCHERFEE.Rows(I)("dfje").ToString()), "0.00")
            ' The side label comes from Getcdt. The sign handling below compares this label with
            ' 借.
            ndrow("FinItemCDType") = Getcdt(Val(T_VOUCHERFEE.Rows(I)("FinItemCDType").ToString()))

            ' The close amount found for this fee row is added for display only and is not carried
            ' into the running balance. It therefore affects only rows with a matching close
            ' record. Example: running 50 plus close amount 200 shows 250.00.
            ndrow("yeje") = Format(endchange + percloseInitAmt, "0.00")
            ' A negative balance is shown as its absolute value with the label swapped: 借 becomes
            ' 贷, and any other label becomes 借. Example: a side-0 balance of -80 shows 80 under
            ' the swapped label.
            If ndrow("yeje") < 0 Then
                ndrow("yeje") = 0 - ndrow("yeje")
                If ndrow("FinItemCDType") = "借" Then
                    ndrow("FinItemCDType") = "贷"
                Else
                    ndrow("FinItemCDType") = "借"
                End If
            End If
            ndrow("OtherSubjects") = othersubject
            ndrow("PROFITCENTERNAMEC") = T_VOUCHERFEE.Rows(I)("PROFITCENTERNAMEC").ToString()
            ndrow("OBJECTNAMEC") = T_VOUCHERFEE.Rows(I)("OBJECTNAMEC").ToString()
            ndrow("DEPARTMENTNAMEC") = T_VOUCHERFEE.Rows(I)("DEPARTMENTNAMEC").ToString()
            ndrow("SECTIONNAMEC") = T_VOUCHERFEE.Rows(I)("SECTIONNAMEC").ToString()
            ndrow("EMPLOYEENAMEC") = T_VOUCHERFEE.Rows(I)("EMPLOYEENAMEC").ToString()
            ndrow("FinItemProjectType") = T_VOUCHERFEE.Rows(I)("FinItemProjectType").ToString()
            dt.Rows.Add(ndrow)
        Next

        '本月合计
        Dim strsqlBYSQL As String = "select FinItemCDType, FinFeeTypeNo a1,year(FinVoucher.VoucherDate) a2,month(FinVoucher.VoucherDate) a3,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) jfybje,"
        ' Monthly sums per item (a1), year (a2), month (a3) and side, ordered by item, then year,
        ' then month. Both loops below rely on this order for their running balances.
        strsqlBYSQL &= "SUM(VouDebitFee) jfje,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) dfybje,SUM(VouCreditFee) dfje from FinVoucherFee ,FinVoucher,MTFinItem,"
        strsqlBYSQL &= "MTPROFITCENTER AS VOUCOSTCENTERNO,MTOBJECT AS VOUOBJECTNO,MTDEPARTMENT AS VOUDEPARTMENTNO,MTSECTION AS VOUSESSIONNO,MTEMPLOYEE AS VOUUSERNO where finvoucherfee.VoucherID =FinVoucher.VoucherID "
        strsqlBYSQL &= "and MTFinItem.FinItemNo=FinVoucherFee.FinFeeTypeNo and FINVOUCHERFEE.VOUCOSTCENTERNO *= VOUCOSTCENTERNO.PROFITCENTERNO AND FINVOUCHERFEE.VOUOBJECTNO *= VOUOBJECTNO.OBJECTNO"
        strsqlBYSQL &= " AND FINVOUCHERFEE.VOUDEPARTMENTNO *= VOUDEPARTMENTNO.DEPARTMENTNO AND FINVOUCHERFEE.VOUSESSIONNO *= VOUSESSIONNO.SECTIONNO AND FINVOUCHERFEE.VOUUSERNO *= VOUUSERNO.EMPLOYEENO    and finvoucher.VOverFlag=1  " & strattsql
        strsqlBYSQL &= "group by year(FinVoucher.VoucherDate),FinFeeTypeNo,month(FinVoucher.VoucherDate),FinItemCDType order by FinFeeTypeNo,year(FinVoucher.VoucherDate),month(FinVoucher.VoucherDate)"


        Dim TMONTH As DataTable = G_objService.DB_ExecSelectSQLTable(strsqlBYSQL, False)


        Dim strDAIROWORIGINAL As String = "select CloseFinItem b1,CloseFinItemDRType,sum(CloseInitOrgAmt) endOriginal,sum(CloseInitAmt) endchange  from FinMonthlyCloseDetail where  1=1 " & ATTSQL
        ' Builds opening amounts per item and side. The inner query lists the item and side pairs
        ' present in the filtered fee lines, once per currency. The left join attaches the summed
        ' close amounts, and ISNULL turns a missing close record into 0. The outer group by
        ' collapses the per-currency duplicates.
        strDAIROWORIGINAL = "select  a1 b1,finitemcdtype CloseFinItemDRType,ISNULL(endOriginal,0) endOriginal,ISNULL(endchange,0) endchange "
        strDAIROWORIGINAL &= " from (select FinItemCDType, FinFeeTypeNo a1 "
        strDAIROWORIGINAL &= "  from FinVoucherFee  inner join  FinVoucher on finvoucherfee.VoucherID =FinVoucher.VoucherID "
        strDAIROWORIGINAL &= "  inner join  MTFinItem on MTFinItem.FinItemNo=FinVoucherFee.FinFeeTypeNo "
        strDAIROWORIGINAL &= "  left join MTPROFITCENTER AS VOUCOSTCENTERNO on FINVOUCHERFEE.VOUCOSTCENTERNO = VOUCOSTCENTERNO.PROFITCENTERNO  "
        strDAIROWORIGINAL &= "  left join MTOBJECT AS VOUOBJECTNO on FINVOUCHERFEE.VOUOBJECTNO = VOUOBJECTNO.OBJECTNO  "
        strDAIROWORIGINAL &= "  left join MTDEPARTMENT AS VOUDEPARTMENTNO on FINVOUCHERFEE.VOUDEPARTMENTNO = VOUDEPARTMENTNO.DEPARTMENTNO "
        strDAIROWORIGINAL &= "  left join MTSECTION AS VOUSESSIONNO on FINVOUCHERFEE.VOUSESSIONNO = VOUSESSIONNO.SECTIONNO "
        strDAIROWORIGINAL &= "  left join MTEMPLOYEE AS VOUUSERNO on FINVOUCHERFEE.VOUUSERNO = VOUUSERNO.EMPLOYEENO  "
        strDAIROWORIGINAL &= "  where finvoucher.VOverFlag=1   and finvoucher.VOverFlag=1  " & strattsql
        strDAIROWORIGINAL &= "  group by CurrencyType,FinFeeTypeNo,FinItemCDType)a "
        strDAIROWORIGINAL &= "  left join (select CloseFinItem b1,CloseFinItemDRType,sum(CloseInitOrgAmt) endOriginal,"
        strDAIROWORIGINAL &= "  sum(CloseInitAmt) endchange  from FinMonthlyCloseDetail where  1=1 " & ATTSQL
        strDAIROWORIGINAL &= "  group by CloseFinItem,CloseFinItemDRType)b on  "
        strDAIROWORIGINAL &= "  a.a1 =b.b1 and a.FinItemCDType =b.CloseFinItemDRType group by  a1 ,finitemcdtype , endOriginal, endchange "

        Dim TDAIR As DataTable = G_objService.DB_ExecSelectSQLTable(strDAIROWORIGINAL, False)

        '计算总合计
        Dim YJYEALLJEYBB As Decimal = 0
        Dim YJYEALLJE As Decimal = 0
        ' First pass over the months. Each monthly row may add an opening row with day suffix -0,
        ' then always adds a closing row with day suffix -32 that carries the cumulative balance.
        For I As Integer = 0 To TMONTH.Rows.Count - 1
            ' Opening records are matched by item only, not by side. The first match supplies the
            ' amounts.
            Dim linq = From c In TDAIR
                       Where c("b1").ToString() = TMONTH.Rows(I)("a1").ToString()
                       Select c
            ' Resets the opening amounts so that a month with no opening record contributes zero
            ' to its closing balance.
            endOriginal = 0
            endchange = 0
            Dim strdate As String = ""
            ' Pads the month to two digits so the text sort stays chronological. Month 3 becomes
            ' 03, month 11 stays 11.
            If Val(TMONTH.Rows(I)("a3").ToString()) > 9 Then
                strdate = CStr(Val(TMONTH.Rows(I)("a3").ToString()))
            Else
                strdate = "0" & CStr(Val(TMONTH.Rows(I)("a3").ToString()))
            End If
            If linq.Count > 0 Then
                endOriginal = linq.First().Field(Of Decimal)("endOriginal")
                endchange = linq.First().Field(Of Decimal)("endchange")

                Dim ndLrow0 As DataRow = dt.NewRow()
                ' The -0 day sorts before the real days 01 to 31 of the same month, so the opening
                ' row comes first. It is written for every month of an item that has an opening
                ' record.
                ndLrow0("VoucherDate") = TMONTH.Rows(I)("a2").ToString() + "-" + strdate + "-0"
                ndLrow0("FinFeeTypeNo") = TMONTH.Rows(I)("a1").ToString()
                ndLrow0("VoucherCode") = ""
                ndLrow0("FeeNote") = ""
                ndLrow0("FinItemCDType") = Getcdt(Val(TMONTH.Rows(I)("FinItemCDType").ToString()))
                ' The opening amount goes in the debit column when the label is 借 and in the
                ' credit column otherwise. Its yeje is not sign-adjusted.
                If ndLrow0("FinItemCDType") = "借" Then
                    ndLrow0("jfje") = Format(endchange, "0.00")
                    ndLrow0("dfje") = Format(0, "0.00")
                Else
                    ndLrow0("jfje") = Format(0, "0.00")
                    ndLrow0("dfje") = Format(endchange, "0.00")
                End If
                ndLrow0("yeje") = Format(endchange, "0.00")
                ndLrow0("OtherSubjects") = ""
                ndLrow0("PROFITCENTERNAMEC") = ""
                ndLrow0("OBJECTNAMEC") = ""
                ndLrow0("DEPARTMENTNAMEC") = ""
                ndLrow0("SECTIONNAMEC") = ""
                ndLrow0("EMPLOYEENAMEC") = ""
                ndLrow0("FinItemProjectType") = ""
                dt.Rows.Add(ndLrow0)
            End If

            ' Same side and reset rules as the detail rows, applied to whole months. A new item
            ' restarts from this month's net. Example for side 0: month nets of 70 and then -20
            ' give cumulative values of 70 and then 50.
            If G_objService.SB_MyVal(TMONTH.Rows(I)("FinItemCDType").ToString()) = 0 Then
                If I > 0 Then
                    If Val(TMONTH.Rows(I)("a1").ToString()) = Val(TMONTH.Rows(I - 1)("a1").ToString()) Then
                        YJYEALLJEYBB = YJYEALLJEYBB + Val(TMONTH.Rows(I)("jfybje").ToString()) - Val(TMONTH.Rows(I)("dfybje").ToString())
                        YJYEALLJE = YJYEALLJE + Val(TMONTH.Rows(I)("jfje").ToString()) - Val(TMONTH.Rows(I)("dfje").ToString())
                    Else
                        YJYEALLJEYBB = Val(TMONTH.Rows(I)("jfybje").ToString()) - Val(TMONTH.Rows(I)("dfybje").ToString())
                        YJYEALLJE = Val(TMONTH.Rows(I)("jfje").ToString()) - Val(TMONTH.Rows(I)("dfje").ToString())
                    End If
                Else
                    YJYEALLJEYBB = Val(TMONTH.Rows(I)("jfybje").ToString()) - Val(TMONTH.Rows(I)("dfybje").ToString())
                    YJYEALLJE = Val(TMONTH.Rows(I)("jfje").ToString()) - Val(TMONTH.Rows(I)("dfje").ToString())
                End If
            Else
                If I > 0 Then
                    If Val(TMONTH.Rows(I)("a1").ToString()) = Val(TMONTH.Rows(I - 1)("a1").ToString()) Then
                        YJYEALLJEYBB = YJYEALLJEYBB + Val(TMONTH.Rows(I)("dfybje").ToString()) - Val(TMONTH.Rows(I)("jfybje").ToString())
                        YJYEALLJE = YJYEALLJE + Val(TMONTH.Rows(I)("dfje").ToString()) - Val(TMONTH.Rows(I)("jfje").ToString())
                    Else
                        YJYEALLJEYBB = Val(TMONTH.Rows(I)("dfybje").ToString()) - Val(TMONTH.Rows(I)("jfybje").ToString())
                        YJYEALLJE = Val(TMONTH.Rows(I)("dfje").ToString()) - Val(TMONTH.Rows(I)("jfje").ToString())
                    End If
                Else
                    YJYEALLJEYBB = Val(TMONTH.Rows(I)("dfybje").ToString()) - Val(TMONTH.Rows(I)("jfybje").ToString())
                    YJYEALLJE = Val(TMONTH.Rows(I)("dfje").ToString()) - Val(TMONTH.Rows(I)("jfje").ToString())
                End If

            End If

            Dim ndLrow As DataRow = dt.NewRow()
            ' The -32 day sorts after every real day of the month and after the -0 row.
            ndLrow("VoucherDate") = TMONTH.Rows(I)("a2").ToString() + "-" + strdate + "-32"
            ndLrow("FinFeeTypeNo") = TMONTH.Rows(I)("a1").ToString()
            ndLrow("VoucherCode") = ""
            ndLrow("FeeNote") = ""
            ndLrow("jfje") = Format(Val(TMONTH.Rows(I)("jfje").ToString()), "0.00")
            ndLrow("dfje") = Format(Val(TMONTH.Rows(I)("dfje").ToString()), "0.00")
            ndLrow("FinItemCDType") = Getcdt(Val(TMONTH.Rows(I)("FinItemCDType").ToString()))



            ' The closing balance is the cumulative month net plus the opening amount. Example:
            ' cumulative 50 plus opening 200 gives 250.00. A negative result is flipped together
            ' with its label, as for detail rows.
            ndLrow("yeje") = Format(YJYEALLJE + endchange, "0.00")
            If ndLrow("yeje") < 0 Then
                ndLrow("yeje") = 0 - ndLrow("yeje")
                If ndLrow("FinItemCDType") = "借" Then
                    ndLrow("FinItemCDType") = "贷"
                Else
                    ndLrow("FinItemCDType") = "借"
                End If
            End If

            ndLrow("OtherSubjects") = ""
            ndLrow("PROFITCENTERNAMEC") = ""
            ndLrow("OBJECTNAMEC") = ""
            ndLrow("DEPARTMENTNAMEC") = ""
            ndLrow("SECTIONNAMEC") = ""
            ndLrow("EMPLOYEENAMEC") = ""
            ndLrow("FinItemProjectType") = ""
            dt.Rows.Add(ndLrow)
        Next

        ' Second pass. It repeats the same opening lookup and cumulative arithmetic with its own
        ' accumulators over the same monthly rows. Each -33 row therefore gets the same amounts
        ' and balance as the -32 row for that month.
        Dim ALLJLCBJE1 As Decimal = 0
        Dim ALLDLCBJE1 As Decimal = 0
        For I As Integer = 0 To TMONTH.Rows.Count - 1
            Dim linq = From c In TDAIR
                       Where c("b1").ToString() = TMONTH.Rows(I)("a1").ToString()
                       Select c

            endOriginal = 0
            endchange = 0
            If linq.Count > 0 Then
                endOriginal = linq.First().Field(Of Decimal)("endOriginal")
                endchange = linq.First().Field(Of Decimal)("endchange")
            End If

            Dim strdate As String = ""
            If Val(TMONTH.Rows(I)("a3").ToString()) > 9 Then
                strdate = CStr(Val(TMONTH.Rows(I)("a3").ToString()))
            Else
                strdate = "0" & CStr(Val(TMONTH.Rows(I)("a3").ToString()))
            End If
            If G_objService.SB_MyVal(TMONTH.Rows(I)("FinItemCDType").ToString()) = 0 Then
                If I > 0 Then
                    If Val(TMONTH.Rows(I)("a1").ToString()) = Val(TMONTH.Rows(I - 1)("a1").ToString()) Then
                        ALLJLCBJE1 = ALLJLCBJE1 + Val(TMONTH.Rows(I)("jfybje").ToString()) - Val(TMONTH.Rows(I)("dfybje").ToString())
                        ALLDLCBJE1 = ALLDLCBJE1 + Val(TMONTH.Rows(I)("jfje").ToString()) - Val(TMONTH.Rows(I)("dfje").ToString())
                    Else
                        ALLJLCBJE1 = Val(TMONTH.Rows(I)("jfybje").ToString()) - Val(TMONTH.Rows(I)("dfybje").ToString())
                        ALLDLCBJE1 = Val(TMONTH.Rows(I)("jfje").ToString()) - Val(TMONTH.Rows(I)("dfje").ToString())
                    End If
                Else
                    ALLJLCBJE1 = Val(TMONTH.Rows(I)("jfybje").ToString()) - Val(TMONTH.Rows(I)("dfybje").ToString())
                    ALLDLCBJE1 = Val(TMONTH.Rows(I)("jfje").ToString()) - Val(TMONTH.Rows(I)("dfje").ToString())
                End If
            Else
                If I > 0 Then
                    If Val(TMONTH.Rows(I)("a1").ToString()) = Val(TMONTH.Rows(I - 1)("a1").ToString()) Then
                        ALLJLCBJE1 = ALLJLCBJE1 + Val(TMONTH.Rows(I)("dfybje").ToString()) - Val(TMONTH.Rows(I)("jfybje").ToString())
                        ALLDLCBJE1 = ALLDLCBJE1 + Val(TMONTH.Rows(I)("dfje").ToString()) - Val(TMONTH.Rows(I)("jfje").ToString())
                    Else
                        ALLJLCBJE1 = Val(TMONTH.Rows(I)("dfybje").ToString()) - Val(TMONTH.Rows(I)("jfybje").ToString())
                        ALLDLCBJE1 = Val(TMONTH.Rows(I)("dfje").ToString()) - Val(TMONTH.Rows(I)("jfje").ToString())
                    End If
                Else
                    ALLJLCBJE1 = Val(TMONTH.Rows(I)("dfybje").ToString()) - Val(TMONTH.Rows(I)("jfybje").ToString())
                    ALLDLCBJE1 = Val(TMONTH.Rows(I)("dfje").ToString()) - Val(TMONTH.Rows(I)("jfje").ToString())
                End If

            End If


            Dim ndLrow3 As DataRow = dt.NewRow()
            ' The -33 day sorts after -32, which makes it the last row of the month.
            ndLrow3("VoucherDate") = TMONTH.Rows(I)("a2").ToString() + "-" + strdate + "-33"
            ndLrow3("FinFeeTypeNo") = TMONTH.Rows(I)("a1").ToString()
            ndLrow3("VoucherCode") = ""
            ndLrow3("FeeNote") = ""
            ndLrow3("jfje") = Format(Val(TMONTH.Rows(I)("jfje").ToString()), "0.00")
            ndLrow3("dfje") = Format(Val(TMONTH.Rows(I)("dfje").ToString()), "0.00")


            ndLrow3("FinItemCDType") = Getcdt(Val(TMONTH.Rows(I)("FinItemCDType").ToString()))
            ' Same formula as the -32 row: cumulative month net plus opening amount, with the sign
            ' flipped and the label swapped when negative.
            ndLrow3("yeje") = Format(ALLDLCBJE1 + endchange, "0.00")
            If ndLrow3("yeje") < 0 Then
                ndLrow3("yeje") = 0 - ndLrow3("yeje")
                If ndLrow3("FinItemCDType") = "借" Then
                    ndLrow3("FinItemCDType") = "贷"
                Else
                    ndLrow3("FinItemCDType") = "借"
                End If
            End If

            ndLrow3("OtherSubjects") = ""
            ndLrow3("PROFITCENTERNAMEC") = ""
            ndLrow3("OBJECTNAMEC") = ""
            ndLrow3("DEPARTMENTNAMEC") = ""
            ndLrow3("SECTIONNAMEC") = ""
            ndLrow3("EMPLOYEENAMEC") = ""
            ndLrow3("FinItemProjectType") = ""
            dt.Rows.Add(ndLrow3)
        Next
        ' Date text is the first sort key, so rows of different items on the same day are
        ' interleaved. Ties are ordered by item number as text and then by voucher code. Month
        ' rows fall into place through their synthetic day suffixes.
        Dim SortedList = From r In dt
                         Order By r("VoucherDate").ToString(), r("FinFeeTypeNo").ToString(),
                            r("VoucherCode").ToString()
        ' Clone copies only the schema. ImportRow then copies the rows in sorted order into the
        ' returned table.
        Dim Reportdt As DataTable = dt.Clone()
        SortedList.ToList().ForEach(Sub(s)
                                        Reportdt.ImportRow(s)
                                    End Sub)

        Return Reportdt
    End Function

End Class
