' Keeps one row of the FinVoucher table in memory and moves it to and from the database through
' the service object stored by SetService, which must succeed before any database method is
' called. Property setters move a loaded object to IsChanged, and SaveToDB uses that state to
' insert, update or skip the row, after taking the currency and exchange rate from the bank first.
' Higher-level methods rebuild the voucher's FinVoucherFee posting lines from settlement logs or
' from order fees, add a balancing or prepayment line, and mark the voucher over. Other methods
' create vouchers in bulk from order bills or order fees. Many of these methods call
' LoadDataFromDB directly, so they overwrite this object's fields with the row they work on.
Imports ADODB
Imports System.Math
Public Class FinVoucher
    Inherits CalvoBex.SysBaseCargo

    '部分错误信息保存
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Only ever set or appended to, never cleared; the L1 handlers append ErrorToString() to
    ''' whatever message is already there, so ErrorMessage can hold text from several steps.
    ''' </summary>
    Private strErrorMsg As String

    '资料数据定义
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
    ''' <summary>
    ''' Any value above 0 makes Delete, MakeVoucherFeeAccLog and MakeVoucherFeeAccLogCancel refuse
    ''' to act.
    ''' </summary>
    Private lTransFlag As Integer
    Private dtTransDate As Date
    ''' <summary>
    ''' When the bank currency is not 0, SaveToDB treats 0 or 1 as not yet set and replaces it with
    ''' the table rate on or before the voucher date; for bank currency 0 it is forced to 1.
    ''' </summary>
    Private cUSDExchangRate As Decimal
    ''' <summary>
    ''' Derived by SaveToDB: equal to VInitFeeAmount for bank currency 0, or VInitFeeAmount times
    ''' the looked-up rate when the rate had to be fetched.
    ''' </summary>
    Private cVPayFeeAmount As Decimal
    ''' <summary>
    ''' Recomputed in the database by CheckVoucherTotal; PrePayMakeAcc subtracts the stored value
    ''' from VInitFeeAmount to get the prepayment remainder.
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
    ''' 0 or 1 picks the side of each posting: the fee-line methods credit for one value and debit
    ''' for the other, and ClearData starts it at 1.
    ''' </summary>
    Private lVCdtDbtType As Integer
    ''' <summary>
    ''' Set to 1 by OverVoucher; any value above 0 stops MakeVoucherFeeAccLog from rebuilding the
    ''' lines.
    ''' </summary>
    Private lVOverFlag As Integer
    Private dtVOverDate As Date
    Private strVOverPersonNo As String
    Private strDepartmentNo As String
    Private cVPayMakeAmount As Decimal
    Private cVPayMakeCreditAmount As Decimal
    Private cVInitFeeAmount As Decimal
    Private cVBankFeeAmount As Decimal
    ''' <summary>
    ''' Overwritten by SaveToDB from the bank named in VoucherBankNo, so a value set through the
    ''' property does not survive a save.
    ''' </summary>
    Private lVInitCurrType As Integer
    Private lVoucherStatus As Integer
    Private cExchLostAmount As Decimal
    ''' <summary>
    ''' Links the voucher to the prepayment account created by PrePayMakeAcc; values below 1 mean no
    ''' account is linked.
    ''' </summary>
    Private lAccountID As Integer
    ''' <summary>
    ''' PrePayMakeAcc writes this to the database as VInitFeeAmount minus VOverFeeAmount; the
    ''' in-memory copy changes only on the next load.
    ''' </summary>
    Private cPrePayAmount As Decimal
    Private lVBankFeeCurrType As Integer
    Private cPrePayOverAmount As Decimal

    ''' <summary>
    ''' Every new object goes through ClearData, so it starts IsNew with -1 IDs and 1900-01-01
    ''' dates, and its first SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored in G_objService only if it is connected. Every database call in this
    ''' class uses that object, and g_objService is the same identifier because VB names are
    ''' case-insensitive.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        '设置数据库联结
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The setter writes the state directly without ChangeObjStatus. A caller can therefore force
    ''' IsChanged to make SaveToDB update, or IsLoaded to make it skip.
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
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing only the ID
    ''' leaves the state as it was. GetUpdateSQL puts this ID in its Where clause.
    ''' </summary>
    Public Property VoucherID() As Integer
        Get
            Return lVoucherID
        End Get
        Set(ByVal Value As Integer)
            lVoucherID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each data setter from here on follows one pattern: it stores the value and calls
    ''' ChangeObjStatus only when the value differs. Assigning the same value keeps a loaded object
    ''' IsLoaded, and SaveToDB then writes nothing.
    ''' </summary>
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

    Public Property VoucherDate() As Date
        Get
            Return dtVoucherDate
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
            Return strVoucherCode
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
            Return strVoucherNote
        End Get
        Set(ByVal Value As String)
            If strVoucherNote <> Value Then
                strVoucherNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherType() As Integer
        Get
            Return lVoucherType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherType <> Value Then
                lVoucherType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransFlag() As Integer
        Get
            Return lTransFlag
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
            Return dtTransDate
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
            Return cUSDExchangRate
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
            Return cVPayFeeAmount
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
            Return cVOverFeeAmount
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
            Return strSubVoucherCode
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
            Return strVoucherObjNo
        End Get
        Set(ByVal value As String)
            If strVoucherObjNo <> value Then
                strVoucherObjNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherBankNo() As String
        Get
            Return strVoucherBankNo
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
            Return strVInvoCode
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
            Return strVOverCode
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
            Return lVPayType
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
            Return lVCurrType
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
            Return lVCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lVCdtDbtType <> Value Then
                lVCdtDbtType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VOverFlag() As Integer
        Get
            Return lVOverFlag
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
            Return dtVOverDate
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
            Return strVOverPersonNo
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
            Return strDepartmentNo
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
            Return cVPayMakeAmount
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
            Return cVPayMakeCreditAmount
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
            Return cVInitFeeAmount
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
            Return cVBankFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cVBankFeeAmount <> Value Then
                cVBankFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The property is Decimal over an Integer field, so a value set here is converted to Integer
    ''' when stored.
    ''' </summary>
    Public Property VoucherStatus() As Decimal
        Get
            Return lVoucherStatus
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
            Return lVInitCurrType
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
            Return lVoucherBizType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherBizType <> Value Then
                lVoucherBizType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherFinType() As Integer
        Get
            Return lVoucherFinType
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
            Return cExchLostAmount
        End Get
        Set(ByVal Value As Decimal)
            If cExchLostAmount <> Value Then
                cExchLostAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccountID() As Integer
        Get
            Return lAccountID
        End Get
        Set(ByVal Value As Integer)
            If lAccountID <> Value Then
                lAccountID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrePayAmount() As Decimal
        Get
            Return cPrePayAmount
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
      Return cPrePayOverAmount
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
            Return lVBankFeeCurrType
        End Get
        Set(ByVal Value As Integer)
            If lVBankFeeCurrType <> Value Then
                lVBankFeeCurrType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads one row by ID. On success it sets lVoucherID and marks the object IsLoaded, so later
    ''' setters lead to an update. A negative argument falls back to the current ID; if that is
    ''' negative too, it returns False without touching the object. Any failure, including a missing
    ''' row, goes to L1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bReturn As Boolean

        '==================================================
        '功能:从数据库装载一条凭证资料。若系统已有，则返回已有的
        '输入参数:
        'lKey: (缺省="")凭证ID. 
        '若设定该值，则从数据库读取该数据到系统中；若是缺省系
        '统则按照系统中现有的ID装载
        '返回值: 布尔值-是否成功
        '==================================================

        On Error GoTo L1

        '取当前编号值
        If lKey < 0 Then lKey = lVoucherID
        If lKey < 0 Then Exit Function

        bReturn = False

        If (G_objService.DB_IsConnect = True) Then

            If (LoadDataFromDB(lKey)) Then
                lVoucherID = lKey
            Else
                GoTo L1
            End If
            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The state changes only after a successful read; LoadDataFromDB leaves the state
        ' untouched.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.IsLoaded

        Return bReturn

' Clearing on failure leaves no half-read row behind: the object returns to IsNew with ID -1, so a
' later SaveToDB inserts instead of updating another voucher.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Produces an unsaved copy: voucher lKey's data stays in the fields, but with ID -1 and IsNew
    ''' the next SaveToDB inserts a new row. VoucherCode is copied as well, and SetFlowNo only fills
    ''' an empty code, so the copy keeps the source code unless the caller clears it.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '==========================================================
        '函数定义:
        '功能: 从数据库复制凭证资料
        '输入参数:
        '    lKey: (缺省=)凭证编码. 
        '返回值: 布尔值-是否成功(Ture,生成复制;False,错误）
        '==========================================================

        If (lKey < 0) Then lKey = lVoucherID
        If (lKey < 0) Then Exit Function

        ' When the same voucher is already loaded, it is not read again. The ID becomes -1 and the
        ' state IsNew, as after a reload; the insert sets the new ID.
        If lKey = lVoucherID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.IsLoaded Then
            lVoucherID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.IsNew
            Return True
        End If

        If (LoadFromDB(lKey)) Then
            lVoucherID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.IsNew
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Chooses the SQL by lObjStatus. A new or changed voucher first takes its currency from the
    ''' bank in VoucherBankNo. For currency 0 the rate is 1 and VPayFeeAmount equals VInitFeeAmount;
    ''' otherwise a rate of 0 or 1 is replaced by the latest rate dated on or before the voucher
    ''' date. Example: VInitFeeAmount 100 with a fetched rate of 7 gives VPayFeeAmount
    ''' VoucherFormatMoney(700). Any other rate is kept, and VPayFeeAmount is left as it was.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim SQL As String

        '==================================================
        '功能:将当前对象的资料保存到数据库中
        '输入:阅参数说明
        '==================================================

        On Error GoTo L1

        '如果没有数据连接返回
        If G_objService.DB_IsConnect = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '根据资料状态构造SQL数据指令
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.IsNew

                ' Runs before the insert so a generated code is stored with the row; a code that
                ' is already set is kept.
                SetFlowNo()

              lVInitCurrType = VoucherGetBankCurr(G_objService, strVoucherBankNo)

              If lVInitCurrType = 0 Then
                cUSDExchangRate = 1.0#
                cVPayFeeAmount = cVInitFeeAmount
              Else
                If cUSDExchangRate = 0 Or cUSDExchangRate = 1 Then
                  cUSDExchangRate = GetDefTsExchRateNew(lVInitCurrType, " And ExchDate<='" & Format(dtVoucherDate, "yyyy-MM-dd") & "'")
                  cVPayFeeAmount = VoucherFormatMoney(cVInitFeeAmount * cUSDExchangRate)
                End If
              End If

              SQL = GetInsertSQL()
              ' DB_GetInsertID returns the new key; 0 or less counts as a failed insert, and
              ' lVoucherID then holds that value while the state stays IsNew.
              lVoucherID = G_objService.DB_GetInsertID(SQL)
                If lVoucherID > 0 Then
                    ' Marking IsLoaded makes a repeated SaveToDB without changes do nothing
                    ' instead of inserting a second row.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.IsLoaded
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If
            ' The same currency step as for a new voucher, so a changed bank changes VInitCurrType
            ' on update, while the rate is refreshed only if it is 0 or 1.
            Case CalvoBex.SysConst.SysObjStatusConstants.IsChanged
              lVInitCurrType = VoucherGetBankCurr(G_objService, strVoucherBankNo)

              If lVInitCurrType = 0 Then
                cUSDExchangRate = 1.0#
                cVPayFeeAmount = cVInitFeeAmount
              Else
                If cUSDExchangRate = 0 Or cUSDExchangRate = 1 Then
                  cUSDExchangRate = GetDefTsExchRateNew(lVInitCurrType, " And ExchDate<='" & Format(dtVoucherDate, "yyyy-MM-dd") & "'")
                  cVPayFeeAmount = VoucherFormatMoney(cVInitFeeAmount * cUSDExchangRate)
                End If
              End If

              SQL = GetUpdateSQL()

                '执行数据保存
                If G_objService.DB_ExecUpdateSQL(SQL) = True Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.IsLoaded
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
            ' Nothing has changed since the load, so it reports success without touching the
            ' database.
            Case CalvoBex.SysConst.SysObjStatusConstants.IsLoaded
                SaveToDB = True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select

        Exit Function

