''' <summary>
''' Keeps one row of the SysAccOverLog table in memory as fields behind properties, and moves it to
''' and from the database through the service held in G_objService, which SetService replaces only
''' when the given service reports a connection. An object status drives persistence: ClearData
''' makes the object New, a successful load or save makes it Clean, and a setter that changes a
''' value moves a Clean object to HasModified, so SaveToDB knows whether to insert, update or do
''' nothing. Before writing, the exchange-rate helpers derive pay amount, rates and exchange gain or
''' loss from the linked voucher. After each insert, update or delete, the totals of the linked
''' voucher and account are rechecked. OverLog marks stored rows as posted or red-reversed directly,
''' without using or changing the loaded fields.
''' </summary>
Public Class SysAccOverLog
    Inherits CalvoBex.SysBaseCargo


    '销账记录

    '定义私有变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error paths append to this text and no method resets it at the start of a call, so messages
    ''' from earlier failures stay in front of newer ones.
    ''' </summary>
    Private strErrorMsg As String      '错误信息

    ''' <summary>
    ''' -1 means the object has no stored row; SaveToDB fills it from the insert, and LoadFromDB and
    ''' Delete fall back to it when called without a key.
    ''' </summary>
    Dim lAccOverLogID As Int32         '销账记录编号
    ''' <summary>
    ''' CheckAccount skips IDs of 0 or less, so the -1 left by ClearData means no account total is
    ''' rechecked.
    ''' </summary>
    Dim lAccountID As Int32            '帐目编号
    ''' <summary>
    ''' CheckVoucher skips IDs of 0 or less, and the exchange-rate helpers only run when this is
    ''' positive and the voucher loads.
    ''' </summary>
    Dim lVoucherID As Int32            '凭证编号
    Dim lAccOverType As Int32          '销账类型（0-正销）
    Dim dtMakingDate As Date           '制作时间
    Dim strMakingPersonNo As String    '制作人编号
    ''' <summary>
    ''' Amount in the OverCurrType currency; on insert it is copied into cPayAmount when the
    ''' voucher's currency is the same.
    ''' </summary>
    Dim cOverFee As Decimal            '销账金额（外币）
    Dim lOverCurrType As Int32         '销账币种
    Dim lOverPayType As Int32          '付款方式
    Dim strOverInvoCode As String      '销账票据号
    Dim strOverCallCode As String      '销账单据号
    Dim strOverCheckCode As String     '销账支票号
    Dim strOverSubAccCode As String    '子帐号
    Dim strOverNote As String          '说明
    ''' <summary>
    ''' Set to 1 by OverLog when lOverTye is 0; its WHERE clause only touches rows still at 0.
    ''' </summary>
    Dim lLogOverFlag As Int32          '登帐标志（0-未登帐 1已登帐）
    Dim dtLogOverDate As Date          '登帐日期
    Dim strLogOverPersonNo As String   '登帐人
    ''' <summary>
    ''' Set to 1 by OverLog for any lOverTye other than 0, again only on rows still at 0.
    ''' </summary>
    Dim lLogBackFlag As Int32          '销帐标志（0-正常 1-销红帐）
    Dim dtLogBackDate As Date          '销红帐日期
    Dim strLogBackPersonNo As String   '销红帐人
    Dim strBankNo As String            '银行编号
    Dim dtOPOverDate As Date           '操作日期
    ''' <summary>
    ''' Pay side of the exchange calculation; CheckExchRateEdit overwrites it with cOverFee when
    ''' both currency types are 0.
    ''' </summary>
    Dim cPayAmount As Decimal          '实付金额
    ''' <summary>
    ''' On insert this is replaced by the linked voucher's VInitCurrType, whatever the caller set.
    ''' </summary>
    Dim lPayCurrencyType As Int32      '实收币种
    ''' <summary>
    ''' A stored column, separate from strErrorMsg, which is never written to the table.
    ''' </summary>
    Dim strErrorNote As String         '错误信息
    ''' <summary>
    ''' Recomputed on edit as PayAmount / OverFee rounded to 4 places; the insert path leaves it as
    ''' the caller set it.
    ''' </summary>
    Dim cOverExchRate As Decimal       '销账（付款）汇率
    Dim cInitExchRate As Decimal        '记账汇率
    ''' <summary>
    ''' Derived as the pay amount converted at its rate minus the over fee converted at its rate, so
    ''' a negative value means the pay side is worth less.
    ''' </summary>
    Dim cExchAmount As Decimal         '汇兑损益（本位币）
    Dim cFinAmount As Decimal          '冲抵金额

    ''' <summary>
    ''' Starting through ClearData leaves the object New with ID -1, so a first SaveToDB inserts a
    ''' row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the service is not connected, the previous service stays in place and False is
    ''' returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        '设置使用的服务器
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The setter writes the status without ChangeObjStatus, so callers can force a path, for
    ''' example setting HasModified on a loaded object to make the next save issue an update.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing only the key on
    ''' a Clean object makes the next SaveToDB write nothing.
    ''' </summary>
    Public Property AccOverLogID() As Int32
        '销账记录编号
        Get
            AccOverLogID = lAccOverLogID
        End Get
        Set(ByVal intAccOverLogID As Int32)
            lAccOverLogID = intAccOverLogID
        End Set
    End Property
    ''' <summary>
    ''' Every setter from here on marks the object only when the new value differs, so assigning the
    ''' same value keeps a Clean object Clean.
    ''' </summary>
    Public Property AccountID() As Int32
        '帐目编号
        Get
            AccountID = lAccountID
        End Get
        Set(ByVal intAccountID As Int32)
            If lAccountID <> intAccountID Then
                lAccountID = intAccountID
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoucherID() As Int32
        '凭证编号
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal intVoucherID As Int32)
            If lVoucherID <> intVoucherID Then
                lVoucherID = intVoucherID
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccOverType() As Int32
        '销账类型（0-正销 1-返销）
        Get
            AccOverType = lAccOverType
        End Get
        Set(ByVal intAccOverType As Int32)
            If lAccOverType <> intAccOverType Then
                lAccOverType = intAccOverType
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        '制作时间
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal datMakingDate As Date)
            If dtMakingDate <> datMakingDate Then
                dtMakingDate = datMakingDate
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        '制作人编号
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal, so swapping one for the other
            ' does not mark the object modified.
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverFee() As Decimal
        '销账金额（外币）
        Get
            OverFee = cOverFee
        End Get
        Set(ByVal decOverFee As Decimal)
            If cOverFee <> decOverFee Then
                cOverFee = decOverFee
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverCurrType() As Int32
        '销账币种
        Get
            OverCurrType = lOverCurrType
        End Get
        Set(ByVal intOverCurrType As Int32)
            If lOverCurrType <> intOverCurrType Then
                lOverCurrType = intOverCurrType
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverPayType() As Int32
        '付款方式
        Get
            OverPayType = lOverPayType
        End Get
        Set(ByVal intOverPayType As Int32)
            If lOverPayType <> intOverPayType Then
                lOverPayType = intOverPayType
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverInvoCode() As String
        '销账票据号
        Get
            OverInvoCode = strOverInvoCode
        End Get
        Set(ByVal value As String)
            If strOverInvoCode <> value Then
                strOverInvoCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverCallCode() As String
        '销账单据号
        Get
            OverCallCode = strOverCallCode
        End Get
        Set(ByVal value As String)
            If strOverCallCode <> value Then
                strOverCallCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverCheckCode() As String
        '销账支票号
        Get
            OverCheckCode = strOverCheckCode
        End Get
        Set(ByVal value As String)
            If strOverCheckCode <> value Then
                strOverCheckCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverSubAccCode() As String
        '子帐号
        Get
            OverSubAccCode = strOverSubAccCode
        End Get
        Set(ByVal value As String)
            If strOverSubAccCode <> value Then
                strOverSubAccCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverNote() As String
        '说明
        Get
            OverNote = strOverNote
        End Get
        Set(ByVal value As String)
            If strOverNote <> value Then
                strOverNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LogOverFlag() As Int32
        '登帐标志（0-未登帐 1已登帐）
        Get
            LogOverFlag = lLogOverFlag
        End Get
        Set(ByVal intLogOverFlag As Int32)
            If lLogOverFlag <> intLogOverFlag Then
                lLogOverFlag = intLogOverFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LogOverDate() As Date
        '登帐日期
        Get
            LogOverDate = dtLogOverDate
        End Get
        Set(ByVal datLogOverDate As Date)
            If dtLogOverDate <> datLogOverDate Then
                dtLogOverDate = datLogOverDate
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LogOverPersonNo() As String
        '登帐人
        Get
            LogOverPersonNo = strLogOverPersonNo
        End Get
        Set(ByVal value As String)
            If strLogOverPersonNo <> value Then
                strLogOverPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LogBackFlag() As Int32
        '销帐标志（0-正常 1-销红帐）
        Get
            LogBackFlag = lLogBackFlag
        End Get
        Set(ByVal intLogBackFlag As Int32)
            If lLogBackFlag <> intLogBackFlag Then
                lLogBackFlag = intLogBackFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LogBackDate() As Date
        '销红帐日期
        Get
            LogBackDate = dtLogBackDate
        End Get
        Set(ByVal datLogBackDate As Date)
            If dtLogBackDate <> datLogBackDate Then
                dtLogBackDate = datLogBackDate
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LogBackPersonNo() As String
        '销红帐人
        Get
            LogBackPersonNo = strLogBackPersonNo
        End Get
        Set(ByVal value As String)
            If strLogBackPersonNo <> value Then
                strLogBackPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BankNo() As String
        '银行编号
        Get
            BankNo = strBankNo
        End Get
        Set(ByVal value As String)
            If strBankNo <> value Then
                strBankNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OPOverDate() As Date
        '操作日期
        Get
            OPOverDate = dtOPOverDate
        End Get
        Set(ByVal datOPOverDate As Date)
            If dtOPOverDate <> datOPOverDate Then
                dtOPOverDate = datOPOverDate
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PayAmount() As Decimal
        '实付金额
        Get
            PayAmount = cPayAmount
        End Get
        Set(ByVal decPayAmount As Decimal)
            If cPayAmount <> decPayAmount Then
                cPayAmount = decPayAmount
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PayCurrencyType() As Int32
        '实收币种
        Get
            PayCurrencyType = lPayCurrencyType
        End Get
        Set(ByVal intPayCurrencyType As Int32)
            If lPayCurrencyType <> intPayCurrencyType Then
                lPayCurrencyType = intPayCurrencyType
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ErrorNote() As String
        '错误信息
        Get
            ErrorNote = strErrorNote
        End Get
        Set(ByVal value As String)
            If strErrorNote <> value Then
                strErrorNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverExchRate() As Decimal
        '销账（付款）汇率
        Get
            OverExchRate = cOverExchRate
        End Get
        Set(ByVal decOverExchRate As Decimal)
            If cOverExchRate <> decOverExchRate Then
                cOverExchRate = decOverExchRate
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InitExchRate() As Decimal
        '账务汇率
        Get
            InitExchRate = cInitExchRate
        End Get
        Set(ByVal decInitExchRate As Decimal)
            If cInitExchRate <> decInitExchRate Then
                cInitExchRate = decInitExchRate
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExchAmount() As Decimal
        '汇兑损益（本位币）
        Get
            ExchAmount = cExchAmount
        End Get
        Set(ByVal decExchAmount As Decimal)
            If cExchAmount <> decExchAmount Then
                cExchAmount = decExchAmount
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FinAmount() As Decimal
        '冲红金额
        Get
            FinAmount = cFinAmount
        End Get
        Set(ByVal decFinAmount As Decimal)
            If cFinAmount <> decFinAmount Then
                cFinAmount = decFinAmount
                ChangeObjStatus()
            End If
        End Set
    End Property
    '装载数据
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' Loads the row into the fields and marks the object Clean, so later setters can detect
        ' edits against what was read.
        Dim Success As Boolean

        On Error GoTo DBError
        ' A negative key, including the default -1, means the current ID; if that is also
        ' negative, as after ClearData, the call returns False without touching the error text.
        If lKey < 0 Then lKey = lAccOverLogID
        If lKey < 0 Then Return False
        Success = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False when no row has this key, and that case is routed to
            ' the shared error path below.
            If LoadDataFromDB(lKey) Then
                ' The ID is set here rather than in LoadDataFromDB, because that helper reads
                ' every column except the key.
                lAccOverLogID = lKey
                Success = True
            Else
                GoTo DBError
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DBError
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsClean

        Return Success

