' Builds the rows of an account balance report as a DataTable of text columns. Each row is keyed
' by four-character account prefix, currency, and five dimension codes (cost center, object,
' department, section, user). It pairs opening amounts summed from FinMonthlyCloseDetail under the
' caller's qqsql filter with movements summed from FinVoucherFee lines whose voucher has VOverFlag
' = 1, filtered by qmsql. getYEFZ runs each pairing three ways (both sides present, movements
' only, opening only), so a key found on either side yields a row, and then adds subtotal rows per
' FinItemType and currency the same three ways. The detail and subtotal rows are sorted by
' FinFeeTypeNo and passed one by one to a readYEFZ instance, whose yeDt table then receives
' per-currency total rows and is returned. Both filter strings are spliced into the SQL text as
' they stand, so each must be empty or a fragment that begins with a connective such as and.
Imports CalvoBex

Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill


    ''' <summary>
    ''' 获取科目余额数据
    ''' </summary>
    Public Function getYEFZ(ByVal qqsql As String, ByVal qmsql As String) As DataTable
        ' yeDatarows gathers every detail and subtotal row before sorting; its columns are added
        ' without a type, so each one is a String column and every amount assigned below is stored
        ' as text.
        Dim yeDatarows As DataTable
        yeDatarows = New DataTable
        Dim readSingrid As DataRow
        ' Readys owns the table that is finally returned; its yeDt is filled only after yeDatarows
        ' has been sorted.
        Dim Readys As New readYEFZ
        ' This column list is the schema that Readys.yeDt later copies through Clone; every pass
        ' below fills all of these columns by name, so a column added here needs a value in each
        ' pass or it stays DBNull in those rows.
        yeDatarows.Columns.Add("FinFeeTypeNo")
        yeDatarows.Columns.Add("FeTypeNoName")
        yeDatarows.Columns.Add("CreditDebitType")
        yeDatarows.Columns.Add("CurrencyType")
        ' kmqqyb and kmqqbwb take opening amounts, the first from CloseInitOrgAmt sums and the
        ' second from CloseInitAmt sums; kmqmyb and kmqmbwb below take the matching closing
        ' figures.
        yeDatarows.Columns.Add("kmqqyb")
        yeDatarows.Columns.Add("kmqqbwb")
        ' bqjfyb and bqdfyb take lastborrow and lastloan, the FeeAmount sums for lines with
        ' CreditDebitType 0 and 1; bqjfbwb and bqdfbwb take borrow and loan, the VouDebitFee and
        ' VouCreditFee sums.
        yeDatarows.Columns.Add("bqjfyb")
        yeDatarows.Columns.Add("bqjfbwb")
        yeDatarows.Columns.Add("bqdfyb")
        yeDatarows.Columns.Add("bqdfbwb")
        ' CreditDebitType labels the opening columns and CreditDebitTypes the closing columns;
        ' both start as the account's own direction and each is flipped on its own when its
        ' balance turns negative.
        yeDatarows.Columns.Add("CreditDebitTypes")
        yeDatarows.Columns.Add("kmqmyb")
        yeDatarows.Columns.Add("kmqmbwb")
        ' The five name columns receive display names looked up from the dimension master tables;
        ' the codes themselves serve only as join keys in the SQL.
        yeDatarows.Columns.Add("PROFITCENTERNAMEC")
        yeDatarows.Columns.Add("OBJECTNAMEC")
        yeDatarows.Columns.Add("DEPARTMENTNAMEC")
        yeDatarows.Columns.Add("SECTIONNAMEC")
        yeDatarows.Columns.Add("EMPLOYEENAMEC")
        yeDatarows.Columns.Add("FinItemProjectType")
        Dim strSql As String = ""

        ' Subquery a sums opening amounts per account prefix (left 4 characters), currency and
        ' dimension codes, splitting each by CloseFinItemDRType: a11 and a33 hold rows typed 0,
        ' a22 and a44 the rest. Subquery b sums voucher lines. The right join keeps every b group
        ' and matches a on prefix, currency and all five dimension codes; the where clause added
        ' at execution decides which side must be present.
        strSql = "select * from ( select left(CloseFinItem,4) a1,MTFinItem.FinItemCDType CloseFinItemDRTypes," &
             " CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22," &
             " sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2," &
             " sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4,sum(CloseFinAmt)a5,CloseCostCenter,CloseObject,CloseDepartment,CloseSession,CloseUser,FinItemProjectFlag," &
             " VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC " &
             " from  FinMonthlyCloseDetail  left  join MTFinItem on  left(CloseFinItem,4) = FinItemNo  left join  MTPROFITCENTER AS VOUCOSTCENTERNO  on  FinMonthlyCloseDetail.CloseCostCenter = VOUCOSTCENTERNO.PROFITCENTERNO" &
             " left join MTOBJECT AS VOUOBJECTNO on  FinMonthlyCloseDetail.CloseObject = VOUOBJECTNO.OBJECTNO" &
             " left join MTDEPARTMENT AS VOUDEPARTMENTNO on  FinMonthlyCloseDetail.CloseDepartment=VOUDEPARTMENTNO.DEPARTMENTNO " &
             " left join  MTSECTION AS VOUSESSIONNO on FinMonthlyCloseDetail.CloseSession = VOUSESSIONNO.SECTIONNO" &
             " left join MTEMPLOYEE AS VOUUSERNO on FinMonthlyCloseDetail.CloseUser = VOUUSERNO.EMPLOYEENO  where   1=1 " & qqsql &
             " group by left(CloseFinItem,4),FinItemCDType,CloseCurrency,CloseCostCenter,CloseObject,CloseDepartment,CloseSession," &
             " CloseUser,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )a " &
             " right join (select left(FinFeeTypeNo,4) b1, MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow," &
             " SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow ,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag," &
             " VOUCOSTCENTERNO.PROFITCENTERNAMEC prname,VOUOBJECTNO.OBJECTNAMEC pbjname,VOUDEPARTMENTNO.DEPARTMENTNAMEC depname,VOUSESSIONNO.SECTIONNAMEC sessionname,VOUUSERNO.EMPLOYEENAMEC  empname  " &
             " from    FinVoucherFee  left join  MTFinItem on left(FinFeeTypeNo,4) = FinItemNo  left join  finvoucher on finvoucherfee.voucherid =finvoucher.voucherid " &
             " left  join  MTPROFITCENTER AS VOUCOSTCENTERNO on  FINVOUCHERFEE.VOUCOSTCENTERNO = VOUCOSTCENTERNO.PROFITCENTERNO " &
             " left join MTOBJECT AS VOUOBJECTNO on  FINVOUCHERFEE.VOUOBJECTNO = VOUOBJECTNO.OBJECTNO" &
             " left join MTDEPARTMENT AS VOUDEPARTMENTNO on FINVOUCHERFEE.VOUDEPARTMENTNO = VOUDEPARTMENTNO.DEPARTMENTNO " &
             " left join MTSECTION AS VOUSESSIONNO on   FINVOUCHERFEE.VOUSESSIONNO = VOUSESSIONNO.SECTIONNO" &
             " left join MTEMPLOYEE AS VOUUSERNO on FINVOUCHERFEE.VOUUSERNO = VOUUSERNO.EMPLOYEENO  " &
             " where  finvoucher.VOverFlag =1  " & qmsql &
             " group by left(FinFeeTypeNo,4),CurrencyType,FinItemCDType,MTFinItem.FinItemNameC,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )b " &
             " on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType and a.CloseCostCenter=b.VouCostCenterNo  and a.CloseDepartment=b.VouDepartmentNo and a.CloseSession =b.VouSessionNo and a.CloseUser =b.VouUserNo  and a.CloseObject =b.VouObjectNo"
        ' Pass 1: a.a1 is not null keeps only keys that have both opening and movement data, so
        ' the a and b values used below come from real groups.
        Dim yeDt As DataTable = G_objService.DB_ExecSelectSQLTable(strSql & "  where a.a1 is not null", False)
        '取出已经是匹配科目
        If Not yeDt Is Nothing Then
            ' A Nothing or empty result simply adds no rows for this pass; the same guard is
            ' repeated for every query.
            If yeDt.Rows.Count > 0 Then
                For ll_j As Integer = 0 To yeDt.Rows.Count - 1
                    readSingrid = yeDatarows.NewRow
                    ' Account code and name come from b; namec is MTFinItem.FinItemNameC looked up
                    ' by the four-character prefix.
                    readSingrid("FinFeeTypeNo") = yeDt.Rows(ll_j).Item("b1").ToString
                    readSingrid("FeTypeNoName") = yeDt.Rows(ll_j).Item("namec").ToString
                    ' Both labels start from the account's direction in MTFinItem, passed through
                    ' Getcdt. The CInt conversion requires that value to be present: a prefix with
                    ' no MTFinItem row gives an empty string, which CInt cannot convert.
                    readSingrid("CreditDebitType") = Getcdt(CInt(yeDt.Rows(ll_j).Item("CloseFinItemDRTypes").ToString))
                    readSingrid("CreditDebitTypes") = Getcdt(CInt(yeDt.Rows(ll_j).Item("CloseFinItemDRTypes").ToString))
                    ' CurrencyType stores GetCurr's result for the numeric code, not the code
                    ' itself.
                    readSingrid("CurrencyType") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CurrencyType").ToString))
                    ' Opening balance is taken in the account's own direction. For a 借 account it
                    ' is the type-0 sums minus the rest (a11 − a22, a33 − a44); otherwise it is
                    ' the reverse, so a normal balance comes out positive.
                    If readSingrid("CreditDebitType") = "借" Then
                        readSingrid("kmqqyb") = CDbl(yeDt.Rows(ll_j).Item("a11").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a22").ToString())
                        readSingrid("kmqqbwb") = CDbl(yeDt.Rows(ll_j).Item("a33").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a44").ToString())
                    Else
                        readSingrid("kmqqyb") = CDbl(yeDt.Rows(ll_j).Item("a22").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a11").ToString())
                        readSingrid("kmqqbwb") = CDbl(yeDt.Rows(ll_j).Item("a44").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a33").ToString())
                    End If
                    ' Only the CloseInitAmt-based value decides the sign; if it is negative, both
                    ' opening figures are negated and the opening label flips. Example: a 借
                    ' account with a33 = 500 and a44 = 800 gives −300, stored as 300 with
                    ' CreditDebitType 贷. The comparison and negation act on the String column
                    ' through late-bound conversion.
                    If readSingrid("kmqqbwb") < 0 Then
                        readSingrid("kmqqyb") = 0 - readSingrid("kmqqyb")
                        readSingrid("kmqqbwb") = 0 - readSingrid("kmqqbwb")
                        ' The new label is chosen from the account direction in the query result
                        ' rather than from the row's current label.
                        If Getcdt(CInt(yeDt.Rows(ll_j).Item("CreditDebitTypes").ToString)) = "借" Then
                            readSingrid("CreditDebitType") = "贷"
                        Else
                            readSingrid("CreditDebitType") = "借"
                        End If
                    End If
                    ' Movement columns copy the summed values as text exactly as returned; a NULL
                    ' sum arrives here as an empty string.
                    readSingrid("bqjfyb") = yeDt.Rows(ll_j).Item("lastborrow").ToString
                    readSingrid("bqjfbwb") = yeDt.Rows(ll_j).Item("borrow").ToString
                    readSingrid("bqdfyb") = yeDt.Rows(ll_j).Item("lastloan").ToString
                    readSingrid("bqdfbwb") = yeDt.Rows(ll_j).Item("loan").ToString
                    ' Closing balance = opening in the account's direction + debit movement −
                    ' credit movement, computed separately for the FeeAmount sums and for the
                    ' VouDebitFee/VouCreditFee sums. It starts again from the raw a-differences,
                    ' so the opening flip above has no effect on it, and Val treats an empty
                    ' movement string as 0.
                    If Getcdt(CInt(yeDt.Rows(ll_j).Item("CreditDebitTypes").ToString)) = "借" Then
                        readSingrid("kmqmyb") = Val(CDbl(yeDt.Rows(ll_j).Item("a11").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a22").ToString())) + Val(yeDt.Rows(ll_j).Item("lastborrow").ToString) - Val(yeDt.Rows(ll_j).Item("lastloan").ToString)
                        readSingrid("kmqmbwb") = Val(CDbl(yeDt.Rows(ll_j).Item("a33").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a44").ToString())) + Val(yeDt.Rows(ll_j).Item("borrow").ToString) - Val(yeDt.Rows(ll_j).Item("loan").ToString)
                        ' Example for a 借 account: a33 − a44 = 300, borrow 200 and loan 700 give
                        ' 300 + 200 − 700 = −200. Both closing figures are negated, the row stores
                        ' 200, and CreditDebitTypes alone switches to 贷 while CreditDebitType
                        ' keeps the opening label.
                        If readSingrid("kmqmbwb") < 0 Then
                            readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                            readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                            readSingrid("CreditDebitTypes") = "贷"
                        End If
                    Else
                        ' Mirror case for accounts whose direction is not 借: credit-side sums
                        ' count up and debit-side sums count down, and a negative
                        ' VouCreditFee-based result switches the closing label to 借.
                        readSingrid("kmqmyb") = Val(CDbl(yeDt.Rows(ll_j).Item("a22").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a11").ToString())) + Val(yeDt.Rows(ll_j).Item("lastloan").ToString) - Val(yeDt.Rows(ll_j).Item("lastborrow").ToString)
                        readSingrid("kmqmbwb") = Val(CDbl(yeDt.Rows(ll_j).Item("a44").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a33").ToString())) + Val(yeDt.Rows(ll_j).Item("loan").ToString) - Val(yeDt.Rows(ll_j).Item("borrow").ToString)
                        If readSingrid("kmqmbwb") < 0 Then
                            readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                            readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                            readSingrid("CreditDebitTypes") = "借"
                        End If
                    End If
                    ' In pass 1 the dimension names come from subquery a's unaliased name columns,
                    ' which are filled because a matched.
                    readSingrid("PROFITCENTERNAMEC") = yeDt.Rows(ll_j).Item("PROFITCENTERNAMEC").ToString
                    readSingrid("OBJECTNAMEC") = yeDt.Rows(ll_j).Item("OBJECTNAMEC").ToString
                    readSingrid("DEPARTMENTNAMEC") = yeDt.Rows(ll_j).Item("DEPARTMENTNAMEC").ToString
                    readSingrid("SECTIONNAMEC") = yeDt.Rows(ll_j).Item("SECTIONNAMEC").ToString
                    readSingrid("EMPLOYEENAMEC") = yeDt.Rows(ll_j).Item("EMPLOYEENAMEC").ToString
                    readSingrid("FinItemProjectType") = yeDt.Rows(ll_j).Item("FinItemProjectFlag").ToString
                    yeDatarows.Rows.Add(readSingrid)
                Next
            End If
        End If
        ' Pass 2 rebuilds the identical query text. It must stay the same as the text above so
        ' that the is-not-null and is-null filters split one result set into non-overlapping
        ' parts.
        strSql = "select * from ( select left(CloseFinItem,4) a1,MTFinItem.FinItemCDType CloseFinItemDRTypes," &
             " CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22," &
             " sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2," &
             " sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4,sum(CloseFinAmt)a5,CloseCostCenter,CloseObject,CloseDepartment,CloseSession,CloseUser,FinItemProjectFlag," &
             " VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC " &
             " from  FinMonthlyCloseDetail  left  join MTFinItem on  left(CloseFinItem,4) = FinItemNo  left join  MTPROFITCENTER AS VOUCOSTCENTERNO  on  FinMonthlyCloseDetail.CloseCostCenter = VOUCOSTCENTERNO.PROFITCENTERNO" &
             " left join MTOBJECT AS VOUOBJECTNO on  FinMonthlyCloseDetail.CloseObject = VOUOBJECTNO.OBJECTNO" &
             " left join MTDEPARTMENT AS VOUDEPARTMENTNO on  FinMonthlyCloseDetail.CloseDepartment=VOUDEPARTMENTNO.DEPARTMENTNO " &
             " left join  MTSECTION AS VOUSESSIONNO on FinMonthlyCloseDetail.CloseSession = VOUSESSIONNO.SECTIONNO" &
             " left join MTEMPLOYEE AS VOUUSERNO on FinMonthlyCloseDetail.CloseUser = VOUUSERNO.EMPLOYEENO  where   1=1 " & qqsql &
             " group by left(CloseFinItem,4),FinItemCDType,CloseCurrency,CloseCostCenter,CloseObject,CloseDepartment,CloseSession," &
             " CloseUser,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )a " &
             " right join (select left(FinFeeTypeNo,4) b1, MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow," &
             " SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow ,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag," &
             " VOUCOSTCENTERNO.PROFITCENTERNAMEC prname,VOUOBJECTNO.OBJECTNAMEC pbjname,VOUDEPARTMENTNO.DEPARTMENTNAMEC depname,VOUSESSIONNO.SECTIONNAMEC sessionname,VOUUSERNO.EMPLOYEENAMEC  empname  " &
             " from    FinVoucherFee  left join  MTFinItem on left(FinFeeTypeNo,4) = FinItemNo  left join  finvoucher on finvoucherfee.voucherid =finvoucher.voucherid " &
             " left  join  MTPROFITCENTER AS VOUCOSTCENTERNO on  FINVOUCHERFEE.VOUCOSTCENTERNO = VOUCOSTCENTERNO.PROFITCENTERNO " &
             " left join MTOBJECT AS VOUOBJECTNO on  FINVOUCHERFEE.VOUOBJECTNO = VOUOBJECTNO.OBJECTNO" &
             " left join MTDEPARTMENT AS VOUDEPARTMENTNO on FINVOUCHERFEE.VOUDEPARTMENTNO = VOUDEPARTMENTNO.DEPARTMENTNO " &
             " left join MTSECTION AS VOUSESSIONNO on   FINVOUCHERFEE.VOUSESSIONNO = VOUSESSIONNO.SECTIONNO" &
             " left join MTEMPLOYEE AS VOUUSERNO on FINVOUCHERFEE.VOUUSERNO = VOUUSERNO.EMPLOYEENO  " &
             " where  finvoucher.VOverFlag =1  " & qmsql &
             " group by left(FinFeeTypeNo,4),CurrencyType,FinItemCDType,MTFinItem.FinItemNameC,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )b " &
             " on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType and a.CloseCostCenter=b.VouCostCenterNo  and a.CloseDepartment=b.VouDepartmentNo and a.CloseSession =b.VouSessionNo and a.CloseUser =b.VouUserNo  and a.CloseObject =b.VouObjectNo"
        ' a.a1 is null keeps voucher groups that have no opening row for their key, so the opening
        ' columns are set to 0 and every other value comes from b.
        yeDt = G_objService.DB_ExecSelectSQLTable(strSql & "  where a.a1 is null", False)
        If Not yeDt Is Nothing Then
            If yeDt.Rows.Count > 0 Then
                For ll_j As Integer = 0 To yeDt.Rows.Count - 1
                    readSingrid = yeDatarows.NewRow
                    readSingrid("FinFeeTypeNo") = yeDt.Rows(ll_j).Item("b1").ToString
                    readSingrid("FeTypeNoName") = yeDt.Rows(ll_j).Item("namec").ToString
                    ' The direction comes from b's CreditDebitTypes because a's
                    ' CloseFinItemDRTypes is NULL on these rows.
                    readSingrid("CreditDebitType") = Getcdt(CInt(yeDt.Rows(ll_j).Item("CreditDebitTypes").ToString))
                    readSingrid("CreditDebitTypes") = Getcdt(CInt(yeDt.Rows(ll_j).Item("CreditDebitTypes").ToString))
                    readSingrid("CurrencyType") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CurrencyType").ToString))
                    ' The opening is stored as 0, and CreditDebitType is never flipped in this
                    ' pass because there is no opening amount that could be negative.
                    readSingrid("kmqqyb") = 0
                    readSingrid("kmqqbwb") = 0
                    readSingrid("bqjfyb") = yeDt.Rows(ll_j).Item("lastborrow").ToString
                    readSingrid("bqjfbwb") = yeDt.Rows(ll_j).Item("borrow").ToString
                    readSingrid("bqdfyb") = yeDt.Rows(ll_j).Item("lastloan").ToString
                    readSingrid("bqdfbwb") = yeDt.Rows(ll_j).Item("loan").ToString
                    ' The closing balance is just the net movement in the account's direction.
                    ' Example for a 借 account: lastloan 50, loan 50 and no debits give −50 on both
                    ' sides, stored as 50 with CreditDebitTypes 贷.
                    If Getcdt(CInt(yeDt.Rows(ll_j).Item("CreditDebitTypes").ToString)) = "借" Then
                        readSingrid("kmqmyb") = Val(yeDt.Rows(ll_j).Item("lastborrow").ToString) - Val(yeDt.Rows(ll_j).Item("lastloan").ToString)
                        readSingrid("kmqmbwb") = Val(yeDt.Rows(ll_j).Item("borrow").ToString) - Val(yeDt.Rows(ll_j).Item("loan").ToString)
                        If readSingrid("kmqmbwb") < 0 Then
                            readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                            readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                            readSingrid("CreditDebitTypes") = "贷"
                        End If
                    Else
                        ' For other accounts it is credits minus debits, and the label switches to
                        ' 借 when the VouCreditFee-based result is negative.
                        readSingrid("kmqmyb") = Val(yeDt.Rows(ll_j).Item("lastloan").ToString) - Val(yeDt.Rows(ll_j).Item("lastborrow").ToString)
                        readSingrid("kmqmbwb") = Val(yeDt.Rows(ll_j).Item("loan").ToString) - Val(yeDt.Rows(ll_j).Item("borrow").ToString)
                        If readSingrid("kmqmbwb") < 0 Then
                            readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                            readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                            readSingrid("CreditDebitTypes") = "借"
                        End If
                    End If
                    ' Names come from b's aliased columns (prname, pbjname, depname, sessionname,
                    ' empname) because a's name columns are NULL here.
                    readSingrid("PROFITCENTERNAMEC") = yeDt.Rows(ll_j).Item("prname").ToString
                    readSingrid("OBJECTNAMEC") = yeDt.Rows(ll_j).Item("pbjname").ToString
                    readSingrid("DEPARTMENTNAMEC") = yeDt.Rows(ll_j).Item("depname").ToString
                    readSingrid("SECTIONNAMEC") = yeDt.Rows(ll_j).Item("sessionname").ToString
                    readSingrid("EMPLOYEENAMEC") = yeDt.Rows(ll_j).Item("empname").ToString
                    readSingrid("FinItemProjectType") = yeDt.Rows(ll_j).Item("FinItemProjectFlag").ToString
                    yeDatarows.Rows.Add(readSingrid)
                Next
            End If
        End If
        ' Pass 3 uses the mirror left join, which keeps every a group, plus one more join of
        ' mtfinitem on a.a1 that supplies the account name when b is missing.
        strSql = "select * from ( select left(CloseFinItem,4) a1,MTFinItem.FinItemCDType CloseFinItemDRTypes," &
             " CloseCurrency,sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a11,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a22," &
             " sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a33,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a44,sum(CloseInitOrgAmt)a2," &
             " sum(CloseInitAmt)a3,sum(CloseFinOrgAmt)a4,sum(CloseFinAmt)a5,CloseCostCenter,CloseObject,CloseDepartment,CloseSession,CloseUser,FinItemProjectFlag," &
             " VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC " &
             " from  FinMonthlyCloseDetail  left  join MTFinItem on  left(CloseFinItem,4) = FinItemNo  left join  MTPROFITCENTER AS VOUCOSTCENTERNO  on  FinMonthlyCloseDetail.CloseCostCenter = VOUCOSTCENTERNO.PROFITCENTERNO" &
             " left join MTOBJECT AS VOUOBJECTNO on  FinMonthlyCloseDetail.CloseObject = VOUOBJECTNO.OBJECTNO" &
             " left join MTDEPARTMENT AS VOUDEPARTMENTNO on  FinMonthlyCloseDetail.CloseDepartment=VOUDEPARTMENTNO.DEPARTMENTNO " &
             " left join  MTSECTION AS VOUSESSIONNO on FinMonthlyCloseDetail.CloseSession = VOUSESSIONNO.SECTIONNO" &
             " left join MTEMPLOYEE AS VOUUSERNO on FinMonthlyCloseDetail.CloseUser = VOUUSERNO.EMPLOYEENO  where   1=1 " & qqsql &
             " group by left(CloseFinItem,4),FinItemCDType,CloseCurrency,CloseCostCenter,CloseObject,CloseDepartment,CloseSession," &
             " CloseUser,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )a " &
             " left join (select left(FinFeeTypeNo,4) b1, MTFinItem.FinItemNameC namec,MTFinItem.FinItemCDType  CreditDebitTypes,CurrencyType,SUM(VouDebitFee) borrow," &
             " SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow ,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag," &
             " VOUCOSTCENTERNO.PROFITCENTERNAMEC prname,VOUOBJECTNO.OBJECTNAMEC pbjname,VOUDEPARTMENTNO.DEPARTMENTNAMEC depname,VOUSESSIONNO.SECTIONNAMEC sessionname,VOUUSERNO.EMPLOYEENAMEC  empname  " &
             " from    FinVoucherFee  left join  MTFinItem on left(FinFeeTypeNo,4) = FinItemNo  left join  finvoucher on finvoucherfee.voucherid =finvoucher.voucherid " &
             " left  join  MTPROFITCENTER AS VOUCOSTCENTERNO on  FINVOUCHERFEE.VOUCOSTCENTERNO = VOUCOSTCENTERNO.PROFITCENTERNO " &
             " left join MTOBJECT AS VOUOBJECTNO on  FINVOUCHERFEE.VOUOBJECTNO = VOUOBJECTNO.OBJECTNO" &
             " left join MTDEPARTMENT AS VOUDEPARTMENTNO on FINVOUCHERFEE.VOUDEPARTMENTNO = VOUDEPARTMENTNO.DEPARTMENTNO" &
             " left join MTSECTION AS VOUSESSIONNO on   FINVOUCHERFEE.VOUSESSIONNO = VOUSESSIONNO.SECTIONNO" &
             " left join MTEMPLOYEE AS VOUUSERNO on FINVOUCHERFEE.VOUUSERNO = VOUUSERNO.EMPLOYEENO  " &
             " where  finvoucher.VOverFlag =1  " & qmsql &
             " group by left(FinFeeTypeNo,4),CurrencyType,FinItemCDType,MTFinItem.FinItemNameC,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectFlag,VOUCOSTCENTERNO.PROFITCENTERNAMEC,VOUOBJECTNO.OBJECTNAMEC,VOUDEPARTMENTNO.DEPARTMENTNAMEC,VOUSESSIONNO.SECTIONNAMEC,VOUUSERNO.EMPLOYEENAMEC )b " &
             " on a.a1=b.b1 and a.CloseCurrency=b.CurrencyType and a.CloseCostCenter=b.VouCostCenterNo  and a.CloseDepartment=b.VouDepartmentNo and a.CloseSession =b.VouSessionNo and a.CloseUser =b.VouUserNo  and a.CloseObject =b.VouObjectNo left join  mtfinitem on MTFinItem.FinItemNo=a.a1"
        ' b.b1 is null keeps opening groups with no voucher movement for their key; movements are
        ' 0 and closing equals opening.
        yeDt = G_objService.DB_ExecSelectSQLTable(strSql & "  where b.b1 is null", False)
        If Not yeDt Is Nothing Then
            If yeDt.Rows.Count > 0 Then
                For ll_j As Integer = 0 To yeDt.Rows.Count - 1
                    readSingrid = yeDatarows.NewRow
                    ' The account code comes from a.a1. The name comes from the extra mtfinitem
                    ' join: DataRow lookup by name falls back to a case-insensitive match, so
                    ' finitemNameC finds FinItemNameC.
                    readSingrid("FinFeeTypeNo") = yeDt.Rows(ll_j).Item("a1").ToString
                    readSingrid("FeTypeNoName") = yeDt.Rows(ll_j).Item("finitemNameC").ToString
                    readSingrid("CreditDebitType") = Getcdt(CInt(yeDt.Rows(ll_j).Item("CloseFinItemDRTypes").ToString))
                    readSingrid("CreditDebitTypes") = Getcdt(CInt(yeDt.Rows(ll_j).Item("CloseFinItemDRTypes").ToString))
                    ' The currency comes from a's CloseCurrency because b.CurrencyType is NULL on
                    ' these rows.
                    readSingrid("CurrencyType") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CloseCurrency").ToString))
                    ' Opening and closing are set to the same net figure: a11 − a22 and a33 − a44
                    ' for a 借 account, or the reverse otherwise.
                    If readSingrid("CreditDebitType") = "借" Then
                        readSingrid("kmqqyb") = CDbl(yeDt.Rows(ll_j).Item("a11").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a22").ToString())
                        readSingrid("kmqqbwb") = CDbl(yeDt.Rows(ll_j).Item("a33").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a44").ToString())
                        readSingrid("kmqmyb") = CDbl(yeDt.Rows(ll_j).Item("a11").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a22").ToString())
                        readSingrid("kmqmbwb") = CDbl(yeDt.Rows(ll_j).Item("a33").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a44").ToString())
                    Else
                        readSingrid("kmqqyb") = CDbl(yeDt.Rows(ll_j).Item("a22").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a11").ToString())
                        readSingrid("kmqqbwb") = CDbl(yeDt.Rows(ll_j).Item("a44").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a33").ToString())
                        readSingrid("kmqmyb") = CDbl(yeDt.Rows(ll_j).Item("a22").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a11").ToString())
                        readSingrid("kmqmbwb") = CDbl(yeDt.Rows(ll_j).Item("a44").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a33").ToString())
                    End If
                    readSingrid("bqjfyb") = 0
                    readSingrid("bqjfbwb") = 0
                    readSingrid("bqdfyb") = 0
                    readSingrid("bqdfbwb") = 0
                    ' Since closing equals opening, one sign test on the CloseInitAmt-based
                    ' opening negates all four amounts and flips both labels together, keeping
                    ' them consistent.
                    If readSingrid("kmqqbwb") < 0 Then
                        readSingrid("kmqqyb") = 0 - readSingrid("kmqqyb")
                        readSingrid("kmqqbwb") = 0 - readSingrid("kmqqbwb")
                        readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                        readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                        If readSingrid("CreditDebitTypes") = "借" Then
                            readSingrid("CreditDebitType") = "贷"
                            readSingrid("CreditDebitTypes") = "贷"
                        Else
                            readSingrid("CreditDebitType") = "借"
                            readSingrid("CreditDebitTypes") = "借"
                        End If
                    End If
                    ' In this pass the names come from a's columns, since b is absent.
                    readSingrid("PROFITCENTERNAMEC") = yeDt.Rows(ll_j).Item("PROFITCENTERNAMEC").ToString
                    readSingrid("OBJECTNAMEC") = yeDt.Rows(ll_j).Item("OBJECTNAMEC").ToString
                    readSingrid("DEPARTMENTNAMEC") = yeDt.Rows(ll_j).Item("DEPARTMENTNAMEC").ToString
                    readSingrid("SECTIONNAMEC") = yeDt.Rows(ll_j).Item("SECTIONNAMEC").ToString
                    readSingrid("EMPLOYEENAMEC") = yeDt.Rows(ll_j).Item("EMPLOYEENAMEC").ToString
                    readSingrid("FinItemProjectType") = yeDt.Rows(ll_j).Item("FinItemProjectFlag").ToString

                    yeDatarows.Rows.Add(readSingrid)
                Next
            End If
        End If
        '汇总期初期朱只关联到类型**************************************
        strSql = "select (case b.FinItemType when 0 then 1999999 when 1 then 2999999  when 2 then 3999999  when 3 then 4999999 else 5999999 end) typeNo,* from (select FinItemType,CloseCurrency," &
             "sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2," +
             "sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4 from " &
             "FinMonthlyCloseDetail,MTFinItem where CloseFinItem =FinItemNo  " & qqsql &
             "group by FinItemType,CloseCurrency)a right join (select FinItemType,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ," &
             " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee ,MTFinItem ,finvoucher where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 " & qmsql &
             " group by FinItemType,CurrencyType)b on a.FinItemType=b.FinItemType  and a.CloseCurrency=b.CurrencyType"
        ' Subtotals per FinItemType and currency, with full CloseFinItem and FinFeeTypeNo matched
        ' to FinItemNo through inner joins. typeNo is taken from b.FinItemType because b is the
        ' preserved side: 0→1999999, 1→2999999, 2→3999999, 3→4999999, anything else →5999999.
        ' qqsql is followed directly by group by, so a non-empty qqsql must end in whitespace.
        ' This first run keeps types present on both sides.
        yeDt = G_objService.DB_ExecSelectSQLTable(strSql & "  where a.FinItemType is not null", False)
        If Not yeDt Is Nothing Then
            If yeDt.Rows.Count > 0 Then
                For ll_j As Integer = 0 To yeDt.Rows.Count - 1
                    readSingrid = yeDatarows.NewRow
                    ' typeNo, converted to text, becomes FinFeeTypeNo, so the string sort places
                    ' each subtotal after the detail codes that share its leading digit: for
                    ' example 1122 < 1999999 < 2202.
                    readSingrid("FinFeeTypeNo") = yeDt.Rows(ll_j).Item("typeNo").ToString
                    readSingrid("FeTypeNoName") = ""
                    ' Subtotal rows carry no name, direction labels or dimension names.
                    readSingrid("CreditDebitType") = ""
                    readSingrid("CreditDebitTypes") = ""
                    readSingrid("CurrencyType") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CurrencyType").ToString))
                    ' The subtotal opening is type-0 sums minus the rest, with no account
                    ' direction applied. A negative CloseInitAmt-based value is negated, and no
                    ' label records which side it was on.
                    readSingrid("kmqqyb") = CDbl(yeDt.Rows(ll_j).Item("a1").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a2").ToString())
                    readSingrid("kmqqbwb") = CDbl(yeDt.Rows(ll_j).Item("a3").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a4").ToString())
                    If readSingrid("kmqqbwb") < 0 Then
                        readSingrid("kmqqyb") = 0 - readSingrid("kmqqyb")
                        readSingrid("kmqqbwb") = 0 - readSingrid("kmqqbwb")
                    End If

                    readSingrid("bqjfyb") = yeDt.Rows(ll_j).Item("lastborrow").ToString
                    readSingrid("bqjfbwb") = yeDt.Rows(ll_j).Item("borrow").ToString
                    readSingrid("bqdfyb") = yeDt.Rows(ll_j).Item("lastloan").ToString
                    readSingrid("bqdfbwb") = yeDt.Rows(ll_j).Item("loan").ToString
                    ' Closing = the raw opening difference + borrow/lastborrow − loan/lastloan,
                    ' then negated if the VouDebitFee-side figure is below zero. Example: a3 − a4
                    ' = −100, borrow 30 and loan 0 give −70, stored as 70.
                    readSingrid("kmqmyb") = Val(CDbl(yeDt.Rows(ll_j).Item("a1").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a2").ToString())) + Val(yeDt.Rows(ll_j).Item("lastborrow").ToString) - Val(yeDt.Rows(ll_j).Item("lastloan").ToString)
                    readSingrid("kmqmbwb") = Val(CDbl(yeDt.Rows(ll_j).Item("a3").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a4").ToString())) + Val(yeDt.Rows(ll_j).Item("borrow").ToString) - Val(yeDt.Rows(ll_j).Item("loan").ToString)
                    If readSingrid("kmqmbwb") < 0 Then
                        readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                        readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                    End If
                    readSingrid("PROFITCENTERNAMEC") = ""
                    readSingrid("OBJECTNAMEC") = ""
                    readSingrid("DEPARTMENTNAMEC") = ""
                    readSingrid("SECTIONNAMEC") = ""
                    readSingrid("EMPLOYEENAMEC") = ""
                    readSingrid("FinItemProjectType") = ""
                    yeDatarows.Rows.Add(readSingrid)
                Next
            End If
        End If
        ' The same query now keeps types and currencies that have movements but no opening rows;
        ' typeNo still resolves from b, opening is 0 and closing is the net movement.
        yeDt = G_objService.DB_ExecSelectSQLTable(strSql & "  where a.FinItemType is  null", False)
        If Not yeDt Is Nothing Then
            If yeDt.Rows.Count > 0 Then
                For ll_j As Integer = 0 To yeDt.Rows.Count - 1
                    readSingrid = yeDatarows.NewRow
                    readSingrid("FinFeeTypeNo") = yeDt.Rows(ll_j).Item("typeNo").ToString
                    readSingrid("FeTypeNoName") = ""
                    readSingrid("CreditDebitType") = ""
                    readSingrid("CreditDebitTypes") = ""
                    readSingrid("CurrencyType") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CurrencyType").ToString))
                    readSingrid("kmqqyb") = 0
                    readSingrid("kmqqbwb") = 0
                    readSingrid("bqjfyb") = yeDt.Rows(ll_j).Item("lastborrow").ToString
                    readSingrid("bqjfbwb") = yeDt.Rows(ll_j).Item("borrow").ToString
                    readSingrid("bqdfyb") = yeDt.Rows(ll_j).Item("lastloan").ToString
                    readSingrid("bqdfbwb") = yeDt.Rows(ll_j).Item("loan").ToString
                    ' Closing is debits minus credits on both sides, negated together when the
                    ' VouDebitFee-based figure is negative.
                    readSingrid("kmqmyb") = Val(yeDt.Rows(ll_j).Item("lastborrow").ToString) - Val(yeDt.Rows(ll_j).Item("lastloan").ToString)
                    readSingrid("kmqmbwb") = Val(yeDt.Rows(ll_j).Item("borrow").ToString) - Val(yeDt.Rows(ll_j).Item("loan").ToString)
                    If readSingrid("kmqmbwb") < 0 Then
                        readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                        readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                    End If
                    readSingrid("PROFITCENTERNAMEC") = ""
                    readSingrid("OBJECTNAMEC") = ""
                    readSingrid("DEPARTMENTNAMEC") = ""
                    readSingrid("SECTIONNAMEC") = ""
                    readSingrid("EMPLOYEENAMEC") = ""
                    readSingrid("FinItemProjectType") = ""
                    yeDatarows.Rows.Add(readSingrid)
                Next
            End If
        End If
        ' Mirror left join that keeps opening groups. typeNo now reads a.FinItemType because b is
        ' NULL on the rows kept; the codes are string literals here, which makes no difference
        ' once ToString runs.
        strSql = "select (case a.FinItemType when 0 then '1999999' when 1 then '2999999'  when 2 then '3999999'  when 3 then '4999999' else '5999999' end) typeNo,* from (select FinItemType,CloseCurrency," &
         "sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2," +
         "sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from " &
         "FinMonthlyCloseDetail,MTFinItem where CloseFinItem =FinItemNo  " & qqsql &
         "group by FinItemType,CloseCurrency)a left join (select FinItemType,CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ," &
         " SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,MTFinItem  ,finvoucher where FinFeeTypeNo = FinItemNo  and finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 " & qmsql &
         " group by FinItemType,CurrencyType)b on a.FinItemType=b.FinItemType  and a.CloseCurrency=b.CurrencyType"
        ' b.FinItemType is null keeps types and currencies that have opening amounts but no
        ' movements; movements become 0 and closing repeats opening.
        yeDt = G_objService.DB_ExecSelectSQLTable(strSql & "    where b.FinItemType is  null", False)
        If Not yeDt Is Nothing Then
            If yeDt.Rows.Count > 0 Then
                For ll_j As Integer = 0 To yeDt.Rows.Count - 1
                    readSingrid = yeDatarows.NewRow
                    readSingrid("FinFeeTypeNo") = yeDt.Rows(ll_j).Item("typeNo").ToString
                    readSingrid("FeTypeNoName") = ""
                    readSingrid("CreditDebitType") = ""
                    readSingrid("CreditDebitTypes") = ""
                    ' The currency comes from a's CloseCurrency because b's CurrencyType is NULL.
                    readSingrid("CurrencyType") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CloseCurrency").ToString))
                    readSingrid("kmqqyb") = CDbl(yeDt.Rows(ll_j).Item("a1").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a2").ToString())
                    readSingrid("kmqqbwb") = Val(CDbl(yeDt.Rows(ll_j).Item("a3").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a4").ToString()))
                    readSingrid("bqjfyb") = 0
                    readSingrid("bqjfbwb") = 0
                    readSingrid("bqdfyb") = 0
                    readSingrid("bqdfbwb") = 0
                    readSingrid("kmqmyb") = Val(CDbl(yeDt.Rows(ll_j).Item("a1").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a2").ToString()))
                    readSingrid("kmqmbwb") = Val(CDbl(yeDt.Rows(ll_j).Item("a3").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a4").ToString()))
                    ' One test on the CloseInitAmt-based opening negates opening and closing
                    ' together, because they hold the same values.
                    If readSingrid("kmqqbwb") < 0 Then
                        readSingrid("kmqqyb") = 0 - readSingrid("kmqqyb")
                        readSingrid("kmqqbwb") = 0 - readSingrid("kmqqbwb")
                        readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                        readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                    End If
                    readSingrid("PROFITCENTERNAMEC") = ""
                    readSingrid("OBJECTNAMEC") = ""
                    readSingrid("DEPARTMENTNAMEC") = ""
                    readSingrid("SECTIONNAMEC") = ""
                    readSingrid("EMPLOYEENAMEC") = ""
                    readSingrid("FinItemProjectType") = ""
                    yeDatarows.Rows.Add(readSingrid)
                Next
            End If
        End If

        ' Sorts all detail and subtotal rows by FinFeeTypeNo as strings, so account codes and the
        ' seven-digit subtotal codes interleave by character order rather than by numeric value.
        Dim datarows = From dataline As DataRow In yeDatarows Order By dataline("FinFeeTypeNo").ToString() Ascending
        ' Clone copies only the columns, so Readys.yeDt starts empty with the same schema as
        ' yeDatarows.
        Readys.yeDt = yeDatarows.Clone
        ' Each sorted row is passed in order to Readys.CopyTable; the currency totals below are
        ' appended to Readys.yeDt afterwards, so they come after the sorted rows.
        datarows.ToList.ForEach(AddressOf Readys.CopyTable)
        ' Currency totals are added only when at least one detail or subtotal row exists;
        ' otherwise the empty table is returned.
        If Readys.yeDt.Rows.Count > 0 Then
            ' Currency totals are summed per currency with no MTFinItem or dimension joins, so for
            ' this query qqsql may refer only to FinMonthlyCloseDetail columns and qmsql only to
            ' FinVoucherFee and finvoucher columns. The same three-way split follows: both sides,
            ' movements only, opening only.
            strSql = "select  * from  " &
                      " ( select CloseCurrency," &
             "sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2," +
             "sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail" &
             " where 1=1 " & qqsql &
             " group by CloseCurrency)a right join (select CurrencyType,SUM(VouDebitFee) borrow," &
             "SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee ,finvoucher where" &
             "  finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 " & qmsql &
             " group by CurrencyType)b on a.CloseCurrency=b.CurrencyType "
            ' The first run keeps currencies present on both the opening and the movement side.
            yeDt = G_objService.DB_ExecSelectSQLTable(strSql & "  where   a.CloseCurrency is not null", False)
            If Not yeDt Is Nothing Then
                If yeDt.Rows.Count > 0 Then
                    For ll_j As Integer = 0 To yeDt.Rows.Count - 1
                        readSingrid = Readys.yeDt.NewRow
                        ' The row label is the GetCurr text followed by 合计; it is added after the
                        ' sort, so its position at the end does not depend on how it would sort.
                        readSingrid("FinFeeTypeNo") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CurrencyType").ToString)) & "合计"
                        readSingrid("FeTypeNoName") = ""
                        readSingrid("CreditDebitType") = ""
                        readSingrid("CreditDebitTypes") = ""
                        readSingrid("CurrencyType") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CurrencyType").ToString))
                        ' Totals are written through Format with "0.00" as two-decimal text; the <
                        ' 0 test that follows converts that text back to a number.
                        readSingrid("kmqqyb") = Format(Val(CDbl(yeDt.Rows(ll_j).Item("a1").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a2").ToString())), "0.00")
                        readSingrid("kmqqbwb") = Format(Val(CDbl(yeDt.Rows(ll_j).Item("a3").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a4").ToString())), "0.00")
                        ' Only the opening pair is normalised here; the closing pair below
                        ' recomputes from the raw a-differences, not from these negated values.
                        If readSingrid("kmqqbwb") < 0 Then
                            readSingrid("kmqqyb") = 0 - readSingrid("kmqqyb")
                            readSingrid("kmqqbwb") = 0 - readSingrid("kmqqbwb")
                        End If
                        readSingrid("bqjfyb") = Format(Val(yeDt.Rows(ll_j).Item("lastborrow").ToString), "0.00")
                        readSingrid("bqjfbwb") = Format(Val(yeDt.Rows(ll_j).Item("borrow").ToString), "0.00")
                        readSingrid("bqdfyb") = Format(Val(yeDt.Rows(ll_j).Item("lastloan").ToString), "0.00")
                        readSingrid("bqdfbwb") = Format(Val(yeDt.Rows(ll_j).Item("loan").ToString), "0.00")
                        ' In this run the closing figures are stored without Format, and both are
                        ' negated when the VouDebitFee-side figure is negative.
                        readSingrid("kmqmyb") = Val(CDbl(yeDt.Rows(ll_j).Item("a1").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a2").ToString())) + Val(yeDt.Rows(ll_j).Item("lastborrow").ToString) - Val(yeDt.Rows(ll_j).Item("lastloan").ToString)
                        readSingrid("kmqmbwb") = Val(CDbl(yeDt.Rows(ll_j).Item("a3").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a4").ToString())) + Val(yeDt.Rows(ll_j).Item("borrow").ToString) - Val(yeDt.Rows(ll_j).Item("loan").ToString)
                        If readSingrid("kmqmbwb") < 0 Then
                            readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                            readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                        End If
                        readSingrid("PROFITCENTERNAMEC") = ""
                        readSingrid("OBJECTNAMEC") = ""
                        readSingrid("DEPARTMENTNAMEC") = ""
                        readSingrid("SECTIONNAMEC") = ""
                        readSingrid("EMPLOYEENAMEC") = ""
                        readSingrid("FinItemProjectType") = ""
                        Readys.yeDt.Rows.Add(readSingrid)
                    Next
                End If
            End If
            ' Currencies with movements but no opening rows: opening is 0.00 and closing is the
            ' net movement.
            yeDt = G_objService.DB_ExecSelectSQLTable(strSql & "  where a.CloseCurrency is  null", False)
            If Not yeDt Is Nothing Then
                If yeDt.Rows.Count > 0 Then
                    For ll_j As Integer = 0 To yeDt.Rows.Count - 1
                        readSingrid = Readys.yeDt.NewRow
                        readSingrid("FinFeeTypeNo") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CurrencyType").ToString)) & "合计"
                        readSingrid("FeTypeNoName") = ""
                        readSingrid("CreditDebitType") = ""
                        readSingrid("CreditDebitTypes") = ""
                        readSingrid("CurrencyType") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CurrencyType").ToString))
                        readSingrid("kmqqyb") = Format(0, "0.00")
                        readSingrid("kmqqbwb") = Format(0, "0.00")
                        readSingrid("bqjfyb") = Format(Val(yeDt.Rows(ll_j).Item("lastborrow").ToString), "0.00")
                        readSingrid("bqjfbwb") = Format(Val(yeDt.Rows(ll_j).Item("borrow").ToString), "0.00")
                        readSingrid("bqdfyb") = Format(Val(yeDt.Rows(ll_j).Item("lastloan").ToString), "0.00")
                        readSingrid("bqdfbwb") = Format(Val(yeDt.Rows(ll_j).Item("loan").ToString), "0.00")
                        ' Example: borrow 120 and loan 200 give −80.00, and after negation the
                        ' stored value is 80, a plain number rather than 0.00 text.
                        readSingrid("kmqmyb") = Format(Val(yeDt.Rows(ll_j).Item("lastborrow").ToString) - Val(yeDt.Rows(ll_j).Item("lastloan").ToString), "0.00")
                        readSingrid("kmqmbwb") = Format(Val(yeDt.Rows(ll_j).Item("borrow").ToString) - Val(yeDt.Rows(ll_j).Item("loan").ToString), "0.00")
                        If readSingrid("kmqmbwb") < 0 Then
                            readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                            readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                        End If
                        readSingrid("PROFITCENTERNAMEC") = ""
                        readSingrid("OBJECTNAMEC") = ""
                        readSingrid("DEPARTMENTNAMEC") = ""
                        readSingrid("SECTIONNAMEC") = ""
                        readSingrid("EMPLOYEENAMEC") = ""
                        readSingrid("FinItemProjectType") = ""
                        Readys.yeDt.Rows.Add(readSingrid)
                    Next
                End If
            End If
            ' Mirror left join that keeps every currency with opening rows, so that the next run
            ' can find those with no voucher side.
            strSql = "select  * from  " &
                      " ( select CloseCurrency," &
             "sum(case when CloseFinItemDRType=0 then  CloseInitOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=0 then   0  else CloseInitOrgAmt end) a2," +
             "sum(case when CloseFinItemDRType=0 then  CloseInitAmt else 0 end) a3,sum(case when CloseFinItemDRType=0 then   0  else CloseInitAmt end) a4  from FinMonthlyCloseDetail" &
             " where 1=1 " & qqsql &
             " group by CloseCurrency)a left join (select CurrencyType,SUM(VouDebitFee) borrow,SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow," &
             " SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,finvoucher where finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.VOverFlag =1 " & qmsql &
             " group by CurrencyType)b on a.CloseCurrency=b.CurrencyType "
            ' Currencies with opening amounts and no movements: movements are 0.00 and closing
            ' equals opening, so one test on the CloseInitAmt-based opening negates all four
            ' amounts.
            yeDt = G_objService.DB_ExecSelectSQLTable(strSql & "    where  b.CurrencyType is  null", False)
            If Not yeDt Is Nothing Then
                If yeDt.Rows.Count > 0 Then
                    For ll_j As Integer = 0 To yeDt.Rows.Count - 1
                        readSingrid = Readys.yeDt.NewRow
                        ' The label and currency come from a's CloseCurrency because b is absent.
                        readSingrid("FinFeeTypeNo") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CloseCurrency").ToString)) & "合计"
                        readSingrid("FeTypeNoName") = ""
                        readSingrid("CreditDebitType") = ""
                        readSingrid("CreditDebitTypes") = ""
                        readSingrid("CurrencyType") = GetCurr(CInt(yeDt.Rows(ll_j).Item("CloseCurrency").ToString))
                        readSingrid("kmqqyb") = Format(Val(CDbl(yeDt.Rows(ll_j).Item("a1").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a2").ToString())), "0.00")
                        readSingrid("kmqqbwb") = Format(Val(CDbl(yeDt.Rows(ll_j).Item("a3").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a4").ToString())), "0.00")
                        readSingrid("bqjfyb") = Format(0, "0.00")
                        readSingrid("bqjfbwb") = Format(0, "0.00")
                        readSingrid("bqdfyb") = Format(0, "0.00")
                        readSingrid("bqdfbwb") = Format(0, "0.00")
                        readSingrid("kmqmyb") = Format(Val(CDbl(yeDt.Rows(ll_j).Item("a1").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a2").ToString())), "0.00")
                        readSingrid("kmqmbwb") = Format(Val(CDbl(yeDt.Rows(ll_j).Item("a3").ToString()) - CDbl(yeDt.Rows(ll_j).Item("a4").ToString())), "0.00")
                        If readSingrid("kmqqbwb") < 0 Then
                            readSingrid("kmqqyb") = 0 - readSingrid("kmqqyb")
                            readSingrid("kmqqbwb") = 0 - readSingrid("kmqqbwb")
                            readSingrid("kmqmyb") = 0 - readSingrid("kmqmyb")
                            readSingrid("kmqmbwb") = 0 - readSingrid("kmqmbwb")
                        End If

                        readSingrid("PROFITCENTERNAMEC") = ""
                        readSingrid("OBJECTNAMEC") = ""
                        readSingrid("DEPARTMENTNAMEC") = ""
                        readSingrid("SECTIONNAMEC") = ""
                        readSingrid("EMPLOYEENAMEC") = ""
                        readSingrid("FinItemProjectType") = ""
                        Readys.yeDt.Rows.Add(readSingrid)
                    Next
                End If
            End If
        End If
        ' The result is Readys.yeDt, not yeDatarows; rows reach it only through CopyTable and the
        ' currency total passes.
        Return Readys.yeDt
    End Function

End Class