' The state is left as it was on failure, so the caller can correct the data and call again.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes voucher lKey (the current ID when lKey is negative) only when it has not been
    ''' exported and has no FinVoucherFee lines and no SysAccOverLog rows. Each refusal sets the
    ''' message and returns False. The row is loaded into this object first to read TransFlag, so
    ''' the fields are overwritten even when lKey names another voucher.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim rsTmp As Recordset
        Dim bReturn As Boolean

        On Error GoTo L1
        If lKey < 0 Then

            lKey = lVoucherID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' If no row exists, LoadDataFromDB changes no field, and the TransFlag test then reads the
        ' value the object already held.
        Call LoadDataFromDB(lKey)
        If lTransFlag > 0 Then
            strErrorMsg = "已经导出财务软件，不可删除!"
            Exit Function
        End If

        '检查是否有费用科目明细
        strSQL = "Select VoucherFeeID From FinVoucherFee Where VoucherID=" & lKey
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL)
        If rsTmp.EOF = False Then
            strErrorMsg = "已有科目明细，不可删除!"
            Exit Function
        End If

        '检查是否已经核销
        strSQL = "Select AccOverLogID From SysAccOverLog Where VoucherID=" & lKey
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL)
        If rsTmp.EOF = False Then
            strErrorMsg = "已有销账明细，不可删除!"
            Exit Function
        End If

        bReturn = False
        If (G_objService.DB_IsConnect = True) Then

            ' One batch removes the voucher and resets its order fees to VoucherID -1, the value
            ' MakeVoucherOBL looks for when it picks fees not yet on a voucher.
            strSQL = "Delete From FinVoucher Where VoucherID= " & lKey & vbNewLine
            strSQL = strSQL & "Update SvcOrderFee Set VoucherID=-1 Where VoucherID=" & lKey
            If (G_objService.DB_ExecUpdateSQL(strSQL) = True) Then
                '处理其他业务
                bReturn = DeleteVoucherOther(lKey)

                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.IsNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete the object is reset to a blank IsNew voucher, so it cannot be
        ' saved back as the deleted row.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Copies every column of one FinVoucher row into the fields without going through the setters,
    ''' so neither the state nor lVoucherID changes; callers that need IsLoaded use LoadFromDB.
    ''' Returns False when no row matches, leaving all fields as they were. On an error it appends
    ''' the message and closes the recordset.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim bReturn As Boolean
        Dim rsTmp As ADODB.Recordset

        rsTmp = G_objService.DB_ExecSelectSQL("Select * From FinVoucher Where VoucherID = " & lKey)

        If rsTmp.EOF = True Then
            bReturn = False
            rsTmp.Close()
            Exit Function
        Else
            bReturn = True
        End If

        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)

        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)

        dtVoucherDate = G_objService.DB_MyDate(rsTmp.Fields("VoucherDate").Value)

        strVoucherCode = G_objService.SB_MyTrim(rsTmp.Fields("VoucherCode").Value)

        strVoucherNote = G_objService.SB_MyTrim(rsTmp.Fields("VoucherNote").Value)

        lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)

        lVoucherType = G_objService.SB_MyVal(rsTmp.Fields("VoucherType").Value)

        lVoucherBizType = G_objService.SB_MyVal(rsTmp.Fields("VoucherBizType").Value)

        lVoucherFinType = G_objService.SB_MyVal(rsTmp.Fields("VoucherFinType").Value)

        lTransFlag = G_objService.SB_MyVal(rsTmp.Fields("TransFlag").Value)

        dtTransDate = G_objService.DB_MyDate(rsTmp.Fields("TransDate").Value)

        cUSDExchangRate = G_objService.SB_MyVal(rsTmp.Fields("USDExchangRate").Value)

        cVPayFeeAmount = G_objService.SB_MyVal(rsTmp.Fields("VPayFeeAmount").Value)

        cVOverFeeAmount = G_objService.SB_MyVal(rsTmp.Fields("VOverFeeAmount").Value)

        strSubVoucherCode = G_objService.SB_MyTrim(rsTmp.Fields("SubVoucherCode").Value)

        strVoucherObjNo = G_objService.SB_MyTrim(rsTmp.Fields("VoucherObjNo").Value)

        strVoucherBankNo = G_objService.SB_MyTrim(rsTmp.Fields("VoucherBankNo").Value)

        strVInvoCode = G_objService.SB_MyTrim(rsTmp.Fields("VInvoCode").Value)

        strVOverCode = G_objService.SB_MyTrim(rsTmp.Fields("VOverCode").Value)

        lVPayType = G_objService.SB_MyVal(rsTmp.Fields("VPayType").Value)

        lVCurrType = G_objService.SB_MyVal(rsTmp.Fields("VCurrType").Value)

        lVCdtDbtType = G_objService.SB_MyVal(rsTmp.Fields("VCdtDbtType").Value)

        lVOverFlag = G_objService.SB_MyVal(rsTmp.Fields("VOverFlag").Value)

        dtVOverDate = G_objService.DB_MyDate(rsTmp.Fields("VOverDate").Value)

        strVOverPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("VOverPersonNo").Value)

        strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)

        cVPayMakeAmount = G_objService.SB_MyVal(rsTmp.Fields("VPayMakeAmount").Value)

        cVInitFeeAmount = G_objService.SB_MyVal(rsTmp.Fields("VInitFeeAmount").Value)

        cVBankFeeAmount = G_objService.SB_MyVal(rsTmp.Fields("VBankFeeAmount").Value)

        lVInitCurrType = G_objService.SB_MyVal(rsTmp.Fields("VInitCurrType").Value)

        lVoucherStatus = G_objService.SB_MyVal(rsTmp.Fields("VoucherStatus").Value)

        cVPayMakeCreditAmount = G_objService.SB_MyVal(rsTmp.Fields("VPayMakeCreditAmount").Value)

        cExchLostAmount = G_objService.SB_MyVal(rsTmp.Fields("ExchLostAmount").Value)

        lAccountID = G_objService.SB_MyVal(rsTmp.Fields("AccountID").Value)
        cPrePayAmount = g_objservice.sb_myval(rsTmp.Fields("PrePayAmount").Value)
        lVBankFeeCurrType = g_objservice.sb_myval(rsTmp.Fields("VBankFeeCurrType").Value)
        rsTmp.Close()
        Return bReturn

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is open, since the error can happen before
        ' or after the query.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one Update statement that writes every stored column back for lVoucherID. Strings go
    ''' through SB_FormatSQLString inside quotes, dates use yyyy-MM-dd HH:mm:ss, and numbers are
    ''' appended as text. The column set must stay in step with LoadDataFromDB and GetInsertSQL, and
    ''' the last column has no trailing comma before the Where clause.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        '取资料库内容并设置数值
        Dim strSQL As String

        '设置读取条件,读取全部字段
        strSQL = "Update FinVoucher Set "

        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        strSQL = strSQL & "VoucherDate='" & Format(dtVoucherDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "VoucherCode='" & G_objService.SB_FormatSQLString(strVoucherCode) & "',"

        strSQL = strSQL & "VoucherNote='" & G_objService.SB_FormatSQLString(strVoucherNote) & "',"

        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","

        strSQL = strSQL & "VoucherType=" & lVoucherType & ","

        strSQL = strSQL & "VoucherBizType=" & lVoucherBizType & ","

        strSQL = strSQL & "VoucherFinType=" & lVoucherFinType & ","

        strSQL = strSQL & "TransFlag=" & lTransFlag & ","

        strSQL = strSQL & "TransDate='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "USDExchangRate=" & cUSDExchangRate & ","

        strSQL = strSQL & "VPayFeeAmount=" & cVPayFeeAmount & ","

        strSQL = strSQL & "VOverFeeAmount=" & cVOverFeeAmount & ","

        strSQL = strSQL & "SubVoucherCode='" & G_objService.SB_FormatSQLString(strSubVoucherCode) & "',"

        strSQL = strSQL & "VoucherObjNo='" & G_objService.SB_FormatSQLString(strVoucherObjNo) & "',"

        strSQL = strSQL & "VoucherBankNo='" & G_objService.SB_FormatSQLString(strVoucherBankNo) & "',"

        strSQL = strSQL & "VInvoCode='" & G_objService.SB_FormatSQLString(strVInvoCode) & "',"

        strSQL = strSQL & "VOverCode='" & G_objService.SB_FormatSQLString(strVOverCode) & "',"

        strSQL = strSQL & "VPayType=" & lVPayType & ","

        strSQL = strSQL & "VCurrType=" & lVCurrType & ","

        strSQL = strSQL & "VCdtDbtType=" & lVCdtDbtType & ","

        strSQL = strSQL & "VOverFlag=" & lVOverFlag & ","

        strSQL = strSQL & "VOverDate='" & Format(dtVOverDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "VOverPersonNo='" & G_objService.SB_FormatSQLString(strVOverPersonNo) & "',"

        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"

        strSQL = strSQL & "VPayMakeAmount=" & cVPayMakeAmount & ","

        strSQL = strSQL & "VInitFeeAmount=" & cVInitFeeAmount & ","

        strSQL = strSQL & "VBankFeeAmount=" & cVBankFeeAmount & ","

        strSQL = strSQL & "VInitCurrType=" & lVInitCurrType & ","

        strSQL = strSQL & "VoucherStatus=" & lVoucherStatus & ","

        strSQL = strSQL & "VPayMakeCreditAmount=" & VPayMakeCreditAmount & ","

        strSQL = strSQL & "ExchLostAmount=" & cExchLostAmount & ","

        strSQL = strSQL & "AccountID=" & lAccountID & ","

        strSQL = strSQL & "PrePayAmount=" & cPrePayAmount & ","

        strSQL = strSQL & "VBankFeeCurrType=" & lVBankFeeCurrType & ""

        ' The Where clause uses lVoucherID, so the object must carry the loaded row's ID; with -1
        ' the update matches no row.
        strSQL = strSQL & " Where VoucherID=" & lVoucherID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds the Insert with the same columns as GetUpdateSQL but without VoucherID, which comes
    ''' back from DB_GetInsertID. Column names and values must stay in the same order, so a new
    ''' column needs an entry in both halves here, in GetUpdateSQL and in LoadDataFromDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        '取资料库内容并设置数值
        Dim strSQL As String

        '设置读取条件,读取全部字段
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

        ' The values follow, one for each column above in the same order: quoted for strings and
        ' dates, bare for numbers.
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        strSQL = strSQL & "'" & Format(dtVoucherDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherCode) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherNote) & "',"

        strSQL = strSQL & lOrderBillID & ","

        strSQL = strSQL & lVoucherType & ","

        strSQL = strSQL & lVoucherBizType & ","

        strSQL = strSQL & lVoucherFinType & ","

        strSQL = strSQL & lTransFlag & ","

        strSQL = strSQL & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & cUSDExchangRate & ","

        strSQL = strSQL & cVPayFeeAmount & ","

        strSQL = strSQL & cVOverFeeAmount & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubVoucherCode) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherObjNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherBankNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVInvoCode) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVOverCode) & "',"

        strSQL = strSQL & lVPayType & ","

        strSQL = strSQL & lVCurrType & ","

        strSQL = strSQL & lVCdtDbtType & ","

        strSQL = strSQL & lVOverFlag & ","

        strSQL = strSQL & "'" & Format(dtVOverDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVOverPersonNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"

        strSQL = strSQL & cVPayMakeAmount & ","

        strSQL = strSQL & cVInitFeeAmount & ","

        strSQL = strSQL & cVBankFeeAmount & ","

        strSQL = strSQL & lVInitCurrType & ","

        strSQL = strSQL & lVoucherStatus & ","

        strSQL = strSQL & cVPayMakeCreditAmount & ","

        strSQL = strSQL & cExchLostAmount & ","

        strSQL = strSQL & lAccountID & ","

        strSQL = strSQL & cPrePayAmount & ","

        strSQL = strSQL & lVBankFeeCurrType & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function


    ''' <summary>
    ''' Resets the object to a blank voucher: IsNew, VoucherID, OrderBillID and AccountID -1, dates
    ''' 1900-01-01, amounts 0 and VCdtDbtType 1. The 1900 date is below the 1910-01-01 limit that
    ''' OverVoucher and GetDefaultExch treat as no date.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.IsNew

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
        ' Assigning Nothing to a Decimal gives 0.
        cUSDExchangRate = Nothing
        cVPayFeeAmount = Nothing
        cVOverFeeAmount = Nothing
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
        cVPayMakeAmount = Nothing
        cVPayMakeCreditAmount = Nothing
        cVInitFeeAmount = Nothing
        cVBankFeeAmount = Nothing
        lVInitCurrType = 0
        lVoucherStatus = 0
        cExchLostAmount = Nothing
        lAccountID = -1
        cPrePayAmount = Nothing
        lVBankFeeCurrType = 0

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only IsLoaded moves, to IsChanged. IsNew stays IsNew, so an edited new voucher is still
    ''' inserted, and IsReadByOther and IsDeleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.IsNew
            Case CalvoBex.SysConst.SysObjStatusConstants.IsReadByOther
            Case CalvoBex.SysConst.SysObjStatusConstants.IsLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.IsChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.IsDeleted
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the code empty when the generator returns an empty string, so the insert can then
    ''' store an empty VoucherCode.
    ''' </summary>
    Private Sub SetFlowNo()
        '功能:分配一个序列号,放在资料的编码字段中;
        '形式一般为x0000000001,xxx为参数定义的编码前冠
        '参数定义的数值,i为序列号,前面用零补足的10位数;
        '输入:阅参数说明
        Dim strFlowNo As String


        If strVoucherCode = "" Then
            strFlowNo = G_objService.FL_GenerateFlowNo(14)
            If strFlowNo <> "" Then
                strVoucherCode = strFlowNo
            End If
        End If

    End Sub

    ''' <summary>
    ''' Recomputes four stored totals in one Update from the voucher's fee lines and settlement
    ''' logs. The row is loaded first so the sign rule uses the stored VCdtDbtType. An argument
    ''' below 1 falls back to the current ID, and the method returns False if that is below 1 too.
    ''' SQL SUM over no rows gives NULL, so a voucher without lines or logs gets NULL in those
    ''' columns.
    ''' </summary>
    Public Function CheckVoucherTotal(Optional ByVal lVouID As Integer = -1) As Boolean
        '检查费用凭证
        Dim strSQL As String
        Dim strCol As String


        If lVouID < 1 Then lVouID = lVoucherID
        If lVouID < 1 Then Exit Function

        Call LoadDataFromDB(lVouID)
        '更新基本数值
        strSQL = "Update FinVoucher Set"

        strSQL = strSQL & " VPayMakeAmount=(Select SUM(VouDebitFee) From FinVoucherFee Where FinVoucherFee.VoucherID=" & lVouID & "),"

        strSQL = strSQL & " VPayMakeCreditAmount=(Select SUM(VouCreditFee) From FinVoucherFee Where FinVoucherFee.VoucherID=" & lVouID & "),"

        strSQL = strSQL & " VBankFeeAmount=(Select SUM(FinAmount) From SysAccOverLog Where SysAccOverLog.VoucherID=" & lVouID & "),"

        ' Side 1 counts PayAmount of accounts with CreditDebitType 1 as positive and OverFee of
        ' the other accounts as negative; side 0 flips both signs. Example: PayAmount 100 on a
        ' type 1 account and OverFee 30 on a type 0 account give 70 on side 1 and -70 on side 0.
        If Me.lVCdtDbtType = 1 Then
            strCol = " VOverFeeAmount=(Select Sum(CASE SvcAccount.CreditDebitType WHEN 1 THEN SysAccOverLog.PayAmount ELSE  -SysAccOverLog.OverFee END) From SysAccOverLog,SvcAccount Where SysAccOverLog.AccountID=SvcAccount.AccountID and SysAccOverLog.VoucherID=" + lVouID.ToString + ")"
        Else
            strCol = " VOverFeeAmount=(Select Sum(CASE SvcAccount.CreditDebitType WHEN 1 THEN -SysAccOverLog.PayAmount ELSE  SysAccOverLog.OverFee END) From SysAccOverLog,SvcAccount Where SysAccOverLog.AccountID=SvcAccount.AccountID and SysAccOverLog.VoucherID=" + lVouID.ToString + ")"
        End If

        strSQL = strSQL + strCol

        strSQL = strSQL & " Where FinVoucher.VoucherID=" & lVouID

        ' The in-memory totals are not refreshed; the row must be reloaded to see the new values.
        CheckVoucherTotal = G_objService.DB_ExecUpdateSQL(strSQL)

    End Function

    ''' <summary>
    ''' Returns True for every ID, so OverVoucher always goes on to the line generation step.
    ''' </summary>
    Private Function CheckVoucherOver(ByVal lVouID As Integer) As Boolean

        CheckVoucherOver = True

    End Function


    ''' <summary>
    ''' Removes each FinVoucherFee line of the voucher one at a time through FinVoucherFee.Delete,
    ''' following the IDs from one query.
    ''' </summary>
    Private Function DeleteVoucherOther(ByVal lVouID As Integer) As Boolean
        Dim oVouFee As FinVoucherFee
        Dim rsTmp As ADODB.Recordset

        oVouFee = New FinVoucherFee
        oVouFee.SetService(G_objService)

        rsTmp = G_objService.DB_ExecSelectSQL("Select VoucherFeeID from FinVoucherFee Where VoucherID=" & lVouID.ToString)
        Do While rsTmp.EOF = False
            oVouFee.Delete(rsTmp.Fields("VoucherFeeID").Value)
            rsTmp.MoveNext()
        Loop

    End Function

    ''' <summary>
    ''' Rebuilds the voucher's posting lines, then marks it over. Fin type 0 builds the lines from
    ''' settlement logs with MakeVoucherFeeAccLog; any other type builds them from order fees with
    ''' MakeVoucherFeeOrderFee. When that step returns False, the voucher is not marked and the
    ''' result is False. An ID below 1 returns False at once.
    ''' </summary>
    Public Function OverVoucher(ByVal lVouID As Integer, Optional ByVal strOpDate As String = "1900-01-01", Optional ByVal strOpNo As String = "") As Boolean
        Dim bReturnValue As Boolean
        Dim strSQL As String


        If lVouID < 1 Then Exit Function

        bReturnValue = False
        strSQL = ""

        ' An empty operator number takes the value of LG_GetParaStr(101), and a date before 1910,
        ' including the 1900-01-01 default, becomes the current time.
        If strOpNo.Length = 0 Then strOpNo = g_objService.LG_GetParaStr(101)
        If (g_objService.DB_MyDate(strOpDate) < CDate("1910-01-01")) Then strOpDate = g_objService.SB_GetTimeNow()

        ' The load result is not used: the fin type test below reads whatever the fields hold, and
        ' both generators reload the row themselves.
        If LoadDataFromDB(lVouID) = False Then

        End If

      If Me.VoucherFinType = 0 Then
        bReturnValue = CheckVoucherOver(lVouID)
        If bReturnValue = True Then
          If Me.MakeVoucherFeeAccLog(lVouID) = True Then
            ' The VOverFlag=0 condition keeps the first completion date and person if the voucher
            ' was already marked; this update's result is not checked.
            Call G_objService.DB_ExecUpdateSQL("Update FinVoucher Set VOverFlag=1,VOverDate='" & G_objService.SB_FormatSQLString(strOpDate) & "',VOverPersonNo='" & G_objService.SB_FormatSQLString(strOpNo) & "' Where VOverFlag=0 And VoucherID=" & lVouID.ToString())
          Else
            Exit Function
          End If
        End If
      Else
        bReturnValue = CheckVoucherOver(lVouID)
        If bReturnValue = True Then
          If Me.MakeVoucherFeeOrderFee(lVouID) = True Then
            Call G_objService.DB_ExecUpdateSQL("Update FinVoucher Set VOverFlag=1,VOverDate='" & G_objService.SB_FormatSQLString(strOpDate) & "',VOverPersonNo='" & G_objService.SB_FormatSQLString(strOpNo) & "' Where VOverFlag=0 And VoucherID=" & lVouID.ToString())
          Else
            Exit Function
          End If
        End If
      End If
        ' bReturnValue comes from CheckVoucherOver, so True here means the generator returned
        ' True.
        OverVoucher = bReturnValue

    End Function

    ''' <summary>
    ''' Rebuilds all posting lines of a voucher from its settlement logs, refusing vouchers that are
    ''' already over or exported. It writes a line for the voucher's own amount and one per
    ''' settlement log with any exchange and fin-amount lines, then the prepayment line from
    ''' PrePayMakeAcc and a log entry. The bank-code refusal comes after the old lines are deleted,
    ''' so the voucher is then left without lines.
    ''' </summary>
    Public Function MakeVoucherFeeAccLog(ByVal lKeyID As Integer) As Boolean
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String
        Dim oVoucherFee As FinVoucherFee

        If lKeyID < 1 Then
            strErrorMsg = "KeyID错误!"
            Exit Function
        End If

        If Not LoadDataFromDB(lKeyID) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Exit Function
        End If
        If lVOverFlag > 0 Then
            strErrorMsg = "已经完成状态，不可生成!"
            Exit Function
        End If

        If lTransFlag > 0 Then
            strErrorMsg = "已经导出凭证，不可生成!"
            Exit Function
        End If

        ' Deleting every existing line first lets the rebuild run again without duplicating lines;
        ' the delete result is not checked.
        strSQL = "Delete FinVoucherFee Where VoucherID=" & lKeyID
        g_objService.DB_ExecUpdateSQL(strSQL)

        oVoucherFee = New FinVoucherFee
        oVoucherFee.SetService(g_objService)
        oVoucherFee.ClearData()

        oVoucherFee.VoucherID = lKeyID
        oVoucherFee.FeeObjectNo = strVoucherObjNo
        ' The voucher line is in the bank currency at the voucher's rate. Example: VInitFeeAmount
        ' 100, rate 7 and VCdtDbtType 1 give VouDebitFee 700; VCdtDbtType 0 gives VouCreditFee 700
        ' instead.
        oVoucherFee.FeeAmount = cVInitFeeAmount
        oVoucherFee.CurrencyType = lVInitCurrType
        oVoucherFee.VouExchRate = Me.cUSDExchangRate

        If Me.lVCdtDbtType <> 0 Then oVoucherFee.VouDebitFee = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate)
        oVoucherFee.VouFeeAmount = VoucherFormatMoney(cVInitFeeAmount)

        oVoucherFee.FeeNote = g_objService.MT_GetFieldContent(7, oVoucherFee.FeeObjectNo)

        '应付应收部分科目转换（银行业务不用）
        oVoucherFee.VouFeeCurrType = lVInitCurrType
        ' VoucherType 0 takes FinFeeTypeNo from the bank through VoucherCvtObjToFinCode and
        ' refuses if it is empty; other types use a fixed code for currencies 0 and 1 and an empty
        ' code for 2 to 4.
        If Me.VoucherType = 0 Then
            oVoucherFee.FinFeeTypeNo = VoucherCvtObjToFinCode(g_objService, strVoucherBankNo, lVCdtDbtType)
            If oVoucherFee.FinFeeTypeNo.Length = 0 Then
                strErrorMsg = "请设置相应银行的科目编码!客户（FinCode）供应商（CustomCode）。"
                Exit Function
            End If
        Else
        Select Case oVoucherFee.CurrencyType
          Case 0
            oVoucherFee.FinFeeTypeNo = "100101"
          Case 1
            oVoucherFee.FinFeeTypeNo = "100102"
          Case 2
            oVoucherFee.FinFeeTypeNo = ""
          Case 3
                    oVoucherFee.FinFeeTypeNo = ""
          Case 4
                    oVoucherFee.FinFeeTypeNo = ""
        End Select
        End If

        ' With the debit assignment above, VCdtDbtType 0 posts only to the credit side and any
        ' other value posts to the debit side.
        If Me.lVCdtDbtType = 0 Then
            oVoucherFee.VouCreditFee = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate)
        Else
            oVoucherFee.VouDebitFee = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate)
        End If

        oVoucherFee.FeeTypeName = g_objService.MT_GetFieldContent(200, oVoucherFee.FinFeeTypeNo)

        ' A zero amount writes no voucher line, but the settlement lines below are still made.
        If oVoucherFee.FeeAmount <> 0 Then oVoucherFee.SaveToDB()

        '===初始化基本金额字段==============================
        strSQL = "Select SvcAccount.OrderBillID,SvcOrderBill.OrderBillCode,SvcOrderBill.ShippingDate,SvcOrderBill.DRCode,FinCode,SysAccOverLog.AccOverLogID,SvcAccount.AccountID,SvcAccount.AccountObjectNo,SvcAccount.AccountCode,"
        strSQL = strSQL & "SvcAccount.InvoiceType,SysAccOverLog.ExchAmount,SysAccOverLog.FinAmount,SysAccOverLog.OverExchRate,SysAccOverLog.InitExchRate,SysAccOverLog.PayAmount,SysAccOverLog.OverFee,SvcAccount.CurrencyType,SvcAccount.CreditDebitType,SvcAccount.AccExchRate,SysAccOverLog.OverFee,SysAccOverLog.OverInvoCode,SysAccOverLog.PayCurrencyType,"
        strSQL = strSQL & "SvcAccount.TotalFeeAmount,SvcAccount.AccountType,AccountObject.ObjectNameC,SysAccOverLog.MakingDate,SysAccOverLog.OverPayType,SysAccOverLog.OverNote"
        strSQL = strSQL & " From SysAccOverLog,SvcAccount,MTObject As AccountObject,SvcOrderBill Where  SvcAccount.AccountObjectNo *= AccountObject.ObjectNo And SysAccOverLog.AccountID=SvcAccount.AccountID and  SvcAccount.OrderBillID=SvcOrderBill.OrderBillID"
        strSQL = strSQL & " And (SysAccOverLog.VoucherID=" & lKeyID & ")"

        rsTmp = g_objService.DB_ExecSelectSQL(strSQL)


        Do While rsTmp.EOF = False

            ' One FinVoucherFee object is reused for every row and cleared each time before the
            ' row's values are set.
            oVoucherFee.ClearData()
            oVoucherFee.VoucherID = lKeyID
            oVoucherFee.FeeObjectNo = g_objService.SB_MyTrim(rsTmp.Fields("AccountObjectNo").Value)
            oVoucherFee.FeeOjbectName = g_objService.SB_MyTrim(rsTmp.Fields("FinCode").Value)
            oVoucherFee.OrderBillID = g_objService.SB_MyTrim(rsTmp.Fields("OrderBillID").Value)
            oVoucherFee.RefCode = g_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value)
            oVoucherFee.FentryCode = g_objService.SB_MyTrim(rsTmp.Fields("DRCode").Value)
            ' The line amount is OverFee plus FinAmount in the account currency, while
            ' VouFeeAmount holds PayAmount. Example: OverFee 90 and FinAmount 10 give FeeAmount
            ' 100, posted as 700 at a fetched rate of 7.
            oVoucherFee.FeeAmount = VoucherFormatMoney(g_objService.SB_MyVal(rsTmp.Fields("OverFee").Value) + g_objService.SB_MyVal(rsTmp.Fields("FinAmount").Value))
            oVoucherFee.CurrencyType = g_objService.SB_MyVal(rsTmp.Fields("CurrencyType").Value)
            '核销使用即时汇率;
            oVoucherFee.VouExchRate = g_objService.SV_GetDefTsExchRate(oVoucherFee.CurrencyType, 0, " And ExchDate<='" & (Format(Me.dtVoucherDate, "yyyy-MM-dd")) & "'")
            oVoucherFee.VouFeeCurrType = g_objService.SB_MyVal(rsTmp.Fields("PayCurrencyType").Value)
            oVoucherFee.CreditDebitType = g_objService.SB_MyVal(rsTmp.Fields("CreditDebitType").Value)
            oVoucherFee.AccOverLogID = g_objService.SB_MyVal(rsTmp.Fields("AccOverLogID").Value)
            oVoucherFee.MakingDate = Now
            oVoucherFee.MakingPersonNo = g_objService.LG_GetParaStr(101)
            oVoucherFee.LatestDate = Now
            oVoucherFee.LatestPersonNo = g_objService.LG_GetParaStr(101)


            oVoucherFee.VouFeeAmount = VoucherFormatMoney(g_objService.SB_MyVal(rsTmp.Fields("PayAmount").Value))

            ' Accounts with CreditDebitType 0 post to the debit side whatever the voucher's side,
            ' and all others post to the credit side; InvoiceType (0 or not) and the currency
            ' choose FinFeeTypeNo.
            If oVoucherFee.CreditDebitType = 0 Then

                If (g_objService.SB_MyVal(rsTmp.Fields("InvoiceType").Value) = 0) Then
                    Select Case oVoucherFee.CurrencyType
                        Case 0
                            oVoucherFee.FinFeeTypeNo = "220201"
                        Case 1
                            oVoucherFee.FinFeeTypeNo = "220202"
                        Case 2
                            oVoucherFee.FinFeeTypeNo = "220204"
                        Case 3
                            oVoucherFee.FinFeeTypeNo = "220203"
                        Case 4
                            oVoucherFee.FinFeeTypeNo = "220205"
                    End Select
                Else
                    Select Case oVoucherFee.CurrencyType
                        Case 0
                            oVoucherFee.FinFeeTypeNo = "112301"
                        Case 1
                            oVoucherFee.FinFeeTypeNo = "112302"
                        Case 2
                            oVoucherFee.FinFeeTypeNo = "112304"
                        Case 3
                            oVoucherFee.FinFeeTypeNo = "112303"
                        Case 4
                            oVoucherFee.FinFeeTypeNo = "112305"
                    End Select
                End If


                If Me.lVCdtDbtType = 0 Then
                    oVoucherFee.VouDebitFee = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate)
                Else
                    oVoucherFee.VouDebitFee = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate)
                End If

            Else
                '付以开票:
                '付以付汇:
                If (g_objService.SB_MyVal(rsTmp.Fields("InvoiceType").Value) = 0) Then
                    Select Case oVoucherFee.CurrencyType
                        Case 0
                            oVoucherFee.FinFeeTypeNo = "112201"
                        Case 1
                            oVoucherFee.FinFeeTypeNo = "112202"
                        Case 2
                            oVoucherFee.FinFeeTypeNo = "112204"
                        Case 3
                            oVoucherFee.FinFeeTypeNo = "112203"
                        Case 4
                            oVoucherFee.FinFeeTypeNo = "112205"
                    End Select
                Else
                    Select Case oVoucherFee.CurrencyType
                        Case 0
                            oVoucherFee.FinFeeTypeNo = "220301"
                        Case 1
                            oVoucherFee.FinFeeTypeNo = "220302"
                        Case 2
                            oVoucherFee.FinFeeTypeNo = "220304"
                        Case 3
                            oVoucherFee.FinFeeTypeNo = "220303"
                        Case 4
                            oVoucherFee.FinFeeTypeNo = "220305"
                    End Select
                End If
                If Me.lVCdtDbtType = 0 Then
                    oVoucherFee.VouCreditFee = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate)
                Else
                    oVoucherFee.VouCreditFee = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate)
                End If
            End If

            oVoucherFee.FeeNote = g_objService.MT_GetFieldContent(7, oVoucherFee.FeeObjectNo) & " " & oVoucherFee.RefCode
            oVoucherFee.FeeTypeName = g_objService.MT_GetFieldContent(200, oVoucherFee.FinFeeTypeNo)
            ' The save result is not checked; the extra lines below copy this object's values
            ' either way.
            oVoucherFee.SaveToDB()

            ' After the main line, a nonzero ExchAmount adds a type 0 line and a nonzero FinAmount
            ' adds a type 1 line, each copying the object and reference fields of the line just
            ' saved.
            If g_objService.SB_MyVal(rsTmp.Fields("ExchAmount").Value) <> 0 Then
                Call SubMakeVoucherFee(0, g_objService.SB_MyVal(rsTmp.Fields("ExchAmount").Value), oVoucherFee)
            End If

            If g_objService.SB_MyVal(rsTmp.Fields("FinAmount").Value) <> 0 Then
                Call SubMakeVoucherFee(1, g_objService.SB_MyVal(rsTmp.Fields("FinAmount").Value), oVoucherFee)
            End If

            rsTmp.MoveNext()
        Loop

        ' 预收预付
        Call PrePayMakeAcc(lKeyID)


        ' PrePayMakeAcc runs after all other lines exist because the amount it posts is the net of
        ' the lines already saved. The log entry comes last, and the method returns True whatever
        ' the individual saves returned.
        Call g_objService.DB_ExecUpdateSQL(GetAccLogSQL(g_objService, lKeyID, 500, "生成实收实付凭证科目明细!", "", "", "", "", 0, 0, ""))

        Return True

    End Function

    ''' <summary>
    ''' Removes all posting lines of a voucher unless it was exported or its prepayment account has
    ''' a nonzero OverFeeAmount in either direction. The log entry is written only when the delete
    ''' reports success, and the prepayment account and PrePayAmount are left as they are.
    ''' </summary>
    Public Function MakeVoucherFeeAccLogCancel(ByVal lKeyID As Integer) As Boolean
        Dim strSQL As String
        Dim bResult As Boolean
        Dim oAccount As SvcAccount

        If lKeyID < 1 Then
            strErrorMsg = "KeyID错误!"
            Exit Function
        End If

        If Not LoadDataFromDB(lKeyID) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Exit Function
        End If

        If lTransFlag > 0 Then
            strErrorMsg = "已经导出财务软件，不可取消!"
            Exit Function
        End If

        If Me.lAccountID > 0 Then
            oAccount = New SvcAccount()
            oAccount.SetService(g_objService)
            ' If the account cannot be loaded, the check is skipped and the lines are still
            ' removed.
            If oAccount.LoadFromDB(lAccountID) Then
                If Abs(oAccount.OverFeeAmount) > 0 Then
                    strErrorMsg = "对应的预收预付账单已经有核销，不可取消！"
                    Exit Function
                End If
            End If
        End If

        strSQL = "Delete FinVoucherFee Where VoucherID=" & lKeyID
        bResult = g_objService.DB_ExecUpdateSQL(strSQL)

        If bResult Then
            Call g_objService.DB_ExecUpdateSQL(GetAccLogSQL(g_objService, lKeyID, 500, "取消生成凭证科目明细!", "", "", "", "", 0, 0, ""))
        End If


        Return bResult
    End Function

    ''' <summary>
    ''' Rebuilds a voucher's posting lines from the order fees linked to it through
    ''' SvcOrderFee.VoucherID, then adds one balancing line for their total. Old lines are deleted
    ''' first. Each saved fee line queues an update that sets FinInterfaceID=1 on its order fee, and
    ''' those updates run together at the end.
    ''' </summary>
    Public Function MakeVoucherFeeOrderFee(ByVal lKeyID As Integer) As Boolean
        Dim curOrderFeeAmount As Decimal
        Dim oVoucherFee As FinVoucherFee
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String
        Dim strAddlSQL As String

        If lKeyID < 1 Then
            strErrorMsg = "KeyID错误!"
            Exit Function
        End If

        If Not LoadDataFromDB(lKeyID) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Exit Function
        End If

        strAddlSQL = ""

        strSQL = "Delete FinVoucherFee Where VoucherID=" & lKeyID
        g_objService.DB_ExecUpdateSQL(strSQL)
        strSQL = "Select SvcOrderFee.OrderBillID,SvcOrderBill.OrderBillCode,SvcOrderBill.ShippingDate,SvcOrderBill.DRCode,FinCode,SvcOrderFee.OrderFeeID,SvcOrderFee.FeeObjectNo,SvcOrderFee.FeeAmount,SvcOrderFee.CurrencyType,"
        strSQL = strSQL & "SvcOrderFee.CreditDebitType,SvcOrderFee.ExchangeRate,SvcOrderFee.AccountType,FeeObject.ObjectNameC,SvcOrderFee.FeeNote"
        strSQL = strSQL & " From SvcOrderFee,MTObject As FeeObject,SvcOrderBill Where  SvcOrderFee.FeeObjectNo *= FeeObject.ObjectNo and  SvcOrderFee.OrderBillID=SvcOrderBill.OrderBillID"
        strSQL = strSQL & " And (SvcOrderFee.VoucherID=" & lKeyID & ")"

        oVoucherFee = New FinVoucherFee
        oVoucherFee.SetService(g_objService)
        curOrderFeeAmount = 0

        rsTmp = g_objService.DB_ExecSelectSQL(strSQL)

        Do While rsTmp.EOF = False

            oVoucherFee.ClearData()

            oVoucherFee.VoucherID = lKeyID

            oVoucherFee.FeeObjectNo = g_objService.SB_MyTrim(rsTmp.Fields("FeeObjectNo").Value)
            oVoucherFee.FeeOjbectName = g_objService.SB_MyTrim(rsTmp.Fields("FinCode").Value)
            oVoucherFee.OrderBillID = g_objService.SB_MyTrim(rsTmp.Fields("OrderBillID").Value)
            oVoucherFee.RefCode = g_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value)
            oVoucherFee.FentryCode = g_objService.SB_MyTrim(rsTmp.Fields("DRCode").Value)
            oVoucherFee.FeeAmount = g_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value)

            oVoucherFee.CurrencyType = g_objService.SB_MyVal(rsTmp.Fields("CurrencyType").Value)
            ' VouExchRate comes from GetDefaultExch, but the posted amount and the running total
            ' use the fee's stored ExchangeRate.
            oVoucherFee.VouExchRate = GetDefaultExch(oVoucherFee.CurrencyType, g_objService.SB_MyVal(rsTmp.Fields("ExchangeRate").Value), g_objService.DB_MyDate(rsTmp.Fields("ShippingDate").Value))

            oVoucherFee.OrderFeeID = g_objService.SB_MyVal(rsTmp.Fields("OrderFeeID").Value)

            oVoucherFee.FeeNote = g_objService.MT_GetFieldContent(7, oVoucherFee.FeeObjectNo)

            ' Each fee adds its own rounded amount, so the balancing line equals the sum of the
            ' fee postings. Example: 100 at 7 and 50 at 1 give postings of 700 and 50 and a total
            ' of 750.
            curOrderFeeAmount = curOrderFeeAmount + VoucherFormatMoney(g_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value) * g_objService.SB_MyVal(rsTmp.Fields("ExchangeRate").Value))

            ' Side 0 credits each fee and debits the total in the closing line; any other side
            ' debits each fee and credits the total.
            If lVCdtDbtType = 0 Then
                Select Case oVoucherFee.CurrencyType
                    Case 0
                        oVoucherFee.FinFeeTypeNo = "220201"
                    Case 1
                        oVoucherFee.FinFeeTypeNo = "220202"
                    Case 2
                        oVoucherFee.FinFeeTypeNo = "220203"
                    Case 3
                        oVoucherFee.FinFeeTypeNo = "220204"
                    Case 4
                        oVoucherFee.FinFeeTypeNo = "220205"
                End Select
                oVoucherFee.VouCreditFee = VoucherFormatMoney(g_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value) * g_objService.SB_MyVal(rsTmp.Fields("ExchangeRate").Value))
            Else
                Select Case oVoucherFee.CurrencyType
                    Case 0
                        oVoucherFee.FinFeeTypeNo = "112201"
                    Case 1
                        oVoucherFee.FinFeeTypeNo = "112202"
                    Case 2
                        oVoucherFee.FinFeeTypeNo = "112203"
                    Case 3
                        oVoucherFee.FinFeeTypeNo = "112204"
                    Case 4
                        oVoucherFee.FinFeeTypeNo = "112205"
                End Select
                oVoucherFee.VouDebitFee = VoucherFormatMoney(g_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value) * g_objService.SB_MyVal(rsTmp.Fields("ExchangeRate").Value))

            End If

            oVoucherFee.FeeTypeName = g_objService.MT_GetFieldContent(200, oVoucherFee.FinFeeTypeNo)

            If oVoucherFee.SaveToDB() = True Then
                strAddlSQL = strAddlSQL & "Update SvcOrderFee Set FinInterfaceID=1 Where OrderFeeID=" & oVoucherFee.OrderFeeID & vbNewLine
            End If

            rsTmp.MoveNext()
        Loop

        ' The balancing line is written even when no fee rows were found, with a total of 0.
        oVoucherFee.ClearData()

        oVoucherFee.VoucherID = lKeyID
        If lVCdtDbtType = 0 Then
            oVoucherFee.FinFeeTypeNo = "640101"
            oVoucherFee.VouDebitFee = curOrderFeeAmount
        Else
            oVoucherFee.FinFeeTypeNo = "600101"
            oVoucherFee.VouCreditFee = curOrderFeeAmount
        End If
        oVoucherFee.SaveToDB()


        Call g_objService.DB_ExecUpdateSQL(GetAccLogSQL(g_objService, lKeyID, 500, "生成应收应付凭证科目明细!", "", "", "", "", 0, 0, ""))

        ' Returns the result of the FinInterfaceID batch, or False when no fee line was saved; in
        ' that case the balancing line and the log entry are already written.
        If strAddlSQL.Length > 0 Then
            Return g_objService.DB_ExecUpdateSQL(strAddlSQL)
        Else : Return False

        End If

    End Function

    ''' <summary>
    ''' Adds one extra line next to a settlement line, copying its object, order bill and reference
    ''' fields. Type 0 carries ExchAmount at currency 0 and rate 1: a positive amount is credited
    ''' and a negative one is debited by its absolute value, so 12 credits 12 and -12 debits 12.
    ''' Type 1 carries FinAmount in the voucher currency. Each type gets its own fixed FinFeeTypeNo.
    ''' </summary>
    Private Sub SubMakeVoucherFee(ByVal lFeeType As Integer, ByVal dFeeAmount As Decimal, ByVal oStdFee As FinVoucherFee)
        Dim oVouFee As FinVoucherFee

        oVouFee = New FinVoucherFee
        oVouFee.SetService(G_objService)
        oVouFee.ClearData()

        oVouFee.VoucherID = oStdFee.VoucherID
        oVouFee.FeeObjectNo = oStdFee.FeeObjectNo
        oVouFee.FeeOjbectName = oStdFee.FeeOjbectName
        oVouFee.OrderBillID = oStdFee.OrderBillID
        oVouFee.RefCode = oStdFee.RefCode
        oVouFee.FentryCode = oStdFee.FentryCode
        ' VouFeeAmount keeps the signed rounded amount, while the posting uses its absolute value.
        oVouFee.FeeAmount = VoucherFormatMoney(dFeeAmount)
        oVouFee.CurrencyType = lVInitCurrType
        ' These defaults hold for type 1 until the rate lookup below replaces the rate; type 0
        ' overrides both.
        oVouFee.VouExchRate = cUSDExchangRate
        oVouFee.VouFeeAmount = VoucherFormatMoney(oVouFee.FeeAmount)

        If lFeeType = 0 Then
            oVouFee.CurrencyType = 0
            oVouFee.VouExchRate = 1.0#
            If dFeeAmount > 0 Then
                oVouFee.VouCreditFee = VoucherFormatMoney(dFeeAmount * oVouFee.VouExchRate)
            Else
                oVouFee.VouDebitFee = VoucherFormatMoney(Math.Abs(dFeeAmount) * oVouFee.VouExchRate)
            End If
        Else
            ' Type 1 is rated at the voucher currency's rate on or before the voucher date. For
            ' example, 5 at 7 debits 35 and -5 at 7 credits 35.
            oVouFee.VouFeeCurrType = lVInitCurrType
            oVouFee.VouExchRate = g_objService.SV_GetDefTsExchRate(lVInitCurrType, 0, " And ExchDate<='" & (Format(dtVoucherDate, "yyyy-MM-dd")) & "'")
            If dFeeAmount > 0 Then
                oVouFee.VouDebitFee = VoucherFormatMoney(Math.Abs(dFeeAmount) * oVouFee.VouExchRate)
            Else
                oVouFee.VouCreditFee = VoucherFormatMoney(Math.Abs(dFeeAmount) * oVouFee.VouExchRate)
            End If
        End If
        oVouFee.MakingDate = Now
        oVouFee.MakingPersonNo = g_objService.LG_GetParaStr(101)
        oVouFee.LatestDate = Now
        oVouFee.LatestPersonNo = g_objService.LG_GetParaStr(101)

        Select Case lFeeType
            Case 0
                oVouFee.FinFeeTypeNo = "660303"
            Case 1
                oVouFee.FinFeeTypeNo = "660301"
        End Select

        oVouFee.FeeNote = g_objService.MT_GetFieldContent(7, oStdFee.FeeObjectNo) & " " & oStdFee.RefCode

        oVouFee.FeeTypeName = g_objService.MT_GetFieldContent(200, oVouFee.FinFeeTypeNo)

        oVouFee.SaveToDB()

    End Sub

    ''' <summary>
    ''' Creates up to two vouchers for a comma-separated list of order bill IDs: one for side 1 and
    ''' one for side 0 order fees that have an account above 1 and are not yet on a voucher
    ''' (VoucherID -1). Each new voucher takes over those fees, marks the bills' accounts as
    ''' transferred and rewrites the fees' ExchangeRate with the current default rate for each
    ''' currency. The result is True when at least one voucher was saved, and lVoucherID then holds
    ''' the last one.
    ''' </summary>
    Public Function MakeVoucherOBL(ByVal strOBLIDs As String) As Boolean
        Dim strInvoiceIDs As String
        Dim iLoop As Integer
        Dim oVoucher As FinVoucher
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String
        Dim lTmpID As Integer

        Dim strAllCurr As String
        Dim iCurrID As Integer
        Dim dCurrExch As Decimal

        Dim iCount As Integer

        strInvoiceIDs = ""

        iCount = g_objService.SB_SeperateGetCount(strOBLIDs, ",")
        For iLoop = 1 To iCount
            lTmpID = g_objService.SB_MyVal(g_objService.SB_SeperateGetItem(strOBLIDs, iLoop, ","))
            ' Only IDs above 1 are kept; anything that parses to 1 or less is skipped.
            If lTmpID > 1 Then
                strInvoiceIDs = strInvoiceIDs & " OR OrderBillID=" & lTmpID.ToString()
            End If
        Next

        If strInvoiceIDs.Length > 0 Then
            ' Drops the leading " OR" of the first term. Example: " OR OrderBillID=5 OR
            ' OrderBillID=9" becomes "( OrderBillID=5 OR OrderBillID=9)". With no usable ID the
            ' method returns False before touching the database.
            strInvoiceIDs = "(" & Right(strInvoiceIDs, strInvoiceIDs.Length - 3) & ")"
        Else
            Exit Function
        End If

        oVoucher = New FinVoucher
        oVoucher.SetService(g_objService)


        ' The query only tests whether any such fee exists; the Update below repeats the same
        ' filter to link the fees.
        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where SvcOrderFee.AccountID>1 And SvcOrderFee.CreditDebitType=1 And SvcOrderFee.VoucherID=-1 And (" + strInvoiceIDs + ")" + vbNewLine
        rsTmp = g_objService.DB_ExecSelectSQL(strSQL)
        If rsTmp.EOF = False Then
            oVoucher.VoucherFinType = 1
            oVoucher.VCdtDbtType = 1
            oVoucher.VoucherDate = Now
            oVoucher.MakingDate = Now
            oVoucher.MakingPersonNo = g_objService.LG_GetParaStr(101)
            oVoucher.DepartmentNo = g_objService.LG_GetParaStr(100)
            If oVoucher.SaveToDB() = True Then
                Me.lVoucherID = oVoucher.VoucherID
                MakeVoucherOBL = True
                strSQL = "Update SvcOrderFee Set VoucherID=" & oVoucher.VoucherID & " Where SvcOrderFee.AccountID>1 And SvcOrderFee.CreditDebitType=1 And SvcOrderFee.VoucherID=-1 And (" + strInvoiceIDs + ")" + vbNewLine
                ' Accounts of these order bills get this voucher's ID only where AccVoucherID is
                ' below 1, so an account already tied to a voucher keeps that voucher.
                strSQL = strSQL + "Update SvcAccount Set AccVoucherID=" & oVoucher.VoucherID & ",TransFlag=1,TransDate=GetDate() Where AccVoucherID<1 And (" & strInvoiceIDs & ")"
                Call g_objService.DB_ExecUpdateSQL(strSQL)

                strSQL = ""
                ' Each currency in constant list 41 gets one Update line for the fees now on this
                ' voucher, using the rate from SV_GetDefTsExchRate without a date filter.
                strAllCurr = g_objService.DB_ConstGetAll(True, 41)

                For iLoop = 1 To g_objService.SB_SeperateGetCount(strAllCurr, ",")
                    iCurrID = g_objService.SB_MyVal(g_objService.SB_SeperateGetItem(strAllCurr, iLoop, ","))
                    dCurrExch = g_objService.SV_GetDefTsExchRate(iCurrID, 0)
                    strSQL = strSQL & "Update SvcOrderFee Set ExchangeRate=" & dCurrExch & " Where CurrencyType=" & iCurrID & " And VoucherID=" & Me.lVoucherID & vbNewLine
                Next iLoop
                If strSQL.Length > 0 Then Call g_objService.DB_ExecUpdateSQL(strSQL)
            End If
        End If

        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where SvcOrderFee.AccountID>1 And SvcOrderFee.CreditDebitType=0 And SvcOrderFee.VoucherID=-1 And (" + strInvoiceIDs + ")" + vbNewLine
        rsTmp = g_objService.DB_ExecSelectSQL(strSQL)
        If rsTmp.EOF = False Then
            ' ClearData resets the shared object to IsNew with ID -1, so the next SaveToDB inserts
            ' a second voucher instead of updating the first.
            oVoucher.ClearData()
            oVoucher.VoucherFinType = 1
            oVoucher.VCdtDbtType = 0
            oVoucher.VoucherDate = Now
            oVoucher.MakingDate = Now
            oVoucher.MakingPersonNo = g_objService.LG_GetParaStr(101)
            oVoucher.DepartmentNo = g_objService.LG_GetParaStr(100)
            If oVoucher.SaveToDB() = True Then
                Me.lVoucherID = oVoucher.VoucherID
                MakeVoucherOBL = True
                strSQL = "Update SvcOrderFee Set VoucherID=" & oVoucher.VoucherID & " Where SvcOrderFee.AccountID>1 And SvcOrderFee.CreditDebitType=0 And VoucherID=-1 And (" + strInvoiceIDs + ")" + vbNewLine
                ' This account update sets TransFlag only where it is 0 and does not set
                ' AccVoucherID.
                strSQL = strSQL + "Update SvcAccount Set TransFlag=1,TransDate=GetDate() Where TransFlag=0 And (" & strInvoiceIDs & ")"
                Call g_objService.DB_ExecUpdateSQL(strSQL)

                strSQL = ""
                strAllCurr = g_objService.DB_ConstGetAll(True, 41)
                For iLoop = 1 To g_objService.SB_SeperateGetCount(strAllCurr, ",")
                    iCurrID = g_objService.SB_MyVal(g_objService.SB_SeperateGetItem(strAllCurr, iLoop, ","))
                    dCurrExch = g_objService.SV_GetDefTsExchRate(iCurrID, 0)
                    strSQL = strSQL & "Update SvcOrderFee Set ExchangeRate=" & dCurrExch & " Where CurrencyType=" & iCurrID & " And VoucherID=" & Me.lVoucherID & vbNewLine
                Next iLoop
                If strSQL.Length > 0 Then Call g_objService.DB_ExecUpdateSQL(strSQL)
            End If

        End If
        ' Runs whether or not a voucher was made, so every listed order bill with MTransFlag 0 is
        ' marked once the ID list is not empty.
        strSQL = "Update SvcOrderBill Set MTransFlag=1,MTransDate=GetDate() Where MTransFlag=0 And " & strInvoiceIDs
        Call g_objService.DB_ExecUpdateSQL(strSQL)

    End Function

    ''' <summary>
    ''' Concatenates the ExU8_Voucher text for each listed voucher ID above 1 and puts a fixed
    ''' header line in front only when some text was produced; an empty result means no voucher gave
    ''' output.
    ''' </summary>
    Public Function MakeEDIU8(ByVal strVoucherIDs As String) As String
        Dim iLoop As Integer
        Dim strReturn As String
        Dim lThisVoucherID As Integer
        Dim iCount As Integer

        strReturn = ""
        iCount = g_objService.SB_SeperateGetCount(strVoucherIDs, ",")

        For iLoop = 1 To iCount
            lThisVoucherID = g_objService.SB_MyVal(g_objService.SB_SeperateGetItem(strVoucherIDs, iLoop, ","))
            If lThisVoucherID > 1 Then
                strReturn = strReturn & ExU8_Voucher(g_objService, lThisVoucherID)
            End If
        Next

        If strReturn.Length > 0 Then strReturn = "凭证输出,V800" + vbNewLine & strReturn

        MakeEDIU8 = strReturn
        Exit Function
    End Function

    ''' <summary>
    ''' Currency 0 always gets 1. Otherwise a stored rate of 0, or one within a millionth of 1,
    ''' counts as unset and is replaced by the latest table rate dated on or before dtDate; a date
    ''' before 1910 is replaced by now. Any other stored rate is returned as it is. Example:
    ''' currency 2 with a stored 1.0000005 uses the table, while a stored 7.1 returns 7.1.
    ''' </summary>
    Private Function GetDefaultExch(ByVal lCurr As Integer, ByVal dExch As Decimal, _
    ByVal dtDate As Date) As Decimal


        If lCurr = 0 Then
            GetDefaultExch = 1
        Else
            If (CDbl(dExch) > 0.999999 And CDbl(dExch) < 1.000001) Or dExch = 0 Then
                If dtDate < CDate("1910-01-01") Then dtDate = Now
                dExch = GetDefTsExchRateNew(lCurr, " And ExchDate<='" & (Format(dtDate, "yyyy-MM-dd")) & "'")
                GetDefaultExch = dExch
            Else
                GetDefaultExch = dExch
            End If
        End If


    End Function

    ''' <summary>
    ''' Returns the most recent ExchRate in TsExchRate for the target currency, filtered by the
    ''' caller's extra SQL and by the base currency text chosen from LG_GetParaInt(101). Currency 0
    ''' gives 1 without a query, no matching row gives 1, and an exception gives 0.
    ''' </summary>
    Private Function GetDefTsExchRateNew(ByVal lCurrType As Integer, ByVal strAttSQL As String) As Decimal
        Dim lBaseCurr As Integer
        Dim rsTmp As ADODB.Recordset
        Dim strTmp As String

        Try

            If lCurrType = 0 Then
                GetDefTsExchRateNew = 1.0#
                Exit Function
            End If

            lBaseCurr = g_objService.LG_GetParaInt(101)

            ' Base currency values 1 to 4 pick the matching text; 0 and any other value keep RMB.
            strTmp = " And BaseCurrText='RMB'"
            Select Case lBaseCurr
                Case 1
                    strTmp = " And BaseCurrText='USD'"
                Case 2
                    strTmp = " And BaseCurrText='HKD'"
                Case 3
                    strTmp = " And BaseCurrText='EUR'"
                Case 4
                    strTmp = " And BaseCurrText='JPY'"
            End Select

            ' The caller's text is appended straight after the CurrTo condition, so it must be
            ' empty or begin with " And".
            strAttSQL = strAttSQL + strTmp


            rsTmp = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where CurrTo=" & lCurrType.ToString() & strAttSQL & " Order By ExchDate DESC")

            If rsTmp.EOF = False Then
                GetDefTsExchRateNew = G_objService.SB_MyVal(rsTmp.Fields("ExchRate").Value)
                Exit Function
            End If

            ' Because SaveToDB treats a rate of 1 as unset, a currency with no table row is looked
            ' up again on every save.
            GetDefTsExchRateNew = 1.0#
            Exit Function
        Catch ex As Exception
            '转换出错返回0
            GetDefTsExchRateNew = 0
        End Try
    End Function

    ''' <summary>
    ''' Posts the part of the voucher amount not covered by settlements as a prepayment. It reloads
    ''' the voucher into a separate object and stores VInitFeeAmount minus VOverFeeAmount as
    ''' PrePayAmount. It then adds a line that balances the lines already saved, and creates,
    ''' updates or deletes the prepayment account and its order fee to match. Example: 1000 received
    ''' with 800 settled gives PrePayAmount 200 and an order fee of -200.
    ''' </summary>
    Private Sub PrePayMakeAcc(ByVal lKeyID As Integer)
        Dim curDelta As Decimal
        Dim oAcc As SvcAccount
        Dim oFee As SvcOrderFee
        Dim oVoucher As FinVoucher
        Dim strSQL As String
        Dim rsTmp As ADODB.Recordset
        Dim oVouFee As FinVoucherFee

        oAcc = New SvcAccount
        oAcc.SetService(g_objService)
        oFee = New SvcOrderFee
        oFee.SetService(g_objService)
        oVoucher = New FinVoucher()
        oVoucher.SetService(g_objService)
        oVouFee = New FinVoucherFee
        oVouFee.SetService(g_objService)

        If oVoucher.LoadFromDB(lKeyID) = True Then

            ' Uses the VOverFeeAmount stored in the database, so the remainder follows whatever
            ' total was last saved there.
            curDelta = oVoucher.VInitFeeAmount - oVoucher.VOverFeeAmount

            strSQL = "Update FinVoucher Set PrePayAmount=" & curDelta & " Where VoucherID=" & lKeyID
            g_objService.DB_ExecUpdateSQL(strSQL)

            If curDelta <> 0 Then
                oVouFee.ClearData()
                oVouFee.VoucherID = lKeyID
                oVouFee.FeeObjectNo = oVoucher.VoucherObjNo
                oVouFee.FeeAmount = curDelta
                oVouFee.CurrencyType = oVoucher.VInitCurrType
                oVouFee.VouExchRate = oVoucher.USDExchangRate
                oVouFee.VouFeeCurrType = oVoucher.VInitCurrType
                oVouFee.VouFeeAmount = oVouFee.FeeAmount
                ' The posting is the net of all lines so far, SUM(VouDebitFee-VouCreditFee).
                ' Example: lines debiting 700 and crediting 560 give 140, posted as VouDebitFee on
                ' side 0 or as VouCreditFee otherwise.
                If (oVoucher.VCdtDbtType = 0) Then
                    Select Case oVouFee.CurrencyType
                        Case 0
                            oVouFee.FinFeeTypeNo = "112301"
                        Case 1
                            oVouFee.FinFeeTypeNo = "112302"
                        Case 2
                            oVouFee.FinFeeTypeNo = "112303"
                        Case 3
                            oVouFee.FinFeeTypeNo = "112304"
                        Case 4
                            oVouFee.FinFeeTypeNo = "112305"
                    End Select
                    oVouFee.VouDebitFee = SubGetBalanceFeeDiff(lKeyID)
                Else
                    Select Case oVouFee.CurrencyType
                        Case 0
                            oVouFee.FinFeeTypeNo = "220301"
                        Case 1
                            oVouFee.FinFeeTypeNo = "220302"
                        Case 2
                            oVouFee.FinFeeTypeNo = "220303"
                        Case 3
                            oVouFee.FinFeeTypeNo = "220304"
                        Case 4
                            oVouFee.FinFeeTypeNo = "220305"
                    End Select
                    oVouFee.VouCreditFee = SubGetBalanceFeeDiff(lKeyID)
                End If
                oVouFee.FeeTypeName = g_objService.MT_GetFieldContent(200, oVouFee.FinFeeTypeNo)
                oVouFee.FeeNote = g_objService.MT_GetFieldContent(7, oVouFee.FeeObjectNo)
                oVouFee.SaveToDB()
            End If

            ' A nonzero remainder keeps an account in step with it. A zero remainder deletes a
            ' linked account only when nothing has been settled against it; otherwise only a log
            ' entry is written.
            If Math.Abs(curDelta) > 0 Then
                '需要新增/更新账单
                If oVoucher.AccountID < 1 Then
                    '新增账单
                    oAcc.AccountObjectNo = oVoucher.VoucherObjNo
                    oAcc.CreditDebitType = oVoucher.VCdtDbtType
                    ' The new account and its fee use VCurrType and the bill and account type held
                    ' in system values 243 and 242, while the posting line above uses
                    ' VInitCurrType.
                    oAcc.OrderBillID = g_objService.SB_MyVal(g_objService.DB_GetSystemValue(243))
                    oAcc.CurrencyType = oVoucher.VCurrType
                    oAcc.AccountType = g_objService.SB_MyVal(g_objService.DB_GetSystemValue(242))
                    oAcc.InvoiceType = 1
                    oAcc.AccExchRate = oVoucher.USDExchangRate
                    If oAcc.SaveToDB = True Then

                        oFee.FeeObjectNo = oVoucher.VoucherObjNo
                        oFee.CreditDebitType = oVoucher.VCdtDbtType
                        oFee.OrderBillID = g_objService.SB_MyVal(g_objService.DB_GetSystemValue(243))
                        oFee.CurrencyType = oVoucher.VCurrType
                        oFee.AccountType = g_objService.SB_MyVal(g_objService.DB_GetSystemValue(242))
                        oFee.FeeTypeNo = g_objService.SB_MyTrim(g_objService.DB_GetSystemValue(244))
                        ' The fee amount is always the negative absolute remainder, so 200 and
                        ' -200 both give -200.
                        oFee.UnitPrice = -Math.Abs(curDelta)
                        oFee.Unit = 1.0#
                        oFee.FeeAmount = -Math.Abs(curDelta)
                        oFee.ExchangeRate = oVoucher.USDExchangRate
                        oFee.AccountID = oAcc.AccountID
                        If oFee.SaveToDB() = True Then
                        End If
                        '关联费用到账单
                        g_objService.DB_ExecUpdateSQL("Update FinVoucher Set AccountID=" & oAcc.AccountID & " Where VoucherID=" & lKeyID)
                    End If

                Else
                    '已经存在账单
                    If oAcc.LoadFromDB(oVoucher.AccountID) Then
                        oAcc.AccountObjectNo = oVoucher.VoucherObjNo
                        oAcc.CreditDebitType = oVoucher.VCdtDbtType
                        oAcc.CurrencyType = oVoucher.VCurrType
                        oAcc.AccExchRate = oVoucher.USDExchangRate
                        If oAcc.SaveToDB = False Then
                            strErrorMsg = "对应的预收预付账单保存失败！" + oAcc.ErrorMessage
                            g_objService.DB_ExecUpdateSQL(GetAccLogSQL(g_objService, lKeyID, 500, strErrorMsg, "", "", "", "", 0, 0, ""))
                        End If
                        ' Only the first order fee found on the account is updated.
                        rsTmp = g_objService.DB_ExecSelectSQL("Select OrderFeeID From SvcOrderFee Where AccountID=" & oVoucher.AccountID)
                        If rsTmp.EOF = False Then
                            If oFee.LoadFromDB(rsTmp.Fields("OrderFeeID").Value) Then
                                oFee.CreditDebitType = oVoucher.VCdtDbtType
                                oFee.CurrencyType = oVoucher.VCurrType
                                oFee.UnitPrice = -Math.Abs(curDelta)
                                oFee.Unit = 1
                                oFee.FeeAmount = -Math.Abs(curDelta)
                                oFee.SaveToDB()
                            End If
                        End If
                    Else
                        '如果没有创建相应账单则认为账单已经被删除
                    End If
                End If
            Else
                If oVoucher.AccountID > 0 Then
                    If oAcc.LoadFromDB(oVoucher.AccountID) Then
                        If oAcc.OverFeeAmount = 0 Then
                            ' The voucher row's AccountID is not cleared when the account is
                            ' deleted here.
                            oAcc.Delete(oVoucher.AccountID)
                        Else
                            strErrorMsg = "对应的预收预付账单已经有核销，不可修改预收预付费用金额！"
                            g_objService.DB_ExecUpdateSQL(GetAccLogSQL(g_objService, lKeyID, 500, strErrorMsg, "", "", "", "", 0, 0, ""))
                        End If

                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the voucher's net of debits minus credits. A SUM without GROUP BY yields one row,
    ''' whose value is NULL when the voucher has no lines; that value goes through SB_MyVal.
    ''' </summary>
    Private Function SubGetBalanceFeeDiff(ByVal lKeyID As Integer) As Decimal
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select SUM(VouDebitFee-VouCreditFee) AS FeeDiff From FinVoucherFee Where VoucherID=" & lKeyID
        rsTmp = g_objService.DB_ExecSelectSQL(strSQL)
        If rsTmp.EOF = False Then
            SubGetBalanceFeeDiff = g_objService.SB_MyVal(rsTmp.Fields("FeeDiff").Value)
        Else
            SubGetBalanceFeeDiff = 0
        End If
    End Function

    ''' <summary>
    ''' Creates one voucher for a comma-separated list of order fee IDs and settles each fee's
    ''' account against it through SvcAccount.OverAccount. It refuses when any listed fee that has
    ''' an order bill still has AccountID -1. The voucher's object and side come from the first fee
    ''' row returned. VoucherFinType stays 0 from ClearData, so OverVoucher would later build the
    ''' lines from settlement logs.
    ''' </summary>
    Public Function MakeVoucherFromOrderFee(ByVal strOrderFeeIDs As String) As Boolean
        Dim strInvoiceIDs As String
        Dim iLoop As Integer
        Dim oAcc As SvcAccount
        Dim oVou As FinVoucher
        Dim oOb As SvcOrderBill
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String
        Dim iCount As Integer
        Dim lTmpID As Integer
        strInvoiceIDs = ""

        iCount = g_objService.SB_SeperateGetCount(strOrderFeeIDs, ",")
        For iLoop = 1 To iCount
            lTmpID = g_objService.SB_MyVal(g_objService.SB_SeperateGetItem(strOrderFeeIDs, iLoop, ","))
            If lTmpID > 1 Then
                strInvoiceIDs = strInvoiceIDs & " OR SvcOrderFee.OrderFeeID=" & lTmpID.ToString()
            End If
        Next
        If strInvoiceIDs.Length > 0 Then
            strInvoiceIDs = "(" & Right(strInvoiceIDs, strInvoiceIDs.Length - 3) & ")"
        End If

        oVou = New FinVoucher
        oVou.SetService(g_objService)

        oAcc = New SvcAccount
        oAcc.SetService(g_objService)
        oOb = New SvcOrderBill
        oOb.SetService(g_objService)

        '是否有费用未生成账单
        strSQL = "Select Distinct SvcOrderFee.OrderBillID From SvcOrderFee Where SvcOrderFee.OrderBillID>0 And SvcOrderFee.AccountID=-1 And " & strInvoiceIDs + vbNewLine
        rsTmp = g_objService.DB_ExecSelectSQL(strSQL)
        If rsTmp.EOF = False Then
            strErrorMsg = "有费用未生成账单，不可操作!"
            Exit Function
        End If
        '================================================================


        strSQL = "Select SvcOrderFee.AccountID,SvcOrderFee.FeeAmount,SvcOrderFee.FeeObjectNo,SvcOrderFee.CreditDebitType From SvcOrderFee,SvcAccount Where SvcOrderFee.AccountID=SvcAccount.AccountID And (" + strInvoiceIDs + ")" + vbNewLine
        rsTmp = g_objService.DB_ExecSelectSQL(strSQL)
        If rsTmp.EOF = False Then
            oVou.ClearData()
            oVou.VCdtDbtType = 0
            oVou.VoucherDate = Now
            oVou.MakingDate = Now
            oVou.MakingPersonNo = g_objService.LG_GetParaStr(101)
            oVou.DepartmentNo = g_objService.LG_GetParaStr(100)
            ' Sets the other instance's private field directly, which skips the setter; the object
            ' is IsNew after ClearData, so SaveToDB inserts either way.
            oVou.strVoucherObjNo = g_objService.SB_MyTrim(rsTmp.Fields("FeeObjectNo").Value)
            oVou.VCdtDbtType = g_objService.SB_MyVal(rsTmp.Fields("CreditDebitType").Value)
            If oVou.SaveToDB() = True Then
                Do While rsTmp.EOF = False
                    lTmpID = g_objService.SB_MyVal(rsTmp.Fields("AccountID").Value)
                    If lTmpID > 0 Then
                        ' OverFeeAmount is set on the shared account object before each
                        ' OverAccount call, carrying that fee's amount for account lTmpID.
                        oAcc.OverFeeAmount = g_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value)
                        oAcc.OverAccount(2, lTmpID, 3, "1900-01-01", oVou.VoucherID)
                    End If
                    rsTmp.MoveNext()
                Loop
                ' True is returned once the voucher is saved, whatever OverAccount did for each
                ' account; no matching fee, or a failed save, gives False.
                Return True
            End If
        End If
        Return False

    End Function

End Class
