' Builds SQL text for a finance subject-balance report and for name lookups against master tables,
' runs it through the shared G_objService object, and returns the results as DataTables. GetCurr
' and Getcdt turn small integer codes into currency and debit/credit labels.
' GETReport_BMS_DataBasic merges opening balances with current-period voucher sums into one row
' per subject and dimension combination. Each GET_MT* helper fetches number-and-name pairs for a
' list of keys, and returns an empty, correctly shaped table when given no keys.
' GETReport_BMS_SubjectBalance only picks one of two report builders by the foreign-currency flag
' and passes the other arguments straight through.
Option Strict Off
Option Explicit On

Imports CalvoBex.Utilities.Strings
Imports CalvoBex.Utilities.Collections

Imports LanleTec
Imports LanleTec.FMSBaseConst
Imports LanleTec.FMSBaseCargoI
Imports LanleTec.Utilities.Cargos

Partial Public Class FunJournaling
    Inherits SvcHBill

#Region "查询列表头a"

    ''' <summary>
    ''' Maps a currency index to its three-letter code using a fixed table of 16 entries, 0 through
    ''' 15. Any index outside that range, negatives included, matches no Case and returns an empty
    ''' string instead of raising. For example, GetCurr(3) returns "EUR" and GetCurr(16) returns "".
    ''' The index order is what links stored numbers to codes, so inserting a currency in the middle
    ''' of the table would relabel every later index.
    ''' </summary>
    Public Function GetCurr(ByVal lnum As Integer) As String
        Dim strResult As String = ""

        Select Case lnum
            Case 0
                strResult = "RMB"
            Case 1
                strResult = "USD"
            Case 2
                strResult = "HKD"
            Case 3
                strResult = "EUR"
            Case 4
                strResult = "JPY"
            Case 5
                strResult = "GBP"
            Case 6
                strResult = "AUD"
            Case 7
                strResult = "SGD"
            Case 8
                strResult = "TWD"
            Case 9
                strResult = "CHF"
            Case 10
                strResult = "SEK"
            Case 11
                strResult = "DKK"
            Case 12
                strResult = "CAD"
            Case 13
                strResult = "ZAR"
            Case 14
                strResult = "NZD"
            Case 15
                strResult = "NOK"
        End Select
        Return strResult
    End Function

    ''' <summary>
    ''' Turns a direction flag into the Chinese debit character for 0 or the credit character for 1.
    ''' Every other value, including negatives, yields an empty string.
    ''' </summary>
    Public Function Getcdt(ByVal lnum As Integer) As String
        Dim strResult As String = ""

        Select Case lnum
            Case 0
                strResult = "借"
            Case 1
                strResult = "贷"
        End Select
        Return strResult
    End Function

#End Region

#Region "内控表"

    ''' <summary>
    ''' Returns one row per subject and analysis dimension, combining the opening balance, the
    ''' current-period movement and the resulting closing figure. The first argument filters the
    ''' monthly close detail rows that supply opening amounts. The second filters the voucher fee
    ''' rows before they are summed. Each string is merged into its own subquery only when
    ''' non-empty, so an empty string means no filter on that side. Subjects absent from MTFinItem
    ''' are dropped by the final inner join, and rows come out ordered by FinItemNo.
    ''' </summary>
    Public Function GETReport_BMS_DataBasic(ByVal strAttSQL_Before As String, ByVal strAttSQL_Current As String) As DataTable
        Dim dtResult As DataTable = Nothing
        Dim strSQL As String = ""

        ' The semicolon before With ends any statement that precedes this text, because SQL Server
        ' requires a common table expression to begin a new statement. Keep it if more SQL is ever
        ' put in front.
        strSQL += vbCrLf & ";With tem_Report As("
        strSQL += vbCrLf & "Select"
        ' Because the join below is a full join, either side may be missing. Each key column takes
        ' the voucher-side value and falls back to the close-detail value, so a subject with only
        ' an opening balance, or only current vouchers, still gets all its keys filled.
        strSQL += vbCrLf & "	ISNULL([Report_FinVoucherFee].FinFeeTypeNo,[Report_FinMonthlyCloseDetail].CloseFinItem) As 'FinItemNo'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].CurrencyType,[Report_FinMonthlyCloseDetail].CloseCurrency) As 'CurrencyType'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].VouDepartmentNo,[Report_FinMonthlyCloseDetail].CloseDepartment) As 'VouDepartmentNo'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].VouSessionNo,[Report_FinMonthlyCloseDetail].CloseSession) As 'VouSessionNo'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].VouUserNo,[Report_FinMonthlyCloseDetail].CloseUser) As 'VouUserNo'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].VouCostCenterNo,[Report_FinMonthlyCloseDetail].CloseCostCenter) As 'VouCostCenterNo'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].VouObjectNo,[Report_FinMonthlyCloseDetail].CloseObject) As 'VouObjectNo'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].FinItemProjectType,[Report_FinMonthlyCloseDetail].FinItemProjectType) As 'FinItemProjectType'"
        ' Amounts default to 0 for the missing side, so neither the amount columns nor the sums
        ' below turn NULL. Columns ending in _Before come from the close detail, and those ending
        ' in _Current come from the voucher sums.
        strSQL += vbCrLf & "    ,ISNULL([Report_FinMonthlyCloseDetail].CloseInitOrgAmt_Debit,0) As 'FeeAmount_Debit_Before'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinMonthlyCloseDetail].CloseInitOrgAmt_Credit,0) As 'FeeAmount_Credit_Before'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinMonthlyCloseDetail].CloseInitAmt_Debit,0) As 'VouDebitFee_Before'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinMonthlyCloseDetail].CloseInitAmt_Credit,0) As 'VouCreditFee_Before'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].FeeAmount_Debit,0) As 'FeeAmount_Debit_Current'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].FeeAmount_Credit,0) As 'FeeAmount_Credit_Current'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].VouDebitFee,0) As 'VouDebitFee_Current'"
        strSQL += vbCrLf & "    ,ISNULL([Report_FinVoucherFee].VouCreditFee,0) As 'VouCreditFee_Current'"
        ' Closing figures are opening plus current, kept separately for debit and credit and for
        ' both amount kinds. For example, an opening CloseInitAmt_Debit of 100 with a summed
        ' VouDebitFee of 30 gives VouDebitFee_Last of 130. With no voucher row it stays 100.
        strSQL += vbCrLf & "    ,(ISNULL([Report_FinMonthlyCloseDetail].CloseInitOrgAmt_Debit,0) + ISNULL([Report_FinVoucherFee].FeeAmount_Debit,0)) As 'FeeAmount_Debit_Last'"
        strSQL += vbCrLf & "    ,(ISNULL([Report_FinMonthlyCloseDetail].CloseInitOrgAmt_Credit,0) + ISNULL([Report_FinVoucherFee].FeeAmount_Credit,0)) As 'FeeAmount_Credit_Last'"
        strSQL += vbCrLf & "    ,(ISNULL([Report_FinMonthlyCloseDetail].CloseInitAmt_Debit,0) + ISNULL([Report_FinVoucherFee].VouDebitFee,0)) As 'VouDebitFee_Last'"
        strSQL += vbCrLf & "    ,(ISNULL([Report_FinMonthlyCloseDetail].CloseInitAmt_Credit,0) + ISNULL([Report_FinVoucherFee].VouCreditFee,0)) As 'VouCreditFee_Last'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "("
        strSQL += vbCrLf & "    Select"
        ' Close-detail rows are used as they are, without grouping, so each row becomes its own
        ' opening entry in the join.
        strSQL += vbCrLf & "        tem_FinMonthlyCloseDetail.*"
        strSQL += vbCrLf & "    From"
        strSQL += vbCrLf & "        tem_FinMonthlyCloseDetail"
        ' The Where block is emitted only for a non-empty filter. The filter is merged by
        ' SB_AddSQLString into the text built so far, so it has to be valid against
        ' tem_FinMonthlyCloseDetail columns.
        If strAttSQL_Before <> "" Then
            strSQL += vbCrLf & "    Where"
            strSQL += vbCrLf & "        1 = 1"
            strSQL = Me.G_objService.SB_AddSQLString(strSQL, strAttSQL_Before)
        End If
        strSQL += vbCrLf & ") As [Report_FinMonthlyCloseDetail]"
        strSQL += vbCrLf & "Full Join"
        strSQL += vbCrLf & "("
        strSQL += vbCrLf & "    Select"
        ' Voucher fee rows are collapsed to one row per combination of subject, currency and the
        ' six analysis dimensions, with the four amount columns summed. This way each close row
        ' meets at most one voucher group in the join.
        strSQL += vbCrLf & "        tem_FinVoucherFee.FinFeeTypeNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.CurrencyType"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouCostCenterNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouObjectNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouDepartmentNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouSessionNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouUserNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.FinItemProjectType"
        strSQL += vbCrLf & "        ,SUM(tem_FinVoucherFee.FeeAmount_Debit) As 'FeeAmount_Debit'"
        strSQL += vbCrLf & "        ,SUM(tem_FinVoucherFee.FeeAmount_Credit) As 'FeeAmount_Credit'"
        strSQL += vbCrLf & "        ,SUM(tem_FinVoucherFee.VouDebitFee) As 'VouDebitFee'"
        strSQL += vbCrLf & "        ,SUM(tem_FinVoucherFee.VouCreditFee) As 'VouCreditFee'"
        strSQL += vbCrLf & "    From"
        strSQL += vbCrLf & "        tem_FinVoucherFee"
        ' Uses the same optional filter step as the close-detail side, but here it runs before
        ' grouping, so excluded vouchers never reach the sums. The text must refer to
        ' tem_FinVoucherFee columns.
        If strAttSQL_Current <> "" Then
            strSQL += vbCrLf & "    Where"
            strSQL += vbCrLf & "        1 = 1"
            strSQL = Me.G_objService.SB_AddSQLString(strSQL, strAttSQL_Current)
        End If
        strSQL += vbCrLf & "    Group By"
        strSQL += vbCrLf & "        tem_FinVoucherFee.FinFeeTypeNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.CurrencyType"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouCostCenterNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouObjectNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouDepartmentNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouSessionNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.VouUserNo"
        strSQL += vbCrLf & "        ,tem_FinVoucherFee.FinItemProjectType"
        strSQL += vbCrLf & ") As [Report_FinVoucherFee]"
        strSQL += vbCrLf & "On "
        ' All eight keys must match for a close row and a voucher group to merge. Under SQL
        ' equality a NULL on either side never matches. A combination with a NULL dimension
        ' therefore appears as two separate rows: one with only opening amounts and one with only
        ' current amounts.
        strSQL += vbCrLf & "[Report_FinMonthlyCloseDetail].CloseFinItem = [Report_FinVoucherFee].FinFeeTypeNo"
        strSQL += vbCrLf & "And [Report_FinMonthlyCloseDetail].CloseCurrency = [Report_FinVoucherFee].CurrencyType"
        strSQL += vbCrLf & "And [Report_FinMonthlyCloseDetail].CloseDepartment = [Report_FinVoucherFee].VouDepartmentNo"
        strSQL += vbCrLf & "And [Report_FinMonthlyCloseDetail].CloseSession = [Report_FinVoucherFee].VouSessionNo"
        strSQL += vbCrLf & "And [Report_FinMonthlyCloseDetail].CloseUser = [Report_FinVoucherFee].VouUserNo"
        strSQL += vbCrLf & "And [Report_FinMonthlyCloseDetail].CloseCostCenter = [Report_FinVoucherFee].VouCostCenterNo"
        strSQL += vbCrLf & "And [Report_FinMonthlyCloseDetail].CloseObject = [Report_FinVoucherFee].VouObjectNo"
        strSQL += vbCrLf & "And [Report_FinMonthlyCloseDetail].FinItemProjectType = [Report_FinVoucherFee].FinItemProjectType"
        strSQL += vbCrLf & ")"
        ' The outer select attaches the subject type and debit/credit type from MTFinItem to each
        ' merged row. The column order written here is the column order of the returned table.
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTFinItem.FinItemNo"
        strSQL += vbCrLf & "	,MTFinItem.FinItemType"
        strSQL += vbCrLf & "	,MTFinItem.FinItemCDType"
        strSQL += vbCrLf & "	,tem_Report.CurrencyType"
        strSQL += vbCrLf & "	,tem_Report.VouDepartmentNo"
        strSQL += vbCrLf & "	,tem_Report.VouSessionNo"
        strSQL += vbCrLf & "	,tem_Report.VouUserNo"
        strSQL += vbCrLf & "	,tem_Report.VouCostCenterNo"
        strSQL += vbCrLf & "	,tem_Report.VouObjectNo"
        strSQL += vbCrLf & "	,tem_Report.FinItemProjectType"
        strSQL += vbCrLf & "	,tem_Report.FeeAmount_Debit_Before"
        strSQL += vbCrLf & "	,tem_Report.VouDebitFee_Before"
        strSQL += vbCrLf & "	,tem_Report.FeeAmount_Credit_Before"
        strSQL += vbCrLf & "	,tem_Report.VouCreditFee_Before"
        strSQL += vbCrLf & "	,tem_Report.FeeAmount_Debit_Current"
        strSQL += vbCrLf & "	,tem_Report.VouDebitFee_Current"
        strSQL += vbCrLf & "	,tem_Report.FeeAmount_Credit_Current"
        strSQL += vbCrLf & "	,tem_Report.VouCreditFee_Current"
        strSQL += vbCrLf & "	,tem_Report.FeeAmount_Debit_Last"
        strSQL += vbCrLf & "	,tem_Report.VouDebitFee_Last"
        strSQL += vbCrLf & "	,tem_Report.FeeAmount_Credit_Last"
        strSQL += vbCrLf & "	,tem_Report.VouCreditFee_Last"
        strSQL += vbCrLf & "From"
        ' The inner join removes merged rows whose subject number has no MTFinItem record,
        ' whatever their amounts.
        strSQL += vbCrLf & "	tem_Report Inner Join MTFinItem"
        strSQL += vbCrLf & "	On tem_Report.FinItemNo = MTFinItem.FinItemNo"
        strSQL += vbCrLf & "Order By"
        strSQL += vbCrLf & "	MTFinItem.FinItemNo"

        dtResult = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return dtResult
    End Function

    ''' <summary>
    ''' 获取MTObject
    ''' </summary>
    ''' <param name="arrObjectNo">对象编号，可以是一个单位素值，也可以是一个数组</param>
    ''' <returns>返回对象档案的Datatable，如果没有找到，则返回空的表结构</returns>
    Private Function GET_MTObject(ByVal ParamArray arrObjectNo() As String) As DataTable
        Dim objResult As DataTable = Nothing
        Dim strSQL As String

        '如果没有传入参数，则返回空表
        If arrObjectNo.Length = 0 Then
            ' With no keys, the Where group below would be empty parentheses and invalid SQL. So
            ' the method builds a local table with the same two column names the query returns,
            ' and never touches the database.
            objResult = New DataTable
            With objResult.Columns
                .Add(New DataColumn With {.ColumnName = "ObjectNo", .DataType = GetType(String), .DefaultValue = ""})
                .Add(New DataColumn With {.ColumnName = "ObjectNameC", .DataType = GetType(String), .DefaultValue = ""})
            End With

            Return objResult
        End If

        strSQL = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTObject.ObjectNo"
        ' ISNULL turns a missing name into '', so callers can read ObjectNameC as a string without
        ' checking for DBNull.
        strSQL += vbCrLf & "	,ISNULL(MTObject.ObjectNameC,'') As 'ObjectNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTObject"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        ' Each key passes through SB_FormatSQLString, is wrapped in quotes and joined with Or.
        ' Calling GET_MTObject("A", "B") yields ObjectNo = 'A' Or ObjectNo = 'B' inside the
        ' parentheses. Duplicate keys only repeat a condition and add no rows. There is no Order
        ' By, so the row order is whatever the database returns.
        For i As Integer = 0 To UBound(arrObjectNo)
            If i = 0 Then
                strSQL += vbCrLf & "    MTObject.ObjectNo = '" & Me.G_objService.SB_FormatSQLString(arrObjectNo(i)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTObject.ObjectNo = '" & Me.G_objService.SB_FormatSQLString(arrObjectNo(i)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"

        objResult = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return objResult
    End Function

    ''' <summary>
    ''' 获取SysConst的常量
    ''' </summary>
    Private Function GET_Const(ByVal lConverIdx As Integer) As DataTable
        ' Returns every SysConst row whose ConvertIdx equals the argument, with the three language
        ' texts set to '' when NULL. The index is an integer rendered by CStr, so it is placed in
        ' the SQL without quotes.
        Dim objResult As DataTable = Nothing
        Dim strSQL As String

        strSQL = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	SysConst.ConstValue"
        strSQL += vbCrLf & "	,ISNULL(SysConst.Language0,'') As 'Language0'"
        strSQL += vbCrLf & "	,ISNULL(SysConst.Language1,'') As 'Language1'"
        strSQL += vbCrLf & "	,ISNULL(SysConst.Language2,'') As 'Language2'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	SysConst"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	SysConst.ConvertIdx = " & CStr(lConverIdx)

        objResult = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return objResult
    End Function

    ''' <summary>
    ''' 获取MTEmployee
    ''' </summary>
    ''' <param name="arrEmployee">员工编号，可以是一个单位素值，也可以是一个数组</param>
    ''' <returns>返回员工档案的Datatable，如果没有找到，则返回空的表结构</returns>
    Private Function GET_MTEmployee(ByVal ParamArray arrEmployee() As String) As DataTable
        Dim objResult As DataTable = Nothing
        Dim strSQL As String

        '如果没有传入参数，则返回空表
        If arrEmployee.Length = 0 Then
            ' Uses the same no-key shortcut as the other lookups, here with EmployeeNo and
            ' EmployeeNameC, so the empty table has the same columns as a real result.
            objResult = New DataTable
            With objResult.Columns
                .Add(New DataColumn With {.ColumnName = "EmployeeNo", .DataType = GetType(String), .DefaultValue = ""})
                .Add(New DataColumn With {.ColumnName = "EmployeeNameC", .DataType = GetType(String), .DefaultValue = ""})
            End With

            Return objResult
        End If

        strSQL = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTEmployee.EmployeeNo"
        strSQL += vbCrLf & "	,ISNULL(MTEmployee.EmployeeNameC,'') As 'EmployeeNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTEmployee"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        ' The first key is written without Or, so the parenthesised group starts with a plain
        ' condition. Every later key adds one Or condition.
        For i As Integer = 0 To UBound(arrEmployee)
            If i = 0 Then
                strSQL += vbCrLf & "	MTEmployee.EmployeeNo = '" & Me.G_objService.SB_FormatSQLString(arrEmployee(i)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTEmployee.EmployeeNo = '" & Me.G_objService.SB_FormatSQLString(arrEmployee(i)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"

        objResult = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return objResult
    End Function

    ''' <summary>
    ''' 获取MTDepartment
    ''' </summary>
    ''' <param name="arrDepartmentNo">科室编号，可以是一个单位素值，也可以是一个数组</param>
    ''' <returns>返回科室档案的Datatable，如果没有找到，则返回空的表结构</returns>
    Private Function GET_MTDepartment(ByVal ParamArray arrDepartmentNo() As String) As DataTable
        Dim objResult As DataTable = Nothing
        Dim strSQL As String

        '如果没有传入参数，则返回空表
        If arrDepartmentNo.Length = 0 Then
            ' When no department numbers are given, a local two-column table stands in for the
            ' query result, which avoids an empty Where group.
            objResult = New DataTable
            With objResult.Columns
                .Add(New DataColumn With {.ColumnName = "DepartmentNo", .DataType = GetType(String), .DefaultValue = ""})
                .Add(New DataColumn With {.ColumnName = "DepartmentNameC", .DataType = GetType(String), .DefaultValue = ""})
            End With

            Return objResult
        End If

        strSQL = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTDepartment.DepartmentNo"
        strSQL += vbCrLf & "	,ISNULL(MTDepartment.DepartmentNameC,'') As 'DepartmentNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTDepartment"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        ' With a single key, UBound is 0, so only the i = 0 branch runs and the group holds one
        ' equality.
        For i As Integer = 0 To UBound(arrDepartmentNo)
            If i = 0 Then
                strSQL += vbCrLf & "	MTDepartment.DepartmentNo = '" & Me.G_objService.SB_FormatSQLString(arrDepartmentNo(i)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTDepartment.DepartmentNo = '" & Me.G_objService.SB_FormatSQLString(arrDepartmentNo(i)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"

        objResult = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return objResult
    End Function

    ''' <summary>
    ''' 获取MTSection
    ''' </summary>
    ''' <param name="arrSectionNo">机组编号，可以是一个单位素值，也可以是一个数组</param>
    ''' <returns>返回机组档案的Datatable，如果没有找到，则返回空的表结构</returns>
    Private Function GET_MTSection(ByVal ParamArray arrSectionNo() As String) As DataTable
        Dim objResult As DataTable = Nothing
        Dim strSQL As String

        '如果没有传入参数，则返回空表
        If arrSectionNo.Length = 0 Then
            ' The empty-input table uses SectionNo and SectionNameC to match the two columns
            ' selected below.
            objResult = New DataTable
            With objResult.Columns
                .Add(New DataColumn With {.ColumnName = "SectionNo", .DataType = GetType(String), .DefaultValue = ""})
                .Add(New DataColumn With {.ColumnName = "SectionNameC", .DataType = GetType(String), .DefaultValue = ""})
            End With

            Return objResult
        End If

        strSQL = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTSection.SectionNo"
        strSQL += vbCrLf & "	,ISNULL(MTSection.SectionNameC,'') As 'SectionNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTSection"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        ' Every section number goes through SB_FormatSQLString before it is placed between the
        ' quotes, as with the other lookups here.
        For i As Integer = 0 To UBound(arrSectionNo)
            If i = 0 Then
                strSQL += vbCrLf & "	MTSection.SectionNo = '" & Me.G_objService.SB_FormatSQLString(arrSectionNo(i)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTSection.SectionNo = '" & Me.G_objService.SB_FormatSQLString(arrSectionNo(i)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"

        objResult = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return objResult
    End Function


    ''' <summary>
    ''' 获取MTProfitCenter
    ''' </summary>
    ''' <param name="arrProfitCenterNo">利润中心编号，可以是一个单位素值，也可以是一个数组</param>
    ''' <returns>返回利润中心档案的Datatable，如果没有找到，则返回空的表结构</returns>
    Private Function GET_MTProfitCenter(ByVal ParamArray arrProfitCenterNo() As String) As DataTable
        Dim objResult As DataTable = Nothing
        Dim strSQL As String

        '如果没有传入参数，则返回空表
        If arrProfitCenterNo.Length = 0 Then
            ' The no-key case returns ProfitCenterNo and ProfitCenterNameC columns without running
            ' a query.
            objResult = New DataTable
            With objResult.Columns
                .Add(New DataColumn With {.ColumnName = "ProfitCenterNo", .DataType = GetType(String), .DefaultValue = ""})
                .Add(New DataColumn With {.ColumnName = "ProfitCenterNameC", .DataType = GetType(String), .DefaultValue = ""})
            End With

            Return objResult
        End If

        strSQL = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTProfitCenter.ProfitCenterNo"
        strSQL += vbCrLf & "	,ISNULL(MTProfitCenter.ProfitCenterNameC,'') As 'ProfitCenterNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTProfitCenter"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        ' The profit center keys build the same parenthesised Or chain, so any number of keys
        ' costs a single query.
        For i As Integer = 0 To UBound(arrProfitCenterNo)
            If i = 0 Then
                strSQL += vbCrLf & "	MTProfitCenter.ProfitCenterNo = '" & Me.G_objService.SB_FormatSQLString(arrProfitCenterNo(i)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTProfitCenter.ProfitCenterNo = '" & Me.G_objService.SB_FormatSQLString(arrProfitCenterNo(i)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"

        objResult = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return objResult
    End Function

    ''' <summary>
    ''' 获取MTFinItem
    ''' </summary>
    ''' <param name="arrFinItemNo">科目编号，可以是一个单位素值，也可以是一个数组</param>
    ''' <returns>返回科目档案的Datatable，如果没有找到，则返回空的表结构</returns>
    Private Function GET_MTFinItem(ByVal ParamArray arrFinItemNo() As String) As DataTable
        Dim objResult As DataTable = Nothing
        Dim strSQL As String

        '如果没有传入参数，则返回空表
        If arrFinItemNo.Length = 0 Then
            ' The empty table carries three columns, including FinItemLevel, to match the three
            ' columns of the query below.
            objResult = New DataTable
            With objResult.Columns
                .Add(New DataColumn With {.ColumnName = "FinItemNo", .DataType = GetType(String), .DefaultValue = ""})
                .Add(New DataColumn With {.ColumnName = "FinItemNameC", .DataType = GetType(String), .DefaultValue = ""})
                .Add(New DataColumn With {.ColumnName = "FinItemLevel", .DataType = GetType(String), .DefaultValue = ""})
            End With

            Return objResult
        End If

        strSQL = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTFinItem.FinItemNo"
        strSQL += vbCrLf & "	,ISNULL(MTFinItem.FinItemNameC,'') As 'FinItemNameC'"
        ' FinItemLevel is not the level stored on MTFinItem. It is the Language1 text of the
        ' SysConst row whose ConstValue equals that level, within ConvertIdx 7000211.
        strSQL += vbCrLf & "	,ISNULL(SysConst.Language1,'') As 'FinItemLevel'"
        strSQL += vbCrLf & "From"
        ' The left join keeps subjects whose level has no matching constant; for those,
        ' FinItemLevel becomes ''. If several constants shared one ConstValue under that index,
        ' the subject would be returned once per constant.
        strSQL += vbCrLf & "	MTFinItem Left Join SysConst"
        strSQL += vbCrLf & "	On SysConst.ConvertIdx = 7000211"
        strSQL += vbCrLf & "	And MTFinItem.FinItemLevel = SysConst.ConstValue"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        For i As Integer = 0 To UBound(arrFinItemNo)
            If i = 0 Then
                strSQL += vbCrLf & "	MTFinItem.FinItemNo = '" & Me.G_objService.SB_FormatSQLString(arrFinItemNo(i)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTFinItem.FinItemNo = '" & Me.G_objService.SB_FormatSQLString(arrFinItemNo(i)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"

        objResult = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return objResult
    End Function

    ''' <summary>
    ''' Chooses between two report builders by bIsForeignCurrency. It forwards the two filter
    ''' strings, the six dimension flags, the subtotal and total flags, and the subject level
    ''' unchanged and in the same order. The foreign-currency flag itself is not forwarded.
    ''' </summary>
    Public Function GETReport_BMS_SubjectBalance(ByVal strAttSQL_Before As String _
                                                 , ByVal strAttSQL_Current As String _
                                                 , ByVal bIsVouCostCenterNo As Boolean _
                                                 , ByVal bIsVouObjectNo As Boolean _
                                                 , ByVal bIsVouDepartmentNo As Boolean _
                                                 , ByVal bIsVouSessionNo As Boolean _
                                                 , ByVal bIsVouUserNo As Boolean _
                                                 , ByVal bIsFinItemProjectType As Boolean _
                                                 , ByVal bIsSubtotal As Boolean _
                                                 , ByVal bIsTotal As Boolean _
                                                 , ByVal bIsForeignCurrency As Boolean _
                                                 , ByVal lSubjectLeve As Integer _
                                                  ) As DataTable
        ' Holds True so it can serve as the value of the second Case. Select Case compares
        ' bIsForeignCurrency against it, so True goes to the foreign-currency builder.
        Dim bIsCheckBox_Choose_ForeignCurrency As Boolean = True

        Select Case bIsForeignCurrency
            Case False
                ' False goes to the builder without foreign currency, which receives exactly the
                ' same arguments.
                Return Me._GETReport_BMS_NoForeignCurrency(strAttSQL_Before _
                                                           , strAttSQL_Current _
                                                           , bIsVouCostCenterNo _
                                                           , bIsVouObjectNo _
                                                           , bIsVouDepartmentNo _
                                                           , bIsVouSessionNo _
                                                           , bIsVouUserNo _
                                                           , bIsFinItemProjectType _
                                                           , bIsSubtotal _
                                                           , bIsTotal _
                                                           , lSubjectLeve _
                                                           )
            Case bIsCheckBox_Choose_ForeignCurrency
                Return Me._GETReport_BMS_ForeignCurrency(strAttSQL_Before _
                                                         , strAttSQL_Current _
                                                         , bIsVouCostCenterNo _
                                                         , bIsVouObjectNo _
                                                         , bIsVouDepartmentNo _
                                                         , bIsVouSessionNo _
                                                         , bIsVouUserNo _
                                                         , bIsFinItemProjectType _
                                                         , bIsSubtotal _
                                                         , bIsTotal _
                                                         , lSubjectLeve _
                                                         )
            Case Else
                Return Me._GETReport_BMS_ShowDataStructure()
        End Select
    End Function

#End Region


End Class
