' Maps one row of the SysAccOverLog table to a runtime object and keeps the two in step. A caller
' first binds a connected server with SetService, then loads, copies, edits, saves or deletes.
' Each property setter that receives a different value moves a loaded object from sbNormal to
' sbChanged, and SaveToDB reads that status to choose an INSERT, an UPDATE or no write at all.
' Before writing, the exchange-difference fields are recomputed from the linked voucher's date and
' default rates. After any insert, update or delete, the totals of every affected voucher and
' account are rechecked. OverLog works apart from the object's fields and stamps the posting flags
' of a row directly in the table.
Imports CalvoBex
Imports ADODB
''' <summary>
''' Every database method goes through G_objService, so SetService must return True before any load,
''' save, delete or OverLog call.
''' </summary>
Public Class SysAccOverLog
    Inherits SysBaseCargo

    '对象状态
    Private lObjStatus              As SysConst.SysObjStatusConstants
    '错误消息
    Private strErrorMsg             As String
    '联结当前记录
    Private lAccOverLogID           As Int32   '销账ID:标识
    ''' <summary>
    ''' Holds -1 after ClearData; CheckAccount and CheckExchRate only act on values above zero, so
    ''' -1 turns those follow-up steps off.
    ''' </summary>
    Private lAccountID              As Int32   '账目ID
    ''' <summary>
    ''' Holds -1 after ClearData; CheckVoucher, CheckExchRateNew and CheckExchRateEdit only act when
    ''' this is above zero.
    ''' </summary>
    Private lVoucherID              As Int32   '收据ID
    Private lAccOverType            As Int32   '销账类型:0正常销账1冲正
    Private dtMakingDate            As DateTime   '销账日期
    Private strMakingPersonNo       As String   '操作人
    Private cOverFee                As Decimal   '销账金额
    Private lOverCurrType           As Int32   '销账币种
    Private lOverPayType            As Int32   '销账的付款方式
    Private strOverInvoCode         As String   '销账的发票号
    Private strOverCallCode         As String   '销账的行话号
    Private strOverCheckCode        As String   '销账的支票号
    Private strOverSubAccCode       As String   '销账的次属帐号
    Private strOverNote             As String   '销账备注
    Private lLogOverFlag            As Int32   '销账标识：0已登帐1未登帐
    Private dtLogOverDate           As DateTime   '销账登帐日期
    Private strLogOverPersonNo      As String   '销账登帐编号
    Private lLogBackFlag            As Int32   '回登标识：0已回登1未回登
    Private dtLogBackDate           As DateTime   '登帐日期
    Private strLogBackPersonNo      As String   '回登登帐编号
    Private strBankNo               As String   '银行帐号
    Private dtOPOverDate            As DateTime   '出纳销账日期
    Private cPayAmount              As Decimal   '实收金额
    Private lPayCurrencyType        As Int32   '实收币种
    Private strErrorNote            As String   '差错说明
    ''' <summary>
    ''' Written only by CheckExchRateEdit, as PayAmount divided by OverFee and rounded to four
    ''' places; otherwise it is only carried through loading and saving.
    ''' </summary>
    Private cOverExchRate           As Decimal   '销账汇率:作废
    ''' <summary>
    ''' Set only when a new row is inserted, from the default rate of OverCurrType on the linked
    ''' voucher's date; edits leave it as loaded.
    ''' </summary>
    Private cInitExchRate           As Decimal   '销账时的原始公司汇率
    ''' <summary>
    ''' Computed as the pay amount converted at its currency's rate minus the fee converted at its
    ''' currency's rate, both at the voucher date.
    ''' </summary>
    Private cExchAmount             As Decimal   '销帐汇兑差异（收据本位币）
    ''' <summary>
    ''' Never computed in this class; it is only read from the row, written back, and reset to zero
    ''' by ClearData.
    ''' </summary>
    Private cFinAmount              As Decimal   '实际销帐收入


    '初始化配置
    Public Sub New()
        ' Runs ClearData, so a fresh object starts as sbNew with every ID at -1, and its first
        ' SaveToDB is an insert.
        Call SetDefaultNew()
    End Sub
    '设置服务器对象
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' Only a connected service is accepted; on False the previously bound service, if any,
        ' stays in place.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    '属性设置器：ObjStatus:对象状态，运行中产生(r)
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Writing the status directly bypasses ChangeObjStatus, so a caller can force
            ' sbChanged to make SaveToDB run an update, or set sbNormal to make it skip writing.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    '属性设置器：错误消息，运行中产生(r)
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '属性设置器：销账ID，标识
    Public Property AccOverLogID() As Int32
        Get
            ' The setter below only stores the key and does not call ChangeObjStatus, so pointing
            ' the object at another row marks nothing as changed; LoadFromDB must follow to bring
            ' in that row's data.
            AccOverLogID = lAccOverLogID
        End Get
        Set(ByVal Value As Int32)
            '设置联结到数据库的参数
            lAccOverLogID = Value
            '在运行时对象联结在已存在的数据库纪录恒为初始状态
        End Set
    End Property

    '属性设置器：账目ID
    Public Property AccountID() As Int32
        Get
            AccountID = lAccountID
        End Get
        Set(ByVal Value As Int32)
            ' The equality guard means writing the same value back leaves an sbNormal object
            ' untouched, so SaveToDB then does no update; every setter below follows this pattern.
            If lAccountID = Value Then Exit Property
            lAccountID = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：收据ID
    Public Property VoucherID() As Int32
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal Value As Int32)
            If lVoucherID = Value Then Exit Property
            lVoucherID = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账类型:0正常销账1冲正
    Public Property AccOverType() As Int32
        Get
            AccOverType = lAccOverType
        End Get
        Set(ByVal Value As Int32)
            If lAccOverType = Value Then Exit Property
            lAccOverType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账日期
    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime equality compares ticks, so a value that differs only in seconds still
            ' counts as a change.
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：操作人
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string equality treats Nothing and an empty string as equal, so changing one to
            ' the other does not mark the object changed.
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账金额
    Public Property OverFee() As Decimal
        Get
            OverFee = cOverFee
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores scale, so 1.5 and 1.50 count as the same value and leave
            ' the status alone.
            If cOverFee = Value Then Exit Property
            cOverFee = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账币种
    Public Property OverCurrType() As Int32
        Get
            OverCurrType = lOverCurrType
        End Get
        Set(ByVal Value As Int32)
            If lOverCurrType = Value Then Exit Property
            lOverCurrType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账的付款方式
    Public Property OverPayType() As Int32
        Get
            OverPayType = lOverPayType
        End Get
        Set(ByVal Value As Int32)
            If lOverPayType = Value Then Exit Property
            lOverPayType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账的发票号
    Public Property OverInvoCode() As String
        Get
            OverInvoCode = strOverInvoCode
        End Get
        Set(ByVal Value As String)
            If strOverInvoCode = Value Then Exit Property
            strOverInvoCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账的行话号
    Public Property OverCallCode() As String
        Get
            OverCallCode = strOverCallCode
        End Get
        Set(ByVal Value As String)
            If strOverCallCode = Value Then Exit Property
            strOverCallCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账的支票号
    Public Property OverCheckCode() As String
        Get
            OverCheckCode = strOverCheckCode
        End Get
        Set(ByVal Value As String)
            If strOverCheckCode = Value Then Exit Property
            strOverCheckCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账的次属帐号
    Public Property OverSubAccCode() As String
        Get
            OverSubAccCode = strOverSubAccCode
        End Get
        Set(ByVal Value As String)
            If strOverSubAccCode = Value Then Exit Property
            strOverSubAccCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账备注
    Public Property OverNote() As String
        Get
            OverNote = strOverNote
        End Get
        Set(ByVal Value As String)
            If strOverNote = Value Then Exit Property
            strOverNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账标识：0已登帐1未登帐
    Public Property LogOverFlag() As Int32
        Get
            LogOverFlag = lLogOverFlag
        End Get
        Set(ByVal Value As Int32)
            If lLogOverFlag = Value Then Exit Property
            lLogOverFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账登帐日期
    Public Property LogOverDate() As DateTime
        Get
            LogOverDate = dtLogOverDate
        End Get
        Set(ByVal Value As DateTime)
            If dtLogOverDate = Value Then Exit Property
            dtLogOverDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账登帐编号
    Public Property LogOverPersonNo() As String
        Get
            LogOverPersonNo = strLogOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strLogOverPersonNo = Value Then Exit Property
            strLogOverPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：回登标识：0已回登1未回登
    Public Property LogBackFlag() As Int32
        Get
            LogBackFlag = lLogBackFlag
        End Get
        Set(ByVal Value As Int32)
            If lLogBackFlag = Value Then Exit Property
            lLogBackFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：登帐日期
    Public Property LogBackDate() As DateTime
        Get
            LogBackDate = dtLogBackDate
        End Get
        Set(ByVal Value As DateTime)
            If dtLogBackDate = Value Then Exit Property
            dtLogBackDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：回登登帐编号
    Public Property LogBackPersonNo() As String
        Get
            LogBackPersonNo = strLogBackPersonNo
        End Get
        Set(ByVal Value As String)
            If strLogBackPersonNo = Value Then Exit Property
            strLogBackPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：银行帐号
    Public Property BankNo() As String
        Get
            BankNo = strBankNo
        End Get
        Set(ByVal Value As String)
            If strBankNo = Value Then Exit Property
            strBankNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：出纳销账日期
    Public Property OPOverDate() As DateTime
        Get
            OPOverDate = dtOPOverDate
        End Get
        Set(ByVal Value As DateTime)
            If dtOPOverDate = Value Then Exit Property
            dtOPOverDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：实收金额
    Public Property PayAmount() As Decimal
        Get
            PayAmount = cPayAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPayAmount = Value Then Exit Property
            cPayAmount = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：实收币种
    Public Property PayCurrencyType() As Int32
        Get
            PayCurrencyType = lPayCurrencyType
        End Get
        Set(ByVal Value As Int32)
            If lPayCurrencyType = Value Then Exit Property
            lPayCurrencyType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：差错说明
    Public Property ErrorNote() As String
        Get
            ErrorNote = strErrorNote
        End Get
        Set(ByVal Value As String)
            If strErrorNote = Value Then Exit Property
            strErrorNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：销账汇率:作废
    Public Property OverExchRate() As Decimal
        Get
            OverExchRate = cOverExchRate
        End Get
        Set(ByVal Value As Decimal)
            If cOverExchRate = Value Then Exit Property
            cOverExchRate = Value
            Call ChangeObjStatus()
        End Set
    End Property
    '属性设置器：销账时的原始公司汇率
    Public Property InitExchRate() As Decimal
        Get
            InitExchRate = cInitExchRate
        End Get
        Set(ByVal value As Decimal)
            If cInitExchRate = value Then Exit Property
            cInitExchRate = value
            Call ChangeObjStatus()
        End Set
    End Property
    '属性设置器：销账汇兑差异（收据本位币）
    Public Property ExchAmount() As Decimal
        Get
            ExchAmount = cExchAmount
        End Get
        Set(ByVal Value As Decimal)
            If cExchAmount = Value Then Exit Property
            cExchAmount = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '属性设置器：实际销帐收入
    Public Property FinAmount() As Decimal
        Get
            FinAmount = cFinAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFinAmount = Value Then Exit Property
            cFinAmount = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '功能：根据数据ID调出数库存储的对象到运行时对象。
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' Any runtime error from here on jumps to L1, which wipes the object and returns False.
        On Error GoTo L1
        ' The default argument of -1 means "reload the current row"; if the object has no key
        ' either, the function returns False before touching data or the message.
        If lKey < 0 Then lKey = lAccOverLogID
        If lKey < 0 Then LoadFromDB = False : Exit Function
        LoadFromDB = False
        ' A database connection is required; without one, the message is set and the object is
        ' cleared through L1.
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                ' The key is adopted only after the row was actually found, so a failed lookup
                ' never leaves the object pointing at a missing row with old data.
                lAccOverLogID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The fields now match the stored row, so later setter changes will flip the status to
        ' sbChanged.
        lObjStatus = SysConst.SysObjStatusConstants.sbNormal
        Exit Function