' Any failure wipes the fields through ClearData, so a failed load leaves a blank New object with
' ID -1 rather than the record held before.
DBError:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved copy: the fields keep the row's values, but the ID is -1
    ''' and the status New, so SaveToDB inserts a second row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lAccOverLogID
        If lKey < 0 Then Return False
        ' If the record is already loaded and unchanged, it is only marked New, with no reload.
        ' The ID becomes -1 as below, and the insert path sets the new one.
        If lKey = lAccOverLogID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsClean Then
            lAccOverLogID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsNew
            Return True
        Else
            ' A failed load has already cleared the fields, so on False the object is blank, not
            ' the record it held before.
            If LoadFromDB(lKey) Then
                lAccOverLogID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsNew
                Return True
            Else
                Return False
            End If
        End If
    End Function
    '保存数据
    Public Function SaveToDB() As Boolean
        ' Writes the object according to lObjStatus and leaves it Clean on success; the fields are
        ' not cleared on failure, so a caller can correct them and save again.
        Dim Success As Boolean
        Dim strSQL As String

        On Error GoTo DBError

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsNew
                    ' Runs before the SQL is built so the derived pay currency, pay amount, record
                    ' rate and exchange amount go into the insert.
                    CheckExchRateNew()
                    strSQL = GetInsertSQL()
                    ' The returned key is taken as the new ID, and only a positive value counts as
                    ' success.
                    lAccOverLogID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAccOverLogID > 0 Then
                        ' The totals are rechecked only after the row exists, so the new amount is
                        ' part of what they see.
                        CheckVoucher(lVoucherID)
                        CheckAccount(lAccountID)
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsClean
                        Success = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo DBError
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusHasModified
                    ' Runs before the update SQL is built so the recomputed amounts are the ones
                    ' written.
                    CheckExchRateEdit()
                    ' The stored voucher and account are read before the update, so a moved entry
                    ' also rechecks the totals it leaves.
                    Dim lOldVouID As Int32 = -1
                    Dim lOldAccID As Int32 = -1
                    ' The old IDs come from a parameterized query on the stored row, and are read
                    ' before GetUpdateSQL overwrites that row.
                    Dim cmdOld As New ADODB.Command
                    cmdOld.ActiveConnection = G_objService.DBConnection
                    cmdOld.CommandText = "Select VoucherID,AccountID From SysAccOverLog Where AccOverLogID=?"
                    cmdOld.Parameters.Append(cmdOld.CreateParameter("@AccOverLogID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lAccOverLogID))
                    Dim rsOld As ADODB.Recordset = cmdOld.Execute()
                    ' If the stored row is missing, both old IDs stay -1, and the checks after the
                    ' update then call helpers that ignore non-positive IDs.
                    If Not rsOld.EOF Then
                        lOldVouID = G_objService.SB_MyVal(rsOld.Fields("VoucherID").Value)
                        lOldAccID = G_objService.SB_MyVal(rsOld.Fields("AccountID").Value)
                    End If
                    rsOld.Close()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        CheckVoucher(lVoucherID)
                        CheckAccount(lAccountID)
                        ' Example: moving an entry from voucher 5 to voucher 8 rechecks 8 above
                        ' and then 5 here, so both totals match the change.
                        If lOldVouID <> lVoucherID Then CheckVoucher(lOldVouID)
                        If lOldAccID <> lAccountID Then CheckAccount(lOldAccID)
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsClean
                        Success = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo DBError
                    End If
                ' Nothing has changed since the last load or save, so there is nothing to write.
                Case CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsClean
                    Success = True
                ' Deleted and any other status are refused rather than written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo DBError
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DBError
        End If

        Return Success

' Unlike LoadFromDB, this path keeps the fields and status, so a failed insert stays New and a
' failed update stays HasModified.
DBError:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Deletes the row by key, rechecks the totals it affected, writes an account log entry and
    ''' then leaves the object blank and New.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim Success As Boolean
        Dim strSQL As String
        On Error GoTo DBError

        ' Same key rule as LoadFromDB, but an unresolved key sets a message asking for the ID
        ' before returning False.
        If lKey < 0 Then
            lKey = lAccOverLogID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Success = False

        If G_objService.DB_IsConnect Then
            ' Loading first replaces this object's fields with the row being deleted, even when
            ' lKey differs from the current ID, so the rechecks and log text below use that row's
            ' voucher, account, amount and currency; if no row is found the fields are cleared and
            ' both rechecks are skipped.
            LoadFromDB(lKey)

            strSQL = "Delete From SysAccOverLog Where AccOverLogID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The voucher and account totals are rechecked after the delete so they no longer
                ' count this row.
                CheckVoucher(lVoucherID)
                CheckAccount(lAccountID)
                ' The log entry for the account is built by GetAccLogSQL, with text that joins the
                ' deleted amount and the DB_ConstConvert result for its currency; its outcome is
                ' not checked, so Delete still succeeds if only this write fails.
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lAccountID, 102, "删除销账明细记录（取消销账）!" & cOverFee & G_objService.DB_ConstConvert(True, 41, lOverCurrType), "", "", "", "", 0, 0, "", ""), False)
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsNew
                Success = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DBError
            End If
            Success = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DBError
        End If

        ' After a successful delete the object is blank, with ID -1, and could be filled and saved
        ' as a new row.
        ClearData()

        Return Success

