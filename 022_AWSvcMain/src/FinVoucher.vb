' Maps one row of the FinVoucher table onto an object, and builds the FinVoucherFee lines,
' prepayment account and link updates that go with it. LoadFromDB and LoadDataFromDB fill the
' private fields from the row. The property setters move a loaded object from Exist to Modify, and
' SaveToDB inserts or updates according to lObjStatus after deriving the bank currency, rate and
' converted amount. The Make... methods rebuild a voucher's lines from SysAccOverLog or
' SvcOrderFee rows, each first deleting old lines and reloading the voucher fields, while
' MakeVoucherOBL and MakeVoucherFromOrderFee create new vouchers from comma-separated ID lists.
' Every database access goes through G_objService, so SetService must have been given a connected
' service first.
Imports ADODB

Public Class FinVoucher
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Lifecycle state that SaveToDB switches on: New inserts, Modify updates, Exist writes nothing
    ''' and any other value fails. ClearData and CopyFromDB set New, a successful load or insert
    ''' sets Exist, and ChangeObjStatus moves Exist to Modify.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text exposed through ErrorMessage. Methods assign or append to it but nothing clears
    ''' it at the start of a call, so it can hold several messages, and an older message can remain
    ''' after a later call succeeds.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Every instance starts cleared: status New, VoucherID -1 and dates at 1900-01-01, so calling
    ''' SaveToDB right after construction performs an INSERT.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection. On False nothing is assigned, so
    ''' a service set earlier stays in use. Helper objects created inside this class (FinVoucherFee,
    ''' SvcAccount, SvcOrderFee and other FinVoucher instances) receive the same G_objService this
    ''' way before their first database call.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Lets callers set the lifecycle state directly. For example, setting Modify makes SaveToDB
    ''' write an UPDATE for the current VoucherID even when no setter changed a value.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the accumulated text from strErrorMsg; it is not reset by reading it.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '本地数据库字段
    Private lVoucherID As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtVoucherDate As Date
    Private strVoucherCode As String
    Private strVoucherNote As String
    Private lOrderBillID As Integer
    Private lVoucherType As Integer
    Private lVoucherBizType As Integer
    Private lVoucherFinType As Integer
    Private lTransFlag As Integer
    Private dtTransDate As Date
    ''' <summary>
    ''' Rate applied to the initial-currency amount. On save, a bank currency of 0 forces it to 1.
    ''' Otherwise a value of exactly 0 or 1 is replaced by a looked-up rate, and any other value is
    ''' kept as set.
    ''' </summary>
    Private cUSDExchangRate As Decimal
    Private cVPayFeeAmount As Decimal
    ''' <summary>
    ''' CheckVoucherTotal sets this column in the table from SysAccOverLog, with signs chosen by
    ''' VCdtDbtType. PrePayMakeAcc subtracts it from VInitFeeAmount.
    ''' </summary>
    Private cVOverFeeAmount As Decimal
    Private strSubVoucherCode As String
    Private strVoucherObjNo As String
    Private strVoucherBankNo As String
    Private strVInvoCode As String
    Private strVOverCode As String
    Private lVPayType As Integer
    Private lVCurrType As Integer
    ''' <summary>
    ''' Direction switch used by all line generators: 0 takes one branch and every other value takes
    ''' the other. ClearData defaults it to 1.
    ''' </summary>
    Private lVCdtDbtType As Integer
    Private lVOverFlag As Integer
    Private dtVOverDate As Date
    Private strVOverPersonNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' CheckVoucherTotal sets this column to the sum of VouDebitFee over the voucher's lines, and
    ''' VPayMakeCreditAmount to the sum of VouCreditFee.
    ''' </summary>
    Private cVPayMakeAmount As Decimal
    Private cVPayMakeCreditAmount As Decimal
    ''' <summary>
    ''' Amount in the bank's currency. SaveToDB derives VPayFeeAmount from it, MakeVoucherFeeAccLog
    ''' uses it for the header line, and PrePayMakeAcc subtracts VOverFeeAmount from it.
    ''' </summary>
    Private cVInitFeeAmount As Decimal
    ''' <summary>
    ''' CheckVoucherTotal sets this column to the sum of SysAccOverLog.FinAmount for the voucher.
    ''' </summary>
    Private cVBankFeeAmount As Decimal
    ''' <summary>
    ''' SaveToDB does not keep a caller's value here: it overwrites the field with the currency
    ''' VoucherGetBankCurr returns for VoucherBankNo before building the SQL.
    ''' </summary>
    Private lVInitCurrType As Integer
    Private lVoucherStatus As Integer
    Private cExchLostAmount As Decimal
    Private lAccountID As Integer
    Private cPrePayAmount As Decimal
    Private lVBankFeeCurrType As Integer
    Private cPrePayOverAmount As Decimal


    '本地对象属性
    Public Property VoucherID() As Integer
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike every other setter, this one neither compares nor calls ChangeObjStatus.
            ' Changing the key on an Exist object leaves it Exist, so SaveToDB writes nothing. The
            ' value is the key GetUpdateSQL targets and the default key for LoadFromDB,
            ' CopyFromDB, Delete and CheckVoucherTotal.
            lVoucherID = Value
        End Set
    End Property

    ''' <summary>
    ''' Pattern shared by the setters below: the field is written and ChangeObjStatus called only
    ''' when the new value differs. Assigning an unchanged value therefore keeps an Exist object
    ''' from being updated.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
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
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherDate() As Date
        Get
            VoucherDate = dtVoucherDate
        End Get
        Set(ByVal Value As Date)
            If dtVoucherDate <> Value Then
                dtVoucherDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherCode() As String
        Get
            VoucherCode = strVoucherCode
        End Get
        Set(ByVal Value As String)
            If strVoucherCode <> Value Then
                strVoucherCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherNote() As String
        Get
            VoucherNote = strVoucherNote
        End Get
        Set(ByVal Value As String)
            If strVoucherNote <> Value Then
                strVoucherNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '默认为账单ID
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '是否作为 1为费用冲减（明细数小于0会自动置0）
    Public Property VoucherType() As Integer
        Get
            ' In MakeVoucherFeeAccLog, 0 takes the header line's account code from the bank via
            ' VoucherCvtObjToFinCode. Any other value picks a fixed code by currency instead.
            VoucherType = lVoucherType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherType <> Value Then
                lVoucherType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any value above 0 makes Delete, MakeVoucherFeeAccLog and MakeVoucherFeeAccLogCancel refuse
    ''' to run.
    ''' </summary>
    Public Property TransFlag() As Integer
        Get
            TransFlag = lTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lTransFlag <> Value Then
                lTransFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransDate() As Date
        Get
            TransDate = dtTransDate
        End Get
        Set(ByVal Value As Date)
            If dtTransDate <> Value Then
                dtTransDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDExchangRate() As Decimal
        Get
            USDExchangRate = cUSDExchangRate
        End Get
        Set(ByVal Value As Decimal)
            If cUSDExchangRate <> Value Then
                cUSDExchangRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VPayFeeAmount() As Decimal
        Get
            VPayFeeAmount = cVPayFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cVPayFeeAmount <> Value Then
                cVPayFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VOverFeeAmount() As Decimal
        Get
            VOverFeeAmount = cVOverFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cVOverFeeAmount <> Value Then
                cVOverFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubVoucherCode() As String
        Get
            SubVoucherCode = strSubVoucherCode
        End Get
        Set(ByVal Value As String)
            If strSubVoucherCode <> Value Then
                strSubVoucherCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherObjNo() As String
        Get
            VoucherObjNo = strVoucherObjNo
        End Get
        Set(ByVal Value As String)
            If strVoucherObjNo <> Value Then
                strVoucherObjNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherBankNo() As String
        Get
            VoucherBankNo = strVoucherBankNo
        End Get
        Set(ByVal Value As String)
            If strVoucherBankNo <> Value Then
                strVoucherBankNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VInvoCode() As String
        Get
            VInvoCode = strVInvoCode
        End Get
        Set(ByVal Value As String)
            If strVInvoCode <> Value Then
                strVInvoCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VOverCode() As String
        Get
            VOverCode = strVOverCode
        End Get
        Set(ByVal Value As String)
            If strVOverCode <> Value Then
                strVOverCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VPayType() As Integer
        Get
            VPayType = lVPayType
        End Get
        Set(ByVal Value As Integer)
            If lVPayType <> Value Then
                lVPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VCurrType() As Integer
        Get
            VCurrType = lVCurrType
        End Get
        Set(ByVal Value As Integer)
            If lVCurrType <> Value Then
                lVCurrType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VCdtDbtType() As Integer
        Get
            VCdtDbtType = lVCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lVCdtDbtType <> Value Then
                lVCdtDbtType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MakeVoucherFeeAccLog refuses to run while this is above 0. OverVoucher's closing UPDATE sets
    ''' the column to 1 only where it is still 0.
    ''' </summary>
    Public Property VOverFlag() As Integer
        Get
            VOverFlag = lVOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lVOverFlag <> Value Then
                lVOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VOverDate() As Date
        Get
            VOverDate = dtVOverDate
        End Get
        Set(ByVal Value As Date)
            If dtVOverDate <> Value Then
                dtVOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VOverPersonNo() As String
        Get
            VOverPersonNo = strVOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strVOverPersonNo <> Value Then
                strVOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VPayMakeAmount() As Decimal
        Get
            VPayMakeAmount = cVPayMakeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cVPayMakeAmount <> Value Then
                cVPayMakeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VPayMakeCreditAmount() As Decimal
        Get
            VPayMakeCreditAmount = cVPayMakeCreditAmount
        End Get
        Set(ByVal Value As Decimal)
            If cVPayMakeCreditAmount <> Value Then
                cVPayMakeCreditAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VInitFeeAmount() As Decimal
        Get
            VInitFeeAmount = cVInitFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cVInitFeeAmount <> Value Then
                cVInitFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VBankFeeAmount() As Decimal
        Get
            VBankFeeAmount = cVBankFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cVBankFeeAmount <> Value Then
                cVBankFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherStatus() As Decimal
        Get
            VoucherStatus = lVoucherStatus
        End Get
        Set(ByVal Value As Decimal)
            If lVoucherStatus <> Value Then
                lVoucherStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VInitCurrType() As Integer
        Get
            VInitCurrType = lVInitCurrType
        End Get
        Set(ByVal Value As Integer)
            If lVInitCurrType <> Value Then
                lVInitCurrType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherBizType() As Integer
        Get
            VoucherBizType = lVoucherBizType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherBizType <> Value Then
                lVoucherBizType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' OverVoucher branches on this. 0 builds lines from SysAccOverLog through
    ''' MakeVoucherFeeAccLog; anything else builds them from SvcOrderFee through
    ''' MakeVoucherFeeOrderFee. MakeVoucherOBL sets it to 1 on the vouchers it creates.
    ''' </summary>
    Public Property VoucherFinType() As Integer
        Get
            VoucherFinType = lVoucherFinType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherFinType <> Value Then
                lVoucherFinType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExchLostAmount() As Decimal
        Get
            ExchLostAmount = cExchLostAmount
        End Get
        Set(ByVal Value As Decimal)
            If cExchLostAmount <> Value Then
                cExchLostAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Key of the SvcAccount that PrePayMakeAcc creates for a prepayment; values below 1 mean no
    ''' account yet, and ClearData uses -1. MakeVoucherFeeAccLogCancel inspects this account before
    ''' deleting lines.
    ''' </summary>
    Public Property AccountID() As Integer
        Get
            AccountID = lAccountID
        End Get
        Set(ByVal Value As Integer)
            If lAccountID <> Value Then
                lAccountID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' PrePayMakeAcc writes the column directly as VInitFeeAmount minus VOverFeeAmount, so the
    ''' table value is replaced the next time MakeVoucherFeeAccLog runs.
    ''' </summary>
    Public Property PrePayAmount() As Decimal
        Get
            PrePayAmount = cPrePayAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPrePayAmount <> Value Then
                cPrePayAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrePayOverAmount() As Decimal
        Get
            PrePayOverAmount = cPrePayOverAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPrePayOverAmount <> Value Then
                cPrePayOverAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VBankFeeCurrType() As Integer
        Get
            VBankFeeCurrType = lVBankFeeCurrType
        End Get
        Set(ByVal Value As Integer)
            If lVBankFeeCurrType <> Value Then
                lVBankFeeCurrType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative key falls back to the current VoucherID; if that is also negative, nothing is
    ''' read. On success the key and status Exist are set. Any failure, including a missing row or
    ''' no connection, runs ClearData, so the object ends New with VoucherID -1 instead of
    ''' half-filled.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo DataError

        If lKey < 0 Then lKey = lVoucherID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lVoucherID = lKey
                LoadFromDB = True
            Else
                GoTo DataError
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DataError
        End If

        ' Status is set only after a complete read. It is assigned directly because LoadDataFromDB
        ' fills the fields without going through the setters.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Exist

        Exit Function

' Resets the object before recording the failure, so a caller that ignores the False return sees
' empty fields rather than a mix of old and new values.
DataError:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate: the field values of row lKey are kept while the key becomes
    ''' -1 and the status New. Returns False when no key is available or the load fails; in that
    ''' case LoadFromDB has already cleared the object.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lVoucherID
        If lKey < 0 Then
            CopyFromDB = False
        Else
            ' When the same key is already loaded, it is not read again; lVoucherID becomes -1 and
            ' the state New, as after a reload. The next SaveToDB inserts and sets the new key, so
            ' the stored source row is not changed.
            If lKey = lVoucherID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Exist Then
                '当前已经加载的对象，返回已经加载的值
                lVoucherID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
                CopyFromDB = True
            Else
                '当前没有加载的对象，重新加载数据库值
                If LoadFromDB(lKey) Then
                    lVoucherID = -1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes according to lObjStatus. Both write paths first recompute the bank currency and,
    ''' where needed, the rate and VPayFeeAmount, so these three fields are derived rather than
    ''' taken as set. Example: bank currency 2, rate left at 0, VInitFeeAmount 100 and a table rate
    ''' of 7.2 give USDExchangRate 7.2 and VPayFeeAmount 720 after VoucherFormatMoney. With a rate
    ''' of 6.9 already set, the rate and VPayFeeAmount stay as they are.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo DataError
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                ' Insert path. SetFlowNo runs only here, so an empty VoucherCode is filled on the
                ' first save and an updated voucher keeps its code.
                Case CalvoBex.SysConst.SysObjStatusConstants.Status_New
                    '插入数据
                    SetFlowNo()
                    lVInitCurrType = VoucherGetBankCurr(G_objService, strVoucherBankNo)
                    ' Bank currency 0: the rate is forced to 1 and the converted amount equals the
                    ' initial amount, whatever rate was set before.
                    If lVInitCurrType = 0 Then
                        cUSDExchangRate = 1
                        cVPayFeeAmount = cVInitFeeAmount
                    ElseIf CType(cUSDExchangRate, Double) = 0 Or CType(cUSDExchangRate, Double) = 1 Then
                        cUSDExchangRate = GetDefTsExchRateNew(lVInitCurrType, " And ExchDate<='" & Format(dtVoucherDate, "yyyy-MM-dd") & "'")
                        cVPayFeeAmount = VoucherFormatMoney(cVInitFeeAmount * cUSDExchangRate)
                    End If
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key. A result of 0 or
                    ' less is treated as a failed insert, so the status stays New and a later save
                    ' tries to insert again.
                    lVoucherID = G_objService.DB_GetInsertID(strSQL)
                    If lVoucherID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Exist
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo DataError
                    End If
                ' Same derivation as the insert path, but without SetFlowNo, followed by an UPDATE
                ' keyed on lVoucherID.
                Case CalvoBex.SysConst.SysObjStatusConstants.Status_Modify
                    '更新数据
                    lVInitCurrType = VoucherGetBankCurr(G_objService, strVoucherBankNo)
                    If lVInitCurrType = 0 Then
                        cUSDExchangRate = 1
                        cVPayFeeAmount = cVInitFeeAmount
                    ElseIf CType(cUSDExchangRate, Double) = 0 Or CType(cUSDExchangRate, Double) = 1 Then
                        cUSDExchangRate = GetDefTsExchRateNew(lVInitCurrType, " And ExchDate<='" & Format(dtVoucherDate, "yyyy-MM-dd") & "'")
                        cVPayFeeAmount = VoucherFormatMoney(cVInitFeeAmount * cUSDExchangRate)
                    End If
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Exist
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo DataError
                    End If
                ' Nothing has changed since the load or save, so no SQL runs and the call still
                ' reports success.
                Case CalvoBex.SysConst.SysObjStatusConstants.Status_Exist
                    SaveToDB = True
                ' Status_Del and any other state cannot be saved; the object must be reset with
                ' ClearData or reloaded first.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo DataError
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DataError
        End If
        Exit Function

DataError:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by key (default: the current VoucherID) only when the row exists, TransFlag is 0,
    ''' and no FinVoucherFee or SysAccOverLog rows reference it. Each refusal sets strErrorMsg and
    ''' leaves the default False. LoadDataFromDB overwrites the in-memory fields with the stored row
    ''' before the checks, so unsaved edits are lost even when deletion is refused.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim tmpRS As Recordset

        On Error GoTo DataError

        If lKey < 0 Then lKey = lVoucherID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            If Not LoadDataFromDB(lKey) Then
                strErrorMsg = "LoadDataFromDB错误!"
                Exit Function
            End If
        End If

        '2、检查是否可以删除
        If lTransFlag > 0 Then
            strErrorMsg = "已经导出财务软件，不可删除!"
            Exit Function
        End If
        ' Any line item blocks deletion; MakeVoucherFeeAccLogCancel deletes a voucher's lines.
        strSQL = "Select VoucherFeeID From FinVoucherFee Where VoucherID=" & CStr(lKey)
        tmpRS = G_objService.DB_ExecSelectSQL(strSQL)
        If Not tmpRS.EOF Then
            strErrorMsg = "已有科目明细，不可删除!"
            Exit Function
        End If
        ' Reconciliation rows that reference the voucher also block deletion.
        strSQL = "Select AccOverLogID From SysAccOverLog Where VoucherID=" & CStr(lKey)
        tmpRS = G_objService.DB_ExecSelectSQL(strSQL)
        If Not tmpRS.EOF Then
            strErrorMsg = "已有销账明细，不可删除!"
            Exit Function
        End If


        Delete = False
        If G_objService.DB_IsConnect Then
            ' Two statements in one batch, separated by a line break. The voucher row is removed,
            ' and every SvcOrderFee pointing at it is released back to VoucherID -1, the value
            ' MakeVoucherOBL selects as unassigned.
            strSQL = "Delete From FinVoucher Where VoucherID= " & CStr(lKey) & vbCrLf
            strSQL = strSQL & "Update SvcOrderFee Set VoucherID=-1 Where VoucherID=" & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                ' DeleteVoucherOther removes any FinVoucherFee rows one by one through
                ' FinVoucherFee.Delete. Once the batch has succeeded, the method returns True
                ' whatever that call reports.
                Delete = DeleteVoucherOther(lKey)
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DataError
            End If
            Delete = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DataError
        End If

        ' Resets the object to New with VoucherID -1 after a successful delete, so reusing it for
        ' SaveToDB inserts a new row.
        ClearData()
        Exit Function

DataError:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills the private fields from the FinVoucher row without touching lVoucherID or lObjStatus,
    ''' leaving the state decision to callers. Column values pass through DB_MyDate, SB_MyTrim and
    ''' SB_MyVal to become dates, strings and numbers. Delete, the Make... methods,
    ''' CheckVoucherTotal and OverVoucher call it to refresh the fields they read, which replaces
    ''' any unsaved in-memory edits.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset
        On Error GoTo DataError

        rsData = G_objService.DB_ExecSelectSQL("Select * From FinVoucher Where VoucherID = " & CStr(lKey))
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        ' Set before the field reads so a complete read returns True. A failing read jumps to
        ' DataError, which sets False and closes the recordset if it is still open.
        LoadDataFromDB = True

        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtVoucherDate = G_objService.DB_MyDate(rsData.Fields("VoucherDate").Value)
        strVoucherCode = G_objService.SB_MyTrim(rsData.Fields("VoucherCode").Value)
        strVoucherNote = G_objService.SB_MyTrim(rsData.Fields("VoucherNote").Value)
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        lVoucherType = G_objService.SB_MyVal(rsData.Fields("VoucherType").Value)
        lVoucherBizType = G_objService.SB_MyVal(rsData.Fields("VoucherBizType").Value)
        lVoucherFinType = G_objService.SB_MyVal(rsData.Fields("VoucherFinType").Value)
        lTransFlag = G_objService.SB_MyVal(rsData.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(rsData.Fields("TransDate").Value)
        cUSDExchangRate = G_objService.SB_MyVal(rsData.Fields("USDExchangRate").Value)
        cVPayFeeAmount = G_objService.SB_MyVal(rsData.Fields("VPayFeeAmount").Value)
        cVOverFeeAmount = G_objService.SB_MyVal(rsData.Fields("VOverFeeAmount").Value)
        strSubVoucherCode = G_objService.SB_MyTrim(rsData.Fields("SubVoucherCode").Value)
        strVoucherObjNo = G_objService.SB_MyTrim(rsData.Fields("VoucherObjNo").Value)
        strVoucherBankNo = G_objService.SB_MyTrim(rsData.Fields("VoucherBankNo").Value)
        strVInvoCode = G_objService.SB_MyTrim(rsData.Fields("VInvoCode").Value)
        strVOverCode = G_objService.SB_MyTrim(rsData.Fields("VOverCode").Value)
        lVPayType = G_objService.SB_MyVal(rsData.Fields("VPayType").Value)
        lVCurrType = G_objService.SB_MyVal(rsData.Fields("VCurrType").Value)
        lVCdtDbtType = G_objService.SB_MyVal(rsData.Fields("VCdtDbtType").Value)
        lVOverFlag = G_objService.SB_MyVal(rsData.Fields("VOverFlag").Value)
        dtVOverDate = G_objService.DB_MyDate(rsData.Fields("VOverDate").Value)
        strVOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("VOverPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        cVPayMakeAmount = G_objService.SB_MyVal(rsData.Fields("VPayMakeAmount").Value)
        cVInitFeeAmount = G_objService.SB_MyVal(rsData.Fields("VInitFeeAmount").Value)
        cVBankFeeAmount = G_objService.SB_MyVal(rsData.Fields("VBankFeeAmount").Value)
        lVInitCurrType = G_objService.SB_MyVal(rsData.Fields("VInitCurrType").Value)
        lVoucherStatus = G_objService.SB_MyVal(rsData.Fields("VoucherStatus").Value)
        cVPayMakeCreditAmount = G_objService.SB_MyVal(rsData.Fields("VPayMakeCreditAmount").Value)
        cExchLostAmount = G_objService.SB_MyVal(rsData.Fields("ExchLostAmount").Value)
        lAccountID = G_objService.SB_MyVal(rsData.Fields("AccountID").Value)
        cPrePayAmount = G_objService.SB_MyVal(rsData.Fields("PrePayAmount").Value)
        lVBankFeeCurrType = G_objService.SB_MyVal(rsData.Fields("VBankFeeCurrType").Value)
        rsData.Close()
        Exit Function

DataError:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE for every persisted column, keyed on lVoucherID. Dates are written as
    ''' yyyy-MM-dd HH:mm:ss text in quotes, strings go through SB_FormatSQLString inside quotes, and
    ''' numbers are written with CStr. A new persisted field must be added here, in GetInsertSQL and
    ''' in LoadDataFromDB.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update FinVoucher Set "
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "VoucherDate='" & Format(dtVoucherDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VoucherCode='" & G_objService.SB_FormatSQLString(strVoucherCode) & "',"
        strSQL = strSQL & "VoucherNote='" & G_objService.SB_FormatSQLString(strVoucherNote) & "',"
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "VoucherType=" & CStr(lVoucherType) & ","
        strSQL = strSQL & "VoucherBizType=" & CStr(lVoucherBizType) & ","
        strSQL = strSQL & "VoucherFinType=" & CStr(lVoucherFinType) & ","
        strSQL = strSQL & "TransFlag=" & CStr(lTransFlag) & ","
        strSQL = strSQL & "TransDate='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "USDExchangRate=" & CStr(cUSDExchangRate) & ","
        strSQL = strSQL & "VPayFeeAmount=" & CStr(cVPayFeeAmount) & ","
        strSQL = strSQL & "VOverFeeAmount=" & CStr(cVOverFeeAmount) & ","
        strSQL = strSQL & "SubVoucherCode='" & G_objService.SB_FormatSQLString(strSubVoucherCode) & "',"
        strSQL = strSQL & "VoucherObjNo='" & G_objService.SB_FormatSQLString(strVoucherObjNo) & "',"
        strSQL = strSQL & "VoucherBankNo='" & G_objService.SB_FormatSQLString(strVoucherBankNo) & "',"
        strSQL = strSQL & "VInvoCode='" & G_objService.SB_FormatSQLString(strVInvoCode) & "',"
        strSQL = strSQL & "VOverCode='" & G_objService.SB_FormatSQLString(strVOverCode) & "',"
        strSQL = strSQL & "VPayType=" & CStr(lVPayType) & ","
        strSQL = strSQL & "VCurrType=" & CStr(lVCurrType) & ","
        strSQL = strSQL & "VCdtDbtType=" & CStr(lVCdtDbtType) & ","
        strSQL = strSQL & "VOverFlag=" & CStr(lVOverFlag) & ","
        strSQL = strSQL & "VOverDate='" & Format(dtVOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VOverPersonNo='" & G_objService.SB_FormatSQLString(strVOverPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "VPayMakeAmount=" & CStr(cVPayMakeAmount) & ","
        strSQL = strSQL & "VInitFeeAmount=" & CStr(cVInitFeeAmount) & ","
        strSQL = strSQL & "VBankFeeAmount=" & CStr(cVBankFeeAmount) & ","
        strSQL = strSQL & "VInitCurrType=" & CStr(lVInitCurrType) & ","
        strSQL = strSQL & "VoucherStatus=" & CStr(lVoucherStatus) & ","
        strSQL = strSQL & "VPayMakeCreditAmount=" & CStr(VPayMakeCreditAmount) & ","
        strSQL = strSQL & "ExchLostAmount=" & CStr(cExchLostAmount) & ","
        strSQL = strSQL & "AccountID=" & CStr(lAccountID) & ","
        strSQL = strSQL & "PrePayAmount=" & CStr(cPrePayAmount) & ","
        ' The last assignment has no trailing comma, so a column added after it needs a comma
        ' added here.
        strSQL = strSQL & "VBankFeeCurrType=" & CStr(lVBankFeeCurrType) & ""

        strSQL = strSQL & " Where VoucherID=" & CStr(lVoucherID)

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the VALUES list are matched by position, 36 entries each, so an entry
    ''' added to one must go at the same place in the other. VoucherID is not listed; DB_GetInsertID
    ''' supplies the key after the insert.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into FinVoucher ("
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "VoucherDate,"
        strSQL = strSQL & "VoucherCode,"
        strSQL = strSQL & "VoucherNote,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "VoucherType,"
        strSQL = strSQL & "VoucherBizType,"
        strSQL = strSQL & "VoucherFinType,"
        strSQL = strSQL & "TransFlag,"
        strSQL = strSQL & "TransDate,"
        strSQL = strSQL & "USDExchangRate,"
        strSQL = strSQL & "VPayFeeAmount,"
        strSQL = strSQL & "VOverFeeAmount,"
        strSQL = strSQL & "SubVoucherCode,"
        strSQL = strSQL & "VoucherObjNo,"
        strSQL = strSQL & "VoucherBankNo,"
        strSQL = strSQL & "VInvoCode,"
        strSQL = strSQL & "VOverCode,"
        strSQL = strSQL & "VPayType,"
        strSQL = strSQL & "VCurrType,"
        strSQL = strSQL & "VCdtDbtType,"
        strSQL = strSQL & "VOverFlag,"
        strSQL = strSQL & "VOverDate,"
        strSQL = strSQL & "VOverPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "VPayMakeAmount,"
        strSQL = strSQL & "VInitFeeAmount,"
        strSQL = strSQL & "VBankFeeAmount,"
        strSQL = strSQL & "VInitCurrType,"
        strSQL = strSQL & "VoucherStatus,"
        strSQL = strSQL & "VPayMakeCreditAmount,"
        strSQL = strSQL & "ExchLostAmount,"
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "PrePayAmount,"
        strSQL = strSQL & "VBankFeeCurrType"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtVoucherDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherNote) & "',"
        strSQL = strSQL & "" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "" & CStr(lVoucherType) & ","
        strSQL = strSQL & "" & CStr(lVoucherBizType) & ","
        strSQL = strSQL & "" & CStr(lVoucherFinType) & ","
        strSQL = strSQL & "" & CStr(lTransFlag) & ","
        strSQL = strSQL & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & CStr(cUSDExchangRate) & ","
        strSQL = strSQL & "" & CStr(cVPayFeeAmount) & ","
        strSQL = strSQL & "" & CStr(cVOverFeeAmount) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubVoucherCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherObjNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherBankNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVInvoCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVOverCode) & "',"
        strSQL = strSQL & "" & CStr(lVPayType) & ","
        strSQL = strSQL & "" & CStr(lVCurrType) & ","
        strSQL = strSQL & "" & CStr(lVCdtDbtType) & ","
        strSQL = strSQL & "" & CStr(lVOverFlag) & ","
        strSQL = strSQL & "'" & Format(dtVOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "" & CStr(cVPayMakeAmount) & ","
        strSQL = strSQL & "" & CStr(cVInitFeeAmount) & ","
        strSQL = strSQL & "" & CStr(cVBankFeeAmount) & ","
        strSQL = strSQL & "" & CStr(lVInitCurrType) & ","
        strSQL = strSQL & "" & CStr(lVoucherStatus) & ","
        strSQL = strSQL & "" & CStr(cVPayMakeCreditAmount) & ","
        strSQL = strSQL & "" & CStr(cExchLostAmount) & ","
        strSQL = strSQL & "" & CStr(lAccountID) & ","
        strSQL = strSQL & "" & CStr(cPrePayAmount) & ","
        strSQL = strSQL & "" & CStr(lVBankFeeCurrType) & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value and the state to New. Other code tests for these
    ''' sentinels: VoucherID, OrderBillID and AccountID at -1, dates at 1900-01-01 (OverVoucher and
    ''' GetDefaultExch treat dates before 1910 as unset), and VCdtDbtType at 1.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
        lVoucherID = -1
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtVoucherDate = CDate("1900-01-01")
        strVoucherCode = ""
        strVoucherNote = ""
        lOrderBillID = -1
        lVoucherType = 0
        lVoucherBizType = 0
        lVoucherFinType = 0
        lTransFlag = 0
        dtTransDate = CDate("1900-01-01")
        cUSDExchangRate = 0
        cVPayFeeAmount = 0
        cVOverFeeAmount = 0
        strSubVoucherCode = ""
        strSubVoucherCode = ""
        strVoucherObjNo = ""
        strVoucherBankNo = ""
        strVInvoCode = ""
        strVOverCode = ""
        lVPayType = 0
        lVCurrType = 0
        lVCdtDbtType = 1
        lVOverFlag = 0
        dtVOverDate = CDate("1900-01-01")
        strVOverPersonNo = ""
        strDepartmentNo = ""
        cVPayMakeAmount = 0
        cVPayMakeCreditAmount = 0
        cVInitFeeAmount = 0
        cVBankFeeAmount = 0
        lVInitCurrType = 0
        lVoucherStatus = 0
        cExchLostAmount = 0
        lAccountID = -1
        cPrePayAmount = 0
        lVBankFeeCurrType = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Exist moves to Modify. New stays New, so edits made before the first save still end in
    ''' an INSERT; Modify and Del are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_New

            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Modify

            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Exist
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Modify

            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Del

        End Select
    End Sub

    ''' <summary>
    ''' Keeps any existing VoucherCode. Otherwise it asks FL_GenerateFlowNo for a number of kind 14;
    ''' an empty result leaves the code empty, and the insert still proceeds.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim strFlowNo As String

        If strVoucherCode = "" Then
            strFlowNo = G_objService.FL_GenerateFlowNo(14, "")
            If strFlowNo = "" Then
            Else
                strVoucherCode = strFlowNo
            End If
        End If
    End Sub


    '0，重新检查账单和账款是否平衡，不平衡则更改账款金额
    Public Function CheckVoucherTotal(Optional ByVal lVouID As Integer = -1) As Boolean
        Dim strSQL As String
        Dim strSubSQL As String

        ' Recomputes four totals in the stored row from its child tables in one UPDATE and returns
        ' that statement's result. Keys below 1 fall back to the current VoucherID and then return
        ' False. The in-memory amount fields keep the values LoadDataFromDB read before the
        ' UPDATE.
        If lVouID < 1 Then lVouID = lVoucherID
        If lVouID < 1 Then
            CheckVoucherTotal = False
            Exit Function
        End If

        ' Loaded for lVCdtDbtType, which picks the sign convention below. The return value is not
        ' checked, so a missing row leaves the current field value in effect.
        LoadDataFromDB(lVouID)


        ' Each subquery's SUM is NULL when there are no child rows, so a voucher without lines or
        ' reconciliation rows gets NULL in those columns.
        strSQL = "Update FinVoucher Set"
        strSQL = strSQL & " VPayMakeAmount=(Select SUM(VouDebitFee) From FinVoucherFee Where FinVoucherFee.VoucherID=" & CStr(lVouID) & "),"
        strSQL = strSQL & " VPayMakeCreditAmount=(Select SUM(VouCreditFee) From FinVoucherFee Where FinVoucherFee.VoucherID=" & CStr(lVouID) & "),"
        strSQL = strSQL & " VBankFeeAmount=(Select SUM(FinAmount) From SysAccOverLog Where SysAccOverLog.VoucherID=" & CStr(lVouID) & "),"
        ' Direction 1: SysAccOverLog rows on accounts with CreditDebitType 1 add PayAmount, and
        ' other rows subtract OverFee. Example: a PayAmount of 300 on a type-1 account and an
        ' OverFee of 50 on a type-0 account give 250; the other branch mirrors the signs and gives
        ' -250.
        If lVCdtDbtType = 1 Then
            strSubSQL = " VOverFeeAmount=(Select Sum(CASE SvcAccount.CreditDebitType WHEN 1 THEN SysAccOverLog.PayAmount ELSE  -SysAccOverLog.OverFee END) From SysAccOverLog,SvcAccount Where SysAccOverLog.AccountID=SvcAccount.AccountID and SysAccOverLog.VoucherID=" & lVouID.ToString & ")"
        Else
            strSubSQL = " VOverFeeAmount=(Select Sum(CASE SvcAccount.CreditDebitType WHEN 1 THEN -SysAccOverLog.PayAmount ELSE  SysAccOverLog.OverFee END) From SysAccOverLog,SvcAccount Where SysAccOverLog.AccountID=SvcAccount.AccountID and SysAccOverLog.VoucherID=" & lVouID.ToString & ")"
        End If
        strSQL = strSQL & strSubSQL
        strSQL = strSQL & " Where FinVoucher.VoucherID=" & CStr(lVouID)
        CheckVoucherTotal = G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function

    '1、检查各账单的费用和费用分摊的总金额是否相等 
    Private Function CheckVoucherOver(ByVal lVouID As Integer) As Boolean
        Dim bOK As Boolean

        bOK = True
        Return bOK
    End Function

    ''' <summary>
    ''' Deletes the voucher's FinVoucherFee rows one at a time through FinVoucherFee.Delete, so that
    ''' class's own delete logic runs for each line, unlike the bulk DELETE statements used by the
    ''' Make... methods.
    ''' </summary>
    Private Function DeleteVoucherOther(ByVal lVouID As Integer) As Boolean
        Dim clsVoucherFee As FinVoucherFee
        Dim DBRS As Recordset

        clsVoucherFee = New FinVoucherFee
        clsVoucherFee.SetService(G_objService)

        DBRS = G_objService.DB_ExecSelectSQL("Select VoucherFeeID from FinVoucherFee Where VoucherID=" & lVouID.ToString, False)
        Do Until DBRS.EOF
            clsVoucherFee.Delete((DBRS.Fields("VoucherFeeID").Value))
            DBRS.MoveNext()
        Loop

    End Function

    '3、更新销账关系（反向更新，更新单号和收付日期）:

    Public Function OverVoucher(ByVal lVouID As Integer, Optional ByVal strOpDate As String = "1900-01-01", Optional ByVal strOpNo As String = "") As Boolean

        ' Closes a voucher: regenerates its lines from the source chosen by VoucherFinType, then
        ' stamps VOverFlag, VOverDate and VOverPersonNo. Returns False for keys below 1 or when
        ' line generation fails; otherwise it returns the CheckVoucherOver result.
        If lVouID < 1 Then
            OverVoucher = False
            Exit Function
        End If

        Dim bOK As Boolean
        Dim strSQL As String

        bOK = False
        strSQL = ""

        ' An empty operator number defaults to LG_GetParaStr(101), the same value the line
        ' generators store as MakingPersonNo.
        If strOpNo.Length = 0 Then strOpNo = G_objService.LG_GetParaStr(101)

        ' The default 1900-01-01, or any value DB_MyDate reads as earlier than 1910, is replaced
        ' by the current time from SB_GetTimeNow.
        If G_objService.DB_MyDate(strOpDate) < CDate("1910-01-01") Then
            strOpDate = G_objService.SB_GetTimeNow()
        End If

        ' Loaded so that VoucherFinType reflects the stored row. A failed load is ignored, and the
        ' field keeps whatever value it already had.
        If Not LoadDataFromDB(lVouID) Then
        End If
        '原始凭证
        If VoucherFinType = 0 Then


            bOK = CheckVoucherOver(lVouID)
            If bOK Then

                If MakeVoucherFeeAccLog(lVouID) Then

                    ' The VOverFlag=0 condition makes the stamp apply once: a voucher that is
                    ' already closed keeps its original date and person. The UPDATE result is not
                    ' checked.
                    strSQL = "Update FinVoucher Set VOverFlag=1,VOverDate='" & G_objService.SB_FormatSQLString(strOpDate) & "',VOverPersonNo='" & G_objService.SB_FormatSQLString(strOpNo) & "'" & " Where VOverFlag=0 And VoucherID=" & lVouID.ToString
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                Else
                    OverVoucher = False
                    Exit Function
                End If
            End If

        Else
            '订单费用凭证
            bOK = CheckVoucherOver(lVouID)
            If bOK Then

                If MakeVoucherFeeOrderFee(lVouID) Then

                    strSQL = "Update FinVoucher Set VOverFlag=1,VOverDate='" & G_objService.SB_FormatSQLString(strOpDate) & "',VOverPersonNo='" & G_objService.SB_FormatSQLString(strOpNo) & "'" & " Where VOverFlag=0 And VoucherID=" & lVouID.ToString
                    G_objService.DB_ExecUpdateSQL(strSQL, False)

                Else
                    OverVoucher = False
                    Exit Function
                End If
            End If
        End If

        OverVoucher = bOK

    End Function


    ''' <summary>
    ''' Rebuilds a voucher's lines from its SysAccOverLog rows. It deletes the old lines, writes a
    ''' header line for the voucher's own amount, writes one line per reconciliation row plus
    ''' optional ExchAmount and FinAmount lines, then adds the prepayment balancing line and a log
    ''' entry. It refuses keys below 1, missing rows, closed vouchers and exported ones. It returns
    ''' True once it reaches the end, without checking individual SaveToDB results.
    ''' </summary>
    Public Function MakeVoucherFeeAccLog(ByVal lKeyID As Integer) As Boolean
        Dim strSQL As String
        Dim tmpRS As Recordset
        Dim clsVoucherFee As FinVoucherFee


        '1、设置前提条件（存在）
        If lKeyID < 1 Then
            strErrorMsg = "KeyID错误!"
            MakeVoucherFeeAccLog = False
            Exit Function
        Else
            If Not LoadDataFromDB(lKeyID) Then
                strErrorMsg = "LoadDataFromDB错误!"
                MakeVoucherFeeAccLog = False
                Exit Function
            End If
        End If

        '2、检查是否可删除
        If lVOverFlag > 0 Then
            strErrorMsg = "已经完成状态，不可生成!"
            MakeVoucherFeeAccLog = False
            Exit Function
        End If

        If lTransFlag > 0 Then
            strErrorMsg = "已经导出凭证，不可生成!"
            MakeVoucherFeeAccLog = False
            Exit Function
        End If


        ' Existing lines are removed before anything is built, so the method can be rerun without
        ' duplicating lines. If it then exits on the bank-code check below, the voucher is left
        ' with no lines.
        strSQL = "Delete FinVoucherFee Where VoucherID=" & CStr(lKeyID)
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        '1、生成标准费用
        clsVoucherFee = New FinVoucherFee
        ' One FinVoucherFee object is reused for the header and for every row. ClearData(False)
        ' before each use resets it to New, so each SaveToDB inserts a fresh line rather than
        ' updating the previous one.
        clsVoucherFee.SetService(G_objService)
        clsVoucherFee.ClearData(False)
        clsVoucherFee.VoucherID = lKeyID
        clsVoucherFee.FeeObjectNo = strVoucherObjNo
        clsVoucherFee.FeeAmount = cVInitFeeAmount
        clsVoucherFee.CurrencyType = lVInitCurrType
        clsVoucherFee.VouExchRate = cUSDExchangRate
        clsVoucherFee.VouDebitFee = VoucherFormatMoney(clsVoucherFee.FeeAmount * clsVoucherFee.VouExchRate)
        clsVoucherFee.VouFeeAmount = VoucherFormatMoney(cVInitFeeAmount)
        clsVoucherFee.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Object, clsVoucherFee.FeeObjectNo)
        clsVoucherFee.VouFeeCurrType = lVInitCurrType

        ' VoucherType 0 takes the account code from the bank record via VoucherCvtObjToFinCode and
        ' stops with an error if none is set. Other values choose a fixed code by currency, with
        ' currencies 2 to 4 getting an empty code.
        If VoucherType = 0 Then
            clsVoucherFee.FinFeeTypeNo = VoucherCvtObjToFinCode(G_objService, strVoucherBankNo, lVCdtDbtType)
            If clsVoucherFee.FinFeeTypeNo.Length = 0 Then
                strErrorMsg = "请设置相应银行的科目编码!客户（FinCode）供应商（CustomCode）。"
                MakeVoucherFeeAccLog = False
                Exit Function
            End If
        Else

            Select Case clsVoucherFee.CurrencyType
                Case 0
                    clsVoucherFee.FinFeeTypeNo = "100101"
                Case 1
                    clsVoucherFee.FinFeeTypeNo = "100102"
                Case 2
                    clsVoucherFee.FinFeeTypeNo = ""
                Case 3
                    clsVoucherFee.FinFeeTypeNo = ""
                Case 4
                    clsVoucherFee.FinFeeTypeNo = ""
            End Select
        End If

        ' The side depends on direction. 0 puts FeeAmount × VouExchRate on the credit side and
        ' zeroes the debit assigned above; any other value keeps it on the debit side. Example:
        ' 500 at rate 7 gives a credit of 3500 for direction 0.
        If lVCdtDbtType = 0 Then
            clsVoucherFee.VouDebitFee = 0
            clsVoucherFee.VouCreditFee = VoucherFormatMoney(clsVoucherFee.FeeAmount * clsVoucherFee.VouExchRate)
        Else
            clsVoucherFee.VouDebitFee = VoucherFormatMoney(clsVoucherFee.FeeAmount * clsVoucherFee.VouExchRate)
        End If

        ' FeeTypeName is looked up from the chosen code, so this lookup must come after the code
        ' selection.
        clsVoucherFee.FeeTypeName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Table_Const, clsVoucherFee.FinFeeTypeNo)
        ' A zero voucher amount writes no header line; the per-row lines below are still
        ' generated.
        If clsVoucherFee.FeeAmount <> 0 Then
            clsVoucherFee.SaveToDB()
        End If

        '3 根据账单明细和销售发票生成科目明细
        strSQL = "Select SvcAccount.OrderBillID,SvcOrderBill.OrderBillCode,SvcOrderBill.ShippingDate,SvcOrderBill.DRCode,FinCode,SysAccOverLog.AccOverLogID,SvcAccount.AccountID,SvcAccount.AccountObjectNo,SvcAccount.AccountCode,"
        strSQL = strSQL & "SvcAccount.InvoiceType,SysAccOverLog.ExchAmount,SysAccOverLog.FinAmount,SysAccOverLog.OverExchRate,SysAccOverLog.InitExchRate,SysAccOverLog.PayAmount,SysAccOverLog.OverFee,SvcAccount.CurrencyType,SvcAccount.CreditDebitType,SvcAccount.AccExchRate,SysAccOverLog.OverFee,SysAccOverLog.OverInvoCode,SysAccOverLog.PayCurrencyType,"
        strSQL = strSQL & "SvcAccount.TotalFeeAmount,SvcAccount.AccountType,AccountObject.ObjectNameC,SysAccOverLog.MakingDate,SysAccOverLog.OverPayType,SysAccOverLog.OverNote"
        strSQL = strSQL & " From SysAccOverLog,SvcAccount,MTObject As AccountObject,SvcOrderBill Where  SvcAccount.AccountObjectNo *= AccountObject.ObjectNo And SysAccOverLog.AccountID=SvcAccount.AccountID and  SvcAccount.OrderBillID=SvcOrderBill.OrderBillID"
        strSQL = strSQL & " And (SysAccOverLog.VoucherID=" & CStr(lKeyID) & ")"

        tmpRS = G_objService.DB_ExecSelectSQL(strSQL, False)

        Do Until tmpRS.EOF

            '2、生成标准费用
            clsVoucherFee.ClearData(False)
            clsVoucherFee.VoucherID = lKeyID
            clsVoucherFee.FeeObjectNo = G_objService.SB_MyTrim(tmpRS.Fields("AccountObjectNo").Value)
            clsVoucherFee.FeeOjbectName = G_objService.SB_MyTrim(tmpRS.Fields("FinCode").Value)
            clsVoucherFee.OrderBillID = G_objService.SB_MyTrim(tmpRS.Fields("OrderBillID").Value)            '暂定账单ID
            clsVoucherFee.RefCode = G_objService.SB_MyTrim(tmpRS.Fields("OrderBillCode").Value)                    '账单号码
            clsVoucherFee.FentryCode = G_objService.SB_MyTrim(tmpRS.Fields("DRCode").Value)           '提单号
            ' The line amount is the row's OverFee plus FinAmount; for example, 100 and 5 give
            ' 105. The rate is looked up for the account currency as of VoucherDate rather than
            ' taken from the row.
            clsVoucherFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(tmpRS.Fields("OverFee").Value) + G_objService.SB_MyVal(tmpRS.Fields("FinAmount").Value))       '外币费用金额
            clsVoucherFee.CurrencyType = G_objService.SB_MyVal(tmpRS.Fields("CurrencyType").Value)     '外币币种
            clsVoucherFee.VouExchRate = G_objService.SV_GetDefTsExchRate(clsVoucherFee.CurrencyType, 0, " And ExchDate<='" & Format(dtVoucherDate, "yyyy-MM-dd") & "'")      '凭证汇率
            clsVoucherFee.VouFeeCurrType = G_objService.SB_MyVal(tmpRS.Fields("PayCurrencyType").Value)       '初始币种
            clsVoucherFee.CreditDebitType = G_objService.SB_MyVal(tmpRS.Fields("CreditDebitType").Value)        '借贷方向 
            clsVoucherFee.AccOverLogID = G_objService.SB_MyVal(tmpRS.Fields("AccOverLogID").Value)
            clsVoucherFee.MakingDate = Now
            clsVoucherFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            clsVoucherFee.LatestDate = Now
            clsVoucherFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            ' VouFeeAmount records the row's PayAmount, while VouFeeCurrType above comes from
            ' PayCurrencyType.
            clsVoucherFee.VouFeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(tmpRS.Fields("PayAmount").Value))         '初始金额

            ' Account CreditDebitType 0 writes FeeAmount × VouExchRate to the debit side, and any
            ' other value writes it to the credit side. The account code is picked from
            ' CreditDebitType, InvoiceType (0 or other) and currency 0 to 4. A currency outside 0
            ' to 4 matches no case, and FinFeeTypeNo keeps the value ClearData gave it.
            If clsVoucherFee.CreditDebitType = 0 Then
                '应收账单的应收核销生成的费用科目如下：

                If G_objService.SB_MyVal(tmpRS.Fields("InvoiceType").Value) = 0 Then
                    '核算到客户
                    Select Case clsVoucherFee.CurrencyType
                        Case 0
                            clsVoucherFee.FinFeeTypeNo = "220201"
                        Case 1
                            clsVoucherFee.FinFeeTypeNo = "220202"
                        Case 2
                            clsVoucherFee.FinFeeTypeNo = "220204"
                        Case 3
                            clsVoucherFee.FinFeeTypeNo = "220203"
                        Case 4
                            clsVoucherFee.FinFeeTypeNo = "220205"
                    End Select

                Else
                    '核算到客户和发票
                    Select Case clsVoucherFee.CurrencyType
                        Case 0
                            clsVoucherFee.FinFeeTypeNo = "112301"
                        Case 1
                            clsVoucherFee.FinFeeTypeNo = "112302"
                        Case 2
                            clsVoucherFee.FinFeeTypeNo = "112304"
                        Case 3
                            clsVoucherFee.FinFeeTypeNo = "112303"
                        Case 4
                            clsVoucherFee.FinFeeTypeNo = "112305"
                    End Select
                End If

                If lVCdtDbtType = 0 Then
                    clsVoucherFee.VouDebitFee = VoucherFormatMoney(clsVoucherFee.FeeAmount * clsVoucherFee.VouExchRate)
                Else
                    clsVoucherFee.VouDebitFee = VoucherFormatMoney(clsVoucherFee.FeeAmount * clsVoucherFee.VouExchRate)
                End If

            Else
                '应付账单的应付核销生成的费用科目如下：

                If G_objService.SB_MyVal(tmpRS.Fields("InvoiceType").Value) = 0 Then
                    '核算到供应商

                    Select Case clsVoucherFee.CurrencyType
                        Case 0
                            clsVoucherFee.FinFeeTypeNo = "112201"
                        Case 1
                            clsVoucherFee.FinFeeTypeNo = "112202"

                        Case 2
                            clsVoucherFee.FinFeeTypeNo = "112204"
                        Case 3
                            clsVoucherFee.FinFeeTypeNo = "112203"
                        Case 4
                            clsVoucherFee.FinFeeTypeNo = "112205"
                    End Select
                Else
                    '核算到供应商和发票
                    Select Case clsVoucherFee.CurrencyType
                        Case 0
                            clsVoucherFee.FinFeeTypeNo = "220301"
                        Case 1
                            clsVoucherFee.FinFeeTypeNo = "220302"
                        Case 2
                            clsVoucherFee.FinFeeTypeNo = "220304"
                        Case 3
                            clsVoucherFee.FinFeeTypeNo = "220303"
                        Case 4
                            clsVoucherFee.FinFeeTypeNo = "220305"
                    End Select
                End If

                If lVCdtDbtType = 0 Then
                    clsVoucherFee.VouCreditFee = VoucherFormatMoney(clsVoucherFee.FeeAmount * clsVoucherFee.VouExchRate)
                Else
                    clsVoucherFee.VouCreditFee = VoucherFormatMoney(clsVoucherFee.FeeAmount * clsVoucherFee.VouExchRate)
                End If

            End If

            clsVoucherFee.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Object, clsVoucherFee.FeeObjectNo) & " " & clsVoucherFee.RefCode
            clsVoucherFee.FeeTypeName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Table_Const, clsVoucherFee.FinFeeTypeNo)

            ' The row's main line is saved first. The extra lines below copy its object, bill and
            ' reference fields but are written as separate rows.
            clsVoucherFee.SaveToDB()

            ' A non-zero ExchAmount adds a type 0 line, and a non-zero FinAmount adds a type 1
            ' line, each through SubMakeVoucherFee with its own currency and sign rules.
            If G_objService.SB_MyVal(tmpRS.Fields("ExchAmount").Value) <> 0 Then
                SubMakeVoucherFee(0, G_objService.SB_MyVal(tmpRS.Fields("ExchAmount").Value), clsVoucherFee)
            End If

            If G_objService.SB_MyVal(tmpRS.Fields("FinAmount").Value) <> 0 Then
                SubMakeVoucherFee(1, G_objService.SB_MyVal(tmpRS.Fields("FinAmount").Value), clsVoucherFee)
            End If

            tmpRS.MoveNext()

        Loop

        '---------------------------------------------------------------------------------------------------------------
        '生成预收预付科目
        PrePayMakeAcc(lKeyID)

        ' PrePayMakeAcc runs only after every line is saved, because its balancing line uses the
        ' debit-minus-credit total of those lines. The log entry with code 500 is written after
        ' it.
        G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 500, "生成实收实付凭证科目明细!", "", "", "", "", 0D, 0, "", ""), False)

        Return True
    End Function

    ''' <summary>
    ''' Removes all lines of a voucher so they can be rebuilt. It refuses keys below 1, missing
    ''' rows, exported vouchers, and vouchers whose linked prepayment SvcAccount already has a
    ''' non-zero OverFeeAmount. The log entry is written only when the DELETE reports success, and
    ''' that result is returned. VOverFlag and the prepayment account itself are not changed.
    ''' </summary>
    Public Function MakeVoucherFeeAccLogCancel(ByVal lKeyID As Integer) As Boolean
        Dim strSQL As String
        Dim bOK As Boolean
        Dim clsAccount As SvcAccount


        '1、设置前提条件（存在）
        If lKeyID < 1 Then
            strErrorMsg = "KeyID错误!"
            MakeVoucherFeeAccLogCancel = False
            Exit Function
        Else
            If Not LoadDataFromDB(lKeyID) Then
                strErrorMsg = "LoadDataFromDB错误!"
                MakeVoucherFeeAccLogCancel = False
                Exit Function
            End If
        End If

        If lTransFlag > 0 Then
            strErrorMsg = "已经导出财务软件，不可取消!"
            MakeVoucherFeeAccLogCancel = False
            Exit Function
        End If


        ' An account that cannot be loaded does not block the cancel; only a loaded account with
        ' OverFeeAmount other than 0 does.
        If lAccountID > 0 Then
            clsAccount = New SvcAccount
            clsAccount.SetService(G_objService)

            If clsAccount.LoadFromDB(lAccountID) Then
                If System.Math.Abs(clsAccount.OverFeeAmount) > 0 Then
                    strErrorMsg = "对应的预收预付账单已经有核销，不可取消！"
                    MakeVoucherFeeAccLogCancel = False
                    Exit Function
                End If
            End If
        End If

        ' A bulk delete: FinVoucherFee's own Delete logic is not run for these lines.
        strSQL = "Delete FinVoucherFee Where VoucherID=" & CStr(lKeyID)

        bOK = G_objService.DB_ExecUpdateSQL(strSQL, False)

        If bOK Then

            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 500, "取消生成凭证科目明细!", "", "", "", "", 0D, 0, "", ""), False)

        End If

        MakeVoucherFeeAccLogCancel = bOK


    End Function



    ''' <summary>
    ''' Rebuilds a voucher's lines from the SvcOrderFee rows assigned to it. Each fee gets one line,
    ''' with a code chosen by direction and currency, and one balancing line on a fixed code carries
    ''' the summed amount on the opposite side. Each fee line that saves queues an UPDATE setting
    ''' that fee's FinInterfaceID to 1. Returns that batch's result, or False when no fee line
    ''' saved, even though the balancing line and log entry are already written.
    ''' </summary>
    Public Function MakeVoucherFeeOrderFee(ByVal lKeyID As Integer) As Boolean
        Dim strSQL As String
        Dim tmpRS As Recordset
        Dim clsVoucherFee As FinVoucherFee
        Dim cTotalPutAmount As Decimal
        Dim strFeeIDList As String

        If lKeyID < 1 Then
            strErrorMsg = "KeyID错误!"
            MakeVoucherFeeOrderFee = False
            Exit Function
        Else
            If Not LoadDataFromDB(lKeyID) Then
                strErrorMsg = "LoadDataFromDB错误!"
                MakeVoucherFeeOrderFee = False
                Exit Function
            End If
        End If

        strFeeIDList = ""


        ' Existing lines are cleared first so that a rerun does not duplicate them.
        strSQL = "Delete FinVoucherFee Where VoucherID=" & CStr(lKeyID)
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        ' The *= outer join keeps fees whose object has no MTObject row, while the plain join to
        ' SvcOrderBill drops fees without a matching bill.
        strSQL = "Select SvcOrderFee.OrderBillID,SvcOrderBill.OrderBillCode,SvcOrderBill.ShippingDate,SvcOrderBill.DRCode,FinCode,SvcOrderFee.OrderFeeID,SvcOrderFee.FeeObjectNo,SvcOrderFee.FeeAmount,SvcOrderFee.CurrencyType,"
        strSQL = strSQL & "SvcOrderFee.CreditDebitType,SvcOrderFee.ExchangeRate,SvcOrderFee.AccountType,FeeObject.ObjectNameC,SvcOrderFee.FeeNote"
        strSQL = strSQL & " From SvcOrderFee,MTObject As FeeObject,SvcOrderBill Where  SvcOrderFee.FeeObjectNo *= FeeObject.ObjectNo and  SvcOrderFee.OrderBillID=SvcOrderBill.OrderBillID"
        strSQL = strSQL & " And (SvcOrderFee.VoucherID=" & CStr(lKeyID) & ")"

        clsVoucherFee = New FinVoucherFee
        clsVoucherFee.SetService(G_objService)

        cTotalPutAmount = 0
        tmpRS = G_objService.DB_ExecSelectSQL(strSQL, False)

        Do Until tmpRS.EOF

            '2、生成标准费用
            clsVoucherFee.ClearData(False)
            clsVoucherFee.VoucherID = lKeyID
            clsVoucherFee.FeeObjectNo = G_objService.SB_MyTrim(tmpRS.Fields("FeeObjectNo").Value)            '费用产生对象
            clsVoucherFee.FeeOjbectName = G_objService.SB_MyTrim(tmpRS.Fields("FinCode").Value)        '费用对象名称
            clsVoucherFee.OrderBillID = G_objService.SB_MyTrim(tmpRS.Fields("OrderBillID").Value)      '暂定账单ID
            clsVoucherFee.RefCode = G_objService.SB_MyTrim(tmpRS.Fields("OrderBillCode").Value)          '账单号码
            clsVoucherFee.FentryCode = G_objService.SB_MyTrim(tmpRS.Fields("DRCode").Value)                 '提单号
            clsVoucherFee.FeeAmount = G_objService.SB_MyVal(tmpRS.Fields("FeeAmount").Value)      '外币费用金额
            clsVoucherFee.CurrencyType = G_objService.SB_MyVal(tmpRS.Fields("CurrencyType").Value)    '外币币种
            ' VouExchRate goes through GetDefaultExch, which replaces a rate of 0 or about 1 with
            ' one looked up as of the bill's shipping date. The amounts below multiply by the
            ' fee's stored ExchangeRate instead.
            clsVoucherFee.VouExchRate = GetDefaultExch(clsVoucherFee.CurrencyType, G_objService.SB_MyVal(tmpRS.Fields("ExchangeRate").Value), G_objService.DB_MyDate(tmpRS.Fields("ShippingDate").Value))       '凭证汇率
            clsVoucherFee.OrderFeeID = G_objService.SB_MyVal(tmpRS.Fields("OrderFeeID").Value)
            clsVoucherFee.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Object, clsVoucherFee.FeeObjectNo)

            ' Sums the rounded per-line amounts, so the balancing line equals the sum of the
            ' lines. Example: fees of 100 at rate 7 and 50 at rate 1 give lines of 700 and 50 and
            ' a total of 750.
            cTotalPutAmount = cTotalPutAmount + VoucherFormatMoney(G_objService.SB_MyVal(tmpRS.Fields("FeeAmount").Value) * G_objService.SB_MyVal(tmpRS.Fields("ExchangeRate").Value))

            ' Direction 0 posts each fee on the credit side; other directions post it on the debit
            ' side.
            If lVCdtDbtType = 0 Then

                Select Case clsVoucherFee.CurrencyType
                    Case 0
                        clsVoucherFee.FinFeeTypeNo = "220201"
                    Case 1
                        clsVoucherFee.FinFeeTypeNo = "220202"
                    Case 2
                        clsVoucherFee.FinFeeTypeNo = "220203"
                    Case 3
                        clsVoucherFee.FinFeeTypeNo = "220204"
                    Case 4
                        clsVoucherFee.FinFeeTypeNo = "220205"
                End Select

                clsVoucherFee.VouCreditFee = VoucherFormatMoney(G_objService.SB_MyVal(tmpRS.Fields("FeeAmount").Value) * G_objService.SB_MyVal(tmpRS.Fields("ExchangeRate").Value))

            Else

                Select Case clsVoucherFee.CurrencyType
                    Case 0
                        clsVoucherFee.FinFeeTypeNo = "112201"
                    Case 1
                        clsVoucherFee.FinFeeTypeNo = "112202"
                    Case 2
                        clsVoucherFee.FinFeeTypeNo = "112203"
                    Case 3
                        clsVoucherFee.FinFeeTypeNo = "112204"
                    Case 4
                        clsVoucherFee.FinFeeTypeNo = "112205"
                End Select

                clsVoucherFee.VouDebitFee = VoucherFormatMoney(G_objService.SB_MyVal(tmpRS.Fields("FeeAmount").Value) * G_objService.SB_MyVal(tmpRS.Fields("ExchangeRate").Value))

            End If

            '001、重新设置科目编码！
            clsVoucherFee.FeeTypeName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Table_Const, clsVoucherFee.FinFeeTypeNo)
            ' Only fees whose line saved are marked. The statements are collected and run as one
            ' batch after the loop and the balancing line.
            If clsVoucherFee.SaveToDB Then
                strFeeIDList = strFeeIDList & "Update SvcOrderFee Set FinInterfaceID=1 Where OrderFeeID=" & CStr(clsVoucherFee.OrderFeeID) & vbCrLf
            End If

            tmpRS.MoveNext()

        Loop

        ' Balancing line on the opposite side. With the example above, direction 0 gets a debit of
        ' 750 against credits of 700 and 50.
        clsVoucherFee.ClearData(False)
        clsVoucherFee.VoucherID = lKeyID

        If lVCdtDbtType = 0 Then
            clsVoucherFee.FinFeeTypeNo = "640101"
            clsVoucherFee.VouDebitFee = cTotalPutAmount
        Else
            clsVoucherFee.FinFeeTypeNo = "600101"
            clsVoucherFee.VouCreditFee = cTotalPutAmount
        End If
        clsVoucherFee.SaveToDB()

        G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 500, "生成应收应付凭证科目明细!", "", "", "", "", 0D, 0, "", ""), False)

        ' An empty list means no fee line saved, and the method reports False.
        If strFeeIDList.Length > 0 Then
            MakeVoucherFeeOrderFee = G_objService.DB_ExecUpdateSQL(strFeeIDList, False)
        Else
            MakeVoucherFeeOrderFee = False
        End If

    End Function
    ''' <summary>
    ''' Writes one extra line for a reconciliation row, copying object, bill and reference fields
    ''' from oStdFee. Type 0 is written in currency 0 at rate 1: credit when the amount is positive,
    ''' otherwise a debit of its absolute value. Type 1 uses the voucher's initial currency at the
    ''' rate as of VoucherDate: debit when positive, credit otherwise. Example: type 0 with -12.5
    ''' gives a debit of 12.5; type 1 with 2 at rate 7 gives a debit of 14.
    ''' </summary>
    Private Sub SubMakeVoucherFee(ByVal lFeeType As Integer, ByVal dFeeAmount As Decimal, ByVal oStdFee As FinVoucherFee)
        Dim oNewFee As FinVoucherFee

        oNewFee = New FinVoucherFee
        oNewFee.SetService(G_objService)
        oNewFee.ClearData(False)
        oNewFee.VoucherID = oStdFee.VoucherID
        oNewFee.FeeObjectNo = oStdFee.FeeObjectNo
        oNewFee.FeeOjbectName = oStdFee.FeeOjbectName
        oNewFee.OrderBillID = oStdFee.OrderBillID
        oNewFee.RefCode = oStdFee.RefCode
        oNewFee.FentryCode = oStdFee.FentryCode
        oNewFee.FeeAmount = VoucherFormatMoney(dFeeAmount)
        oNewFee.CurrencyType = lVInitCurrType
        oNewFee.VouExchRate = cUSDExchangRate

        ' VouFeeAmount keeps the signed amount, while the debit or credit below is computed from
        ' the absolute amount.
        oNewFee.VouFeeAmount = VoucherFormatMoney(oNewFee.FeeAmount)

        ' The currency and rate assigned above are replaced in both branches: type 0 uses currency
        ' 0 at rate 1, and type 1 uses a fresh rate lookup.
        If lFeeType = 0 Then
            oNewFee.CurrencyType = 0
            oNewFee.VouExchRate = 1

            If dFeeAmount > 0 Then
                oNewFee.VouCreditFee = VoucherFormatMoney(dFeeAmount * oNewFee.VouExchRate)
            Else
                oNewFee.VouDebitFee = VoucherFormatMoney(System.Math.Abs(dFeeAmount) * oNewFee.VouExchRate)
            End If

        Else
            oNewFee.VouFeeCurrType = lVInitCurrType
            oNewFee.VouExchRate = G_objService.SV_GetDefTsExchRate(lVInitCurrType, 0, " And ExchDate<='" & Format(dtVoucherDate, "yyyy-MM-dd") & "'")
            If dFeeAmount > 0 Then
                oNewFee.VouDebitFee = VoucherFormatMoney(System.Math.Abs(dFeeAmount) * oNewFee.VouExchRate)
            Else
                oNewFee.VouCreditFee = VoucherFormatMoney(System.Math.Abs(dFeeAmount) * oNewFee.VouExchRate)
            End If

        End If

        oNewFee.MakingDate = Now
        oNewFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oNewFee.LatestDate = Now
        oNewFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
        ' One fixed account code per type. Other lFeeType values leave the code unset;
        ' MakeVoucherFeeAccLog passes only 0 and 1.
        Select Case lFeeType
            Case 0
                oNewFee.FinFeeTypeNo = "660303"
            Case 1
                oNewFee.FinFeeTypeNo = "660301"
        End Select

        oNewFee.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Object, oStdFee.FeeObjectNo) & " " & oStdFee.RefCode
        oNewFee.FeeTypeName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Table_Const, oNewFee.FinFeeTypeNo)
        oNewFee.SaveToDB()
    End Sub

    ''' <summary>
    ''' Creates up to two vouchers for a comma-separated list of bill IDs. One covers
    ''' CreditDebitType 1 fees and the other CreditDebitType 0 fees, each limited to fees that have
    ''' an account (AccountID&gt;1) but no voucher (VoucherID -1). Each voucher is saved first so
    ''' its new key can be stamped onto those fees and the bills' accounts, after which the fees'
    ''' exchange rates are refreshed.
    ''' </summary>
    Public Function MakeVoucherOBL(ByVal strOBLIDs As String) As Boolean
        Dim intLoop As Integer
        Dim oVoucher As FinVoucher
        Dim rsAccount As Recordset
        Dim strSQL As String
        Dim strWhere As String = ""

        For intLoop = 1 To G_objService.SB_SeperateGetCount(strOBLIDs, ",")
            Dim lOBL As Integer = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strOBLIDs, intLoop, ","))
            ' IDs of 1 or less are skipped.
            If lOBL > 1 Then
                strWhere &= " OR OrderBillID=" & lOBL.ToString
            End If
        Next
        If strWhere.Length > 0 Then
            ' Drops the leading " OR" and wraps the rest in parentheses. Example: IDs 5,7 build "
            ' OR OrderBillID=5 OR OrderBillID=7", which becomes "( OrderBillID=5 OR
            ' OrderBillID=7)". With no usable ID, the method returns False before any database
            ' call.
            strWhere = "(" & Right(strWhere, strWhere.Length - 3) & ")"
        Else
            Return False
        End If

        oVoucher = New FinVoucher
        oVoucher.SetService(G_objService)


        '1、生成应收核销
        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where SvcOrderFee.AccountID>1 And SvcOrderFee.CreditDebitType=1 And SvcOrderFee.VoucherID=-1 And (" & strWhere & ")" & vbCrLf

        ' Used only as an existence test; the selected IDs are not read.
        rsAccount = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsAccount.EOF Then
            oVoucher.VoucherFinType = 1
            oVoucher.VCdtDbtType = 1
            oVoucher.VoucherDate = Now
            oVoucher.MakingDate = Now
            oVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)

            oVoucher.DepartmentNo = G_objService.LG_GetParaStr(100)

            ' The object is New, so SaveToDB inserts and assigns the key that the statements below
            ' need.
            If oVoucher.SaveToDB Then
                ' The key is also stored on this instance, because the exchange-rate statements
                ' below filter on lVoucherID.
                Me.lVoucherID = oVoucher.VoucherID
                MakeVoucherOBL = True
                '2、刷新收费表和账单表
                strSQL = "Update SvcOrderFee Set VoucherID=" & CStr(oVoucher.VoucherID) & " Where SvcOrderFee.AccountID>1 And SvcOrderFee.CreditDebitType=1 And SvcOrderFee.VoucherID=-1 And (" & strWhere & ")" & vbCrLf
                ' SvcAccount rows are matched by the same OrderBillID filter, and only those with
                ' AccVoucherID below 1 are linked to this voucher and marked TransFlag 1.
                strSQL = strSQL & "Update SvcAccount Set AccVoucherID=" & CStr(oVoucher.VoucherID) & ",TransFlag=1,TransDate=GetDate() Where AccVoucherID<1 And (" & strWhere & ")"

                G_objService.DB_ExecUpdateSQL(strSQL, False)
                strSQL = ""

                Dim strSystemValues As String
                Dim iLoop4 As Integer
                Dim lNewCurr As Integer
                Dim dNewExch As Decimal

                ' For each currency listed in constant group 41, the current rate from
                ' SV_GetDefTsExchRate is written onto the new voucher's fees, one UPDATE per
                ' currency, all run as a single batch.
                strSystemValues = G_objService.DB_ConstGetAll(True, 41)
                For iLoop4 = 1 To G_objService.SB_SeperateGetCount(strSystemValues, ",")
                    lNewCurr = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strSystemValues, iLoop4, ","))
                    ' An empty condition puts no date limit on the lookup, unlike the
                    ' VoucherDate-bounded lookups elsewhere in this class.
                    dNewExch = G_objService.SV_GetDefTsExchRate(lNewCurr, 0, "")
                    strSQL = strSQL & "Update SvcOrderFee Set ExchangeRate=" & CStr(dNewExch) & " Where CurrencyType=" & CStr(lNewCurr) & " And VoucherID=" & CStr(lVoucherID) & vbCrLf
                Next

                If strSQL.Length > 0 Then
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If

            End If

        End If

        '3、生成应付核销
        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where SvcOrderFee.AccountID>1 And SvcOrderFee.CreditDebitType=0 And SvcOrderFee.VoucherID=-1 And (" & strWhere & ")" & vbCrLf

        rsAccount = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsAccount.EOF Then


            ' ClearData puts the shared object back to New with key -1, so the next SaveToDB
            ' inserts a second voucher instead of updating the first.
            oVoucher.ClearData()

            oVoucher.VoucherFinType = 1
            oVoucher.VCdtDbtType = 0
            oVoucher.VoucherDate = Now
            oVoucher.MakingDate = Now
            oVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)

            oVoucher.DepartmentNo = G_objService.LG_GetParaStr(100)

            If oVoucher.SaveToDB Then
                ' lVoucherID now holds the second voucher's key, which the rate refresh below
                ' targets.
                Me.lVoucherID = oVoucher.VoucherID
                MakeVoucherOBL = True
                '2、刷新收费表和账单表
                strSQL = "Update SvcOrderFee Set VoucherID=" & CStr(oVoucher.VoucherID) & " Where SvcOrderFee.AccountID>1 And SvcOrderFee.CreditDebitType=0 And VoucherID=-1 And (" & strWhere & ")" & vbCrLf
                ' Accounts here are selected by TransFlag=0 rather than by AccVoucherID, and
                ' AccVoucherID is not set.
                strSQL = strSQL & "Update SvcAccount Set TransFlag=1,TransDate=GetDate() Where TransFlag=0 And (" & strWhere & ")"

                G_objService.DB_ExecUpdateSQL(strSQL, False)
                strSQL = ""

                Dim strSystemValues As String
                Dim iLoop4 As Integer
                Dim lNewCurr As Integer
                Dim dNewExch As Decimal

                strSystemValues = G_objService.DB_ConstGetAll(True, 41)
                For iLoop4 = 1 To G_objService.SB_SeperateGetCount(strSystemValues, ",")
                    lNewCurr = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strSystemValues, iLoop4, ","))
                    dNewExch = G_objService.SV_GetDefTsExchRate(lNewCurr, 0, "")
                    strSQL = strSQL & "Update SvcOrderFee Set ExchangeRate=" & CStr(dNewExch) & " Where CurrencyType=" & CStr(lNewCurr) & " And VoucherID=" & CStr(lVoucherID) & vbCrLf
                Next

                If strSQL.Length > 0 Then
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If


            End If

        End If

        '4、更新已经生成凭证的账单的凭单标志
        strSQL = "Update SvcOrderBill Set MTransFlag=1,MTransDate=GetDate() Where MTransFlag=0 And " & strWhere
        ' Runs after both blocks whatever their outcome, so the listed bills are flagged even when
        ' no voucher was created. MTransFlag=0 keeps the MTransDate of bills flagged earlier.
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        ' Returns True when a voucher was created. lVoucherID holds the last voucher created, if
        ' any.
    End Function

    ''' <summary>
    ''' Concatenates the ExU8_Voucher output for each ID above 1 in a comma-separated list.
    ''' </summary>
    Public Function MakeEDIU8(ByVal strVoucherIDs As String) As String
        Dim I As Integer
        Dim strFeeIDList As String = ""

        strFeeIDList = ""
        For I = 1 To G_objService.SB_SeperateGetCount(strVoucherIDs, ",")
            Dim lVIDTemp As Integer
            lVIDTemp = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strVoucherIDs, I, ","))
            If lVIDTemp > 1 Then
                strFeeIDList = strFeeIDList & ExU8_Voucher(G_objService, lVIDTemp)
            End If
        Next
        If strFeeIDList.Length > 0 Then
            ' The header line is added only when at least one voucher produced output; otherwise
            ' an empty string is returned.
            strFeeIDList = "凭证输出,V800" & vbCrLf & strFeeIDList
        End If
        MakeEDIU8 = strFeeIDList
    End Function
    ''' <summary>
    ''' Currency 0 always gets 1. A rate of 0, or one within 0.000001 of 1, counts as unset and is
    ''' looked up as of dtDate, using the current time when dtDate is before 1910. Any other rate is
    ''' returned unchanged. Example: 1.0000004 triggers a lookup, while 6.85 is kept.
    ''' </summary>
    Private Function GetDefaultExch(ByVal lCurr As Integer, ByVal dExch As Decimal, ByVal dtDate As Date) As Decimal
        If lCurr = 0 Then
            GetDefaultExch = 1
        ElseIf (CType(dExch, Double) > 0.999999 And CType(dExch, Double) < 1.000001) Or dExch = 0 Then
            If dtDate < CDate("1910-01-01") Then dtDate = Now
            dExch = GetDefTsExchRateNew(lCurr, " And ExchDate<='" & Format(dtDate, "yyyy-MM-dd") & "'")
            GetDefaultExch = dExch
        Else
            GetDefaultExch = dExch
        End If

    End Function

    ''' <summary>
    ''' Returns the latest TsExchRate.ExchRate for the currency, filtered by the caller's extra
    ''' condition and by a base currency text chosen from LG_GetParaInt(101). Currency 0 and no
    ''' matching row both return 1, while an exception returns 0. Example: currency 2 with a date
    ''' condition runs Select Top 1 ExchRate From TsExchRate Where CurrTo=2, then the date
    ''' condition, then the BaseCurrText condition, ordered by ExchDate descending.
    ''' </summary>
    Private Function GetDefTsExchRateNew(ByVal lCurrType As Integer, ByVal strAttSQL As String) As Decimal
        Dim rsTemp As Recordset
        Dim lBaseCurr As Integer
        Dim strBaseSQL As String

        Try
            If lCurrType = 0 Then
                GetDefTsExchRateNew = 1
                Exit Function
            End If

            '默认采用人民币
            lBaseCurr = G_objService.LG_GetParaInt(101)
            ' RMB is the fallback: parameter values 1 to 4 select USD, HKD, EUR or JPY, and any
            ' other value keeps RMB.
            strBaseSQL = " And BaseCurrText='RMB'"
            Select Case lBaseCurr
                Case 1
                    strBaseSQL = " And BaseCurrText='USD'"
                Case 2
                    strBaseSQL = " And BaseCurrText='HKD'"
                Case 3
                    strBaseSQL = " And BaseCurrText='EUR'"
                Case 4
                    strBaseSQL = " And BaseCurrText='JPY'"
            End Select
            ' strAttSQL must begin with " And", because it is appended directly after the CurrTo
            ' condition.
            strAttSQL = strAttSQL & strBaseSQL
            rsTemp = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where CurrTo=" & lCurrType.ToString & strAttSQL & " Order By ExchDate DESC", False)
            If rsTemp.EOF Then
                GetDefTsExchRateNew = 1
            Else
                GetDefTsExchRateNew = G_objService.SB_MyVal(rsTemp.Fields("ExchRate").Value)
            End If
            Exit Function
        Catch ex As Exception
            ' 0 rather than 1 signals the failure; SaveToDB then stores a rate of 0 and a
            ' converted amount of 0.
            GetDefTsExchRateNew = 0
        End Try

    End Function

    ''' <summary>
    ''' Works on a freshly loaded FinVoucher instance rather than this one, so it sees the row as
    ''' saved. The prepayment is VInitFeeAmount minus VOverFeeAmount (for example 1000 − 800 = 200)
    ''' and is written to PrePayAmount. A non-zero prepayment adds a balancing line and creates or
    ''' updates a linked SvcAccount with one SvcOrderFee. A zero prepayment deletes a linked account
    ''' that has no OverFeeAmount, and logs an error if it has one.
    ''' </summary>
    Private Sub PrePayMakeAcc(ByVal lKeyID As Integer)
        Dim strSQL As String
        Dim clsAccount As SvcAccount
        Dim rsAccount As Recordset
        Dim clsOrderFee As SvcOrderFee
        Dim clsVoucher As FinVoucher
        Dim clsVoucherFee As FinVoucherFee
        ' This local shadows the field of the same name, so the instance field is not changed
        ' here.
        Dim cPrePayAmount As Decimal

        clsAccount = New SvcAccount
        clsAccount.SetService(G_objService)

        clsOrderFee = New SvcOrderFee
        clsOrderFee.SetService(G_objService)

        clsVoucher = New FinVoucher
        clsVoucher.SetService(G_objService)

        clsVoucherFee = New FinVoucherFee
        clsVoucherFee.SetService(G_objService)

        ' Nothing happens when the voucher cannot be loaded.
        If clsVoucher.LoadFromDB(lKeyID) Then
            cPrePayAmount = clsVoucher.VInitFeeAmount - clsVoucher.VOverFeeAmount
            strSQL = "Update FinVoucher Set PrePayAmount=" & CStr(cPrePayAmount) & " Where VoucherID=" & CStr(lKeyID)
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            If CType(cPrePayAmount, Double) <> 0 Then
                '生成预收预付科目
                clsVoucherFee.ClearData(False)
                clsVoucherFee.VoucherID = lKeyID
                clsVoucherFee.FeeObjectNo = clsVoucher.VoucherObjNo
                clsVoucherFee.FeeAmount = cPrePayAmount
                clsVoucherFee.CurrencyType = clsVoucher.VInitCurrType
                clsVoucherFee.VouExchRate = clsVoucher.USDExchangRate
                clsVoucherFee.VouFeeCurrType = clsVoucher.VInitCurrType
                clsVoucherFee.VouFeeAmount = clsVoucherFee.FeeAmount

                If clsVoucher.VCdtDbtType = 0 Then
                    ' 计算两清的金额差额，抹平凭证金额
                    Select Case clsVoucherFee.CurrencyType
                        Case 0
                            clsVoucherFee.FinFeeTypeNo = "112301"
                        Case 1
                            clsVoucherFee.FinFeeTypeNo = "112302"
                        Case 2
                            clsVoucherFee.FinFeeTypeNo = "112303"
                        Case 3
                            clsVoucherFee.FinFeeTypeNo = "112304"
                        Case 4
                            clsVoucherFee.FinFeeTypeNo = "112305"
                    End Select

                    ' The amount is the current debit-minus-credit total of the voucher's lines,
                    ' not the prepayment itself. Direction 0 places it on the debit side and other
                    ' directions on the credit side. Example: lines totalling a 3500 debit and a
                    ' 3300 credit give 200.
                    clsVoucherFee.VouDebitFee = SubGetBalanceFeeDiff(lKeyID)
                Else
                    Select Case clsVoucherFee.CurrencyType
                        Case 0
                            clsVoucherFee.FinFeeTypeNo = "220301"
                        Case 1
                            clsVoucherFee.FinFeeTypeNo = "220302"
                        Case 2
                            clsVoucherFee.FinFeeTypeNo = "220303"
                        Case 3
                            clsVoucherFee.FinFeeTypeNo = "220304"
                        Case 4
                            clsVoucherFee.FinFeeTypeNo = "220305"
                    End Select
                    clsVoucherFee.VouCreditFee = SubGetBalanceFeeDiff(lKeyID)
                End If

                clsVoucherFee.FeeTypeName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Table_Const, clsVoucherFee.FinFeeTypeNo)
                clsVoucherFee.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_Object, clsVoucherFee.FeeObjectNo)
                clsVoucherFee.SaveToDB()

                '---------------------------------------------------------------------------------------------------------------
                '生成预收预付账单、费用

            End If

            If System.Math.Abs(cPrePayAmount) > 0 Then
                ' AccountID below 1 means there is no prepayment account yet. A new SvcAccount and
                ' SvcOrderFee are created against the bill ID in system value 243, and the new
                ' account key is written to FinVoucher.AccountID in the table only; clsVoucher and
                ' this instance keep their old value.
                If clsVoucher.AccountID < 1 Then
                    '生成预收预付账单
                    clsAccount.AccountObjectNo = clsVoucher.VoucherObjNo
                    clsAccount.CreditDebitType = clsVoucher.VCdtDbtType
                    clsAccount.OrderBillID = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(243))
                    clsAccount.CurrencyType = clsVoucher.VCurrType
                    clsAccount.AccountType = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(242))

                    clsAccount.InvoiceType = 1
                    clsAccount.AccExchRate = clsVoucher.USDExchangRate
                    If clsAccount.SaveToDB Then
                        '生成预收预付费用
                        clsOrderFee.FeeObjectNo = clsVoucher.VoucherObjNo
                        clsOrderFee.CreditDebitType = clsVoucher.VCdtDbtType
                        clsOrderFee.OrderBillID = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(243))
                        clsOrderFee.CurrencyType = clsVoucher.VCurrType
                        clsOrderFee.AccountType = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(242))

                        clsOrderFee.FeeTypeNo = G_objService.SB_MyTrim(G_objService.DB_GetSystemValue(244))
                        ' The fee is stored as a negative amount whatever the sign of the
                        ' prepayment, so 200 and −200 both give −200.
                        clsOrderFee.UnitPrice = -System.Math.Abs(cPrePayAmount)
                        clsOrderFee.Unit = 1
                        clsOrderFee.FeeAmount = -System.Math.Abs(cPrePayAmount)
                        clsOrderFee.ExchangeRate = clsVoucher.USDExchangRate
                        clsOrderFee.AccountID = clsAccount.AccountID
                        If clsOrderFee.SaveToDB() Then
                        End If

                        '更新预收预付账单
                        G_objService.DB_ExecUpdateSQL("Update FinVoucher Set AccountID=" & CStr(clsAccount.AccountID) & " Where VoucherID=" & CStr(lKeyID), False)
                    End If
                Else
                    '更新预收预付账单的金额
                    If clsAccount.LoadFromDB(clsVoucher.AccountID) Then
                        ' Existing account: its object, direction, currency and rate are refreshed
                        ' from the voucher. A save failure is logged through GetAccLogSQL, and the
                        ' first SvcOrderFee linked to the account gets the new negative amount.
                        clsAccount.AccountObjectNo = clsVoucher.VoucherObjNo
                        clsAccount.CreditDebitType = clsVoucher.VCdtDbtType
                        clsAccount.CurrencyType = clsVoucher.VCurrType
                        clsAccount.AccExchRate = clsVoucher.USDExchangRate
                        If Not clsAccount.SaveToDB Then
                            strErrorMsg = "对应的预收预付账单保存失败！" & clsAccount.ErrorMessage
                            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 500, strErrorMsg, "", "", "", "", 0D, 0, "", ""), False)
                        End If

                        '更新费用
                        rsAccount = G_objService.DB_ExecSelectSQL("Select OrderFeeID From SvcOrderFee Where AccountID=" & CStr(clsVoucher.AccountID), False)
                        If Not rsAccount.EOF Then
                            If clsOrderFee.LoadFromDB(rsAccount.Fields("OrderFeeID").Value) Then
                                clsOrderFee.CreditDebitType = clsVoucher.VCdtDbtType
                                clsOrderFee.CurrencyType = clsVoucher.VCurrType
                                clsOrderFee.UnitPrice = -System.Math.Abs(cPrePayAmount)
                                clsOrderFee.Unit = 1
                                clsOrderFee.FeeAmount = -System.Math.Abs(cPrePayAmount)
                                clsOrderFee.SaveToDB()
                            End If
                        End If
                    End If

                End If
            Else
                ' Zero prepayment with a linked account: the account is deleted only when its
                ' OverFeeAmount is 0. FinVoucher.AccountID is not reset here.
                If clsVoucher.AccountID > 0 Then
                    If clsAccount.LoadFromDB(clsVoucher.AccountID) Then
                        If clsAccount.OverFeeAmount = 0 Then
                            clsAccount.Delete(clsVoucher.AccountID)
                        Else
                            strErrorMsg = "对应的预收预付账单已经有核销，不可修改预收预付费用金额！"
                            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 500, strErrorMsg, "", "", "", "", 0D, 0, "", ""), False)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Debit minus credit over all lines of the voucher, computed in one SUM; when no row comes
    ''' back the result is 0.
    ''' </summary>
    Private Function SubGetBalanceFeeDiff(ByVal lKeyID As Integer) As Decimal
        Dim strSQL As String
        Dim DBRs As Recordset

        ' This runs while the balancing line is still unsaved, so the total covers only the lines
        ' written before it.
        strSQL = "Select SUM(VouDebitFee-VouCreditFee) AS FeeDiff From FinVoucherFee Where VoucherID=" & CStr(lKeyID)
        DBRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not DBRs.EOF Then
            SubGetBalanceFeeDiff = G_objService.SB_MyVal(DBRs.Fields("FeeDiff").Value)
        Else
            SubGetBalanceFeeDiff = 0
        End If

    End Function

    '根据费用生成凭证，一般是默认账单分月代理装费用
    Public Function MakeVoucherFromOrderFee(ByVal strOrderFeeIDs As String) As Boolean
        ' Creates one voucher for a comma-separated list of fee IDs and reconciles each fee's
        ' account against it through SvcAccount.OverAccount. The list is refused if any listed fee
        ' belongs to a bill (OrderBillID>0) but has no account (AccountID -1). Returns True once
        ' the voucher is saved, whatever OverAccount reports, and False when no listed fee joins
        ' to an account or the save fails.
        Dim intLoop As Integer
        Dim clsAccount As SvcAccount
        Dim clsOrderBill As SvcOrderBill
        Dim oVoucher As FinVoucher
        Dim rsFee As Recordset
        Dim strSQL As String
        Dim strWhere As String = ""

        For intLoop = 1 To G_objService.SB_SeperateGetCount(strOrderFeeIDs, ",")
            Dim lOF As Integer = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strOrderFeeIDs, intLoop, ","))
            ' Same filter construction as MakeVoucherOBL, here on SvcOrderFee.OrderFeeID; IDs of 1
            ' or less are dropped.
            If lOF > 1 Then
                strWhere &= " OR SvcOrderFee.OrderFeeID=" & lOF.ToString
            End If
        Next
        If strWhere.Length > 0 Then
            strWhere = "(" & Right(strWhere, strWhere.Length - 3) & ")"
        Else
            Return False
        End If

        oVoucher = New FinVoucher
        oVoucher.SetService(G_objService)

        clsAccount = New SvcAccount
        clsAccount.SetService(G_objService)

        clsOrderBill = New SvcOrderBill
        clsOrderBill.SetService(G_objService)


        '1、检查是否有费用没有生成账单，有则不能处理
        strSQL = "Select Distinct SvcOrderFee.OrderBillID From SvcOrderFee Where SvcOrderFee.OrderBillID>0 And SvcOrderFee.AccountID=-1 And " & strWhere & vbCrLf
        ' The distinct bill IDs are read only to test whether any such fee exists.
        rsFee = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsFee.EOF Then
            strErrorMsg = "有费用未生成账单，不可操作!"
            MakeVoucherFromOrderFee = False
            Exit Function
        End If

        '4、生成应收核销
        strSQL = "Select SvcOrderFee.AccountID,SvcOrderFee.FeeAmount,SvcOrderFee.FeeObjectNo,SvcOrderFee.CreditDebitType From SvcOrderFee,SvcAccount Where SvcOrderFee.AccountID=SvcAccount.AccountID And (" & strWhere & ")" & vbCrLf
        ' The join to SvcAccount keeps only listed fees with an existing account. Row order is
        ' whatever the database returns, and the first row decides the voucher's object and
        ' direction.
        rsFee = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsFee.EOF Then
            oVoucher.ClearData()
            ' Overwritten a few lines below by the first fee's CreditDebitType.
            oVoucher.VCdtDbtType = 0
            oVoucher.VoucherDate = Now
            oVoucher.MakingDate = Now
            oVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oVoucher.DepartmentNo = G_objService.LG_GetParaStr(100)
            ' Assigned to the field directly, bypassing the setter; after ClearData the object is
            ' New, so the status would not change anyway.
            oVoucher.strVoucherObjNo = G_objService.SB_MyTrim(rsFee.Fields("FeeObjectNo").Value)
            oVoucher.VCdtDbtType = G_objService.SB_MyVal(rsFee.Fields("CreditDebitType").Value)
            ' On a failed save, no account is reconciled and the method falls through to False.
            If oVoucher.SaveToDB Then
                Dim lAccID As Integer
                While Not rsFee.EOF

                    lAccID = G_objService.SB_MyVal(rsFee.Fields("AccountID").Value)
                    If lAccID > 0 Then
                        ' The shared SvcAccount object's OverFeeAmount carries each fee's amount
                        ' into OverAccount, which also receives the account ID and the new voucher
                        ' key. The other arguments are the same for every fee.
                        clsAccount.OverFeeAmount = G_objService.SB_MyVal(rsFee.Fields("FeeAmount").Value)
                        clsAccount.OverAccount(2, lAccID, 3, "1900-01-01", oVoucher.VoucherID)
                    End If

                    rsFee.MoveNext()
                End While

                ' Rows with AccountID 0 or less are skipped inside the loop but do not change the
                ' True result.
                Return True
            End If

        End If

        Return False
    End Function

End Class
