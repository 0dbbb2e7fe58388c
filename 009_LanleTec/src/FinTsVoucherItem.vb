' Keeps one row of the FinTsVoucherItem table in memory and moves it to and from the database
' through the service in G_objService, which SetService must set to a connected instance before
' any load, save or delete. The property setters edit the fields and call ChangeObjStatus, so an
' object read as STAT_OLD becomes STAT_MODIFIED on its first real change. SaveToDB reads that
' status to choose between an INSERT built by GetInsertSQL and an UPDATE built by GetUpdateSQL.
' LoadFromDB, CopyFromDB and Delete all read the row through the private LoadDataFromDB. ClearData
' resets every field, sets the status to STAT_NEW and puts -1 in the key, and the other methods
' treat a -1 key as "no row".
Imports CalvoBex
''' <summary>
''' YB05-财务凭证项目(FinTsVoucherItem)
''' </summary>
Public Class FinTsVoucherItem
    Inherits SysBaseCargo


#Region " 系统级变量定义 "
    '声明变量
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds the error text for the last failure. Failure paths append to it rather than replace
    ''' it, and ClearData does not reset it, so text from earlier failed calls stays in front of the
    ''' newest message.
    ''' </summary>
    Private strErrorMsg As String

    'Cargo的成员变量
    Private lVoucherItemID As Integer
    ''' <summary>
    ''' Each field below matches the table column of the same name. ClearData sets the integers to 0
    ''' and the strings to empty, except lVoucherMainID, which it sets to -1 as it does the key
    ''' lVoucherItemID.
    ''' </summary>
    Private lVoucherMainID As Integer
    Private lVoucherItemType As Integer
    Private lItemCacuType As Integer
    Private lItemTaxRate As Integer
    Private lItemCurrency As Integer
    Private lItemPrepayFlag As Integer
    Private lItemAccType As Integer
    Private lItemAccCdtDbtType As Integer
    Private lItemCdtDbtType As Integer
    Private lItemDisRate As Integer
    Private lItemOrderIdx As Integer
    ''' <summary>
    ''' The string fields are passed through SB_MyTrim when read and through SB_FormatSQLString,
    ''' inside single quotes, when written back into SQL text.
    ''' </summary>
    Private strItemFeeTypeScript As String
    Private strItemFeeTypeNo As String
    Private strItemFeeNote As String
    Private strSectionNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' Flags such as this one are stored as plain integers and are written into SQL unquoted.
    ''' </summary>
    Private lIsFixedValueFlag As Integer
    Private lIsNeedT3CodeFlag As Integer
    Private lAccInnerType As Integer
    Private strCostCenterNo As String
    Private strUserNo As String
    Private strRemark As String
    ''' <summary>
    ''' The six SumBy fields are integer settings that are loaded and saved like the others. No code
    ''' shown here reads them to decide anything.
    ''' </summary>
    Private lSumByDepartment As Integer
    Private lSumByCostcenter As Integer
    Private lSumBySession As Integer
    Private lSumByUser As Integer
    Private lSumByBillTo As Integer
    Private lSumByStdCurr As Integer
    Private strItemBankNo As String
    ''' <summary>
    ''' Maps to its own column, ItemACCFeeTypeNo, which is separate from ItemFeeTypeNo, so the two
    ''' can hold different values.
    ''' </summary>
    Private strItemACCFeeTypeNo As String

#End Region

    Public Sub New()
        ' Runs ClearData through SetDefaultNew, so a fresh object is STAT_NEW with key -1, and a
        ' SaveToDB on it will insert a row.
        SetDefaultNew()
    End Sub


