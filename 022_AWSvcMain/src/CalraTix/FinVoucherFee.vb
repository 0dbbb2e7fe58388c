Imports AWSvcMain
Imports ADODB
Imports CalvoBex
Namespace Global.CalraTix
''' <summary>
''' Holds one FinVoucherFee row in private fields that mirror its columns one for one, and exposes
''' them through properties. Every setter except VoucherFeeID and ObjStatus moves the object from
''' SL_Loaded to SL_Modify when the value really changes. The state in lObjStatus then decides what
''' SaveToDB sends: an Insert for SL_AddNew, an Update for SL_Modify, and nothing for SL_Loaded.
''' Every database call below goes through G_objService, which SetService assigns, so SetService
''' must succeed before any load, save or delete.
''' </summary>
Public Class FinVoucherFee
    Inherits SysBaseCargo

    ' 本地变量
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Text behind ErrorMessage. The error paths below append ErrorToString() to whatever it
    ''' already holds rather than replace it, so a caller reading it after several failures sees
    ''' them joined.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row, with -1 after ClearData meaning no row yet. LoadFromDB, CopyFromDB
    ''' and Delete fall back to it when they are called without a key.
    ''' </summary>
    Private lVoucherFeeID As Integer
    ''' <summary>
    ''' Key of the parent voucher. CheckVoucherTotal is given this value after each save or delete,
    ''' and the -1 set by ClearData makes that call return at once.
    ''' </summary>
    Private lVoucherID As Integer
    ''' <summary>
    ''' Dates default to 1900-01-01 after ClearData and are written into the SQL as 'yyyy-MM-dd
    ''' HH:mm:ss' text, so that default goes out as '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strFeeObjectNo As String
    Private strFeeTypeNo As String
    Private cUnit As Decimal
    Private cUnitPrice As Decimal
    Private cFeeAmount As Decimal
    Private lCreditDebitType As Integer
    Private lCurrencyType As Integer
    Private strFeeNote As String
    Private strClassNo As String
    Private strDepartmentNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private strFinFeeTypeNo As String
    Private strFeeTypeName As String
    Private strFinFeeObjectNo As String
    Private strFeeOjbectName As String
    Private strRefCode As String
    ''' <summary>
    ''' OrderBillID, HBillID, OrderFeeID and AccOverLogID reset to -1 rather than 0 in ClearData,
    ''' the same no-row marker used for the key, and are stored that way if never set.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strFentryCode As String
    Private lOrderFeeID As Integer
    Private cVouFeeAmount As Decimal
    Private lVouFeeOvrFlag As Integer
    Private dtVouFeeOverDate As Date
    Private strVouFeeOverPsnNo As String
    ''' <summary>
    ''' Credit side amount. CheckCreditDebit runs before every insert or update and zeroes
    ''' cVouDebitFee whenever this is not 0, so a row written by SaveToDB never carries both sides
    ''' non-zero.
    ''' </summary>
    Private cVouCreditFee As Decimal
    Private cVouDebitFee As Decimal
    Private cVouExchRate As Decimal
    Private lAccOverLogID As Integer
    Private lVouFeeCurrType As Integer
    Private lVouSourceType As Integer

    ''' <summary>
    ''' Starts every instance through ClearData, so a new object is in SL_AddNew with VoucherFeeID
    ''' -1, and a save inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Keeps objSvc only when its DB_IsConnect reports a connection. Otherwise G_objService is left
    ''' as it was, and False tells the caller that the loads and saves below cannot run.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        '判断是否开放系统
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' Lets a caller set the state directly, for example SL_Modify to make SaveToDB update a row
    ''' whose properties were never touched. Unlike the data setters, it does not go through
    ''' ChangeObjStatus.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal nVal As SysConst.SysObjStatusConstants)
            If lObjStatus <> nVal Then
                lObjStatus = nVal
            End If
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' The key setter neither compares nor calls ChangeObjStatus, so assigning a key alone leaves
    ''' the state unchanged. A Loaded object pointed at another key still saves nothing.
    ''' </summary>
    Public Property VoucherFeeID() As Integer
        Get
            VoucherFeeID = lVoucherFeeID
        End Get
        Set(ByVal nVal As Integer)
            lVoucherFeeID = nVal

        End Set
    End Property
    ''' <summary>
    ''' Same pattern as every data property below: the value is stored, and ChangeObjStatus called,
    ''' only when it differs. Assigning 5 to a Loaded line that already holds 5 keeps it Loaded, and
    ''' SaveToDB then skips the update.
    ''' </summary>
    Public Property VoucherID() As Integer
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal nVal As Integer)
            If lVoucherID <> nVal Then
                lVoucherID = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal nVal As Date)
            If dtMakingDate <> nVal Then
                dtMakingDate = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal nVal As String)
            ' VB's string <> treats Nothing and "" as equal, so assigning Nothing to a cleared
            ' text field does not mark the object modified.
            If strMakingPersonNo <> nVal Then
                strMakingPersonNo = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeObjectNo() As String
        Get
            FeeObjectNo = strFeeObjectNo
        End Get
        Set(ByVal nVal As String)
            If strFeeObjectNo <> nVal Then
                strFeeObjectNo = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTypeNo() As String
        Get
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal nVal As String)
            If strFeeTypeNo <> nVal Then
                strFeeTypeNo = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Unit() As Decimal
        Get
            Unit = cUnit
        End Get
        Set(ByVal nVal As Decimal)
            ' Decimal comparison is by value, so replacing 2.0 with 2.00 counts as no change and
            ' leaves the state alone.
            If cUnit <> nVal Then
                cUnit = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal nVal As Decimal)
            If cUnitPrice <> nVal Then
                cUnitPrice = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeAmount() As Decimal
        Get
            FeeAmount = cFeeAmount
        End Get
        Set(ByVal nVal As Decimal)
            If cFeeAmount <> nVal Then
                cFeeAmount = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CreditDebitType() As Integer
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal nVal As Integer)
            If lCreditDebitType <> nVal Then
                lCreditDebitType = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal nVal As Integer)
            If lCurrencyType <> nVal Then
                lCurrencyType = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeNote() As String
        Get
            FeeNote = strFeeNote
        End Get
        Set(ByVal nVal As String)
            If strFeeNote <> nVal Then
                strFeeNote = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal nVal As String)
            If strClassNo <> nVal Then
                strClassNo = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal nVal As String)
            If strDepartmentNo <> nVal Then
                strDepartmentNo = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal nVal As Date)
            If dtLatestDate <> nVal Then
                dtLatestDate = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal nVal As String)
            If strLatestPersonNo <> nVal Then
                strLatestPersonNo = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FinFeeTypeNo() As String
        Get
            FinFeeTypeNo = strFinFeeTypeNo
        End Get
        Set(ByVal nVal As String)
            If strFinFeeTypeNo <> nVal Then
                strFinFeeTypeNo = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTypeName() As String
        Get
            FeeTypeName = strFeeTypeName
        End Get
        Set(ByVal nVal As String)
            If strFeeTypeName <> nVal Then
                strFeeTypeName = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FinFeeObjectNo() As String
        Get
            FinFeeObjectNo = strFinFeeObjectNo
        End Get
        Set(ByVal nVal As String)
            If strFinFeeObjectNo <> nVal Then
                strFinFeeObjectNo = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeOjbectName() As String
        Get
            FeeOjbectName = strFeeOjbectName
        End Get
        Set(ByVal nVal As String)
            If strFeeOjbectName <> nVal Then
                strFeeOjbectName = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RefCode() As String
        Get
            RefCode = strRefCode
        End Get
        Set(ByVal nVal As String)
            If strRefCode <> nVal Then
                strRefCode = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal nVal As Integer)
            If lOrderBillID <> nVal Then
                lOrderBillID = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal nVal As Integer)
            If lHBillID <> nVal Then
                lHBillID = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FentryCode() As String
        Get
            FentryCode = strFentryCode
        End Get
        Set(ByVal nVal As String)
            If strFentryCode <> nVal Then
                strFentryCode = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderFeeID() As Integer
        Get
            OrderFeeID = lOrderFeeID
        End Get
        Set(ByVal nVal As Integer)
            If lOrderFeeID <> nVal Then
                lOrderFeeID = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VouFeeAmount() As Decimal
        Get
            VouFeeAmount = cVouFeeAmount
        End Get
        Set(ByVal nVal As Decimal)
            If cVouFeeAmount <> nVal Then
                cVouFeeAmount = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VouFeeOvrFlag() As Integer
        Get
            VouFeeOvrFlag = lVouFeeOvrFlag
        End Get
        Set(ByVal nVal As Integer)
            If lVouFeeOvrFlag <> nVal Then
                lVouFeeOvrFlag = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VouFeeOverDate() As Date
        Get
            VouFeeOverDate = dtVouFeeOverDate
        End Get
        Set(ByVal nVal As Date)
            If dtVouFeeOverDate <> nVal Then
                dtVouFeeOverDate = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VouFeeOverPsnNo() As String
        Get
            VouFeeOverPsnNo = strVouFeeOverPsnNo
        End Get
        Set(ByVal nVal As String)
            If strVouFeeOverPsnNo <> nVal Then
                strVouFeeOverPsnNo = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Both credit and debit may be set here. When credit is non-zero, though, the debit value
    ''' lasts only until the next save, where CheckCreditDebit zeroes it.
    ''' </summary>
    Public Property VouCreditFee() As Decimal
        Get
            VouCreditFee = cVouCreditFee
        End Get
        Set(ByVal nVal As Decimal)
            If cVouCreditFee <> nVal Then
                cVouCreditFee = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VouDebitFee() As Decimal
        Get
            VouDebitFee = cVouDebitFee
        End Get
        Set(ByVal nVal As Decimal)
            If cVouDebitFee <> nVal Then
                cVouDebitFee = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VouExchRate() As Decimal
        Get
            VouExchRate = cVouExchRate
        End Get
        Set(ByVal nVal As Decimal)
            If cVouExchRate <> nVal Then
                cVouExchRate = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccOverLogID() As Integer
        Get
            AccOverLogID = lAccOverLogID
        End Get
        Set(ByVal nVal As Integer)
            If lAccOverLogID <> nVal Then
                lAccOverLogID = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VouFeeCurrType() As Integer
        Get
            VouFeeCurrType = lVouFeeCurrType
        End Get
        Set(ByVal nVal As Integer)
            If lVouFeeCurrType <> nVal Then
                lVouFeeCurrType = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VouSourceType() As Integer
        Get
            VouSourceType = lVouSourceType
        End Get
        Set(ByVal nVal As Integer)
            If lVouSourceType <> nVal Then
                lVouSourceType = nVal
                ChangeObjStatus()
            End If
        End Set
    End Property
    '///////////////////////////////////////////////
    ' 过程名称:LoadFromDB
    ' 过程功能:从数据库加载特定的记录
    ' 输入参数:lKey
    ' 返回值:True,False
    '///////////////////////////////////////////////
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Loads one row into this object by key, falling back to VoucherFeeID when no key is
        ' given. Any runtime error is routed to ErrorHandle, which returns False.
        On Error GoTo ErrorHandle
        ' 如果参数中没有指定要读取的记录的主键,而属性中该键有效,则使用属性中的记录号
        If lKey < 0 Then
            lKey = Me.lVoucherFeeID
        End If
        ' A key still below zero after the fallback ends the call with the default False, without
        ' touching the current data or the error text. A key of 0 is accepted and simply looked
        ' up.
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False
        ' 如果数据库没有连接,则中止加载操作
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False both when no row matches and when reading a column
            ' fails. Either way the jump to ErrorHandle clears the object.
            If Me.LoadDataFromDB(lKey) = True Then
                Me.lVoucherFeeID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' 设置对象状态标志
        Me.lObjStatus = SysConst.SysObjStatusConstants.SL_Loaded
        Exit Function
