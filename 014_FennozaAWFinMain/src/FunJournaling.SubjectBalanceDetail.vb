' Builds a balance detail table per finance item and currency. Opening amounts come from
' FinMonthlyCloseDetail, filtered by the caller's qqsql. Period debit and credit amounts come from
' FinVoucherFee lines of vouchers with VOverFlag = 1, filtered by qmsql. The closing amount is the
' opening plus that movement. Each join runs in separate passes with a null test (both sides,
' movement only, opening only), which together behave like a full outer join on item and currency;
' the same three passes at FinItemType level add subtotal rows, the result is sorted by
' FinFeeTypeNo, and per-currency total rows are appended last.
Imports System.Data.OleDb
Imports CalvoBex
Imports LanleTec
Imports AWSvcMain
Imports AWSysPrevlige


Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill
    ''' <summary>
    ''' Both arguments are appended verbatim after an existing WHERE condition, so each must be
    ''' empty or start with a connective such as and. qqsql filters only the opening rows and qmsql
    ''' only the voucher rows. The totals queries further down omit MTFinItem, so any column a
    ''' filter names must exist without that table or the totals SQL will not resolve it. The return
    ''' value is a table, not Nothing, and is empty when no detail pass finds rows.
    ''' </summary>
    Public Function getYEdetail(ByVal qqsql As String, ByVal qmsql As String) As DataTable
        ' Columns are added without a type, so every column is String. Numbers assigned below are
        ' stored as text, and tests such as < 0 rely on late-bound conversion back to a number.
        Dim dtall As New DataTable
        dtall.Columns.Add("FinFeeTypeNo")
        dtall.Columns.Add("FeTypeNoName")
        dtall.Columns.Add("CreditDebitType")
        dtall.Columns.Add("CurrencyType")

        ' Opening pair: kmqqyb is built from CloseInitOrgAmt sums and kmqqbwb from CloseInitAmt
        ' sums, each signed toward the item's balance direction.
        dtall.Columns.Add("kmqqyb")
        dtall.Columns.Add("kmqqbwb")

        ' Movement pairs for the debit (bqjf*) and credit (bqdf*) sides: the yb value is the
        ' FeeAmount sum for CreditDebitType 0 or 1, and the bwb value is the VouDebitFee or
        ' VouCreditFee sum.
        dtall.Columns.Add("bqjfyb")
        dtall.Columns.Add("bqjfbwb")
        dtall.Columns.Add("bqdfyb")
        dtall.Columns.Add("bqdfbwb")

        ' Holds the direction label of the closing balance, while CreditDebitType holds that of
        ' the opening balance; both start equal and flip independently when their own balance
        ' turns negative.
        dtall.Columns.Add("CreditDebitTypes")

        ' Closing pair, computed as opening plus movement in the item's direction.
        dtall.Columns.Add("kmqmyb")
        dtall.Columns.Add("kmqmbwb")

        Dim sql As String
        ' Subquery a splits the opening sums by CloseFinItemDRType: a11 and a33 take rows of type
        ' 0, and a22 and a44 take all other rows, so a11 - a22 is a net with type-0 rows counted
        ' positive.
        sql = "select * from ( select CloseFinItem a1,MTFinItem.FinItemCDType CloseFinItemDRTypes,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2,sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4,sum(CloseFinAmt)a5 from FinMonthlyCloseDetail ,MTFinItem  where CloseFinItem = FinItemNo "
        ' qqsql lands inside subquery a, after CloseFinItem = FinItemNo, so it restricts only the
        ' opening side of the join.
        sql += qqsql
        ' Subquery b groups voucher lines per item and currency. borrow and loan sum VouDebitFee
        ' and VouCreditFee over every line, while lastborrow and lastloan sum FeeAmount only for
        ' lines whose CreditDebitType is 0 or 1 respectively.
        sql += " group by CloseFinItem,FinItemCDType,CloseCurrency)a right join (select FinFeeTypeNo b1 , MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,"
        ' Only lines whose voucher has VOverFlag = 1 are counted; qmsql follows that condition
        ' directly.
        sql += "SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee  ,MTFinItem,finvoucher  where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        sql += qmsql
        ' Matching uses item number and currency together, so one item produces a separate row for
        ' each currency it appears in.
        sql += " group by FinFeeTypeNo,CurrencyType,FinItemCDType,MTFinItem.FinItemNameC)b on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType "
        ' Keeping rows where a.a1 is not null leaves only the pairs that have both opening and
        ' movement data. The a.a1 is null pass below takes the movement-only remainder, so no pair
        ' is counted twice.
        Dim dtqqje As DataTable = G_objService.DB_ExecSelectSQLTable(sql & "  where a.a1 is not null", False) '2条件都有，期初 每个都有的 
        If Not dtqqje Is Nothing Then
            If dtqqje.Rows.Count > 0 Then
                For I As Int32 = 0 To dtqqje.Rows.Count - 1
                    Dim addrowin As DataRow = dtall.NewRow
                    addrowin("FinFeeTypeNo") = dtqqje.Rows(I).Item("b1").ToString
                    addrowin("FeTypeNoName") = dtqqje.Rows(I).Item("namec").ToString
                    ' Getcdt is applied to the item's FinItemCDType from MTFinItem, not to the
                    ' per-row CloseFinItemDRType, and the branches below compare its result with
                    ' "借".
                    addrowin("CreditDebitType") = Getcdt(dtqqje.Rows(I).Item("CreditDebitTypes").ToString)
                    addrowin("CreditDebitTypes") = Getcdt(dtqqje.Rows(I).Item("CreditDebitTypes").ToString)
                    addrowin("CurrencyType") = GetCurr(dtqqje.Rows(I).Item("CurrencyType").ToString)
                    ' For a 借 item the opening is type-0 amounts minus other amounts; otherwise it
                    ' is the reverse. Example: a11 = 500 and a22 = 200 give kmqqyb 300 for a 借
                    ' item and -300 otherwise.
                    If addrowin("CreditDebitType") = "借" Then
                        addrowin("kmqqyb") = dtqqje.Rows(I).Item("a11").ToString - dtqqje.Rows(I).Item("a22").ToString
                        addrowin("kmqqbwb") = dtqqje.Rows(I).Item("a33").ToString - dtqqje.Rows(I).Item("a44").ToString
                    Else
                        addrowin("kmqqyb") = dtqqje.Rows(I).Item("a22").ToString - dtqqje.Rows(I).Item("a11").ToString
                        addrowin("kmqqbwb") = dtqqje.Rows(I).Item("a44").ToString - dtqqje.Rows(I).Item("a33").ToString
                    End If
                    ' A negative kmqqbwb means the balance lies on the opposite side, so both
                    ' opening values are negated and the opening label is swapped. Only kmqqbwb is
                    ' tested, so kmqqyb is negated along with it even when kmqqyb itself is
                    ' positive. Example: a 借 item with a33 = 100 and a44 = 300 gives -200, which
                    ' is stored as 200 with label 贷.
                    If addrowin("kmqqbwb") < 0 Then
                        addrowin("kmqqyb") = 0 - addrowin("kmqqyb")
                        addrowin("kmqqbwb") = 0 - addrowin("kmqqbwb")
                        If addrowin("CreditDebitType") = "借" Then
                            addrowin("CreditDebitType") = "贷"
                        Else
                            addrowin("CreditDebitType") = "借"
                        End If
                    End If

                    ' Movement values are copied as returned, with no sign handling.
                    addrowin("bqjfyb") = dtqqje.Rows(I).Item("lastborrow").ToString
                    addrowin("bqjfbwb") = dtqqje.Rows(I).Item("borrow").ToString
                    addrowin("bqdfyb") = dtqqje.Rows(I).Item("lastloan").ToString
                    addrowin("bqdfbwb") = dtqqje.Rows(I).Item("loan").ToString

                    ' The closing balance is recomputed from the raw opening difference and the
                    ' original item direction, not from the possibly flipped kmqq values, so its
                    ' label is decided independently. Example: a 借 item with a33 - a44 = -200,
                    ' borrow 50 and loan 20 gives kmqmbwb = -200 + 50 - 20 = -170, which is stored
                    ' as 170 with CreditDebitTypes 贷.
                    If Getcdt(dtqqje.Rows(I).Item("CreditDebitTypes").ToString) = "借" Then
                        ' Val wraps only the opening difference, which VB has already converted
                        ' from text in order to subtract. Each movement value is passed through
                        ' Val on its own, so an empty text there counts as 0.
                        addrowin("kmqmyb") = Val(dtqqje.Rows(I).Item("a11").ToString - dtqqje.Rows(I).Item("a22").ToString) + Val(dtqqje.Rows(I).Item("lastborrow").ToString) - Val(dtqqje.Rows(I).Item("lastloan").ToString)
                        addrowin("kmqmbwb") = Val(dtqqje.Rows(I).Item("a33").ToString - dtqqje.Rows(I).Item("a44").ToString) + Val(dtqqje.Rows(I).Item("borrow").ToString) - Val(dtqqje.Rows(I).Item("loan").ToString)
                        If addrowin("kmqmbwb") < 0 Then
                            addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                            addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                            addrowin("CreditDebitTypes") = "贷"
                        End If
                    Else
                        ' For a non-借 item, credit minus debit is used so that a normal balance
                        ' comes out positive.
                        addrowin("kmqmyb") = Val(dtqqje.Rows(I).Item("a22").ToString - dtqqje.Rows(I).Item("a11").ToString) + Val(dtqqje.Rows(I).Item("lastloan").ToString) - Val(dtqqje.Rows(I).Item("lastborrow").ToString)
                        addrowin("kmqmbwb") = Val(dtqqje.Rows(I).Item("a44").ToString - dtqqje.Rows(I).Item("a33").ToString) + Val(dtqqje.Rows(I).Item("loan").ToString) - Val(dtqqje.Rows(I).Item("borrow").ToString)
                        If addrowin("kmqmbwb") < 0 Then
                            addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                            addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                            addrowin("CreditDebitTypes") = "借"
                        End If
                    End If
                    ' Rows are added in query order; ordering happens only after every pass has
                    ' run.
                    dtall.Rows.Add(addrowin)
                Next
            End If
        End If

        ' This is the same join without the split a11..a44 sums, because movement-only rows take
        ' no opening values.
        sql = "select * from ( select CloseFinItem a1,MTFinItem.FinItemCDType CloseFinItemDRTypes,CloseCurrency,sum(CloseInitOrgAmt)a2,sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4,sum(CloseFinAmt)a5 from FinMonthlyCloseDetail ,MTFinItem  where CloseFinItem = FinItemNo "
        sql += qqsql
        sql += " group by CloseFinItem,FinItemCDType,CloseCurrency)a right join (select FinFeeTypeNo b1 , MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,"
        sql += " SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee  ,MTFinItem,finvoucher  where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        sql += qmsql
        sql += " group by FinFeeTypeNo,CurrencyType,FinItemCDType,MTFinItem.FinItemNameC)b on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType "
        ' a.a1 is null keeps item/currency pairs that have vouchers but no opening row. Their
        ' opening is 0, and their closing is debit minus credit, or the reverse, according to the
        ' item's direction.
        dtqqje = G_objService.DB_ExecSelectSQLTable(sql & "  where a.a1 is null", False)
        If Not dtqqje Is Nothing Then
            If dtqqje.Rows.Count > 0 Then
                For I As Int32 = 0 To dtqqje.Rows.Count - 1
                    Dim addrowin As DataRow = dtall.NewRow
                    addrowin("FinFeeTypeNo") = dtqqje.Rows(I).Item("b1").ToString
                    addrowin("FeTypeNoName") = dtqqje.Rows(I).Item("namec").ToString
                    addrowin("CreditDebitType") = Getcdt(dtqqje.Rows(I).Item("CreditDebitTypes").ToString)
                    addrowin("CreditDebitTypes") = Getcdt(dtqqje.Rows(I).Item("CreditDebitTypes").ToString)
                    addrowin("CurrencyType") = GetCurr(dtqqje.Rows(I).Item("CurrencyType").ToString)
                    ' With a zero opening, only the closing pair below can flip a label in this
                    ' pass.
                    addrowin("kmqqyb") = 0
                    addrowin("kmqqbwb") = 0

                    addrowin("bqjfyb") = dtqqje.Rows(I).Item("lastborrow").ToString
                    addrowin("bqjfbwb") = dtqqje.Rows(I).Item("borrow").ToString
                    addrowin("bqdfyb") = dtqqje.Rows(I).Item("lastloan").ToString
                    addrowin("bqdfbwb") = dtqqje.Rows(I).Item("loan").ToString

                    ' Example: a 贷 item with lastloan 80, lastborrow 30, loan 80 and borrow 30
                    ' gets a closing of 50 with its label unchanged. Had borrow exceeded loan,
                    ' both values would be negated and the label set to 借.
                    If Getcdt(dtqqje.Rows(I).Item("CreditDebitTypes").ToString) = "借" Then
                        addrowin("kmqmyb") = Val(dtqqje.Rows(I).Item("lastborrow").ToString) - Val(dtqqje.Rows(I).Item("lastloan").ToString)
                        addrowin("kmqmbwb") = Val(dtqqje.Rows(I).Item("borrow").ToString) - Val(dtqqje.Rows(I).Item("loan").ToString)
                        If addrowin("kmqmbwb") < 0 Then
                            addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                            addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                            addrowin("CreditDebitTypes") = "贷"
                        End If
                    Else
                        addrowin("kmqmyb") = Val(dtqqje.Rows(I).Item("lastloan").ToString) - Val(dtqqje.Rows(I).Item("lastborrow").ToString)
                        addrowin("kmqmbwb") = Val(dtqqje.Rows(I).Item("loan").ToString) - Val(dtqqje.Rows(I).Item("borrow").ToString)
                        If addrowin("kmqmbwb") < 0 Then
                            addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                            addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                            addrowin("CreditDebitTypes") = "借"
                        End If
                    End If

                    dtall.Rows.Add(addrowin)
                Next
            End If
        End If

        '只有期初的
        sql = "select * from ( select CloseFinItem a1, MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType CloseFinItemDRTypes,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44 ,sum(CloseInitOrgAmt)a2,sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4,sum(CloseFinAmt)a5 from FinMonthlyCloseDetail,MTFinItem  where CloseFinItem = FinItemNo"
        ' The roles swap in this query: a now carries the item name, and a left join filtered on
        ' b.b1 is null keeps the opening-only pairs that neither pass above returned.
        sql += qqsql
        sql += " group by CloseFinItem,FinItemCDType,CloseCurrency,MTFinItem.FinItemNameC)a left join (select FinFeeTypeNo b1,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
        sql += " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee   ,MTFinItem,finvoucher  where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        sql += qmsql
        sql += " group by FinFeeTypeNo,CurrencyType,FinItemCDType)b on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType "
        ' Every b column is null in these rows, so the item number, direction and currency are
        ' read from a1, CloseFinItemDRTypes and CloseCurrency.
        dtqqje = G_objService.DB_ExecSelectSQLTable(sql & "  where b.b1 is null", False)
        If Not dtqqje Is Nothing Then
            If dtqqje.Rows.Count > 0 Then
                For I As Int32 = 0 To dtqqje.Rows.Count - 1
                    Dim addrowin As DataRow = dtall.NewRow
                    addrowin("FinFeeTypeNo") = dtqqje.Rows(I).Item("a1").ToString
                    addrowin("FeTypeNoName") = dtqqje.Rows(I).Item("namec").ToString
                    ' CloseFinItemDRTypes is MTFinItem.FinItemCDType aliased inside a, so it is
                    ' the same item direction the other passes use.
                    addrowin("CreditDebitType") = Getcdt(dtqqje.Rows(I).Item("CloseFinItemDRTypes").ToString)
                    addrowin("CreditDebitTypes") = Getcdt(dtqqje.Rows(I).Item("CloseFinItemDRTypes").ToString)
                    addrowin("CurrencyType") = GetCurr(dtqqje.Rows(I).Item("CloseCurrency").ToString)
                    If addrowin("CreditDebitType") = "借" Then
                        addrowin("kmqqyb") = dtqqje.Rows(I).Item("a11").ToString - dtqqje.Rows(I).Item("a22").ToString
                        addrowin("kmqqbwb") = dtqqje.Rows(I).Item("a33").ToString - dtqqje.Rows(I).Item("a44").ToString
                        ' With no movement, the closing pair equals the opening pair.
                        addrowin("kmqmyb") = dtqqje.Rows(I).Item("a11").ToString - dtqqje.Rows(I).Item("a22").ToString
                        addrowin("kmqmbwb") = dtqqje.Rows(I).Item("a33").ToString - dtqqje.Rows(I).Item("a44").ToString
                    Else
                        addrowin("kmqqyb") = dtqqje.Rows(I).Item("a22").ToString - dtqqje.Rows(I).Item("a11").ToString
                        addrowin("kmqqbwb") = dtqqje.Rows(I).Item("a44").ToString - dtqqje.Rows(I).Item("a33").ToString
                        addrowin("kmqmyb") = dtqqje.Rows(I).Item("a22").ToString - dtqqje.Rows(I).Item("a11").ToString
                        addrowin("kmqmbwb") = dtqqje.Rows(I).Item("a44").ToString - dtqqje.Rows(I).Item("a33").ToString
                    End If
                    ' The movement columns are set to explicit zeros rather than left null.
                    addrowin("bqjfyb") = 0
                    addrowin("bqjfbwb") = 0
                    addrowin("bqdfyb") = 0
                    addrowin("bqdfbwb") = 0


                    ' One test on kmqqbwb negates all four amounts and swaps both labels together,
                    ' so the opening and closing labels stay equal for these rows.
                    If addrowin("kmqqbwb") < 0 Then
                        addrowin("kmqqyb") = 0 - addrowin("kmqqyb")
                        addrowin("kmqqbwb") = 0 - addrowin("kmqqbwb")
                        addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                        addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                        If addrowin("CreditDebitTypes") = "借" Then
                            addrowin("CreditDebitTypes") = "贷"
                            addrowin("CreditDebitType") = "贷"
                        Else
                            addrowin("CreditDebitTypes") = "借"
                            addrowin("CreditDebitType") = "借"
                        End If

                    End If

                    dtall.Rows.Add(addrowin)
                Next
            End If
        End If


        Dim sqlfy As String '按费用类型科目
        ' This type-level query regroups amounts by FinItemType and currency. typeNo maps types
        ' 0..3 to 1999999..4999999 and any other value to 5999999, giving subtotal rows a
        ' FinFeeTypeNo that sorts among the item numbers. The case reads b.FinItemType because b
        ' is always present in a right join, including in the a-is-null pass.
        sqlfy = "select (case b.FinItemType when 0 then 1999999 when 1 then 2999999  when 2 then 3999999  when 3 then 4999999 else 5999999 end) typeNo,* from (select FinItemType,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4   from FinMonthlyCloseDetail,MTFinItem where CloseFinItem =FinItemNo  "
        sqlfy += qqsql
        sqlfy += "group by FinItemType,CloseCurrency)a right join (select FinItemType,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
        sqlfy += " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee ,MTFinItem ,finvoucher where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        sqlfy += qmsql
        sqlfy += " group by FinItemType,CurrencyType)b on a.FinItemType=b.FinItemType  and a.CloseCurrency=b.CurrencyType"
        ' Type rows get no name and no direction labels. Their opening is netted as type-0 minus
        ' other amounts, whatever the directions of the items inside the type.
        Dim dtqqjefy As DataTable = G_objService.DB_ExecSelectSQLTable(sqlfy & "  where a.FinItemType is not null", False) '有a就是期初的 
        If Not dtqqjefy Is Nothing Then
            If dtqqjefy.Rows.Count > 0 Then
                For I As Int32 = 0 To dtqqjefy.Rows.Count - 1
                    Dim addrowin As DataRow = dtall.NewRow
                    addrowin("FinFeeTypeNo") = dtqqjefy.Rows(I).Item("typeNo").ToString
                    addrowin("FeTypeNoName") = ""
                    addrowin("CreditDebitType") = ""
                    addrowin("CreditDebitTypes") = ""
                    addrowin("CurrencyType") = GetCurr(dtqqjefy.Rows(I).Item("CurrencyType").ToString)

                    addrowin("kmqqyb") = Val(dtqqjefy.Rows(I).Item("a1").ToString - dtqqjefy.Rows(I).Item("a2").ToString)
                    addrowin("kmqqbwb") = Val(dtqqjefy.Rows(I).Item("a3").ToString - dtqqjefy.Rows(I).Item("a4").ToString)

                    ' Unlike item rows, this flip tests kmqqyb rather than kmqqbwb, and no label
                    ' changes because the labels are empty.
                    If addrowin("kmqqyb") < 0 Then
                        addrowin("kmqqyb") = 0 - addrowin("kmqqyb")
                        addrowin("kmqqbwb") = 0 - addrowin("kmqqbwb")
                    End If

                    addrowin("bqjfyb") = dtqqjefy.Rows(I).Item("lastborrow").ToString
                    addrowin("bqjfbwb") = dtqqjefy.Rows(I).Item("borrow").ToString
                    addrowin("bqdfyb") = dtqqjefy.Rows(I).Item("lastloan").ToString
                    addrowin("bqdfbwb") = dtqqjefy.Rows(I).Item("loan").ToString


                    ' Closing is the opening net plus lastborrow minus lastloan for yb, and plus
                    ' borrow minus loan for bwb. Example: a3 - a4 = 100, borrow 20 and loan 150
                    ' give -30, which is stored as 30.
                    addrowin("kmqmyb") = Val(dtqqjefy.Rows(I).Item("a1").ToString - dtqqjefy.Rows(I).Item("a2").ToString) + Val(dtqqjefy.Rows(I).Item("lastborrow").ToString) - Val(dtqqjefy.Rows(I).Item("lastloan").ToString)
                    addrowin("kmqmbwb") = Val(dtqqjefy.Rows(I).Item("a3").ToString - dtqqjefy.Rows(I).Item("a4").ToString) + Val(dtqqjefy.Rows(I).Item("borrow").ToString) - Val(dtqqjefy.Rows(I).Item("loan").ToString)

                    If addrowin("kmqmbwb") < 0 Then
                        addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                        addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                    End If

                    dtall.Rows.Add(addrowin)
                Next
            End If
        End If

        ' This reruns the same query, keeping types and currencies that have vouchers but no
        ' opening rows.
        dtqqjefy = G_objService.DB_ExecSelectSQLTable(sqlfy & "  where a.FinItemType is  null", False)
        If Not dtqqjefy Is Nothing Then
            If dtqqjefy.Rows.Count > 0 Then
                For I As Int32 = 0 To dtqqjefy.Rows.Count - 1
                    Dim addrowin As DataRow = dtall.NewRow
                    addrowin("FinFeeTypeNo") = dtqqjefy.Rows(I).Item("typeNo").ToString
                    addrowin("FeTypeNoName") = ""
                    addrowin("CreditDebitType") = ""
                    addrowin("CreditDebitTypes") = ""
                    addrowin("CurrencyType") = GetCurr(dtqqjefy.Rows(I).Item("CurrencyType").ToString)

                    ' The opening is zero here, so only the closing sign test applies.
                    addrowin("kmqqyb") = 0
                    addrowin("kmqqbwb") = 0

                    addrowin("bqjfyb") = dtqqjefy.Rows(I).Item("lastborrow").ToString
                    addrowin("bqjfbwb") = dtqqjefy.Rows(I).Item("borrow").ToString
                    addrowin("bqdfyb") = dtqqjefy.Rows(I).Item("lastloan").ToString
                    addrowin("bqdfbwb") = dtqqjefy.Rows(I).Item("loan").ToString
                    addrowin("kmqmyb") = Val(dtqqjefy.Rows(I).Item("lastborrow").ToString) - Val(dtqqjefy.Rows(I).Item("lastloan").ToString)
                    addrowin("kmqmbwb") = Val(dtqqjefy.Rows(I).Item("borrow").ToString) - Val(dtqqjefy.Rows(I).Item("loan").ToString)
                    If addrowin("kmqmbwb") < 0 Then
                        addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                        addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                    End If
                    dtall.Rows.Add(addrowin)
                Next
            End If
        End If
        '按费用类型科目，合并期初
        sqlfy = "select (case a.FinItemType when 0 then '1999999' when 1 then '2999999'  when 2 then '3999999'  when 3 then '4999999' else '5999999' end) typeNo,* from (select FinItemType,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4   from FinMonthlyCloseDetail,MTFinItem where CloseFinItem =FinItemNo  "
        sqlfy += qqsql
        sqlfy += "group by FinItemType,CloseCurrency)a left join (select FinItemType,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
        sqlfy += " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,MTFinItem  ,finvoucher where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        sqlfy += qmsql
        sqlfy += " group by FinItemType,CurrencyType)b on a.FinItemType=b.FinItemType  and a.CloseCurrency=b.CurrencyType"
        ' This left-join version, filtered on b.FinItemType is null, adds the types that have
        ' opening rows but no movement. Its case reads a.FinItemType because b is entirely null in
        ' these rows.
        dtqqjefy = G_objService.DB_ExecSelectSQLTable(sqlfy & "    where b.FinItemType is  null", False)
        If Not dtqqjefy Is Nothing Then
            If dtqqjefy.Rows.Count > 0 Then
                For I As Int32 = 0 To dtqqjefy.Rows.Count - 1
                    Dim addrowin As DataRow = dtall.NewRow
                    addrowin("FinFeeTypeNo") = dtqqjefy.Rows(I).Item("typeNo").ToString
                    addrowin("FeTypeNoName") = ""
                    addrowin("CreditDebitType") = ""
                    addrowin("CreditDebitTypes") = ""
                    ' The currency comes from CloseCurrency, since CurrencyType from b is null
                    ' here.
                    addrowin("CurrencyType") = GetCurr(dtqqjefy.Rows(I).Item("CloseCurrency").ToString)
                    addrowin("kmqqyb") = Val(dtqqjefy.Rows(I).Item("a1").ToString - dtqqjefy.Rows(I).Item("a2").ToString)
                    addrowin("kmqqbwb") = Val(dtqqjefy.Rows(I).Item("a3").ToString - dtqqjefy.Rows(I).Item("a4").ToString)
                    addrowin("bqjfyb") = 0
                    addrowin("bqjfbwb") = 0
                    addrowin("bqdfyb") = 0
                    addrowin("bqdfbwb") = 0
                    addrowin("kmqmyb") = Val(dtqqjefy.Rows(I).Item("a1").ToString - dtqqjefy.Rows(I).Item("a2").ToString)
                    addrowin("kmqmbwb") = Val(dtqqjefy.Rows(I).Item("a3").ToString - dtqqjefy.Rows(I).Item("a4").ToString)
                    ' The single kmqqbwb test negates the opening and closing pairs together,
                    ' since they are equal for these rows.
                    If addrowin("kmqqbwb") < 0 Then
                        addrowin("kmqqyb") = 0 - addrowin("kmqqyb")
                        addrowin("kmqqbwb") = 0 - addrowin("kmqqbwb")
                        addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                        addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                    End If
                    dtall.Rows.Add(addrowin)
                Next
            End If
        End If

        ' Sorting is by FinFeeTypeNo as text, character by character, so item 1001 comes before
        ' subtotal 1999999, which comes before item 2001. Enumerable ordering is stable, so rows
        ' with equal numbers, such as one item in several currencies, keep the order in which the
        ' passes added them.
        Dim dtnew = From dRow As DataRow In dtall.AsEnumerable() _
                    Order By dRow.Field(Of String)("FinFeeTypeNo")

        ' Clone copies only the schema, and ImportRow then copies each sorted row into the new
        ' table.
        Dim dtresult As DataTable = dtall.Clone()
        dtnew.ToList.ForEach(Sub(sortedRow) dtresult.ImportRow(sortedRow))

        ' Totals are added only when at least one detail row exists, and they are added after
        ' sorting, so they always sit below the detail rows.
        If dtresult.Rows.Count > 0 Then
            ' The totals group by currency alone over all items and do not join MTFinItem. The
            ' where 1=1 gives qqsql a condition to follow with its leading connective.
            sql = "select  * from  ( select CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail where 1=1 "
            sql += qqsql
            sql += " group by CloseCurrency)a right join (select CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
            sql += "SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee ,finvoucher where  finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
            sql += qmsql
            sql += " group by CurrencyType)b on a.CloseCurrency=b.CurrencyType "
            ' The same three-pass pattern is repeated per currency: both sides here, then movement
            ' only, then opening only.
            Dim dtqqjebb As DataTable = G_objService.DB_ExecSelectSQLTable(sql & "  where   a.CloseCurrency is not null", False)
            If Not dtqqjebb Is Nothing Then
                If dtqqjebb.Rows.Count > 0 Then
                    For I As Int32 = 0 To dtqqjebb.Rows.Count - 1
                        Dim addrowin As DataRow = dtresult.NewRow
                        ' Total rows are labelled in FinFeeTypeNo with the converted currency
                        ' followed by 合计.
                        addrowin("FinFeeTypeNo") = GetCurr(dtqqjebb.Rows(I).Item("CurrencyType").ToString) & "合计"
                        addrowin("FeTypeNoName") = ""
                        addrowin("CreditDebitType") = ""
                        addrowin("CreditDebitTypes") = ""
                        addrowin("CurrencyType") = GetCurr(dtqqjebb.Rows(I).Item("CurrencyType").ToString)
                        ' Total amounts are stored as two-decimal text, for example -1234.5
                        ' becomes "-1234.50". The opening net is type-0 minus other amounts across
                        ' all items, and the flip tests kmqqyb.
                        addrowin("kmqqyb") = Format(Val(dtqqjebb.Rows(I).Item("a1").ToString - dtqqjebb.Rows(I).Item("a2").ToString), "0.00")
                        addrowin("kmqqbwb") = Format(Val(dtqqjebb.Rows(I).Item("a3").ToString - dtqqjebb.Rows(I).Item("a4").ToString), "0.00")
                        If addrowin("kmqqyb") < 0 Then
                            addrowin("kmqqyb") = 0 - addrowin("kmqqyb")
                            addrowin("kmqqbwb") = 0 - addrowin("kmqqbwb")
                        End If
                        addrowin("bqjfyb") = Format(Val(dtqqjebb.Rows(I).Item("lastborrow").ToString), "0.00")
                        addrowin("bqjfbwb") = Format(Val(dtqqjebb.Rows(I).Item("borrow").ToString), "0.00")
                        addrowin("bqdfyb") = Format(Val(dtqqjebb.Rows(I).Item("lastloan").ToString), "0.00")
                        addrowin("bqdfbwb") = Format(Val(dtqqjebb.Rows(I).Item("loan").ToString), "0.00")
                        addrowin("kmqmyb") = Format(Val(dtqqjebb.Rows(I).Item("a1").ToString - dtqqjebb.Rows(I).Item("a2").ToString) + Val(dtqqjebb.Rows(I).Item("lastborrow").ToString) - Val(dtqqjebb.Rows(I).Item("lastloan").ToString), "0.00")
                        addrowin("kmqmbwb") = Format(Val(dtqqjebb.Rows(I).Item("a3").ToString - dtqqjebb.Rows(I).Item("a4").ToString) + Val(dtqqjebb.Rows(I).Item("borrow").ToString) - Val(dtqqjebb.Rows(I).Item("loan").ToString), "0.00")
                        If addrowin("kmqmbwb") < 0 Then
                            addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                            addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                        End If
                        dtresult.Rows.Add(addrowin)
                    Next
                End If
            End If


            ' Currencies that have vouchers but no opening rows get a zero opening, and their
            ' closing is debit minus credit.
            dtqqjebb = G_objService.DB_ExecSelectSQLTable(sql & "  where a.CloseCurrency is  null", False)
            If Not dtqqjebb Is Nothing Then
                If dtqqjebb.Rows.Count > 0 Then
                    For I As Int32 = 0 To dtqqjebb.Rows.Count - 1
                        Dim addrowin As DataRow = dtresult.NewRow
                        addrowin("FinFeeTypeNo") = GetCurr(dtqqjebb.Rows(I).Item("CurrencyType").ToString) & "合计"
                        addrowin("FeTypeNoName") = ""
                        addrowin("CreditDebitType") = ""
                        addrowin("CreditDebitTypes") = ""
                        addrowin("CurrencyType") = GetCurr(dtqqjebb.Rows(I).Item("CurrencyType").ToString)
                        addrowin("kmqqyb") = Format(0, "0.00")
                        addrowin("kmqqbwb") = Format(0, "0.00")
                        addrowin("bqjfyb") = Format(Val(dtqqjebb.Rows(I).Item("lastborrow").ToString), "0.00")
                        addrowin("bqjfbwb") = Format(Val(dtqqjebb.Rows(I).Item("borrow").ToString), "0.00")
                        addrowin("bqdfyb") = Format(Val(dtqqjebb.Rows(I).Item("lastloan").ToString), "0.00")
                        addrowin("bqdfbwb") = Format(Val(dtqqjebb.Rows(I).Item("loan").ToString), "0.00")
                        addrowin("kmqmyb") = Format(Val(dtqqjebb.Rows(I).Item("lastborrow").ToString) - Val(dtqqjebb.Rows(I).Item("lastloan").ToString), "0.00")
                        addrowin("kmqmbwb") = Format(Val(dtqqjebb.Rows(I).Item("borrow").ToString) - Val(dtqqjebb.Rows(I).Item("loan").ToString), "0.00")
                        If addrowin("kmqmbwb") < 0 Then
                            addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                            addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                        End If
                        dtresult.Rows.Add(addrowin)
                    Next
                End If
            End If

            sql = "select  * from  ( select CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail where 1=1 "
            sql += qqsql
            sql += " group by CloseCurrency)a left join (select CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,"
            sql += " SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,finvoucher where finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
            sql += qmsql
            sql += " group by CurrencyType)b on a.CloseCurrency=b.CurrencyType "
            ' This pass covers currencies that have opening rows but no vouchers; their closing
            ' equals the opening, and one kmqqbwb test negates all four amounts.
            dtqqjebb = G_objService.DB_ExecSelectSQLTable(sql & "    where  b.CurrencyType is  null", False)
            If Not dtqqjebb Is Nothing Then
                If dtqqjebb.Rows.Count > 0 Then
                    For I As Int32 = 0 To dtqqjebb.Rows.Count - 1
                        Dim addrowin As DataRow = dtresult.NewRow
                        addrowin("FinFeeTypeNo") = GetCurr(dtqqjebb.Rows(I).Item("CloseCurrency").ToString) & "合计"
                        addrowin("FeTypeNoName") = ""
                        addrowin("CreditDebitType") = ""
                        addrowin("CreditDebitTypes") = ""
                        addrowin("CurrencyType") = GetCurr(dtqqjebb.Rows(I).Item("CloseCurrency").ToString)
                        addrowin("kmqqyb") = Format(Val(dtqqjebb.Rows(I).Item("a1").ToString - dtqqjebb.Rows(I).Item("a2").ToString), "0.00")
                        addrowin("kmqqbwb") = Format(Val(dtqqjebb.Rows(I).Item("a3").ToString - dtqqjebb.Rows(I).Item("a4").ToString), "0.00")
                        addrowin("bqjfyb") = Format(0, "0.00")
                        addrowin("bqjfbwb") = Format(0, "0.00")
                        addrowin("bqdfyb") = Format(0, "0.00")
                        addrowin("bqdfbwb") = Format(0, "0.00")
                        addrowin("kmqmyb") = Format(Val(dtqqjebb.Rows(I).Item("a1").ToString - dtqqjebb.Rows(I).Item("a2").ToString), "0.00")
                        addrowin("kmqmbwb") = Format(Val(dtqqjebb.Rows(I).Item("a3").ToString - dtqqjebb.Rows(I).Item("a4").ToString), "0.00")
                        If addrowin("kmqqbwb") < 0 Then
                            addrowin("kmqqyb") = 0 - addrowin("kmqqyb")
                            addrowin("kmqqbwb") = 0 - addrowin("kmqqbwb")
                            addrowin("kmqmyb") = 0 - addrowin("kmqmyb")
                            addrowin("kmqmbwb") = 0 - addrowin("kmqmbwb")
                        End If
                        dtresult.Rows.Add(addrowin)
                    Next
                End If
            End If
        End If

        ' dtresult holds the sorted detail and subtotal rows, followed by the currency total rows
        ' in the order their passes produced them.
        Return dtresult
    End Function


End Class