#Region " 对象信息属性定义 "

    ''' <summary>
    ''' 设定数据库联接。
    ''' </summary>
    ''' <param name="objSvc">设定的数据库联接。</param>
    ''' <returns>如果联接有效则返回true,否则返回false。</returns>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The service is stored only when it reports a live connection. A disconnected argument
        ' returns False and leaves any previously stored G_objService in place.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 取得当前数据对象状态
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigns the status directly and bypasses ChangeObjStatus. A caller can use this to
            ' force STAT_NEW, so SaveToDB inserts, or STAT_OLD, so SaveToDB writes nothing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' 取得最后一次错误
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

#End Region


#Region "对象处理代码"

#Region "基本属性"


    ''' <summary>
    ''' 财务凭证项目ID(VoucherItemID)
    ''' </summary>
    Public Property VoucherItemID() As Integer
        Get
            Return lVoucherItemID
        End Get
        Set(ByVal Value As Integer)
            ' The key setter does not call ChangeObjStatus. Changing only the ID leaves the status
            ' as it was, but the next UPDATE still targets the new ID in its WHERE clause.
            lVoucherItemID = Value
        End Set
    End Property

    ''' <summary>
    ''' 财务凭证ID(VoucherMainID)
    ''' </summary>
    Public Property VoucherMainID() As Integer
        Get
            Return lVoucherMainID
        End Get
        Set(ByVal Value As Integer)
            ' The same pattern applies to each tracked setter below: the status changes only when
            ' the value actually differs. Assigning the current value again leaves a STAT_OLD
            ' object unmodified.
            If lVoucherMainID <> Value Then
                lVoucherMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 凭证项目类型(VoucherItemType)
    ''' </summary>
    Public Property VoucherItemType() As Integer
        Get
            Return lVoucherItemType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherItemType <> Value Then
                lVoucherItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 计算方式(ItemCacuType)
    ''' </summary>
    Public Property ItemCacuType() As Integer
        Get
            Return lItemCacuType
        End Get
        Set(ByVal Value As Integer)
            If lItemCacuType <> Value Then
                lItemCacuType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 适用的税率类型(ItemTaxRate)
    ''' </summary>
    Public Property ItemTaxRate() As Integer
        Get
            Return lItemTaxRate
        End Get
        Set(ByVal Value As Integer)
            If lItemTaxRate <> Value Then
                lItemTaxRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 费用币种(ItemCurrency)
    ''' </summary>
    Public Property ItemCurrency() As Integer
        Get
            Return lItemCurrency
        End Get
        Set(ByVal Value As Integer)
            If lItemCurrency <> Value Then
                lItemCurrency = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 是否需要客户预付(ItemPrepayFlag)
    ''' </summary>
    Public Property ItemPrepayFlag() As Integer
        Get
            Return lItemPrepayFlag
        End Get
        Set(ByVal Value As Integer)
            If lItemPrepayFlag <> Value Then
                lItemPrepayFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 核算账款类型(ItemAccType)
    ''' </summary>
    Public Property ItemAccType() As Integer
        Get
            Return lItemAccType
        End Get
        Set(ByVal Value As Integer)
            If lItemAccType <> Value Then
                lItemAccType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 核算凭证借/贷类型(ItemAccCdtDbtType)
    ''' </summary>
    Public Property ItemAccCdtDbtType() As Integer
        Get
            Return lItemAccCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lItemAccCdtDbtType <> Value Then
                lItemAccCdtDbtType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 台账符号借/贷(ItemCdtDbtType)
    ''' </summary>
    Public Property ItemCdtDbtType() As Integer
        Get
            Return lItemCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lItemCdtDbtType <> Value Then
                lItemCdtDbtType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 折扣率(ItemDisRate)
    ''' </summary>
    Public Property ItemDisRate() As Integer
        Get
            Return lItemDisRate
        End Get
        Set(ByVal Value As Integer)
            If lItemDisRate <> Value Then
                lItemDisRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 项目排序序号(ItemOrderIdx)
    ''' </summary>
    Public Property ItemOrderIdx() As Integer
        Get
            Return lItemOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lItemOrderIdx <> Value Then
                lItemOrderIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 费用类型的计算脚本(ItemFeeTypeScript)
    ''' </summary>
    Public Property ItemFeeTypeScript() As String
        Get
            Return strItemFeeTypeScript
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing the same as "". Assigning Nothing while the
            ' field holds "" is therefore not a change: the field keeps "" and the status stays as
            ' it was.
            If strItemFeeTypeScript <> Value Then
                strItemFeeTypeScript = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 费用类型编号(ItemFeeTypeNo)
    ''' </summary>
    Public Property ItemFeeTypeNo() As String
        Get
            Return strItemFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strItemFeeTypeNo <> Value Then
                strItemFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 费用说明(ItemFeeNote)
    ''' </summary>
    Public Property ItemFeeNote() As String
        Get
            Return strItemFeeNote
        End Get
        Set(ByVal Value As String)
            If strItemFeeNote <> Value Then
                strItemFeeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 段落编号(SectionNo)
    ''' </summary>
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 部门编号(DepartmentNo)
    ''' </summary>
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 是否缺省值标志(IsFixedValueFlag)
    ''' </summary>
    Public Property IsFixedValueFlag() As Integer
        Get
            Return lIsFixedValueFlag
        End Get
        Set(ByVal Value As Integer)
            If lIsFixedValueFlag <> Value Then
                lIsFixedValueFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 是否需要TS/3代码(IsNeedT3CodeFlag)
    ''' </summary>
    Public Property IsNeedT3CodeFlag() As Integer
        Get
            Return lIsNeedT3CodeFlag
        End Get
        Set(ByVal Value As Integer)
            If lIsNeedT3CodeFlag <> Value Then
                lIsNeedT3CodeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 财务内部交易种类(AccInnerType)
    ''' </summary>
    Public Property AccInnerType() As Integer
        Get
            Return lAccInnerType
        End Get
        Set(ByVal Value As Integer)
            If lAccInnerType <> Value Then
                lAccInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 成本中心(CostCenterNo)
    ''' </summary>
    Public Property CostCenterNo() As String
        Get
            Return strCostCenterNo
        End Get
        Set(ByVal Value As String)
            If strCostCenterNo <> Value Then
                strCostCenterNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 客户人员(UserNo)
    ''' </summary>
    Public Property UserNo() As String
        Get
            Return strUserNo
        End Get
        Set(ByVal Value As String)
            If strUserNo <> Value Then
                strUserNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 描述(Remark)
    ''' </summary>
    Public Property Remark() As String
        Get
            Return strRemark
        End Get
        Set(ByVal Value As String)
            If strRemark <> Value Then
                strRemark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 部门汇总(SumByDepartment)
    ''' </summary>
    Public Property SumByDepartment() As Integer
        Get
            Return lSumByDepartment
        End Get
        Set(ByVal Value As Integer)
            If lSumByDepartment <> Value Then
                lSumByDepartment = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 成本中心汇总(SumByCostcenter)
    ''' </summary>
    Public Property SumByCostcenter() As Integer
        Get
            Return lSumByCostcenter
        End Get
        Set(ByVal Value As Integer)
            If lSumByCostcenter <> Value Then
                lSumByCostcenter = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 工程汇总(SumBySession)
    ''' </summary>
    Public Property SumBySession() As Integer
        Get
            Return lSumBySession
        End Get
        Set(ByVal Value As Integer)
            If lSumBySession <> Value Then
                lSumBySession = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 客户人员汇总(SumByUser)
    ''' </summary>
    Public Property SumByUser() As Integer
        Get
            Return lSumByUser
        End Get
        Set(ByVal Value As Integer)
            If lSumByUser <> Value Then
                lSumByUser = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 客户汇总(SumByBillTo)
    ''' </summary>
    Public Property SumByBillTo() As Integer
        Get
            Return lSumByBillTo
        End Get
        Set(ByVal Value As Integer)
            If lSumByBillTo <> Value Then
                lSumByBillTo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 本币汇总(SumByStdCurr)
    ''' </summary>
    Public Property SumByStdCurr() As Integer
        Get
            Return lSumByStdCurr
        End Get
        Set(ByVal Value As Integer)
            If lSumByStdCurr <> Value Then
                lSumByStdCurr = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 银行账号(ItemBankNo)
    ''' </summary>
    Public Property ItemBankNo() As String
        Get
            Return strItemBankNo
        End Get
        Set(ByVal Value As String)
            If strItemBankNo <> Value Then
                strItemBankNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 费用类型编号(ItemACCFeeTypeNo)
    ''' </summary>
    Public Property ItemACCFeeTypeNo() As String
        Get
            Return strItemACCFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strItemACCFeeTypeNo <> Value Then
                strItemACCFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' 主关键字不能变，否则就不是新增加。 
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error from here on jumps to L1, which clears the object and returns False.
        On Error GoTo L1

        Dim bRet As Boolean

        ' A missing argument (-1) means "reload the current key". A new object still has key -1,
        ' so LoadFromDB() on it returns False here without touching the data or the error text.
        If lKey < 0 Then lKey = lVoucherItemID
        If lKey < 0 Then Return False

        bRet = False
        ' The connection check happens before any read, so a dropped connection clears the object
        ' through L1 instead of attempting a query.
        If G_objService.DB_IsConnect Then

            ' LoadDataFromDB fills every field except the key and the status. Those two are set
            ' here and at the STAT_OLD assignment below, and only after a row was found.
            If LoadDataFromDB(lKey) Then
                lVoucherItemID = lKey
                bRet = True
            Else
                ' A missing row also goes to L1. ClearData then wipes whatever the object held
                ' before, so a failed reload leaves a blank STAT_NEW object with key -1, not the
                ' old values.
                GoTo L1
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If


        ' Reached only on success. Marking the freshly read row as STAT_OLD makes a following
        ' SaveToDB a no-op until a setter changes something.
        lObjStatus = SysConst.SysObjStatusConstants.STAT_OLD
        Return bRet

