' Builds one balance table per item code and currency: opening amounts are summed from
' FinMonthlyCloseDetail, period debit and credit amounts from FinVoucherFee lines whose finvoucher
' has VOverFlag = 1, and an end amount is derived from both. Each aggregation is a pair of grouped
' subqueries, and a full outer join between them is emulated by running the join three times with
' different IS NULL filters: groups in both sources, voucher-only groups and close-only groups.
' Rows are built first per four-character item prefix, then as category summary rows coded
' "1999999" to "5999999", then sorted by code, and per-currency total rows are appended after the
' sort. Stored amounts are kept non-negative: a negative result is negated and the row's "借"/"贷"
' label is switched instead.
Imports System.Math
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports LanleTec

Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill
    ''' <summary>
    ''' qqsql is appended verbatim to the WHERE of every FinMonthlyCloseDetail subquery and qmsql to
    ''' every FinVoucherFee subquery, so each must be empty or begin with a connector such as " and
    ''' ". The per-currency total queries have no MTFinItem in their FROM, so a fragment that names
    ''' an MTFinItem column works for the item and summary passes but not for the totals. A pass
    ''' whose query returns Nothing or no rows is skipped and the rest still run; the result is a
    ''' new table, empty when every pass yields nothing.
    ''' </summary>
    Public Function getYE(ByVal qqsql As String, ByVal qmsql As String) As DataTable
        ' Every column is added by name only, so each one is a String column; numbers written into
        ' it are stored as text, and every later "< 0" test or "0 - value" negation relies on
        ' late-bound conversion of that text back to Double.
        Dim ye As New DataTable
        ' FinFeeTypeNo holds a four-character item prefix, a summary code such as "1999999", or a
        ' currency label followed by "合计" on the total rows, and it is the key the final sort
        ' uses.
        ye.Columns.Add("FinFeeTypeNo")
        ye.Columns.Add("FeTypeNoName")
        ye.Columns.Add("CreditDebitType")
        ye.Columns.Add("CurrencyType")
        ' kmqqyb/kmqqbwb are filled from the CloseInitOrgAmt/CloseInitAmt sums, bqjfyb/bqdfyb from
        ' FeeAmount split by CreditDebitType, bqjfbwb/bqdfbwb from the VouDebitFee/VouCreditFee
        ' sums, and kmqmyb/kmqmbwb combine the two; each yb column pairs with the bwb column after
        ' it and the pair is always negated together.
        ye.Columns.Add("kmqqyb")
        ye.Columns.Add("kmqqbwb")
        ye.Columns.Add("bqjfyb")
        ye.Columns.Add("bqjfbwb")
        ye.Columns.Add("bqdfyb")
        ye.Columns.Add("bqdfbwb")
        ' CreditDebitTypes labels the kmqm pair while CreditDebitType labels the kmqq pair, so the
        ' two labels can differ on one row when only one of those amounts changed sign.
        ye.Columns.Add("CreditDebitTypes")
        ye.Columns.Add("kmqmyb")
        ye.Columns.Add("kmqmbwb")
        '-----------------1科目------------------
        Dim sqlstr As String = "select * from ( select left(CloseFinItem,4) a1,MTFinItem.FinItemCDType CloseFinItemDRTypes,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11" _
                    & ",sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2,sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4" _
                    & ",sum(CloseFinAmt)a5 from FinMonthlyCloseDetail ,MTFinItem  where left(CloseFinItem,4) = FinItemNo "
        ' The caller's close-detail filter is spliced in before GROUP BY, so it restricts subquery
        ' a only.
        sqlstr = sqlstr & qqsql
        ' Subquery b sums voucher lines by the same prefix and currency: lastborrow/lastloan split
        ' FeeAmount by CreditDebitType 0 or 1, while borrow/loan sum VouDebitFee/VouCreditFee over
        ' every line regardless of CreditDebitType. The right join keeps every voucher group, so
        ' the name and the FinItemCDType used for the label are read from b.
        sqlstr = sqlstr & " group by left(CloseFinItem,4),FinItemCDType,CloseCurrency)a right join (select left(FinFeeTypeNo,4)b1 , MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,"
        sqlstr = sqlstr & "SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee  ,MTFinItem,finvoucher  where left(FinFeeTypeNo,4) = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        ' The caller's voucher filter is spliced in before b's GROUP BY, after the VOverFlag = 1
        ' condition, so it can only narrow the set of posted lines.
        sqlstr = sqlstr & qmsql
        ' Groups are matched on both prefix and currency, so the same prefix in two currencies
        ' yields two separate rows.
        sqlstr = sqlstr & " group by left(FinFeeTypeNo,4),CurrencyType,FinItemCDType,MTFinItem.FinItemNameC)b on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType "
        ' Groups present in both sources; the filter is appended after the ON clause and so
        ' becomes the WHERE of the outer select.
        Dim ds As DataTable = G_objService.DB_ExecSelectSQLTable(sqlstr & "  where a.a1 is not null", False)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                For i As Integer = 0 To ds.Rows.Count - 1
                    Dim newRow As DataRow = ye.NewRow()
                    newRow("FinFeeTypeNo") = ds.Rows(i)("b1").ToString()
                    newRow("FeTypeNoName") = ds.Rows(i)("namec").ToString()
                    ' Both labels start from the item's FinItemCDType as returned by Getcdt and
                    ' are adjusted independently below.
                    newRow("CreditDebitType") = Getcdt(ds.Rows(i)("CreditDebitTypes").ToString())
                    newRow("CreditDebitTypes") = Getcdt(ds.Rows(i)("CreditDebitTypes").ToString())
                    newRow("CurrencyType") = GetCurr(ds.Rows(i)("CurrencyType").ToString())
                    ' For a "借" item the opening is the CloseFinItemDRType 0 sum minus the rest,
                    ' otherwise the reverse; the string operands are converted to Double by the
                    ' subtraction. Example: a11 = 300 and a22 = 100 give kmqqyb = 200 for a "借"
                    ' item and -200 for any other.
                    If newRow("CreditDebitType") = "借" Then
                        newRow("kmqqyb") = ds.Rows(i)("a11").ToString() - ds.Rows(i)("a22").ToString()
                        newRow("kmqqbwb") = ds.Rows(i)("a33").ToString() - ds.Rows(i)("a44").ToString()
                    Else
                        newRow("kmqqyb") = ds.Rows(i)("a22").ToString() - ds.Rows(i)("a11").ToString()
                        newRow("kmqqbwb") = ds.Rows(i)("a44").ToString() - ds.Rows(i)("a33").ToString()
                    End If
                    ' Only kmqqbwb is tested, yet both opening amounts are negated. Example: a "借"
                    ' item with a33 = 100 and a44 = 400 gets kmqqbwb = -300, stored as 300 with
                    ' CreditDebitType switched to "贷".
                    If newRow("kmqqbwb") < 0 Then
                        newRow("kmqqyb") = 0 - newRow("kmqqyb")
                        newRow("kmqqbwb") = 0 - newRow("kmqqbwb")
                        If newRow("CreditDebitType") = "借" Then
                            newRow("CreditDebitType") = "贷"
                        Else
                            newRow("CreditDebitType") = "借"
                        End If
                    End If
                    ' The period amounts are copied as returned, with no sign handling.
                    newRow("bqjfyb") = ds.Rows(i)("lastborrow").ToString()
                    newRow("bqjfbwb") = ds.Rows(i)("borrow").ToString()
                    newRow("bqdfyb") = ds.Rows(i)("lastloan").ToString()
                    newRow("bqdfbwb") = ds.Rows(i)("loan").ToString()

                    ' The end amount is recomputed from the raw sums and the original Getcdt
                    ' label, not from the opening values that may have just been flipped, so that
                    ' flip does not carry into it. Example for "借": a33 - a44 = 500, borrow = 100
                    ' and loan = 800 give -200, stored as 200 with CreditDebitTypes "贷".
                    If Getcdt(ds.Rows(i)("CreditDebitTypes").ToString()) = "借" Then
                        newRow("kmqmyb") = Val(ds.Rows(i)("a11").ToString() - ds.Rows(i)("a22").ToString()) + Val(ds.Rows(i)("lastborrow").ToString()) - Val(ds.Rows(i)("lastloan").ToString())
                        newRow("kmqmbwb") = Val(ds.Rows(i)("a33").ToString() - ds.Rows(i)("a44").ToString()) + Val(ds.Rows(i)("borrow").ToString()) - Val(ds.Rows(i)("loan").ToString())
                        If newRow("kmqmbwb") < 0 Then
                            newRow("kmqmyb") = 0 - newRow("kmqmyb")
                            newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                            newRow("CreditDebitTypes") = "贷"
                        End If
                    Else
                        ' Other items mirror the formula: opening credit-side minus debit-side,
                        ' plus the credit period sum, minus the debit period sum; a negative end
                        ' result here switches CreditDebitTypes to "借".
                        newRow("kmqmyb") = Val(ds.Rows(i)("a22").ToString() - ds.Rows(i)("a11").ToString()) + Val(ds.Rows(i)("lastloan").ToString()) - Val(ds.Rows(i)("lastborrow").ToString())
                        newRow("kmqmbwb") = Val(ds.Rows(i)("a44").ToString() - ds.Rows(i)("a33").ToString()) + Val(ds.Rows(i)("loan").ToString()) - Val(ds.Rows(i)("borrow").ToString())
                        If newRow("kmqmbwb") < 0 Then
                            newRow("kmqmyb") = 0 - newRow("kmqmyb")
                            newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                            newRow("CreditDebitTypes") = "借"
                        End If
                    End If
                    ' Rows are appended in query order; ordering is applied only once all item and
                    ' summary rows exist.
                    ye.Rows.Add(newRow)
                Next

            End If

        End If

        ' The same query text is rebuilt so that only the trailing filter differs between this
        ' pass and the previous one.
        sqlstr = "select * from ( select left(CloseFinItem,4) a1,MTFinItem.FinItemCDType CloseFinItemDRTypes,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11" _
                    & ",sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2,sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4" _
                    & ",sum(CloseFinAmt)a5 from FinMonthlyCloseDetail ,MTFinItem  where left(CloseFinItem,4) = FinItemNo "
        sqlstr = sqlstr & qqsql
        sqlstr = sqlstr & " group by left(CloseFinItem,4),FinItemCDType,CloseCurrency)a right join (select left(FinFeeTypeNo,4)b1 , MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,"
        sqlstr = sqlstr & " SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee  ,MTFinItem,finvoucher  where left(FinFeeTypeNo,4) = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        sqlstr = sqlstr & qmsql
        sqlstr = sqlstr & " group by left(FinFeeTypeNo,4),CurrencyType,FinItemCDType,MTFinItem.FinItemNameC)b on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType "
        ' Voucher-only groups: no close detail exists for the prefix and currency, so the opening
        ' is 0 and the end amount is just the period net.
        ds = G_objService.DB_ExecSelectSQLTable(sqlstr & "  where a.a1 is null", False)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                For i As Integer = 0 To ds.Rows.Count - 1
                    Dim newRow As DataRow = ye.NewRow()
                    newRow("FinFeeTypeNo") = ds.Rows(i)("b1").ToString()
                    newRow("FeTypeNoName") = ds.Rows(i)("namec").ToString()
                    newRow("CreditDebitType") = Getcdt(ds.Rows(i)("CreditDebitTypes").ToString())
                    newRow("CreditDebitTypes") = Getcdt(ds.Rows(i)("CreditDebitTypes").ToString())
                    newRow("CurrencyType") = GetCurr(ds.Rows(i)("CurrencyType").ToString())
                    ' With a zero opening there is nothing to flip, so CreditDebitType keeps the
                    ' item's own Getcdt label.
                    newRow("kmqqyb") = 0
                    newRow("kmqqbwb") = 0
                    newRow("bqjfyb") = ds.Rows(i)("lastborrow").ToString()
                    newRow("bqjfbwb") = ds.Rows(i)("borrow").ToString()
                    newRow("bqdfyb") = ds.Rows(i)("lastloan").ToString()
                    newRow("bqdfbwb") = ds.Rows(i)("loan").ToString()

                    ' Example for "借": borrow = 50 and loan = 80 give kmqmbwb = -30, stored as 30
                    ' with CreditDebitTypes "贷".
                    If Getcdt(ds.Rows(i)("CreditDebitTypes").ToString()) = "借" Then

                        newRow("kmqmyb") = Val(ds.Rows(i)("lastborrow").ToString()) - Val(ds.Rows(i)("lastloan").ToString())
                        newRow("kmqmbwb") = Val(ds.Rows(i)("borrow").ToString()) - Val(ds.Rows(i)("loan").ToString())
                        If newRow("kmqmbwb") < 0 Then
                            newRow("kmqmyb") = 0 - newRow("kmqmyb")
                            newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                            newRow("CreditDebitTypes") = "贷"
                        End If
                    Else
                        newRow("kmqmyb") = Val(ds.Rows(i)("lastloan").ToString()) - Val(ds.Rows(i)("lastborrow").ToString())
                        newRow("kmqmbwb") = Val(ds.Rows(i)("loan").ToString()) - Val(ds.Rows(i)("borrow").ToString())
                        If newRow("kmqmbwb") < 0 Then
                            newRow("kmqmyb") = 0 - newRow("kmqmyb")
                            newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                            newRow("CreditDebitTypes") = "借"
                        End If
                    End If

                    ye.Rows.Add(newRow)
                Next

            End If

        End If

        ' The close-only pass turns the join around: a left join keeps every close-detail group,
        ' and the name now comes from subquery a, which is why FinItemNameC is selected and
        ' grouped there while b no longer carries it.
        sqlstr = "select * from ( select left(CloseFinItem,4) a1, MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType CloseFinItemDRTypes,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11" _
                    & ",sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2,sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4" _
                    & ",sum(CloseFinAmt)a5 from FinMonthlyCloseDetail,MTFinItem  where left(CloseFinItem,4) = FinItemNo "
        sqlstr = sqlstr & qqsql
        sqlstr = sqlstr & " group by left(CloseFinItem,4),FinItemCDType,CloseCurrency,MTFinItem.FinItemNameC)a left join (select left(FinFeeTypeNo,4)b1,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
        sqlstr = sqlstr & " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee   ,MTFinItem,finvoucher  where left(FinFeeTypeNo,4) = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        sqlstr = sqlstr & qmsql
        sqlstr = sqlstr & " group by left(FinFeeTypeNo,4),CurrencyType,FinItemCDType)b on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType "
        ' Keeps close-detail groups with no posted voucher lines for that prefix and currency.
        ds = G_objService.DB_ExecSelectSQLTable(sqlstr & "  where b.b1 is null", False)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                For i As Integer = 0 To ds.Rows.Count - 1
                    Dim newRow As DataRow = ye.NewRow()
                    ' Code, label source and currency all come from a, because b's columns are
                    ' NULL on these rows.
                    newRow("FinFeeTypeNo") = ds.Rows(i)("a1").ToString()
                    newRow("FeTypeNoName") = ds.Rows(i)("namec").ToString()
                    newRow("CreditDebitType") = Getcdt(ds.Rows(i)("CloseFinItemDRTypes").ToString())
                    newRow("CreditDebitTypes") = Getcdt(ds.Rows(i)("CloseFinItemDRTypes").ToString())
                    newRow("CurrencyType") = GetCurr(ds.Rows(i)("CloseCurrency").ToString())
                    ' With no period activity the end amount equals the opening amount, so both
                    ' pairs get the same difference.
                    If newRow("CreditDebitType") = "借" Then
                        newRow("kmqqyb") = ds.Rows(i)("a11").ToString() - ds.Rows(i)("a22").ToString()
                        newRow("kmqqbwb") = ds.Rows(i)("a33").ToString() - ds.Rows(i)("a44").ToString()
                        newRow("kmqmyb") = ds.Rows(i)("a11").ToString() - ds.Rows(i)("a22").ToString()
                        newRow("kmqmbwb") = ds.Rows(i)("a33").ToString() - ds.Rows(i)("a44").ToString()
                    Else
                        newRow("kmqqyb") = ds.Rows(i)("a22").ToString() - ds.Rows(i)("a11").ToString()
                        newRow("kmqqbwb") = ds.Rows(i)("a44").ToString() - ds.Rows(i)("a33").ToString()
                        newRow("kmqmyb") = ds.Rows(i)("a22").ToString() - ds.Rows(i)("a11").ToString()
                        newRow("kmqmbwb") = ds.Rows(i)("a44").ToString() - ds.Rows(i)("a33").ToString()
                    End If
                    ' Period columns are zero because no voucher group matched.
                    newRow("bqjfyb") = 0
                    newRow("bqjfbwb") = 0
                    newRow("bqdfyb") = 0
                    newRow("bqdfbwb") = 0

                    ' One test on kmqmbwb flips all four amounts and both labels together, so on
                    ' these rows CreditDebitType and CreditDebitTypes always match.
                    If newRow("kmqmbwb") < 0 Then
                        newRow("kmqqyb") = 0 - newRow("kmqqyb")
                        newRow("kmqqbwb") = 0 - newRow("kmqqbwb")
                        newRow("kmqmyb") = 0 - newRow("kmqmyb")
                        newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                        If newRow("CreditDebitTypes") = "借" Then
                            newRow("CreditDebitTypes") = "贷"
                            newRow("CreditDebitType") = "贷"
                        Else
                            newRow("CreditDebitTypes") = "借"
                            newRow("CreditDebitType") = "借"
                        End If
                    End If

                    ye.Rows.Add(newRow)
                Next

            End If

        End If


        '-----------------小类------------------
        sqlstr = "select (case b.FinItemType when 0 then 1999999 when 1 then 2999999  when 2 then 3999999  when 3 then 4999999 else 5999999 end) typeNo,* from (select FinItemType,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4 from FinMonthlyCloseDetail,MTFinItem where CloseFinItem =FinItemNo  "
        sqlstr = sqlstr & qqsql
        sqlstr = sqlstr & "group by FinItemType,CloseCurrency)a right join (select FinItemType,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
        sqlstr = sqlstr & " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee ,MTFinItem ,finvoucher where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        sqlstr = sqlstr & qmsql
        sqlstr = sqlstr & " group by FinItemType,CurrencyType)b on a.FinItemType=b.FinItemType  and a.CloseCurrency=b.CurrencyType"
        ' typeNo is read from b, which the right join always fills, so it is set in both
        ' right-join passes.
        Dim ds1 As DataTable = G_objService.DB_ExecSelectSQLTable(sqlstr & "  where a.FinItemType is not null", False)
        If Not ds1 Is Nothing Then
            If ds1.Rows.Count > 0 Then
                For i As Integer = 0 To ds1.Rows.Count - 1
                    Dim newRow As DataRow = ye.NewRow()
                    ' typeNo is an integer in this query, so ToString yields text such as
                    ' "1999999", which matches the string tests below.
                    newRow("FinFeeTypeNo") = ds1.Rows(i)("typeNo").ToString()
                    newRow("FeTypeNoName") = ""
                    newRow("CreditDebitTypes") = ""
                    newRow("CreditDebitType") = ""
                    newRow("CurrencyType") = GetCurr(ds1.Rows(i)("CurrencyType").ToString())
                    newRow("bqjfyb") = ds1.Rows(i)("lastborrow").ToString()
                    newRow("bqjfbwb") = ds1.Rows(i)("borrow").ToString()
                    newRow("bqdfyb") = ds1.Rows(i)("lastloan").ToString()
                    newRow("bqdfbwb") = ds1.Rows(i)("loan").ToString()
                    ' Only code "1999999" takes the CloseFinItemDRType 0 sum minus the rest; the
                    ' other four codes use the reverse, for both the opening and the end amounts.
                    If newRow("FinFeeTypeNo") = "1999999" Then
                        newRow("kmqqyb") = ds1.Rows(i)("a1").ToString() - ds1.Rows(i)("a2").ToString()
                        newRow("kmqqbwb") = ds1.Rows(i)("a3").ToString() - ds1.Rows(i)("a4").ToString()
                        newRow("kmqmyb") = Val(ds1.Rows(i)("a1").ToString() - ds1.Rows(i)("a2").ToString()) + Val(ds1.Rows(i)("lastborrow").ToString()) - Val(ds1.Rows(i)("lastloan").ToString())
                        newRow("kmqmbwb") = Val(ds1.Rows(i)("a3").ToString() - ds1.Rows(i)("a4").ToString()) + Val(ds1.Rows(i)("borrow").ToString()) - Val(ds1.Rows(i)("loan").ToString())
                    Else
                        newRow("kmqqyb") = ds1.Rows(i)("a2").ToString() - ds1.Rows(i)("a1").ToString()
                        newRow("kmqqbwb") = ds1.Rows(i)("a4").ToString() - ds1.Rows(i)("a3").ToString()
                        newRow("kmqmyb") = Val(ds1.Rows(i)("a2").ToString() - ds1.Rows(i)("a1").ToString()) + Val(ds1.Rows(i)("lastloan").ToString()) - Val(ds1.Rows(i)("lastborrow").ToString())
                        newRow("kmqmbwb") = Val(ds1.Rows(i)("a4").ToString() - ds1.Rows(i)("a3").ToString()) + Val(ds1.Rows(i)("loan").ToString()) - Val(ds1.Rows(i)("borrow").ToString())
                    End If

                    ' Unlike the item rows, the opening label here follows the sign of kmqqyb.
                    ' When it is non-negative, "1999999" gets "借" and the others "贷"; when it is
                    ' negative, "1999999" gets "贷", "2999999", "3999999" and "5999999" get "借",
                    ' and "4999999" stays "贷". Example: "2999999" with a2 - a1 = -40 becomes 40
                    ' labelled "借".
                    If newRow("kmqqyb") < 0 Then
                        newRow("kmqqyb") = 0 - newRow("kmqqyb")
                        newRow("kmqqbwb") = 0 - newRow("kmqqbwb")
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitType") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitType") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitType") = "借"
                        End If
                    Else
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitType") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitType") = "贷"
                        End If

                    End If

                    ' The end label uses the same mapping, decided by the sign of kmqmbwb rather
                    ' than kmqmyb.
                    If newRow("kmqmbwb") < 0 Then
                        newRow("kmqmyb") = 0 - newRow("kmqmyb")
                        newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitTypes") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitTypes") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitTypes") = "借"
                        End If
                    Else
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitTypes") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        End If
                    End If
                    ye.Rows.Add(newRow)
                Next

            End If

        End If

        ' Voucher-only summary groups reuse the same sqlstr. kmqqyb is 0 here, so the negative
        ' branch below is never taken and CreditDebitType always gets the non-negative label.
        ds1 = G_objService.DB_ExecSelectSQLTable(sqlstr & "  where a.FinItemType is  null", False)
        If Not ds1 Is Nothing Then
            If ds1.Rows.Count > 0 Then
                For i As Integer = 0 To ds1.Rows.Count - 1
                    Dim newRow As DataRow = ye.NewRow()
                    newRow("FinFeeTypeNo") = ds1.Rows(i)("typeNo").ToString()
                    newRow("FeTypeNoName") = ""
                    newRow("CreditDebitType") = ""
                    newRow("CreditDebitTypes") = ""
                    newRow("CurrencyType") = GetCurr(ds1.Rows(i)("CurrencyType").ToString())
                    newRow("kmqqyb") = 0
                    newRow("kmqqbwb") = 0
                    newRow("bqjfyb") = ds1.Rows(i)("lastborrow").ToString()
                    newRow("bqjfbwb") = ds1.Rows(i)("borrow").ToString()
                    newRow("bqdfyb") = ds1.Rows(i)("lastloan").ToString()
                    newRow("bqdfbwb") = ds1.Rows(i)("loan").ToString()
                    ' With no opening the end amount is the period net, debit minus credit for
                    ' "1999999" and credit minus debit for the other codes.
                    If newRow("FinFeeTypeNo") = "1999999" Then
                        newRow("kmqmyb") = Val(ds1.Rows(i)("lastborrow").ToString()) - Val(ds1.Rows(i)("lastloan").ToString())
                        newRow("kmqmbwb") = Val(ds1.Rows(i)("borrow").ToString()) - Val(ds1.Rows(i)("loan").ToString())
                    Else
                        newRow("kmqmyb") = Val(ds1.Rows(i)("lastloan").ToString()) - Val(ds1.Rows(i)("lastborrow").ToString())
                        newRow("kmqmbwb") = Val(ds1.Rows(i)("loan").ToString()) - Val(ds1.Rows(i)("borrow").ToString())
                    End If
                    If newRow("kmqqyb") < 0 Then
                        newRow("kmqqyb") = 0 - newRow("kmqqyb")
                        newRow("kmqqbwb") = 0 - newRow("kmqqbwb")
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitType") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitType") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitType") = "借"
                        End If
                    Else
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitType") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitType") = "贷"
                        End If
                    End If

                    If newRow("kmqmbwb") < 0 Then
                        newRow("kmqmyb") = 0 - newRow("kmqmyb")
                        newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitTypes") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitTypes") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitTypes") = "借"
                        End If
                    Else
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitTypes") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitTypes") = "贷"
                        End If
                    End If
                    ye.Rows.Add(newRow)
                Next

            End If
        End If

        '-------------原币-------------
        sqlstr = "select (case a.FinItemType when 0 then '1999999' when 1 then '2999999'  when 2 then '3999999'  when 3 then '4999999' else '5999999' end) typeNo,* from (select FinItemType,CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail,MTFinItem where CloseFinItem =FinItemNo  "
        sqlstr = sqlstr & qqsql
        sqlstr = sqlstr & "group by FinItemType,CloseCurrency)a left join (select FinItemType,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
        sqlstr = sqlstr & " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,MTFinItem  ,finvoucher where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
        sqlstr = sqlstr & qmsql
        sqlstr = sqlstr & " group by FinItemType,CurrencyType)b on a.FinItemType=b.FinItemType  and a.CloseCurrency=b.CurrencyType"
        Dim ds2 As DataTable = G_objService.DB_ExecSelectSQLTable(sqlstr & "    where b.FinItemType is  null", False)
        If Not ds2 Is Nothing Then
            If ds2.Rows.Count > 0 Then
                For i As Integer = 0 To ds2.Rows.Count - 1
                    Dim newRow As DataRow = ye.NewRow()
                    ' typeNo already arrives as text here, so the string comparisons below match
                    ' directly.
                    newRow("FinFeeTypeNo") = ds2.Rows(i)("typeNo").ToString()
                    newRow("FeTypeNoName") = ""
                    newRow("CreditDebitTypes") = ""
                    newRow("CurrencyType") = GetCurr(ds2.Rows(i)("CloseCurrency").ToString())

                    ' No voucher activity matched, so the period columns are zero.
                    newRow("bqjfyb") = 0
                    newRow("bqjfbwb") = 0
                    newRow("bqdfyb") = 0
                    newRow("bqdfbwb") = 0

                    newRow("kmqmyb") = Val(ds2.Rows(i)("a1").ToString() - ds2.Rows(i)("a2").ToString())
                    newRow("kmqmbwb") = Val(ds2.Rows(i)("a3").ToString() - ds2.Rows(i)("a4").ToString())

                    ' The opening and end pairs get the same difference, with the side rule used
                    ' in the other summary passes.
                    If newRow("FinFeeTypeNo") = "1999999" Then
                        newRow("kmqqyb") = ds2.Rows(i)("a1").ToString() - ds2.Rows(i)("a2").ToString()
                        newRow("kmqqbwb") = Val(ds2.Rows(i)("a3").ToString() - ds2.Rows(i)("a4").ToString())
                        newRow("kmqmyb") = Val(ds2.Rows(i)("a1").ToString() - ds2.Rows(i)("a2").ToString())
                        newRow("kmqmbwb") = Val(ds2.Rows(i)("a3").ToString() - ds2.Rows(i)("a4").ToString())
                    Else
                        newRow("kmqqyb") = ds2.Rows(i)("a2").ToString() - ds2.Rows(i)("a1").ToString()
                        newRow("kmqqbwb") = Val(ds2.Rows(i)("a4").ToString() - ds2.Rows(i)("a3").ToString())
                        newRow("kmqmyb") = Val(ds2.Rows(i)("a2").ToString() - ds2.Rows(i)("a1").ToString())
                        newRow("kmqmbwb") = Val(ds2.Rows(i)("a4").ToString() - ds2.Rows(i)("a3").ToString())
                    End If

                    ' A single test on kmqmbwb flips all four amounts and sets both labels with
                    ' the summary mapping, under which "4999999" is "贷" either way.
                    If newRow("kmqmbwb") < 0 Then
                        newRow("kmqqyb") = 0 - newRow("kmqqyb")
                        newRow("kmqqbwb") = 0 - newRow("kmqqbwb")
                        newRow("kmqmyb") = 0 - newRow("kmqmyb")
                        newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitTypes") = "贷"
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitTypes") = "借"
                            newRow("CreditDebitType") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitTypes") = "借"
                            newRow("CreditDebitType") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitTypes") = "贷"
                            newRow("CreditDebitType") = "贷"

                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitTypes") = "借"
                            newRow("CreditDebitType") = "借"
                        End If
                    Else
                        If newRow("FinFeeTypeNo") = "1999999" Then
                            newRow("CreditDebitTypes") = "借"
                            newRow("CreditDebitType") = "借"
                        ElseIf newRow("FinFeeTypeNo") = "2999999" Then
                            newRow("CreditDebitTypes") = "贷"
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "3999999" Then
                            newRow("CreditDebitTypes") = "贷"
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "4999999" Then
                            newRow("CreditDebitTypes") = "贷"
                            newRow("CreditDebitType") = "贷"
                        ElseIf newRow("FinFeeTypeNo") = "5999999" Then
                            newRow("CreditDebitTypes") = "贷"
                            newRow("CreditDebitType") = "贷"
                        End If
                    End If
                    ye.Rows.Add(newRow)
                Next

            End If
        End If

        ' Sorts the prefix and summary rows by the string value of FinFeeTypeNo. Example: "1122"
        ' and "1999" both sort before "1999999", which sorts before any code starting with "2", so
        ' each summary row follows the numeric four-character codes sharing its first digit. Rows
        ' with equal codes, such as one prefix in two currencies, keep their insertion order.
        Dim eya = From t In ye
                Order By t.Field(Of String)("FinFeeTypeNo")
        Dim nye As DataTable
        ' Clone copies the schema only; ImportRow then copies each sorted row in order, so nye
        ' holds the sorted rows and ye is left as built.
        nye = ye.Clone
        eya.ToList.ForEach(
         Sub(t)
             nye.ImportRow(t)
         End Sub)

        ' Totals are added only when at least one row exists; otherwise the empty clone is
        ' returned.
        If nye.Rows.Count > 0 Then
            ' The currency totals query has no MTFinItem join, so it sums every close-detail row
            ' and every posted voucher line of a currency regardless of item.
            Dim sqlstr1 As String = "select  * from  ( select CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1" _
                    & ",sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail where 1=1 "
            sqlstr1 = sqlstr1 & qqsql
            sqlstr1 = sqlstr1 & " group by CloseCurrency)a right join (select CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,"
            sqlstr1 = sqlstr1 & "SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee ,finvoucher where  finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
            sqlstr1 = sqlstr1 & qmsql
            sqlstr1 = sqlstr1 & " group by CurrencyType)b on a.CloseCurrency=b.CurrencyType "
            ' The same three-pass split as above, keyed on currency alone.
            Dim ds3 As DataTable = G_objService.DB_ExecSelectSQLTable(sqlstr1 & "  where   a.CloseCurrency is not null", False)
            If Not ds3 Is Nothing Then
                If ds3.Rows.Count > 0 Then
                    For i As Integer = 0 To ds3.Rows.Count - 1
                        Dim newRow As DataRow = nye.NewRow()
                        ' Each total row's code is the currency label followed by "合计"; being
                        ' added after the sort, these rows stay at the end of the table.
                        newRow("FinFeeTypeNo") = GetCurr(ds3.Rows(i)("CurrencyType").ToString()) & "合计"
                        newRow("FeTypeNoName") = ""
                        newRow("CreditDebitType") = ""
                        newRow("CreditDebitTypes") = ""
                        newRow("CurrencyType") = GetCurr(ds3.Rows(i)("CurrencyType").ToString())
                        ' Format stores the value as text with two decimals, and the opening total
                        ' is always the CloseFinItemDRType 0 sum minus the rest, with no side
                        ' label. Example: a1 = 1200.5 and a2 = 200 give "1000.50".
                        newRow("kmqqyb") = Format(Val(ds3.Rows(i)("a1").ToString() - ds3.Rows(i)("a2").ToString()), "0.00")
                        newRow("kmqqbwb") = Format(Val(ds3.Rows(i)("a3").ToString() - ds3.Rows(i)("a4").ToString()), "0.00")
                        ' Here the opening flip tests kmqqyb. A negated value is stored from a
                        ' Double rather than through Format, so "-30.00" becomes "30".
                        If newRow("kmqqyb") < 0 Then
                            newRow("kmqqyb") = 0 - newRow("kmqqyb")
                            newRow("kmqqbwb") = 0 - newRow("kmqqbwb")
                        End If
                        ' Period totals are formatted but not otherwise adjusted.
                        newRow("bqjfyb") = Format(Val(ds3.Rows(i)("lastborrow").ToString()), "0.00")
                        newRow("bqjfbwb") = Format(Val(ds3.Rows(i)("borrow").ToString()), "0.00")
                        newRow("bqdfyb") = Format(Val(ds3.Rows(i)("lastloan").ToString()), "0.00")
                        newRow("bqdfbwb") = Format(Val(ds3.Rows(i)("loan").ToString()), "0.00")
                        ' End total = opening difference + lastborrow - lastloan for kmqmyb and +
                        ' borrow - loan for kmqmbwb, then flipped on the sign of kmqmbwb.
                        newRow("kmqmyb") = Format(Val(ds3.Rows(i)("a1").ToString() - ds3.Rows(i)("a2").ToString()) + Val(ds3.Rows(i)("lastborrow").ToString()) - Val(ds3.Rows(i)("lastloan").ToString()), "0.00")
                        newRow("kmqmbwb") = Format(Val(ds3.Rows(i)("a3").ToString() - ds3.Rows(i)("a4").ToString()) + Val(ds3.Rows(i)("borrow").ToString()) - Val(ds3.Rows(i)("loan").ToString()), "0.00")
                        If newRow("kmqmbwb") < 0 Then
                            newRow("kmqmyb") = 0 - newRow("kmqmyb")
                            newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                        End If
                        nye.Rows.Add(newRow)
                    Next
                End If
            End If

            ' Currencies with posted voucher lines but no close detail; their opening totals are
            ' "0.00".
            ds3 = G_objService.DB_ExecSelectSQLTable(sqlstr1 & "  where a.CloseCurrency is  null", False)
            If Not ds3 Is Nothing Then
                If ds3.Rows.Count > 0 Then
                    For i As Integer = 0 To ds3.Rows.Count - 1
                        Dim newRow As DataRow = nye.NewRow()
                        newRow("FinFeeTypeNo") = GetCurr(ds3.Rows(i)("CurrencyType").ToString()) & "合计"
                        newRow("FeTypeNoName") = ""
                        newRow("CreditDebitTypes") = ""
                        newRow("CreditDebitType") = ""
                        newRow("CurrencyType") = GetCurr(ds3.Rows(i)("CurrencyType").ToString())
                        newRow("kmqqyb") = Format(0, "0.00")
                        newRow("kmqqbwb") = Format(0, "0.00")
                        newRow("bqjfyb") = Format(Val(ds3.Rows(i)("lastborrow").ToString()), "0.00")
                        newRow("bqjfbwb") = Format(Val(ds3.Rows(i)("borrow").ToString()), "0.00")
                        newRow("bqdfyb") = Format(Val(ds3.Rows(i)("lastloan").ToString()), "0.00")
                        newRow("bqdfbwb") = Format(Val(ds3.Rows(i)("loan").ToString()), "0.00")
                        ' With no opening, the end total is the period net, debit minus credit.
                        newRow("kmqmyb") = Format(Val(ds3.Rows(i)("lastborrow").ToString()) - Val(ds3.Rows(i)("lastloan").ToString()), "0.00")
                        newRow("kmqmbwb") = Format(Val(ds3.Rows(i)("borrow").ToString()) - Val(ds3.Rows(i)("loan").ToString()), "0.00")
                        If newRow("kmqmbwb") < 0 Then
                            newRow("kmqmyb") = 0 - newRow("kmqmyb")
                            newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                        End If
                        nye.Rows.Add(newRow)
                    Next
                End If
            End If


            ' The left join keeps currencies that have close detail but no posted voucher lines.
            sqlstr1 = "select  * from  ( select CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1" _
                    & ",sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2,sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail where 1=1 "
            sqlstr1 = sqlstr1 & qqsql
            sqlstr1 = sqlstr1 & " group by CloseCurrency)a left join (select CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,"
            sqlstr1 = sqlstr1 & " SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,finvoucher where finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 "
            sqlstr1 = sqlstr1 & qmsql
            sqlstr1 = sqlstr1 & " group by CurrencyType)b on a.CloseCurrency=b.CurrencyType "
            ds3 = G_objService.DB_ExecSelectSQLTable(sqlstr1 & "    where  b.CurrencyType is  null", False)
            If Not ds3 Is Nothing Then
                If ds3.Rows.Count > 0 Then
                    For i As Integer = 0 To ds3.Rows.Count - 1
                        Dim newRow As DataRow = nye.NewRow()
                        ' The currency comes from a's CloseCurrency, since b's columns are NULL on
                        ' these rows.
                        newRow("FinFeeTypeNo") = GetCurr(ds3.Rows(i)("CloseCurrency").ToString()) & "合计"
                        newRow("FeTypeNoName") = ""
                        newRow("CreditDebitType") = ""
                        newRow("CreditDebitTypes") = ""
                        newRow("CurrencyType") = GetCurr(ds3.Rows(i)("CloseCurrency").ToString())
                        newRow("kmqqyb") = Format(Val(ds3.Rows(i)("a1").ToString() - ds3.Rows(i)("a2").ToString()), "0.00")
                        newRow("kmqqbwb") = Format(Val(ds3.Rows(i)("a3").ToString() - ds3.Rows(i)("a4").ToString()), "0.00")
                        newRow("bqjfyb") = Format(0, "0.00")
                        newRow("bqjfbwb") = Format(0, "0.00")
                        newRow("bqdfyb") = Format(0, "0.00")
                        newRow("bqdfbwb") = Format(0, "0.00")
                        ' No period activity, so the end total repeats the opening difference.
                        newRow("kmqmyb") = Format(Val(ds3.Rows(i)("a1").ToString() - ds3.Rows(i)("a2").ToString()), "0.00")
                        newRow("kmqmbwb") = Format(Val(ds3.Rows(i)("a3").ToString() - ds3.Rows(i)("a4").ToString()), "0.00")
                        ' One test on kmqmbwb flips all four amounts together.
                        If newRow("kmqmbwb") < 0 Then
                            newRow("kmqqyb") = 0 - newRow("kmqqyb")
                            newRow("kmqqbwb") = 0 - newRow("kmqqbwb")
                            newRow("kmqmyb") = 0 - newRow("kmqmyb")
                            newRow("kmqmbwb") = 0 - newRow("kmqmbwb")
                        End If
                        nye.Rows.Add(newRow)
                    Next
                End If
            End If
        End If


        ' Returns the sorted copy with totals; ye itself is not returned.
        Return nye

    End Function


End Class
