' Builds report rows of debit and credit amounts from pre-aggregated basic rows and attaches item
' master data to each row. The method first collects the distinct non-empty codes from several
' basic-table columns and passes them to the GET_ loaders. It also loads three constant tables
' through GET_Const. It then left-joins every basic row to those tables and copies the amounts,
' rounded to two places, into a new row of the caller's result table. Subtotal rows are marked by
' values in FinItemNo, and those values are replaced with currency-prefixed labels. Nothing is
' returned: the result table is changed in place, and errors raised during the join and fill are
' logged and then rethrown.
Imports LanleTec.FinItem
Imports CalvoBex
Imports System.Linq
Imports System.Data
Imports LanleTec
Imports CalvoBex.AccFrame
Imports AWSvcMain.Def_Sys
Imports DorneZo.Def_FMS
Imports AWSysPrevlige
Imports LanleTec.Def_Currrency

Partial Public Class FunJournaling
    Inherits SvcHBill

#Region "变量"

#End Region
#Region "生成表样格式化"
#Region "取始末期余额、发生额"
#Region "会计分录表 查询"

    ''' <summary>
    ''' Rows are appended to dataSource_Result and any rows already in it are kept. That table must
    ''' already have every column named in the loop, because DataRow.Item with an unknown column
    ''' name throws. dataSource_Basic must have every column the query reads.
    ''' </summary>
    Private Sub _GETReport_MatchMT(ByVal dataSource_Result As DataTable, ByVal dataSource_Basic As DataTable)

        ' If either table is Nothing, the method returns quietly without adding rows or raising an
        ' error.
        If dataSource_Result Is Nothing Then Exit Sub
        If dataSource_Basic Is Nothing Then Exit Sub

        ' DBNull.ToString gives an empty string, so both null and empty codes are filtered out.
        ' Each query is deferred and only runs when ToArray is called in the lookups below.
        Dim finIterms = (From mainRow As DataRow In dataSource_Basic.Rows
                         Where (Not String.IsNullOrEmpty(mainRow.Item("FinItemNo").ToString))
                         Select FinItemNo = mainRow.Item("FinItemNo").ToString).Distinct()
        Dim dept_sub = (From mainRow As DataRow In dataSource_Basic.Rows
                        Where (Not String.IsNullOrEmpty(mainRow.Item("VouDepartmentNo_C").ToString))
                        Select VouDepartmentNo_C = mainRow.Item("VouDepartmentNo_C").ToString).Distinct()
        Dim section_sub = (From mainRow As DataRow In dataSource_Basic.Rows
                           Where (Not String.IsNullOrEmpty(mainRow.Item("VouSessionNo_C").ToString))
                           Select VouSessionNo_C = mainRow.Item("VouSessionNo_C").ToString).Distinct()
        Dim staff_sub = (From mainRow As DataRow In dataSource_Basic.Rows
                         Where (Not String.IsNullOrEmpty(mainRow.Item("VouUserNo_C").ToString))
                         Select VouUserNo_C = mainRow.Item("VouUserNo_C").ToString).Distinct()
        Dim cost_sub = (From mainRow As DataRow In dataSource_Basic.Rows
                        Where (Not String.IsNullOrEmpty(mainRow.Item("VouCostCenterNo_C").ToString))
                        Select VouCostCenterNo_C = mainRow.Item("VouCostCenterNo_C").ToString).Distinct()
        ' The six code queries follow the same pattern, each for one basic-table column; their
        ' results are what the matching master lookups receive.
        Dim kemu_sub = (From mainRow As DataRow In dataSource_Basic.Rows
                        Where (Not String.IsNullOrEmpty(mainRow.Item("VouObjectNo_C").ToString))
                        Select VouObjectNo_C = mainRow.Item("VouObjectNo_C").ToString).Distinct()


        ' These lookups run outside the Try below, so a failure here reaches the caller without
        ' the debug log entry.
        Dim dt_MT As DataTable = GET_MTFinItem(finIterms.ToArray)
        ' Each constant table is matched in the query by its ConstMeaning column against a
        ' different basic-row column.
        Dim dt_AWConst As DataTable = GET_Const(61)
        Dim dt_AWConstagency As DataTable = GET_Const(3000053)
        Dim dt_AWConstdgi As DataTable = GET_Const(7100213)
        Dim dt_MTDepartment As DataTable = GET_MTDepartment(dept_sub.ToArray)

        Dim dt_MTSection As DataTable = GET_MTSection(section_sub.ToArray)

        Dim dt_MTEmployee As DataTable = GET_MTEmployee(staff_sub.ToArray)

        Dim dt_MTProfitCenter As DataTable = GET_MTProfitCenter(cost_sub.ToArray)

        Dim dt_MTObject As DataTable = GET_MTObject(kemu_sub.ToArray)


        ' Field(Of Decimal) cannot hold DBNull and throws InvalidCastException when an amount cell
        ' is null. That error surfaces while the For Each is running and is caught here.
        Try
            ' Group Join keeps every basic row even when no master row matches. FirstOrDefault
            ' then yields Nothing for the name, level and CD type; FinItemType is the basic row's. If
            ' several master rows match, only the first is used. The query runs lazily inside the
            ' For Each below, so its errors are caught there.
            Dim SearchQuery = From basic_row As DataRow In dataSource_Basic.Rows
                              Group Join MTFinItem_row In dt_MT.AsEnumerable()
                              On basic_row.Item("FinItemNo").ToString Equals MTFinItem_row.Item("FinItemNo").ToString
                              Into group_MTFinItem_row = Group
                              Group Join AWConst_row As DataRow In dt_AWConst.Rows
                              On basic_row.Item("VouCostCenterType_C").ToString Equals AWConst_row.Item("ConstMeaning").ToString
                              Into group_AWConst_row = Group
                              Group Join AWConst_ETrans_row In dt_AWConstagency.AsEnumerable()
                              On basic_row.Item("Ext_FillSymbol").ToString Equals AWConst_ETrans_row.Item("ConstMeaning").ToString
                              Into group_AWConst_ETrans_row = Group
                              Group Join dept_subject In dt_MTDepartment.AsEnumerable()
                              On basic_row.Item("VouDepartmentNo_C").ToString Equals dept_subject.Item("MTDepartment_DeptNo_S").ToString
                              Into group_dept_subject = Group
                              Group Join section_subject In dt_MTSection.AsEnumerable()
                              On basic_row.Item("VouSessionNo_C").ToString Equals section_subject.Item("MTSection_SectionNo_S").ToString
                              Into group_section_subject = Group
                              Group Join staff_subject In dt_MTEmployee.AsEnumerable()
                              On basic_row.Item("VouUserNo_C").ToString Equals staff_subject.Item("MTSysEMPL_EmpID_S").ToString
                              Into group_staff_subject = Group
                              Group Join cost_subject In dt_MTProfitCenter.AsEnumerable()
                              On basic_row.Item("VouCostCenterNo_C").ToString Equals cost_subject.Item("MTProfitCenter_CostCenterNo_S").ToString
                              Into group_cost_subject = Group
                              Group Join kemu_subject In dt_MTObject.AsEnumerable()
                              On basic_row.Item("VouObjectNo_C").ToString Equals kemu_subject.Item("MTSysFinCostType_ObjectNo_S").ToString
                              Into group_kemu_subject = Group
                              Group Join AWConstdgi_row In dt_AWConstdgi.AsEnumerable()
                              On basic_row.Item("VouCostAttrType_C").ToString Equals AWConstdgi_row.Item("ConstMeaning").ToString
                              Into group_AWConstdgi_row = Group
                              Select FinItemNo = basic_row.Field(Of String)("FinItemNo"),
                                     FinItemType = basic_row.Field(Of Object)("FinItemType"),
                                     FinItemName_C = group_MTFinItem_row.Select(Function(c) CStr(c.Item("FinItemName_C"))).FirstOrDefault,
                                     FinItemLevel = group_MTFinItem_row.Select(Function(c) CStr(c.Item("FinItemLevel"))).FirstOrDefault,
                                     CurrencyType_C = basic_row.Field(Of String)("CurrencyType_C"),
                                     FeeAmount_Debit_Before = basic_row.Field(Of Decimal)("FeeAmount_Debit_Before"),
                                     FeeAmount_Credit_Before = basic_row.Field(Of Decimal)("FeeAmount_Credit_Before"),
                                     VouDebitFee_Before = basic_row.Field(Of Decimal)("VouDebitFee_Before"),
                                     VouCreditFee_Before = basic_row.Field(Of Decimal)("VouCreditFee_Before"),
                                     FeeAmount_Debit_Current = basic_row.Field(Of Decimal)("FeeAmount_Debit_Current"),
                                     FeeAmount_Credit_Current = basic_row.Field(Of Decimal)("FeeAmount_Credit_Current"),
                                     VouDebitFee_Current = basic_row.Field(Of Decimal)("VouDebitFee_Current"),
                                     VouCreditFee_Current = basic_row.Field(Of Decimal)("VouCreditFee_Current"),
                                     FeeAmount_Debit_Last = basic_row.Field(Of Decimal)("FeeAmount_Debit_Last"),
                                     FeeAmount_Credit_Last = basic_row.Field(Of Decimal)("FeeAmount_Credit_Last"),
                                     VouDebitFee_Last = basic_row.Field(Of Decimal)("VouDebitFee_Last"),
                                     VouCreditFee_Last = basic_row.Field(Of Decimal)("VouCreditFee_Last"),
                                     FinItemCDType_C = group_MTFinItem_row.Select(Function(c) CStr(c.Item("FinItemCDType"))).FirstOrDefault,
                                     VouCostCenterNo_C = basic_row.Field(Of String)("VouCostCenterNo_C"),
                                     VouObjectNo_C = basic_row.Field(Of String)("VouObjectNo_C"),
                                     VouDepartmentNo_C = basic_row.Field(Of String)("VouDepartmentNo_C"),
                                     VouSessionNo_C = basic_row.Field(Of String)("VouSessionNo_C"),
                                     VouUserNo_C = basic_row.Field(Of String)("VouUserNo_C"),
                                     FinItemProjectType_C = basic_row.Field(Of String)("FinItemProjectType_C")
            ' Group Join keeps the order of the outer sequence, so result rows come out in the
            ' same order as dataSource_Basic.Rows.
            For Each row In SearchQuery
                Dim r As DataRow = dataSource_Result.NewRow
                ' The row joins the table before its values are set. If an exception occurs
                ' part-way through, that row stays in the result with only the columns assigned so
                ' far.
                dataSource_Result.Rows.Add(r)
                ' FinItemNo holds either a real item number or one of two marker strings, and the
                ' markers identify subtotal rows.
                Select Case row.FinItemNo
                    Case "FinItemTypeSubTotal"
                        ' No master row matches the marker, so the type is the one the subtotal
                        ' row itself carries.
                        Select Case row.FinItemType
                            ' FinItemType is typed Object, so this Case compares its value with
                            ' the integer at run time. For example, with CurrencyType_C "CNY" and
                            ' type 1, the label becomes "CNY负债小计".
                            Case 0
                                r.Item("FinItemNo") = row.CurrencyType_C & "资产小计"
                            Case 1
                                r.Item("FinItemNo") = row.CurrencyType_C & "负债小计"
                            Case 2
                                r.Item("FinItemNo") = row.CurrencyType_C & "权益小计"
                            Case 3
                                r.Item("FinItemNo") = row.CurrencyType_C & "成本小计"
                            Case 4
                                r.Item("FinItemNo") = row.CurrencyType_C & "损益小计"
                            Case Else
                                ' A type outside 0 to 4 gives an empty label, not an error.
                                r.Item("FinItemNo") = ""
                        End Select

                    ' This is a per-currency total row: "CNY" becomes "CNY合计" and the type is not
                    ' consulted.
                    Case "CurrencyTypeSubTotal"
                        r.Item("FinItemNo") = row.CurrencyType_C & "合计"
                    ' Ordinary item rows keep their item number unchanged.
                    Case Else
                        r.Item("FinItemNo") = row.FinItemNo
                End Select

                r.Item("FinItemName_C") = row.FinItemName_C
                ' Name, level and CD type are read with CStr from the first matching master row. A
                ' DBNull in any of them makes CStr throw while the loop runs, and the error goes
                ' to the Catch.
                r.Item("FinItemLevel") = row.FinItemLevel
                r.Item("CurrencyType_C") = row.CurrencyType_C

                ' Math.Round on Decimal rounds half to even by default, so 2.345 becomes 2.34 and
                ' 2.355 becomes 2.36.
                r.Item("FeeAmount_Debit_Before") = Math.Round(row.FeeAmount_Debit_Before, 2)
                r.Item("FeeAmount_Credit_Before") = Math.Round(row.FeeAmount_Credit_Before, 2)

                r.Item("VouDebitFee_Before") = Math.Round(row.VouDebitFee_Before, 2)
                r.Item("VouCreditFee_Before") = Math.Round(row.VouCreditFee_Before, 2)

                r.Item("FeeAmount_Debit_Current") = Math.Round(row.FeeAmount_Debit_Current, 2)
                r.Item("FeeAmount_Credit_Current") = Math.Round(row.FeeAmount_Credit_Current, 2)

                r.Item("VouDebitFee_Current") = Math.Round(row.VouDebitFee_Current, 2)
                r.Item("VouCreditFee_Current") = Math.Round(row.VouCreditFee_Current, 2)

                r.Item("FeeAmount_Debit_Last") = Math.Round(row.FeeAmount_Debit_Last, 2)
                r.Item("FeeAmount_Credit_Last") = Math.Round(row.FeeAmount_Credit_Last, 2)

                r.Item("VouDebitFee_Last") = Math.Round(row.VouDebitFee_Last, 2)
                r.Item("VouCreditFee_Last") = Math.Round(row.VouCreditFee_Last, 2)

                ' The CD type comes from the item master, not from the basic row. It is Nothing
                ' for subtotal markers and for unmatched item numbers.
                r.Item("FinItemCDType_C") = row.FinItemCDType_C
                ' These code columns are copied straight from the basic row, and only the item
                ' number is relabelled.
                r.Item("VouCostCenterNo_C") = row.VouCostCenterNo_C
                r.Item("VouObjectNo_C") = row.VouObjectNo_C
                r.Item("VouDepartmentNo_C") = row.VouDepartmentNo_C
                r.Item("VouSessionNo_C") = row.VouSessionNo_C
                r.Item("VouUserNo_C") = row.VouUserNo_C
                r.Item("FinItemProjectType_C") = row.FinItemProjectType_C
            Next
        Catch ex As Exception
            ' The message is logged and the exception is rethrown to the caller.
            G_objService.Sys_WriteDebug("_GETReport_MatchMT", ex.Message)
            ' Throw without an argument keeps the original stack trace for the caller.
            Throw

        End Try


    End Sub

#End Region

#End Region
#End Region


End Class