ErrorHandle:
        ' Resets every field and sets the state to SL_AddNew. A failed load therefore leaves a
        ' blank new line, not a mix of old values and partly read columns.
        Me.ClearData()
        ' The handler appends ErrorToString() to any message set above, such as the no-connection
        ' text.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    '///////////////////////////////////////////////
    ' 过程名称:CopyFromDB
    ' 过程功能:从数据库加载特定的记录
    ' 输入参数:lKey
    ' 返回值:True,False
    '///////////////////////////////////////////////
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' 没有拷贝主键参数,则从原加载的记录号中拷贝(复制)
        If lKey < 0 Then
            ' With no key given, copies the row this object last held. On success the object ends
            ' in SL_AddNew, and SaveToDB will insert it as a new row.
            lKey = Me.lVoucherFeeID
        End If
        ' 还是没有主键值
        If lKey < 0 Then
            CopyFromDB = False
            ' 输入的参数和已加载的主键相同,则表示已经加载,复用以有的数据,
            ' 只需要把状态标记为新增
        ElseIf lKey = Me.lVoucherFeeID And Me.lObjStatus = SysConst.SysObjStatusConstants.SL_Loaded Then
            ' 已经加载(Loaded)状态时,直接改为新增(AddNEW)状态
            Me.lVoucherFeeID = -1
            Me.lObjStatus = SysConst.SysObjStatusConstants.SL_AddNew
            ' In this shortcut VoucherFeeID becomes -1 as below; the insert does not use it:
            ' GetInsertSQL leaves out VoucherFeeID, and SaveToDB sets it to DB_GetInsertID's
            ' result.
            CopyFromDB = True
        ElseIf Me.LoadFromDB(lKey) = True Then
            ' Dropping the key after a fresh load turns the loaded data, VoucherID included, into
            ' a new line. For example, CopyFromDB(12) then SaveToDB gives a second line with a new
            ' key on the same voucher, whose totals are then rechecked.
            Me.lVoucherFeeID = -1
            Me.lObjStatus = SysConst.SysObjStatusConstants.SL_AddNew
            CopyFromDB = True
        Else
            ' LoadFromDB has already cleared the object on this path.
            CopyFromDB = False
        End If
    End Function
    '///////////////////////////////////////////////
    ' 过程名称:SaveToDB
    ' 过程功能:将对象属性保存到数据库,并标记新的对象状态
    ' 输入参数:无
    ' 返回值:True,False
    '///////////////////////////////////////////////
    Public Function SaveToDB() As Boolean
        ' Writes the object according to its state and, after an insert or update, has the parent
        ' voucher rechecked. A missing connection or an unexpected state returns False, with text
        ' added to ErrorMessage.
        On Error GoTo ErrorHandle
        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            ' SL_AddNew inserts and SL_Modify updates by VoucherFeeID. SL_Loaded returns True with
            ' no database work, and any other state, such as SL_Unloaded, is an error.
            Select Case Me.lObjStatus
                Case SysConst.SysObjStatusConstants.SL_AddNew
                    ' Runs before the SQL is built, so the zeroed debit goes into the statement as
                    ' well as staying in the object.
                    Me.CheckCreditDebit()
                    strSQL = Me.GetInsertSQL
                    ' DB_GetInsertID runs the Insert and hands back the new key. A result of 0 or
                    ' less is treated as failure: lVoucherFeeID keeps that value and the state
                    ' stays SL_AddNew, so another save inserts again.
                    Me.lVoucherFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lVoucherFeeID > 0 Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.SL_Loaded
                        ' Called only after the Insert has returned a key, with the voucher key
                        ' this line carries.
                        Call Me.CheckVoucherTotal(Me.lVoucherID)
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysConst.SysObjStatusConstants.SL_Modify
                    Me.CheckCreditDebit()
                    strSQL = Me.GetUpdateSQL
                    ' DB_ExecUpdateSQL's Boolean is the only success check. The Where clause
                    ' matches on VoucherFeeID, so the key must still be the one that was loaded.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.SL_Loaded
                        Call Me.CheckVoucherTotal(Me.lVoucherID)
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysConst.SysObjStatusConstants.SL_Loaded
                    ' Nothing has changed since the last load or save, so nothing is written and
                    ' the voucher is not rechecked.
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ' 从数据库删除操作
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Deletes the row by key, defaulting to VoucherFeeID, then rechecks its voucher and clears
        ' this object.
        On Error GoTo ErrorHandle
        ' 没有拷贝主键参数,则从原加载的记录号中拷贝(复制)
        If lKey < 0 Then
            lKey = Me.lVoucherFeeID
        End If
        ' Unlike LoadFromDB, a missing key here sets a message before returning False.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' Loading first fills lVoucherID from the row being deleted, which CheckVoucherTotal
            ' needs after the Delete. It also replaces whatever the object held before with that
            ' row. When no row matches, nothing is deleted and Delete stays False.
            If Me.LoadFromDB(lKey) = True Then
                Dim strSQL As String
                strSQL = "Delete FinVoucherFee Where VoucherFeeID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    ' Must run before ClearData below, which sets lVoucherID to -1 and would make
                    ' the recheck return at once.
                    Call Me.CheckVoucherTotal(Me.lVoucherID)
                    Me.lObjStatus = SysConst.SysObjStatusConstants.SL_AddNew
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrorHandle
                End If
                Delete = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' Reached both after a successful delete and when the row could not be loaded, leaving the
        ' object a blank SL_AddNew line either way.
        Call Me.ClearData()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '///////////////////////////////////////////////
    ' 过程名称:LoadDataFromDB
    ' 过程功能:从数据库读取数据
    ' 输入参数:lKey
    ' 返回值:True,False
    '///////////////////////////////////////////////
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        ' Reads one row into the fields. LoadFromDB, its caller, owns the state change and the
        ' clearing on failure.
        On Error GoTo ErrorHandle
        Dim myRec As Recordset
        LoadDataFromDB = False
        ' Selects every column of the row whose key is lKey. The key is an Integer, so it is
        ' concatenated as a plain number.
        myRec = G_objService.DB_ExecSelectSQL("Select * From FinVoucherFee Where VoucherFeeID = " & lKey, False)
        ' EOF on the returned recordset means no row matched. That is reported as False without
        ' touching any field.
        If myRec.EOF Then
            LoadDataFromDB = False
            myRec.Close()
            Exit Function
        Else
            ' True is set before the columns are read. A failure while reading jumps to
            ' ErrorHandle, which turns it back to False, but fields read before the failure keep
            ' their new values until LoadFromDB clears them.
            LoadDataFromDB = True
        End If
        ' Columns go straight into the private fields, not through the properties, so reading
        ' never fires ChangeObjStatus. Each value is passed through SB_MyVal, SB_MyTrim or
        ' DB_MyDate according to the field's type.
        Me.lVoucherID = G_objService.SB_MyVal(myRec.Fields("VoucherID").Value)
        Me.dtMakingDate = G_objService.DB_MyDate(myRec.Fields("MakingDate").Value)
        Me.strMakingPersonNo = G_objService.SB_MyTrim(myRec.Fields("MakingPersonNo").Value)
        Me.strFeeObjectNo = G_objService.SB_MyTrim(myRec.Fields("FeeObjectNo").Value)
        Me.strFeeTypeNo = G_objService.SB_MyTrim(myRec.Fields("FeeTypeNo").Value)
        Me.cUnit = G_objService.SB_MyVal(myRec.Fields("Unit").Value)
        Me.cUnitPrice = G_objService.SB_MyVal(myRec.Fields("UnitPrice").Value)
        Me.cFeeAmount = G_objService.SB_MyVal(myRec.Fields("FeeAmount").Value)
        Me.lCreditDebitType = G_objService.SB_MyVal(myRec.Fields("CreditDebitType").Value)
        Me.lCurrencyType = G_objService.SB_MyVal(myRec.Fields("CurrencyType").Value)
        Me.strFeeNote = G_objService.SB_MyTrim(myRec.Fields("FeeNote").Value)
        Me.strClassNo = G_objService.SB_MyTrim(myRec.Fields("ClassNo").Value)
        Me.strDepartmentNo = G_objService.SB_MyTrim(myRec.Fields("DepartmentNo").Value)
        Me.dtLatestDate = G_objService.DB_MyDate(myRec.Fields("LatestDate").Value)
        Me.strLatestPersonNo = G_objService.SB_MyTrim(myRec.Fields("LatestPersonNo").Value)
        Me.strFinFeeTypeNo = G_objService.SB_MyTrim(myRec.Fields("FinFeeTypeNo").Value)
        Me.strFeeTypeName = G_objService.SB_MyTrim(myRec.Fields("FeeTypeName").Value)
        Me.strFinFeeObjectNo = G_objService.SB_MyTrim(myRec.Fields("FinFeeObjectNo").Value)
        Me.strFeeOjbectName = G_objService.SB_MyTrim(myRec.Fields("FeeOjbectName").Value)
        Me.strRefCode = G_objService.SB_MyTrim(myRec.Fields("RefCode").Value)
        Me.lOrderBillID = G_objService.SB_MyVal(myRec.Fields("OrderBillID").Value)
        Me.lHBillID = G_objService.SB_MyVal(myRec.Fields("HBillID").Value)
        Me.strFentryCode = G_objService.SB_MyTrim(myRec.Fields("FentryCode").Value)
        Me.lOrderFeeID = G_objService.SB_MyVal(myRec.Fields("OrderFeeID").Value)
        Me.cVouFeeAmount = G_objService.SB_MyVal(myRec.Fields("VouFeeAmount").Value)
        Me.lVouFeeOvrFlag = G_objService.SB_MyVal(myRec.Fields("VouFeeOvrFlag").Value)
        Me.dtVouFeeOverDate = G_objService.DB_MyDate(myRec.Fields("VouFeeOverDate").Value)
        Me.strVouFeeOverPsnNo = G_objService.SB_MyTrim(myRec.Fields("VouFeeOverPsnNo").Value)
        Me.cVouCreditFee = G_objService.SB_MyVal(myRec.Fields("VouCreditFee").Value)
        Me.cVouDebitFee = G_objService.SB_MyVal(myRec.Fields("VouDebitFee").Value)
        Me.cVouExchRate = G_objService.SB_MyVal(myRec.Fields("VouExchRate").Value)
        Me.lAccOverLogID = G_objService.SB_MyVal(myRec.Fields("AccOverLogID").Value)
        Me.lVouFeeCurrType = G_objService.SB_MyVal(myRec.Fields("VouFeeCurrType").Value)
        Me.lVouSourceType = G_objService.SB_MyVal(myRec.Fields("VouSourceType").Value)
        myRec.Close()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not myRec Is Nothing AndAlso myRec.State <> ObjectStateEnum.adStateClosed Then myRec.Close()
        LoadDataFromDB = False
    End Function
    '///////////////////////////////////////////////
    ' 过程名称:GetUpdateSQL
    ' 过程功能:获取更新语句
    ' 输入参数:
    ' 返回值:更新的SQL语句
    '///////////////////////////////////////////////
    Private Function GetUpdateSQL() As String
        Dim strTempSQL As String
        Dim strSQL As String

        ' Builds one Update that rewrites every column from the current fields, not just the
        ' changed ones, keyed on VoucherFeeID. VoucherFeeID itself is not in the Set list.
        strTempSQL = "Update FinVoucherFee Set "


        strTempSQL = strTempSQL & "VoucherID=" & Me.lVoucherID & ","
        strTempSQL = strTempSQL & "MakingDate='" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Every text field goes through SB_FormatSQLString before it is wrapped in single quotes.
        ' The same treatment is used in GetInsertSQL.
        strTempSQL = strTempSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strTempSQL = strTempSQL & "FeeObjectNo='" & G_objService.SB_FormatSQLString(Me.strFeeObjectNo) & "',"
        strTempSQL = strTempSQL & "FeeTypeNo='" & G_objService.SB_FormatSQLString(Me.strFeeTypeNo) & "',"
        strTempSQL = strTempSQL & "Unit=" & Me.cUnit & ","
        strTempSQL = strTempSQL & "UnitPrice=" & Me.cUnitPrice & ","
        strTempSQL = strTempSQL & "FeeAmount=" & Me.cFeeAmount & ","
        ' Numeric fields are appended unquoted, so a CreditDebitType of 1 becomes
        ' CreditDebitType=1.
        strTempSQL = strTempSQL & "CreditDebitType=" & Me.lCreditDebitType & ","
        strTempSQL = strTempSQL & "CurrencyType=" & Me.lCurrencyType & ","
        strTempSQL = strTempSQL & "FeeNote='" & G_objService.SB_FormatSQLString(Me.strFeeNote) & "',"
        strTempSQL = strTempSQL & "ClassNo='" & G_objService.SB_FormatSQLString(Me.strClassNo) & "',"
        strTempSQL = strTempSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        strTempSQL = strTempSQL & "LatestDate='" & Format(Me.dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTempSQL = strTempSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(Me.strLatestPersonNo) & "',"
        strTempSQL = strTempSQL & "FinFeeTypeNo='" & G_objService.SB_FormatSQLString(Me.strFinFeeTypeNo) & "',"
        strTempSQL = strTempSQL & "FeeTypeName='" & G_objService.SB_FormatSQLString(Me.strFeeTypeName) & "',"
        strTempSQL = strTempSQL & "FinFeeObjectNo='" & G_objService.SB_FormatSQLString(Me.strFinFeeObjectNo) & "',"
        strTempSQL = strTempSQL & "FeeOjbectName='" & G_objService.SB_FormatSQLString(Me.strFeeOjbectName) & "',"
        strTempSQL = strTempSQL & "RefCode='" & G_objService.SB_FormatSQLString(Me.strRefCode) & "',"
        strTempSQL = strTempSQL & "OrderBillID=" & Me.lOrderBillID & ","
        strTempSQL = strTempSQL & "HBillID=" & Me.lHBillID & ","
        strTempSQL = strTempSQL & "FentryCode='" & G_objService.SB_FormatSQLString(Me.strFentryCode) & "',"
        strTempSQL = strTempSQL & "OrderFeeID=" & Me.lOrderFeeID & ","
        strTempSQL = strTempSQL & "VouFeeAmount=" & Me.cVouFeeAmount & ","
        strTempSQL = strTempSQL & "VouFeeOvrFlag=" & Me.lVouFeeOvrFlag & ","
        strTempSQL = strTempSQL & "VouFeeOverDate='" & Format(Me.dtVouFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTempSQL = strTempSQL & "VouFeeOverPsnNo='" & G_objService.SB_FormatSQLString(Me.strVouFeeOverPsnNo) & "',"
        strTempSQL = strTempSQL & "VouCreditFee=" & Me.cVouCreditFee & ","
        strTempSQL = strTempSQL & "VouDebitFee=" & Me.cVouDebitFee & ","
        strTempSQL = strTempSQL & "VouExchRate=" & Me.cVouExchRate & ","
        strTempSQL = strTempSQL & "AccOverLogID=" & Me.lAccOverLogID & ","
        strTempSQL = strTempSQL & "VouFeeCurrType=" & Me.lVouFeeCurrType & ","
        ' The last column carries no trailing comma, so adding a column after it means adding a
        ' comma here.
        strTempSQL = strTempSQL & "VouSourceType=" & Me.lVouSourceType & ""
        strTempSQL = strTempSQL & " Where VoucherFeeID=" & Me.lVoucherFeeID
        strSQL = strTempSQL
        GetUpdateSQL = strSQL
    End Function
    '///////////////////////////////////////////////
    ' 过程名称:GetInsertSQL
    ' 过程功能:获取插入语句
    ' 输入参数:无
    ' 返回值:插入的SQL语句
    '///////////////////////////////////////////////
    Private Function GetInsertSQL() As String
        Dim strTempSQL As String
        Dim strSQL As String

        ' Builds an Insert naming 34 columns, from VoucherID through VouSourceType. VoucherFeeID
        ' is left out, and SaveToDB takes the new key from DB_GetInsertID.
        strTempSQL = "Insert Into FinVoucherFee ("

        strTempSQL = strTempSQL & "VoucherID,"
        strTempSQL = strTempSQL & "MakingDate,"
        strTempSQL = strTempSQL & "MakingPersonNo,"
        strTempSQL = strTempSQL & "FeeObjectNo,"
        strTempSQL = strTempSQL & "FeeTypeNo,"
        strTempSQL = strTempSQL & "Unit,"
        strTempSQL = strTempSQL & "UnitPrice,"
        strTempSQL = strTempSQL & "FeeAmount,"
        strTempSQL = strTempSQL & "CreditDebitType,"
        strTempSQL = strTempSQL & "CurrencyType,"
        strTempSQL = strTempSQL & "FeeNote,"
        strTempSQL = strTempSQL & "ClassNo,"
        strTempSQL = strTempSQL & "DepartmentNo,"
        strTempSQL = strTempSQL & "LatestDate,"
        strTempSQL = strTempSQL & "LatestPersonNo,"
        strTempSQL = strTempSQL & "FinFeeTypeNo,"
        strTempSQL = strTempSQL & "FeeTypeName,"
        strTempSQL = strTempSQL & "FinFeeObjectNo,"
        strTempSQL = strTempSQL & "FeeOjbectName,"
        strTempSQL = strTempSQL & "RefCode,"
        strTempSQL = strTempSQL & "OrderBillID,"
        strTempSQL = strTempSQL & "HBillID,"
        strTempSQL = strTempSQL & "FentryCode,"
        strTempSQL = strTempSQL & "OrderFeeID,"
        strTempSQL = strTempSQL & "VouFeeAmount,"
        strTempSQL = strTempSQL & "VouFeeOvrFlag,"
        strTempSQL = strTempSQL & "VouFeeOverDate,"
        strTempSQL = strTempSQL & "VouFeeOverPsnNo,"
        strTempSQL = strTempSQL & "VouCreditFee,"
        strTempSQL = strTempSQL & "VouDebitFee,"
        strTempSQL = strTempSQL & "VouExchRate,"
        strTempSQL = strTempSQL & "AccOverLogID,"
        strTempSQL = strTempSQL & "VouFeeCurrType,"
        strTempSQL = strTempSQL & "VouSourceType"
        ' The values below must stay in the same order as the column list above. Moving or adding
        ' a column in one list without the other shifts every later value into the wrong column.
        strTempSQL = strTempSQL & ") Values("

        ' Formatting matches GetUpdateSQL: quoted 'yyyy-MM-dd HH:mm:ss' dates, strings passed
        ' through SB_FormatSQLString, and bare numbers. A -1 OrderBillID from ClearData is
        ' therefore stored as -1.
        strTempSQL = strTempSQL & Me.lVoucherID & ","
        strTempSQL = strTempSQL & "'" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strFeeObjectNo) & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strFeeTypeNo) & "',"
        strTempSQL = strTempSQL & Me.cUnit & ","
        strTempSQL = strTempSQL & Me.cUnitPrice & ","
        strTempSQL = strTempSQL & Me.cFeeAmount & ","
        strTempSQL = strTempSQL & Me.lCreditDebitType & ","
        strTempSQL = strTempSQL & Me.lCurrencyType & ","
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strFeeNote) & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strClassNo) & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        strTempSQL = strTempSQL & "'" & Format(Me.dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strLatestPersonNo) & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strFinFeeTypeNo) & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strFeeTypeName) & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strFinFeeObjectNo) & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strFeeOjbectName) & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strRefCode) & "',"
        strTempSQL = strTempSQL & Me.lOrderBillID & ","
        strTempSQL = strTempSQL & Me.lHBillID & ","
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strFentryCode) & "',"
        strTempSQL = strTempSQL & Me.lOrderFeeID & ","
        strTempSQL = strTempSQL & Me.cVouFeeAmount & ","
        strTempSQL = strTempSQL & Me.lVouFeeOvrFlag & ","
        strTempSQL = strTempSQL & "'" & Format(Me.dtVouFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTempSQL = strTempSQL & "'" & G_objService.SB_FormatSQLString(Me.strVouFeeOverPsnNo) & "',"
        strTempSQL = strTempSQL & Me.cVouCreditFee & ","
        strTempSQL = strTempSQL & Me.cVouDebitFee & ","
        strTempSQL = strTempSQL & Me.cVouExchRate & ","
        strTempSQL = strTempSQL & Me.lAccOverLogID & ","
        strTempSQL = strTempSQL & Me.lVouFeeCurrType & ","
        strTempSQL = strTempSQL & Me.lVouSourceType & ""
        strTempSQL = strTempSQL & ")"
        strSQL = strTempSQL
        GetInsertSQL = strSQL
    End Function
    '///////////////////////////////////////////////
    ' 过程名称:ClearData
    ' 过程功能:重置当前对象
    ' 输入参数:
    ' 返回值:
    '///////////////////////////////////////////////
    Public Overloads Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' Used by the constructor, by failed loads and after Delete. It writes the fields
        ' directly, and it forces the state to SL_AddNew rather than going through
        ' ChangeObjStatus.
        Me.lObjStatus = SysConst.SysObjStatusConstants.SL_AddNew
        ' -1 marks the key as not yet saved, which LoadFromDB, CopyFromDB and Delete read as no
        ' key.
        Me.lVoucherFeeID = -1


        ' Reference keys reset to -1, amounts and type codes to 0, text to empty and dates to
        ' 1900-01-01. These are the values an insert right after clearing would store.
        Me.lVoucherID = -1
        Me.dtMakingDate = CDate("1900-01-01")
        Me.strMakingPersonNo = ""
        Me.strFeeObjectNo = ""
        Me.strFeeTypeNo = ""
        Me.cUnit = 0
        Me.cUnitPrice = 0
        Me.cFeeAmount = 0
        Me.lCreditDebitType = 0
        Me.lCurrencyType = 0
        Me.strFeeNote = ""
        Me.strClassNo = ""
        Me.strDepartmentNo = ""
        Me.dtLatestDate = CDate("1900-01-01")
        Me.strLatestPersonNo = ""
        Me.strFinFeeTypeNo = ""
        Me.strFeeTypeName = ""
        Me.strFinFeeObjectNo = ""
        Me.strFeeOjbectName = ""
        Me.strRefCode = ""
        Me.lOrderBillID = -1
        Me.lHBillID = -1
        Me.strFentryCode = ""
        Me.lOrderFeeID = -1
        Me.cVouFeeAmount = 0
        Me.lVouFeeOvrFlag = 0
        Me.dtVouFeeOverDate = CDate("1900-01-01")
        Me.strVouFeeOverPsnNo = ""
        Me.cVouCreditFee = 0
        Me.cVouDebitFee = 0
        Me.cVouExchRate = 0
        Me.lAccOverLogID = -1
        Me.lVouFeeCurrType = 0
        Me.lVouSourceType = 0
    End Sub
    ''' <summary>
    ''' Delegates to ClearData; the constructor calls it.
    ''' </summary>
    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub
    ''' <summary>
    ''' Only SL_Loaded changes: it becomes SL_Modify so SaveToDB will issue an Update. SL_AddNew
    ''' stays so an unsaved line still inserts, SL_Modify is already pending, and SL_Unloaded is
    ''' left for SaveToDB to reject.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case SysConst.SysObjStatusConstants.SL_AddNew
            Case SysConst.SysObjStatusConstants.SL_Modify
            Case SysConst.SysObjStatusConstants.SL_Loaded
                Me.lObjStatus = SysConst.SysObjStatusConstants.SL_Modify
            Case SysConst.SysObjStatusConstants.SL_Unloaded
        End Select
    End Sub
    '///////////////////////////////////////////////
    ' 过程名称:CheckCreditDebit
    ' 过程功能:检查借方贷方发生额
    '///////////////////////////////////////////////
    Private Sub CheckCreditDebit()
        ' Credit wins over debit. Credit 50 with debit 20 is saved as credit 50, debit 0, while
        ' credit 0 with debit 20 keeps the debit; a debit never clears the credit.
        If Me.cVouCreditFee <> 0 Then
            Me.cVouDebitFee = 0
        End If
    End Sub
    '///////////////////////////////////////////////
    ' 过程名称:CheckVoucherTotal
    ' 过程功能:检查单据合计金额
    '///////////////////////////////////////////////
    Private Sub CheckVoucherTotal(ByVal lVouID As Integer)
        ' Keys below 1 return at once, which covers the -1 set by ClearData. Otherwise a new
        ' FinVoucher, given this object's service, rechecks the voucher by its key.
        Dim objVou As FinVoucher
        If lVouID < 1 Then
            Exit Sub
        End If
        objVou = New FinVoucher
        objVou.SetService(G_objService)
        ' 检查单据合计金额
        Call objVou.CheckVoucherTotal(lVouID)
    End Sub
End Class
End Namespace
