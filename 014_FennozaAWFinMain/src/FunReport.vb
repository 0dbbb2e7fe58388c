' Builds SQL text and runs it through a shared SysServer to fetch lookup tables for objects,
' employees, departments, sections, profit centers, financial items and constants. It also builds
' one combined table of opening balances plus voucher movements for subject-balance reporting.
' Every query goes through G_objService, which the constructor sets, so a FunReport must be
' constructed before any fetch. The keyed lookups share one shape: an empty key list returns a
' column-only table without touching the database, and otherwise each key passes through
' SB_FormatSQLString into an OR chain. Two small helpers convert between a financial-item level
' and its code length.
Imports CalvoBex

Partial Public Class FunReport

    ''' <summary>
    ''' Every query method here calls SB_FormatSQLString, SB_AddSQLString or DB_ExecSelectSQLTable
    ''' on this object, and the constructor leaves it non-Nothing.
    ''' </summary>
    Public Property G_objService As SysServer = Nothing
    Public Property Message As String = ""

    ''' <summary>
    ''' A caller may pass Nothing to get a fresh SysServer instead of sharing an existing one.
    ''' </summary>
    Public Sub New(ByVal objSer As SysServer)
        If objSer Is Nothing Then
            G_objService = New SysServer
        Else
            G_objService = objSer
        End If
    End Sub

#Region "Get Object"

    ''' <summary>
    ''' Looks up ObjectNo and ObjectNameC for any number of object numbers. Keys with no matching
    ''' row are simply absent, so the result can have fewer rows than keys, and a duplicated key
    ''' only adds a redundant OR term.
    ''' </summary>
    Private Function GET_MTObject(ByVal ParamArray arrObjectNo As String()) As DataTable

        Dim dtMTObject As DataTable = Nothing
        Dim strSQL As String

        ' This guard is needed because with no keys the loop below would leave an empty "( )"
        ' after Where, which is not valid SQL. Returning a table with the same two columns lets
        ' callers bind or merge the result as if the query had run.
        If arrObjectNo.Length = 0 Then
            dtMTObject = New DataTable
            ' Declaring objColObjectNo(1) gives two slots, indexes 0 and 1, one for each column
            ' the query returns.
            Dim objColObjectNo(1) As DataColumn
            objColObjectNo(0) = New DataColumn
            objColObjectNo(0).ColumnName = "ObjectNo"
            objColObjectNo(0).DataType = GetType(String)
            objColObjectNo(0).DefaultValue = ""
            objColObjectNo(1) = New DataColumn
            objColObjectNo(1).ColumnName = "ObjectNameC"
            objColObjectNo(1).DataType = GetType(String)
            objColObjectNo(1).DefaultValue = ""

            dtMTObject.Columns.AddRange(objColObjectNo)
            Return dtMTObject
        End If

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	MTObject.ObjectNo"
        ' ISNULL turns a missing name into '', matching the empty table's default, so callers
        ' needn't test for DBNull.
        strSQL = strSQL & vbCrLf & "	,ISNULL(MTObject.ObjectNameC,'') As 'ObjectNameC'"
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	MTObject"
        strSQL = strSQL & vbCrLf & "Where"
        strSQL = strSQL & vbCrLf & "	("
        ' For keys A and B the clause reads ( ObjectNo = 'A' Or ObjectNo = 'B' ). Only the first
        ' term omits Or, which keeps the parenthesised group well formed.
        For i = 0 To UBound(arrObjectNo)
            If i = 0 Then
                strSQL = strSQL & vbCrLf & "    MTObject.ObjectNo = '" & G_objService.SB_FormatSQLString(arrObjectNo(i)) & "'"
            Else
                strSQL = strSQL & vbCrLf & "	Or MTObject.ObjectNo = '" & G_objService.SB_FormatSQLString(arrObjectNo(i)) & "'"
            End If
        Next
        strSQL = strSQL & vbCrLf & "	)"

        dtMTObject = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        Return dtMTObject

    End Function

#End Region

