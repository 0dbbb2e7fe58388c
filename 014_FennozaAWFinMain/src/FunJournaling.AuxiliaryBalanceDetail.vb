' Builds an auxiliary balance detail table from month-close detail rows and posted voucher fee
' lines. It yields one row per item, currency, cost center, object, department, section and
' employee, giving an opening balance, the period's debit and credit activity and a closing
' balance, each as a yb and a bwb figure. getYEdetailFZ gets a full outer join from three queries
' (matched, voucher-only, close-only), repeats that at item-type level, sorts those rows by
' FinFeeTypeNo as text, then appends per-currency total rows. The caller's qqsql filters every
' month-close query and qmsql every voucher query.
Imports Fennoza.AWSvcMain
Imports System.Data
Imports Fennoza.DorneZo
Imports CalvoBex.DBUtil
Imports System.Data.OleDb
Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill


    ''' <summary>
    ''' qqsql and qmsql are SQL text concatenated straight into the queries. Each must be empty or
    ''' start with AND. They may only use columns visible in the narrowest FROM lists they reach:
    ''' FinMonthlyCloseDetail alone, and FinVoucherFee with finvoucher alone, in the per-currency
    ''' queries. The result holds the sorted item and type rows followed by the currency totals.
    ''' When no item or type row is found, it is an empty table with the columns declared below.
    ''' </summary>
    Public Function getYEdetailFZ(ByVal qqsql As String, ByVal qmsql As String) As DataTable
        Dim strSQL As String = ""
        ' Reused for the result of each of the twelve queries below; each query's rows are copied
        ' out before the next query replaces it.
        Dim dtslkmqm As DataTable
        ' Columns are added without a type, so they are String columns: every number is stored as
        ' text and is converted back for the "< 0" tests and the "0 - x" negations below.
        Dim dtfzyemx As New DataTable
        dtfzyemx.Columns.Add("FinFeeTypeNo")
        dtfzyemx.Columns.Add("FeTypeNoName")
        ' Direction of the opening balance as text from getCdt ("借" or "贷"); starts as the item's
        ' own direction and is flipped when the opening bwb figure comes out negative. Left blank
        ' on type and currency total rows.
        dtfzyemx.Columns.Add("CreditDebitType")
        dtfzyemx.Columns.Add("CurrencyType")
        ' The kmqq pair is the opening balance: yb is built from CloseInitOrgAmt and
        ' FeeAmount-style sums, bwb from CloseInitAmt and the VouDebitFee/VouCreditFee sums.
        dtfzyemx.Columns.Add("kmqqyb")
        dtfzyemx.Columns.Add("kmqqbwb")
        ' The bqjf pair is the period's debit activity and the bqdf pair below is the period's
        ' credit activity, copied from the voucher-side sums.
        dtfzyemx.Columns.Add("bqjfyb")
        dtfzyemx.Columns.Add("bqjfbwb")
        dtfzyemx.Columns.Add("bqdfyb")
        dtfzyemx.Columns.Add("bqdfbwb")
        ' Direction of the closing balance; set independently of CreditDebitType, so a row can
        ' open on one side and close on the other.
        dtfzyemx.Columns.Add("CreditDebitTypes")
        ' The kmqm pair is the closing balance: opening plus activity on the item's own side minus
        ' activity on the other side.
        dtfzyemx.Columns.Add("kmqmyb")
        dtfzyemx.Columns.Add("kmqmbwb")
        ' The five name columns come from the joined master tables on detail rows and are blank on
        ' every total row.
        dtfzyemx.Columns.Add("PROFITCENTERNAMEC")
        dtfzyemx.Columns.Add("OBJECTNAMEC")
        dtfzyemx.Columns.Add("DEPARTMENTNAMEC")
        dtfzyemx.Columns.Add("SECTIONNAMEC")
        dtfzyemx.Columns.Add("EMPLOYEENAMEC")
        dtfzyemx.Columns.Add("FinItemProjectType")
        '根据科目发生额表 
        strSQL = "select * from ( select CloseFinItem a1,MTFinItem.FinItemCDType CloseFinItemDRTypes,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11,"
        ' In subquery a, a11/a33 sum the original and local opening amounts of close rows whose
        ' CloseFinItemDRType is 0, and a22/a44 sum those of rows with any other value. The opening
        ' balance below is always a difference of these pairs.
        strSQL = strSQL + "  sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,"
        strSQL = strSQL + "  sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2,sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4,sum(CloseFinAmt)a5,"
        ' These dimension columns are the join keys to subquery b; the name columns come from the
        ' master tables left-joined below.
        strSQL = strSQL + "  CloseCostCenter,CloseObject,CloseDepartment,CloseSession,CloseUser,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,"
        strSQL = strSQL + "  VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC " & _
                         " from  FinMonthlyCloseDetail " & _
                         " left  join MTFinItem on  CloseFinItem = FinItemNo " & _
                         "   left join  MTPROFITCENTER AS VOUCOSTCENTERNO  on  FinMonthlyCloseDetail.CloseCostCenter = VOUCOSTCENTERNO.PROFITCENTERNO  " & _
                         "   left join MTOBJECT AS VOUOBJECTNO on  FinMonthlyCloseDetail.CloseObject = VOUOBJECTNO.OBJECTNO  " & _
                         "   left join MTDEPARTMENT AS VOUDEPARTMENTNO on  FinMonthlyCloseDetail.CloseDepartment=VOUDEPARTMENTNO.DEPARTMENTNO  " & _
                         "   left join  MTSECTION AS VOUSESSIONNO on FinMonthlyCloseDetail.CloseSession = VOUSESSIONNO.SECTIONNO "
        ' qqsql lands after "where 1=1", so it narrows which close rows feed the opening figures.
        strSQL = strSQL + "   left join MTEMPLOYEE AS VOUUSERNO on FinMonthlyCloseDetail.CloseUser = VOUUSERNO.EMPLOYEENO   where   1=1 " & qqsql
        ' Grouping includes the name columns so they can be selected; subquery a has one row per
        ' distinct combination of these values.
        strSQL = strSQL + "   group by CloseFinItem,FinItemCDType,CloseCurrency,CloseCostCenter,CloseObject,CloseDepartment,CloseSession,"
        strSQL = strSQL + "    CloseUser,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )a "

        '当月借贷发生表
        strSQL = strSQL & "  right join (select FinFeeTypeNo b1, MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow," & _
                  "  SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag, VOUCOSTCENTERNO.PROFITCENTERNAMEC prname," & _
                  "  VOUOBJECTNO.OBJECTNAMEC pbjname,VOUDEPARTMENTNO.DEPARTMENTNAMEC depname,VOUSESSIONNO.SECTIONNAMEC sessionname,VOUUSERNO.EMPLOYEENAMEC  empname  " & _
                  "  from    FinVoucherFee  left join  MTFinItem on FinFeeTypeNo = FinItemNo left join  finvoucher on finvoucherfee.voucherid =finvoucher.voucherid " & _
                  "  left join  MTPROFITCENTER AS VOUCOSTCENTERNO on  FINVOUCHERFEE.VOUCOSTCENTERNO = VOUCOSTCENTERNO.PROFITCENTERNO  " & _
                  "  left join MTOBJECT AS VOUOBJECTNO on  FINVOUCHERFEE.VOUOBJECTNO = VOUOBJECTNO.OBJECTNO  " & _
                  "  left join MTDEPARTMENT AS VOUDEPARTMENTNO on FINVOUCHERFEE.VOUDEPARTMENTNO = VOUDEPARTMENTNO.DEPARTMENTNO " & _
                  "  left join MTSECTION AS VOUSESSIONNO on   FINVOUCHERFEE.VOUSESSIONNO = VOUSESSIONNO.SECTIONNO " & _
                  "  left join MTEMPLOYEE AS VOUUSERNO on FINVOUCHERFEE.VOUUSERNO = VOUUSERNO.EMPLOYEENO  " & _
                  "    where  finvoucher.VOverFlag =1  " & qmsql


        ' Subquery b sums posted voucher lines (VOverFlag = 1, plus qmsql). borrow and loan sum
        ' VouDebitFee and VouCreditFee; lastborrow and lastloan sum FeeAmount where
        ' CreditDebitType is 0 or 1. Lines with any other CreditDebitType count in neither
        ' FeeAmount sum.
        strSQL = strSQL & "     group by FinFeeTypeNo,CurrencyType,FinItemCDType,MTFinItem.FinItemNameC,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )b "
        '科目发生额表与当月借贷发生表链接
        strSQL = strSQL + "     on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType and a.CloseCostCenter=b.VouCostCenterNo  and a.CloseDepartment=b.VouDepartmentNo and a.CloseSession =b.VouSessionNo and a.CloseUser =b.VouUserNo  and a.CloseObject =b.VouObjectNo"

        ' Because a is right-joined to b, every b row appears, and a.a1 is non-null only where a
        ' close row matched on all seven keys. This pass therefore takes combinations that have
        ' both an opening balance and activity. Under SQL "=", a NULL key on either side never
        ' matches, so such rows fall into the unmatched passes.
        dtslkmqm = G_objService.DB_ExecSelectSQLTable(strSQL & "  where a.a1 is not null", False)
        ' A Nothing result and an empty result are both skipped; the same guard is used after
        ' every query.
        If dtslkmqm IsNot Nothing Then
            If dtslkmqm.Rows.Count > 0 Then
                For i As Integer = 0 To dtslkmqm.Rows.Count - 1
                    Dim ddtsr As DataRow = dtfzyemx.NewRow
                    ' b1 equals a1 here because of the join, so the item number and name are taken
                    ' from the voucher side.
                    ddtsr("FinFeeTypeNo") = dtslkmqm.Rows(i)("b1").ToString
                    ddtsr("FeTypeNoName") = dtslkmqm.Rows(i)("namec").ToString
                    ' Both direction columns start from the item's FinItemCDType as read through
                    ' getCdt; only the text "借" selects the debit formulas, anything else takes
                    ' the credit branch.
                    ddtsr("CreditDebitType") = getCdt(dtslkmqm.Rows(i)("CreditDebitTypes").ToString)
                    ddtsr("CreditDebitTypes") = getCdt(dtslkmqm.Rows(i)("CreditDebitTypes").ToString)
                    ddtsr("CurrencyType") = getCurr(dtslkmqm.Rows(i)("CurrencyType").ToString)
                    ' Opening balance on the item's own side. Example for a "借" item: a11=500,
                    ' a22=200 gives kmqqyb 300; a33=3500, a44=1400 gives kmqqbwb 2100. For any
                    ' other direction the subtraction is reversed.
                    If ddtsr("CreditDebitType") = "借" Then
                        ddtsr("kmqqyb") = CDbl(dtslkmqm.Rows(i)("a11").ToString) - CDbl(dtslkmqm.Rows(i)("a22").ToString)
                        ddtsr("kmqqbwb") = CDbl(dtslkmqm.Rows(i)("a33").ToString) - CDbl(dtslkmqm.Rows(i)("a44").ToString)
                    Else
                        ddtsr("kmqqyb") = CDbl(dtslkmqm.Rows(i)("a22").ToString) - CDbl(dtslkmqm.Rows(i)("a11").ToString)
                        ddtsr("kmqqbwb") = CDbl(dtslkmqm.Rows(i)("a44").ToString) - CDbl(dtslkmqm.Rows(i)("a33").ToString)
                    End If
                    ' A negative opening bwb figure is shown as a positive amount on the opposite
                    ' side. Example: a "借" item with a33=100, a44=400 gives -300, stored as 300
                    ' with CreditDebitType "贷". The yb figure is negated with it whatever its own
                    ' sign.
                    If ddtsr("kmqqbwb") < 0 Then
                        ddtsr("kmqqyb") = 0 - ddtsr("kmqqyb")
                        ddtsr("kmqqbwb") = 0 - ddtsr("kmqqbwb")
                        If getCdt(dtslkmqm.Rows(i)("CreditDebitTypes").ToString) = "借" Then
                            ddtsr("CreditDebitType") = "贷"
                        Else
                            ddtsr("CreditDebitType") = "借"
                        End If

                    End If
                    ' Activity is copied as returned; a NULL sum becomes an empty string here.
                    ddtsr("bqjfyb") = dtslkmqm.Rows(i)("lastborrow").ToString
                    ddtsr("bqjfbwb") = dtslkmqm.Rows(i)("borrow").ToString
                    ddtsr("bqdfyb") = dtslkmqm.Rows(i)("lastloan").ToString
                    ddtsr("bqdfbwb") = dtslkmqm.Rows(i)("loan").ToString

                    ' The closing balance recomputes the opening from a11..a44 rather than reading
                    ' the possibly flipped kmqq columns, and tests the item direction again
                    ' instead of CreditDebitType. Example continuing 300/2100 with lastborrow 100,
                    ' lastloan 50, borrow 700, loan 350: kmqmyb = 300+100-50 = 350, kmqmbwb =
                    ' 2100+700-350 = 2450.
                    If getCdt(dtslkmqm.Rows(i)("CreditDebitTypes").ToString) = "借" Then
                        ' Val reads an empty (NULL) voucher sum as 0, whereas the CDbl calls on
                        ' the a-side sums raise an exception on empty text.
                        ddtsr("kmqmyb") = (Val(CDbl(dtslkmqm.Rows(i)("a11").ToString) - CDbl(dtslkmqm.Rows(i)("a22").ToString))) + Val(dtslkmqm.Rows(i)("lastborrow").ToString) - Val(dtslkmqm.Rows(i)("lastloan").ToString)
                        ddtsr("kmqmbwb") = (Val(CDbl(dtslkmqm.Rows(i)("a33").ToString) - CDbl(dtslkmqm.Rows(i)("a44").ToString))) + Val(dtslkmqm.Rows(i)("borrow").ToString) - Val(dtslkmqm.Rows(i)("loan").ToString)
                        ' Only CreditDebitTypes is flipped here; CreditDebitType keeps the opening
                        ' direction decided above.
                        If ddtsr("kmqmbwb") < 0 Then
                            ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                            ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                            ddtsr("CreditDebitTypes") = "贷"
                        End If
                    Else
                        ' Credit-side item: closing = (credit-minus-debit opening) + credit
                        ' activity - debit activity. Example: a22=800, a11=0, lastloan 200,
                        ' lastborrow 50 gives kmqmyb 950.
                        ddtsr("kmqmyb") = (Val(CDbl(dtslkmqm.Rows(i)("a22").ToString) - CDbl(dtslkmqm.Rows(i)("a11").ToString))) + Val(dtslkmqm.Rows(i)("lastloan").ToString) - Val(dtslkmqm.Rows(i)("lastborrow").ToString)
                        ddtsr("kmqmbwb") = (Val(CDbl(dtslkmqm.Rows(i)("a44").ToString) - CDbl(dtslkmqm.Rows(i)("a33").ToString))) + Val(dtslkmqm.Rows(i)("loan").ToString) - Val(dtslkmqm.Rows(i)("borrow").ToString)
                        If ddtsr("kmqmbwb") < 0 Then
                            ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                            ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                            ddtsr("CreditDebitTypes") = "借"
                        End If
                    End If

                    ' These unaliased name columns belong to subquery a; b's copies are aliased
                    ' prname, pbjname and so on, so the two sets do not clash in "select *".
                    ddtsr("PROFITCENTERNAMEC") = dtslkmqm.Rows(i)("PROFITCENTERNAMEC").ToString
                    ddtsr("OBJECTNAMEC") = dtslkmqm.Rows(i)("OBJECTNAMEC").ToString
                    ddtsr("DEPARTMENTNAMEC") = dtslkmqm.Rows(i)("DEPARTMENTNAMEC").ToString
                    ddtsr("SECTIONNAMEC") = dtslkmqm.Rows(i)("SECTIONNAMEC").ToString
                    ddtsr("EMPLOYEENAMEC") = dtslkmqm.Rows(i)("EMPLOYEENAMEC").ToString
                    ' Read by its plain name, which also appears in subquery b.
                    ddtsr("FinItemProjectType") = dtslkmqm.Rows(i)("FinItemProjectFlag").ToString
                    ' Rows are collected unsorted in dtfzyemx; ordering happens once after all
                    ' item and type passes.
                    dtfzyemx.Rows.Add(ddtsr)
                Next
            End If
        End If


        ' Same SQL text as the first pass; only the final WHERE differs.
        strSQL = "select * from ( select CloseFinItem a1,MTFinItem.FinItemCDType CloseFinItemDRTypes,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11,"
        strSQL = strSQL + "  sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,"
        strSQL = strSQL + "  sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2,sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4,sum(CloseFinAmt)a5,"
        strSQL = strSQL + "  CloseCostCenter,CloseObject,CloseDepartment,CloseSession,CloseUser,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,"
        strSQL = strSQL + "  VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC " & _
                         " from  FinMonthlyCloseDetail " & _
                         " left  join MTFinItem on  CloseFinItem = FinItemNo " & _
                         "   left join  MTPROFITCENTER AS VOUCOSTCENTERNO  on  FinMonthlyCloseDetail.CloseCostCenter = VOUCOSTCENTERNO.PROFITCENTERNO  " & _
                         "   left join MTOBJECT AS VOUOBJECTNO on  FinMonthlyCloseDetail.CloseObject = VOUOBJECTNO.OBJECTNO  " & _
                         "   left join MTDEPARTMENT AS VOUDEPARTMENTNO on  FinMonthlyCloseDetail.CloseDepartment=VOUDEPARTMENTNO.DEPARTMENTNO  " & _
                         "   left join  MTSECTION AS VOUSESSIONNO on FinMonthlyCloseDetail.CloseSession = VOUSESSIONNO.SECTIONNO "
        strSQL = strSQL + "   left join MTEMPLOYEE AS VOUUSERNO on FinMonthlyCloseDetail.CloseUser = VOUUSERNO.EMPLOYEENO   where 1=1  " & qqsql
        strSQL = strSQL + "   group by CloseFinItem,FinItemCDType,CloseCurrency,CloseCostCenter,CloseObject,CloseDepartment,CloseSession,"
        strSQL = strSQL + "    CloseUser,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )a "

        '当月借贷发生表
        strSQL = strSQL + "  right join (select FinFeeTypeNo b1, MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow," & _
                 "  SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag, VOUCOSTCENTERNO.PROFITCENTERNAMEC prname," & _
                 "  VOUOBJECTNO.OBJECTNAMEC pbjname,VOUDEPARTMENTNO.DEPARTMENTNAMEC depname,VOUSESSIONNO.SECTIONNAMEC sessionname,VOUUSERNO.EMPLOYEENAMEC  empname  " & _
                 "  from    FinVoucherFee  left join  MTFinItem on FinFeeTypeNo = FinItemNo left join  finvoucher on finvoucherfee.voucherid =finvoucher.voucherid " & _
                 "  left join  MTPROFITCENTER AS VOUCOSTCENTERNO on  FINVOUCHERFEE.VOUCOSTCENTERNO = VOUCOSTCENTERNO.PROFITCENTERNO  " & _
                 "  left join MTOBJECT AS VOUOBJECTNO on  FINVOUCHERFEE.VOUOBJECTNO = VOUOBJECTNO.OBJECTNO  " & _
                 "  left join MTDEPARTMENT AS VOUDEPARTMENTNO on FINVOUCHERFEE.VOUDEPARTMENTNO = VOUDEPARTMENTNO.DEPARTMENTNO " & _
                 "  left join MTSECTION AS VOUSESSIONNO on   FINVOUCHERFEE.VOUSESSIONNO = VOUSESSIONNO.SECTIONNO " & _
                 "  left join MTEMPLOYEE AS VOUUSERNO on FINVOUCHERFEE.VOUUSERNO = VOUUSERNO.EMPLOYEENO  " & _
                 "    where  finvoucher.VOverFlag =1  " & qmsql

        strSQL = strSQL + "     group by FinFeeTypeNo,CurrencyType,FinItemCDType,MTFinItem.FinItemNameC,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )b "
        ' Same seven-key join as the first pass, so the split between matched and unmatched rows
        ' is consistent.
        strSQL = strSQL + "     on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType and a.CloseCostCenter=b.VouCostCenterNo  and a.CloseDepartment=b.VouDepartmentNo and a.CloseSession =b.VouSessionNo and a.CloseUser =b.VouUserNo  and a.CloseObject =b.VouObjectNo"

        ' a.a1 is null only for voucher groups with no matching close row, that is, activity
        ' without an opening balance.
        dtslkmqm = G_objService.DB_ExecSelectSQLTable(strSQL & "  where a.a1 is null", False)
        If dtslkmqm IsNot Nothing Then
            If dtslkmqm.Rows.Count > 0 Then
                For i As Integer = 0 To dtslkmqm.Rows.Count - 1
                    Dim ddtsr As DataRow = dtfzyemx.NewRow
                    ddtsr("FinFeeTypeNo") = dtslkmqm.Rows(i)("b1").ToString
                    ddtsr("FeTypeNoName") = dtslkmqm.Rows(i)("namec").ToString
                    ddtsr("CreditDebitType") = getCdt(dtslkmqm.Rows(i)("CreditDebitTypes").ToString)
                    ddtsr("CreditDebitTypes") = getCdt(dtslkmqm.Rows(i)("CreditDebitTypes").ToString)
                    ddtsr("CurrencyType") = getCurr(dtslkmqm.Rows(i)("CurrencyType").ToString)

                    ' No close row exists, so the opening is zero and no direction flip is needed
                    ' for it.
                    ddtsr("kmqqyb") = 0
                    ddtsr("kmqqbwb") = 0
                    ddtsr("bqjfyb") = dtslkmqm.Rows(i)("lastborrow").ToString
                    ddtsr("bqjfbwb") = dtslkmqm.Rows(i)("borrow").ToString
                    ddtsr("bqdfyb") = dtslkmqm.Rows(i)("lastloan").ToString
                    ddtsr("bqdfbwb") = dtslkmqm.Rows(i)("loan").ToString

                    ' Closing balance is activity alone. Example for a "借" item: lastborrow 40,
                    ' lastloan 100 gives -60; borrow 280, loan 700 gives -420. Both are negated to
                    ' 60 and 420, and CreditDebitTypes becomes "贷".
                    If getCdt(dtslkmqm.Rows(i)("CreditDebitTypes").ToString) = "借" Then

                        ddtsr("kmqmyb") = (Val(dtslkmqm.Rows(i)("lastborrow").ToString) - Val(dtslkmqm.Rows(i)("lastloan").ToString))
                        ddtsr("kmqmbwb") = (Val(dtslkmqm.Rows(i)("borrow").ToString) - Val(dtslkmqm.Rows(i)("loan").ToString))
                        If ddtsr("kmqmbwb") < 0 Then
                            ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                            ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                            ddtsr("CreditDebitTypes") = "贷"
                        End If
                    Else

                        ddtsr("kmqmyb") = (Val(dtslkmqm.Rows(i)("lastloan").ToString) - Val(dtslkmqm.Rows(i)("lastborrow").ToString))
                        ddtsr("kmqmbwb") = (Val(dtslkmqm.Rows(i)("loan").ToString) - Val(dtslkmqm.Rows(i)("borrow").ToString))
                        If ddtsr("kmqmbwb") < 0 Then
                            ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                            ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                            ddtsr("CreditDebitTypes") = "借"
                        End If

                    End If

                    ' Subquery a is entirely NULL in these rows, so names are read from b's
                    ' aliased columns.
                    ddtsr("PROFITCENTERNAMEC") = dtslkmqm.Rows(i)("prname").ToString
                    ddtsr("OBJECTNAMEC") = dtslkmqm.Rows(i)("pbjname").ToString
                    ddtsr("DEPARTMENTNAMEC") = dtslkmqm.Rows(i)("depname").ToString
                    ddtsr("SECTIONNAMEC") = dtslkmqm.Rows(i)("sessionname").ToString
                    ddtsr("EMPLOYEENAMEC") = dtslkmqm.Rows(i)("empname").ToString
                    ' Read by its plain name, which also appears in subquery b.
                    ddtsr("FinItemProjectType") = dtslkmqm.Rows(i)("FinItemProjectFlag").ToString
                    dtfzyemx.Rows.Add(ddtsr)
                Next
            End If
        End If

        ' Third pass over the same close and voucher subqueries; here a is left-joined to b to
        ' find close rows without activity.
        strSQL = "select * from ( select CloseFinItem a1,MTFinItem.FinItemCDType CloseFinItemDRTypes,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11,"
        strSQL = strSQL + "  sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,"
        strSQL = strSQL + "  sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2,sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4,sum(CloseFinAmt)a5,"
        strSQL = strSQL + "  CloseCostCenter,CloseObject,CloseDepartment,CloseSession,CloseUser,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,"
        strSQL = strSQL + "  VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC " & _
                         " from  FinMonthlyCloseDetail " & _
                         " left  join MTFinItem on  CloseFinItem = FinItemNo " & _
                         "   left join  MTPROFITCENTER AS VOUCOSTCENTERNO  on  FinMonthlyCloseDetail.CloseCostCenter = VOUCOSTCENTERNO.PROFITCENTERNO  " & _
                         "   left join MTOBJECT AS VOUOBJECTNO on  FinMonthlyCloseDetail.CloseObject = VOUOBJECTNO.OBJECTNO  " & _
                         "   left join MTDEPARTMENT AS VOUDEPARTMENTNO on  FinMonthlyCloseDetail.CloseDepartment=VOUDEPARTMENTNO.DEPARTMENTNO  " & _
                         "   left join  MTSECTION AS VOUSESSIONNO on FinMonthlyCloseDetail.CloseSession = VOUSESSIONNO.SECTIONNO "
        strSQL = strSQL + "   left join MTEMPLOYEE AS VOUUSERNO on FinMonthlyCloseDetail.CloseUser = VOUUSERNO.EMPLOYEENO   where  1=1 " & qqsql
        strSQL = strSQL + "   group by CloseFinItem,FinItemCDType,CloseCurrency,CloseCostCenter,CloseObject,CloseDepartment,CloseSession,"
        strSQL = strSQL + "    CloseUser,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )a "

        '当月借贷发生表
        strSQL = strSQL + "  left join (select FinFeeTypeNo b1, MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow," & _
                  "  SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag, VOUCOSTCENTERNO.PROFITCENTERNAMEC prname," & _
                  "  VOUOBJECTNO.OBJECTNAMEC pbjname,VOUDEPARTMENTNO.DEPARTMENTNAMEC depname,VOUSESSIONNO.SECTIONNAMEC sessionname,VOUUSERNO.EMPLOYEENAMEC  empname  " & _
                  "  from    FinVoucherFee  left join  MTFinItem on FinFeeTypeNo = FinItemNo left join  finvoucher on finvoucherfee.voucherid =finvoucher.voucherid " & _
                  "  left join  MTPROFITCENTER AS VOUCOSTCENTERNO on  FINVOUCHERFEE.VOUCOSTCENTERNO = VOUCOSTCENTERNO.PROFITCENTERNO  " & _
                  "  left join MTOBJECT AS VOUOBJECTNO on  FINVOUCHERFEE.VOUOBJECTNO = VOUOBJECTNO.OBJECTNO  " & _
                  "  left join MTDEPARTMENT AS VOUDEPARTMENTNO on FINVOUCHERFEE.VOUDEPARTMENTNO = VOUDEPARTMENTNO.DEPARTMENTNO " & _
                  "  left join MTSECTION AS VOUSESSIONNO on   FINVOUCHERFEE.VOUSESSIONNO = VOUSESSIONNO.SECTIONNO " & _
                  "  left join MTEMPLOYEE AS VOUUSERNO on FINVOUCHERFEE.VOUUSERNO = VOUUSERNO.EMPLOYEENO  " & _
                  "    where  finvoucher.VOverFlag =1  " & qmsql


        strSQL = strSQL + "     group by FinFeeTypeNo,CurrencyType,FinItemCDType,MTFinItem.FinItemNameC,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )b "
        ' b is NULL in the rows this pass keeps, so MTFinItem is joined again on a.a1 to supply
        ' the item name.
        strSQL = strSQL + "     on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType and a.CloseCostCenter=b.VouCostCenterNo  and a.CloseDepartment=b.VouDepartmentNo and a.CloseSession =b.VouSessionNo and a.CloseUser =b.VouUserNo  and a.CloseObject =b.VouObjectNo left join mtfinitem on MTFinItem.FinItemNo=a.a1"

        ' b.b1 is null only where a close row had no matching voucher group, that is, an opening
        ' balance with no activity.
        dtslkmqm = G_objService.DB_ExecSelectSQLTable(strSQL & "  where b.b1 is null", False)
        If dtslkmqm IsNot Nothing Then
            If dtslkmqm.Rows.Count > 0 Then
                For i As Integer = 0 To dtslkmqm.Rows.Count - 1
                    Dim ddtsr As DataRow = dtfzyemx.NewRow
                    ' Item number, direction and currency come from subquery a's columns because
                    ' b's are all NULL.
                    ddtsr("FinFeeTypeNo") = dtslkmqm.Rows(i)("a1").ToString
                    ddtsr("FeTypeNoName") = dtslkmqm.Rows(i)("finitemNameC").ToString
                    ddtsr("CreditDebitType") = getCdt(dtslkmqm.Rows(i)("CloseFinItemDRTypes").ToString)
                    ddtsr("CreditDebitTypes") = getCdt(dtslkmqm.Rows(i)("CloseFinItemDRTypes").ToString)
                    ddtsr("CurrencyType") = getCurr(dtslkmqm.Rows(i)("CloseCurrency").ToString)
                    ' With no activity, the closing balance equals the opening balance, computed
                    ' with the same debit/credit orientation.
                    If ddtsr("CreditDebitType") = "借" Then
                        ddtsr("kmqqyb") = CDbl(dtslkmqm.Rows(i)("a11").ToString) - CDbl(dtslkmqm.Rows(i)("a22").ToString)
                        ddtsr("kmqqbwb") = CDbl(dtslkmqm.Rows(i)("a33").ToString) - CDbl(dtslkmqm.Rows(i)("a44").ToString)
                        ddtsr("kmqmyb") = CDbl(dtslkmqm.Rows(i)("a11").ToString) - CDbl(dtslkmqm.Rows(i)("a22").ToString)
                        ddtsr("kmqmbwb") = CDbl(dtslkmqm.Rows(i)("a33").ToString) - CDbl(dtslkmqm.Rows(i)("a44").ToString)
                    Else
                        ddtsr("kmqqyb") = CDbl(dtslkmqm.Rows(i)("a22").ToString) - CDbl(dtslkmqm.Rows(i)("a11").ToString)
                        ddtsr("kmqqbwb") = CDbl(dtslkmqm.Rows(i)("a44").ToString) - CDbl(dtslkmqm.Rows(i)("a33").ToString)
                        ddtsr("kmqmyb") = CDbl(dtslkmqm.Rows(i)("a22").ToString) - CDbl(dtslkmqm.Rows(i)("a11").ToString)
                        ddtsr("kmqmbwb") = CDbl(dtslkmqm.Rows(i)("a44").ToString) - CDbl(dtslkmqm.Rows(i)("a33").ToString)

                    End If
                    ' Activity columns are set to 0 rather than left empty.
                    ddtsr("bqjfyb") = 0
                    ddtsr("bqjfbwb") = 0
                    ddtsr("bqdfyb") = 0
                    ddtsr("bqdfbwb") = 0
                    ' Opening and closing are identical here, so one sign test on kmqqbwb negates
                    ' all four figures and flips both direction columns together. Example: a
                    ' credit item with a44=100, a33=250 gives -150 on both; both become 150 and
                    ' both directions "借".
                    If ddtsr("kmqqbwb") < 0 Then
                        ddtsr("kmqqyb") = 0 - ddtsr("kmqqyb")
                        ddtsr("kmqqbwb") = 0 - ddtsr("kmqqbwb")

                        ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                        ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                        If ddtsr("CreditDebitTypes") = "借" Then
                            ddtsr("CreditDebitTypes") = "贷"
                            ddtsr("CreditDebitType") = "贷"
                        Else
                            ddtsr("CreditDebitTypes") = "借"
                            ddtsr("CreditDebitType") = "借"
                        End If

                    End If

                    ' Names come from subquery a, whose name columns are populated in this pass.
                    ddtsr("PROFITCENTERNAMEC") = dtslkmqm.Rows(i)("PROFITCENTERNAMEC").ToString
                    ddtsr("OBJECTNAMEC") = dtslkmqm.Rows(i)("OBJECTNAMEC").ToString
                    ddtsr("DEPARTMENTNAMEC") = dtslkmqm.Rows(i)("DEPARTMENTNAMEC").ToString
                    ddtsr("SECTIONNAMEC") = dtslkmqm.Rows(i)("SECTIONNAMEC").ToString
                    ddtsr("EMPLOYEENAMEC") = dtslkmqm.Rows(i)("EMPLOYEENAMEC").ToString
                    ddtsr("FinItemProjectType") = dtslkmqm.Rows(i)("FinItemProjectFlag").ToString
                    dtfzyemx.Rows.Add(ddtsr)
                Next
            End If
        End If


        ' Item-type totals: close rows and voucher lines are summed per FinItemType and currency.
        ' typeNo turns b.FinItemType 0, 1, 2 and 3 into the fixed numbers shown, and any other
        ' value into 5999999. qqsql and qmsql follow the comma-join conditions, so they must again
        ' start with AND.
        strSQL = "select (case b.FinItemType when 0 then 1999999 when 1 then 2999999  when 2 then 3999999  when 3 then 4999999 else 5999999 end) typeNo,* from (select FinItemType,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4 from FinMonthlyCloseDetail,MTFinItem where CloseFinItem =FinItemNo  " & qqsql
        strSQL = strSQL & "group by FinItemType,CloseCurrency)a right join (select FinItemType,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
        strSQL = strSQL & " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee ,MTFinItem ,finvoucher where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 " & qmsql
        ' Joined only on type and currency; the cost center and other dimensions play no part in
        ' these totals.
        strSQL = strSQL & " group by FinItemType,CurrencyType)b on a.FinItemType=b.FinItemType  and a.CloseCurrency=b.CurrencyType"

        ' Right join with a.FinItemType not null: types that have both close rows and activity.
        dtslkmqm = G_objService.DB_ExecSelectSQLTable(strSQL & "  where a.FinItemType is not null", False)

        If dtslkmqm IsNot Nothing Then
            If dtslkmqm.Rows.Count > 0 Then
                For i As Integer = 0 To dtslkmqm.Rows.Count - 1
                    Dim ddtsr As DataRow = dtfzyemx.NewRow
                    ' typeNo becomes FinFeeTypeNo so the later text sort mixes these total rows in
                    ' among the item rows.
                    ddtsr("FinFeeTypeNo") = dtslkmqm.Rows(i)("typeNo").ToString
                    ddtsr("FeTypeNoName") = ""
                    ' Total rows carry no direction; their balances are always debit minus credit.
                    ddtsr("CreditDebitType") = ""
                    ddtsr("CreditDebitTypes") = ""
                    ddtsr("CurrencyType") = getCurr(dtslkmqm.Rows(i)("CurrencyType").ToString)
                    ' Opening is debit minus credit whatever the items' own directions. Example:
                    ' a1=900, a2=400 gives 500; a3=6300, a4=2800 gives 3500. When the bwb figure
                    ' is negative, both are negated but no direction records it.
                    ddtsr("kmqqyb") = CDbl(dtslkmqm.Rows(i)("a1").ToString) - CDbl(dtslkmqm.Rows(i)("a2").ToString)
                    ddtsr("kmqqbwb") = CDbl(dtslkmqm.Rows(i)("a3").ToString) - CDbl(dtslkmqm.Rows(i)("a4").ToString)
                    If ddtsr("kmqqbwb") < 0 Then
                        ddtsr("kmqqyb") = 0 - ddtsr("kmqqyb")
                        ddtsr("kmqqbwb") = 0 - ddtsr("kmqqbwb")
                    End If
                    ddtsr("bqjfyb") = dtslkmqm.Rows(i)("lastborrow").ToString
                    ddtsr("bqjfbwb") = dtslkmqm.Rows(i)("borrow").ToString
                    ddtsr("bqdfyb") = dtslkmqm.Rows(i)("lastloan").ToString
                    ddtsr("bqdfbwb") = dtslkmqm.Rows(i)("loan").ToString
                    ' Closing = raw opening + debit activity - credit activity, negated as a pair
                    ' when the bwb figure is negative.
                    ddtsr("kmqmyb") = (Val(CDbl(dtslkmqm.Rows(i)("a1").ToString) - CDbl(dtslkmqm.Rows(i)("a2").ToString))) + Val(dtslkmqm.Rows(i)("lastborrow").ToString) - Val(dtslkmqm.Rows(i)("lastloan").ToString)
                    ddtsr("kmqmbwb") = (Val(CDbl(dtslkmqm.Rows(i)("a3").ToString) - CDbl(dtslkmqm.Rows(i)("a4").ToString))) + Val(dtslkmqm.Rows(i)("borrow").ToString) - Val(dtslkmqm.Rows(i)("loan").ToString)
                    If ddtsr("kmqmbwb") < 0 Then
                        ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                        ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                    End If

                    ddtsr("PROFITCENTERNAMEC") = ""
                    ddtsr("OBJECTNAMEC") = ""
                    ddtsr("DEPARTMENTNAMEC") = ""
                    ddtsr("SECTIONNAMEC") = ""
                    ddtsr("EMPLOYEENAMEC") = ""
                    ddtsr("FinItemProjectType") = ""
                    dtfzyemx.Rows.Add(ddtsr)
                Next
            End If
        End If


        ' Reuses the type-total SQL from the previous pass; a.FinItemType null keeps types with
        ' activity but no close rows.
        dtslkmqm = G_objService.DB_ExecSelectSQLTable(strSQL & "  where a.FinItemType is  null", False)

        If dtslkmqm IsNot Nothing Then
            If dtslkmqm.Rows.Count > 0 Then
                For i As Integer = 0 To dtslkmqm.Rows.Count - 1
                    Dim ddtsr As DataRow = dtfzyemx.NewRow
                    ddtsr("FinFeeTypeNo") = dtslkmqm.Rows(i)("typeNo").ToString
                    ddtsr("FeTypeNoName") = ""
                    ddtsr("CreditDebitType") = ""
                    ddtsr("CreditDebitTypes") = ""
                    ddtsr("CurrencyType") = getCurr(dtslkmqm.Rows(i)("CurrencyType").ToString)
                    ' No close rows for the type, so the opening is zero and the closing is
                    ' activity alone.
                    ddtsr("kmqqyb") = 0
                    ddtsr("kmqqbwb") = 0
                    ddtsr("bqjfyb") = dtslkmqm.Rows(i)("lastborrow").ToString
                    ddtsr("bqjfbwb") = dtslkmqm.Rows(i)("borrow").ToString
                    ddtsr("bqdfyb") = dtslkmqm.Rows(i)("lastloan").ToString
                    ddtsr("bqdfbwb") = dtslkmqm.Rows(i)("loan").ToString
                    ' Example: lastborrow 0, lastloan 120 gives -120; borrow 0, loan 840 gives
                    ' -840. Both become positive, 120 and 840.
                    ddtsr("kmqmyb") = (Val(dtslkmqm.Rows(i)("lastborrow").ToString) - Val(dtslkmqm.Rows(i)("lastloan").ToString))
                    ddtsr("kmqmbwb") = (Val(dtslkmqm.Rows(i)("borrow").ToString) - Val(dtslkmqm.Rows(i)("loan").ToString))
                    If ddtsr("kmqmbwb") < 0 Then
                        ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                        ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                    End If

                    ddtsr("PROFITCENTERNAMEC") = ""
                    ddtsr("OBJECTNAMEC") = ""
                    ddtsr("DEPARTMENTNAMEC") = ""
                    ddtsr("SECTIONNAMEC") = ""
                    ddtsr("EMPLOYEENAMEC") = ""
                    ddtsr("FinItemProjectType") = ""
                    dtfzyemx.Rows.Add(ddtsr)
                Next
            End If
        End If
        '以上是类型合计

        '类别+币种合计
        strSQL = "select (case a.FinItemType when 0 then '1999999' when 1 then '2999999'  when 2 then '3999999'  when 3 then '4999999' else '5999999' end) typeNo,* from (select FinItemType,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail,MTFinItem where CloseFinItem =FinItemNo  " & qqsql
        ' a left-joined to b, so typeNo must come from a.FinItemType; here it is built as text
        ' literals of the same values.
        strSQL = strSQL & "group by FinItemType,CloseCurrency)a left join (select FinItemType,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
        strSQL = strSQL & " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,MTFinItem  ,finvoucher where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 " & qmsql
        strSQL = strSQL & " group by FinItemType,CurrencyType)b on a.FinItemType=b.FinItemType  and a.CloseCurrency=b.CurrencyType"

        ' b.FinItemType null keeps types with close rows but no activity.
        dtslkmqm = G_objService.DB_ExecSelectSQLTable(strSQL & "    where b.FinItemType is  null", False)

        If dtslkmqm IsNot Nothing Then
            If dtslkmqm.Rows.Count > 0 Then
                For i As Integer = 0 To dtslkmqm.Rows.Count - 1
                    Dim ddtsr As DataRow = dtfzyemx.NewRow
                    ddtsr("FinFeeTypeNo") = dtslkmqm.Rows(i)("typeNo").ToString
                    ddtsr("FeTypeNoName") = ""
                    ddtsr("CreditDebitType") = ""
                    ddtsr("CreditDebitTypes") = ""
                    ' b is NULL in these rows, so the currency comes from CloseCurrency.
                    ddtsr("CurrencyType") = getCurr(dtslkmqm.Rows(i)("CloseCurrency").ToString)
                    ddtsr("kmqqyb") = CDbl(dtslkmqm.Rows(i)("a1").ToString) - CDbl(dtslkmqm.Rows(i)("a2").ToString)
                    ddtsr("kmqqbwb") = Val(CDbl(dtslkmqm.Rows(i)("a3").ToString) - CDbl(dtslkmqm.Rows(i)("a4").ToString))
                    ddtsr("bqjfyb") = 0
                    ddtsr("bqjfbwb") = 0
                    ddtsr("bqdfyb") = 0
                    ddtsr("bqdfbwb") = 0
                    ' No activity, so the closing pair equals the opening pair.
                    ddtsr("kmqmyb") = Val(CDbl(dtslkmqm.Rows(i)("a1").ToString) - CDbl(dtslkmqm.Rows(i)("a2").ToString))
                    ddtsr("kmqmbwb") = Val(CDbl(dtslkmqm.Rows(i)("a3").ToString) - CDbl(dtslkmqm.Rows(i)("a4").ToString))
                    ' Opening and closing are identical, so the opening bwb sign decides the
                    ' negation of all four.
                    If ddtsr("kmqqbwb") < 0 Then
                        ddtsr("kmqqyb") = 0 - ddtsr("kmqqyb")
                        ddtsr("kmqqbwb") = 0 - ddtsr("kmqqbwb")
                        ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                        ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                    End If

                    ddtsr("PROFITCENTERNAMEC") = ""
                    ddtsr("OBJECTNAMEC") = ""
                    ddtsr("DEPARTMENTNAMEC") = ""
                    ddtsr("SECTIONNAMEC") = ""
                    ddtsr("EMPLOYEENAMEC") = ""
                    ddtsr("FinItemProjectType") = ""
                    dtfzyemx.Rows.Add(ddtsr)
                Next
            End If
        End If

        ' LINQ orders by FinFeeTypeNo as text, so ordering is character by character, not numeric.
        ' Example: "1001" < "1999999" < "2001", which places each type total between item numbers
        ' by their leading characters.
        Dim qr = From row In dtfzyemx Order By row.Item("FinFeeTypeNo").ToString Ascending '对相应的列进行排序
        ' Clone copies only the schema; ImportRow then copies each sorted row into the new table.
        Dim dataresult As DataTable = dtfzyemx.Clone()
        qr.ToList.ForEach(Sub(r) dataresult.ImportRow(r))

        ' Currency totals are added only when item or type rows exist, and after the sort, so they
        ' always follow all sorted rows in query order.
        If dataresult.Rows.Count > 0 Then
            '每种币种的合计

            strSQL = "select  * from  ( select CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail where 1=1 " & qqsql
            ' Per-currency totals read FinMonthlyCloseDetail and FinVoucherFee/finvoucher with no
            ' other tables, so qqsql and qmsql must resolve against these tables alone.
            strSQL = strSQL & " group by CloseCurrency)a right join (select CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
            strSQL = strSQL & "SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee ,finvoucher where  finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 " & qmsql
            strSQL = strSQL & " group by CurrencyType)b on a.CloseCurrency=b.CurrencyType "


            ' Right join with a.CloseCurrency not null: currencies with both close rows and
            ' activity.
            Dim dtlb As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL & "  where   a.CloseCurrency is not null", False)
            If dtlb IsNot Nothing Then
                If dtlb.Rows.Count > 0 Then
                    For i As Integer = 0 To dtlb.Rows.Count - 1
                        Dim ddtsr As DataRow = dataresult.NewRow
                        ' The row label is the currency text from getCurr followed by "合计", which
                        ' keeps these rows distinguishable from numeric FinFeeTypeNo values.
                        ddtsr("FinFeeTypeNo") = getCurr(dtlb.Rows(i)("CurrencyType").ToString) & "合计"
                        ddtsr("FeTypeNoName") = ""
                        ddtsr("CreditDebitType") = ""
                        ddtsr("CreditDebitTypes") = ""
                        ddtsr("CurrencyType") = getCurr(dtlb.Rows(i)("CurrencyType").ToString)
                        ' Format gives two decimals as text. Example: a1=1234.5, a2=0 gives
                        ' "1234.50".
                        ddtsr("kmqqyb") = Format(Val(CDbl(dtlb.Rows(i)("a1").ToString) - CDbl(dtlb.Rows(i)("a2").ToString)), "0.00")
                        ddtsr("kmqqbwb") = Format(Val(CDbl(dtlb.Rows(i)("a3").ToString) - CDbl(dtlb.Rows(i)("a4").ToString)), "0.00")
                        ' Sign handling matches the type totals: a negative opening bwb negates
                        ' the opening pair only.
                        If ddtsr("kmqqbwb") < 0 Then
                            ddtsr("kmqqyb") = 0 - ddtsr("kmqqyb")
                            ddtsr("kmqqbwb") = 0 - ddtsr("kmqqbwb")
                        End If
                        ddtsr("bqjfyb") = Format(Val(dtlb.Rows(i)("lastborrow").ToString), "0.00")
                        ddtsr("bqjfbwb") = Format(Val(dtlb.Rows(i)("borrow").ToString), "0.00")
                        ddtsr("bqdfyb") = Format(Val(dtlb.Rows(i)("lastloan").ToString), "0.00")
                        ddtsr("bqdfbwb") = Format(Val(dtlb.Rows(i)("loan").ToString), "0.00")
                        ' Closing = raw opening + debit activity - credit activity, negated as a
                        ' pair when the bwb figure is negative.
                        ddtsr("kmqmyb") = (Val(CDbl(dtlb.Rows(i)("a1").ToString) - CDbl(dtlb.Rows(i)("a2").ToString))) + Val(dtlb.Rows(i)("lastborrow").ToString) - Val(dtlb.Rows(i)("lastloan").ToString)
                        ddtsr("kmqmbwb") = (Val(CDbl(dtlb.Rows(i)("a3").ToString) - CDbl(dtlb.Rows(i)("a4").ToString))) + Val(dtlb.Rows(i)("borrow").ToString) - Val(dtlb.Rows(i)("loan").ToString)
                        If ddtsr("kmqmbwb") < 0 Then
                            ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                            ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                        End If

                        ddtsr("PROFITCENTERNAMEC") = ""
                        ddtsr("OBJECTNAMEC") = ""
                        ddtsr("DEPARTMENTNAMEC") = ""
                        ddtsr("SECTIONNAMEC") = ""
                        ddtsr("EMPLOYEENAMEC") = ""
                        ddtsr("FinItemProjectType") = ""
                        dataresult.Rows.Add(ddtsr)
                    Next
                End If
            End If

            ' Same currency SQL with a.CloseCurrency null: currencies that have activity but no
            ' close rows, so the opening is "0.00".
            dtlb = G_objService.DB_ExecSelectSQLTable(strSQL & "  where a.CloseCurrency is  null", False)
            If dtlb IsNot Nothing Then
                If dtlb.Rows.Count > 0 Then
                    For i As Integer = 0 To dtlb.Rows.Count - 1
                        Dim ddtsr As DataRow = dataresult.NewRow
                        ddtsr("FinFeeTypeNo") = getCurr(dtlb.Rows(i)("CurrencyType").ToString) & "合计"
                        ddtsr("FeTypeNoName") = ""
                        ddtsr("CreditDebitType") = ""
                        ddtsr("CreditDebitTypes") = ""
                        ddtsr("CurrencyType") = getCurr(dtlb.Rows(i)("CurrencyType").ToString)
                        ddtsr("kmqqyb") = Format(0, "0.00")
                        ddtsr("kmqqbwb") = Format(0, "0.00")
                        ddtsr("bqjfyb") = Format(Val(dtlb.Rows(i)("lastborrow").ToString), "0.00")
                        ddtsr("bqjfbwb") = Format(Val(dtlb.Rows(i)("borrow").ToString), "0.00")
                        ddtsr("bqdfyb") = Format(Val(dtlb.Rows(i)("lastloan").ToString), "0.00")
                        ddtsr("bqdfbwb") = Format(Val(dtlb.Rows(i)("loan").ToString), "0.00")
                        ' Closing is activity alone. Example: lastborrow 10, lastloan 35 gives
                        ' "-25.00", then becomes 25 after the sign test.
                        ddtsr("kmqmyb") = Format((Val(dtlb.Rows(i)("lastborrow").ToString) - Val(dtlb.Rows(i)("lastloan").ToString)), "0.00")
                        ddtsr("kmqmbwb") = Format((Val(dtlb.Rows(i)("borrow").ToString) - Val(dtlb.Rows(i)("loan").ToString)), "0.00")
                        If ddtsr("kmqmbwb") < 0 Then
                            ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                            ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                        End If

                        ddtsr("PROFITCENTERNAMEC") = ""
                        ddtsr("OBJECTNAMEC") = ""
                        ddtsr("DEPARTMENTNAMEC") = ""
                        ddtsr("SECTIONNAMEC") = ""
                        ddtsr("EMPLOYEENAMEC") = ""
                        ddtsr("FinItemProjectType") = ""
                        dataresult.Rows.Add(ddtsr)
                    Next
                End If

            End If

            ' Left-join form of the currency query, used to find currencies with close rows but no
            ' posted activity.
            strSQL = "select  * from  ( select CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail where 1=1 " & qqsql
            strSQL = strSQL & " group by CloseCurrency)a left join (select CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,"
            strSQL = strSQL & " SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,finvoucher where finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 " & qmsql
            strSQL = strSQL & " group by CurrencyType)b on a.CloseCurrency=b.CurrencyType "

            ' b.CurrencyType null keeps only those close-only currencies; their activity columns
            ' are "0.00".
            dtlb = G_objService.DB_ExecSelectSQLTable(strSQL & "    where  b.CurrencyType is  null", False)
            If dtlb IsNot Nothing Then
                If dtlb.Rows.Count > 0 Then
                    For i As Integer = 0 To dtlb.Rows.Count - 1
                        Dim ddtsr As DataRow = dataresult.NewRow
                        ' The label and currency come from CloseCurrency because b's columns are
                        ' NULL.
                        ddtsr("FinFeeTypeNo") = getCurr(dtlb.Rows(i)("CloseCurrency").ToString) & "合计"
                        ddtsr("FeTypeNoName") = ""
                        ddtsr("CreditDebitType") = ""
                        ddtsr("CreditDebitTypes") = ""
                        ddtsr("CurrencyType") = getCurr(dtlb.Rows(i)("CloseCurrency").ToString)
                        ddtsr("kmqqyb") = Format(Val(CDbl(dtlb.Rows(i)("a1").ToString) - CDbl(dtlb.Rows(i)("a2").ToString)), "0.00")
                        ddtsr("kmqqbwb") = Format(Val(CDbl(dtlb.Rows(i)("a3").ToString) - CDbl(dtlb.Rows(i)("a4").ToString)), "0.00")
                        ddtsr("bqjfyb") = Format(0, "0.00")
                        ddtsr("bqjfbwb") = Format(0, "0.00")
                        ddtsr("bqdfyb") = Format(0, "0.00")
                        ddtsr("bqdfbwb") = Format(0, "0.00")
                        ddtsr("kmqmyb") = Format(Val(CDbl(dtlb.Rows(i)("a1").ToString) - CDbl(dtlb.Rows(i)("a2").ToString)), "0.00")
                        ddtsr("kmqmbwb") = Format(Val(CDbl(dtlb.Rows(i)("a3").ToString) - CDbl(dtlb.Rows(i)("a4").ToString)), "0.00")
                        ' Opening and closing are equal, so one sign test on the opening bwb
                        ' figure negates all four values.
                        If ddtsr("kmqqbwb") < 0 Then
                            ddtsr("kmqqyb") = 0 - ddtsr("kmqqyb")
                            ddtsr("kmqqbwb") = 0 - ddtsr("kmqqbwb")
                            ddtsr("kmqmyb") = 0 - ddtsr("kmqmyb")
                            ddtsr("kmqmbwb") = 0 - ddtsr("kmqmbwb")
                        End If


                        ddtsr("PROFITCENTERNAMEC") = ""
                        ddtsr("OBJECTNAMEC") = ""
                        ddtsr("DEPARTMENTNAMEC") = ""
                        ddtsr("SECTIONNAMEC") = ""
                        ddtsr("EMPLOYEENAMEC") = ""
                        ddtsr("FinItemProjectType") = ""
                        dataresult.Rows.Add(ddtsr)
                    Next
                End If

            End If
        End If


        ' The table holds item rows, type rows and currency rows, all in the same columns; callers
        ' tell them apart only by FinFeeTypeNo and the blank name and direction fields.
        Return dataresult

    End Function


End Class