L1:
        ' A failed load clears all fields and resets the status to sbNew, so the object does not
        ' keep the data it held before the call.
        ClearData(False)
        ' The text is appended to the existing message rather than replacing it, so messages from
        ' several failed calls pile up in ErrorMessage.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '功能：备份数据库存储的对象到当前对象。
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' Turns a stored row into a template for a new one: the fields are kept, the key becomes
        ' -1 and the status becomes sbNew, so the next SaveToDB inserts a copy.
        If lKey < 0 Then lKey = lAccOverLogID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lAccOverLogID And lObjStatus = SysConst.SysObjStatusConstants.sbNormal Then
            lAccOverLogID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sbNew
            CopyFromDB = True
        Else
            ' In every other case, including a changed object with the same key, the row is
            ' re-read, so unsaved edits are discarded; a failed read leaves the object cleared by
            ' LoadFromDB.
            If LoadFromDB(lKey) Then
                lAccOverLogID = -1
                lObjStatus = SysConst.SysObjStatusConstants.sbNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    '功能：保存对象到数据库，如果对象是新的则加入一个新的记录
    Public Function SaveToDB() As Boolean
        ' Unlike LoadFromDB, the error path here does not clear the object, so a failed save keeps
        ' the caller's edits for a retry.
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            Dim strSQL      As String
            ' The status decides the write: sbNew inserts, sbChanged updates, sbNormal writes
            ' nothing, and any other status such as sbDeleted fails.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.sbNew
                    ' Runs before the SQL is built so that the recomputed pay currency, pay
                    ' amount, initial rate and exchange difference go into the inserted row.
                    CheckExchRateNew()
                    strSQL = GetInsertSQL()
                    ' The insert omits AccOverLogID, so the key comes back from the database; only
                    ' a value above zero counts as success.
                    lAccOverLogID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAccOverLogID > 0 Then
                        ' The row must exist before the voucher and account totals are rechecked,
                        ' so that the new amount is included in them.
                        CheckVoucher(lVoucherID)
                        CheckAccount(lAccountID)
                        lObjStatus = SysConst.SysObjStatusConstants.sbNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.sbChanged
                    ' Recomputes the exchange fields from the current amounts before the update
                    ' SQL captures them.
                    CheckExchRateEdit()
                    ' The stored voucher and account are read before the update, so a moved entry
                    ' also rechecks the totals it leaves.
                    Dim lOldVouID As Int32 = -1
                    Dim lOldAccID As Int32 = -1
                    ' A parameterised command reads the old IDs; if no row matches, both stay -1
                    ' and the old-side checks below are skipped by the >0 guards.
                    Dim cmdOld As New ADODB.Command
                    cmdOld.ActiveConnection = G_objService.DBConnection
                    cmdOld.CommandText = "Select VoucherID,AccountID From SysAccOverLog Where AccOverLogID=?"
                    cmdOld.Parameters.Append(cmdOld.CreateParameter("@AccOverLogID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lAccOverLogID))
                    Dim rsOld As ADODB.Recordset = cmdOld.Execute()
                    If Not rsOld.EOF Then
                        lOldVouID = G_objService.SB_MyVal(rsOld.Fields("VoucherID").Value)
                        lOldAccID = G_objService.SB_MyVal(rsOld.Fields("AccountID").Value)
                    End If
                    rsOld.Close()
                    strSQL = GetUpdateSQL()
                    ' The new voucher and account are always rechecked; the old ones are rechecked
                    ' only when the entry moved.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        CheckVoucher(lVoucherID)
                        CheckAccount(lAccountID)
                        ' For example, moving the entry from voucher 5 to voucher 8 first rechecks
                        ' 8 and then 5, so both totals reflect the move.
                        If lOldVouID <> lVoucherID Then CheckVoucher(lOldVouID)
                        If lOldAccID <> lAccountID Then CheckAccount(lOldAccID)
                        lObjStatus = SysConst.SysObjStatusConstants.sbNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged object counts as saved without any database call.
                Case SysConst.SysObjStatusConstants.sbNormal
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '功能：删除数库中记录。
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        ' Errors jump to L1, which keeps the object's fields and returns False.
        On Error GoTo L1
        If lKey < 0 Then lKey = lAccOverLogID
        ' With neither an argument nor a loaded key there is nothing to delete, so the call fails
        ' with a prompt message.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            ' The row is loaded first so that the voucher, account, fee and currency used after
            ' the delete are the stored values; its result is not checked, and if the row is
            ' missing the IDs become -1 and the follow-up checks are skipped.
            LoadFromDB(lKey)
            Dim strSQL As String
            ' lKey is an Int32, so the concatenated text holds only digits and an optional sign.
            strSQL = "Delete From SysAccOverLog Where AccOverLogID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Totals are rechecked after the row is gone, so the deleted amount drops out of
                ' them.
                CheckVoucher(lVoucherID)
                CheckAccount(lAccountID)
                ' A log line is written for the account through GetAccLogSQL, with the code 102
                ' and a text that includes the deleted fee and its currency text from
                ' DB_ConstConvert.
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lAccountID, 102, "删除销账明细记录（取消销账）!" & cOverFee & G_objService.DB_ConstConvert(True, 41, lOverCurrType), "", "", "", "", 0D, 0, "", ""), False)
                lObjStatus = SysConst.SysObjStatusConstants.sbNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete the object is reset to a blank sbNew state with key -1.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '从数据表中取纪录到对象：要求对象数据表字段与对象成员名相同
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        ' On any error, L0 appends the message, closes an open recordset and returns False; the
        ' caller then clears the object.
        On Error GoTo L0
        Dim rsTmp As ADODB.Recordset

        ' The key is an Int32, so the concatenated SQL holds only the digits of that number.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From SysAccOverLog Where AccOverLogID = " & lKey, False)
        ' When no row matches, False is returned and the existing fields are left untouched;
        ' LoadFromDB then does the clearing.
        If rsTmp.EOF Then
            rsTmp.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True
        ' Columns are read by name; numbers pass through SB_MyVal, dates through DB_MyDate and
        ' text through SB_MyTrim, and a missing column raises an error that lands in L0.
        lAccountID = G_objService.SB_MyVal(rsTmp.Fields("AccountID").Value)   '账目ID
        lVoucherID = G_objService.SB_MyVal(rsTmp.Fields("VoucherID").Value)   '收据ID
        lAccOverType = G_objService.SB_MyVal(rsTmp.Fields("AccOverType").Value)   '销账类型:0正常销账1冲正
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)   '销账日期
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)   '操作人
        cOverFee = G_objService.SB_MyVal(rsTmp.Fields("OverFee").Value)   '销账金额
        lOverCurrType = G_objService.SB_MyVal(rsTmp.Fields("OverCurrType").Value)   '销账币种
        lOverPayType = G_objService.SB_MyVal(rsTmp.Fields("OverPayType").Value)   '销账的付款方式
        strOverInvoCode = G_objService.SB_MyTrim(rsTmp.Fields("OverInvoCode").Value)   '销账的发票号
        strOverCallCode = G_objService.SB_MyTrim(rsTmp.Fields("OverCallCode").Value)   '销账的行话号
        strOverCheckCode = G_objService.SB_MyTrim(rsTmp.Fields("OverCheckCode").Value)   '销账的支票号
        strOverSubAccCode = G_objService.SB_MyTrim(rsTmp.Fields("OverSubAccCode").Value)   '销账的次属帐号
        strOverNote = G_objService.SB_MyTrim(rsTmp.Fields("OverNote").Value)   '销账备注
        lLogOverFlag = G_objService.SB_MyVal(rsTmp.Fields("LogOverFlag").Value)   '销账标识：0已登帐1未登帐
        dtLogOverDate = G_objService.DB_MyDate(rsTmp.Fields("LogOverDate").Value)   '销账登帐日期
        strLogOverPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LogOverPersonNo").Value)   '销账登帐编号
        lLogBackFlag = G_objService.SB_MyVal(rsTmp.Fields("LogBackFlag").Value)   '回登标识：0已回登1未回登
        dtLogBackDate = G_objService.DB_MyDate(rsTmp.Fields("LogBackDate").Value)   '登帐日期
        strLogBackPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LogBackPersonNo").Value)   '回登登帐编号
        strBankNo = G_objService.SB_MyTrim(rsTmp.Fields("BankNo").Value)   '银行帐号
        dtOPOverDate = G_objService.DB_MyDate(rsTmp.Fields("OPOverDate").Value)   '出纳销账日期
        cPayAmount = G_objService.SB_MyVal(rsTmp.Fields("PayAmount").Value)   '实收金额
        lPayCurrencyType = G_objService.SB_MyVal(rsTmp.Fields("PayCurrencyType").Value)   '实收币种
        strErrorNote = G_objService.SB_MyTrim(rsTmp.Fields("ErrorNote").Value)   '差错说明
        cOverExchRate = G_objService.SB_MyVal(rsTmp.Fields("OverExchRate").Value)   '销账汇率:作废
        cInitExchRate = G_objService.SB_MyVal(rsTmp.Fields("InitExchRate").Value)   '销账时汇率:原始汇率
        cExchAmount = G_objService.SB_MyVal(rsTmp.Fields("ExchAmount").Value)   '销帐汇兑差异（收据本位币）
        cFinAmount = G_objService.SB_MyVal(rsTmp.Fields("FinAmount").Value)   '实际销帐收入
        rsTmp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was opened, because the error may have come from the
        ' select itself.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
        LoadDataFromDB = False
    End Function

    '得到更新本记录的SQL语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Every column is written from the in-memory fields, so an update overwrites the whole
        ' stored row, including MakingDate and MakingPersonNo as they were loaded.
        strSQL = "Update SysAccOverLog Set "
        strSQL = strSQL & "AccountID=" & lAccountID & ","   '账目ID
        strSQL = strSQL & "VoucherID=" & lVoucherID & ","   '收据ID
        strSQL = strSQL & "AccOverType=" & lAccOverType & ","   '销账类型:0正常销账1冲正
        ' Dates use a fixed year-month-day pattern with 24-hour time, independent of the current
        ' culture.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"  '销账日期
        ' Text values pass through SB_FormatSQLString before being placed between quotes; every
        ' text column below does the same.
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"    '操作人
        strSQL = strSQL & "OverFee=" & cOverFee & ","   '销账金额
        strSQL = strSQL & "OverCurrType=" & lOverCurrType & ","   '销账币种
        strSQL = strSQL & "OverPayType=" & lOverPayType & ","   '销账的付款方式
        strSQL = strSQL & "OverInvoCode='" & G_objService.SB_FormatSQLString(strOverInvoCode) & "',"   '销账的发票号
        strSQL = strSQL & "OverCallCode='" & G_objService.SB_FormatSQLString(strOverCallCode) & "',"   '销账的行话号
        strSQL = strSQL & "OverCheckCode='" & G_objService.SB_FormatSQLString(strOverCheckCode) & "',"   '销账的支票号
        strSQL = strSQL & "OverSubAccCode='" & G_objService.SB_FormatSQLString(strOverSubAccCode) & "',"   '销账的次属帐号
        strSQL = strSQL & "OverNote='" & G_objService.SB_FormatSQLString(strOverNote) & "',"   '销账备注
        strSQL = strSQL & "LogOverFlag=" & lLogOverFlag & ","   '销账标识：0已登帐1未登帐
        strSQL = strSQL & "LogOverDate='" & Format(dtLogOverDate, "yyyy-MM-dd HH:mm:ss") & "',"  '销账登帐日期
        strSQL = strSQL & "LogOverPersonNo='" & G_objService.SB_FormatSQLString(strLogOverPersonNo) & "',"    '销账登帐编号
        strSQL = strSQL & "LogBackFlag=" & lLogBackFlag & ","   '回登标识：0已回登1未回登
        strSQL = strSQL & "LogBackDate='" & Format(dtLogBackDate, "yyyy-MM-dd HH:mm:ss") & "',"  '登帐日期
        strSQL = strSQL & "LogBackPersonNo='" & G_objService.SB_FormatSQLString(strLogBackPersonNo) & "',"    '回登登帐编号
        strSQL = strSQL & "BankNo='" & G_objService.SB_FormatSQLString(strBankNo) & "',"   '银行帐号
        strSQL = strSQL & "OPOverDate='" & Format(dtOPOverDate, "yyyy-MM-dd HH:mm:ss") & "',"  '出纳销账日期
        strSQL = strSQL & "PayAmount=" & cPayAmount & ","   '实收金额
        strSQL = strSQL & "PayCurrencyType=" & lPayCurrencyType & ","   '实收币种
        strSQL = strSQL & "ErrorNote='" & G_objService.SB_FormatSQLString(strErrorNote) & "',"   '差错说明
        strSQL = strSQL & "OverExchRate=" & cOverExchRate & ","   '销账汇率:作废
        strSQL = strSQL & "InitExchRate=" & cInitExchRate & ","   '销账时的原始公司汇率
        strSQL = strSQL & "ExchAmount=" & cExchAmount & ","   '销帐汇兑差异（收据本位币）
        strSQL = strSQL & "FinAmount=" & cFinAmount & ""   '实际销帐收入
        ' Only the row with the object's own key is targeted, and the key itself is never changed
        ' by an update.
        strSQL = strSQL & " Where AccOverLogID=" & lAccOverLogID
        GetUpdateSQL = strSQL
    End Function

    '功能：增加一条本记录的SQL 
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list each hold the same 28 entries and must stay in the
        ' same order; AccOverLogID is left out so the database assigns it.
        strSQL = "Insert Into SysAccOverLog ("
        strSQL = strSQL & "AccountID,"   '账目ID
        strSQL = strSQL & "VoucherID,"   '收据ID
        strSQL = strSQL & "AccOverType,"   '销账类型:0正常销账1冲正
        strSQL = strSQL & "MakingDate,"   '销账日期
        strSQL = strSQL & "MakingPersonNo,"   '操作人
        strSQL = strSQL & "OverFee,"   '销账金额
        strSQL = strSQL & "OverCurrType,"   '销账币种
        strSQL = strSQL & "OverPayType,"   '销账的付款方式
        strSQL = strSQL & "OverInvoCode,"   '销账的发票号
        strSQL = strSQL & "OverCallCode,"   '销账的行话号
        strSQL = strSQL & "OverCheckCode,"   '销账的支票号
        strSQL = strSQL & "OverSubAccCode,"   '销账的次属帐号
        strSQL = strSQL & "OverNote,"   '销账备注
        strSQL = strSQL & "LogOverFlag,"   '销账标识：0已登帐1未登帐
        strSQL = strSQL & "LogOverDate,"   '销账登帐日期
        strSQL = strSQL & "LogOverPersonNo,"   '销账登帐编号
        strSQL = strSQL & "LogBackFlag,"   '回登标识：0已回登1未回登
        strSQL = strSQL & "LogBackDate,"   '登帐日期
        strSQL = strSQL & "LogBackPersonNo,"   '回登登帐编号
        strSQL = strSQL & "BankNo,"   '银行帐号
        strSQL = strSQL & "OPOverDate,"   '出纳销账日期
        strSQL = strSQL & "PayAmount,"   '实收金额
        strSQL = strSQL & "PayCurrencyType,"   '实收币种
        strSQL = strSQL & "ErrorNote,"   '差错说明
        strSQL = strSQL & "OverExchRate,"   '销账汇率:作废
        strSQL = strSQL & "InitExchRate,"   '销账时的原始公司汇率
        strSQL = strSQL & "ExchAmount,"   '销帐汇兑差异（收据本位币）
        strSQL = strSQL & "FinAmount"   '实际销帐收入
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lAccountID & ","   '账目ID
        strSQL = strSQL & lVoucherID & ","   '收据ID
        strSQL = strSQL & lAccOverType & ","   '销账类型:0正常销账1冲正
        ' The insert takes the current time from SB_GetTimeNow and the operator from
        ' LG_GetParaStr(101) rather than from MakingDate and MakingPersonNo. Values set through
        ' those properties on a new object are therefore not stored, and the object keeps them
        ' until it is reloaded.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow() & "',"  '销账日期
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"    '操作人
        strSQL = strSQL & cOverFee & ","   '销账金额
        strSQL = strSQL & lOverCurrType & ","   '销账币种
        strSQL = strSQL & lOverPayType & ","   '销账的付款方式
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverInvoCode) & "',"   '销账的发票号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverCallCode) & "',"   '销账的行话号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverCheckCode) & "',"   '销账的支票号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverSubAccCode) & "',"   '销账的次属帐号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverNote) & "',"   '销账备注
        strSQL = strSQL & lLogOverFlag & ","   '销账标识：0已登帐1未登帐
        strSQL = strSQL & "'" & Format(dtLogOverDate, "yyyy-MM-dd HH:mm:ss") & "',"  '销账登帐日期
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogOverPersonNo) & "',"    '销账登帐编号
        strSQL = strSQL & lLogBackFlag & ","   '回登标识：0已回登1未回登
        strSQL = strSQL & "'" & Format(dtLogBackDate, "yyyy-MM-dd HH:mm:ss") & "',"  '登帐日期
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogBackPersonNo) & "',"    '回登登帐编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"   '银行帐号
        strSQL = strSQL & "'" & Format(dtOPOverDate, "yyyy-MM-dd HH:mm:ss") & "',"  '出纳销账日期
        strSQL = strSQL & cPayAmount & ","   '实收金额
        strSQL = strSQL & lPayCurrencyType & ","   '实收币种
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strErrorNote) & "',"   '差错说明
        strSQL = strSQL & cOverExchRate & ","   '销账汇率:作废
        strSQL = strSQL & cInitExchRate & ","   '销账时的原始公司汇率
        strSQL = strSQL & cExchAmount & ","   '销帐汇兑差异（收据本位币）
        strSQL = strSQL & cFinAmount & ""   '实际销帐收入
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Leaves the object as an unsaved blank: status sbNew, both IDs and the key at -1, numbers
        ' at zero and text empty.
        lObjStatus = SysConst.SysObjStatusConstants.sbNew
        lAccOverLogID = -1   '销账ID:标识
        lAccountID = -1   '账目ID
        lVoucherID = -1   '收据ID
        lAccOverType = 0  '销账类型:0正常销账1冲正
        ' Date fields receive an early sentinel date converted from a string literal; OverLog and
        ' GetInitExch treat dates near that value as unset.
        dtMakingDate = "1900-01-01"   '销账日期
        strMakingPersonNo = ""   '操作人
        cOverFee = 0   '销账金额
        lOverCurrType = 0   '销账币种
        lOverPayType = 0   '销账的付款方式
        strOverInvoCode = ""   '销账的发票号
        strOverCallCode = ""   '销账的行话号
        strOverCheckCode = ""   '销账的支票号
        strOverSubAccCode = ""   '销账的次属帐号
        strOverNote = ""   '销账备注
        lLogOverFlag = 0  '销账标识：0已登帐1未登帐
        dtLogOverDate = "1900-01-01"   '销账登帐日期
        strLogOverPersonNo = ""   '销账登帐编号
        lLogBackFlag = 0  '回登标识：0已回登1未回登
        dtLogBackDate = "1900-01-01"   '登帐日期
        strLogBackPersonNo = ""   '回登登帐编号
        strBankNo = ""   '银行帐号
        dtOPOverDate = "1900-01-01"   '出纳销账日期
        cPayAmount = 0   '实收金额
        lPayCurrencyType = 0  '实收币种
        strErrorNote = ""   '差错说明
        cOverExchRate = 0 '销账汇率:作废
        cInitExchRate = 0 '销账时的原始公司汇率
        cExchAmount = 0   '销帐汇兑差异（收据本位币）
        cFinAmount = 0   '实际销帐收入

    End Sub

    '设置缺省的对象
    Private Sub SetDefaultNew()
        ' Called only by the constructor, so every new instance starts from the same state that
        ' ClearData produces.
        ClearData()
    End Sub

    ''' <summary>
    ''' Only sbNormal moves to sbChanged; sbNew stays sbNew so a never-saved object is still
    ''' inserted, and sbChanged and sbDeleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.sbNew
            Case SysConst.SysObjStatusConstants.sbChanged
            Case SysConst.SysObjStatusConstants.sbNormal
                lObjStatus = SysConst.SysObjStatusConstants.sbChanged
            Case SysConst.SysObjStatusConstants.sbDeleted
        End Select
    End Sub

    '-----功能函数-----
    '检查自动生成的单据的总帐是否平衡，否则对其进行调整
    Private Sub CheckVoucher(ByVal lVouID As Int32)
        ' A zero or negative ID, such as the -1 from ClearData or a missing old row, skips the
        ' check.
        If lVouID > 0 Then
            ' A fresh FinVoucher is created and bound to the same service for each check, then
            ' CheckVoucherTotal recomputes that voucher's totals.
            Dim objVoucher As New FinVoucher
            objVoucher.SetService(G_objService)
            objVoucher.CheckVoucherTotal(lVouID)
        End If
    End Sub

    '检查帐目上销账合计
    Private Sub CheckAccount(ByVal lAccID As Int32)
        ' The same >0 guard as CheckVoucher applies; SvcAccount.CheckAccountTotalFee recomputes
        ' the account's totals for this one account ID.
        If lAccID > 0 Then
            Dim objAccount As New SvcAccount
            objAccount.SetService(G_objService)
            objAccount.CheckAccountTotalFee(lAccID)
        End If
    End Sub

    ''' <summary>
    ''' Acts on the row named by lLogID rather than on this object's fields, and leaves the object's
    ''' fields and status unchanged.
    ''' </summary>
    Public Function OverLog(ByVal lLogID As Int32, ByVal lOverTye As Int32, Optional ByVal strOverDate As String = "1900-01-01") As Boolean
        ' The string is converted implicitly, so text that is not a valid date raises an error
        ' here, since no error handler is set in this function.
        Dim dtOverDate As DateTime = strOverDate
        ' A date within one day of the sentinel stands for "not given"; for example, the default
        ' argument gives a difference of 0 days, so the current time is used instead.
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtOverDate) <= 1 Then dtOverDate = Now
        Dim strSQL As String
        ' A type of 0 stamps the LogOver columns; any other value stamps the LogBack columns.
        If lOverTye = 0 Then
            ' The Where clause requires the flag to be 0, so a row is stamped at most once and a
            ' second call changes no rows.
            strSQL = "Update SysAccOverLog Set LogOverFlag=1,LogOverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',LogOverPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where LogOverFlag=0 And AccOverLogID=" & lLogID.ToString
        Else
            strSQL = "Update SysAccOverLog Set LogBackFlag=1,LogBackDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',LogBackPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where LogBackFlag=0 And AccOverLogID=" & lLogID.ToString
        End If
        ' The result of DB_ExecUpdateSQL is returned to the caller as it is.
        Return G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function

    '检查初始汇率
    Private Sub CheckExchRateNew()
        ' Runs only on insert and only when the linked voucher exists; otherwise the pay and
        ' exchange fields keep whatever the caller set.
        If lVoucherID > 0 Then
            Dim objVoucher As New FinVoucher
            objVoucher.SetService(G_objService)
            Dim bolFind As Boolean = objVoucher.LoadFromDB(lVoucherID)
            If bolFind Then
                ' The pay currency is always forced to the voucher's initial currency.
                lPayCurrencyType = objVoucher.VInitCurrType
                ' The initial rate is the default rate for the fee's currency on the voucher date,
                ' not on the entry date.
                cInitExchRate = G_objService.SV_GetDefTsExchRate(lOverCurrType, 0, objVoucher.VoucherDate)
                ' When the fee and the voucher share a currency, the pay amount is taken from the
                ' fee; otherwise the caller's PayAmount is kept.
                If objVoucher.VInitCurrType = lOverCurrType Then
                    cPayAmount = cOverFee
                End If

                ' Example: a fee of 100 at a rate of 6.9 gives 690, a pay amount of 700 at a rate
                ' of 1 gives 700, so ExchAmount becomes 10; with equal converted values it is 0.
                Dim cOverFee1 As Decimal = cOverFee * G_objService.SV_GetDefTsExchRate(lOverCurrType, 0, objVoucher.VoucherDate)
                Dim cPayAmount1 As Decimal = cPayAmount * G_objService.SV_GetDefTsExchRate(lPayCurrencyType, 0, objVoucher.VoucherDate)
                cExchAmount = cPayAmount1 - cOverFee1
            End If
        End If
    End Sub

    '检查初始汇率
    Private Sub CheckExchRateEdit()
        ' When both currency codes are 0, no voucher is read: the difference is zero and the pay
        ' amount is copied from the fee.
        If lPayCurrencyType = 0 And lOverCurrType = 0 Then
            cExchAmount = 0
            cPayAmount = cOverFee
        Else
            ' A zero fee leaves all the exchange fields as they were, which also keeps the
            ' division on the later line from dividing by zero.
            If cOverFee = 0 Then Exit Sub
            ' Without a voucher above zero that can be loaded, the fields also stay unchanged;
            ' unlike on insert, PayCurrencyType and InitExchRate are never reset here.
            If lVoucherID > 0 Then
                Dim objVoucher As New FinVoucher
                objVoucher.SetService(G_objService)
                Dim bolFind As Boolean = objVoucher.LoadFromDB(lVoucherID)
                If bolFind Then
                    Dim cOverFee1 As Decimal = cOverFee * G_objService.SV_GetDefTsExchRate(lOverCurrType, 0, objVoucher.VoucherDate)
                    Dim cPayAmount1 As Decimal = cPayAmount * G_objService.SV_GetDefTsExchRate(lPayCurrencyType, 0, objVoucher.VoucherDate)
                    ' Uses the same formula as on insert, with the currencies now taken as stored
                    ' in the object.
                    cExchAmount = cPayAmount1 - cOverFee1

                    ' Example: a pay amount of 700 over a fee of 100 gives 7.0000.
                    cOverExchRate = Math.Round(cPayAmount / cOverFee, 4)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns 1 unless an account above 1 is linked to an order bill; only then is a rate looked
    ''' up.
    ''' </summary>
    Private Function GetInitExch() As Decimal
        GetInitExch = 1
        If lAccountID > 1 Then
            Dim rsTmp As ADODB.Recordset
            ' Joins the account to its order bill to find the shipping date and the date the bill
            ' was made.
            rsTmp = G_objService.DB_ExecSelectSQL("Select ShippingDate,SvcOrderBill.MakingDate from SvcAccount,SvcOrderBill Where  SvcAccount.OrderBillID=SvcOrderBill.OrderBillID And SvcAccount.AccountID=" & lAccountID, False)
            If rsTmp.EOF = False Then
                Dim dtDate As DateTime = G_objService.DB_MyDate(rsTmp.Fields("ShippingDate").Value)
                ' A shipping date before the cutoff year counts as unset, so the bill's making
                ' date is used instead.
                If dtDate < "1910-01-01" Then dtDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
                ' The date filter restricts the rate lookup to rates dated on or before the chosen
                ' day, for the fee's currency.
                GetInitExch = modOrderBill.GetDefTsExchRateNew(G_objService, lOverCurrType, " And ExchDate<='" & Format(dtDate, "yyyy-MM-dd") & "'")
            End If
        End If
    End Function

End Class