#Region "Get Const"

    ''' <summary>
    ''' Returns every SysConst row in the group lConverIdx, with its three language texts mapped
    ''' from null to ''. The integer is concatenated unquoted, so ConvertIdx is compared as a
    ''' number, and a group with no rows gives an empty table.
    ''' </summary>
    Private Function GET_Const(ByVal lConverIdx As Integer) As DataTable

        Dim dtSysConst As DataTable = Nothing
        Dim strSQL As String = ""

        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	SysConst.ConstValue"
        strSQL = strSQL & vbCrLf & "	,ISNULL(SysConst.Language0,'') As 'Language0'"
        strSQL = strSQL & vbCrLf & "	,ISNULL(SysConst.Language1,'') As 'Language1'"
        strSQL = strSQL & vbCrLf & "	,ISNULL(SysConst.Language2,'') As 'Language2'"
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	SysConst"
        strSQL = strSQL & vbCrLf & "Where"
        strSQL = strSQL & vbCrLf & "	SysConst.ConvertIdx = " & lConverIdx
        dtSysConst = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        Return dtSysConst

    End Function

#End Region

#Region "Get Employee"

    ''' <summary>
    ''' Uses the same pattern as GET_MTObject for employees. An empty list returns an
    ''' EmployeeNo/EmployeeNameC table with no rows; otherwise there is one OR term per number.
    ''' </summary>
    Private Function GET_MTEmployee(ByVal ParamArray arrEmployee As String()) As DataTable

        Dim dtEmployee As DataTable = Nothing
        Dim strSQL As String

        If arrEmployee.Length = 0 Then
            dtEmployee = New DataTable
            Dim objColObjectNo(1) As DataColumn
            objColObjectNo(0) = New DataColumn
            objColObjectNo(0).ColumnName = "EmployeeNo"
            objColObjectNo(0).DataType = GetType(String)
            objColObjectNo(0).DefaultValue = ""
            objColObjectNo(1) = New DataColumn
            objColObjectNo(1).ColumnName = "EmployeeNameC"
            objColObjectNo(1).DataType = GetType(String)
            objColObjectNo(1).DefaultValue = ""

            dtEmployee.Columns.AddRange(objColObjectNo)
            Return dtEmployee
        End If

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	MTEmployee.EmployeeNo"
        strSQL = strSQL & vbCrLf & "	,ISNULL(MTEmployee.EmployeeNameC,'') As 'EmployeeNameC'"
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	MTEmployee"
        strSQL = strSQL & vbCrLf & "Where"
        strSQL = strSQL & vbCrLf & "	("
        ' The first key opens the group without Or and each later key adds "Or EmployeeNo = '…'".
        For i = 0 To UBound(arrEmployee)
            If i = 0 Then
                strSQL = strSQL & vbCrLf & "	MTEmployee.EmployeeNo = '" & G_objService.SB_FormatSQLString(arrEmployee(i)) & "'"
            Else
                strSQL = strSQL & vbCrLf & "	Or MTEmployee.EmployeeNo = '" & G_objService.SB_FormatSQLString(arrEmployee(i)) & "'"
            End If
        Next
        strSQL = strSQL & vbCrLf & "	)"

        dtEmployee = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        Return dtEmployee

    End Function

#End Region

#Region "Get Department"

    ''' <summary>
    ''' Uses the same pattern for departments. Column names in the empty table match the query
    ''' aliases, so both results can be read by the same column names.
    ''' </summary>
    Private Function GET_MTDepartment(ByVal ParamArray arrDepartmentNo As String()) As DataTable

        Dim dtDepartment As DataTable = Nothing
        Dim strSQL As String

        If arrDepartmentNo.Length = 0 Then
            dtDepartment = New DataTable
            Dim objColObjectNo(1) As DataColumn
            objColObjectNo(0) = New DataColumn
            objColObjectNo(0).ColumnName = "DepartmentNo"
            objColObjectNo(0).DataType = GetType(String)
            objColObjectNo(0).DefaultValue = ""
            objColObjectNo(1) = New DataColumn
            objColObjectNo(1).ColumnName = "DepartmentNameC"
            objColObjectNo(1).DataType = GetType(String)
            objColObjectNo(1).DefaultValue = ""

            dtDepartment.Columns.AddRange(objColObjectNo)
            Return dtDepartment
        End If

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	MTDepartment.DepartmentNo"
        strSQL = strSQL & vbCrLf & "	,ISNULL(MTDepartment.DepartmentNameC,'') As 'DepartmentNameC'"
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	MTDepartment"
        strSQL = strSQL & vbCrLf & "Where"
        strSQL = strSQL & vbCrLf & "	("
        For i = 0 To UBound(arrDepartmentNo)
            If i = 0 Then
                strSQL = strSQL & vbCrLf & "	MTDepartment.DepartmentNo = '" & G_objService.SB_FormatSQLString(arrDepartmentNo(i)) & "'"
            Else
                strSQL = strSQL & vbCrLf & "	Or MTDepartment.DepartmentNo = '" & G_objService.SB_FormatSQLString(arrDepartmentNo(i)) & "'"
            End If
        Next
        strSQL = strSQL & vbCrLf & "	)"

        dtDepartment = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        Return dtDepartment

    End Function

#End Region

#Region "Get Section"

    ''' <summary>
    ''' Uses the same pattern for sections: an empty table with two String columns when no numbers
    ''' are given, and an OR-chained lookup otherwise.
    ''' </summary>
    Private Function GET_MTSection(ByVal ParamArray arrSectionNo As String()) As DataTable

        Dim dtSection As DataTable = Nothing
        Dim strSQL As String

        If arrSectionNo.Length = 0 Then
            dtSection = New DataTable
            Dim objColObjectNo(1) As DataColumn
            objColObjectNo(0) = New DataColumn
            objColObjectNo(0).ColumnName = "SectionNo"
            objColObjectNo(0).DataType = GetType(String)
            objColObjectNo(0).DefaultValue = ""
            objColObjectNo(1) = New DataColumn
            objColObjectNo(1).ColumnName = "SectionNameC"
            objColObjectNo(1).DataType = GetType(String)
            objColObjectNo(1).DefaultValue = ""

            dtSection.Columns.AddRange(objColObjectNo)
            Return dtSection
        End If

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	MTSection.SectionNo"
        strSQL = strSQL & vbCrLf & "	,ISNULL(MTSection.SectionNameC,'') As 'SectionNameC'"
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	MTSection"
        strSQL = strSQL & vbCrLf & "Where"
        strSQL = strSQL & vbCrLf & "	("
        For i = 0 To UBound(arrSectionNo)
            If i = 0 Then
                strSQL = strSQL & vbCrLf & "	MTSection.SectionNo = '" & G_objService.SB_FormatSQLString(arrSectionNo(i)) & "'"
            Else
                strSQL = strSQL & vbCrLf & "	Or MTSection.SectionNo = '" & G_objService.SB_FormatSQLString(arrSectionNo(i)) & "'"
            End If
        Next
        strSQL = strSQL & vbCrLf & "	)"

        dtSection = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        Return dtSection

    End Function

#End Region

#Region "Get ProfitCenter"

    ''' <summary>
    ''' Uses the same pattern for profit centers. ISNULL on the name keeps it a string, in line with
    ''' the empty table's '' default.
    ''' </summary>
    Private Function GET_MTProfitCenter(ByVal ParamArray arrProfitCenterNo As String()) As DataTable

        Dim dtProfitCenter As DataTable = Nothing
        Dim strSQL As String

        If arrProfitCenterNo.Length = 0 Then
            dtProfitCenter = New DataTable
            Dim objColObjectNo(1) As DataColumn
            objColObjectNo(0) = New DataColumn
            objColObjectNo(0).ColumnName = "ProfitCenterNo"
            objColObjectNo(0).DataType = GetType(String)
            objColObjectNo(0).DefaultValue = ""
            objColObjectNo(1) = New DataColumn
            objColObjectNo(1).ColumnName = "ProfitCenterNameC"
            objColObjectNo(1).DataType = GetType(String)
            objColObjectNo(1).DefaultValue = ""

            dtProfitCenter.Columns.AddRange(objColObjectNo)
            Return dtProfitCenter
        End If

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	MTProfitCenter.ProfitCenterNo"
        strSQL = strSQL & vbCrLf & "	,ISNULL(MTProfitCenter.ProfitCenterNameC,'') As 'ProfitCenterNameC'"
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	MTProfitCenter"
        strSQL = strSQL & vbCrLf & "Where"
        strSQL = strSQL & vbCrLf & "	("
        For i = 0 To UBound(arrProfitCenterNo)
            If i = 0 Then
                strSQL = strSQL & vbCrLf & "	MTProfitCenter.ProfitCenterNo = '" & G_objService.SB_FormatSQLString(arrProfitCenterNo(i)) & "'"
            Else
                strSQL = strSQL & vbCrLf & "	Or MTProfitCenter.ProfitCenterNo = '" & G_objService.SB_FormatSQLString(arrProfitCenterNo(i)) & "'"
            End If
        Next
        strSQL = strSQL & vbCrLf & "	)"

        dtProfitCenter = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        Return dtProfitCenter

    End Function

#End Region

#Region "FUN Get FinItemNo"

    ''' <summary>
    ''' Returns financial items with a display level and two extra columns. For an empty list, the
    ''' table has five String columns in the same order as the query's select list.
    ''' </summary>
    Private Function GET_MTFinItem(ByVal ParamArray arrFinItemNo As String()) As DataTable

        Dim dtFinItem As DataTable = Nothing
        Dim strSQL As String

        If arrFinItemNo.Length = 0 Then
            dtFinItem = New DataTable
            Dim objColFinItem(4) As DataColumn
            objColFinItem(0) = New DataColumn
            objColFinItem(0).ColumnName = "FinItemNo"
            objColFinItem(0).DataType = GetType(String)
            objColFinItem(0).DefaultValue = ""
            objColFinItem(1) = New DataColumn
            objColFinItem(1).ColumnName = "FinItemNameC"
            objColFinItem(1).DataType = GetType(String)
            objColFinItem(1).DefaultValue = ""
            objColFinItem(2) = New DataColumn
            ' FinItemLevel is a String here because the query fills it from SysConst.Language1
            ' text, not from the raw level value.
            objColFinItem(2).ColumnName = "FinItemLevel"
            objColFinItem(2).DataType = GetType(String)
            objColFinItem(2).DefaultValue = ""
            objColFinItem(3) = New DataColumn
            objColFinItem(3).ColumnName = "FinItemCDType"
            objColFinItem(3).DataType = GetType(String)
            objColFinItem(3).DefaultValue = ""
            objColFinItem(4) = New DataColumn
            objColFinItem(4).ColumnName = "FinItemNewNameC"
            objColFinItem(4).DataType = GetType(String)
            objColFinItem(4).DefaultValue = ""

            dtFinItem.Columns.AddRange(objColFinItem)
            Return dtFinItem
        End If

        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	MTFinItem.FinItemNo"
        strSQL = strSQL & vbCrLf & "	,ISNULL(MTFinItem.FinItemNameC,'') As 'FinItemNameC'"
        ' The level shown is the SysConst text, not MTFinItem.FinItemLevel. The Left Join keeps
        ' items whose level has no matching constant, and ISNULL then gives ''.
        strSQL = strSQL & vbCrLf & "	,ISNULL(SysConst.Language1,'') As 'FinItemLevel'"
        ' These two columns are not wrapped in ISNULL, so unlike the empty table's '' defaults
        ' they can arrive as DBNull.
        strSQL = strSQL & vbCrLf & "	,MTFinItem.FinItemCDType"
        strSQL = strSQL & vbCrLf & "	,MTFinItem.FinItemNewNameC"
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	MTFinItem Left Join SysConst"
        ' The join matches only SysConst rows in this one ConvertIdx group. If that group held two
        ' rows with the same ConstValue, the item would appear twice.
        strSQL = strSQL & vbCrLf & "	On SysConst.ConvertIdx = 7000211"
        strSQL = strSQL & vbCrLf & "	And MTFinItem.FinItemLevel = SysConst.ConstValue"
        strSQL = strSQL & vbCrLf & "Where"
        strSQL = strSQL & vbCrLf & "	("
        For i = 0 To UBound(arrFinItemNo)
            If i = 0 Then
                strSQL = strSQL & vbCrLf & "	MTFinItem.FinItemNo = '" & G_objService.SB_FormatSQLString(arrFinItemNo(i)) & "'"
            Else
                strSQL = strSQL & vbCrLf & "	Or MTFinItem.FinItemNo = '" & G_objService.SB_FormatSQLString(arrFinItemNo(i)) & "'"
            End If
        Next
        strSQL = strSQL & vbCrLf & "	)"

        dtFinItem = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        Return dtFinItem

    End Function

#Region "FUN Get FinItemNo Len"

    ''' <summary>
    ''' Gives the code length for a level: two characters per level plus two. Level 0 gives 2, level
    ''' 1 gives 4 and level 3 gives 8.
    ''' </summary>
    Private Function GET_FinItemNoLen(ByVal lFinItemLevel As Integer) As Integer

        Return (lFinItemLevel + 1) * 2

    End Function

#End Region

#Region "FUN Get FinItemNo Level"

    ''' <summary>
    ''' Inverts GET_FinItemNoLen for even lengths, so 8 gives 8/2-1 = 3. The division is
    ''' floating-point and CInt rounds halves to even, so 3 gives 0 (0.5), and 5 and 7 both give 2
    ''' (1.5 and 2.5).
    ''' </summary>
    Private Function GET_FinItemLevel(ByVal lFinItemNoLen As Integer) As Integer

        Return CInt(lFinItemNoLen / 2 - 1)

    End Function

