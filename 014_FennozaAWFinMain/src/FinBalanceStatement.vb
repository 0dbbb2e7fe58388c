' Looks up display names in several master tables by their numbers, and builds the raw rows for a
' three-column balance statement. Each lookup takes any number of keys. With no keys it returns an
' empty table that already has the expected columns; otherwise it runs one SELECT through
' G_objService.DB_ExecSelectSQLTable with one OR term per key. The two balance builders share one
' shape: a UNION ALL of opening balances from FinMonthlyCloseDetail (BeginFlag 1) and period
' movements from FinVoucherFee (BeginFlag 0), with optional grouping dimensions switched on by
' Integer flags equal to 1. One builder keeps currencies apart, while the other merges them and
' reports local amounts in both amount pairs.
Imports CalvoBex
Partial Public Class FinBalanceStatement
    Inherits LanleTec.SvcHBill

#Region "获取编号对象名称的公共函数"
    Public Property Message As String = ""
    ''' <summary>
    ''' Returns ObjectNo and ObjectNameC for the given object numbers. A name that is NULL in the
    ''' table comes back as an empty string, so readers of ObjectNameC never meet DBNull.
    ''' </summary>
    Private Function GET_MTObject(ParamArray arrObjectNo() As String) As DataTable
        Dim tbResult As DataTable = Nothing
        ' With no keys the loop below would not run and the WHERE clause would be an empty "( )",
        ' which is not valid SQL. Returning an empty table with the same two columns lets callers
        ' bind or look up against it without a special case.
        If arrObjectNo.Length = 0 Then
            tbResult = New DataTable
            Dim arrColumn(1) As DataColumn

            Dim objColumn0 As New DataColumn
            objColumn0.ColumnName = "ObjectNo"
            objColumn0.DataType = GetType(String)
            objColumn0.DefaultValue = ""
            arrColumn(0) = objColumn0

            Dim objColumn1 As New DataColumn
            objColumn1.ColumnName = "ObjectNameC"
            objColumn1.DataType = GetType(String)
            objColumn1.DefaultValue = ""
            arrColumn(1) = objColumn1

            tbResult.Columns.AddRange(arrColumn)
            Return tbResult
        End If

        Dim strSQL As String = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTObject.ObjectNo"
        strSQL += vbCrLf & "	,ISNULL(MTObject.ObjectNameC,'') As 'ObjectNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTObject"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        ' The first key opens the parenthesised condition and each later key adds an Or term. For
        ' keys "A" and "B" the clause becomes ( ObjectNo = 'A' Or ObjectNo = 'B' ). Repeated keys
        ' only repeat a term, so a matching table row is still returned once.
        For lngIDX As Integer = 0 To UBound(arrObjectNo)
            If lngIDX = 0 Then
                strSQL += vbCrLf & "    MTObject.ObjectNo = '" & G_objService.SB_FormatSQLString(arrObjectNo(lngIDX)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTObject.ObjectNo = '" & G_objService.SB_FormatSQLString(arrObjectNo(lngIDX)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"
        ' Each key is passed through SB_FormatSQLString before it is placed between quotes, and
        ' the finished text runs as one SELECT. No row is returned for a key that has no match, so
        ' callers must allow for missing numbers.
        tbResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return tbResult
    End Function

    '''Const-Type NameList
    Private Function GET_Const(lConverIdx As Integer) As DataTable
        Dim tbResult As DataTable = Nothing
        Dim strSQL As String = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	SysConst.ConstValue"
        strSQL += vbCrLf & "	,ISNULL(SysConst.Language0,'') As 'Language0'"
        strSQL += vbCrLf & "	,ISNULL(SysConst.Language1,'') As 'Language1'"
        strSQL += vbCrLf & "	,ISNULL(SysConst.Language2,'') As 'Language2'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	SysConst"
        strSQL += vbCrLf & "Where"
        ' The index is an Integer and is joined into the text unquoted. The query returns every
        ' SysConst row for that index, each with its three language columns turned from NULL into
        ' ''.
        strSQL += vbCrLf & "	SysConst.ConvertIdx = " & lConverIdx
        tbResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return tbResult
    End Function

    ''' <summary>
    ''' Works the same way as GET_MTObject but on MTEmployee, returning EmployeeNo and
    ''' EmployeeNameC.
    ''' </summary>
    Private Function GET_MTEmployee(ParamArray arrEmployee() As String) As DataTable
        Dim tbResult As DataTable = Nothing
        ' An empty key list yields an empty EmployeeNo/EmployeeNameC table instead of an invalid
        ' empty WHERE clause.
        If arrEmployee.Length = 0 Then
            tbResult = New DataTable
            Dim arrColumn(1) As DataColumn

            Dim objColumn0 As New DataColumn
            objColumn0.ColumnName = "EmployeeNo"
            objColumn0.DataType = GetType(String)
            objColumn0.DefaultValue = ""
            arrColumn(0) = objColumn0

            Dim objColumn1 As New DataColumn
            objColumn1.ColumnName = "EmployeeNameC"
            objColumn1.DataType = GetType(String)
            objColumn1.DefaultValue = ""
            arrColumn(1) = objColumn1

            tbResult.Columns.AddRange(arrColumn)
            Return tbResult
        End If

        Dim strSQL As String = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTEmployee.EmployeeNo"
        strSQL += vbCrLf & "	,ISNULL(MTEmployee.EmployeeNameC,'') As 'EmployeeNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTEmployee"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        For lngIDX As Integer = 0 To UBound(arrEmployee)
            If lngIDX = 0 Then
                strSQL += vbCrLf & "	MTEmployee.EmployeeNo = '" & G_objService.SB_FormatSQLString(arrEmployee(lngIDX)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTEmployee.EmployeeNo = '" & G_objService.SB_FormatSQLString(arrEmployee(lngIDX)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"
        tbResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return tbResult
    End Function

    ''' <summary>
    ''' Works the same way as GET_MTObject but on MTDepartment, returning DepartmentNo and
    ''' DepartmentNameC, with the same empty-input table.
    ''' </summary>
    Private Function GET_MTDepartment(ParamArray arrDepartmentNo() As String) As DataTable
        Dim tbResult As DataTable = Nothing
        If arrDepartmentNo.Length = 0 Then
            tbResult = New DataTable
            Dim arrColumn(1) As DataColumn

            Dim objColumn0 As New DataColumn
            objColumn0.ColumnName = "DepartmentNo"
            objColumn0.DataType = GetType(String)
            objColumn0.DefaultValue = ""
            arrColumn(0) = objColumn0

            Dim objColumn1 As New DataColumn
            objColumn1.ColumnName = "DepartmentNameC"
            objColumn1.DataType = GetType(String)
            objColumn1.DefaultValue = ""
            arrColumn(1) = objColumn1

            tbResult.Columns.AddRange(arrColumn)
            Return tbResult
        End If

        Dim strSQL As String = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTDepartment.DepartmentNo"
        strSQL += vbCrLf & "	,ISNULL(MTDepartment.DepartmentNameC,'') As 'DepartmentNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTDepartment"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        For lngIDX As Integer = 0 To UBound(arrDepartmentNo)
            If lngIDX = 0 Then
                strSQL += vbCrLf & "	MTDepartment.DepartmentNo = '" & G_objService.SB_FormatSQLString(arrDepartmentNo(lngIDX)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTDepartment.DepartmentNo = '" & G_objService.SB_FormatSQLString(arrDepartmentNo(lngIDX)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"
        tbResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return tbResult
    End Function

    ''' <summary>
    ''' Works the same way as GET_MTObject but on MTSection, returning SectionNo and SectionNameC,
    ''' with the same empty-input table.
    ''' </summary>
    Private Function GET_MTSection(ParamArray arrSectionNo() As String) As DataTable
        Dim tbResult As DataTable = Nothing
        If arrSectionNo.Length = 0 Then
            tbResult = New DataTable
            Dim arrColumn(1) As DataColumn

            Dim objColumn0 As New DataColumn
            objColumn0.ColumnName = "SectionNo"
            objColumn0.DataType = GetType(String)
            objColumn0.DefaultValue = ""
            arrColumn(0) = objColumn0

            Dim objColumn1 As New DataColumn
            objColumn1.ColumnName = "SectionNameC"
            objColumn1.DataType = GetType(String)
            objColumn1.DefaultValue = ""
            arrColumn(1) = objColumn1

            tbResult.Columns.AddRange(arrColumn)
            Return tbResult
        End If

        Dim strSQL As String = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTSection.SectionNo"
        strSQL += vbCrLf & "	,ISNULL(MTSection.SectionNameC,'') As 'SectionNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTSection"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        For lngIDX As Integer = 0 To UBound(arrSectionNo)
            If lngIDX = 0 Then
                strSQL += vbCrLf & "	MTSection.SectionNo = '" & G_objService.SB_FormatSQLString(arrSectionNo(lngIDX)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTSection.SectionNo = '" & G_objService.SB_FormatSQLString(arrSectionNo(lngIDX)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"
        tbResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return tbResult
    End Function

    ''' <summary>
    ''' Works the same way as GET_MTObject but on MTProfitCenter, returning ProfitCenterNo and
    ''' ProfitCenterNameC, with the same empty-input table.
    ''' </summary>
    Private Function GET_MTProfitCenter(ParamArray arrProfitCenterNo() As String) As DataTable
        Dim tbResult As DataTable = Nothing
        If arrProfitCenterNo.Length = 0 Then
            tbResult = New DataTable
            Dim arrColumn(1) As DataColumn

            Dim objColumn0 As New DataColumn
            objColumn0.ColumnName = "ProfitCenterNo"
            objColumn0.DataType = GetType(String)
            objColumn0.DefaultValue = ""
            arrColumn(0) = objColumn0

            Dim objColumn1 As New DataColumn
            objColumn1.ColumnName = "ProfitCenterNameC"
            objColumn1.DataType = GetType(String)
            objColumn1.DefaultValue = ""
            arrColumn(1) = objColumn1

            tbResult.Columns.AddRange(arrColumn)
            Return tbResult
        End If

        Dim strSQL As String = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTProfitCenter.ProfitCenterNo"
        strSQL += vbCrLf & "	,ISNULL(MTProfitCenter.ProfitCenterNameC,'') As 'ProfitCenterNameC'"
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	MTProfitCenter"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        For lngIDX As Integer = 0 To UBound(arrProfitCenterNo)
            If lngIDX = 0 Then
                strSQL += vbCrLf & "	MTProfitCenter.ProfitCenterNo = '" & G_objService.SB_FormatSQLString(arrProfitCenterNo(lngIDX)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTProfitCenter.ProfitCenterNo = '" & G_objService.SB_FormatSQLString(arrProfitCenterNo(lngIDX)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"
        tbResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return tbResult
    End Function

    ''' <summary>
    ''' Returns item number, name, level text, CD type, new name and debit/credit flag for the given
    ''' item numbers.
    ''' </summary>
    Private Function GET_MTFinItem(ParamArray arrFinItemNo() As String) As DataTable
        Dim tbResult As DataTable = Nothing
        If arrFinItemNo.Length = 0 Then
            tbResult = New DataTable
            ' The empty-input schema lists the same columns in the same order as the SELECT below.
            ' A column added to the query must also be added here so both paths give callers one
            ' shape.
            Dim arrColumn(5) As DataColumn

            Dim objColumn0 As New DataColumn
            objColumn0.ColumnName = "FinItemNo"
            objColumn0.DataType = GetType(String)
            objColumn0.DefaultValue = ""
            arrColumn(0) = objColumn0

            Dim objColumn1 As New DataColumn
            objColumn1.ColumnName = "FinItemNameC"
            objColumn1.DataType = GetType(String)
            objColumn1.DefaultValue = ""
            arrColumn(1) = objColumn1

            Dim objColumn2 As New DataColumn
            objColumn2.ColumnName = "FinItemLevel"
            objColumn2.DataType = GetType(String)
            objColumn2.DefaultValue = ""
            arrColumn(2) = objColumn2

            Dim objColumn3 As New DataColumn
            objColumn3.ColumnName = "FinItemCDType"
            objColumn3.DataType = GetType(String)
            objColumn3.DefaultValue = ""
            arrColumn(3) = objColumn3

            Dim objColumn4 As New DataColumn
            objColumn4.ColumnName = "FinItemNewNameC"
            objColumn4.DataType = GetType(String)
            objColumn4.DefaultValue = ""
            arrColumn(4) = objColumn4

            Dim objColumn5 As New DataColumn
            objColumn5.ColumnName = "DebitCreditFlag"
            objColumn5.DataType = GetType(String)
            objColumn5.DefaultValue = ""
            arrColumn(5) = objColumn5

            tbResult.Columns.AddRange(arrColumn)
            Return tbResult
        End If

        Dim strSQL As String = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	MTFinItem.FinItemNo"
        strSQL += vbCrLf & "	,ISNULL(MTFinItem.FinItemNameC,'') As 'FinItemNameC'"
        ' FinItemLevel in the result is not the stored level. It is the Language1 text of the
        ' SysConst row whose ConstValue equals that level, or '' when no such row exists.
        strSQL += vbCrLf & "	,ISNULL(SysConst.Language1,'') As 'FinItemLevel'"
        ' These three columns are not wrapped in ISNULL, so they can be DBNull here. In the
        ' empty-input table their defaults are "".
        strSQL += vbCrLf & "	,MTFinItem.FinItemCDType"
        strSQL += vbCrLf & "	,MTFinItem.FinItemNewNameC"
        strSQL += vbCrLf & "	,MTFinItem.DebitCreditFlag"
        strSQL += vbCrLf & "From"
        ' The join is a left join, so an item with no matching SysConst entry still appears. If
        ' more than one SysConst row under that ConvertIdx had the same ConstValue, the item would
        ' appear once per match.
        strSQL += vbCrLf & "	MTFinItem Left Join SysConst"
        strSQL += vbCrLf & "	On SysConst.ConvertIdx = 7000211"
        strSQL += vbCrLf & "	And MTFinItem.FinItemLevel = SysConst.ConstValue"
        strSQL += vbCrLf & "Where"
        strSQL += vbCrLf & "	("
        For lngIDX As Integer = 0 To UBound(arrFinItemNo)
            If lngIDX = 0 Then
                strSQL += vbCrLf & "	MTFinItem.FinItemNo = '" & G_objService.SB_FormatSQLString(arrFinItemNo(lngIDX)) & "'"
            Else
                strSQL += vbCrLf & "	Or MTFinItem.FinItemNo = '" & G_objService.SB_FormatSQLString(arrFinItemNo(lngIDX)) & "'"
            End If
        Next
        strSQL += vbCrLf & "	)"
        tbResult = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return tbResult
    End Function

    ''' <summary>
    ''' Item numbers take two characters per level, counting from level 0. Level 0 gives 2
    ''' characters, level 2 gives (2 + 1) * 2 = 6.
    ''' </summary>
    Private Function GET_FinItemNoLen(lFinItemLevel As Integer) As Integer
        Return (lFinItemLevel + 1) * 2
    End Function

    ''' <summary>
    ''' This is the inverse of GET_FinItemNoLen: a 6-character number gives 6 / 2 - 1 = 2. The
    ''' division yields a Double that is narrowed to Integer with round-half-to-even, so an odd
    ''' length such as 5 gives 1.5 and returns 2.
    ''' </summary>
    Private Function GET_FinItemLevel(lFinItemNoLen As Integer) As Integer
        Return (lFinItemNoLen / 2) - 1
    End Function

#End Region

    ''' <summary>
    ''' 【LIMS 3】三栏式科目余额表
    ''' </summary>
    ''' <param name="strAttSQL_Before">条件-开始余额</param>
    ''' <param name="strAttSQL_Current">条件-本期发生</param>
    ''' <param name="lDepartment">部门是否汇总</param>
    ''' <param name="lSession">专题是否汇总</param>
    ''' <param name="lUser">人员是否汇总</param>
    ''' <param name="lCostCenter">成本中心是否汇总</param>
    ''' <param name="lOjbect">核算对象是否汇总</param>
    ''' <returns>三栏式明细表的基础数据</returns>
    Private Function _BMS_THREE_CUR_BalanceBasic(strAttSQL_Before As String _
        , strAttSQL_Current As String _
        , lDepartment As Integer _
        , lSession As Integer _
        , lUser As Integer _
        , lCostCenter As Integer _
        , lOjbect As Integer _
        , FinItemProjectType As Integer) As DataTable
        ' The query text is built in two halves joined by UNION ALL, and only one database call is
        ' made. Both halves must produce the same number of columns in the same order and with
        ' compatible types, or the union fails.
        Dim strSQL As String = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	1 As BeginFlag"
        strSQL += vbCrLf & "	,CloseFinItem As FinItemNo"
        strSQL += vbCrLf & "    ,CloseCurrency As Currency"
        ' Each dimension is selected only when its flag is exactly 1; any other value leaves it
        ' out. The same flag then adds the matching GROUP BY term, so a selected dimension is
        ' always grouped. The second half repeats the same tests in the same order to keep the
        ' union's columns aligned.
        If lDepartment = 1 Then strSQL += vbCrLf & "    ,CloseDepartment As VouDepartment"
        If lSession = 1 Then strSQL += vbCrLf & "    ,CloseSession As VouSession"
        If lUser = 1 Then strSQL += vbCrLf & "    ,CloseUser As VouUser"
        If lCostCenter = 1 Then strSQL += vbCrLf & "    ,CloseCostCenter As VouCostObject"
        If lOjbect = 1 Then strSQL += vbCrLf & "    ,CloseObject As VouObject"
        If FinItemProjectType = 1 Then strSQL += vbCrLf & "    ,FinItemProjectType As VouProject"
        ' Opening amounts are split by CloseFinItemDRType: 0 counts as debit and 1 as credit. Any
        ' other value adds 0 to both sides. For one item and currency with rows (type 0, 100) and
        ' (type 1, 30), Original_Debit is 100 and Original_Credit is 30. The Original pair sums
        ' CloseInitOrgAmt and the Local pair sums CloseInitAmt.
        strSQL += vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitOrgAmt Else 0 END) AS Original_Debit"
        strSQL += vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitOrgAmt Else 0 END) AS Original_Credit"
        strSQL += vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) As Local_Debit"
        strSQL += vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Local_Credit"
        strSQL += vbCrLf & "    ,MTFinItem.FinItemCDType"
        strSQL += vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL += vbCrLf & "    ,MTFinItem.DebitCreditFlag    "
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	FinMonthlyCloseDetail Inner Join MTFinItem"
        strSQL += vbCrLf & "	On FinMonthlyCloseDetail.CloseFinItem = MTFinItem.FinItemNo"
        strSQL += vbCrLf & "Where "
        ' The constant true condition lets the caller's fragment be appended as it stands. The
        ' fragment must therefore be empty or begin with a connector such as And, and its
        ' conditions may use FinMonthlyCloseDetail and MTFinItem.
        strSQL += vbCrLf & "	1 = 1 "
        strSQL += strAttSQL_Before
        ' Rows are grouped per item and currency, plus any enabled dimensions. The three MTFinItem
        ' columns depend on the item, so grouping by them does not split an item's rows further.
        strSQL += vbCrLf & " group by CloseFinItem,CloseCurrency,MTFinItem.FinItemCDType,MTFinItem.FinItemType,MTFinItem.DebitCreditFlag "
        If lDepartment = 1 Then strSQL += vbCrLf & "    ,CloseDepartment"
        If lSession = 1 Then strSQL += vbCrLf & "    ,CloseSession"
        If lUser = 1 Then strSQL += vbCrLf & "    ,CloseUser"
        If lCostCenter = 1 Then strSQL += vbCrLf & "    ,CloseCostCenter"
        If lOjbect = 1 Then strSQL += vbCrLf & "    ,CloseObject"
        If FinItemProjectType = 1 Then strSQL += vbCrLf & "    ,FinItemProjectType"
        strSQL += vbCrLf & "	"
        ' UNION ALL keeps an opening row and a movement row with identical values as two separate
        ' rows. BeginFlag is what lets the caller tell opening amounts from period amounts after
        ' they are merged.
        strSQL += vbCrLf & "Union All"
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	0 As BeginFlag"
        strSQL += vbCrLf & "	,FinVoucherFee.FinFeeTypeNo As FinItemNo"
        strSQL += vbCrLf & "	,FinVoucherFee.CurrencyType As Currency"
        If lDepartment = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouDepartmentNo As VouDepartment"
        If lSession = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouSessionNo As VouSession"
        If lUser = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouUserNo As VouUser"
        If lCostCenter = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouCostCenterNo As VouCostObject"
        If lOjbect = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouObjectNo As VouObject"
        If FinItemProjectType = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.FinItemProjectType As VouProject"
        ' Original-currency movement comes from FeeAmount, split by CreditDebitType with the same
        ' 0 = debit, 1 = credit rule as the opening half.
        strSQL += vbCrLf & "	,sum(CASE FinVoucherFee.CreditDebitType WHEN 0 THEN FinVoucherFee.FeeAmount Else 0 END) AS Original_Debit"
        strSQL += vbCrLf & "	,sum(CASE FinVoucherFee.CreditDebitType WHEN 1 THEN FinVoucherFee.FeeAmount Else 0 END) AS Original_Credit"
        ' Local amounts are summed from the voucher's own debit and credit columns, not from
        ' CreditDebitType.
        strSQL += vbCrLf & "	,sum(FinVoucherFee.VouDebitFee) As Local_Debit"
        strSQL += vbCrLf & "	,sum(FinVoucherFee.VouCreditFee) AS Local_Credit"
        strSQL += vbCrLf & "	,MTFinItem.FinItemCDType"
        strSQL += vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL += vbCrLf & "    ,MTFinItem.DebitCreditFlag "
        strSQL += vbCrLf & "From"
        ' The join to FinVoucher adds no output columns. It makes voucher-header fields available
        ' to the caller's strAttSQL_Current fragment and drops fee rows whose VoucherID has no
        ' header.
        strSQL += vbCrLf & "	FinVoucherFee INNER JOIN FinVoucher"
        strSQL += vbCrLf & "	On FinVoucherFee.VoucherID = FinVoucher.VoucherID"
        strSQL += vbCrLf & "	Inner Join MTFinItem"
        strSQL += vbCrLf & "	On FinVoucherFee.FinFeeTypeNo = MTFinItem.FinItemNo"
        strSQL += vbCrLf & "Where "
        strSQL += vbCrLf & "	1 = 1 "
        ' As in the first half, this fragment follows the constant true condition and must be
        ' empty or start with a connector. It may refer to FinVoucherFee, FinVoucher and
        ' MTFinItem.
        strSQL += strAttSQL_Current
        strSQL += vbCrLf & " group by FinVoucherFee.FinFeeTypeNo,FinVoucherFee.CurrencyType,MTFinItem.FinItemCDType,MTFinItem.FinItemType,MTFinItem.DebitCreditFlag "
        If lDepartment = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouDepartmentNo"
        If lSession = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouSessionNo"
        If lUser = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouUserNo"
        If lCostCenter = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouCostCenterNo"
        If lOjbect = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouObjectNo"
        If FinItemProjectType = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.FinItemProjectType"
        ' The result has one row per group from each half. A caller that wants a closing balance
        ' has to add the BeginFlag 1 and BeginFlag 0 rows for the same key itself.
        Dim dtResult As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return dtResult
    End Function

    ''' <summary>
    ''' Builds the same union as _BMS_THREE_CUR_BalanceBasic, with the same parameters and the same
    ''' column order, but with all currencies of an item and dimension set merged into one row per
    ''' half.
    ''' </summary>
    Private Function _BMS_THREE_BalanceBasic(strAttSQL_Before As String _
        , strAttSQL_Current As String _
        , lDepartment As Integer _
        , lSession As Integer _
        , lUser As Integer _
        , lCostCenter As Integer _
        , lOjbect As Integer _
        , FinItemProjectType As Integer) As DataTable
        Dim strSQL As String = ""
        strSQL += vbCrLf & "Select"
        strSQL += vbCrLf & "	1 As BeginFlag"
        strSQL += vbCrLf & "	,CloseFinItem As FinItemNo"
        ' Currency is a constant in both halves and is left out of GROUP BY. The column keeps its
        ' place in the shared layout while amounts of different currencies fall into one group.
        strSQL += vbCrLf & "	,99 as Currency"
        If lDepartment = 1 Then strSQL += vbCrLf & "    ,CloseDepartment As VouDepartment"
        If lSession = 1 Then strSQL += vbCrLf & "    ,CloseSession As VouSession"
        If lUser = 1 Then strSQL += vbCrLf & "    ,CloseUser As VouUser"
        If lCostCenter = 1 Then strSQL += vbCrLf & "    ,CloseCostCenter As VouCostObject"
        If lOjbect = 1 Then strSQL += vbCrLf & "    ,CloseObject As VouObject"
        If FinItemProjectType = 1 Then strSQL += vbCrLf & "    ,FinItemProjectType As VouProject"
        ' Both the Original and Local pairs sum CloseInitAmt, so after currencies are merged the
        ' two pairs carry equal values. With rows (type 0, 100) and (type 1, 30), both debits are
        ' 100 and both credits are 30.
        strSQL += vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Original_Debit"
        strSQL += vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Original_Credit"
        strSQL += vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) As Local_Debit"
        strSQL += vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Local_Credit"
        strSQL += vbCrLf & "    ,MTFinItem.FinItemCDType"
        strSQL += vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL += vbCrLf & "    ,MTFinItem.DebitCreditFlag    "
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	FinMonthlyCloseDetail Inner Join MTFinItem"
        strSQL += vbCrLf & "	On FinMonthlyCloseDetail.CloseFinItem = MTFinItem.FinItemNo"
        strSQL += vbCrLf & "Where "
        strSQL += vbCrLf & "	1 = 1 "
        strSQL += strAttSQL_Before
        ' Without CloseCurrency in the grouping, one item with opening rows in two currencies
        ' yields a single row here, where the currency-split variant gives two.
        strSQL += vbCrLf & " group by CloseFinItem,MTFinItem.FinItemCDType,MTFinItem.FinItemType,MTFinItem.DebitCreditFlag "
        If lDepartment = 1 Then strSQL += vbCrLf & "    ,CloseDepartment"
        If lSession = 1 Then strSQL += vbCrLf & "    ,CloseSession"
        If lUser = 1 Then strSQL += vbCrLf & "    ,CloseUser"
        If lCostCenter = 1 Then strSQL += vbCrLf & "    ,CloseCostCenter"
        If lOjbect = 1 Then strSQL += vbCrLf & "    ,CloseObject"
        If FinItemProjectType = 1 Then strSQL += vbCrLf & "    ,FinItemProjectType"
        strSQL += vbCrLf & "	"
        strSQL += vbCrLf & "Union All"
        strSQL += vbCrLf & "Select"
        ' BeginFlag 0 marks these rows as current-period movement, as in the currency-split
        ' variant.
        strSQL += vbCrLf & "	0 As BeginFlag"
        strSQL += vbCrLf & "	,FinVoucherFee.FinFeeTypeNo As FinItemNo"
        strSQL += vbCrLf & "	,99 as Currency"
        If lDepartment = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouDepartmentNo As VouDepartment"
        If lSession = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouSessionNo As VouSession"
        If lUser = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouUserNo As VouUser"
        If lCostCenter = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouCostCenterNo As VouCostObject"
        If lOjbect = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouObjectNo As VouObject"
        If FinItemProjectType = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.FinItemProjectType As VouProject"
        ' Movement likewise reports the voucher's debit and credit columns in both pairs, so
        ' FeeAmount and CreditDebitType play no part in this variant.
        strSQL += vbCrLf & "	,sum(FinVoucherFee.VouDebitFee) AS Original_Debit"
        strSQL += vbCrLf & "	,sum(FinVoucherFee.VouCreditFee) AS Original_Credit"
        strSQL += vbCrLf & "	,sum(FinVoucherFee.VouDebitFee) As Local_Debit"
        strSQL += vbCrLf & "	,sum(FinVoucherFee.VouCreditFee) AS Local_Credit"
        strSQL += vbCrLf & "	,MTFinItem.FinItemCDType"
        strSQL += vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL += vbCrLf & "    ,MTFinItem.DebitCreditFlag "
        strSQL += vbCrLf & "From"
        strSQL += vbCrLf & "	FinVoucherFee INNER JOIN FinVoucher"
        strSQL += vbCrLf & "	On FinVoucherFee.VoucherID = FinVoucher.VoucherID"
        strSQL += vbCrLf & "	Inner Join MTFinItem"
        strSQL += vbCrLf & "	On FinVoucherFee.FinFeeTypeNo = MTFinItem.FinItemNo"
        strSQL += vbCrLf & "Where "
        strSQL += vbCrLf & "	1 = 1 "
        ' The caller's fragment is appended after the constant true condition, so it must be empty
        ' or start with a connector.
        strSQL += strAttSQL_Current
        strSQL += vbCrLf & " group by FinVoucherFee.FinFeeTypeNo,MTFinItem.FinItemCDType,MTFinItem.FinItemType,MTFinItem.DebitCreditFlag "
        If lDepartment = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouDepartmentNo"
        If lSession = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouSessionNo"
        If lUser = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouUserNo"
        If lCostCenter = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouCostCenterNo"
        If lOjbect = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.VouObjectNo"
        If FinItemProjectType = 1 Then strSQL += vbCrLf & "	,FinVoucherFee.FinItemProjectType"
        ' The returned table has the same columns as the currency-split variant, so code that
        ' reads one can read the other. The difference is that Currency is constant and the
        ' Original columns hold the same figures as the Local columns.
        Dim dtResult As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Return dtResult
    End Function

End Class
