' Builds a trial-balance style report as a DataTable whose cells are all text. Each row is an
' account code and currency, optionally split by department, section, employee, profit centre,
' object and project. Four sets are fetched first: a currency detail set, a report set, a
' level-two set and a level-one set. Each set is turned into rows of a table cloned from one
' output schema, in two passes: period rows joined to their opening row, then opening-only rows.
' Level-two and level-one rows are kept only when some report row's code starts with their code,
' and detail and report rows are then appended. The combined rows are optionally level-filtered,
' given class subtotals, sorted by code text, zero-filtered and formatted as money text.
Imports CalvoBex.AWFmtClass
Imports System.Data.SqlClient
Imports CalvoBex.CommonClass

Partial Public Class FinBalanceStatement
    Inherits LanleTec.SvcHBill


    ''' <summary>
    ''' Returns the finished report table. lcurr = 0 adds the original-currency (_CUR) columns and
    ''' the currency detail set; any other value leaves those columns out, so every _CUR write
    ''' repeats that test. A breakdown flag equal to 1 adds its column and fills it with a looked-up
    ''' name. lDetail = 1 also splits the level-two and level-one queries by breakdown and fills
    ''' their names. lISZReo = 1 drops rows whose final local amounts are both zero.
    ''' lStartFinItemLevel above 0 caps the account level. An empty strSQLFinfee turns on the class
    ''' subtotal rows.
    ''' </summary>
    Public Function _BMS_Blance_report(ByVal strAttSQL_Before As String, ByVal strAttSQL_Current As String, ByVal lcurr As Integer, ByVal lDepartment As Integer, ByVal lSession As Integer, ByVal lUser As Integer, ByVal lCostCenter As Integer, ByVal lOjbect As Integer, ByVal FinItemProjectType As Integer, ByVal strSQLmonthly As String, ByVal strSQLFinfee As String, ByVal lISZReo As Integer, ByVal lDetail As Integer, ByVal lStartFinItemLevel As Integer) As DataTable

        ' Copy of the combined rows that receives the subtotal rows, so subtotals are never read
        ' back by the filtered views used to compute them.
        Dim DataTableSum As DataTable
        ' Rows built from the currency detail set; stays empty when lcurr is not 0, since that set
        ' is then never fetched.
        Dim DTtemp2 As DataTable
        ' Rows built from the report set; besides being output, they decide which level-one and
        ' level-two rows are kept.
        Dim DTtemp3 As DataTable
        ' First the output schema, then the combined rows; every working table is cloned from it,
        ' so all share one column order.
        Dim DataTableData As New DataTable
        Dim dtm_three As New DataTable '三明细
        Dim dtm_three_bg As DataTable '三报告
        Dim dtm_two As DataTable '二明细
        Dim dtm_one As DataTable '一明细

        ' Level-two rows before they are filtered into the output by the prefix test against
        ' DTtemp3.
        Dim kmtr1 As DataTable
        ' Level-one rows before they are filtered and merged into the output.
        Dim kmtr0 As DataTable

        ' Only the currency detail set carries original-currency amounts. When lcurr is not 0,
        ' dtm_three stays the empty table made at its declaration, and its passes below are
        ' skipped. The monthly filter text is appended to the before clause and the fee filter
        ' text to the current clause.
        If lcurr = 0 Then '1. 查询明细
            dtm_three = _BMS_THREE_CUR_BalanceBasic(strAttSQL_Before + strSQLmonthly, strAttSQL_Current + strSQLFinfee, lDepartment, lSession, lUser, lCostCenter, lOjbect, FinItemProjectType)
        End If

        dtm_three_bg = New DataTable
        ' The report set is always fetched, with the full breakdown flags and the same appended
        ' filters; the New DataTable on the line above is replaced by the returned table.
        dtm_three_bg = _BMS_THREE_BalanceBasic(strAttSQL_Before + strSQLmonthly, strAttSQL_Current + strSQLFinfee, lDepartment, lSession, lUser, lCostCenter, lOjbect, FinItemProjectType)
        '二级

        dtm_two = New DataTable
        If lDetail = 0 Then
            ' With lDetail = 0 every breakdown flag is passed as 0, so level-two amounts come back
            ' unsplit. Only the two base clauses are passed, without the monthly and fee filters.
            dtm_two = _BMS_TWO_BalanceBasic(strAttSQL_Before, strAttSQL_Current, 0, 0, 0, 0, 0, 0)
        Else
            ' With lDetail not 0 the caller's breakdown flags are passed through, so level-two
            ' rows may carry breakdown ids.
            dtm_two = _BMS_TWO_BalanceBasic(strAttSQL_Before, strAttSQL_Current, lDepartment, lSession, lUser, lCostCenter, lOjbect, FinItemProjectType)
        End If
        '一级
        dtm_one = New DataTable
        If lDetail = 0 Then
            ' Level one follows the same lDetail rule as level two, again with only the base
            ' clauses.
            dtm_one = _BMS_ONE_BalanceBasic(strAttSQL_Before, strAttSQL_Current, 0, 0, 0, 0, 0, 0)
        Else
            dtm_one = _BMS_ONE_BalanceBasic(strAttSQL_Before, strAttSQL_Current, lDepartment, lSession, lUser, lCostCenter, lOjbect, FinItemProjectType)
        End If

        ' Columns are added without a type, so each holds String; numbers written later are stored
        ' as text and read back through Val. The first four positions (level, code, name,
        ' currency) are used by index when the subtotal rows are filled.
        DataTableData.Columns.Add("FinItemLevel")
        DataTableData.Columns.Add("FinItemNo")
        DataTableData.Columns.Add("FinItemName")
        DataTableData.Columns.Add("Currency")
        ' Each _CUR column sits just before its _BEN partner and exists only when lcurr = 0.
        ' Writing to a missing column would throw, which is why every _CUR assignment below
        ' repeats this test.
        If lcurr = 0 Then
            DataTableData.Columns.Add("Initial_Debit_CUR")
        End If
        ' Local-currency (_BEN) columns exist in every mode, so they are written without any lcurr
        ' test.
        DataTableData.Columns.Add("Initial_Debit_BEN")
        If lcurr = 0 Then
            DataTableData.Columns.Add("Initial_Credit_CUR")
        End If
        DataTableData.Columns.Add("Initial_Credit_BEN")
        If lcurr = 0 Then
            DataTableData.Columns.Add("Current_Debit_CUR")
        End If
        DataTableData.Columns.Add("Current_Debit_BEN")
        If lcurr = 0 Then
            DataTableData.Columns.Add("Current_Credit_CUR")
        End If
        DataTableData.Columns.Add("Current_Credit_BEN")
        If lcurr = 0 Then
            DataTableData.Columns.Add("Final_Debit_CUR")
        End If
        DataTableData.Columns.Add("Final_Debit_BEN")
        If lcurr = 0 Then
            DataTableData.Columns.Add("Final_Credit_CUR")
        End If
        DataTableData.Columns.Add("Final_Credit_BEN")


        '部门
        If lDepartment = 1 Then
            ' Breakdown columns come after all amount columns, in this fixed order, and only for
            ' flags equal to exactly 1; any other value leaves the column out.
            DataTableData.Columns.Add("VouDepartment")
        End If

        '科目
        If lSession = 1 Then
            DataTableData.Columns.Add("VouSession")
        End If

        '人员
        If lUser = 1 Then
            DataTableData.Columns.Add("VouUser")
        End If
        '核算
        If lCostCenter = 1 Then
            DataTableData.Columns.Add("VouCostObject")
        End If
        '对象
        If lOjbect = 1 Then
            DataTableData.Columns.Add("VouObject")
        End If
        '项目核算
        If FinItemProjectType = 1 Then
            DataTableData.Columns.Add("VouProject")
        End If
        DTtemp2 = New DataTable
        ' Clone copies columns but no rows, so the later index-by-index copy from DTtemp2 into
        ' DataTableData lines up column for column.
        DTtemp2 = DataTableData.Clone() '3. 根据汇总组织的新表结构
        '1 明细表
        If lcurr = 0 Then '1
            ' The first detail pass handles period rows (BeginFlag = 0) and takes the opening
            ' amounts from the opening row of the same account and currency. Opening-only rows
            ' (BeginFlag = 1) follow in the loop at 223.
            For i = 0 To dtm_three.Rows.Count - 1
                ' A new row is made on every iteration, but it is only added when the source row
                ' passes the flag test; a row of the other kind leaves its new row unused.
                Dim dr = DTtemp2.NewRow
                ' Val treats an empty or NULL flag as 0, so such a row is handled by this pass,
                ' not the second pass at 223.
                If Microsoft.VisualBasic.Val(dtm_three.Rows(i)("BeginFlag").ToString) = 0 Then
                    ' The query is lazy: each Count and First below re-runs it over all of
                    ' dtm_three. It finds opening rows (flag 1) with the same code text and
                    ' currency text, and only the first one is used. Example: period row 1001 in
                    ' currency 1 pairs with opening row 1001 in currency 1, not with 1001 in
                    ' currency 2.
                    Dim BeginFlag As EnumerableRowCollection(Of DataRow) = dtm_three.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString = dtm_three.Rows(i)("FinItemNo").ToString And Microsoft.VisualBasic.Val(ite("BeginFlag").ToString) = 1 And ite("Currency").ToString = dtm_three.Rows(i)("Currency").ToString)
                    Dim Initial_Debit_drv As DataTable = New DataTable

                    ' The code goes through Val, so "1001" becomes the number 1001 and is passed
                    ' as text. The lookup must return at least one row, since Rows(0) is read
                    ' below without a count check and an empty table would throw.
                    Initial_Debit_drv = GET_MTFinItem(New String() {Microsoft.VisualBasic.Val(dtm_three.Rows(i)("FinItemNo").ToString)})
                    dr("FinItemLevel") = Initial_Debit_drv.Rows(0)("FinItemLevel").ToString '级次
                    ' FinItemNo is written as the Val of the source code, so its text has the same
                    ' form as the level-one codes it is later compared with.
                    dr("FinItemNo") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("FinItemNo").ToString) '科目代码
                    dr("FinItemName") = Initial_Debit_drv.Rows(0)("FinItemNewNameC").ToString '科目名称
                    ' CInt throws on an empty or non-numeric currency cell, so every source row
                    ' needs a numeric currency; GetCurr's text is what is shown and later matched
                    ' on.
                    dr("Currency") = GetCurr(CInt(dtm_three.Rows(i)("Currency").ToString)) '币种RMBJPYUSD

                    If lcurr = 0 Then
                        If BeginFlag.Count > 0 Then '期初
                            ' Opening original-currency amounts come from the first matching
                            ' opening row; with no opening row they start at 0.
                            dr("Initial_Debit_CUR") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Original_Debit"))
                            dr("Initial_Credit_CUR") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Original_Credit"))
                        Else
                            dr("Initial_Debit_CUR") = 0
                            dr("Initial_Credit_CUR") = 0
                        End If
                        ' Period original-currency amounts come from the period row itself.
                        dr("Current_Debit_CUR") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("Original_Debit").ToString) '本期借方
                        dr("Current_Credit_CUR") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("Original_Credit").ToString) '本期贷方
                        ' The flag cell is text compared with the number 0, so Visual Basic
                        ' compares it numerically. Flag 0 nets the balance onto one side; any
                        ' other flag keeps debit and credit totals apart. Net example: opening
                        ' debit 100, period debit 50, opening credit 30, period credit 200 gives
                        ' 100 + 50 - 30 - 200 = -80, so final debit 0 and final credit 80.
                        If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then
                            Dim heji As Decimal = 0
                            heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_CUR")) + Microsoft.VisualBasic.Val(dr("Current_Debit_CUR")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_CUR")) - Microsoft.VisualBasic.Val(dr("Current_Credit_CUR")) '期末 计算
                            ' A zero balance takes the Else branch, so a balanced account shows 0
                            ' on both sides.
                            If heji > 0 Then '借方>0 '期末
                                dr("Final_Debit_CUR") = heji
                                dr("Final_Credit_CUR") = 0
                            Else
                                dr("Final_Debit_CUR") = 0
                                dr("Final_Credit_CUR") = -heji
                            End If
                        Else
                            ' Gross example with the same numbers: final debit 100 + 50 = 150 and
                            ' final credit 30 + 200 = 230, with no netting.
                            dr("Final_Debit_CUR") = Microsoft.VisualBasic.Val(dr("Initial_Debit_CUR")) + Microsoft.VisualBasic.Val(dr("Current_Debit_CUR")) '期末 计算
                            dr("Final_Credit_CUR") = Microsoft.VisualBasic.Val(dr("Initial_Credit_CUR")) + Microsoft.VisualBasic.Val(dr("Current_Credit_CUR")) '期末 计算
                        End If
                    End If
                    ' Local amounts are built in every mode, from the same opening match and by
                    ' the same net or gross rule as the original-currency amounts.
                    If BeginFlag.Count > 0 Then '期初
                        dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Debit"))
                        dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Credit"))

                    Else
                        dr("Initial_Debit_BEN") = 0
                        dr("Initial_Credit_BEN") = 0
                    End If
                    ' Period local amounts come from the period row; an empty cell becomes 0
                    ' through Val.
                    dr("Current_Debit_BEN") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("Local_Debit").ToString) '本期借方
                    dr("Current_Credit_BEN") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("Local_Credit").ToString) '本期贷方
                    ' Same netting rule as for original currency, applied to local amounts.
                    ' Example: opening debit 0, period debit 40, period credit 10 on a net account
                    ' gives final debit 30.
                    If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then

                        Dim heji As Decimal = 0
                        heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) - Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                        If heji > 0 Then '借方>0 '期末
                            dr("Final_Debit_BEN") = heji
                            dr("Final_Credit_BEN") = 0
                        Else
                            dr("Final_Debit_BEN") = 0
                            dr("Final_Credit_BEN") = -heji
                        End If
                    Else
                        dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) '期末 计算
                        dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                    End If
                    '部门
                    If lDepartment = 1 Then
                        Dim vDepartment_drv As DataTable = New DataTable
                        vDepartment_drv = GET_MTDepartment(New String() {dtm_three.Rows(i)("VouDepartment").ToString})
                        If vDepartment_drv.Rows.Count > 0 Then
                            dr("VouDepartment") = vDepartment_drv.Rows(0)("DepartmentNameC").ToString
                        End If
                    End If

                    '科目
                    If lSession = 1 Then
                        Dim vSession_drv As DataTable = New DataTable
                        ' The section id is looked up the same way; with no match the cell stays
                        ' empty.
                        vSession_drv = GET_MTSection(New String() {dtm_three.Rows(i)("VouSession").ToString})
                        If vSession_drv.Rows.Count > 0 Then
                            dr("VouSession") = vSession_drv.Rows(0)("SectionNameC").ToString
                        End If
                    End If

                    '人员
                    If lUser = 1 Then
                        Dim VouUser_drv As DataTable = New DataTable
                        ' The employee id is looked up the same way; only the first returned row's
                        ' name is used.
                        VouUser_drv = GET_MTEmployee(New String() {dtm_three.Rows(i)("VouUser").ToString})
                        If VouUser_drv.Rows.Count > 0 Then
                            dr("VouUser") = VouUser_drv.Rows(0)("EmployeeNameC").ToString
                        End If
                    End If
                    '核算
                    If lCostCenter = 1 Then
                        Dim VouCostObject_drv As DataTable = New DataTable
                        ' The profit-centre lookup fills VouCostObject; with no match the cell
                        ' stays empty.
                        VouCostObject_drv = GET_MTProfitCenter(New String() {dtm_three.Rows(i)("VouCostObject").ToString})
                        If VouCostObject_drv.Rows.Count > 0 Then
                            dr("VouCostObject") = VouCostObject_drv.Rows(0)("ProfitCenterNameC").ToString
                        End If
                    End If
                    '对象
                    If lOjbect = 1 Then
                        Dim VouObject_drv As DataTable = New DataTable
                        ' The object lookup follows the same first-row rule.
                        VouObject_drv = GET_MTObject(New String() {dtm_three.Rows(i)("VouObject").ToString})
                        If VouObject_drv.Rows.Count > 0 Then
                            dr("VouObject") = VouObject_drv.Rows(0)("ObjectNameC").ToString
                        End If
                    End If

                    '项目核算
                    If FinItemProjectType = 1 Then
                        ' The project id goes through Val, so an empty id becomes 0 before
                        ' GetFinpro is called; its result is written with no row-count check.
                        dr("VouProject") = GetFinpro(Microsoft.VisualBasic.Val(dtm_three.Rows(i)("VouProject").ToString))
                    End If
                    ' Only period rows reach this point, each adding one row to DTtemp2.
                    DTtemp2.Rows.Add(dr)
                End If
            Next

            ' The second detail pass handles opening-only rows (BeginFlag = 1).
            For i = 0 To dtm_three.Rows.Count - 1

                ' As in the first pass, a row is made each time but only added when its flag is
                ' exactly 1 by Val.
                Dim dr = DTtemp2.NewRow
                If Microsoft.VisualBasic.Val(dtm_three.Rows(i)("BeginFlag").ToString) = 1 Then
                    ' This query looks the other way, for period rows (flag 0) with the same code
                    ' and currency text.
                    Dim BeginFlag As EnumerableRowCollection(Of DataRow) = dtm_three.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString = dtm_three.Rows(i)("FinItemNo").ToString And Microsoft.VisualBasic.Val(ite("BeginFlag").ToString) = 0 And ite("Currency").ToString = dtm_three.Rows(i)("Currency").ToString)
                    ' When a period row exists, the first pass already carried this opening row's
                    ' amounts, so nothing is added here. Only opening rows with no period activity
                    ' become rows of their own. Example: opening 1001 with a period row is
                    ' skipped; opening 1002 with none is added.
                    If BeginFlag.Count > 0 Then

                    Else
                        Dim Initial_Debit_drv As DataTable = New DataTable
                        Initial_Debit_drv = GET_MTFinItem(New String() {Microsoft.VisualBasic.Val(dtm_three.Rows(i)("FinItemNo").ToString)})
                        ' Level and name again come from the account lookup, whose first row must
                        ' exist.
                        dr("FinItemLevel") = Initial_Debit_drv.Rows(0)("FinItemLevel").ToString
                        dr("FinItemNo") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("FinItemNo").ToString) '科目代码
                        dr("FinItemName") = Initial_Debit_drv.Rows(0)("FinItemNewNameC").ToString '科目名称
                        dr("Currency") = GetCurr(CInt(dtm_three.Rows(i)("Currency").ToString)) '币种RMBJPYUSD
                        If lcurr = 0 Then
                            ' The row's own original amounts become the opening amounts and period
                            ' amounts are 0, so the final figures equal the opening balance.
                            ' Example: opening debit 70 and credit 20 on a net account give final
                            ' debit 50 and final credit 0.
                            dr("Initial_Debit_CUR") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("Original_Debit").ToString) '期初借方
                            dr("Initial_Credit_CUR") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("Original_Credit").ToString) '期初贷方
                            dr("Current_Debit_CUR") = 0 '本期借方
                            dr("Current_Credit_CUR") = 0 '本期贷方
                            If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then '借
                                Dim heji As Decimal = 0
                                heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_CUR")) + Microsoft.VisualBasic.Val(dr("Current_Debit_CUR")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_CUR")) - Microsoft.VisualBasic.Val(dr("Current_Credit_CUR")) '期末 计算
                                If heji > 0 Then '借方>0 '期末
                                    dr("Final_Debit_CUR") = heji
                                    dr("Final_Credit_CUR") = 0
                                Else
                                    dr("Final_Debit_CUR") = 0
                                    dr("Final_Credit_CUR") = -heji
                                End If
                            Else
                                ' Gross example: opening debit 70 and credit 20 give final debit
                                ' 70 and final credit 20.
                                dr("Final_Debit_CUR") = Microsoft.VisualBasic.Val(dr("Initial_Debit_CUR")) + Microsoft.VisualBasic.Val(dr("Current_Debit_CUR")) '期末 计算
                                dr("Final_Credit_CUR") = Microsoft.VisualBasic.Val(dr("Initial_Credit_CUR")) + Microsoft.VisualBasic.Val(dr("Current_Credit_CUR")) '期末 计算
                            End If
                        End If
                        If BeginFlag.Count > 0 Then '期初
                            dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Debit"))
                            dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Credit"))
                        Else
                            ' Local opening amounts come from the row itself, since no period row
                            ' was found to pair with.
                            dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("Local_Debit").ToString) ' 期初 
                            dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(dtm_three.Rows(i)("Local_Credit").ToString) '期初   
                        End If
                        dr("Current_Debit_BEN") = 0 '本期借方
                        dr("Current_Credit_BEN") = 0 '本期贷方


                        If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then
                            Dim heji As Decimal = 0
                            heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) - Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                            If heji > 0 Then '借方>0 '期末
                                dr("Final_Debit_BEN") = heji
                                dr("Final_Credit_BEN") = 0
                            Else
                                dr("Final_Debit_BEN") = 0
                                dr("Final_Credit_BEN") = -heji
                            End If
                        Else
                            ' On a gross account the final local amounts simply repeat the opening
                            ' ones, because period amounts are 0.
                            dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) '期末 计算
                            dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                        End If
                        '部门
                        If lDepartment = 1 Then
                            Dim vDepartment_drv As DataTable = New DataTable
                            ' Breakdown names are looked up for opening-only rows exactly as for
                            ' period rows.
                            vDepartment_drv = GET_MTDepartment(New String() {dtm_three.Rows(i)("VouDepartment").ToString})
                            If vDepartment_drv.Rows.Count > 0 Then
                                dr("VouDepartment") = vDepartment_drv.Rows(0)("DepartmentNameC").ToString
                            End If
                        End If

                        '科目
                        If lSession = 1 Then
                            Dim vSession_drv As DataTable = New DataTable
                            vSession_drv = GET_MTSection(New String() {dtm_three.Rows(i)("VouSession").ToString})
                            If vSession_drv.Rows.Count > 0 Then
                                dr("VouSession") = vSession_drv.Rows(0)("SectionNameC").ToString
                            End If
                        End If

                        '人员
                        If lUser = 1 Then
                            Dim VouUser_drv As DataTable = New DataTable
                            VouUser_drv = GET_MTEmployee(New String() {dtm_three.Rows(i)("VouUser").ToString})
                            If VouUser_drv.Rows.Count > 0 Then
                                dr("VouUser") = VouUser_drv.Rows(0)("EmployeeNameC").ToString
                            End If
                        End If
                        '核算
                        If lCostCenter = 1 Then
                            Dim VouCostObject_drv As DataTable = New DataTable
                            VouCostObject_drv = GET_MTProfitCenter(New String() {dtm_three.Rows(i)("VouCostObject").ToString})
                            If VouCostObject_drv.Rows.Count > 0 Then
                                dr("VouCostObject") = VouCostObject_drv.Rows(0)("ProfitCenterNameC").ToString
                            End If
                        End If
                        '对象
                        If lOjbect = 1 Then
                            Dim VouObject_drv As DataTable = New DataTable
                            VouObject_drv = GET_MTObject(New String() {dtm_three.Rows(i)("VouObject").ToString})
                            If VouObject_drv.Rows.Count > 0 Then
                                dr("VouObject") = VouObject_drv.Rows(0)("ObjectNameC").ToString
                            End If
                        End If

                        '项目核算
                        If FinItemProjectType = 1 Then
                            ' Project names use the same Val-then-GetFinpro step as the first
                            ' pass.
                            dr("VouProject") = GetFinpro(Microsoft.VisualBasic.Val(dtm_three.Rows(i)("VouProject").ToString))
                        End If
                        ' Rows added here follow all first-pass rows in DTtemp2; their final place
                        ' is set by the sort on FinItemNo.
                        DTtemp2.Rows.Add(dr)
                    End If

                End If
            Next
        End If
        '2 组织报表结构

        DTtemp3 = New DataTable
        DTtemp3 = DataTableData.Clone() '3. 根据汇总组织的新表结构

        ' The report set goes through the same two passes into DTtemp3. Original-currency cells
        ' are always written as 0 and only local amounts are computed.
        For i = 0 To dtm_three_bg.Rows.Count - 1

            Dim dr = DTtemp3.NewRow
            If Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("BeginFlag").ToString) = 0 Then
                ' Pairs each period row with the first opening row of the same code and currency
                ' text, re-scanning dtm_three_bg on each Count or First.
                Dim BeginFlag As EnumerableRowCollection(Of DataRow) = dtm_three_bg.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString = dtm_three_bg.Rows(i)("FinItemNo").ToString And Microsoft.VisualBasic.Val(ite("BeginFlag").ToString) = 1 And ite("Currency").ToString = dtm_three_bg.Rows(i)("Currency").ToString)
                Dim Initial_Debit_drv As DataTable = New DataTable
                ' As in the detail passes, the account lookup must return a row, since Rows(0) is
                ' read unchecked.
                Initial_Debit_drv = GET_MTFinItem(New String() {Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("FinItemNo").ToString)})
                dr("FinItemLevel") = Initial_Debit_drv.Rows(0)("FinItemLevel").ToString
                dr("FinItemNo") = Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("FinItemNo").ToString) '科目代码
                dr("FinItemName") = Initial_Debit_drv.Rows(0)("FinItemNewNameC").ToString '科目名称
                dr("Currency") = GetCurr(CInt(dtm_three_bg.Rows(i)("Currency").ToString)) '币种RMBJPYUSD
                ' Whatever the opening match, every original-currency cell of a report row is 0,
                ' so report rows add nothing to the _CUR subtotals.
                If lcurr = 0 Then
                    If BeginFlag.Count > 0 Then
                        dr("Initial_Debit_CUR") = 0
                        dr("Initial_Credit_CUR") = 0
                    Else
                        dr("Initial_Debit_CUR") = 0
                        dr("Initial_Credit_CUR") = 0
                    End If
                    dr("Current_Debit_CUR") = 0 '本期借方
                    dr("Current_Credit_CUR") = 0 '本期贷方
                    dr("Final_Debit_CUR") = 0 '期末借方
                    dr("Final_Credit_CUR") = 0 '期末贷方
                End If
                ' Local opening amounts come from the matched opening row, or 0 when none exists.
                If BeginFlag.Count > 0 Then '期初
                    dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Debit"))
                    dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Credit"))
                Else
                    dr("Initial_Debit_BEN") = 0
                    dr("Initial_Credit_BEN") = 0
                End If
                dr("Current_Debit_BEN") = Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("Local_Debit").ToString) '本期借方
                dr("Current_Credit_BEN") = Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("Local_Credit").ToString) '本期贷方

                ' Net example: opening credit 500, period debit 120, period credit 20 gives 120 -
                ' 500 - 20 = -400, so final debit 0 and final credit 400.
                If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then
                    Dim heji As Decimal = 0
                    heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) - Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                    If heji > 0 Then '借方>0 '期末
                        dr("Final_Debit_BEN") = heji
                        dr("Final_Credit_BEN") = 0
                    Else
                        dr("Final_Debit_BEN") = 0
                        dr("Final_Credit_BEN") = -heji
                    End If
                Else
                    ' Gross example with the same numbers: final debit 120 and final credit 520.
                    dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) '期末 计算
                    dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                End If
                '部门
                If lDepartment = 1 Then
                    Dim vDepartment_drv As DataTable = New DataTable
                    vDepartment_drv = GET_MTDepartment(New String() {dtm_three_bg.Rows(i)("VouDepartment").ToString})
                    If vDepartment_drv.Rows.Count > 0 Then
                        dr("VouDepartment") = vDepartment_drv.Rows(0)("DepartmentNameC").ToString
                    End If
                End If

                '科目
                If lSession = 1 Then
                    Dim vSession_drv As DataTable = New DataTable
                    vSession_drv = GET_MTSection(New String() {dtm_three_bg.Rows(i)("VouSession").ToString})
                    If vSession_drv.Rows.Count > 0 Then
                        dr("VouSession") = vSession_drv.Rows(0)("SectionNameC").ToString
                    End If
                End If

                '人员
                If lUser = 1 Then
                    Dim VouUser_drv As DataTable = New DataTable
                    VouUser_drv = GET_MTEmployee(New String() {dtm_three_bg.Rows(i)("VouUser").ToString})
                    If VouUser_drv.Rows.Count > 0 Then
                        dr("VouUser") = VouUser_drv.Rows(0)("EmployeeNameC").ToString
                    End If
                End If
                '核算
                If lCostCenter = 1 Then
                    Dim VouCostObject_drv As DataTable = New DataTable
                    VouCostObject_drv = GET_MTProfitCenter(New String() {dtm_three_bg.Rows(i)("VouCostObject").ToString})
                    If VouCostObject_drv.Rows.Count > 0 Then
                        dr("VouCostObject") = VouCostObject_drv.Rows(0)("ProfitCenterNameC").ToString
                    End If
                End If
                '对象
                If lOjbect = 1 Then
                    Dim VouObject_drv As DataTable = New DataTable
                    VouObject_drv = GET_MTObject(New String() {dtm_three_bg.Rows(i)("VouObject").ToString})
                    If VouObject_drv.Rows.Count > 0 Then
                        dr("VouObject") = VouObject_drv.Rows(0)("ObjectNameC").ToString
                    End If
                End If

                '项目核算
                If FinItemProjectType = 1 Then
                    dr("VouProject") = GetFinpro(Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("VouProject").ToString))
                End If
                ' Only period rows are added in this pass.
                DTtemp3.Rows.Add(dr)
            End If

        Next

        For i = 0 To dtm_three_bg.Rows.Count - 1

            Dim dr = DTtemp3.NewRow
            ' Second pass over the report set, for opening rows (flag 1) only.
            If Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("BeginFlag").ToString) = 1 Then
                Dim BeginFlag As EnumerableRowCollection(Of DataRow) = dtm_three_bg.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString = dtm_three_bg.Rows(i)("FinItemNo").ToString And Microsoft.VisualBasic.Val(ite("BeginFlag").ToString) = 0 And ite("Currency").ToString = dtm_three_bg.Rows(i)("Currency").ToString)
                ' An opening row with a matching period row was already carried by the first pass,
                ' so it is skipped here.
                If BeginFlag.Count > 0 Then

                Else

                    Dim Initial_Debit_drv As DataTable = New DataTable

                    ' The code lookup must again return a row for Rows(0) below.
                    Initial_Debit_drv = GET_MTFinItem(New String() {Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("FinItemNo").ToString)})
                    dr("FinItemLevel") = Initial_Debit_drv.Rows(0)("FinItemLevel").ToString
                    dr("FinItemNo") = Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("FinItemNo").ToString) '科目代码
                    dr("FinItemName") = Initial_Debit_drv.Rows(0)("FinItemNewNameC").ToString '科目名称
                    dr("Currency") = GetCurr(CInt(dtm_three_bg.Rows(i)("Currency").ToString)) '币种RMBJPYUSD
                    If lcurr = 0 Then
                        dr("Initial_Debit_CUR") = 0 ' 期初 
                        dr("Initial_Credit_CUR") = 0 ' 期初 
                        dr("Current_Debit_CUR") = 0 '本期借方
                        dr("Current_Credit_CUR") = 0 '本期贷方
                        dr("Final_Debit_CUR") = 0 '期末借方
                        dr("Final_Credit_CUR") = 0 '期末贷方

                    End If
                    ' The row's local amounts are copied as text into the opening cells. The Val
                    ' calls in the balance step below turn them back into numbers, with empty text
                    ' becoming 0.
                    dr("Initial_Debit_BEN") = dtm_three_bg.Rows(i)("Local_Debit").ToString ' 期初 
                    dr("Initial_Credit_BEN") = dtm_three_bg.Rows(i)("Local_Credit").ToString '期初   
                    dr("Current_Debit_BEN") = 0 '本期借方
                    dr("Current_Credit_BEN") = 0 '本期贷方

                    ' With period amounts at 0 the final balance equals the opening balance.
                    ' Example: opening debit 300 and credit 0 on a net account give final debit
                    ' 300.
                    If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then
                        Dim heji As Decimal = 0
                        heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) - Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                        If heji > 0 Then '借方>0 '期末
                            dr("Final_Debit_BEN") = heji
                            dr("Final_Credit_BEN") = 0
                        Else
                            dr("Final_Debit_BEN") = 0
                            dr("Final_Credit_BEN") = -heji
                        End If
                    Else
                        dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) '期末 计算
                        dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                    End If
                    '部门
                    If lDepartment = 1 Then
                        Dim vDepartment_drv As DataTable = New DataTable
                        vDepartment_drv = GET_MTDepartment(New String() {dtm_three_bg.Rows(i)("VouDepartment").ToString})
                        If vDepartment_drv.Rows.Count > 0 Then
                            dr("VouDepartment") = vDepartment_drv.Rows(0)("DepartmentNameC").ToString
                        End If
                    End If

                    '科目
                    If lSession = 1 Then
                        Dim vSession_drv As DataTable = New DataTable
                        vSession_drv = GET_MTSection(New String() {dtm_three_bg.Rows(i)("VouSession").ToString})
                        If vSession_drv.Rows.Count > 0 Then
                            dr("VouSession") = vSession_drv.Rows(0)("SectionNameC").ToString
                        End If
                    End If

                    '人员
                    If lUser = 1 Then
                        Dim VouUser_drv As DataTable = New DataTable
                        VouUser_drv = GET_MTEmployee(New String() {dtm_three_bg.Rows(i)("VouUser").ToString})
                        If VouUser_drv.Rows.Count > 0 Then
                            dr("VouUser") = VouUser_drv.Rows(0)("EmployeeNameC").ToString
                        End If
                    End If
                    '核算
                    If lCostCenter = 1 Then
                        Dim VouCostObject_drv As DataTable = New DataTable
                        VouCostObject_drv = GET_MTProfitCenter(New String() {dtm_three_bg.Rows(i)("VouCostObject").ToString})
                        If VouCostObject_drv.Rows.Count > 0 Then
                            dr("VouCostObject") = VouCostObject_drv.Rows(0)("ProfitCenterNameC").ToString
                        End If
                    End If
                    '对象
                    If lOjbect = 1 Then
                        Dim VouObject_drv As DataTable = New DataTable
                        VouObject_drv = GET_MTObject(New String() {dtm_three_bg.Rows(i)("VouObject").ToString})
                        If VouObject_drv.Rows.Count > 0 Then
                            dr("VouObject") = VouObject_drv.Rows(0)("ObjectNameC").ToString
                        End If
                    End If

                    '项目核算
                    If FinItemProjectType = 1 Then
                        dr("VouProject") = GetFinpro(Microsoft.VisualBasic.Val(dtm_three_bg.Rows(i)("VouProject").ToString))
                    End If
                    ' Opening-only report rows follow the period rows in DTtemp3.
                    DTtemp3.Rows.Add(dr)
                End If
            End If
        Next

        '二级
        kmtr1 = DataTableData.Clone() '3. 根据汇总组织的新表结构

        ' Level-two rows go through the same two passes into kmtr1. Their original-currency cells
        ' are always 0, and breakdown names are filled only when lDetail = 1.
        For i = 0 To dtm_two.Rows.Count - 1

            Dim dr = kmtr1.NewRow
            If Microsoft.VisualBasic.Val(dtm_two.Rows(i)("BeginFlag").ToString) = 0 Then
                ' Matches opening rows within dtm_two by code and currency text, as for the other
                ' sets.
                Dim BeginFlag As EnumerableRowCollection(Of DataRow) = dtm_two.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString = dtm_two.Rows(i)("FinItemNo").ToString And Microsoft.VisualBasic.Val(ite("BeginFlag").ToString) = 1 And ite("Currency").ToString = dtm_two.Rows(i)("Currency").ToString)

                Dim Initial_Debit_drv As DataTable = New DataTable
                Initial_Debit_drv = GET_MTFinItem(New String() {Microsoft.VisualBasic.Val(dtm_two.Rows(i)("FinItemNo").ToString)})
                dr("FinItemLevel") = Initial_Debit_drv.Rows(0)("FinItemLevel").ToString
                dr("FinItemNo") = Microsoft.VisualBasic.Val(dtm_two.Rows(i)("FinItemNo").ToString) '科目代码
                dr("FinItemName") = Initial_Debit_drv.Rows(0)("FinItemNewNameC").ToString '科目名称
                dr("Currency") = GetCurr(CInt(dtm_two.Rows(i)("Currency").ToString)) '币种RMBJPYUSD
                If lcurr = 0 Then
                    dr("Initial_Debit_CUR") = 0 '期初借方
                    dr("Initial_Credit_CUR") = 0 '期初贷方
                    dr("Current_Debit_CUR") = 0 '本期借方
                    dr("Current_Credit_CUR") = 0 '本期贷方
                    dr("Final_Debit_CUR") = 0 '期末借方
                    dr("Final_Credit_CUR") = 0 '期末贷方
                End If
                ' Local opening amounts come from the matched opening row, or 0.
                If BeginFlag.Count > 0 Then '期初
                    dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Debit"))
                    dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Credit"))
                Else
                    dr("Initial_Debit_BEN") = 0
                    dr("Initial_Credit_BEN") = 0
                End If
                dr("Current_Debit_BEN") = Microsoft.VisualBasic.Val(dtm_two.Rows(i)("Local_Debit").ToString) '本期借方
                dr("Current_Credit_BEN") = Microsoft.VisualBasic.Val(dtm_two.Rows(i)("Local_Credit").ToString) '本期贷方

                ' Same net or gross rule on local amounts, decided by the account's own flag.
                If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then

                    Dim heji As Decimal = 0
                    heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) - Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                    If heji > 0 Then '借方>0 '期末
                        dr("Final_Debit_BEN") = heji
                        dr("Final_Credit_BEN") = 0
                    Else
                        dr("Final_Debit_BEN") = 0
                        dr("Final_Credit_BEN") = -heji
                    End If
                Else
                    ' Gross example: opening debit 10, period debit 5, opening credit 2, period
                    ' credit 1 gives final debit 15 and final credit 3.
                    dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) '期末 计算
                    dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                End If
                ' With lDetail = 0 the level-two query ran without breakdown, so these cells stay
                ' empty even where their columns exist; SameBreakdownCells later treats them as
                ' empty text.
                If lDetail = 1 Then
                    '部门
                    If lDepartment = 1 Then
                        Dim vDepartment_drv As DataTable = New DataTable
                        vDepartment_drv = GET_MTDepartment(New String() {dtm_two.Rows(i)("VouDepartment").ToString})
                        If vDepartment_drv.Rows.Count > 0 Then
                            dr("VouDepartment") = vDepartment_drv.Rows(0)("DepartmentNameC").ToString
                        End If
                    End If

                    '科目
                    If lSession = 1 Then
                        Dim vSession_drv As DataTable = New DataTable
                        vSession_drv = GET_MTSection(New String() {dtm_two.Rows(i)("VouSession").ToString})
                        If vSession_drv.Rows.Count > 0 Then
                            dr("VouSession") = vSession_drv.Rows(0)("SectionNameC").ToString
                        End If
                    End If

                    '人员
                    If lUser = 1 Then
                        Dim VouUser_drv As DataTable = New DataTable
                        VouUser_drv = GET_MTEmployee(New String() {dtm_two.Rows(i)("VouUser").ToString})
                        If VouUser_drv.Rows.Count > 0 Then
                            dr("VouUser") = VouUser_drv.Rows(0)("EmployeeNameC").ToString
                        End If
                    End If
                    '核算
                    If lCostCenter = 1 Then
                        Dim VouCostObject_drv As DataTable = New DataTable
                        VouCostObject_drv = GET_MTProfitCenter(New String() {dtm_two.Rows(i)("VouCostObject").ToString})
                        If VouCostObject_drv.Rows.Count > 0 Then
                            dr("VouCostObject") = VouCostObject_drv.Rows(0)("ProfitCenterNameC").ToString
                        End If
                    End If
                    '对象
                    If lOjbect = 1 Then
                        Dim VouObject_drv As DataTable = New DataTable
                        VouObject_drv = GET_MTObject(New String() {dtm_two.Rows(i)("VouObject").ToString})
                        If VouObject_drv.Rows.Count > 0 Then
                            dr("VouObject") = VouObject_drv.Rows(0)("ObjectNameC").ToString
                        End If
                    End If

                    '项目核算
                    If FinItemProjectType = 1 Then
                        dr("VouProject") = GetFinpro(Microsoft.VisualBasic.Val(dtm_two.Rows(i)("VouProject").ToString))
                    End If
                End If
                ' Each level-two period row is added to kmtr1; it reaches the output only if a
                ' report row's code starts with its code.
                kmtr1.Rows.Add(dr)
            End If
        Next

        For i = 0 To dtm_two.Rows.Count - 1

            Dim dr = kmtr1.NewRow
            ' Second level-two pass, for opening rows only.
            If Microsoft.VisualBasic.Val(dtm_two.Rows(i)("BeginFlag").ToString) = 1 Then
                Dim BeginFlag As EnumerableRowCollection(Of DataRow) = dtm_two.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString = dtm_two.Rows(i)("FinItemNo").ToString And Microsoft.VisualBasic.Val(ite("BeginFlag").ToString) = 0 And ite("Currency").ToString = dtm_two.Rows(i)("Currency").ToString)
                ' Skipped when a period row of the same code and currency exists, since that row
                ' already carries the opening amounts.
                If BeginFlag.Count > 0 Then

                Else
                    Dim Initial_Debit_drv As DataTable = New DataTable

                    Initial_Debit_drv = GET_MTFinItem(New String() {Microsoft.VisualBasic.Val(dtm_two.Rows(i)("FinItemNo").ToString)})
                    dr("FinItemLevel") = Initial_Debit_drv.Rows(0)("FinItemLevel").ToString
                    dr("FinItemNo") = Microsoft.VisualBasic.Val(dtm_two.Rows(i)("FinItemNo").ToString) '科目代码
                    dr("FinItemName") = Initial_Debit_drv.Rows(0)("FinItemNewNameC").ToString '科目名称
                    dr("Currency") = GetCurr(CInt(dtm_two.Rows(i)("Currency").ToString)) '币种RMBJPYUSD
                    If lcurr = 0 Then
                        dr("Initial_Debit_CUR") = 0 ' 期初 
                        dr("Initial_Credit_CUR") = 0 ' 期初 
                        dr("Current_Debit_CUR") = 0 '本期借方
                        dr("Current_Credit_CUR") = 0 '本期贷方
                        dr("Final_Debit_CUR") = 0 '期末借方
                        dr("Final_Credit_CUR") = 0 '期末贷方
                    End If
                    ' Opening local amounts come from the row itself; period amounts are 0.
                    dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(dtm_two.Rows(i)("Local_Debit").ToString) ' 期初 
                    dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(dtm_two.Rows(i)("Local_Credit").ToString) '期初   
                    dr("Current_Debit_BEN") = 0 '本期借方
                    dr("Current_Credit_BEN") = 0 '本期贷方

                    If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then
                        Dim heji As Decimal = 0
                        heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) - Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                        If heji > 0 Then '借方>0 '期末
                            dr("Final_Debit_BEN") = heji
                            dr("Final_Credit_BEN") = 0
                        Else
                            dr("Final_Debit_BEN") = 0
                            dr("Final_Credit_BEN") = -heji
                        End If
                    Else
                        ' On a gross account the final local amounts repeat the opening ones.
                        dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) '期末 计算
                        dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                    End If
                    ' Breakdown names are filled again only when lDetail = 1.
                    If lDetail = 1 Then
                        '部门
                        If lDepartment = 1 Then
                            Dim vDepartment_drv As DataTable = New DataTable
                            vDepartment_drv = GET_MTDepartment(New String() {dtm_two.Rows(i)("VouDepartment").ToString})
                            If vDepartment_drv.Rows.Count > 0 Then
                                dr("VouDepartment") = vDepartment_drv.Rows(0)("DepartmentNameC").ToString
                            End If
                        End If

                        '科目
                        If lSession = 1 Then
                            Dim vSession_drv As DataTable = New DataTable
                            vSession_drv = GET_MTSection(New String() {dtm_two.Rows(i)("VouSession").ToString})
                            If vSession_drv.Rows.Count > 0 Then
                                dr("VouSession") = vSession_drv.Rows(0)("SectionNameC").ToString
                            End If
                        End If

                        '人员
                        If lUser = 1 Then
                            Dim VouUser_drv As DataTable = New DataTable
                            VouUser_drv = GET_MTEmployee(New String() {dtm_two.Rows(i)("VouUser").ToString})
                            If VouUser_drv.Rows.Count > 0 Then
                                dr("VouUser") = VouUser_drv.Rows(0)("EmployeeNameC").ToString
                            End If
                        End If
                        '核算
                        If lCostCenter = 1 Then
                            Dim VouCostObject_drv As DataTable = New DataTable
                            VouCostObject_drv = GET_MTProfitCenter(New String() {dtm_two.Rows(i)("VouCostObject").ToString})
                            If VouCostObject_drv.Rows.Count > 0 Then
                                dr("VouCostObject") = VouCostObject_drv.Rows(0)("ProfitCenterNameC").ToString
                            End If
                        End If
                        '对象
                        If lOjbect = 1 Then
                            Dim VouObject_drv As DataTable = New DataTable
                            VouObject_drv = GET_MTObject(New String() {dtm_two.Rows(i)("VouObject").ToString})
                            If VouObject_drv.Rows.Count > 0 Then
                                dr("VouObject") = VouObject_drv.Rows(0)("ObjectNameC").ToString
                            End If
                        End If

                        '项目核算
                        If FinItemProjectType = 1 Then
                            dr("VouProject") = GetFinpro(Microsoft.VisualBasic.Val(dtm_two.Rows(i)("VouProject").ToString))
                        End If
                    End If
                    ' Opening-only level-two rows follow the period rows in kmtr1.
                    kmtr1.Rows.Add(dr)
                End If
            End If
        Next

        '一级
        kmtr0 = DataTableData.Clone() '3. 根据汇总组织的新表结构

        ' Level-one rows follow the same two passes into kmtr0, with _CUR cells at 0 and breakdown
        ' names only when lDetail = 1.
        For i = 0 To dtm_one.Rows.Count - 1

            Dim dr = kmtr0.NewRow
            If Microsoft.VisualBasic.Val(dtm_one.Rows(i)("BeginFlag").ToString) = 0 Then
                ' Pairs period rows with opening rows of the same code and currency text within
                ' dtm_one.
                Dim BeginFlag As EnumerableRowCollection(Of DataRow) = dtm_one.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString = dtm_one.Rows(i)("FinItemNo").ToString And Microsoft.VisualBasic.Val(ite("BeginFlag").ToString) = 1 And ite("Currency").ToString = dtm_one.Rows(i)("Currency").ToString)

                Dim Initial_Debit_drv As DataTable = New DataTable
                Initial_Debit_drv = GET_MTFinItem(New String() {Microsoft.VisualBasic.Val(dtm_one.Rows(i)("FinItemNo").ToString)})
                dr("FinItemLevel") = Initial_Debit_drv.Rows(0)("FinItemLevel").ToString
                dr("FinItemNo") = Microsoft.VisualBasic.Val(dtm_one.Rows(i)("FinItemNo").ToString) '科目代码
                dr("FinItemName") = Initial_Debit_drv.Rows(0)("FinItemNewNameC").ToString '科目名称
                dr("Currency") = GetCurr(CInt(dtm_one.Rows(i)("Currency").ToString)) '币种RMBJPYUSD
                If lcurr = 0 Then
                    dr("Initial_Debit_CUR") = 0 '期初借方
                    dr("Initial_Credit_CUR") = 0 '期初贷方
                    dr("Current_Debit_CUR") = 0 '本期借方
                    dr("Current_Credit_CUR") = 0 '本期贷方
                    dr("Final_Debit_CUR") = 0 '期末借方
                    dr("Final_Credit_CUR") = 0 '期末贷方
                End If
                ' Local opening amounts come from the matched opening row, or 0.
                If BeginFlag.Count > 0 Then '期初
                    dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Debit"))
                    dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(BeginFlag.First().Item("Local_Credit"))
                Else
                    dr("Initial_Debit_BEN") = 0
                    dr("Initial_Credit_BEN") = 0
                End If
                dr("Current_Debit_BEN") = Microsoft.VisualBasic.Val(dtm_one.Rows(i)("Local_Debit").ToString) '本期借方
                dr("Current_Credit_BEN") = Microsoft.VisualBasic.Val(dtm_one.Rows(i)("Local_Credit").ToString) '本期贷方

                ' Same net or gross rule on local amounts.
                If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then
                    Dim heji As Decimal = 0
                    heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) - Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                    If heji > 0 Then '借方>0 '期末
                        dr("Final_Debit_BEN") = heji
                        dr("Final_Credit_BEN") = 0
                    Else
                        dr("Final_Debit_BEN") = 0
                        dr("Final_Credit_BEN") = -heji
                    End If
                Else
                    ' Gross totals keep debit and credit apart, so both final cells can be
                    ' non-zero on the same row.
                    dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) '期末 计算
                    dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                End If
                ' Breakdown names only when lDetail = 1. With lDetail = 0 these cells stay empty,
                ' which lets level-one rows of one code and currency match in the merge step.
                If lDetail = 1 Then
                    '部门
                    If lDepartment = 1 Then
                        Dim vDepartment_drv As DataTable = New DataTable
                        vDepartment_drv = GET_MTDepartment(New String() {dtm_one.Rows(i)("VouDepartment").ToString})
                        If vDepartment_drv.Rows.Count > 0 Then
                            dr("VouDepartment") = vDepartment_drv.Rows(0)("DepartmentNameC").ToString
                        End If
                    End If

                    '科目
                    If lSession = 1 Then
                        Dim vSession_drv As DataTable = New DataTable
                        vSession_drv = GET_MTSection(New String() {dtm_one.Rows(i)("VouSession").ToString})
                        If vSession_drv.Rows.Count > 0 Then
                            dr("VouSession") = vSession_drv.Rows(0)("SectionNameC").ToString
                        End If
                    End If

                    '人员
                    If lUser = 1 Then
                        Dim VouUser_drv As DataTable = New DataTable
                        VouUser_drv = GET_MTEmployee(New String() {dtm_one.Rows(i)("VouUser").ToString})
                        If VouUser_drv.Rows.Count > 0 Then
                            dr("VouUser") = VouUser_drv.Rows(0)("EmployeeNameC").ToString
                        End If
                    End If
                    '核算
                    If lCostCenter = 1 Then
                        Dim VouCostObject_drv As DataTable = New DataTable
                        VouCostObject_drv = GET_MTProfitCenter(New String() {dtm_one.Rows(i)("VouCostObject").ToString})
                        If VouCostObject_drv.Rows.Count > 0 Then
                            dr("VouCostObject") = VouCostObject_drv.Rows(0)("ProfitCenterNameC").ToString
                        End If
                    End If
                    '对象
                    If lOjbect = 1 Then
                        Dim VouObject_drv As DataTable = New DataTable
                        VouObject_drv = GET_MTObject(New String() {dtm_one.Rows(i)("VouObject").ToString})
                        If VouObject_drv.Rows.Count > 0 Then
                            dr("VouObject") = VouObject_drv.Rows(0)("ObjectNameC").ToString
                        End If
                    End If

                    '项目核算
                    If FinItemProjectType = 1 Then
                        dr("VouProject") = GetFinpro(Microsoft.VisualBasic.Val(dtm_one.Rows(i)("VouProject").ToString))
                    End If
                End If
                ' Level-one period rows are added to kmtr0 before any opening-only ones.
                kmtr0.Rows.Add(dr)
            End If
        Next

        For i = 0 To dtm_one.Rows.Count - 1

            Dim dr = kmtr0.NewRow
            ' Second level-one pass, for opening rows only.
            If Microsoft.VisualBasic.Val(dtm_one.Rows(i)("BeginFlag").ToString) = 1 Then
                Dim BeginFlag As EnumerableRowCollection(Of DataRow) = dtm_one.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString = dtm_one.Rows(i)("FinItemNo").ToString And Microsoft.VisualBasic.Val(ite("BeginFlag").ToString) = 0 And ite("Currency").ToString = dtm_one.Rows(i)("Currency").ToString)
                ' Skipped when a period row exists, as in the other second passes.
                If BeginFlag.Count > 0 Then

                Else
                    Dim Initial_Debit_drv As DataTable = New DataTable

                    Initial_Debit_drv = GET_MTFinItem(New String() {Microsoft.VisualBasic.Val(dtm_one.Rows(i)("FinItemNo").ToString)})
                    dr("FinItemLevel") = Initial_Debit_drv.Rows(0)("FinItemLevel").ToString
                    dr("FinItemNo") = Microsoft.VisualBasic.Val(dtm_one.Rows(i)("FinItemNo").ToString) '科目代码
                    dr("FinItemName") = Initial_Debit_drv.Rows(0)("FinItemNewNameC").ToString '科目名称
                    dr("Currency") = GetCurr(CInt(dtm_one.Rows(i)("Currency").ToString)) '币种RMBJPYUSD
                    If lcurr = 0 Then
                        dr("Initial_Debit_CUR") = 0 ' 期初 
                        dr("Initial_Credit_CUR") = 0 ' 期初 
                        dr("Current_Debit_CUR") = 0 '本期借方
                        dr("Current_Credit_CUR") = 0 '本期贷方
                        dr("Final_Debit_CUR") = 0 '期末借方
                        dr("Final_Credit_CUR") = 0 '期末贷方
                    End If
                    ' Opening local amounts come from the row itself; period amounts are 0.
                    dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(dtm_one.Rows(i)("Local_Debit").ToString) ' 期初 
                    dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(dtm_one.Rows(i)("Local_Credit").ToString) '期初   
                    dr("Current_Debit_BEN") = 0 '本期借方
                    dr("Current_Credit_BEN") = 0 '本期贷方

                    If Initial_Debit_drv.Rows(0)("DebitCreditFlag").ToString = 0 Then
                        Dim heji As Decimal = 0
                        heji = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) - Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) - Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                        If heji > 0 Then '借方>0 '期末
                            dr("Final_Debit_BEN") = heji
                            dr("Final_Credit_BEN") = 0
                        Else
                            dr("Final_Debit_BEN") = 0
                            dr("Final_Credit_BEN") = -heji
                        End If
                    Else
                        dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Debit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Debit_BEN")) '期末 计算
                        dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(dr("Initial_Credit_BEN")) + Microsoft.VisualBasic.Val(dr("Current_Credit_BEN")) '期末 计算
                    End If
                    ' Breakdown names again only when lDetail = 1.
                    If lDetail = 1 Then
                        '部门
                        If lDepartment = 1 Then
                            Dim vDepartment_drv As DataTable = New DataTable
                            vDepartment_drv = GET_MTDepartment(New String() {dtm_one.Rows(i)("VouDepartment").ToString})
                            If vDepartment_drv.Rows.Count > 0 Then
                                dr("VouDepartment") = vDepartment_drv.Rows(0)("DepartmentNameC").ToString
                            End If
                        End If

                        '科目
                        If lSession = 1 Then
                            Dim vSession_drv As DataTable = New DataTable
                            vSession_drv = GET_MTSection(New String() {dtm_one.Rows(i)("VouSession").ToString})
                            If vSession_drv.Rows.Count > 0 Then
                                dr("VouSession") = vSession_drv.Rows(0)("SectionNameC").ToString
                            End If
                        End If

                        '人员
                        If lUser = 1 Then
                            Dim VouUser_drv As DataTable = New DataTable
                            VouUser_drv = GET_MTEmployee(New String() {dtm_one.Rows(i)("VouUser").ToString})
                            If VouUser_drv.Rows.Count > 0 Then
                                dr("VouUser") = VouUser_drv.Rows(0)("EmployeeNameC").ToString
                            End If
                        End If
                        '核算
                        If lCostCenter = 1 Then
                            Dim VouCostObject_drv As DataTable = New DataTable
                            VouCostObject_drv = GET_MTProfitCenter(New String() {dtm_one.Rows(i)("VouCostObject").ToString})
                            If VouCostObject_drv.Rows.Count > 0 Then
                                dr("VouCostObject") = VouCostObject_drv.Rows(0)("ProfitCenterNameC").ToString
                            End If
                        End If
                        '对象
                        If lOjbect = 1 Then
                            Dim VouObject_drv As DataTable = New DataTable
                            VouObject_drv = GET_MTObject(New String() {dtm_one.Rows(i)("VouObject").ToString})
                            If VouObject_drv.Rows.Count > 0 Then
                                dr("VouObject") = VouObject_drv.Rows(0)("ObjectNameC").ToString
                            End If
                        End If

                        '项目核算
                        If FinItemProjectType = 1 Then
                            dr("VouProject") = GetFinpro(Microsoft.VisualBasic.Val(dtm_one.Rows(i)("VouProject").ToString))
                        End If
                    End If
                    ' Opening-only level-one rows follow the period rows in kmtr0.
                    kmtr0.Rows.Add(dr)
                End If
            End If
        Next

        '二级汇入报表
        For i = 0 To kmtr1.Rows.Count - 1
            ' A level-two row is kept only if at least one report row's code text starts with its
            ' code text. Example: level-two code 1001 is kept when DTtemp3 holds 100101, and
            ' dropped when no report code begins with 1001. Only the code is tested, so currency
            ' and breakdown play no part here.
            Dim BeginFlag As EnumerableRowCollection(Of DataRow) = DTtemp3.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString.StartsWith(kmtr1.Rows(i)("FinItemNo").ToString))
            If BeginFlag.Count > 0 Then
                ' Kept level-two rows are copied field by field and added with no merge test, so
                ' duplicates in kmtr1 stay duplicates.
                Dim dr = DataTableData.NewRow
                dr("FinItemNo") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("FinItemNo").ToString)
                ' Text cells are trimmed and amounts passed through Val, so an empty amount
                ' becomes 0.
                dr("FinItemName") = Microsoft.VisualBasic.Trim(kmtr1.Rows(i)("FinItemName").ToString)
                dr("FinItemLevel") = Microsoft.VisualBasic.Trim(kmtr1.Rows(i)("FinItemLevel").ToString)
                dr("Currency") = Microsoft.VisualBasic.Trim(kmtr1.Rows(i)("Currency").ToString)
                ' The _CUR values copied here are the zeros set in the level-two passes.
                If lcurr = 0 Then
                    dr("Initial_Debit_CUR") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Initial_Debit_CUR").ToString)
                    dr("Initial_Credit_CUR") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Initial_Credit_CUR").ToString)
                    dr("Current_Debit_CUR") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Current_Debit_CUR").ToString)
                    dr("Current_Credit_CUR") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Current_Credit_CUR").ToString)
                    dr("Final_Debit_CUR") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Final_Debit_CUR").ToString)
                    dr("Final_Credit_CUR") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Final_Credit_CUR").ToString)
                End If
                dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Initial_Debit_BEN").ToString)
                dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Initial_Credit_BEN").ToString)
                dr("Current_Debit_BEN") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Current_Debit_BEN").ToString)
                dr("Current_Credit_BEN") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Current_Credit_BEN").ToString)
                dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Final_Debit_BEN").ToString)
                dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(kmtr1.Rows(i)("Final_Credit_BEN").ToString)
                ' Breakdown names are copied only when lDetail = 1; otherwise those cells stay
                ' empty in the output.
                If lDetail = 1 Then
                    If lDepartment = 1 Then
                        dr("VouDepartment") = Microsoft.VisualBasic.Trim(kmtr1.Rows(i)("VouDepartment").ToString)
                    End If
                    If lSession = 1 Then
                        dr("VouSession") = Microsoft.VisualBasic.Trim(kmtr1.Rows(i)("VouSession").ToString)
                    End If
                    If lUser = 1 Then
                        dr("VouUser") = Microsoft.VisualBasic.Trim(kmtr1.Rows(i)("VouUser").ToString)
                    End If
                    If lCostCenter = 1 Then
                        dr("VouCostObject") = Microsoft.VisualBasic.Trim(kmtr1.Rows(i)("VouCostObject").ToString)
                    End If
                    If lOjbect = 1 Then
                        dr("VouObject") = Microsoft.VisualBasic.Trim(kmtr1.Rows(i)("VouObject").ToString)
                    End If
                    If FinItemProjectType = 1 Then
                        dr("VouProject") = Microsoft.VisualBasic.Trim(kmtr1.Rows(i)("VouProject").ToString)
                    End If
                End If
                ' Level-two rows enter DataTableData first, before level-one, detail and report
                ' rows.
                DataTableData.Rows.Add(dr)
            End If
        Next

        '一级汇入报表
        For i = 0 To kmtr0.Rows.Count - 1
            ' Level-one rows use the same prefix test against DTtemp3. Example: level-one code
            ' 1001 is kept when a report row 100101 exists.
            Dim BeginFlag As EnumerableRowCollection(Of DataRow) = DTtemp3.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString.StartsWith(kmtr0.Rows(i)("FinItemNo").ToString))
            If BeginFlag.Count > 0 Then
                ' Rows are matched on code text, on the currency text from GetCurr and on any
                ' breakdown names. A second level-one row with the same values is added into the
                ' first instead of becoming a new row.
                Dim SameRows As EnumerableRowCollection(Of DataRow) = DataTableData.AsEnumerable().Where(Function(ite) ite("FinItemNo").ToString = kmtr0.Rows(i)("FinItemNo").ToString And ite("Currency").ToString = kmtr0.Rows(i)("Currency").ToString And SameBreakdownCells(ite, kmtr0.Rows(i)))
                ' Each SameRows.First() below re-runs the query; the matched cells are never
                ' changed, so every call reaches the same row. The old cell is text and the new
                ' value a number, so + adds them numerically and stores the sum back as text.
                ' Example: cell "200" plus 50 stores "250".
                If SameRows.Count > 0 Then
                    If lcurr = 0 Then
                        SameRows.First().Item("Initial_Debit_CUR") = SameRows.First().Item("Initial_Debit_CUR") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Initial_Debit_CUR").ToString)
                        SameRows.First().Item("Initial_Credit_CUR") = SameRows.First().Item("Initial_Credit_CUR") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Initial_Credit_CUR").ToString)
                        SameRows.First().Item("Current_Debit_CUR") = SameRows.First().Item("Current_Debit_CUR") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Current_Debit_CUR").ToString)
                        SameRows.First().Item("Current_Credit_CUR") = SameRows.First().Item("Current_Credit_CUR") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Current_Credit_CUR").ToString)
                        SameRows.First().Item("Final_Debit_CUR") = SameRows.First().Item("Final_Debit_CUR") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Final_Debit_CUR").ToString)
                        SameRows.First().Item("Final_Credit_CUR") = SameRows.First().Item("Final_Credit_CUR") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Final_Credit_CUR").ToString)
                    End If
                    ' Local amounts are always added; original-currency ones only when their
                    ' columns exist.
                    SameRows.First().Item("Initial_Debit_BEN") = SameRows.First().Item("Initial_Debit_BEN") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Initial_Debit_BEN").ToString)
                    SameRows.First().Item("Initial_Credit_BEN") = SameRows.First().Item("Initial_Credit_BEN") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Initial_Credit_BEN").ToString)
                    SameRows.First().Item("Current_Debit_BEN") = SameRows.First().Item("Current_Debit_BEN") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Current_Debit_BEN").ToString)
                    SameRows.First().Item("Current_Credit_BEN") = SameRows.First().Item("Current_Credit_BEN") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Current_Credit_BEN").ToString)
                    SameRows.First().Item("Final_Debit_BEN") = SameRows.First().Item("Final_Debit_BEN") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Final_Debit_BEN").ToString)
                    SameRows.First().Item("Final_Credit_BEN") = SameRows.First().Item("Final_Credit_BEN") + Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Final_Credit_BEN").ToString)
                Else
                    ' With no match, the level-one row is copied field by field, as the level-two
                    ' rows were.
                    Dim dr = DataTableData.NewRow
                    dr("FinItemNo") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("FinItemNo").ToString)
                    dr("FinItemName") = Microsoft.VisualBasic.Trim(kmtr0.Rows(i)("FinItemName").ToString)
                    dr("FinItemLevel") = Microsoft.VisualBasic.Trim(kmtr0.Rows(i)("FinItemLevel").ToString)
                    ' The currency text is trimmed here, and the merge test compares it with the
                    ' untrimmed GetCurr text of later level-one rows.
                    dr("Currency") = Microsoft.VisualBasic.Trim(kmtr0.Rows(i)("Currency").ToString)
                    If lcurr = 0 Then
                        dr("Initial_Debit_CUR") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Initial_Debit_CUR").ToString)
                        dr("Initial_Credit_CUR") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Initial_Credit_CUR").ToString)
                        dr("Current_Debit_CUR") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Current_Debit_CUR").ToString)
                        dr("Current_Credit_CUR") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Current_Credit_CUR").ToString)
                        dr("Final_Debit_CUR") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Final_Debit_CUR").ToString)
                        dr("Final_Credit_CUR") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Final_Credit_CUR").ToString)
                    End If
                    ' Amounts pass through Val, so the stored text is a plain number that later
                    ' merges can add to.
                    dr("Initial_Debit_BEN") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Initial_Debit_BEN").ToString)
                    dr("Initial_Credit_BEN") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Initial_Credit_BEN").ToString)
                    dr("Current_Debit_BEN") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Current_Debit_BEN").ToString)
                    dr("Current_Credit_BEN") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Current_Credit_BEN").ToString)
                    dr("Final_Debit_BEN") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Final_Debit_BEN").ToString)
                    dr("Final_Credit_BEN") = Microsoft.VisualBasic.Val(kmtr0.Rows(i)("Final_Credit_BEN").ToString)
                    ' Breakdown names are copied only when lDetail = 1, so with lDetail = 0
                    ' level-one rows of one code and currency all merge into one.
                    If lDetail = 1 Then
                        If lDepartment = 1 Then
                            dr("VouDepartment") = Microsoft.VisualBasic.Trim(kmtr0.Rows(i)("VouDepartment").ToString)
                        End If
                        If lSession = 1 Then
                            dr("VouSession") = Microsoft.VisualBasic.Trim(kmtr0.Rows(i)("VouSession").ToString)
                        End If
                        If lUser = 1 Then
                            dr("VouUser") = Microsoft.VisualBasic.Trim(kmtr0.Rows(i)("VouUser").ToString)
                        End If
                        If lCostCenter = 1 Then
                            dr("VouCostObject") = Microsoft.VisualBasic.Trim(kmtr0.Rows(i)("VouCostObject").ToString)
                        End If
                        If lOjbect = 1 Then
                            dr("VouObject") = Microsoft.VisualBasic.Trim(kmtr0.Rows(i)("VouObject").ToString)
                        End If
                        If FinItemProjectType = 1 Then
                            dr("VouProject") = Microsoft.VisualBasic.Trim(kmtr0.Rows(i)("VouProject").ToString)
                        End If
                    End If
                    ' A level-one row with no earlier row of the same code, currency and breakdown
                    ' names is added as a new row.
                    DataTableData.Rows.Add(dr)
                End If
            End If
        Next

        '明细与三级汇入报表
        If DTtemp2.Rows.Count > 0 Then
            ' Detail rows are copied cell by cell by column index. This relies on DTtemp2 being
            ' cloned from DataTableData, which gives both tables the same columns in the same
            ' order. An empty DTtemp2 (lcurr not 0) adds nothing.
            For j = 0 To DTtemp2.Rows.Count - 1
                Dim drSource As DataRow = DTtemp2.Rows(j)
                Dim drNew As DataRow = DataTableData.NewRow
                ' The source table's column count equals the target's, since both come from the
                ' same schema.
                For k = 0 To drSource.Table.Columns.Count - 1
                    drNew(k) = drSource(k)
                Next
                ' Detail rows are appended after the summary rows; the sort later moves them next
                ' to their codes.
                DataTableData.Rows.Add(drNew)
            Next
        End If

        ' Report rows are copied the same way and appended last, with no merging. A code present
        ' in both the detail and report sets therefore yields a row from each.
        If DTtemp3.Rows.Count > 0 Then
            For j = 0 To DTtemp3.Rows.Count - 1
                Dim drSource As DataRow = DTtemp3.Rows(j)
                Dim drNew As DataRow = DataTableData.NewRow
                For k = 0 To drSource.Table.Columns.Count - 1
                    drNew(k) = drSource(k)
                Next
                DataTableData.Rows.Add(drNew)
            Next
        End If

        If lStartFinItemLevel > 0 Then
            ' The level filter compares text. With lStartFinItemLevel = 2 the condition is
            ' FinItemLevel <= '2级科目', which keeps '1级科目' and '2级科目' and drops '3级科目'.
            DataTableData.DefaultView.RowFilter = "  FinItemLevel<='" & lStartFinItemLevel & "级科目' "
            ' ToTable returns a new table holding only the rows the filter shows, so the filter
            ' does not carry over to later steps.
            DataTableData = DataTableData.DefaultView.ToTable()
        End If

        ' Subtotals are added to this copy while their inputs are read through filters on
        ' DataTableData, so no subtotal is summed into another.
        DataTableSum = DataTableData.Copy()

        '小计
        If Microsoft.VisualBasic.Trim(strSQLFinfee) = "" Then
            ' Asset subtotal inputs: rows whose code text starts with 1, whose level text is
            ' exactly '1级科目', and whose name does not contain the excluded text. Any pass can
            ' supply such a row, including detail and report rows at that level.
            DataTableData.DefaultView.RowFilter = " FinItemNo like '1%' and  FinItemLevel='1级科目'  and FinItemName not like '%拟内部%'"
            Dim dtAsset As DataTable = New DataTable
            dtAsset = DataTableData.DefaultView.ToTable()
            ' A class with no matching rows gets no subtotal row.
            If dtAsset.Rows.Count > 0 Then
                ' NewRow on DataTableSum gives the same columns as the output, so the _CUR cells
                ' exist whenever lcurr = 0.
                Dim drAsset = DataTableSum.NewRow
                If lcurr = 0 Then
                    ' Val turns each text cell into a number, so empty cells count as 0. Example:
                    ' two asset rows with final debit 1000 and 250.5 give a final-debit subtotal
                    ' of 1250.5.
                    Dim sumAssetCur = Aggregate row As DataRow In dtAsset.Rows Into Initial_Debit = Sum(Microsoft.VisualBasic.Val(row("Initial_Debit_CUR"))),
                        Initial_Credit = Sum(Microsoft.VisualBasic.Val(row("Initial_Credit_CUR"))),
                        Current_Debit = Sum(Microsoft.VisualBasic.Val(row("Current_Debit_CUR"))),
                        Current_Credit = Sum(Microsoft.VisualBasic.Val(row("Current_Credit_CUR"))),
                        Final_Debit = Sum(Microsoft.VisualBasic.Val(row("Final_Debit_CUR"))),
                        Final_Credit = Sum(Microsoft.VisualBasic.Val(row("Final_Credit_CUR")))
                    drAsset("Initial_Debit_CUR") = sumAssetCur.Initial_Debit
                    drAsset("Initial_Credit_CUR") = sumAssetCur.Initial_Credit
                    drAsset("Current_Debit_CUR") = sumAssetCur.Current_Debit
                    drAsset("Current_Credit_CUR") = sumAssetCur.Current_Credit
                    drAsset("Final_Debit_CUR") = sumAssetCur.Final_Debit
                    drAsset("Final_Credit_CUR") = sumAssetCur.Final_Credit
                End If
                ' Local sums are taken the same way in every mode.
                Dim sumAsset = Aggregate row As DataRow In dtAsset.Rows Into Initial_Debit = Sum(Microsoft.VisualBasic.Val(row("Initial_Debit_BEN"))),
                    Initial_Credit = Sum(Microsoft.VisualBasic.Val(row("Initial_Credit_BEN"))),
                    Current_Debit = Sum(Microsoft.VisualBasic.Val(row("Current_Debit_BEN"))),
                    Current_Credit = Sum(Microsoft.VisualBasic.Val(row("Current_Credit_BEN"))),
                    Final_Debit = Sum(Microsoft.VisualBasic.Val(row("Final_Debit_BEN"))),
                    Final_Credit = Sum(Microsoft.VisualBasic.Val(row("Final_Credit_BEN")))
                ' Position 0 is FinItemLevel, so the label goes in the level column. Position 1 is
                ' FinItemNo, set to 199999 so the text sort places the subtotal after codes such
                ' as 1001 or 1901 and before any code starting with 2. Name and currency are
                ' blanked.
                drAsset(0) = "资产小计"
                drAsset(1) = "199999"
                drAsset(2) = ""
                drAsset(3) = ""
                drAsset("Initial_Debit_BEN") = sumAsset.Initial_Debit
                drAsset("Initial_Credit_BEN") = sumAsset.Initial_Credit
                drAsset("Current_Debit_BEN") = sumAsset.Current_Debit
                drAsset("Current_Credit_BEN") = sumAsset.Current_Credit
                drAsset("Final_Debit_BEN") = sumAsset.Final_Debit
                drAsset("Final_Credit_BEN") = sumAsset.Final_Credit
                ' The row is added to DataTableSum only; DataTableData, which the next filters
                ' read, is left unchanged.
                DataTableSum.Rows.Add(drAsset)
            End If

            ' Liability inputs: level-one codes starting with 2, with the same name exclusion.
            DataTableData.DefaultView.RowFilter = " FinItemNo like '2%' and  FinItemLevel='1级科目'  and FinItemName not like '%拟内部%' "
            Dim dtLiability As DataTable = New DataTable
            dtLiability = DataTableData.DefaultView.ToTable()
            If dtLiability.Rows.Count > 0 Then
                Dim drLiability = DataTableSum.NewRow
                If lcurr = 0 Then
                    Dim sumLiabilityCur = Aggregate row As DataRow In dtLiability.Rows Into Initial_Debit = Sum(Microsoft.VisualBasic.Val(row("Initial_Debit_CUR"))),
                        Initial_Credit = Sum(Microsoft.VisualBasic.Val(row("Initial_Credit_CUR"))),
                        Current_Debit = Sum(Microsoft.VisualBasic.Val(row("Current_Debit_CUR"))),
                        Current_Credit = Sum(Microsoft.VisualBasic.Val(row("Current_Credit_CUR"))),
                        Final_Debit = Sum(Microsoft.VisualBasic.Val(row("Final_Debit_CUR"))),
                        Final_Credit = Sum(Microsoft.VisualBasic.Val(row("Final_Credit_CUR")))
                    drLiability("Initial_Debit_CUR") = sumLiabilityCur.Initial_Debit
                    drLiability("Initial_Credit_CUR") = sumLiabilityCur.Initial_Credit
                    drLiability("Current_Debit_CUR") = sumLiabilityCur.Current_Debit
                    drLiability("Current_Credit_CUR") = sumLiabilityCur.Current_Credit
                    drLiability("Final_Debit_CUR") = sumLiabilityCur.Final_Debit
                    drLiability("Final_Credit_CUR") = sumLiabilityCur.Final_Credit
                End If
                Dim sumLiability = Aggregate row As DataRow In dtLiability.Rows Into Initial_Debit = Sum(Microsoft.VisualBasic.Val(row("Initial_Debit_BEN"))),
                    Initial_Credit = Sum(Microsoft.VisualBasic.Val(row("Initial_Credit_BEN"))),
                    Current_Debit = Sum(Microsoft.VisualBasic.Val(row("Current_Debit_BEN"))),
                    Current_Credit = Sum(Microsoft.VisualBasic.Val(row("Current_Credit_BEN"))),
                    Final_Debit = Sum(Microsoft.VisualBasic.Val(row("Final_Debit_BEN"))),
                    Final_Credit = Sum(Microsoft.VisualBasic.Val(row("Final_Credit_BEN")))
                ' The 299999 code places this subtotal after the codes starting with 2 in the
                ' sort.
                drLiability(0) = "负债小计"
                drLiability(1) = "299999"
                drLiability(2) = ""
                drLiability(3) = ""
                drLiability("Initial_Debit_BEN") = sumLiability.Initial_Debit
                drLiability("Initial_Credit_BEN") = sumLiability.Initial_Credit
                drLiability("Current_Debit_BEN") = sumLiability.Current_Debit
                drLiability("Current_Credit_BEN") = sumLiability.Current_Credit
                drLiability("Final_Debit_BEN") = sumLiability.Final_Debit
                drLiability("Final_Credit_BEN") = sumLiability.Final_Credit
                DataTableSum.Rows.Add(drLiability)
            End If

            ' Owners' equity inputs: level-one codes starting with 3, with no name exclusion.
            DataTableData.DefaultView.RowFilter = " FinItemNo like '3%' and  FinItemLevel='1级科目' "
            Dim dtEquity As DataTable = New DataTable
            dtEquity = DataTableData.DefaultView.ToTable()
            If dtEquity.Rows.Count > 0 Then
                Dim drEquity = DataTableSum.NewRow
                If lcurr = 0 Then
                    Dim sumEquityCur = Aggregate row As DataRow In dtEquity.Rows Into Initial_Debit = Sum(Microsoft.VisualBasic.Val(row("Initial_Debit_CUR"))),
                        Initial_Credit = Sum(Microsoft.VisualBasic.Val(row("Initial_Credit_CUR"))),
                        Current_Debit = Sum(Microsoft.VisualBasic.Val(row("Current_Debit_CUR"))),
                        Current_Credit = Sum(Microsoft.VisualBasic.Val(row("Current_Credit_CUR"))),
                        Final_Debit = Sum(Microsoft.VisualBasic.Val(row("Final_Debit_CUR"))),
                        Final_Credit = Sum(Microsoft.VisualBasic.Val(row("Final_Credit_CUR")))
                    drEquity("Initial_Debit_CUR") = sumEquityCur.Initial_Debit
                    drEquity("Initial_Credit_CUR") = sumEquityCur.Initial_Credit
                    drEquity("Current_Debit_CUR") = sumEquityCur.Current_Debit
                    drEquity("Current_Credit_CUR") = sumEquityCur.Current_Credit
                    drEquity("Final_Debit_CUR") = sumEquityCur.Final_Debit
                    drEquity("Final_Credit_CUR") = sumEquityCur.Final_Credit
                End If
                Dim sumEquity = Aggregate row As DataRow In dtEquity.Rows Into Initial_Debit = Sum(Microsoft.VisualBasic.Val(row("Initial_Debit_BEN"))),
                    Initial_Credit = Sum(Microsoft.VisualBasic.Val(row("Initial_Credit_BEN"))),
                    Current_Debit = Sum(Microsoft.VisualBasic.Val(row("Current_Debit_BEN"))),
                    Current_Credit = Sum(Microsoft.VisualBasic.Val(row("Current_Credit_BEN"))),
                    Final_Debit = Sum(Microsoft.VisualBasic.Val(row("Final_Debit_BEN"))),
                    Final_Credit = Sum(Microsoft.VisualBasic.Val(row("Final_Credit_BEN")))
                drEquity(0) = "所有者权益小计"
                ' The 399999 code places this subtotal after the codes starting with 3.
                drEquity(1) = "399999"
                drEquity(2) = ""
                drEquity(3) = ""
                drEquity("Initial_Debit_BEN") = sumEquity.Initial_Debit
                drEquity("Initial_Credit_BEN") = sumEquity.Initial_Credit
                drEquity("Current_Debit_BEN") = sumEquity.Current_Debit
                drEquity("Current_Credit_BEN") = sumEquity.Current_Credit
                drEquity("Final_Debit_BEN") = sumEquity.Final_Debit
                drEquity("Final_Credit_BEN") = sumEquity.Final_Credit
                DataTableSum.Rows.Add(drEquity)
            End If

            ' Profit and loss inputs: level-one codes starting with 5, placed by 599999; no filter
            ' here takes codes starting with 4.
            DataTableData.DefaultView.RowFilter = " FinItemNo like '5%' and  FinItemLevel='1级科目' "
            Dim dtProfit As DataTable = New DataTable
            dtProfit = DataTableData.DefaultView.ToTable()
            If dtProfit.Rows.Count > 0 Then
                Dim drProfit = DataTableSum.NewRow
                If lcurr = 0 Then
                    Dim sumProfitCur = Aggregate row As DataRow In dtProfit.Rows Into Initial_Debit = Sum(Microsoft.VisualBasic.Val(row("Initial_Debit_CUR"))),
                        Initial_Credit = Sum(Microsoft.VisualBasic.Val(row("Initial_Credit_CUR"))),
                        Current_Debit = Sum(Microsoft.VisualBasic.Val(row("Current_Debit_CUR"))),
                        Current_Credit = Sum(Microsoft.VisualBasic.Val(row("Current_Credit_CUR"))),
                        Final_Debit = Sum(Microsoft.VisualBasic.Val(row("Final_Debit_CUR"))),
                        Final_Credit = Sum(Microsoft.VisualBasic.Val(row("Final_Credit_CUR")))
                    drProfit("Initial_Debit_CUR") = sumProfitCur.Initial_Debit
                    drProfit("Initial_Credit_CUR") = sumProfitCur.Initial_Credit
                    drProfit("Current_Debit_CUR") = sumProfitCur.Current_Debit
                    drProfit("Current_Credit_CUR") = sumProfitCur.Current_Credit
                    drProfit("Final_Debit_CUR") = sumProfitCur.Final_Debit
                    drProfit("Final_Credit_CUR") = sumProfitCur.Final_Credit
                End If
                Dim sumProfit = Aggregate row As DataRow In dtProfit.Rows Into Initial_Debit = Sum(Microsoft.VisualBasic.Val(row("Initial_Debit_BEN"))),
                    Initial_Credit = Sum(Microsoft.VisualBasic.Val(row("Initial_Credit_BEN"))),
                    Current_Debit = Sum(Microsoft.VisualBasic.Val(row("Current_Debit_BEN"))),
                    Current_Credit = Sum(Microsoft.VisualBasic.Val(row("Current_Credit_BEN"))),
                    Final_Debit = Sum(Microsoft.VisualBasic.Val(row("Final_Debit_BEN"))),
                    Final_Credit = Sum(Microsoft.VisualBasic.Val(row("Final_Credit_BEN")))
                drProfit(0) = "损益小计"
                drProfit(1) = "599999"
                drProfit(2) = ""
                drProfit(3) = ""
                drProfit("Initial_Debit_BEN") = sumProfit.Initial_Debit
                drProfit("Initial_Credit_BEN") = sumProfit.Initial_Credit
                drProfit("Current_Debit_BEN") = sumProfit.Current_Debit
                drProfit("Current_Credit_BEN") = sumProfit.Current_Credit
                drProfit("Final_Debit_BEN") = sumProfit.Final_Debit
                drProfit("Final_Credit_BEN") = sumProfit.Final_Credit
                ' Last subtotal; DataTableSum now holds every combined row plus up to four
                ' subtotal rows.
                DataTableSum.Rows.Add(drProfit)
            End If
        End If

        ' FinItemNo is text, so the sort goes character by character: 1001, 100101, 1002, 199999,
        ' 2001 come out in that order. Each child code lands right after its parent and each
        ' subtotal after its class.
        DataTableSum.DefaultView.Sort = "FinItemNo "
        ' The sorted view is copied into a new table, which now includes the subtotal rows.
        DataTableData = DataTableSum.DefaultView.ToTable()
        If lISZReo = 1 Then
            ' Zero rows are dropped before formatting, while zero amounts are still stored as the
            ' text "0"; formatted, they would read "0.00" and not match. Subtotal rows go through
            ' the same filter.
            DataTableData.DefaultView.RowFilter = " Final_Debit_BEN<>'0' or  Final_Credit_BEN<>'0' "
            DataTableData = DataTableData.DefaultView.ToTable()
        End If

        ' Final pass over the output rows: clears subtotal codes and turns every amount into money
        ' text.
        For i = 0 To DataTableData.Rows.Count - 1
            ' Subtotal rows are found by the label in their level column.
            If DataTableData.Rows(i)("FinItemLevel").ToString = "资产小计" Or DataTableData.Rows(i)("FinItemLevel").ToString = "负债小计" Or DataTableData.Rows(i)("FinItemLevel").ToString = "所有者权益小计" Or DataTableData.Rows(i)("FinItemLevel").ToString = "损益小计" Then
                ' The code is blanked only after the sort has used it for placement, so subtotals
                ' keep their positions.
                DataTableData.Rows(i)("FinItemNo") = ""
            End If

            ' Original-currency cells are formatted only when they exist.
            If lcurr = 0 Then
                ' Val then Format with "#,##0.00": 1234.5 becomes "1,234.50" under comma grouping
                ' and point decimals, and an empty cell becomes "0.00". The cells stay text.
                DataTableData.Rows(i)("Initial_Debit_CUR") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Initial_Debit_CUR")), "#,##0.00") '期初借方
                DataTableData.Rows(i)("Initial_Credit_CUR") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Initial_Credit_CUR")), "#,##0.00") '期初贷方
                DataTableData.Rows(i)("Current_Debit_CUR") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Current_Debit_CUR")), "#,##0.00") '本期借方
                DataTableData.Rows(i)("Current_Credit_CUR") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Current_Credit_CUR")), "#,##0.00")

                ' Final original-currency amounts get the same two-decimal format.
                DataTableData.Rows(i)("Final_Debit_CUR") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Final_Debit_CUR")), "#,##0.00") '期末
                DataTableData.Rows(i)("Final_Credit_CUR") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Final_Credit_CUR")), "#,##0.00")

            End If
            ' Local amounts are formatted the same way in every mode.
            DataTableData.Rows(i)("Initial_Debit_BEN") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Initial_Debit_BEN")), "#,##0.00") '期初借方
            DataTableData.Rows(i)("Initial_Credit_BEN") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Initial_Credit_BEN")), "#,##0.00") '期初贷方
            DataTableData.Rows(i)("Current_Debit_BEN") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Current_Debit_BEN")), "#,##0.00") '本期借方
            DataTableData.Rows(i)("Current_Credit_BEN") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Current_Credit_BEN")), "#,##0.00")

            ' Final local amounts are formatted last; after this no cell holds a bare number.
            DataTableData.Rows(i)("Final_Debit_BEN") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Final_Debit_BEN")), "#,##0.00") '期末
            DataTableData.Rows(i)("Final_Credit_BEN") = Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Val(DataTableData.Rows(i)("Final_Credit_BEN")), "#,##0.00")

        Next

        ' Returns the sorted, filtered and formatted table; all amount cells are text.
        Return DataTableData


    End Function

    ''' <summary>
    ''' Reports whether two rows carry the same breakdown names. Each of the six breakdown columns
    ''' is checked only if drA's table has it, and values are compared as trimmed text, so DBNull
    ''' and empty text count as equal. drB must have every column drA has, or reading it throws.
    ''' </summary>
    Private Function SameBreakdownCells(ByVal drA As DataRow, ByVal drB As DataRow) As Boolean
        For Each col As String In New String() {"VouDepartment", "VouSession", "VouUser", "VouCostObject", "VouObject", "VouProject"}
            ' Example: " Sales" and "Sales" match after Trim, while "Sales" and "Admin" return
            ' False at once.
            If drA.Table.Columns.Contains(col) AndAlso Microsoft.VisualBasic.Trim(drA(col).ToString) <> Microsoft.VisualBasic.Trim(drB(col).ToString) Then
                Return False
            End If
        Next
        ' Reached when every present column matched, or when drA's table has no breakdown columns.
        Return True
    End Function


End Class