L1:
        ' Clearing comes before the message is extended, so the error text survives while every
        ' data field is reset.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Uses the same key defaulting as LoadFromDB. The result is a detached copy: for example,
        ' CopyFromDB(42) loads row 42, then sets the key to -1 and the status to STAT_NEW, so the
        ' next SaveToDB inserts a second row with the same values.
        If lKey < 0 Then lKey = lVoucherItemID
        If lKey < 0 Then Return False

        ' A matching key on an unchanged object is copied without a read. The in-memory fields are
        ' taken as equal to the stored row; as on the reload path, the ID drops to -1 and the state
        ' flips to NEW. A MODIFIED object with the same key falls through to the reload below, so
        ' its unsaved edits are discarded.
        If lKey = lVoucherItemID And _
            lObjStatus = SysConst.SysObjStatusConstants.STAT_OLD Then
            lVoucherItemID = -1
            lObjStatus = SysConst.SysObjStatusConstants.STAT_NEW
            Return True
        End If

        ' Errors are handled inside LoadFromDB, so this method has no error trap of its own. On
        ' failure LoadFromDB has already cleared the object, and False is passed through.
        If LoadFromDB(lKey) Then
            ' Dropping the key is what makes SaveToDB insert rather than update. Keeping key 42
            ' with STAT_NEW would still insert, but GetInsertID would overwrite the key anyway.
            lVoucherItemID = -1
            lObjStatus = SysConst.SysObjStatusConstants.STAT_NEW
            Return True
        Else
            Return False
        End If


    End Function

    Public Function SaveToDB() As Boolean

        Dim bRet As Boolean
        ' Errors from building or running the SQL jump to L1, which adds the runtime error text
        ' and returns False without changing the status.
        On Error GoTo L1

        If G_objService.DB_IsConnect Then

            Dim strSQL As String

            ' The status decides the statement. STAT_NEW inserts, STAT_MODIFIED updates, and
            ' STAT_OLD is treated as already saved.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.STAT_NEW
                    strSQL = Me.GetInsertSQL
                    ' The key is replaced by whatever the service returns for the inserted row.
                    ' Only a positive value counts as success. On failure that value stays in the
                    ' key while the status stays STAT_NEW, so a retry inserts again.
                    lVoucherItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lVoucherItemID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.STAT_OLD
                        bRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.STAT_MODIFIED
                    strSQL = Me.GetUpdateSQL
                    ' The UPDATE writes all columns to the row whose ID is in lVoucherItemID. On
                    ' success the object returns to STAT_OLD.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.STAT_OLD
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.STAT_OLD
                    bRet = True

                ' Any other status, such as STAT_DELETE, is refused with an error instead of being
                ' written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' bRet is set to True on every branch that reaches this point.
        Return bRet

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