#End Region

#End Region

#Region "FUN Return DataSet Of Subject Balance"

    ''' <summary>
    ''' Stacks opening balances (BeginFlag 1) on voucher movements (BeginFlag 0), with both reshaped
    ''' to the same seventeen columns. Callers can then group by item, currency and the Vou*
    ''' dimensions and sum debits and credits. strAttSQL_Before filters the month-close rows and
    ''' strAttSQL_Current filters the voucher rows; each is added by SB_AddSQLString after its own
    ''' Where.
    ''' </summary>
    Private Function _GETReport_BMS_DataBasic_SubjectBalance(ByVal strAttSQL_Before As String, _
                                                             ByVal strAttSQL_Current As String) As DataTable

        Dim strSQL As String = ""

        strSQL = strSQL & vbCrLf & "Select"
        ' The flag lets a caller tell opening rows from period movements once the Union has merged
        ' them.
        strSQL = strSQL & vbCrLf & "	1 As BeginFlag"
        ' In the close branch, YM is the trimmed year and month joined by '-'. The voucher branch
        ' derives YM from the voucher date instead.
        strSQL = strSQL & vbCrLf & "	,RTRIM(CloseYear) + '-' + RTRIM(CloseMonth) As YM"
        strSQL = strSQL & vbCrLf & "	,CloseFinItem As FinItemNo"
        strSQL = strSQL & vbCrLf & "    ,CloseCurrency As Currency"
        strSQL = strSQL & vbCrLf & "    ,CloseDepartment As VouDepartment"
        strSQL = strSQL & vbCrLf & "    ,CloseSession As VouSession"
        strSQL = strSQL & vbCrLf & "    ,CloseUser As VouUser"
        strSQL = strSQL & vbCrLf & "    ,CloseCostCenter As VouCostObject"
        strSQL = strSQL & vbCrLf & "    ,CloseObject As VouObject"
        strSQL = strSQL & vbCrLf & "    ,FinItemProjectType As VouProject"
        ' CloseFinItemDRType decides the side: 0 puts the opening amount in the debit columns, 1
        ' puts it in the credit columns, and any other value gives 0 on both. For example, type 1
        ' with CloseInitAmt 500 yields Local_Debit 0 and Local_Credit 500.
        strSQL = strSQL & vbCrLf & "    ,CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitOrgAmt Else 0 END AS Original_Debit"
        strSQL = strSQL & vbCrLf & "    ,CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitOrgAmt Else 0 END AS Original_Credit"
        strSQL = strSQL & vbCrLf & "    ,CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END As Local_Debit"
        strSQL = strSQL & vbCrLf & "    ,CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END AS Local_Credit"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.FinItemCDType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.DebitCreditFlag    "

        strSQL = strSQL & vbCrLf & "From"
        ' The Inner Join drops close rows whose item is missing from MTFinItem, so those balances
        ' never reach the result.
        strSQL = strSQL & vbCrLf & "	FinMonthlyCloseDetail Inner Join MTFinItem"
        strSQL = strSQL & vbCrLf & "	On FinMonthlyCloseDetail.CloseFinItem = MTFinItem.FinItemNo"
        strSQL = strSQL & vbCrLf & "Where "
        ' The always-true condition gives the Where a complete base before the caller's filter
        ' text is added.
        strSQL = strSQL & vbCrLf & "	1 = 1 "
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL_Before)

        strSQL = strSQL & vbCrLf & "	"


        ' Union All keeps duplicate rows, so two identical movement lines both count toward the
        ' sums. Columns pair up by position and take their names from the first Select, so a
        ' column added to one branch must go in the same place in the other.
        strSQL = strSQL & vbCrLf & "Union All"

        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	0 As BeginFlag"
        ' Style 120 renders the date as yyyy-mm-dd, and varchar(7) cuts that to yyyy-mm.
        strSQL = strSQL & vbCrLf & "	,CONVERT(varchar(7),FinVoucher.VoucherDate,120) As YM"

        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.FinFeeTypeNo As FinItemNo"
        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.CurrencyType As Currency"
        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouDepartmentNo As VouDepartment"
        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouSessionNo As VouSession"
        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouUserNo As VouUser"
        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouCostCenterNo As VouCostObject"
        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouObjectNo As VouObject"
        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.FinItemProjectType As VouProject"

        ' Original-currency amounts are split by CreditDebitType, as in the opening branch. Local
        ' amounts come straight from VouDebitFee and VouCreditFee without that test.
        strSQL = strSQL & vbCrLf & "	,CASE FinVoucherFee.CreditDebitType WHEN 0 THEN FinVoucherFee.FeeAmount Else 0 END AS Original_Debit"
        strSQL = strSQL & vbCrLf & "	,CASE FinVoucherFee.CreditDebitType WHEN 1 THEN FinVoucherFee.FeeAmount Else 0 END AS Original_Credit"

        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouDebitFee As Local_Debit"
        strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouCreditFee AS Local_Credit"

        strSQL = strSQL & vbCrLf & "	,MTFinItem.FinItemCDType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.DebitCreditFlag "

        strSQL = strSQL & vbCrLf & "From"
        ' A fee line reaches the result only if its voucher header exists and its FinFeeTypeNo is
        ' a known item.
        strSQL = strSQL & vbCrLf & "	FinVoucherFee INNER JOIN FinVoucher"
        strSQL = strSQL & vbCrLf & "	On FinVoucherFee.VoucherID = FinVoucher.VoucherID"
        strSQL = strSQL & vbCrLf & "	Inner Join MTFinItem"
        strSQL = strSQL & vbCrLf & "	On FinVoucherFee.FinFeeTypeNo = MTFinItem.FinItemNo"
        strSQL = strSQL & vbCrLf & "Where "
        strSQL = strSQL & vbCrLf & "	1 = 1 "
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL_Current)


        ' The returned table holds opening rows and movements together, told apart only by
        ' BeginFlag.
        Return G_objService.DB_ExecSelectSQLTable(strSQL, False)

    End Function

#End Region

End Class
