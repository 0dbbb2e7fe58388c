''' <summary>
''' Maps one row of the FinVoucherFee table onto an object: each column has a backing field and a
''' property, LoadDataFromDB fills the fields from a Select by VoucherFeeID, and GetInsertSQL and
''' GetUpdateSQL turn them back into SQL text. The lObjStatus field drives persistence. ClearData
''' sets NEW, a successful load sets LOAD, and any setter that really changes a value moves LOAD to
''' EDIT. SaveToDB inserts on NEW, updates on EDIT and does nothing on LOAD. SetService must first
''' be given a connected CalvoBex.SysServer, because every database method and the voucher-total
''' recheck go through G_objService. After each insert, update or delete, the affected voucher's
''' totals are rechecked through FinVoucher.CheckVoucherTotal, and the database methods report
''' failure with a False result plus text in ErrorMessage.
''' </summary>
Public Class FinVoucherFee
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Persistence state read by SaveToDB: NEW means insert, EDIT means update, LOAD means the
    ''' fields match the stored row and nothing is written; any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error paths append to this text, mostly with ErrorToString(). Only the missing-key branch of
    ''' Delete replaces it. ClearData leaves it alone, so it can still hold messages from earlier
    ''' failed calls.
    ''' </summary>
    Private strErrorMsg As String


    ''' <summary>
    ''' Primary key of the row, -1 while the object has no stored row. It is filled by LoadFromDB or
    ''' by the ID returned from the insert in SaveToDB, and GetInsertSQL never writes it.
    ''' </summary>
    Private lVoucherFeeID As Int32          '凭证费用编号
    ''' <summary>
    ''' The voucher whose totals are rechecked after every insert, update or delete of this fee;
    ''' values below 1 skip that recheck.
    ''' </summary>
    Private lVoucherID As Int32          '凭证编号
    Private dtMakingDate As Date          '制单日期
    Private strMakingPersonNo As String         '制单员编号
    Private strFeeObjectNo As String         '费用指向对象编号
    Private strFeeTypeNo As String         '费用类别编号
    ''' <summary>
    ''' Unit, UnitPrice and FeeAmount are stored independently; no code in this class derives
    ''' FeeAmount from the other two.
    ''' </summary>
    Private cUnit As Decimal          '单位数目
    Private cUnitPrice As Decimal          '单价
    Private cFeeAmount As Decimal          '金额
    Private lCreditDebitType As Int32          '借贷方向
    Private lCurrencyType As Int32          '币种
    Private strFeeNote As String         '费用备注编码
    Private strClassNo As String         '部门分类编号
    Private strDepartmentNo As String         '部门编号
    Private dtLatestDate As Date          '最新变化日期
    Private strLatestPersonNo As String         '最新经手人员编号
    Private strFinFeeTypeNo As String         '财务费用类别编号
    Private strFeeTypeName As String         '费用类别
    Private strFinFeeObjectNo As String         '财务费用对象编号
    Private strFeeOjbectName As String         '费用对象名称
    Private strRefCode As String         '参照编号
    Private lOrderBillID As Int32          '生成该费用的业务单编号
    Private lHBillID As Int32          '生成该费用的批次ID
    Private strFentryCode As String         '内部分类编码

    Private lOrderFeeID As Int32          '业务费用编号
    Private cVouFeeAmount As Decimal          '凭证费用结转金额
    Private lVouFeeOvrFlag As Int32          '凭证费用结转标志
    Private dtVouFeeOverDate As Date          '凭证费用结转日期
    Private strVouFeeOverPsnNo As String         '凭证费用结转经手人员编号
    ''' <summary>
    ''' Before each save, CheckCreditDebit zeroes the debit amount whenever this credit amount is
    ''' nonzero.
    ''' </summary>
    Private cVouCreditFee As Decimal          '贷方金额
    Private cVouDebitFee As Decimal          '借方金额
    ''' <summary>
    ''' Stored and loaded as given; no code in this class applies the rate to any amount.
    ''' </summary>
    Private cVouExchRate As Decimal          '汇率
    Private lAccOverLogID As Int32          '会计结账记录编号
    Private lVouFeeCurrType As Int32          '费用结转币种
    Private lVouSourceType As Int32          '凭证来源类型

    ''' <summary>
    ''' Every instance starts in the cleared NEW state, so a fresh object saves as an insert until
    ''' it is loaded.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Stores the server in G_objService only if its database is connected; a disconnected server
    ''' returns False and leaves any earlier service in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Lets callers force a state, for example EDIT to make SaveToDB update a row. The setter does
    ''' not check the value; an unexpected state makes SaveToDB fail.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the setters below, this one does not call ChangeObjStatus. Changing the key of a
    ''' loaded object leaves it in LOAD, so SaveToDB writes nothing; in EDIT, GetUpdateSQL targets
    ''' the new key.
    ''' </summary>
    Public Property VoucherFeeID() As Int32
        Get
            Return lVoucherFeeID
        End Get
        Set(ByVal Value As Int32)
            lVoucherFeeID = Value
        End Set
    End Property

    ''' <summary>
    ''' This setter and every one below compare first, so assigning the current value keeps the
    ''' state. A real change moves LOAD to EDIT through ChangeObjStatus, while NEW stays NEW and
    ''' still inserts.
    ''' </summary>
    Public Property VoucherID() As Int32
        Get
            Return lVoucherID
        End Get
        Set(ByVal Value As Int32)
            If lVoucherID <> Value Then
                lVoucherID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeObjectNo() As String
        Get
            Return strFeeObjectNo
        End Get
        Set(ByVal Value As String)
            If strFeeObjectNo <> Value Then
                strFeeObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTypeNo() As String
        Get
            Return strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Unit() As Decimal
        Get
            Return cUnit
        End Get
        Set(ByVal Value As Decimal)
            If cUnit <> Value Then
                cUnit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeAmount() As Decimal
        Get
            Return cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeAmount <> Value Then
                cFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CreditDebitType() As Int32
        Get
            Return lCreditDebitType
        End Get
        Set(ByVal Value As Int32)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrencyType() As Int32
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Int32)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeNote() As String
        Get
            Return strFeeNote
        End Get
        Set(ByVal Value As String)
            If strFeeNote <> Value Then
                strFeeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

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

    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinFeeTypeNo() As String
        Get
            Return strFinFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFinFeeTypeNo <> Value Then
                strFinFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTypeName() As String
        Get
            Return strFeeTypeName
        End Get
        Set(ByVal Value As String)
            If strFeeTypeName <> Value Then
                strFeeTypeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinFeeObjectNo() As String
        Get
            Return strFinFeeObjectNo
        End Get
        Set(ByVal Value As String)
            If strFinFeeObjectNo <> Value Then
                strFinFeeObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeOjbectName() As String
        Get
            Return strFeeOjbectName
        End Get
        Set(ByVal Value As String)
            If strFeeOjbectName <> Value Then
                strFeeOjbectName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RefCode() As String
        Get
            Return strRefCode
        End Get
        Set(ByVal Value As String)
            If strRefCode <> Value Then
                strRefCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Int32
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Int32)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Int32
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Int32)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FentryCode() As String
        Get
            Return strFentryCode
        End Get
        Set(ByVal Value As String)
            If strFentryCode <> Value Then
                strFentryCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderFeeID() As Int32
        Get
            Return lOrderFeeID
        End Get
        Set(ByVal Value As Int32)
            If lOrderFeeID <> Value Then
                lOrderFeeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeAmount() As Decimal
        Get
            Return cVouFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cVouFeeAmount <> Value Then
                cVouFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeOvrFlag() As Int32
        Get
            Return lVouFeeOvrFlag
        End Get
        Set(ByVal Value As Int32)
            If lVouFeeOvrFlag <> Value Then
                lVouFeeOvrFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeOverDate() As Date
        Get
            Return dtVouFeeOverDate
        End Get
        Set(ByVal Value As Date)
            If dtVouFeeOverDate <> Value Then
                dtVouFeeOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeOverPsnNo() As String
        Get
            Return strVouFeeOverPsnNo
        End Get
        Set(ByVal Value As String)
            If strVouFeeOverPsnNo <> Value Then
                strVouFeeOverPsnNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouCreditFee() As Decimal
        Get
            Return cVouCreditFee
        End Get
        Set(ByVal Value As Decimal)
            If cVouCreditFee <> Value Then
                cVouCreditFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouDebitFee() As Decimal
        Get
            Return cVouDebitFee
        End Get
        Set(ByVal Value As Decimal)
            If cVouDebitFee <> Value Then
                cVouDebitFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouExchRate() As Decimal
        Get
            Return cVouExchRate
        End Get
        Set(ByVal Value As Decimal)
            If cVouExchRate <> Value Then
                cVouExchRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccOverLogID() As Int32
        Get
            Return lAccOverLogID
        End Get
        Set(ByVal Value As Int32)
            If lAccOverLogID <> Value Then
                lAccOverLogID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeCurrType() As Int32
        Get
            Return lVouFeeCurrType
        End Get
        Set(ByVal Value As Int32)
            If lVouFeeCurrType <> Value Then
                lVouFeeCurrType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouSourceType() As Int32
        Get
            Return lVouSourceType
        End Get
        Set(ByVal Value As Int32)
            If lVouSourceType <> Value Then
                lVouSourceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '从数据库中初始化当前对象:用主键
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo ErrH
        ' A negative or omitted key falls back to the current VoucherFeeID. If that is also
        ' negative, as the -1 of a cleared object is, the function returns False at once and
        ' leaves the object untouched.
        If lKey < 0 Then
            lKey = lVoucherFeeID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the fields directly and bypasses the setters, so loading does
            ' not push the status to EDIT; the key and LOAD are set only after the row is found.
            If LoadDataFromDB(lKey) = True Then    '载入数据
                lVoucherFeeID = lKey
                LoadFromDB = True
            Else
                ' A missing row also goes to ErrH, so the object is cleared to NEW with key -1 and
                ' its previous data is lost.
                GoTo ErrH
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrH
        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_LOAD
        Exit Function
ErrH:
        ' Clearing on failure means a failed load never leaves a half-filled object in LOAD state.
        Me.ClearData()    '初始化当前对象
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '以参照的方式初始化当前对象:如果已经初始化，则忽略;初始化的主键设为无效键值(-1)
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' The key falls back as in LoadFromDB; with no usable key the result is False and nothing
        ' changes.
        If lKey < 0 Then lKey = lVoucherFeeID
        If lKey < 0 Then Exit Function

        ' The object already holds this row unchanged, so there is no reload. The key becomes -1
        ' and the status NEW, as after a reload; the insert in SaveToDB sets the new ID. An object
        ' in EDIT for the same key reloads instead and loses its edits.
        If lKey = lVoucherFeeID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_LOAD Then
            lVoucherFeeID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_NEW
            Return True
        Else
            ' Any other case reads the row afresh; a failed load leaves the object cleared by
            ' LoadFromDB and returns False.
            If LoadFromDB(lKey) = True Then
                lVoucherFeeID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_NEW
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True on success. LOAD returns True
    ''' without a database call, so a second save after one change writes only once.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrH
        Dim strSql As String
        Dim rstOld As ADODB.Recordset
        Dim lOldVouID As Int32
        SaveToDB = False
        ' Every save needs a connected service; without one the message is set, False is returned
        ' and the status stays as it was.
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_NEW
                    ' Runs before the SQL is built, so the stored credit/debit pair follows
                    ' CheckCreditDebit's rule. For example, credit 50 and debit 30 are saved as 50
                    ' and 0, and VouDebitFee also reads 0 afterwards.
                    CheckCreditDebit()
                    strSql = GetInsertSQL()
                    ' The insert SQL omits VoucherFeeID; DB_GetInsertID runs it and returns the
                    ' new key, and a result of 0 or less counts as failure.
                    lVoucherFeeID = G_objService.DB_GetInsertID(strSql, False)
                    If lVoucherFeeID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_LOAD
                        ' The recheck runs after the row exists, so the voucher totals include
                        ' this fee.
                        CheckVoucherTotal(lVoucherID)
                        SaveToDB = True
                    Else
                        ' After a failed insert, lVoucherFeeID keeps the returned value and the
                        ' status stays NEW, so a retry inserts again.
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrH
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_EDIT
                    CheckCreditDebit()
                    ' Reads the voucher ID still stored for this fee before the update, so a fee
                    ' moved to another voucher can recheck both vouchers. If the row is missing,
                    ' -1 remains and CheckVoucherTotal skips that recheck.
                    lOldVouID = -1
                    Dim cmdOld As New ADODB.Command
                    cmdOld.ActiveConnection = G_objService.DBConnection
                    cmdOld.CommandText = "Select VoucherID From FinVoucherFee Where VoucherFeeID=?"
                    cmdOld.Parameters.Append(cmdOld.CreateParameter("@VoucherFeeID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lVoucherFeeID))
                    rstOld = cmdOld.Execute()
                    If Not rstOld.EOF Then lOldVouID = G_objService.SB_MyVal(rstOld.Fields("VoucherID").Value)
                    rstOld.Close()
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_LOAD
                        CheckVoucherTotal(lVoucherID)
                        ' Example: a fee moved from voucher 10 to voucher 12 rechecks 12 and then
                        ' 10; an unchanged voucher ID is rechecked once.
                        If lOldVouID <> lVoucherID Then CheckVoucherTotal(lOldVouID)
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrH
                    End If
                ' Nothing has changed since the load or the last save, so success is returned
                ' without touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_LOAD
                    Return True
                ' NEWEDIT, DEL and any other state are rejected with an error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrH
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrH
        End If
        Exit Function
ErrH:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '从数据库中删除记录:缺省主键为对象的基础主键
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo ErrH
        Dim strSql As String
        ' A negative or omitted key falls back to the current VoucherFeeID. With neither,
        ' ErrorMessage is replaced rather than appended and False is returned.
        If lKey < 0 Then lKey = lVoucherFeeID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            ' The row is first loaded into this object, replacing its current fields, so
            ' lVoucherID holds the deleted fee's voucher for the recheck. If no such row exists,
            ' the delete is skipped and the function ends False after clearing.
            If Me.LoadFromDB(lKey) = True Then
                strSql = "Delete FinVoucherFee Where VoucherFeeID= " & CStr(lKey)
                If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                    ' The recheck runs after the delete, so the voucher's totals no longer count
                    ' this fee.
                    CheckVoucherTotal(lVoucherID)
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_NEW
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrH
                End If
                Delete = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrH
        End If
        ' Successful and not-found deletes both end with a cleared NEW object whose key is -1. A
        ' failed delete statement jumps to ErrH past this line and keeps the loaded row in LOAD
        ' state.
        Me.ClearData()
        Exit Function
ErrH:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one row by key into the fields. It returns False when no row matches, without touching
    ''' any field, and True once the row is found; LoadFromDB then sets the key and status.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Int32) As Boolean
        On Error GoTo ErrH
        Dim rstTemp As ADODB.Recordset
        rstTemp = G_objService.DB_ExecSelectSQL("Select * From FinVoucherFee Where VoucherFeeID = " & CStr(lKey), False)
        ' EOF means no row has this key; the recordset is closed before returning.
        If rstTemp.EOF Then
            LoadDataFromDB = False
            rstTemp.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        ' Each column passes through SB_MyVal, DB_MyDate or SB_MyTrim according to the field's
        ' type. These column names must match those in GetInsertSQL and GetUpdateSQL.
        lVoucherID = G_objService.SB_MyVal(rstTemp.Fields("VoucherID").Value)
        dtMakingDate = G_objService.DB_MyDate(rstTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rstTemp.Fields("MakingPersonNo").Value)
        strFeeObjectNo = G_objService.SB_MyTrim(rstTemp.Fields("FeeObjectNo").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(rstTemp.Fields("FeeTypeNo").Value)
        cUnit = G_objService.SB_MyVal(rstTemp.Fields("Unit").Value)
        cUnitPrice = G_objService.SB_MyVal(rstTemp.Fields("UnitPrice").Value)
        cFeeAmount = G_objService.SB_MyVal(rstTemp.Fields("FeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(rstTemp.Fields("CreditDebitType").Value)
        lCurrencyType = G_objService.SB_MyVal(rstTemp.Fields("CurrencyType").Value)
        strFeeNote = G_objService.SB_MyTrim(rstTemp.Fields("FeeNote").Value)
        strClassNo = G_objService.SB_MyTrim(rstTemp.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rstTemp.Fields("DepartmentNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rstTemp.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rstTemp.Fields("LatestPersonNo").Value)
        strFinFeeTypeNo = G_objService.SB_MyTrim(rstTemp.Fields("FinFeeTypeNo").Value)
        strFeeTypeName = G_objService.SB_MyTrim(rstTemp.Fields("FeeTypeName").Value)
        strFinFeeObjectNo = G_objService.SB_MyTrim(rstTemp.Fields("FinFeeObjectNo").Value)
        strFeeOjbectName = G_objService.SB_MyTrim(rstTemp.Fields("FeeOjbectName").Value)
        strRefCode = G_objService.SB_MyTrim(rstTemp.Fields("RefCode").Value)
        lOrderBillID = G_objService.SB_MyVal(rstTemp.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rstTemp.Fields("HBillID").Value)
        strFentryCode = G_objService.SB_MyTrim(rstTemp.Fields("FentryCode").Value)
        lOrderFeeID = G_objService.SB_MyVal(rstTemp.Fields("OrderFeeID").Value)
        cVouFeeAmount = G_objService.SB_MyVal(rstTemp.Fields("VouFeeAmount").Value)
        lVouFeeOvrFlag = G_objService.SB_MyVal(rstTemp.Fields("VouFeeOvrFlag").Value)
        dtVouFeeOverDate = G_objService.DB_MyDate(rstTemp.Fields("VouFeeOverDate").Value)
        strVouFeeOverPsnNo = G_objService.SB_MyTrim(rstTemp.Fields("VouFeeOverPsnNo").Value)
        cVouCreditFee = G_objService.SB_MyVal(rstTemp.Fields("VouCreditFee").Value)
        cVouDebitFee = G_objService.SB_MyVal(rstTemp.Fields("VouDebitFee").Value)
        cVouExchRate = G_objService.SB_MyVal(rstTemp.Fields("VouExchRate").Value)
        lAccOverLogID = G_objService.SB_MyVal(rstTemp.Fields("AccOverLogID").Value)
        lVouFeeCurrType = G_objService.SB_MyVal(rstTemp.Fields("VouFeeCurrType").Value)
        lVouSourceType = G_objService.SB_MyVal(rstTemp.Fields("VouSourceType").Value)
        rstTemp.Close()
        Exit Function

ErrH:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is still open, so an error in the Select
        ' itself does not raise a second error here.
        If Not rstTemp Is Nothing AndAlso rstTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rstTemp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one Update statement that rewrites all 34 non-key columns of the row named by
    ''' lVoucherFeeID, so every field is written even if unchanged. Dates are quoted in yyyy-MM-dd
    ''' HH:mm:ss form, strings pass through SB_FormatSQLString inside single quotes, and numbers are
    ''' written with CStr.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update FinVoucherFee Set "
        strSql = strSql & "VoucherID=" & CStr(lVoucherID) & ","
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strSql = strSql & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSql = strSql & "Unit=" & CStr(cUnit) & ","
        strSql = strSql & "UnitPrice=" & CStr(cUnitPrice) & ","
        strSql = strSql & "FeeAmount=" & CStr(cFeeAmount) & ","
        strSql = strSql & "CreditDebitType=" & CStr(lCreditDebitType) & ","
        strSql = strSql & "CurrencyType=" & CStr(lCurrencyType) & ","
        strSql = strSql & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSql = strSql & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSql = strSql & "FinFeeTypeNo='" & G_objService.SB_FormatSQLString(strFinFeeTypeNo) & "',"
        strSql = strSql & "FeeTypeName='" & G_objService.SB_FormatSQLString(strFeeTypeName) & "',"
        strSql = strSql & "FinFeeObjectNo='" & G_objService.SB_FormatSQLString(strFinFeeObjectNo) & "',"
        strSql = strSql & "FeeOjbectName='" & G_objService.SB_FormatSQLString(strFeeOjbectName) & "',"
        strSql = strSql & "RefCode='" & G_objService.SB_FormatSQLString(strRefCode) & "',"
        strSql = strSql & "OrderBillID=" & CStr(lOrderBillID) & ","
        strSql = strSql & "HBillID=" & CStr(lHBillID) & ","
        strSql = strSql & "FentryCode='" & G_objService.SB_FormatSQLString(strFentryCode) & "',"
        strSql = strSql & "OrderFeeID=" & CStr(lOrderFeeID) & ","
        strSql = strSql & "VouFeeAmount=" & CStr(cVouFeeAmount) & ","
        strSql = strSql & "VouFeeOvrFlag=" & CStr(lVouFeeOvrFlag) & ","
        strSql = strSql & "VouFeeOverDate='" & Format(dtVouFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "VouFeeOverPsnNo='" & G_objService.SB_FormatSQLString(strVouFeeOverPsnNo) & "',"
        strSql = strSql & "VouCreditFee=" & CStr(cVouCreditFee) & ","
        strSql = strSql & "VouDebitFee=" & CStr(cVouDebitFee) & ","
        strSql = strSql & "VouExchRate=" & CStr(cVouExchRate) & ","
        strSql = strSql & "AccOverLogID=" & CStr(lAccOverLogID) & ","
        strSql = strSql & "VouFeeCurrType=" & CStr(lVouFeeCurrType) & ","
        strSql = strSql & "VouSourceType=" & CStr(lVouSourceType) & ""
        ' The key appears only in the Where clause; VoucherFeeID itself is never updated.
        strSql = strSql & " Where VoucherFeeID=" & CStr(lVoucherFeeID)
        Return strSql
    End Function

    ''' <summary>
    ''' Lists the same 34 columns as GetUpdateSQL, then the values in the same order. A new field
    ''' must go into both lists at the same position, and also into LoadDataFromDB, ClearData and
    ''' the field and property declarations.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql As String
        strSql = "Insert Into FinVoucherFee ("
        strSql = strSql & "VoucherID,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "FeeObjectNo,"
        strSql = strSql & "FeeTypeNo,"
        strSql = strSql & "Unit,"
        strSql = strSql & "UnitPrice,"
        strSql = strSql & "FeeAmount,"
        strSql = strSql & "CreditDebitType,"
        strSql = strSql & "CurrencyType,"
        strSql = strSql & "FeeNote,"
        strSql = strSql & "ClassNo,"
        strSql = strSql & "DepartmentNo,"
        strSql = strSql & "LatestDate,"
        strSql = strSql & "LatestPersonNo,"
        strSql = strSql & "FinFeeTypeNo,"
        strSql = strSql & "FeeTypeName,"
        strSql = strSql & "FinFeeObjectNo,"
        strSql = strSql & "FeeOjbectName,"
        strSql = strSql & "RefCode,"
        strSql = strSql & "OrderBillID,"
        strSql = strSql & "HBillID,"
        strSql = strSql & "FentryCode,"
        strSql = strSql & "OrderFeeID,"
        strSql = strSql & "VouFeeAmount,"
        strSql = strSql & "VouFeeOvrFlag,"
        strSql = strSql & "VouFeeOverDate,"
        strSql = strSql & "VouFeeOverPsnNo,"
        strSql = strSql & "VouCreditFee,"
        strSql = strSql & "VouDebitFee,"
        strSql = strSql & "VouExchRate,"
        strSql = strSql & "AccOverLogID,"
        strSql = strSql & "VouFeeCurrType,"
        strSql = strSql & "VouSourceType"
        strSql = strSql & ") Values("
        strSql = strSql & CStr(lVoucherID) & ","
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSql = strSql & CStr(cUnit) & ","
        strSql = strSql & CStr(cUnitPrice) & ","
        strSql = strSql & CStr(cFeeAmount) & ","
        strSql = strSql & CStr(lCreditDebitType) & ","
        strSql = strSql & CStr(lCurrencyType) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFinFeeTypeNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFeeTypeName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFinFeeObjectNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFeeOjbectName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRefCode) & "',"
        strSql = strSql & CStr(lOrderBillID) & ","
        strSql = strSql & CStr(lHBillID) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFentryCode) & "',"
        strSql = strSql & CStr(lOrderFeeID) & ","
        strSql = strSql & CStr(cVouFeeAmount) & ","
        strSql = strSql & CStr(lVouFeeOvrFlag) & ","
        strSql = strSql & "'" & Format(dtVouFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strVouFeeOverPsnNo) & "',"
        strSql = strSql & CStr(cVouCreditFee) & ","
        strSql = strSql & CStr(cVouDebitFee) & ","
        strSql = strSql & CStr(cVouExchRate) & ","
        strSql = strSql & CStr(lAccOverLogID) & ","
        strSql = strSql & CStr(lVouFeeCurrType) & ","
        strSql = strSql & CStr(lVouSourceType) & ""
        strSql = strSql & ")"
        Return strSql
    End Function

    ''' <summary>
    ''' Resets every field to its empty default and the status to NEW. IDs become -1, so LoadFromDB,
    ''' Delete and CheckVoucherTotal treat them as absent; dates become 1900-01-01, strings become
    ''' empty, and amounts and codes become 0. ErrorMessage is not reset.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_NEW
        lVoucherFeeID = -1          '凭证费用编号
        lVoucherID = -1          '凭证编号
        dtMakingDate = CDate("1900-01-01")          '制单日期
        strMakingPersonNo = ""         '制单员编号
        strFeeObjectNo = ""         '费用指向对象编号
        strFeeTypeNo = ""         '费用类别编号
        cUnit = 0.0R          '单位数目
        cUnitPrice = 0.0R          '单价
        cFeeAmount = 0.0R          '金额
        lCreditDebitType = 0          '借贷方向
        lCurrencyType = 0          '币种
        strFeeNote = ""         '费用备注编码
        strClassNo = ""         '部门分类编号
        strDepartmentNo = ""         '部门编号
        dtLatestDate = CDate("1900-01-01")          '最新变化日期
        strLatestPersonNo = ""         '最新经手人员编号
        strFinFeeTypeNo = ""         '财务费用类别编号
        strFeeTypeName = ""         '费用类别
        strFinFeeObjectNo = ""         '财务费用对象编号
        strFeeOjbectName = ""         '费用对象名称
        strRefCode = ""         '参照编号
        lOrderBillID = -1          '生成该费用的业务单编号
        lHBillID = -1          '生成该费用的批次ID
        strFentryCode = ""         '内部分类编码

        lOrderFeeID = -1          '业务费用编号
        cVouFeeAmount = 0.0R          '凭证费用结转金额
        lVouFeeOvrFlag = 0          '凭证费用结转标志
        dtVouFeeOverDate = CDate("1900-01-01")          '凭证费用结转日期
        strVouFeeOverPsnNo = ""         '凭证费用结转经手人员编号
        cVouCreditFee = 0.0R          '贷方金额
        cVouDebitFee = 0.0R          '借方金额
        cVouExchRate = 0.0R          '汇率
        lAccOverLogID = -1          '会计结账记录编号
        lVouFeeCurrType = 0          '费用结转币种
        lVouSourceType = 0          '凭证来源类型
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only LOAD moves to EDIT. NEW and NEWEDIT stay as they are, so an unsaved object still
    ''' inserts, and EDIT and DEL are left untouched.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_NEWEDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_LOAD
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.WS_STAT_DEL
        End Select

    End Sub
    ''' <summary>
    ''' Credit takes precedence: a nonzero VouCreditFee zeroes VouDebitFee, so credit 50 and debit
    ''' 30 become 50 and 0. With credit 0 the debit is kept, so 0 and 30 stay 0 and 30. The field is
    ''' written directly, so the status does not change.
    ''' </summary>
    Private Sub CheckCreditDebit()
        If cVouCreditFee <> 0 Then
            cVouDebitFee = 0
        End If
    End Sub
    ''' <summary>
    ''' IDs below 1 are skipped, such as the -1 of a cleared object or of an old voucher that was
    ''' not found. Otherwise a new FinVoucher that shares this object's service performs the recheck
    ''' for that voucher ID.
    ''' </summary>
    Private Sub CheckVoucherTotal(ByVal lVouID As Int32)
        If lVouID < 1 Then Exit Sub
        Dim objVoucher As New FinVoucher
        objVoucher.SetService(G_objService)
        objVoucher.CheckVoucherTotal(lVouID)


    End Sub
End Class