#Region " 哇！！删除最小单元的操作是必须有的。 "
    '对不同聚合对象进行删除操作时，这个方法需要重载或者重写。
    '聚合成员包括 Cargo及SysCollection这两个系统类。Danger
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bRet As Boolean

        If lKey < 0 Then lKey = lVoucherItemID
        ' In a one-line If, every colon-separated statement runs only when the condition holds. A
        ' negative key sets the message and returns at once.
        If lKey < 0 Then bRet = False : strErrorMsg = "请输入编号!" : Return False


        ' The row is read before anything is deleted, so a missing row returns False with this
        ' message and nothing is deleted. A successful read overwrites the in-memory fields, but
        ' not the key or the status, with the stored values for lKey.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        If G_objService.DB_IsConnect Then

            Dim strSQL As String
            ' The DELETE targets lKey, which can be a different row from the one this object holds
            ' when an explicit key is passed.
            strSQL = "Delete From FinTsVoucherItem Where VoucherItemID= " & lKey


            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Setting STAT_NEW here is followed by ClearData below, which resets the status
                ' and all fields again and leaves key -1.
                lObjStatus = SysConst.SysObjStatusConstants.STAT_NEW
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If


            bRet = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete the object is blank and reusable as a new record.
        ClearData()
        Return bRet

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False


    End Function

