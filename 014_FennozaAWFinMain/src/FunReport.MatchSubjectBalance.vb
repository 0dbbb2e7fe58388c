' Builds the account-balance report by copying each row of the source balance table into the
' result table and then rewriting the copy in place. Codes in the source rows are looked up in
' lookup tables fetched only for the codes that appear. Matched names replace the raw codes.
' Subtotal and total rows get composed labels. The debit and credit amounts are netted according
' to each row's flag, then formatted as text. The result table is committed once the loop
' finishes, and the source table is then cleared, so the source rows are consumed by this call.
Imports System.Text.RegularExpressions
Imports CalvoBex

Partial Public Class FunReport
    ''' <summary>
    ''' 匹配USB科目余额，源数据源SubjectBalance,科目源数据，结果到另一个表
    ''' </summary>
    ''' <param name="dataSource_Result"></param>
    ''' <param name="dataSource_Basic"></param>
    Private Sub _GETReport_BMS_MatchMT_SubjectBalance(ByVal dataSource_Result As DataTable, ByVal dataSource_Basic As DataTable)
        ' A missing table in either argument ends the call silently, leaving the result table
        ' untouched and the source table uncleared.
        If dataSource_Result Is Nothing Then
            Exit Sub
        End If
        If dataSource_Basic Is Nothing Then Exit Sub

        '1.3.过滤明细[过滤科目余额表]    
        '范围过滤基础    ====================================================================================
        Dim rangeFinItem = From x As DataRow In dataSource_Basic.Rows Where Not String.IsNullOrEmpty(Me.G_objService.SB_MyVal(x("VouFinItem"))) Select v = x("VouFinItem").ToString() Distinct
        Dim rangeDepartment = From x As DataRow In dataSource_Basic.Rows Where Not String.IsNullOrEmpty(Me.G_objService.SB_MyVal(x("VouDepartment"))) Select v = x("VouDepartment").ToString() Distinct
        Dim rangeSection = From x As DataRow In dataSource_Basic.Rows Where Not String.IsNullOrEmpty(Me.G_objService.SB_MyVal(x("VouSection"))) Select v = x("VouSection").ToString() Distinct
        ' The employee range is taken from the VouSession column, and the employee lookup further
        ' down is also joined on VouSession.
        Dim rangeEmployee = From x As DataRow In dataSource_Basic.Rows Where Not String.IsNullOrEmpty(Me.G_objService.SB_MyVal(x("VouSession"))) Select v = x("VouSession").ToString() Distinct
        Dim rangeProfitCenter = From x As DataRow In dataSource_Basic.Rows Where Not String.IsNullOrEmpty(Me.G_objService.SB_MyVal(x("VouProfitCenter"))) Select v = x("VouProfitCenter").ToString() Distinct
        Dim rangeObject = From x As DataRow In dataSource_Basic.Rows Where Not String.IsNullOrEmpty(Me.G_objService.SB_MyVal(x("VouObject"))) Select v = x("VouObject").ToString() Distinct

        '查询条件明细内码表    ====================================================================================
        Dim dataSource_Detail = Me.GET_MTFinItem(rangeFinItem.ToArray())
        ' These two constant tables are matched on their DValue column further down: the first
        ' against DebitCreditFlag, the second against Currency, whose DName supplies CurrencyName.
        Dim dataSource_DValue_21027 = Me.GET_Const(61)
        Dim dataSource_DValue_1753 = Me.GET_Const(7100213)
        Dim dataSource_Department = Me.GET_MTDepartment(rangeDepartment.ToArray())
        Dim dataSource_Section = Me.GET_MTSection(rangeSection.ToArray())
        Dim dataSource_Employee = Me.GET_MTEmployee(rangeEmployee.ToArray())
        Dim dataSource_ProfitCenter = Me.GET_MTProfitCenter(rangeProfitCenter.ToArray())
        Dim dataSource_Object = Me.GET_MTObject(rangeObject.ToArray())


        ' Any exception stops the loop and leaves only the rows handled so far in the result.
        ' The rows already imported stay, and some may still hold raw amounts. The exception
        ' is logged and passed on to the caller, so the clean-up after this block is skipped.
        Try
            '科目查询明细内码表[包括匹配]    ====================================================================================
            Dim result = From x As DataRow In dataSource_Basic.Rows _
                            Group Join d In dataSource_Detail.AsEnumerable() On x("VouFinItem").ToString() Equals d("Code").ToString() Into Group1 = Group _
                            Group Join p21027 As DataRow In dataSource_DValue_21027.Rows On Me.G_objService.SB_MyVal(x("DebitCreditFlag")) Equals Me.G_objService.SB_MyVal(p21027("DValue")) Into Group2 = Group _
                            Group Join s In dataSource_Department.AsEnumerable() On x("VouDepartment").ToString() Equals s("Code").ToString() Into Group3 = Group _
                            Group Join se In dataSource_Section.AsEnumerable() On x("VouSection").ToString() Equals se("Code").ToString() Into Group4 = Group _
                            Group Join e In dataSource_Employee.AsEnumerable() On x("VouSession").ToString() Equals e("Code").ToString() Into Group5 = Group _
                            Group Join pc In dataSource_ProfitCenter.AsEnumerable() On x("VouProfitCenter").ToString() Equals pc("Code").ToString() Into Group6 = Group _
                            Group Join o In dataSource_Object.AsEnumerable() On x("VouObject").ToString() Equals o("Code").ToString() Into Group7 = Group _
                            Group Join p1753 In dataSource_DValue_1753.AsEnumerable() On Me.G_objService.SB_MyVal(x("Currency")) Equals Me.G_objService.SB_MyVal(p1753("DValue")) Into Group8 = Group _
                            Select New With {.row = x, _
                                             .FinItemNo = x("FinItemNo").ToString(), _
                                             .DebitCreditFlag = Me.G_objService.SB_MyVal(x("DebitCreditFlag")), _
                                             .FinItemCDType = Group1.Select(Function(g) g("CDType")).FirstOrDefault(), _
                                             .CurrencyName = Group8.Select(Function(g) g("DName").ToString()).FirstOrDefault(), _
                                             .FinItemLevel = Group1.Select(Function(g) g("Level").ToString()).FirstOrDefault(), _
                                             .FinItemName = Group1.Select(Function(g) g("Name").ToString()).FirstOrDefault(), _
                                             .VouDepartment = Group3.Select(Function(g) g("Name").ToString()).FirstOrDefault(), _
                                             .VouSession = Group5.Select(Function(g) g("Name").ToString()).FirstOrDefault(), _
                                             .VouUser = x("VouUser").ToString(), _
                                             .VouCostObject = Group4.Select(Function(g) g("Name").ToString()).FirstOrDefault(), _
                                             .VouObject = Group7.Select(Function(g) g("Name").ToString()).FirstOrDefault(), _
                                             .VouProject = Group6.Select(Function(g) g("Name").ToString()).FirstOrDefault()}

            ' The joined query is deferred and only runs as this loop enumerates it. Because every
            ' join is a Group Join, each source row yields exactly one item even when a code has
            ' no match; that field is then Nothing. If a code matches several lookup rows,
            ' FirstOrDefault keeps the first.
            For Each 余额表 In result
                Dim the_row As DataRow
                '导入数据
                dataSource_Result.ImportRow(余额表.row)
                ' ImportRow appends a copy at the end of the table, so the last row is the copy
                ' just imported, and all later writes go to that copy rather than to the source
                ' row.
                the_row = dataSource_Result.Rows(dataSource_Result.Rows.Count() - 1)

                ' 根据汇总方式 设置 科目名称相关
                Select Case 余额表.FinItemNo

                    Case "SubTotal_Currency"
                        Select Case 余额表.DebitCreditFlag

                            ' The flag picks the category label appended to the currency name;
                            ' e.g. a currency name "USD" with flag 1 gives "USD负债小计". A flag
                            ' outside 0 to 4 leaves an empty label.
                            Case 0
                                the_row("FinItemNo") = String.Concat(余额表.CurrencyName, "资产小计")
                            Case 1
                                the_row("FinItemNo") = String.Concat(余额表.CurrencyName, "负债小计")
                            Case 2
                                the_row("FinItemNo") = String.Concat(余额表.CurrencyName, "权益小计")
                            Case 3
                                the_row("FinItemNo") = String.Concat(余额表.CurrencyName, "成本小计")
                            Case 4
                                the_row("FinItemNo") = String.Concat(余额表.CurrencyName, "损益小计")
                            Case Else
                                the_row("FinItemNo") = ""
                        End Select
                        ' Setting the flag to -1 routes this row into the formatting-only branch
                        ' of the amount switch below, because that switch reads the flag from the
                        ' copied row and not from the query result.
                        the_row("DebitCreditFlag") = -1

                    Case "SubTotal_Local"
                        Select Case 余额表.DebitCreditFlag

                            ' The local-currency subtotal uses fixed labels chosen by the same
                            ' flag values as the currency subtotal above.
                            Case 0
                                the_row("FinItemNo") = "本位币资产小计"
                            Case 1
                                the_row("FinItemNo") = "本位币负债小计"
                            Case 2
                                the_row("FinItemNo") = "本位币权益小计"
                            Case 3
                                the_row("FinItemNo") = "本位币成本小计"
                            Case 4
                                the_row("FinItemNo") = "本位币损益小计"
                            Case Else
                                the_row("FinItemNo") = ""
                        End Select
                        the_row("DebitCreditFlag") = -1

                    ' Total rows keep their imported DebitCreditFlag, so their amounts go through
                    ' whichever netting branch that flag selects.
                    Case "Total_Currency"
                        the_row("FinItemNo") = String.Concat(余额表.CurrencyName, "合计")

                    Case "Total_Local"
                        the_row("FinItemNo") = "本位币合计"

                End Select

                '公共上赋值
                the_row("FinItemLevel") = 余额表.FinItemLevel
                ' The matched account name is appended to whatever FinItemName text was imported,
                ' not written over it.
                the_row("FinItemName") &= 余额表.FinItemName
                ' From here on the copied row holds the matched names instead of the codes, so
                ' later code that needs the codes must read them from the source row.
                the_row("Currency") = 余额表.CurrencyName

                the_row("VouDepartment") = 余额表.VouDepartment
                the_row("VouSession") = 余额表.VouSession
                the_row("VouUser") = 余额表.VouUser
                the_row("VouCostObject") = 余额表.VouCostObject
                the_row("VouObject") = 余额表.VouObject
                the_row("VouProject") = 余额表.VouProject

                ' Rows whose flag is not -1, 0 or 1 keep their imported amounts, unformatted.
                Select Case CInt(Me.G_objService.SB_MyVal(the_row("DebitCreditFlag")))
                    Case -1
                        ' Subtotal rows are not netted; each amount is only formatted with the N
                        ' format, e.g. 1234.5 becomes "1,234.50" under en-US culture.
                        the_row("Original_Debit_Begin") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Original_Debit_Begin")))
                        the_row("Original_Debit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Original_Debit_Current")))
                        the_row("Original_Debit_End") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Original_Debit_End")))

                        the_row("Original_Credit_Begin") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Original_Credit_Begin")))
                        the_row("Original_Credit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Original_Credit_Current")))
                        the_row("Original_Credit_End") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Original_Credit_End")))

                        ' 本位币汇总
                        the_row("Local_Debit_Begin") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Local_Debit_Begin")))
                        the_row("Local_Debit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Local_Debit_Current")))
                        the_row("Local_Debit_End") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Local_Debit_End")))

                        the_row("Local_Credit_Begin") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Local_Credit_Begin")))
                        the_row("Local_Credit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Local_Credit_Current")))
                        the_row("Local_Credit_End") = String.Format("{0:N}", Me.G_objService.SB_MyVal(the_row("Local_Credit_End")))

                    Case 0 '余额相减
                        ' Begin and end balances are netted so that only the larger side shows the
                        ' difference and the other side shows 0; e.g. debit 500 and credit 200
                        ' give debit "500 − 200 = 300" and credit 0. The current-period columns
                        ' are only formatted.
                        the_row("Original_Debit_Begin") = String.Format("{0:N}", If(Me.G_objService.SB_MyVal(余额表.row("Original_Debit_Begin")) > Me.G_objService.SB_MyVal(余额表.row("Original_Credit_Begin")), Me.G_objService.SB_MyVal(余额表.row("Original_Debit_Begin")) - Me.G_objService.SB_MyVal(余额表.row("Original_Credit_Begin")), 0))
                        the_row("Original_Debit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(余额表.row("Original_Debit_Current")))
                        the_row("Original_Debit_End") = String.Format("{0:N}", If(Me.G_objService.SB_MyVal(余额表.row("Original_Debit_End")) > Me.G_objService.SB_MyVal(余额表.row("Original_Credit_End")), Me.G_objService.SB_MyVal(余额表.row("Original_Debit_End")) - Me.G_objService.SB_MyVal(余额表.row("Original_Credit_End")), 0))

                        ' The credit side reads the source row, not the copy, because the copy's
                        ' debit cell was already replaced by formatted text on the lines above.
                        the_row("Original_Credit_Begin") = String.Format("{0:N}", If(Me.G_objService.SB_MyVal(余额表.row("Original_Credit_Begin")) > Me.G_objService.SB_MyVal(余额表.row("Original_Debit_Begin")), Me.G_objService.SB_MyVal(余额表.row("Original_Credit_Begin")) - Me.G_objService.SB_MyVal(余额表.row("Original_Debit_Begin")), 0))
                        the_row("Original_Credit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(余额表.row("Original_Credit_Current")))
                        the_row("Original_Credit_End") = String.Format("{0:N}", If(Me.G_objService.SB_MyVal(余额表.row("Original_Credit_End")) > Me.G_objService.SB_MyVal(余额表.row("Original_Debit_End")), Me.G_objService.SB_MyVal(余额表.row("Original_Credit_End")) - Me.G_objService.SB_MyVal(余额表.row("Original_Debit_End")), 0))

                        ' 本位币汇总
                        the_row("Local_Debit_Begin") = String.Format("{0:N}", If(Me.G_objService.SB_MyVal(余额表.row("Local_Debit_Begin")) > Me.G_objService.SB_MyVal(余额表.row("Local_Credit_Begin")), Me.G_objService.SB_MyVal(余额表.row("Local_Debit_Begin")) - Me.G_objService.SB_MyVal(余额表.row("Local_Credit_Begin")), 0))
                        the_row("Local_Debit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(余额表.row("Local_Debit_Current")))
                        the_row("Local_Debit_End") = String.Format("{0:N}", If(Me.G_objService.SB_MyVal(余额表.row("Local_Debit_End")) > Me.G_objService.SB_MyVal(余额表.row("Local_Credit_End")), Me.G_objService.SB_MyVal(余额表.row("Local_Debit_End")) - Me.G_objService.SB_MyVal(余额表.row("Local_Credit_End")), 0))

                        the_row("Local_Credit_Begin") = String.Format("{0:N}", If(Me.G_objService.SB_MyVal(余额表.row("Local_Credit_Begin")) > Me.G_objService.SB_MyVal(余额表.row("Local_Debit_Begin")), Me.G_objService.SB_MyVal(余额表.row("Local_Credit_Begin")) - Me.G_objService.SB_MyVal(余额表.row("Local_Debit_Begin")), 0))
                        the_row("Local_Credit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(余额表.row("Local_Credit_Current")))
                        the_row("Local_Credit_End") = String.Format("{0:N}", If(Me.G_objService.SB_MyVal(余额表.row("Local_Credit_End")) > Me.G_objService.SB_MyVal(余额表.row("Local_Debit_End")), Me.G_objService.SB_MyVal(余额表.row("Local_Credit_End")) - Me.G_objService.SB_MyVal(余额表.row("Local_Debit_End")), 0))

                    Case 1 '科目余额相减
                        ' Here the side is chosen by the matched account's CDType and not by which
                        ' side is larger. CDType 0 puts debit minus credit on the debit side, and
                        ' CDType 1 puts credit minus debit on the credit side. The result may be
                        ' negative: debit 200 and credit 500 with CDType 0 give debit −300 and
                        ' credit 0.
                        the_row("Original_Debit_Begin") = String.Format("{0:N}", If(余额表.FinItemCDType = 0, Me.G_objService.SB_MyVal(余额表.row("Original_Debit_Begin")) - Me.G_objService.SB_MyVal(余额表.row("Original_Credit_Begin")), 0))
                        the_row("Original_Debit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(余额表.row("Original_Debit_Current")))
                        the_row("Original_Debit_End") = String.Format("{0:N}", If(余额表.FinItemCDType = 0, Me.G_objService.SB_MyVal(余额表.row("Original_Debit_End")) - Me.G_objService.SB_MyVal(余额表.row("Original_Credit_End")), 0))

                        ' With any CDType other than 0 or 1, the begin and end balances on both
                        ' sides end up as 0, while the current-period columns are still formatted.
                        the_row("Original_Credit_Begin") = String.Format("{0:N}", If(余额表.FinItemCDType = 1, Me.G_objService.SB_MyVal(余额表.row("Original_Credit_Begin")) - Me.G_objService.SB_MyVal(余额表.row("Original_Debit_Begin")), 0))
                        the_row("Original_Credit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(余额表.row("Original_Credit_Current")))
                        the_row("Original_Credit_End") = String.Format("{0:N}", If(余额表.FinItemCDType = 1, Me.G_objService.SB_MyVal(余额表.row("Original_Credit_End")) - Me.G_objService.SB_MyVal(余额表.row("Original_Debit_End")), 0))

                        ' 本位币汇总
                        the_row("Local_Debit_Begin") = String.Format("{0:N}", If(余额表.FinItemCDType = 0, Me.G_objService.SB_MyVal(余额表.row("Local_Debit_Begin")) - Me.G_objService.SB_MyVal(余额表.row("Local_Credit_Begin")), 0))
                        the_row("Local_Debit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(余额表.row("Local_Debit_Current")))
                        the_row("Local_Debit_End") = String.Format("{0:N}", If(余额表.FinItemCDType = 0, Me.G_objService.SB_MyVal(余额表.row("Local_Debit_End")) - Me.G_objService.SB_MyVal(余额表.row("Local_Credit_End")), 0))

                        the_row("Local_Credit_Begin") = String.Format("{0:N}", If(余额表.FinItemCDType = 1, Me.G_objService.SB_MyVal(余额表.row("Local_Credit_Begin")) - Me.G_objService.SB_MyVal(余额表.row("Local_Debit_Begin")), 0))
                        the_row("Local_Credit_Current") = String.Format("{0:N}", Me.G_objService.SB_MyVal(余额表.row("Local_Credit_Current")))
                        the_row("Local_Credit_End") = String.Format("{0:N}", If(余额表.FinItemCDType = 1, Me.G_objService.SB_MyVal(余额表.row("Local_Credit_End")) - Me.G_objService.SB_MyVal(余额表.row("Local_Debit_End")), 0))

                End Select


            Next
        Catch ex As Exception
            ' The bare Throw rethrows the original exception with its stack trace intact after the
            ' message is logged.
            Me.G_objService.Sys_WriteDebug("_GETReport_MatchMT", ex.Message)
            Throw
        End Try

        ' Committing marks every imported and edited row as unchanged, so change tracking on the
        ' result table shows nothing pending after the call.
        dataSource_Result.AcceptChanges()
        ' The caller's source table is emptied once matching completes. Callers
        ' cannot reuse dataSource_Basic after this call.
        dataSource_Basic.Clear()
        ' Committing after Clear leaves the source table empty, with no pending changes recorded
        ' for it.
        dataSource_Basic.AcceptChanges()
        '科目余额表完成    ====================================================================================
    End Sub

End Class
