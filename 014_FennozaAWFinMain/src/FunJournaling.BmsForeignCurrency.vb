' Builds a trial balance for foreign-currency accounts from one table of raw rows, grouped first
' by account category. Each category's rows go to a shared builder for detail lines, and optional
' aggregate rows are then added at four levels: category by currency, category across currencies,
' currency across categories, and one total across everything. All of these go into a schema-only
' copy of the raw table, while a separate Total row goes straight into the output table. Opening
' and closing balances are netted to one debit or credit figure, and period movements stay as
' gross sums. On the normal path the output table's changes are accepted before the working table
' is handed to the merge helper with it.
Option Strict On

Imports LanleTec
Imports DorneZo
Imports AWSvcMain

Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill

#Region "6. 报表服务"

#Region "6.2 科目余额表"

#Region "GETReport_BMS_ForeignCurrency"

    ''' <summary>
    ''' Builds the foreign-currency trial balance. lSubjectLeve and the bIsVou and
    ''' bIsFinItemProjectType flags are only forwarded to the detail-line builder. bIsSubtotal and
    ''' bIsTotal decide which aggregate rows are added. Every exit returns
    ''' T_WorkTableForBasicOutData. Early exits up to the end of the category loop skip the final
    ''' AcceptChanges and the merge, so no rows from the working table reach the caller.
    ''' </summary>
    Private Function _GETReport_BMS_ForeignCurrency( _
                ByVal strAttSQL_Before As String, _
                ByVal strAttSQL_Current As String, _
                ByVal bIsVouCostCenterNo As Boolean, _
                ByVal bIsVouObjectNo As Boolean, _
                ByVal bIsVouDepartmentNo As Boolean, _
                ByVal bIsVouSessionNo As Boolean, _
                ByVal bIsVouUserNo As Boolean, _
                ByVal bIsFinItemProjectType As Boolean, _
                ByVal bIsSubtotal As Boolean, _
                ByVal bIsTotal As Boolean, _
                ByVal lSubjectLeve As Integer) As DataTable

        '生成基础数据结构
        Dim T_WorkTableForBasicOutData As DataTable = _GETReport_BMS_ShowDataStructure()
        Dim T_WorkTableForBasicOutDataTemp As DataTable = Nothing

        '得到基础数据
        T_WorkTableForBasicOutDataTemp = _
            GETReport_BMS_DataBasic(strAttSQL_Before, _
                                    strAttSQL_Current)

        ' A Nothing result from the data fetch counts as failure. It is logged and the freshly
        ' built output structure is returned, so the caller gets the same shape of result as for a
        ' period with no data.
        If T_WorkTableForBasicOutDataTemp Is Nothing Then
            G_objService.Sys_WriteDebug("GETReport_BMS_ForeignCurrency 函数", "调用 GETReport_BMS_DataBasic 函数失败")
            Return T_WorkTableForBasicOutData
        End If

        ' Clone copies only the column structure and constraints, not the rows. Detail and
        ' aggregate rows built here therefore never mix with the raw rows that the aggregates are
        ' summed from.
        Dim T_WorkTableForOutDataTempForeign As DataTable = T_WorkTableForBasicOutDataTemp.Clone

        ' With no raw rows, no detail, subtotal or Total row is produced, even when bIsTotal is
        ' set.
        If T_WorkTableForBasicOutDataTemp.Rows.Count = 0 Then
            Return T_WorkTableForBasicOutData
        End If

        ' The grouping query below is deferred, so the Integer and Decimal casts inside it run
        ' inside this Try. A DBNull in FinItemType, CurrencyType or any summed amount column
        ' throws InvalidCastException, which is logged by the handler at the end of this block.
        Try

            ' Groups come out in the order in which each FinItemType value first appears among the
            ' raw rows. Category order in the report therefore follows the fetched data, not the
            ' numeric order of the codes.
            Dim QuE = From row In T_WorkTableForBasicOutDataTemp.Rows _
                         .Cast(Of DataRow) _
                      Group _
                      By FinItemType = CType(row("FinItemType"), Integer) _
                           Into Group


            ' Each category is finished before the next one starts: its detail lines first, then
            ' its per-currency subtotals, then its cross-currency subtotal. This keeps a
            ' category's rows together, in insertion order, in the working table. The builder gets
            ' the working table, the category's rows as an array and an empty string as its last
            ' argument.
            For Each item In QuE
                '生成数据明细行
                If _GETRePort_DataDetailLine_ForeignCurrency( _
                    T_WorkTableForOutDataTempForeign, _
                    item.Group.ToArray, _
                    lSubjectLeve, _
                    bIsVouCostCenterNo, _
                    bIsVouObjectNo, _
                    bIsVouDepartmentNo, _
                    bIsVouSessionNo, _
                    bIsVouUserNo, _
                    bIsFinItemProjectType, _
                    "") = False Then
                    ' A False result stops the whole report. This log entry uses a different
                    ' function name from the other messages in this method, so search the log for
                    ' it separately.
                    G_objService.Sys_WriteDebug("_MakeDataDetailLine_ForeignCurrency", "调用失败")
                    Return T_WorkTableForBasicOutData
                End If

                '生成科目大类小计 分大类指的是 资产 + 负债 cbClassType

                If bIsSubtotal = True Then

                    ' Within one category the rows are split again by currency and twelve amount
                    ' columns are summed. This gives one subtotal row for each currency present in
                    ' that category; a currency with no rows in the category gets no row.
                    Dim Que2 = From row In item.Group _
                               Group _
                               By CurrencyType = CType(row("CurrencyType"), Integer) _
                                    Into FeeAmount_Debit_Before = Sum(CType(row("FeeAmount_Debit_Before"), Decimal)), _
                                    FeeAmount_Credit_Before = Sum(CType(row("FeeAmount_Credit_Before"), Decimal)), _
                                    VouDebitFee_Before = Sum(CType(row("VouDebitFee_Before"), Decimal)), _
                                    VouCreditFee_Before = Sum(CType(row("VouCreditFee_Before"), Decimal)), _
                                    FeeAmount_Debit_Current = Sum(CType(row("FeeAmount_Debit_Current"), Decimal)), _
                                    FeeAmount_Credit_Current = Sum(CType(row("FeeAmount_Credit_Current"), Decimal)), _
                                    VouDebitFee_Current = Sum(CType(row("VouDebitFee_Current"), Decimal)), _
                                    VouCreditFee_Current = Sum(CType(row("VouCreditFee_Current"), Decimal)), _
                                    FeeAmount_Debit_Last = Sum(CType(row("FeeAmount_Debit_Last"), Decimal)), _
                                    FeeAmount_Credit_Last = Sum(CType(row("FeeAmount_Credit_Last"), Decimal)), _
                                    VouDebitFee_Last = Sum(CType(row("VouDebitFee_Last"), Decimal)), _
                                    VouCreditFee_Last = Sum(CType(row("VouCreditFee_Last"), Decimal))

                    For Each itemSub In Que2

                        Dim R_DataRowForSidtotal As DataRow = T_WorkTableForOutDataTempForeign.NewRow
                        T_WorkTableForOutDataTempForeign.Rows.Add(R_DataRowForSidtotal)

                        ' FinItemTypeSubTotal in the account-number column marks a
                        ' category-by-currency subtotal. FinItemType and CurrencyType on the same
                        ' row say which category and which currency.
                        R_DataRowForSidtotal("FinItemNo") = "FinItemTypeSubTotal"

                        R_DataRowForSidtotal("FinItemType") = item.FinItemType

                        ' -1 in the code columns and empty strings in the voucher dimension
                        ' columns fill fields that have no value for an aggregate row. The same
                        ' fillers recur in every aggregate row built below.
                        R_DataRowForSidtotal("FinItemCDType") = -1

                        R_DataRowForSidtotal("CurrencyType") = itemSub.CurrencyType
                        R_DataRowForSidtotal("VouDepartmentNo") = ""
                        R_DataRowForSidtotal("VouSessionNo") = ""
                        R_DataRowForSidtotal("VouUserNo") = ""
                        R_DataRowForSidtotal("VouCostCenterNo") = ""
                        R_DataRowForSidtotal("VouObjectNo") = ""
                        R_DataRowForSidtotal("FinItemProjectType") = -1

                        ' The opening balance is netted as debit minus credit. A positive
                        ' difference goes on the debit side and a negative one goes, as its
                        ' absolute value, on the credit side. Example: debit 500 and credit 200
                        ' give debit 300 and credit 0; debit 200 and credit 500 give debit 0 and
                        ' credit 300; equal sums give 0 on both sides.
                        R_DataRowForSidtotal("FeeAmount_Debit_Before") = If(itemSub.FeeAmount_Debit_Before _
                                                         - itemSub.FeeAmount_Credit_Before > 0, _
                                                         System.Math.Abs(itemSub.FeeAmount_Debit_Before _
                                                         - itemSub.FeeAmount_Credit_Before), 0)

                        ' Same difference with the opposite test, so at most one side of the pair
                        ' is non-zero.
                        R_DataRowForSidtotal("FeeAmount_Credit_Before") = If(itemSub.FeeAmount_Debit_Before _
                                                          - itemSub.FeeAmount_Credit_Before < 0, _
                                                          System.Math.Abs(itemSub.FeeAmount_Debit_Before _
                                                          - itemSub.FeeAmount_Credit_Before), 0)

                        ' The Vou pair is netted separately from the FeeAmount pair. The two pairs
                        ' can therefore land on different sides within the same row.
                        R_DataRowForSidtotal("VouDebitFee_Before") = If(itemSub.VouDebitFee_Before _
                                                           - itemSub.VouCreditFee_Before > 0, _
                                                           System.Math.Abs(itemSub.VouDebitFee_Before _
                                                           - itemSub.VouCreditFee_Before), 0)

                        R_DataRowForSidtotal("VouCreditFee_Before") = If(itemSub.VouDebitFee_Before _
                                                            - itemSub.VouCreditFee_Before < 0, _
                                                            System.Math.Abs(itemSub.VouDebitFee_Before _
                                                            - itemSub.VouCreditFee_Before), 0)

                        ' Period movements are not netted: debit 500 and credit 200 stay as 500
                        ' and 200.
                        R_DataRowForSidtotal("FeeAmount_Debit_Current") = itemSub.FeeAmount_Debit_Current
                        R_DataRowForSidtotal("FeeAmount_Credit_Current") = itemSub.FeeAmount_Credit_Current
                        R_DataRowForSidtotal("VouDebitFee_Current") = itemSub.VouDebitFee_Current
                        R_DataRowForSidtotal("VouCreditFee_Current") = itemSub.VouCreditFee_Current

                        ' Closing balances are netted with the same sign test as opening balances.
                        R_DataRowForSidtotal("FeeAmount_Debit_Last") = If(itemSub.FeeAmount_Debit_Last _
                                                         - itemSub.FeeAmount_Credit_Last > 0, _
                                                         System.Math.Abs(itemSub.FeeAmount_Debit_Last _
                                                         - itemSub.FeeAmount_Credit_Last), 0)

                        R_DataRowForSidtotal("FeeAmount_Credit_Last") = If(itemSub.FeeAmount_Debit_Last _
                                                          - itemSub.FeeAmount_Credit_Last < 0, _
                                                          System.Math.Abs(itemSub.FeeAmount_Debit_Last _
                                                          - itemSub.FeeAmount_Credit_Last), 0)

                        R_DataRowForSidtotal("VouDebitFee_Last") = If(itemSub.VouDebitFee_Last _
                                                              - itemSub.VouCreditFee_Last > 0, _
                                                              System.Math.Abs(itemSub.VouDebitFee_Last _
                                                              - itemSub.VouCreditFee_Last), 0)

                        R_DataRowForSidtotal("VouCreditFee_Last") = If(itemSub.VouDebitFee_Last _
                                                               - itemSub.VouCreditFee_Last < 0, _
                                                               System.Math.Abs(itemSub.VouDebitFee_Last _
                                                               - itemSub.VouCreditFee_Last), 0)

                    Next
                    '生成科目大类合计 分大类指的是 资产 + 负债 + 损益 cbClassType

                    Dim Que3 = item.Group

                    ' The cross-currency subtotal for the category is built only when bIsSubtotal
                    ' is set, and it follows that category's per-currency subtotals. It is
                    ' computed from the category's raw rows, not from the subtotal rows just
                    ' added.
                    Dim R_DataRowForBigTotal As DataRow = T_WorkTableForOutDataTempForeign.NewRow
                    T_WorkTableForOutDataTempForeign.Rows.Add(R_DataRowForBigTotal)

                    ' The label depends on the category code. Codes 0 through 4 each get their own
                    ' fixed label, and any other code leaves the account-number column as an empty
                    ' string.
                    Select Case CType(item.FinItemType, Integer)
                        Case 0
                            R_DataRowForBigTotal("FinItemNo") = "本位币资产小计"
                        Case 1
                            R_DataRowForBigTotal("FinItemNo") = "本位币负债小计"
                        Case 2
                            R_DataRowForBigTotal("FinItemNo") = "本位币权益小计"
                        Case 3
                            R_DataRowForBigTotal("FinItemNo") = "本位币成本小计"
                        Case 4
                            R_DataRowForBigTotal("FinItemNo") = "本位币损益小计"
                        Case Else
                            R_DataRowForBigTotal("FinItemNo") = ""
                    End Select

                    R_DataRowForBigTotal("FinItemType") = item.FinItemType

                    R_DataRowForBigTotal("FinItemCDType") = -1

                    ' CurrencyType is -1 because this row spans every currency found in the
                    ' category.
                    R_DataRowForBigTotal("CurrencyType") = -1
                    R_DataRowForBigTotal("VouDepartmentNo") = ""
                    R_DataRowForBigTotal("VouSessionNo") = ""
                    R_DataRowForBigTotal("VouUserNo") = ""
                    R_DataRowForBigTotal("VouCostCenterNo") = ""
                    R_DataRowForBigTotal("VouObjectNo") = ""
                    R_DataRowForBigTotal("FinItemProjectType") = -1

                    ' In the cross-currency rows the FeeAmount columns are set to 0 and only the
                    ' Vou columns are summed. Example: Vou opening debit 800 and credit 300 across
                    ' two currencies give a Vou debit of 500 here, while both FeeAmount opening
                    ' columns stay 0.
                    R_DataRowForBigTotal("FeeAmount_Debit_Before") = 0
                    R_DataRowForBigTotal("FeeAmount_Credit_Before") = 0

                    ' Each netted value re-sums the category rows once per Sum call, four times in
                    ' all. The result equals a single sum, because the category's rows do not
                    ' change in between.
                    R_DataRowForBigTotal("VouDebitFee_Before") = If(Que3.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                               - Que3.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal)) > 0, _
                                               System.Math.Abs(Que3.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                               - Que3.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal))), 0)

                    R_DataRowForBigTotal("VouCreditFee_Before") = If(Que3.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                                    - Que3.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal)) < 0, _
                                               System.Math.Abs(Que3.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                               - Que3.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal))), 0)

                    R_DataRowForBigTotal("FeeAmount_Debit_Current") = 0
                    R_DataRowForBigTotal("FeeAmount_Credit_Current") = 0
                    ' Current Vou movements are gross sums, the same as in the per-currency
                    ' subtotals.
                    R_DataRowForBigTotal("VouDebitFee_Current") = Que3.Sum(Function(row) CType(row("VouDebitFee_Current"), Decimal))
                    R_DataRowForBigTotal("VouCreditFee_Current") = Que3.Sum(Function(row) CType(row("VouCreditFee_Current"), Decimal))

                    R_DataRowForBigTotal("FeeAmount_Debit_Last") = 0
                    R_DataRowForBigTotal("FeeAmount_Credit_Last") = 0

                    ' The closing Vou balance is netted across all currencies of the category,
                    ' with the same sign test as the opening one.
                    R_DataRowForBigTotal("VouDebitFee_Last") = If(Que3.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                                 - Que3.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal)) > 0, _
                                               System.Math.Abs(Que3.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                               - Que3.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal))), 0)

                    R_DataRowForBigTotal("VouCreditFee_Last") = If(Que3.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                                  - Que3.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal)) < 0, _
                                               System.Math.Abs(Que3.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                               - Que3.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal))), 0)
                End If

            Next
        Catch ex As Exception
            G_objService.Sys_WriteDebug("GETReport_BMS_ForeignCurrency", ex.Message)
            Return T_WorkTableForBasicOutData
        End Try


        ' This layer also depends on bIsSubtotal. With it False, the working table holds only the
        ' detail lines.
        If bIsSubtotal = True Then

            Try

                ' This groups all raw rows by currency alone, ignoring category, so each currency
                ' gets one subtotal spanning every category. Netting and gross-movement rules
                ' match the category subtotals.
                Dim queChild = From row In T_WorkTableForBasicOutDataTemp.Rows _
                               .Cast(Of DataRow) _
                               Group _
                          By CurrencyType = CType(row("CurrencyType"), Integer) _
                               Into FeeAmount_Debit_Before = Sum(CType(row("FeeAmount_Debit_Before"), Decimal)), _
                                FeeAmount_Credit_Before = Sum(CType(row("FeeAmount_Credit_Before"), Decimal)), _
                                VouDebitFee_Before = Sum(CType(row("VouDebitFee_Before"), Decimal)), _
                                VouCreditFee_Before = Sum(CType(row("VouCreditFee_Before"), Decimal)), _
                                FeeAmount_Debit_Current = Sum(CType(row("FeeAmount_Debit_Current"), Decimal)), _
                                FeeAmount_Credit_Current = Sum(CType(row("FeeAmount_Credit_Current"), Decimal)), _
                                VouDebitFee_Current = Sum(CType(row("VouDebitFee_Current"), Decimal)), _
                                VouCreditFee_Current = Sum(CType(row("VouCreditFee_Current"), Decimal)), _
                                FeeAmount_Debit_Last = Sum(CType(row("FeeAmount_Debit_Last"), Decimal)), _
                                FeeAmount_Credit_Last = Sum(CType(row("FeeAmount_Credit_Last"), Decimal)), _
                                VouDebitFee_Last = Sum(CType(row("VouDebitFee_Last"), Decimal)), _
                                VouCreditFee_Last = Sum(CType(row("VouCreditFee_Last"), Decimal))


                For Each item In queChild

                    Dim R_DataRowForSidtotal As DataRow = T_WorkTableForOutDataTempForeign.NewRow
                    T_WorkTableForOutDataTempForeign.Rows.Add(R_DataRowForSidtotal)

                    ' CurrencyTypeSubTotal with FinItemType -1 marks a row that crosses
                    ' categories. The category-by-currency rows, by contrast, keep their category
                    ' code.
                    R_DataRowForSidtotal("FinItemNo") = "CurrencyTypeSubTotal"
                    R_DataRowForSidtotal("FinItemType") = -1

                    R_DataRowForSidtotal("FinItemCDType") = -1


                    R_DataRowForSidtotal("CurrencyType") = item.CurrencyType
                    R_DataRowForSidtotal("VouDepartmentNo") = ""
                    R_DataRowForSidtotal("VouSessionNo") = ""
                    R_DataRowForSidtotal("VouUserNo") = ""
                    R_DataRowForSidtotal("VouCostCenterNo") = ""
                    R_DataRowForSidtotal("VouObjectNo") = ""
                    R_DataRowForSidtotal("FinItemProjectType") = -1


                    ' Netting is applied to the currency-wide sums, not to the category subtotals.
                    ' A currency with a net debit of 300 in one category and a net credit of 100
                    ' in another shows debit 200 and credit 0 here.
                    R_DataRowForSidtotal("FeeAmount_Debit_Before") = If(item.FeeAmount_Debit_Before _
                                     - item.FeeAmount_Credit_Before > 0, _
                                     System.Math.Abs(item.FeeAmount_Debit_Before _
                                     - item.FeeAmount_Credit_Before), 0)

                    R_DataRowForSidtotal("FeeAmount_Credit_Before") = If(item.FeeAmount_Debit_Before _
                                                      - item.FeeAmount_Credit_Before < 0, _
                                                      System.Math.Abs(item.FeeAmount_Debit_Before _
                                                      - item.FeeAmount_Credit_Before), 0)

                    R_DataRowForSidtotal("VouDebitFee_Before") = If(item.VouDebitFee_Before _
                                                       - item.VouCreditFee_Before > 0, _
                                                       System.Math.Abs(item.VouDebitFee_Before _
                                                       - item.VouCreditFee_Before), 0)

                    R_DataRowForSidtotal("VouCreditFee_Before") = If(item.VouDebitFee_Before _
                                                        - item.VouCreditFee_Before < 0, _
                                                        System.Math.Abs(item.VouDebitFee_Before _
                                                        - item.VouCreditFee_Before), 0)

                    ' Movements stay gross, as in every other aggregate row.
                    R_DataRowForSidtotal("FeeAmount_Debit_Current") = item.FeeAmount_Debit_Current
                    R_DataRowForSidtotal("FeeAmount_Credit_Current") = item.FeeAmount_Credit_Current
                    R_DataRowForSidtotal("VouDebitFee_Current") = item.VouDebitFee_Current
                    R_DataRowForSidtotal("VouCreditFee_Current") = item.VouCreditFee_Current

                    R_DataRowForSidtotal("FeeAmount_Debit_Last") = If(item.FeeAmount_Debit_Last _
                                                     - item.FeeAmount_Credit_Last > 0, _
                                                     System.Math.Abs(item.FeeAmount_Debit_Last _
                                                     - item.FeeAmount_Credit_Last), 0)

                    R_DataRowForSidtotal("FeeAmount_Credit_Last") = If(item.FeeAmount_Debit_Last _
                                                      - item.FeeAmount_Credit_Last < 0, _
                                                      System.Math.Abs(item.FeeAmount_Debit_Last _
                                                      - item.FeeAmount_Credit_Last), 0)

                    R_DataRowForSidtotal("VouDebitFee_Last") = If(item.VouDebitFee_Last _
                                                          - item.VouCreditFee_Last > 0, _
                                                          System.Math.Abs(item.VouDebitFee_Last _
                                                          - item.VouCreditFee_Last), 0)

                    R_DataRowForSidtotal("VouCreditFee_Last") = If(item.VouDebitFee_Last _
                                                           - item.VouCreditFee_Last < 0, _
                                                           System.Math.Abs(item.VouDebitFee_Last _
                                                           - item.VouCreditFee_Last), 0)
                Next


                ' A plain sequence over all raw rows. Each Sum call below enumerates it again.
                Dim que3Forerig = From row In T_WorkTableForBasicOutDataTemp.Rows _
                                  .Cast(Of DataRow)

                ' One grand row across all categories and currencies, added after every currency
                ' subtotal.
                Dim R_DataRowForForeignTotal As DataRow = T_WorkTableForOutDataTempForeign.NewRow
                T_WorkTableForOutDataTempForeign.Rows.Add(R_DataRowForForeignTotal)

                R_DataRowForForeignTotal("FinItemNo") = "本位币合计"

                R_DataRowForForeignTotal("FinItemType") = -1
                R_DataRowForForeignTotal("FinItemCDType") = -1

                R_DataRowForForeignTotal("CurrencyType") = -1
                R_DataRowForForeignTotal("VouDepartmentNo") = ""
                R_DataRowForForeignTotal("VouSessionNo") = ""
                R_DataRowForForeignTotal("VouUserNo") = ""
                R_DataRowForForeignTotal("VouCostCenterNo") = ""
                R_DataRowForForeignTotal("VouObjectNo") = ""
                R_DataRowForForeignTotal("FinItemProjectType") = -1

                ' As in the category cross-currency rows, only the Vou columns are aggregated here
                ' and the FeeAmount columns stay 0.
                R_DataRowForForeignTotal("FeeAmount_Debit_Before") = 0
                R_DataRowForForeignTotal("FeeAmount_Credit_Before") = 0

                ' Example: a total Vou opening debit of 1,000 against a credit of 1,400 gives
                ' debit 0 and credit 400.
                R_DataRowForForeignTotal("VouDebitFee_Before") = If(que3Forerig.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                           - que3Forerig.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal)) > 0, _
                                           System.Math.Abs(que3Forerig.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                           - que3Forerig.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal))), 0)

                R_DataRowForForeignTotal("VouCreditFee_Before") = If(que3Forerig.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                                - que3Forerig.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal)) < 0, _
                                           System.Math.Abs(que3Forerig.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                           - que3Forerig.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal))), 0)

                R_DataRowForForeignTotal("FeeAmount_Debit_Current") = 0
                R_DataRowForForeignTotal("FeeAmount_Credit_Current") = 0
                R_DataRowForForeignTotal("VouDebitFee_Current") = que3Forerig.Sum(Function(row) CType(row("VouDebitFee_Current"), Decimal))
                R_DataRowForForeignTotal("VouCreditFee_Current") = que3Forerig.Sum(Function(row) CType(row("VouCreditFee_Current"), Decimal))

                R_DataRowForForeignTotal("FeeAmount_Debit_Last") = 0
                R_DataRowForForeignTotal("FeeAmount_Credit_Last") = 0

                R_DataRowForForeignTotal("VouDebitFee_Last") = If(que3Forerig.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                             - que3Forerig.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal)) > 0, _
                                           System.Math.Abs(que3Forerig.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                           - que3Forerig.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal))), 0)

                R_DataRowForForeignTotal("VouCreditFee_Last") = If(que3Forerig.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                              - que3Forerig.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal)) < 0, _
                                           System.Math.Abs(que3Forerig.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                           - que3Forerig.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal))), 0)

            Catch ex As Exception
                ' A failure here still merges the category rows already built before returning.
                G_objService.Sys_WriteDebug("生成含辅助末及科目余额表异常", ex.Message)
                ' This path skips AcceptChanges on the output table and never reaches the Total
                ' block, even when bIsTotal is set.
                _GETReport_MatchMT(T_WorkTableForBasicOutData, T_WorkTableForOutDataTempForeign)
                Return T_WorkTableForBasicOutData
            End Try

        End If

        ' This block does not depend on bIsSubtotal, so a Total row can be produced without any
        ' subtotal rows.
        If bIsTotal = True Then

            Try

                Dim queChild2 = From row In T_WorkTableForBasicOutDataTemp.Rows _
                                .Cast(Of DataRow)

                ' The Total row is added to the output table itself, not to the working table. It
                ' is therefore already in place before the working table goes to the merge helper.
                Dim R_DataRowForTotal As DataRow = T_WorkTableForBasicOutData.NewRow
                T_WorkTableForBasicOutData.Rows.Add(R_DataRowForTotal)

                R_DataRowForTotal("FinItemNo") = "Total:"
                R_DataRowForTotal("FinItemType") = -1
                R_DataRowForTotal("FinItemCDType") = -1
                R_DataRowForTotal("CurrencyType") = -1


                ' Unlike the cross-currency rows above, the Total row also nets the FeeAmount
                ' columns across all currencies, alongside the Vou columns. Example: FeeAmount
                ' opening debit 900 and credit 400 give debit 500 and credit 0.
                R_DataRowForTotal("FeeAmount_Debit_Before") = If(queChild2.Sum(Function(row) CType(row("FeeAmount_Debit_Before"), Decimal)) _
                                                               - queChild2.Sum(Function(row) CType(row("FeeAmount_Credit_Before"), Decimal)) > 0, _
                                               System.Math.Abs(queChild2.Sum(Function(row) CType(row("FeeAmount_Debit_Before"), Decimal)) _
                                                               - queChild2.Sum(Function(row) CType(row("FeeAmount_Credit_Before"), Decimal))), 0)

                R_DataRowForTotal("FeeAmount_Credit_Before") = If(queChild2.Sum(Function(row) CType(row("FeeAmount_Debit_Before"), Decimal)) _
                                                                - queChild2.Sum(Function(row) CType(row("FeeAmount_Credit_Before"), Decimal)) < 0, _
                                               System.Math.Abs(queChild2.Sum(Function(row) CType(row("FeeAmount_Debit_Before"), Decimal)) _
                                                               - queChild2.Sum(Function(row) CType(row("FeeAmount_Credit_Before"), Decimal))), 0)

                R_DataRowForTotal("VouDebitFee_Before") = If(queChild2.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                           - queChild2.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal)) > 0, _
                                           System.Math.Abs(queChild2.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                           - queChild2.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal))), 0)

                R_DataRowForTotal("VouCreditFee_Before") = If(queChild2.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                            - queChild2.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal)) < 0, _
                                           System.Math.Abs(queChild2.Sum(Function(row) CType(row("VouDebitFee_Before"), Decimal)) _
                                                           - queChild2.Sum(Function(row) CType(row("VouCreditFee_Before"), Decimal))), 0)


                ' Movements are gross sums over all raw rows: debit 700 and credit 250 stay as 700
                ' and 250.
                R_DataRowForTotal("FeeAmount_Debit_Current") = queChild2.Sum(Function(row) CType(row("FeeAmount_Debit_Current"), Decimal))
                R_DataRowForTotal("FeeAmount_Credit_Current") = queChild2.Sum(Function(row) CType(row("FeeAmount_Credit_Current"), Decimal))
                R_DataRowForTotal("VouDebitFee_Current") = queChild2.Sum(Function(row) CType(row("VouDebitFee_Current"), Decimal))
                R_DataRowForTotal("VouCreditFee_Current") = queChild2.Sum(Function(row) CType(row("VouCreditFee_Current"), Decimal))

                R_DataRowForTotal("FeeAmount_Debit_Last") = If(queChild2.Sum(Function(row) CType(row("FeeAmount_Debit_Last"), Decimal)) _
                                 - queChild2.Sum(Function(row) CType(row("FeeAmount_Credit_Last"), Decimal)) > 0, _
                                 System.Math.Abs(queChild2.Sum(Function(row) CType(row("FeeAmount_Debit_Last"), Decimal)) _
                                 - queChild2.Sum(Function(row) CType(row("FeeAmount_Credit_Last"), Decimal))), 0)

                R_DataRowForTotal("FeeAmount_Credit_Last") = If(queChild2.Sum(Function(row) CType(row("FeeAmount_Debit_Last"), Decimal)) _
                                                              - queChild2.Sum(Function(row) CType(row("FeeAmount_Credit_Last"), Decimal)) < 0, _
                                               System.Math.Abs(queChild2.Sum(Function(row) CType(row("FeeAmount_Debit_Last"), Decimal)) _
                                                               - queChild2.Sum(Function(row) CType(row("FeeAmount_Credit_Last"), Decimal))), 0)
                ' The closing Vou balance is netted by the same rule as the opening one.
                R_DataRowForTotal("VouDebitFee_Last") = If(queChild2.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                         - queChild2.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal)) > 0, _
                                           System.Math.Abs(queChild2.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                           - queChild2.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal))), 0)

                R_DataRowForTotal("VouCreditFee_Last") = If(queChild2.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                          - queChild2.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal)) < 0, _
                                           System.Math.Abs(queChild2.Sum(Function(row) CType(row("VouDebitFee_Last"), Decimal)) _
                                                           - queChild2.Sum(Function(row) CType(row("VouCreditFee_Last"), Decimal))), 0)

                ' The dimension fillers are written last. If a Sum throws first they are never
                ' set, but the handler below drops the row in that case.
                R_DataRowForTotal("VouDepartmentNo") = ""
                R_DataRowForTotal("VouSessionNo") = ""
                R_DataRowForTotal("VouUserNo") = ""
                R_DataRowForTotal("VouCostCenterNo") = ""
                R_DataRowForTotal("VouObjectNo") = ""
                R_DataRowForTotal("FinItemProjectType") = -1

            Catch ex As Exception
                G_objService.Sys_WriteDebug("生成含辅助末及科目余额表异常", ex.Message)
                ' No AcceptChanges has run on the output table in this method, so the Total row is
                ' still in the Added state and RejectChanges removes it. Any other uncommitted
                ' change in that table is rolled back as well, and execution then goes on to the
                ' merge.
                T_WorkTableForBasicOutData.RejectChanges()
            End Try

        End If

        ' Commits the pending rows, including any Total row, so they become Unchanged before the
        ' merge. This runs whether or not bIsTotal was set.
        T_WorkTableForBasicOutData.AcceptChanges()

        ' Reached after both aggregate blocks, whether or not either of them ran. The working
        ' table, holding the detail lines plus any aggregates, is passed together with the output
        ' table.
        _GETReport_MatchMT(T_WorkTableForBasicOutData, T_WorkTableForOutDataTempForeign)

        Return T_WorkTableForBasicOutData

    End Function

#End Region


#End Region

#End Region

End Class