#End Region


    ''' <summary>
    ''' Reads the row for lKey into every field except the key and the status. Callers set those
    ''' themselves: LoadFromDB does, while Delete leaves them as they were.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0


        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From FinTsVoucherItem Where VoucherItemID= " & lKey, False)

        ' No matching row returns False without adding any error text, so callers supply their own
        ' message.
        If rsTemp.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True

            ' Integer columns go through SB_MyVal and string columns through SB_MyTrim, in
            ' declaration order. If an error stops the copy partway, the fields already copied
            ' keep their new values.
            lVoucherMainID = G_objService.SB_MyVal(rsTemp.Fields("VoucherMainID").Value)
            lVoucherItemType = G_objService.SB_MyVal(rsTemp.Fields("VoucherItemType").Value)
            lItemCacuType = G_objService.SB_MyVal(rsTemp.Fields("ItemCacuType").Value)
            lItemTaxRate = G_objService.SB_MyVal(rsTemp.Fields("ItemTaxRate").Value)
            lItemCurrency = G_objService.SB_MyVal(rsTemp.Fields("ItemCurrency").Value)
            lItemPrepayFlag = G_objService.SB_MyVal(rsTemp.Fields("ItemPrepayFlag").Value)
            lItemAccType = G_objService.SB_MyVal(rsTemp.Fields("ItemAccType").Value)
            lItemAccCdtDbtType = G_objService.SB_MyVal(rsTemp.Fields("ItemAccCdtDbtType").Value)
            lItemCdtDbtType = G_objService.SB_MyVal(rsTemp.Fields("ItemCdtDbtType").Value)
            lItemDisRate = G_objService.SB_MyVal(rsTemp.Fields("ItemDisRate").Value)
            lItemOrderIdx = G_objService.SB_MyVal(rsTemp.Fields("ItemOrderIdx").Value)
            strItemFeeTypeScript = G_objService.SB_MyTrim(rsTemp.Fields("ItemFeeTypeScript").Value)
            strItemFeeTypeNo = G_objService.SB_MyTrim(rsTemp.Fields("ItemFeeTypeNo").Value)
            strItemFeeNote = G_objService.SB_MyTrim(rsTemp.Fields("ItemFeeNote").Value)
            strSectionNo = G_objService.SB_MyTrim(rsTemp.Fields("SectionNo").Value)
            strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
            lIsFixedValueFlag = G_objService.SB_MyVal(rsTemp.Fields("IsFixedValueFlag").Value)
            lIsNeedT3CodeFlag = G_objService.SB_MyVal(rsTemp.Fields("IsNeedT3CodeFlag").Value)
            lAccInnerType = G_objService.SB_MyVal(rsTemp.Fields("AccInnerType").Value)
            strCostCenterNo = G_objService.SB_MyTrim(rsTemp.Fields("CostCenterNo").Value)
            strUserNo = G_objService.SB_MyTrim(rsTemp.Fields("UserNo").Value)
            strRemark = G_objService.SB_MyTrim(rsTemp.Fields("Remark").Value)
            lSumByDepartment = G_objService.SB_MyVal(rsTemp.Fields("SumByDepartment").Value)
            lSumByCostcenter = G_objService.SB_MyVal(rsTemp.Fields("SumByCostcenter").Value)
            lSumBySession = G_objService.SB_MyVal(rsTemp.Fields("SumBySession").Value)
            lSumByUser = G_objService.SB_MyVal(rsTemp.Fields("SumByUser").Value)
            lSumByBillTo = G_objService.SB_MyVal(rsTemp.Fields("SumByBillTo").Value)
            lSumByStdCurr = G_objService.SB_MyVal(rsTemp.Fields("SumByStdCurr").Value)
            strItemBankNo = G_objService.SB_MyTrim(rsTemp.Fields("ItemBankNo").Value)
            strItemACCFeeTypeNo = G_objService.SB_MyTrim(rsTemp.Fields("ItemACCFeeTypeNo").Value)
        End If
        ' Exit Function keeps the success path from falling through into the L0 error handler.
        Exit Function

L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' 返回修改当前对象的SQL语句。
    ''' </summary>
    Public Function GetUpdateSQL() As String

        ' Every column is written whether or not it changed. For example, lVoucherMainID = 7 and
        ' lItemDisRate = 0 give "VoucherMainID =7," and "ItemDisRate =0,", while strings appear as
        ' quoted text after SB_FormatSQLString.
        Dim strRet As String

        strRet = "Update FinTsVoucherItem Set "
        strRet += "VoucherMainID =" & lVoucherMainID & ","
        strRet += "VoucherItemType =" & lVoucherItemType & ","
        strRet += "ItemCacuType =" & lItemCacuType & ","
        strRet += "ItemTaxRate =" & lItemTaxRate & ","
        strRet += "ItemCurrency =" & lItemCurrency & ","
        strRet += "ItemPrepayFlag =" & lItemPrepayFlag & ","
        strRet += "ItemAccType =" & lItemAccType & ","
        strRet += "ItemAccCdtDbtType =" & lItemAccCdtDbtType & ","
        strRet += "ItemCdtDbtType =" & lItemCdtDbtType & ","
        strRet += "ItemDisRate =" & lItemDisRate & ","
        strRet += "ItemOrderIdx =" & lItemOrderIdx & ","
        strRet += "ItemFeeTypeScript ='" & G_objService.SB_FormatSQLString(strItemFeeTypeScript) & "',"
        strRet += "ItemFeeTypeNo ='" & G_objService.SB_FormatSQLString(strItemFeeTypeNo) & "',"
        strRet += "ItemFeeNote ='" & G_objService.SB_FormatSQLString(strItemFeeNote) & "',"
        strRet += "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strRet += "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strRet += "IsFixedValueFlag =" & lIsFixedValueFlag & ","
        strRet += "IsNeedT3CodeFlag =" & lIsNeedT3CodeFlag & ","
        strRet += "AccInnerType =" & lAccInnerType & ","
        strRet += "CostCenterNo ='" & G_objService.SB_FormatSQLString(strCostCenterNo) & "',"
        strRet += "UserNo ='" & G_objService.SB_FormatSQLString(strUserNo) & "',"
        strRet += "Remark ='" & G_objService.SB_FormatSQLString(strRemark) & "',"
        strRet += "SumByDepartment =" & lSumByDepartment & ","
        strRet += "SumByCostcenter =" & lSumByCostcenter & ","
        strRet += "SumBySession =" & lSumBySession & ","
        strRet += "SumByUser =" & lSumByUser & ","
        strRet += "SumByBillTo =" & lSumByBillTo & ","
        strRet += "SumByStdCurr =" & lSumByStdCurr & ","
        strRet += "ItemBankNo ='" & G_objService.SB_FormatSQLString(strItemBankNo) & "',"
        ' The last column has no trailing comma, so the WHERE clause can follow directly. A new
        ' column added after it must move the comma.
        strRet += "ItemACCFeeTypeNo ='" & G_objService.SB_FormatSQLString(strItemACCFeeTypeNo) & "'"

        ' The key comes from lVoucherItemID as it stands. SaveToDB calls this only for
        ' STAT_MODIFIED objects, which a successful load or insert has given a real key.
        strRet += " Where VoucherItemID =" & lVoucherItemID

        GetUpdateSQL = strRet

    End Function

    ''' <summary>
    ''' 返回插入一条新记录的SQL语句
    ''' </summary>
    Public Function GetInsertSQL() As String

        Dim strRet As String
        ' VoucherItemID is not in the column list. The database assigns it, and SaveToDB reads it
        ' back through DB_GetInsertID.
        strRet = "Insert Into FinTsVoucherItem ("
        strRet += "VoucherMainID,"
        strRet += "VoucherItemType,"
        strRet += "ItemCacuType,"
        strRet += "ItemTaxRate,"
        strRet += "ItemCurrency,"
        strRet += "ItemPrepayFlag,"
        strRet += "ItemAccType,"
        strRet += "ItemAccCdtDbtType,"
        strRet += "ItemCdtDbtType,"
        strRet += "ItemDisRate,"
        strRet += "ItemOrderIdx,"
        strRet += "ItemFeeTypeScript,"
        strRet += "ItemFeeTypeNo,"
        strRet += "ItemFeeNote,"
        strRet += "SectionNo,"
        strRet += "DepartmentNo,"
        strRet += "IsFixedValueFlag,"
        strRet += "IsNeedT3CodeFlag,"
        strRet += "AccInnerType,"
        strRet += "CostCenterNo,"
        strRet += "UserNo,"
        strRet += "Remark,"
        strRet += "SumByDepartment,"
        strRet += "SumByCostcenter,"
        strRet += "SumBySession,"
        strRet += "SumByUser,"
        strRet += "SumByBillTo,"
        strRet += "SumByStdCurr,"
        strRet += "ItemBankNo,"
        strRet += "ItemACCFeeTypeNo"
        ' The value list below must follow the column list above in the same order and count, or
        ' values land in the wrong columns.
        strRet += ") Values("

        ' Numbers are concatenated unquoted and strings are quoted. A column added to the class
        ' needs matching edits in the fields, ClearData, LoadDataFromDB, GetUpdateSQL and both
        ' lists here.
        strRet += lVoucherMainID & ","
        strRet += lVoucherItemType & ","
        strRet += lItemCacuType & ","
        strRet += lItemTaxRate & ","
        strRet += lItemCurrency & ","
        strRet += lItemPrepayFlag & ","
        strRet += lItemAccType & ","
        strRet += lItemAccCdtDbtType & ","
        strRet += lItemCdtDbtType & ","
        strRet += lItemDisRate & ","
        strRet += lItemOrderIdx & ","
        strRet += "'" & G_objService.SB_FormatSQLString(strItemFeeTypeScript) & "',"
        strRet += "'" & G_objService.SB_FormatSQLString(strItemFeeTypeNo) & "',"
        strRet += "'" & G_objService.SB_FormatSQLString(strItemFeeNote) & "',"
        strRet += "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strRet += "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strRet += lIsFixedValueFlag & ","
        strRet += lIsNeedT3CodeFlag & ","
        strRet += lAccInnerType & ","
        strRet += "'" & G_objService.SB_FormatSQLString(strCostCenterNo) & "',"
        strRet += "'" & G_objService.SB_FormatSQLString(strUserNo) & "',"
        strRet += "'" & G_objService.SB_FormatSQLString(strRemark) & "',"
        strRet += lSumByDepartment & ","
        strRet += lSumByCostcenter & ","
        strRet += lSumBySession & ","
        strRet += lSumByUser & ","
        strRet += lSumByBillTo & ","
        strRet += lSumByStdCurr & ","
        strRet += "'" & G_objService.SB_FormatSQLString(strItemBankNo) & "',"
        strRet += "'" & G_objService.SB_FormatSQLString(strItemACCFeeTypeNo) & "'"
        strRet += ")"

        GetInsertSQL = strRet
    End Function


    ''' <summary>
    ''' 清除对象数据
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resetting to STAT_NEW with key -1 is the state that LoadFromDB, CopyFromDB and Delete
        ' read as "no current row". It is also the state that makes SaveToDB insert.
        lObjStatus = SysConst.SysObjStatusConstants.STAT_NEW
        lVoucherItemID = -1
        lVoucherMainID = -1
        lVoucherItemType = 0
        lItemCacuType = 0
        lItemTaxRate = 0
        lItemCurrency = 0
        lItemPrepayFlag = 0
        lItemAccType = 0
        lItemAccCdtDbtType = 0
        lItemCdtDbtType = 0
        lItemDisRate = 0
        lItemOrderIdx = 0
        strItemFeeTypeScript = ""
        strItemFeeTypeNo = ""
        strItemFeeNote = ""
        strSectionNo = ""
        strDepartmentNo = ""
        lIsFixedValueFlag = 0
        lIsNeedT3CodeFlag = 0
        lAccInnerType = 0
        strCostCenterNo = ""
        strUserNo = ""
        strRemark = ""
        lSumByDepartment = 0
        lSumByCostcenter = 0
        lSumBySession = 0
        lSumByUser = 0
        lSumByBillTo = 0
        lSumByStdCurr = 0
        strItemBankNo = ""
        strItemACCFeeTypeNo = ""
    End Sub

    Private Sub SetDefaultNew()
        ' The constructor's only setup step is this reset to the blank STAT_NEW state.
        Me.ClearData()
    End Sub


    ''' <summary>
    ''' 改变对象装状态。在属性设置时会有所影响的。
    ''' </summary>
    Private Sub ChangeObjStatus()

        ' Only STAT_OLD moves, to STAT_MODIFIED. A STAT_NEW object stays STAT_NEW so SaveToDB
        ' still inserts it, STAT_MODIFIED stays as it is, and STAT_DELETE is not changed by edits,
        ' so SaveToDB keeps refusing it.
        Select Case lObjStatus

            Case SysConst.SysObjStatusConstants.STAT_NEW

            Case SysConst.SysObjStatusConstants.STAT_MODIFIED

            Case SysConst.SysObjStatusConstants.STAT_OLD
                lObjStatus = SysConst.SysObjStatusConstants.STAT_MODIFIED

            Case SysConst.SysObjStatusConstants.STAT_DELETE

        End Select

    End Sub

#End Region


End Class