DBError:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Reads every column except the key into the fields; a missing row returns False with the
    ''' fields untouched, and the caller decides whether to clear them.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean

        On Error GoTo DBError
        Dim RecLoad As ADODB.Recordset
        Dim Success As Boolean

        RecLoad = G_objService.DB_ExecSelectSQL("Select * From SysAccOverLog Where AccOverLogID = " & lKey, False)
        If RecLoad.EOF Then
            RecLoad.Close()
            Success = False
            Return Success
        Else
            Success = True
        End If
        ' Each value goes through the service's converter for its type (SB_MyVal for numbers,
        ' SB_MyTrim for text, DB_MyDate for dates) before it is assigned.
        lAccountID = G_objService.SB_MyVal(RecLoad.Fields("AccountID").Value)
        lVoucherID = G_objService.SB_MyVal(RecLoad.Fields("VoucherID").Value)
        lAccOverType = G_objService.SB_MyVal(RecLoad.Fields("AccOverType").Value)
        dtMakingDate = G_objService.DB_MyDate(RecLoad.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(RecLoad.Fields("MakingPersonNo").Value)
        cOverFee = G_objService.SB_MyVal(RecLoad.Fields("OverFee").Value)
        lOverCurrType = G_objService.SB_MyVal(RecLoad.Fields("OverCurrType").Value)
        lOverPayType = G_objService.SB_MyVal(RecLoad.Fields("OverPayType").Value)
        strOverInvoCode = G_objService.SB_MyTrim(RecLoad.Fields("OverInvoCode").Value)
        strOverCallCode = G_objService.SB_MyTrim(RecLoad.Fields("OverCallCode").Value)
        strOverCheckCode = G_objService.SB_MyTrim(RecLoad.Fields("OverCheckCode").Value)
        strOverSubAccCode = G_objService.SB_MyTrim(RecLoad.Fields("OverSubAccCode").Value)
        strOverNote = G_objService.SB_MyTrim(RecLoad.Fields("OverNote").Value)
        lLogOverFlag = G_objService.SB_MyVal(RecLoad.Fields("LogOverFlag").Value)
        dtLogOverDate = G_objService.DB_MyDate(RecLoad.Fields("LogOverDate").Value)
        strLogOverPersonNo = G_objService.SB_MyTrim(RecLoad.Fields("LogOverPersonNo").Value)
        lLogBackFlag = G_objService.SB_MyVal(RecLoad.Fields("LogBackFlag").Value)
        dtLogBackDate = G_objService.DB_MyDate(RecLoad.Fields("LogBackDate").Value)
        strLogBackPersonNo = G_objService.SB_MyTrim(RecLoad.Fields("LogBackPersonNo").Value)
        strBankNo = G_objService.SB_MyTrim(RecLoad.Fields("BankNo").Value)
        dtOPOverDate = G_objService.DB_MyDate(RecLoad.Fields("OPOverDate").Value)
        cPayAmount = G_objService.SB_MyVal(RecLoad.Fields("PayAmount").Value)
        lPayCurrencyType = G_objService.SB_MyVal(RecLoad.Fields("PayCurrencyType").Value)
        strErrorNote = G_objService.SB_MyTrim(RecLoad.Fields("ErrorNote").Value)
        cOverExchRate = G_objService.SB_MyVal(RecLoad.Fields("OverExchRate").Value)
        cInitExchRate = G_objService.SB_MyVal(RecLoad.Fields("InitExchRate").Value)
        cExchAmount = G_objService.SB_MyVal(RecLoad.Fields("ExchAmount").Value)
        cFinAmount = G_objService.SB_MyVal(RecLoad.Fields("FinAmount").Value)
        RecLoad.Close()

        Return Success

' The recordset is closed here only if it was opened and is still open, so a failure before or
' after the query is handled the same way.
DBError:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not RecLoad Is Nothing AndAlso RecLoad.State <> ADODB.ObjectStateEnum.adStateClosed Then RecLoad.Close()
        Return False
    End Function
    ''' <summary>
    ''' Rewrites every column from the current fields, including MakingDate and MakingPersonNo as
    ''' held, unlike the insert, which stamps those two itself.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysAccOverLog Set "
        strSQL = strSQL & "AccountID=" & lAccountID & ","
        strSQL = strSQL & "VoucherID=" & lVoucherID & ","
        strSQL = strSQL & "AccOverType=" & lAccOverType & ","
        ' Dates are written as "yyyy-MM-dd HH:mm:ss", so a field still at the cleared value is
        ' stored as '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Text values pass through SB_FormatSQLString before they are put inside quotes.
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "OverFee=" & cOverFee & ","
        strSQL = strSQL & "OverCurrType=" & lOverCurrType & ","
        strSQL = strSQL & "OverPayType=" & lOverPayType & ","
        strSQL = strSQL & "OverInvoCode='" & G_objService.SB_FormatSQLString(strOverInvoCode) & "',"
        strSQL = strSQL & "OverCallCode='" & G_objService.SB_FormatSQLString(strOverCallCode) & "',"
        strSQL = strSQL & "OverCheckCode='" & G_objService.SB_FormatSQLString(strOverCheckCode) & "',"
        strSQL = strSQL & "OverSubAccCode='" & G_objService.SB_FormatSQLString(strOverSubAccCode) & "',"
        strSQL = strSQL & "OverNote='" & G_objService.SB_FormatSQLString(strOverNote) & "',"
        strSQL = strSQL & "LogOverFlag=" & lLogOverFlag & ","
        strSQL = strSQL & "LogOverDate='" & Format(dtLogOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LogOverPersonNo='" & G_objService.SB_FormatSQLString(strLogOverPersonNo) & "',"
        strSQL = strSQL & "LogBackFlag=" & lLogBackFlag & ","
        strSQL = strSQL & "LogBackDate='" & Format(dtLogBackDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LogBackPersonNo='" & G_objService.SB_FormatSQLString(strLogBackPersonNo) & "',"
        strSQL = strSQL & "BankNo='" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSQL = strSQL & "OPOverDate='" & Format(dtOPOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PayAmount=" & cPayAmount & ","
        strSQL = strSQL & "PayCurrencyType=" & lPayCurrencyType & ","
        strSQL = strSQL & "ErrorNote='" & G_objService.SB_FormatSQLString(strErrorNote) & "',"
        strSQL = strSQL & "OverExchRate=" & cOverExchRate & ","
        strSQL = strSQL & "InitExchRate=" & cInitExchRate & ","
        strSQL = strSQL & "ExchAmount=" & cExchAmount & ","
        strSQL = strSQL & "FinAmount=" & cFinAmount & ""

        ' The WHERE clause uses lAccOverLogID, so the update hits whichever row the object was
        ' loaded from or inserted as.
        strSQL = strSQL & " Where AccOverLogID=" & lAccOverLogID
        Return strSQL
    End Function
    ''' <summary>
    ''' The column list and the values list must stay in the same order and count (28 each);
    ''' AccOverLogID is left out because the database assigns it and DB_GetInsertID returns it.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysAccOverLog ("
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "VoucherID,"
        strSQL = strSQL & "AccOverType,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OverFee,"
        strSQL = strSQL & "OverCurrType,"
        strSQL = strSQL & "OverPayType,"
        strSQL = strSQL & "OverInvoCode,"
        strSQL = strSQL & "OverCallCode,"
        strSQL = strSQL & "OverCheckCode,"
        strSQL = strSQL & "OverSubAccCode,"
        strSQL = strSQL & "OverNote,"
        strSQL = strSQL & "LogOverFlag,"
        strSQL = strSQL & "LogOverDate,"
        strSQL = strSQL & "LogOverPersonNo,"
        strSQL = strSQL & "LogBackFlag,"
        strSQL = strSQL & "LogBackDate,"
        strSQL = strSQL & "LogBackPersonNo,"
        strSQL = strSQL & "BankNo,"
        strSQL = strSQL & "OPOverDate,"
        strSQL = strSQL & "PayAmount,"
        strSQL = strSQL & "PayCurrencyType,"
        strSQL = strSQL & "ErrorNote,"
        strSQL = strSQL & "OverExchRate,"
        strSQL = strSQL & "InitExchRate,"
        strSQL = strSQL & "ExchAmount,"
        strSQL = strSQL & "FinAmount"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lAccountID & ","
        strSQL = strSQL & lVoucherID & ","
        strSQL = strSQL & lAccOverType & ","
        ' The making time comes from SB_GetTimeNow, and the person from LG_GetParaStr(101), so
        ' dtMakingDate and strMakingPersonNo are not used on insert.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & cOverFee & ","
        strSQL = strSQL & lOverCurrType & ","
        strSQL = strSQL & lOverPayType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverInvoCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverCallCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverCheckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverSubAccCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverNote) & "',"
        strSQL = strSQL & lLogOverFlag & ","
        strSQL = strSQL & "'" & Format(dtLogOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogOverPersonNo) & "',"
        strSQL = strSQL & lLogBackFlag & ","
        strSQL = strSQL & "'" & Format(dtLogBackDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogBackPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSQL = strSQL & "'" & Format(dtOPOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cPayAmount & ","
        strSQL = strSQL & lPayCurrencyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strErrorNote) & "',"
        strSQL = strSQL & cOverExchRate & ","
        strSQL = strSQL & cInitExchRate & ","
        strSQL = strSQL & cExchAmount & ","
        strSQL = strSQL & "" & cFinAmount & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its blank value and the status to New; the ID, account and voucher
    ''' become -1, so the database helpers treat the object as unstored and unlinked.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsNew
        lAccOverLogID = -1
        lAccountID = -1
        lVoucherID = -1
        lAccOverType = 0
        ' The string literal is turned into a Date; 1900-01-01 stands for "no date", and OverLog
        ' treats any date within one day of it as unset.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        cOverFee = 0
        lOverCurrType = 0
        lOverPayType = 0
        strOverInvoCode = ""
        strOverCallCode = ""
        strOverCheckCode = ""
        strOverSubAccCode = ""
        strOverNote = ""
        lLogOverFlag = 0
        dtLogOverDate = "1900-01-01"
        strLogOverPersonNo = ""
        lLogBackFlag = 0
        dtLogBackDate = "1900-01-01"
        strLogBackPersonNo = ""
        strBankNo = ""
        dtOPOverDate = "1900-01-01"
        cPayAmount = 0
        lPayCurrencyType = 0
        strErrorNote = ""
        cOverExchRate = 0
        cInitExchRate = 0
        cExchAmount = 0
        cFinAmount = 0
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Clean becomes HasModified, so edits before the first save keep a New object New and it
    ''' is still inserted, and a Deleted status is left as is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsNew
            Case CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusHasModified 'Do Nothing
            Case CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsClean
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusHasModified
            Case CalvoBex.SysConst.SysObjStatusConstants.gc_lObjStatusIsDeleted
        End Select
    End Sub
    ''' <summary>
    ''' A fresh FinVoucher is created for each call and given this object's service, so the recheck
    ''' runs on the same connection.
    ''' </summary>
    Private Sub CheckVoucher(ByVal lVouID As Int32)

        If lVouID > 0 Then
            Dim objVou As New FinVoucher
            objVou.SetService(G_objService)
            objVou.CheckVoucherTotal(lVouID)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the account: IDs of 0 or less, such as -1, are skipped.
    ''' </summary>
    Private Sub CheckAccount(ByVal lAccID As Int32)

        If lAccID > 0 Then
            Dim objAcc As New SvcAccount
            objAcc.SetService(G_objService)
            objAcc.CheckAccountTotalFee(lAccID)
        End If
    End Sub
    ''' <summary>
    ''' Works on the stored row named by lLogID, not on this object, so the loaded fields and status
    ''' are not updated by the call.
    ''' </summary>
    Public Function OverLog(ByVal lLogID As Int32, ByVal lOverTye As Int32, Optional ByVal strOverDate As String = "1900-01-01") As Boolean
        Dim strSQL As String
        ' The text date is turned into a Date here, so a string that cannot be read as a date
        ' raises a conversion error.
        Dim dtOverDate As Date = strOverDate
        '销账登帐/销红票
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtOverDate) <= 1 Then
            dtOverDate = Now
        End If
        ' An lOverTye of 0 posts the entry, and any other value marks a red reversal instead.
        If lOverTye = 0 Then
            ' The LogOverFlag=0 condition makes posting one-shot: a second call matches no row, so
            ' the first date and person are kept.
            strSQL = "Update SysAccOverLog Set LogOverFlag=1,LogOverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',LogOverPersonNo='" & G_objService.LG_GetParaStr(101) & "'" & " Where LogOverFlag=0 And AccOverLogID=" & lLogID.ToString
        Else
            strSQL = "Update SysAccOverLog Set LogBackFlag=1,LogBackDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',LogBackPersonNo='" & G_objService.LG_GetParaStr(101) & "'" & " Where LogBackFlag=0 And AccOverLogID=" & lLogID.ToString
        End If
        Return G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function
    '保存时检查汇率(新增)
    Private Sub CheckExchRateNew()
        If lVoucherID > 0 Then
            Dim objVou As New FinVoucher
            objVou.SetService(G_objService)
            If objVou.LoadFromDB(lVoucherID) Then
                lPayCurrencyType = objVou.VInitCurrType
                ' The record rate is the default rate for the over currency on the voucher date,
                ' which is the same lookup used for CC1 below.
                cInitExchRate = G_objService.SV_GetDefTsExchRate(lOverCurrType, 0, objVou.VoucherDate)
                ' When the voucher currency equals the over currency, the pay amount is set to the
                ' over fee, so the two converted sides are equal and the exchange amount is 0.
                If objVou.VInitCurrType = lOverCurrType Then
                    cPayAmount = cOverFee
                End If
                Dim CC1 As Decimal = cOverFee * G_objService.SV_GetDefTsExchRate(lOverCurrType, 0, objVou.VoucherDate)
                Dim CC2 As Decimal = cPayAmount * G_objService.SV_GetDefTsExchRate(lPayCurrencyType, 0, objVou.VoucherDate)
                ' Example with made-up rates: an over fee of 100 at rate 7.0 gives CC1 = 700, and
                ' a pay amount of 690 at rate 1 gives CC2 = 690, so the exchange amount is -10.
                cExchAmount = CC2 - CC1
            End If
        End If
    End Sub
    '保存时检查汇率(修改)
    Private Sub CheckExchRateEdit()
        ' With both currency types at 0 there is nothing to convert: the pay amount mirrors the
        ' over fee and the gain or loss is 0.
        If lPayCurrencyType = 0 And lOverCurrType = 0 Then
            cExchAmount = 0
            cPayAmount = cOverFee
        ElseIf cOverFee <> 0 Then
            If lVoucherID > 0 Then
                Dim objVou As New FinVoucher
                objVou.SetService(G_objService)
                If objVou.LoadFromDB(lVoucherID) Then
                    Dim CC1 As Decimal = cOverFee * G_objService.SV_GetDefTsExchRate(lOverCurrType, 0, objVou.VoucherDate)
                    Dim CC2 As Decimal = cPayAmount * G_objService.SV_GetDefTsExchRate(lPayCurrencyType, 0, objVou.VoucherDate)
                    cExchAmount = CC2 - CC1
                    ' Example: a pay amount of 690 against an over fee of 100 gives a rate of 6.9.
                    cOverExchRate = Math.Round(cPayAmount / cOverFee, 4)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns 1 when the account ID is 1 or less or the joined account and order bill row is
    ''' missing; otherwise it returns the rate from GetDefTsExchRateNew for the over currency,
    ''' limited to ExchDate on or before the chosen date.
    ''' </summary>
    Private Function GetInitExch() As Decimal
        '获取记账汇率
        Dim dblInitExch As Decimal = 1
        If lAccountID > 1 Then
            Dim RecLoad As ADODB.Recordset
            RecLoad = G_objService.DB_ExecSelectSQL("Select ShippingDate,SvcOrderBill.MakingDate from SvcAccount,SvcOrderBill Where  SvcAccount.OrderBillID=SvcOrderBill.OrderBillID And SvcAccount.AccountID=" & lAccountID, False)
            If Not RecLoad.EOF Then
                Dim dtShip As Date
                dtShip = G_objService.DB_MyDate(RecLoad.Fields("ShippingDate").Value)
                ' A shipping date before 1910-01-01 is treated as unset, and the order bill's
                ' making date is used instead.
                If dtShip < CDate("1910-01-01") Then
                    dtShip = G_objService.DB_MyDate(RecLoad.Fields("MakingDate").Value)
                End If
                dblInitExch = GetDefTsExchRateNew(G_objService, lOverCurrType, " And ExchDate<='" & Format(dtShip, "yyyy-MM-dd") & "'")
            End If
        End If
        Return dblInitExch
    End Function

End Class
