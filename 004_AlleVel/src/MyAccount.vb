' Keeps one account record from the MyAccount table in memory and moves it to and from the
' database through G_objService. SetService assigns that service, and every database method here
' reads it. The public setters change private fields and call ChangeObjStatus, so the status field
' decides whether SaveToDB builds an INSERT, an UPDATE or nothing. LoadFromDB reads a row through
' LoadDataFromDB, CopyFromDB turns a loaded row into a new object, and Delete removes the row and
' empties the object through ClearData. OverAccount and CheckAccountTotalFee instead update the
' SvcAccount and SvcOrderFee tables, keyed by an account ID. Option Strict Off lets the code
' assign strings to Date fields and a Long key to an Integer field through implicit conversion.
Option Strict Off
Option Explicit On 

Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' An instance is new (no row, ID -1), saved (fields match the row) or modified (a saved row with
''' edits pending). Outside the ObjStatus property and the field setters, only ClearData,
''' LoadFromDB, SaveToDB, CopyFromDB and Delete move the object between these states. Reads from the
''' database write the private fields directly, so loading never counts as an edit.
''' </summary>
Public Class MyAccount

    '系统公共变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Text read back through ErrorMessage. Fixed messages replace its content, while runtime error
    ''' text from ErrorToString is appended after them. ClearData does not reset it, so a caller
    ''' that ignores one failure may see that old message in front of the next one.
    ''' </summary>
    Private strErrorMsg As String

    '数据库字段
    Private lMyAccID As Integer
    ''' <summary>
    ''' AccountType and CurrencyType are also copied onto the SvcOrderFee lines of the account by
    ''' UpdateAccAttach. CheckAccountTotalFee reads AccountType from those fee lines, not from this
    ''' field.
    ''' </summary>
    Private lAccountType As Integer
    Private lCurrencyType As Integer
    Private strAccObjNo As String
    Private strObjectName As String
    ''' <summary>
    ''' Decimal total of the account. CheckAccountTotalFee recomputes it from the fee lines and may
    ''' store it as a negative number when the fee lines are of the receivable type.
    ''' </summary>
    Private cTotalFeeAmount As Decimal
    ''' <summary>
    ''' Amount already settled. In OverAccount this field doubles as the amount to settle in a
    ''' partial payment, and a full settlement overwrites it with the stored total. CheckObjectName
    ''' zeroes it while OverFlag is 0.
    ''' </summary>
    Private cOverFeeAmount As Decimal
    Private lCreditDebitType As Integer
    Private strAccountCode As String
    Private strInvoiceCode As String
    Private strCallCode As String
    Private strCheckCode As String
    Private lAccountPayType As Integer
    ''' <summary>
    ''' AccStatuse is carried through load, insert and update like any other column. No other logic
    ''' in this class reads it.
    ''' </summary>
    Private lAccStatuse As Integer
    Private strAccountNote As String
    ''' <summary>
    ''' Every Date field starts at 1900-01-01 through ClearData. The SQL builders write each one as
    ''' yyyy-MM-dd HH:mm:ss text, so an unset date reaches the database as 1900-01-01 00:00:00.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    ''' <summary>
    ''' The check, receive, over and print flags each have a date field and a person field beside
    ''' them. In SvcAccount, OverAccount writes the flag, date and person for the chosen operation
    ''' in one step. The fields of this object are left as they are.
    ''' </summary>
    Private lCheckFlag As Integer
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private lReceiveFlag As Integer
    Private dtReceiveDate As Date
    Private strReceivePersonNo As String
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private lPrintFlag As Integer
    Private dtPrintDate As Date
    Private strPrintPersonNo As String
    Private strClassNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' SubAccountCode is written to SvcAccount by OverAccount only when it is not blank, in the
    ''' same way as the invoice, call and check codes.
    ''' </summary>
    Private strSubAccountCode As String
    Private strCancelNote As String
    Private lInvoiceType As Integer
    ''' <summary>
    ''' TransFlag and TransDate round-trip like the other columns. For lOperateType 3, OverAccount
    ''' also copies TransFlag into SvcAccount.
    ''' </summary>
    Private lTransFlag As Integer
    Private dtTransDate As Date

    '构造函数
    '-------------------------------------------------------------------
    Public Sub New() '类实例初始化事件
        '-------------------------------------------------------------------
        SetDefaultNew()
    End Sub

    '系统函数
    '-------------------------------------------------------------------
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        '-------------------------------------------------------------------
        '功能:设置服务
        If objSvc.DB_IsConnect Then
            ' Every database method here goes through G_objService. When the service is not
            ' connected, False is returned and the existing service is left in place.
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '数据处理属性和方法
    '-------------------------------------------------------------------
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        '-------------------------------------------------------------------
        '功能:对象状态
        Get
            ' The status values used here are SysObjNew, SysObjIsSaved, SysObjModified and
            ' SysObjDeleted. SaveToDB accepts only the first three. OverAccount and
            ' CheckAccountTotalFee compare the status with the numbers 0, 1 and 2 instead of these
            ' names.
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Unlike the field setters, this writes the status directly and does not call
            ' ChangeObjStatus.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    '-------------------------------------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        '-------------------------------------------------------------------
        '功能:获取错误信息
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '-------------------------------------------------------------------
    ' ID号:1-1012000
    Public Property MyAccID() As Integer
        '-------------------------------------------------------------------
        '功能:自动编号
        Get
            MyAccID = lMyAccID
        End Get
        Set(ByVal Value As Integer)
            ' Key of the MyAccount row. It is -1 while the object has no row, and SaveToDB
            ' replaces it with the ID the database returns on insert. Unlike the other setters
            ' this one does not call ChangeObjStatus, so changing the ID of a saved object leaves
            ' it saved and SaveToDB writes nothing. On a modified object, the next update goes to
            ' the new ID, because GetUpdateSQL and Delete select the row by this field.
            lMyAccID = Value
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012003
    Public Property AccountType() As Integer
        '-------------------------------------------------------------------
        '功能:帐目类型
        Get
            AccountType = lAccountType
        End Get
        Set(ByVal Value As Integer)
            ' Assigning an equal value leaves the status alone, so setting fields to values they
            ' already hold never causes an update.
            If lAccountType <> Value Then
                lAccountType = Value
                ' For example, load row 15 and change AccountType from 1 to 2. The status moves
                ' from saved to modified, and SaveToDB then sends an update of every column ending
                ' in Where MyAccID=15.
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012018
    Public Property CurrencyType() As Integer
        '-------------------------------------------------------------------
        '功能:货币类型
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            ' UpdateAccAttach writes CurrencyType and AccountType onto every fee line of the
            ' account. Both are always written there, even when they are 0.
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012023
    Public Property AccObjNo() As String
        '-------------------------------------------------------------------
        '功能:帐户单位
        Get
            AccObjNo = strAccObjNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and empty text as equal. Assigning Nothing to an
            ' empty field therefore counts as no change and does not mark the object modified.
            ' CheckObjectName uses this number to look up ObjectName when the name is blank.
            If strAccObjNo <> Value Then
                strAccObjNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012039
    Public Property ObjectName() As String
        '-------------------------------------------------------------------
        '功能:帐户单位名称
        Get
            ObjectName = strObjectName
        End Get
        Set(ByVal Value As String)
            If strObjectName <> Value Then
                strObjectName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012031
    Public Property TotalFeeAmount() As Decimal
        '-------------------------------------------------------------------
        '功能:帐目金额
        Get
            TotalFeeAmount = cTotalFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so assigning 10.50 over 10.5 counts as no change and
            ' leaves the status alone.
            If cTotalFeeAmount <> Value Then
                cTotalFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012035
    Public Property OverFeeAmount() As Decimal
        '-------------------------------------------------------------------
        '功能:已销帐金额
        Get
            OverFeeAmount = cOverFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            ' OverAccount reads this field as the amount of a partial settlement. A caller must
            ' set it before a partial operation, and the amount must not be zero.
            If cOverFeeAmount <> Value Then
                cOverFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012032
    Public Property CreditDebitType() As Integer
        '-------------------------------------------------------------------
        '功能:借贷类型
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            ' CheckAccountTotalFee overwrites this field directly from the fee lines without
            ' passing through this setter. A value set here before that call is therefore lost.
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012005
    Public Property AccountCode() As String
        '-------------------------------------------------------------------
        '功能:帐单流水号
        Get
            AccountCode = strAccountCode
        End Get
        Set(ByVal Value As String)
            ' SetFlowNo fills this only while it is blank, using a generated flow number. An
            ' existing code is never replaced.
            If strAccountCode <> Value Then
                strAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012006
    Public Property InvoiceCode() As String
        '-------------------------------------------------------------------
        '功能:发票号
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal Value As String)
            ' InvoiceCode, CallCode and CheckCode are written to SvcAccount by OverAccount only
            ' when they are not blank. A blank value here leaves the stored one unchanged, so this
            ' path cannot clear a stored code.
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012007
    Public Property CallCode() As String
        '-------------------------------------------------------------------
        '功能:单据代码
        Get
            CallCode = strCallCode
        End Get
        Set(ByVal Value As String)
            If strCallCode <> Value Then
                strCallCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012008
    Public Property CheckCode() As String
        '-------------------------------------------------------------------
        '功能:校对码
        Get
            CheckCode = strCheckCode
        End Get
        Set(ByVal Value As String)
            If strCheckCode <> Value Then
                strCheckCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012042
    Public Property AccountPayType() As Integer
        '-------------------------------------------------------------------
        '功能:付款类型
        Get
            AccountPayType = lAccountPayType
        End Get
        Set(ByVal Value As Integer)
            ' For lOperateType 3, OverAccount always writes AccountPayType and TransFlag into
            ' SvcAccount, even when they are 0. For other operation types it does not write them.
            If lAccountPayType <> Value Then
                lAccountPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012004
    Public Property AccStatuse() As Integer
        '-------------------------------------------------------------------
        '功能:对帐方式
        Get
            AccStatuse = lAccStatuse
        End Get
        Set(ByVal Value As Integer)
            If lAccStatuse <> Value Then
                lAccStatuse = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012025
    Public Property AccountNote() As String
        '-------------------------------------------------------------------
        '功能:帐目说明
        Get
            AccountNote = strAccountNote
        End Get
        Set(ByVal Value As String)
            ' OverAccount appends this text to the stored note after a space. Calling OverAccount
            ' twice with the same note therefore stores the text twice.
            If strAccountNote <> Value Then
                strAccountNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012026
    Public Property MakingDate() As Date
        '-------------------------------------------------------------------
        '功能:登帐日期
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date comparison includes the time of day. The same day at a different time counts as
            ' a change, while the same instant does not.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012027
    Public Property MakingPersonNo() As String
        '-------------------------------------------------------------------
        '功能:登帐人号
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            ' CheckDepartment fills a blank maker with the current user number and at the same
            ' time sets MakingDate to today.
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012028
    Public Property LatestDate() As Date
        '-------------------------------------------------------------------
        '功能:最后登录
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012029
    Public Property LatestPersonNo() As String
        '-------------------------------------------------------------------
        '功能:登录人最后
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012034
    Public Property CheckFlag() As Integer
        '-------------------------------------------------------------------
        '功能:审核标记
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            ' OverAccount with lOperateType 1, 2, 3 or 4 writes lOprate into the check, receive,
            ' over or print flag column of SvcAccount. It does not change these fields of the
            ' object.
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012036
    Public Property CheckDate() As Date
        '-------------------------------------------------------------------
        '功能:审核日期
        Get
            CheckDate = dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012037
    Public Property CheckPersonNo() As String
        '-------------------------------------------------------------------
        '功能:审核人
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012010
    Public Property ReceiveFlag() As Integer
        '-------------------------------------------------------------------
        '功能:收款标记
        Get
            ReceiveFlag = lReceiveFlag
        End Get
        Set(ByVal Value As Integer)
            If lReceiveFlag <> Value Then
                lReceiveFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012011
    Public Property ReceiveDate() As Date
        '-------------------------------------------------------------------
        '功能:收款日期
        Get
            ReceiveDate = dtReceiveDate
        End Get
        Set(ByVal Value As Date)
            If dtReceiveDate <> Value Then
                dtReceiveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012012
    Public Property ReceivePersonNo() As String
        '-------------------------------------------------------------------
        '功能:收款人
        Get
            ReceivePersonNo = strReceivePersonNo
        End Get
        Set(ByVal Value As String)
            If strReceivePersonNo <> Value Then
                strReceivePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012043
    Public Property OverFlag() As Integer
        '-------------------------------------------------------------------
        '功能:付款标记
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            ' CheckObjectName clears OverFeeAmount while this field is 0. In the database,
            ' CheckAccOverPart and OverAccount skip SvcAccount rows whose OverFlag is 1.
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012044
    Public Property OverDate() As Date
        '-------------------------------------------------------------------
        '功能:付款日期
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012045
    Public Property OverPersonNo() As String
        '-------------------------------------------------------------------
        '功能:付款人
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012046
    Public Property PrintFlag() As Integer
        '-------------------------------------------------------------------
        '功能:打印标记
        Get
            PrintFlag = lPrintFlag
        End Get
        Set(ByVal Value As Integer)
            If lPrintFlag <> Value Then
                lPrintFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012047
    Public Property PrintDate() As Date
        '-------------------------------------------------------------------
        '功能:打印日期
        Get
            PrintDate = dtPrintDate
        End Get
        Set(ByVal Value As Date)
            If dtPrintDate <> Value Then
                dtPrintDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012048
    Public Property PrintPersonNo() As String
        '-------------------------------------------------------------------
        '功能:打印人号
        Get
            PrintPersonNo = strPrintPersonNo
        End Get
        Set(ByVal Value As String)
            If strPrintPersonNo <> Value Then
                strPrintPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012049
    Public Property ClassNo() As String
        '-------------------------------------------------------------------
        '功能:帐单类别
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012050
    Public Property DepartmentNo() As String
        '-------------------------------------------------------------------
        '功能:所属部门
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            ' CheckDepartment fills a blank department from the session parameter strDepNo. An
            ' existing value is kept.
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012053
    Public Property SubAccountCode() As String
        '-------------------------------------------------------------------
        '功能:子单库单号
        Get
            SubAccountCode = strSubAccountCode
        End Get
        Set(ByVal Value As String)
            If strSubAccountCode <> Value Then
                strSubAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012054
    Public Property CancelNote() As String
        '-------------------------------------------------------------------
        '功能:废帐说明
        Get
            CancelNote = strCancelNote
        End Get
        Set(ByVal Value As String)
            If strCancelNote <> Value Then
                strCancelNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012056
    Public Property InvoiceType() As Integer
        '-------------------------------------------------------------------
        '功能:发票类型
        Get
            InvoiceType = lInvoiceType
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceType <> Value Then
                lInvoiceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-------------------------------------------------------------------
    ' ID号:1-1012058
    Public Property TransFlag() As Integer
        '-------------------------------------------------------------------
        '功能:导出标记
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
    '-------------------------------------------------------------------
    ' ID号:1-1012069
    Public Property TransDate() As Date
        '-------------------------------------------------------------------
        '功能:导出日期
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

    '数据处理属性和方法
    '-------------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        '-------------------------------------------------------------------
        On Error GoTo ErrorHandler
        '功能:从数据库获取对象数据
        Dim bResult As Boolean

        ' With no key given, the current MyAccID is used. A new object holds -1, so the load fails
        ' without touching the database.
        If lKey < 0 Then lKey = lMyAccID
        ' The second test catches a stored ID that is still -1 after the first line, as happens
        ' when a cleared or new object is loaded with no key.
        If lKey < 0 Then
            LoadFromDB = False
        Else
            bResult = False
            ' DB_IsConnect is read from G_objService, so a connected service must have been
            ' supplied through SetService before this call.
            If G_objService.DB_IsConnect Then
                '数据库已经连接,从数据库中读取
                If LoadDataFromDB(lKey) Then
                    ' lKey is a Long stored into an Integer. A value beyond the Integer range
                    ' raises an error and goes to ErrorHandler.
                    lMyAccID = lKey
                    bResult = True
                Else
                    ' A missing row makes LoadDataFromDB return False, and this jump empties the
                    ' whole object. A caller can tell a missing row from a read error only through
                    ' ErrorMessage.
                    GoTo ErrorHandler
                End If
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrorHandler
            End If
            ' The status is set only after all fields are read directly into the private
            ' variables. Because the setters are bypassed, the read does not mark the object
            ' modified.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjIsSaved
            LoadFromDB = bResult
        End If

ExitSub:
        Exit Function

ErrorHandler:
        ' Any failure leaves an empty new object with ID -1, even when the read had filled some
        ' fields. strErrorMsg is appended to, so earlier messages stay in front.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    '-------------------------------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
        '-------------------------------------------------------------------
        '功能:从数据库获取对象数据

        If lKey < 0 Then lKey = lMyAccID
        ' As in LoadFromDB, a key below zero is refused, but no message is set on this path.
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' Same key and a saved state means the fields already hold that row. Status is switched to
        ' new without a database read, so the next SaveToDB inserts a copy. As on the reload path,
        ' lMyAccID is dropped to -1.
        If lKey = lMyAccID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjIsSaved Then
            lMyAccID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
            CopyFromDB = True
            Exit Function
        End If

        ' After a successful load, the ID is dropped and the status set to new, so the loaded
        ' values are saved as a new row.
        If LoadFromDB(lKey) Then
            ' A failed LoadFromDB has already emptied the object through ClearData. A False result
            ' here therefore leaves a blank new object, not the values held before the call.
            lMyAccID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function
    '-------------------------------------------------------------------
    Public Function SaveToDB() As Boolean
        '-------------------------------------------------------------------
        On Error GoTo ErrorHandler
        '功能:保存数据对象
        Dim strsql As String
        Dim bReturn As Boolean

        ' No defaults are filled in and nothing is validated here. The statement carries the
        ' fields exactly as they stand, so helpers such as CheckDepartment or SetFlowNo have to
        ' run before SaveToDB if their values are wanted.
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
                    '数据库已经连接,并且是新数据对象,则保存
                    strsql = GetInsertSQL()
                    ' The key column is not in the insert list. The database assigns it and
                    ' DB_GetInsertID returns it. Only a value above zero is taken as success, and
                    ' the object then counts as saved.
                    lMyAccID = G_objService.DB_GetInsertID(strsql, False)
                    ' On failure, lMyAccID keeps whatever DB_GetInsertID returned instead of -1,
                    ' and the status stays new. Calling SaveToDB again therefore tries another
                    ' insert.
                    If lMyAccID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjIsSaved
                        bReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjModified
                    '数据库已经连接,并且要更新已有数据对象,则更新
                    strsql = GetUpdateSQL()
                    ' The status moves to saved whenever DB_ExecUpdateSQL returns True. No row
                    ' count is checked here.
                    If G_objService.DB_ExecUpdateSQL(strsql, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjIsSaved
                        bReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                ' A saved object has nothing to write and still reports success.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjIsSaved
                    '数据库已经连接,并且是已经保存的数据对象,则不用处理
                    bReturn = True
                ' Any other status, such as SysObjDeleted, cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

ExitSub:
        ' Success and ErrorHandler both finish here. bReturn starts as False, the default for a
        ' Boolean, so only the cases that set it to True return True.
        SaveToDB = bReturn
        Exit Function

ErrorHandler:
        ' A fixed message set before the jump stays in front, followed by the text of the runtime
        ' error, if there is one.
        strErrorMsg = strErrorMsg & ErrorToString()
        bReturn = False
        GoTo ExitSub

    End Function
    '-------------------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        '-------------------------------------------------------------------
        On Error GoTo ErrorHandler
        '功能:删除当前数据或主键为lKey的数据
        Dim bReturn As Boolean
        Dim strsql As String

        If lKey < 0 Then lKey = lMyAccID
        ' A key below zero returns here, before the ExitSub block. ClearData does not run on this
        ' path, so the object keeps its data.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            bReturn = False
            If G_objService.DB_IsConnect Then
                '2002-04-29 缩小删除范围
                strsql = "Delete From MyAccount Where MyAccID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strsql, False) Then
                    ' After deletion the status is new. Saving the same object again would insert
                    ' a new row.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
                    bReturn = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrorHandler
                End If
                bReturn = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrorHandler
            End If
        End If

ExitSub:
        ' ExitSub runs after success and after failure, so this object is always emptied, even
        ' when another key was deleted.
        Call ClearData()
        Delete = bReturn
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        bReturn = False
        GoTo ExitSub

    End Function
    '-------------------------------------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        '-------------------------------------------------------------------
        On Error GoTo ErrorHandler
        '功能:从数据库获取对象数据
        Dim strsql As String
        Dim rs As ADODB.Recordset

        ' All columns are fetched, and the columns named below are read by name. A missing column
        ' raises an error, and control goes to ErrorHandler.
        strsql = "Select * From MyAccount Where MyAccID = " & lKey
        rs = G_objService.DB_ExecSelectSQL(strsql, False)
        ' On a missing row the fields are left unchanged, and the caller decides what to clear.
        If rs.EOF Then
            rs.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            ' The result is set to True before the fields are read. An error during the reads sets
            ' it back to False in ErrorHandler, but fields read before the error keep their new
            ' values until LoadFromDB clears them.
            LoadDataFromDB = True
        End If

        ' SB_MyVal, SB_MyTrim and DB_MyDate are service helpers. Their results go straight into
        ' the private fields with implicit conversion, so no setter runs and the status is left
        ' for LoadFromDB to set.
        lAccountType = G_objService.SB_MyVal(rs.Fields("AccountType").Value)
        lCurrencyType = G_objService.SB_MyVal(rs.Fields("CurrencyType").Value)
        strAccObjNo = G_objService.SB_MyTrim(rs.Fields("AccObjNo").Value)
        strObjectName = G_objService.SB_MyTrim(rs.Fields("ObjectName").Value)
        cTotalFeeAmount = G_objService.SB_MyVal(rs.Fields("TotalFeeAmount").Value)
        cOverFeeAmount = G_objService.SB_MyVal(rs.Fields("OverFeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(rs.Fields("CreditDebitType").Value)
        strAccountCode = G_objService.SB_MyTrim(rs.Fields("AccountCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(rs.Fields("InvoiceCode").Value)
        strCallCode = G_objService.SB_MyTrim(rs.Fields("CallCode").Value)
        strCheckCode = G_objService.SB_MyTrim(rs.Fields("CheckCode").Value)
        lAccountPayType = G_objService.SB_MyVal(rs.Fields("AccountPayType").Value)
        lAccStatuse = G_objService.SB_MyVal(rs.Fields("AccStatuse").Value)
        strAccountNote = G_objService.SB_MyTrim(rs.Fields("AccountNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rs.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rs.Fields("LatestPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(rs.Fields("CheckFlag").Value)
        dtCheckDate = G_objService.DB_MyDate(rs.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rs.Fields("CheckPersonNo").Value)
        lReceiveFlag = G_objService.SB_MyVal(rs.Fields("ReceiveFlag").Value)
        dtReceiveDate = G_objService.DB_MyDate(rs.Fields("ReceiveDate").Value)
        strReceivePersonNo = G_objService.SB_MyTrim(rs.Fields("ReceivePersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(rs.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rs.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rs.Fields("OverPersonNo").Value)
        lPrintFlag = G_objService.SB_MyVal(rs.Fields("PrintFlag").Value)
        dtPrintDate = G_objService.DB_MyDate(rs.Fields("PrintDate").Value)
        strPrintPersonNo = G_objService.SB_MyTrim(rs.Fields("PrintPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rs.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rs.Fields("DepartmentNo").Value)
        strSubAccountCode = G_objService.SB_MyTrim(rs.Fields("SubAccountCode").Value)
        strCancelNote = G_objService.SB_MyTrim(rs.Fields("CancelNote").Value)
        lInvoiceType = G_objService.SB_MyVal(rs.Fields("InvoiceType").Value)
        lTransFlag = G_objService.SB_MyVal(rs.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(rs.Fields("TransDate").Value)
        ' The recordset is closed here only after every field has been read. On the error path,
        ' ErrorHandler closes it if it is still open.
        rs.Close()

ExitSub:
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rs is Nothing when the error happened before DB_ExecSelectSQL returned, so it is tested
        ' before its State is read.
        If Not rs Is Nothing Then
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        End If
        LoadDataFromDB = False
        GoTo ExitSub

    End Function
    '-------------------------------------------------------------------
    Private Function GetUpdateSQL() As String
        '-------------------------------------------------------------------
        '功能:从修改的对象值生成更新的Sql语句
        Dim strsql As String

        ' Every column except MyAccID is written on each update, whether or not it was edited. The
        ' row then matches this object in full, including fields nobody touched.
        strsql = "Update MyAccount Set "
        strsql = strsql & "AccountType=" & lAccountType & ","
        strsql = strsql & "CurrencyType=" & lCurrencyType & ","
        ' String values go through SB_FormatSQLString and are then placed between single quotes.
        ' Integer and Decimal values are joined without quotes.
        strsql = strsql & "AccObjNo='" & G_objService.SB_FormatSQLString(strAccObjNo) & "',"
        strsql = strsql & "ObjectName='" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strsql = strsql & "TotalFeeAmount=" & cTotalFeeAmount & ","
        strsql = strsql & "OverFeeAmount=" & cOverFeeAmount & ","
        strsql = strsql & "CreditDebitType=" & lCreditDebitType & ","
        strsql = strsql & "AccountCode='" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strsql = strsql & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strsql = strsql & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strsql = strsql & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strsql = strsql & "AccountPayType=" & lAccountPayType & ","
        strsql = strsql & "AccStatuse=" & lAccStatuse & ","
        strsql = strsql & "AccountNote='" & G_objService.SB_FormatSQLString(strAccountNote) & "',"
        ' Dates are written as text in 24-hour form. For example, 2:05 pm becomes 14:05:00.
        strsql = strsql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strsql = strsql & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strsql = strsql & "CheckFlag=" & lCheckFlag & ","
        strsql = strsql & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strsql = strsql & "ReceiveFlag=" & lReceiveFlag & ","
        strsql = strsql & "ReceiveDate='" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "ReceivePersonNo='" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strsql = strsql & "OverFlag=" & lOverFlag & ","
        strsql = strsql & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strsql = strsql & "PrintFlag=" & lPrintFlag & ","
        strsql = strsql & "PrintDate='" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "PrintPersonNo='" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strsql = strsql & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strsql = strsql & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strsql = strsql & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strsql = strsql & "CancelNote='" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strsql = strsql & "InvoiceType=" & lInvoiceType & ","
        strsql = strsql & "TransFlag=" & lTransFlag & ","
        strsql = strsql & "TransDate='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The update covers every column except the key and matches on lMyAccID. A new object
        ' still holds -1 here.
        strsql = strsql & " Where MyAccID=" & lMyAccID
        GetUpdateSQL = strsql

    End Function

    '-------------------------------------------------------------------
    Private Function GetInsertSQL() As String
        '-------------------------------------------------------------------
        '功能:生成插入新数据的Sql语句
        Dim strsql As String
        ' Thirty-seven columns are listed. The values below must follow the same order, one per
        ' column.
        strsql = "Insert Into MyAccount ("
        ' The column names here must stay in step with the value list below and with the names
        ' read in LoadDataFromDB and written in GetUpdateSQL. Adding a field means changing all
        ' four places.
        strsql = strsql & "AccountType,"
        strsql = strsql & "CurrencyType,"
        strsql = strsql & "AccObjNo,"
        strsql = strsql & "ObjectName,"
        strsql = strsql & "TotalFeeAmount,"
        strsql = strsql & "OverFeeAmount,"
        strsql = strsql & "CreditDebitType,"
        strsql = strsql & "AccountCode,"
        strsql = strsql & "InvoiceCode,"
        strsql = strsql & "CallCode,"
        strsql = strsql & "CheckCode,"
        strsql = strsql & "AccountPayType,"
        strsql = strsql & "AccStatuse,"
        strsql = strsql & "AccountNote,"
        strsql = strsql & "MakingDate,"
        strsql = strsql & "MakingPersonNo,"
        strsql = strsql & "LatestDate,"
        strsql = strsql & "LatestPersonNo,"
        strsql = strsql & "CheckFlag,"
        strsql = strsql & "CheckDate,"
        strsql = strsql & "CheckPersonNo,"
        strsql = strsql & "ReceiveFlag,"
        strsql = strsql & "ReceiveDate,"
        strsql = strsql & "ReceivePersonNo,"
        strsql = strsql & "OverFlag,"
        strsql = strsql & "OverDate,"
        strsql = strsql & "OverPersonNo,"
        strsql = strsql & "PrintFlag,"
        strsql = strsql & "PrintDate,"
        strsql = strsql & "PrintPersonNo,"
        strsql = strsql & "ClassNo,"
        strsql = strsql & "DepartmentNo,"
        strsql = strsql & "SubAccountCode,"
        strsql = strsql & "CancelNote,"
        strsql = strsql & "InvoiceType,"
        strsql = strsql & "TransFlag,"
        strsql = strsql & "TransDate"
        strsql = strsql & ") Values("
        ' Each value sits at the same position as its column above. For example, AccountType is
        ' first in both lists and TransDate is last, with no comma after it.
        strsql = strsql & lAccountType & ","
        strsql = strsql & lCurrencyType & ","
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strAccObjNo) & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strsql = strsql & cTotalFeeAmount & ","
        strsql = strsql & cOverFeeAmount & ","
        strsql = strsql & lCreditDebitType & ","
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strsql = strsql & lAccountPayType & ","
        strsql = strsql & lAccStatuse & ","
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strAccountNote) & "',"
        ' Dates use the same text format as in GetUpdateSQL. A cleared MakingDate is therefore
        ' inserted as 1900-01-01 00:00:00.
        strsql = strsql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strsql = strsql & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strsql = strsql & lCheckFlag & ","
        strsql = strsql & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strsql = strsql & lReceiveFlag & ","
        strsql = strsql & "'" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strsql = strsql & lOverFlag & ","
        strsql = strsql & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strsql = strsql & lPrintFlag & ","
        strsql = strsql & "'" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strsql = strsql & "'" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strsql = strsql & lInvoiceType & ","
        strsql = strsql & lTransFlag & ","
        strsql = strsql & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strsql = strsql & ")"
        GetInsertSQL = strsql

    End Function
    '-------------------------------------------------------------------
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '-------------------------------------------------------------------
        '功能:清空对象数据并初始化对象状态
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
        ' -1 marks an object that has no database row. LoadFromDB, Delete and CopyFromDB all
        ' reject keys below zero.
        lMyAccID = -1
        ' Numeric fields go back to 0 and string fields to empty text. A cleared object saved as
        ' it is writes zeros, empty strings and 1900 dates.
        lAccountType = 0
        lCurrencyType = 0
        strAccObjNo = ""
        strObjectName = ""
        cTotalFeeAmount = 0
        cOverFeeAmount = 0
        lCreditDebitType = 0
        strAccountCode = ""
        strInvoiceCode = ""
        strCallCode = ""
        strCheckCode = ""
        lAccountPayType = 0
        lAccStatuse = 0
        strAccountNote = ""
        ' 1900-01-01 stands for an empty date. OverAccount treats dates within one day of it as
        ' unset.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lCheckFlag = 0
        dtCheckDate = "1900-01-01"
        strCheckPersonNo = ""
        lReceiveFlag = 0
        dtReceiveDate = "1900-01-01"
        strReceivePersonNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        lPrintFlag = 0
        dtPrintDate = "1900-01-01"
        strPrintPersonNo = ""
        strClassNo = ""
        strDepartmentNo = ""
        strSubAccountCode = ""
        strCancelNote = ""
        lInvoiceType = 0
        lTransFlag = 0
        dtTransDate = "1900-01-01"
    End Sub
    '-------------------------------------------------------------------
    Private Sub SetDefaultNew()
        '-------------------------------------------------------------------
        '功能:设置默认值
        Call ClearData()

    End Sub
    '-------------------------------------------------------------------
    Private Sub ChangeObjStatus()
        '-------------------------------------------------------------------
        '功能:改变对象状态
        Select Case lObjStatus
            ' Only a saved object moves to modified. A new object stays new so it is still
            ' inserted, and modified or deleted states are left unchanged.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjModified
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjIsSaved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjModified
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjDeleted
        End Select
    End Sub

    '业务逻辑
    '-------------------------------------------------------------------
    Public Function OverAccount(ByVal lOprate As Integer, ByVal lAccID As Integer, Optional ByRef lOperateType As Integer = 3, Optional ByVal strOpDate As String = "1900-01-01") As Boolean
        '-------------------------------------------------------------------
        '功能:核销销帐
        Dim strsql As String
        ' strFeildText starts as Nothing. VB concatenation treats Nothing as empty text, so the
        ' first fragment needs no special case. If no fragment is added, the statement starts
        ' directly with strOType1.
        Dim strFeildText, strOType1, strOType2 As String
        Dim bResult As Boolean
        Dim dtFeeDate As Date
        Dim strOtherSQL, strResult As String
        Dim rs As ADODB.Recordset
        Dim lFeature, intLB As Integer
        Dim strMemoParas() As String

        ' strOtherSQL stays empty except for cancel, which adds a second statement to the same
        ' call.
        strOtherSQL = ""
        '检验数据有效性
        If lOprate = SvcAccountOverConstants.AccOverInitial Then
            ' lOprate is also the value written into the flag column later, so the no-operation
            ' value is refused before anything else is checked.
            OverAccount = False
            strErrorMsg = "必须选择进行的操作!"
            Exit Function
        End If
        ' The status is compared with the literal 0. The message treats 0 as the new state.
        If lObjStatus <> 0 Then
            '状态必须是新状态
            OverAccount = False
            strErrorMsg = "帐单对象当前必须为新增!"
            Exit Function
        End If

        dtFeeDate = CDate(strOpDate)
        ' Any date up to one day after 1900-01-01, including the default, counts as unset and is
        ' replaced by the current time. CDate raises an error on an unparsable strOpDate, and this
        ' function has no error handler.
        If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate("1900-01-01"), dtFeeDate) <= 1 Then dtFeeDate = Now

        ' The ID check comes after the date conversion, so a bad strOpDate raises its error even
        ' when lAccID is also invalid.
        If lAccID <= 0 Then
            strErrorMsg = "帐单ID号不对!"
            OverAccount = False
            Exit Function
        End If

        ' Blank values are skipped so they leave the existing columns unchanged. The note is
        ' appended after a space rather than replacing the stored note.
        If strAccountNote <> "" Then
            ' Every fragment ends with a comma, because strOType1 always follows and supplies the
            ' last assignment.
            strFeildText = strFeildText & "AccountNote=AccountNote + ' " & G_objService.SB_FormatSQLString(strAccountNote) & "',"
        End If
        ' Each blank code is skipped in the same way as the note, so a value can be set through
        ' this path but never cleared.
        If strCallCode <> "" Then
            strFeildText = strFeildText & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        End If
        If strCheckCode <> "" Then
            strFeildText = strFeildText & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        End If
        If strInvoiceCode <> "" Then
            strFeildText = strFeildText & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        End If
        If strSubAccountCode <> "" Then
            strFeildText = strFeildText & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        End If
        ' lOperateType picks the flag set: 1 check, 2 receive, 3 pay or settle, 4 print, 5 cancel.
        ' The flag column receives lOprate itself.
        Select Case lOperateType
            ' For check, receive, pay and print, the person column gets the current user number
            ' from the session as text. The date column gets dtFeeDate, which is either strOpDate
            ' or the current time.
            Case 1
                '审核
                strOType1 = "CheckFlag=" & lOprate & ",CheckDate='" & Format(dtFeeDate, "yyyy-MM-dd HH:mm:ss") & "',CheckPersonNo='" & G_objService.LG_GetParaStr(Parameter.lngUserNo) & "'"
                ' The flag test runs in the database against the stored column. An account already
                ' marked 1 for this operation is left as it is by the update.
                strOType2 = " And CheckFlag != 1 "

            Case 2
                '收款
                strOType1 = "ReceiveFlag=" & lOprate & ",ReceiveDate='" & Format(dtFeeDate, "yyyy-MM-dd HH:mm:ss") & "',ReceivePersonNo='" & G_objService.LG_GetParaStr(Parameter.lngUserNo) & "'"
                strOType2 = " And ReceiveFlag != 1 "

            Case 3
                '付款
                strFeildText = strFeildText & "AccountPayType=" & lAccountPayType & ","
                strFeildText = strFeildText & "TransFlag=" & lTransFlag & ","
                '销帐
                If lOprate = SvcAccountOverConstants.AccOver Then
                    '付清所有款项
                    strFeildText = strFeildText & "OverFeeAmount=TotalFeeAmount,"
                    ' This read only copies the stored total into cOverFeeAmount, so the object
                    ' reports the amount just settled. The update fragment above does not depend
                    ' on it.
                    rs = G_objService.DB_ExecSelectSQL("Select TotalFeeAmount From SvcAccount Where lMyAccID=" & lAccID, False)
                    If Not rs.EOF Then
                        cOverFeeAmount = G_objService.SB_MyVal(rs.Fields("TotalFeeAmount").Value)
                    End If
                    rs.Close()
                Else
                    '付部分金额
                    If Not CheckAccOverPart(lAccID, cOverFeeAmount) Then
                        ' The refusal keeps the text that CheckAccOverPart wrote into strErrorMsg,
                        ' and nothing has been sent to the database yet.
                        OverAccount = False
                        Exit Function
                    End If
                    ' A negative amount passes CheckAccOverPart because of Math.Abs, but it is
                    ' only added to OverFeeAmount when it is above zero.
                    If cOverFeeAmount > 0 Then
                        ' SB_MyFormatCurrency formats the amount before it is joined in as a
                        ' literal. For example, a stored OverFeeAmount of 30 and an amount of 25
                        ' give 55 in the row.
                        strFeildText = strFeildText & "OverFeeAmount=OverFeeAmount + " & G_objService.SB_MyFormatCurrency(cOverFeeAmount) & ","
                    End If
                End If
                ' For a partial payment, lOprate is neither AccOver nor the no-operation value,
                ' and that value is what OverFlag receives.
                strOType1 = "OverFlag=" & lOprate & ",OverDate='" & Format(dtFeeDate, "yyyy-MM-dd HH:mm:ss") & "',OverPersonNo='" & G_objService.LG_GetParaStr(Parameter.lngUserNo) & "'"
                ' Rows already marked with OverFlag 1 are excluded here, the same condition
                ' CheckAccOverPart uses to find the unsettled balance.
                strOType2 = " And OverFlag != 1 "

            Case 4
                '打印
                strOType1 = "PrintFlag=" & lOprate & ",PrintDate='" & Format(dtFeeDate, "yyyy-MM-dd HH:mm:ss") & "',PrintPersonNo='" & G_objService.LG_GetParaStr(Parameter.lngUserNo) & "'"
                strOType2 = " And PrintFlag != 1 "

            ' The cancel fragment is assigned with = rather than appended. It replaces the
            ' fragments built above, so the note, codes and sub-account code from this object are
            ' not written on cancel. Convert(varchar(10), ...) turns the stored amounts into text
            ' inside the database before they are joined into the note. The time in the note uses
            ' hh, a 12-hour hour, unlike the HH used in the other date formats.
            Case 5
                '对于帐单废除将数目加到摘要上,但金额、已付金额清零
                strFeildText = "AccountNote=RTrim(AccountNote) + ' FeeAmount:'+ Convert(varchar(10),TotalFeeAmount) + '  Over:' + Convert(varchar(10),OverFeeAmount) + ' Invo:' + Rtrim(InvoiceCode) + '(" & Format(dtFeeDate, "yyyy-MM-dd hh:mm") & " User:" & G_objService.LG_GetParaStr(Parameter.lngUserNo) & ")',TotalFeeAmount=0,OverFeeAmount=0,"
                ' Cancel sets StatusAccountType instead of a flag column, and the same update sets
                ' both amounts to 0.
                strOType1 = "StatusAccountType=" & StatusAccountConstants.StatusAccountCancel
                ' An account already canceled is skipped. The following statement unlinks the fee
                ' lines of the account by setting their lMyAccID to -1.
                strOType2 = " And StatusAccountType != " & StatusAccountConstants.StatusAccountCancel
                '删除单据上的关系
                strOtherSQL = "Update SvcOrderFee Set lMyAccID=-1 Where lMyAccID=" & lAccID
        End Select
        ' The row is chosen by lAccID, not by this object's ID, so this object only carries the
        ' values to apply. strOType2 limits the update to rows where the flag for this operation
        ' is not already 1. For cancel, it limits the update to rows not already canceled.
        strsql = "Update SvcAccount Set " & strFeildText & strOType1 & " Where (lMyAccID=" & lAccID & ")" & strOType2
        ' The two statements are joined by a line break and sent in one DB_ExecUpdateSQL call, so
        ' the unlink runs in the same call as the cancel.
        If Len(strOtherSQL) > 0 Then
            strsql = strsql & vbCrLf & strOtherSQL
        End If
        ' bResult is what OverAccount returns. The code after it does not change that result.
        bResult = G_objService.DB_ExecUpdateSQL(strsql, False)
        ' lFeature gets a code from 100 to 104 and strResult a text, both chosen by the operation
        ' type. An unknown type leaves lFeature at 0.
        lFeature = 0
        If bResult Then
            '记录销帐的完成的详细记录.
            Select Case lOperateType
                Case 1
                    ' CO_ConvertToString turns lOprate into text using the named constant list.
                    ' Check and receive use one list, and pay uses the account-over list.
                    strResult = G_objService.CO_ConvertToString(SysConst.AllConstants.RGSvcObjectTypeConstants, lOprate)
                    lFeature = 100
                Case 2
                    strResult = G_objService.CO_ConvertToString(SysConst.AllConstants.RGSvcObjectTypeConstants, lOprate)
                    lFeature = 101
                Case 3
                    strResult = G_objService.CO_ConvertToString(SysConst.AllConstants.RGSvcAccountOverConstants, lOprate)
                    lFeature = 102
                Case 4
                    strResult = "Print"
                    lFeature = 103
                Case 5
                    strResult = "Cancel Account"
                    lFeature = 104
            End Select
        End If
        OverAccount = bResult

    End Function

    '-------------------------------------------------------------------
    Public Function CheckAccountTotalFee(ByVal lAccID As Integer) As Boolean
        '-------------------------------------------------------------------
        '检查帐单金额,自动重计算帐单的总金额
        Dim rs As ADODB.Recordset
        Dim strsql As String
        ' Sums are kept as Double and only rounded through SB_MyFormatCurrency when stored in
        ' cTotalFeeAmount.
        Dim cSumFee, cSumCredit, cTotal As Double
        Dim lCD As Integer
        Dim lt As Integer

        ' A non-positive ID is refused before any read, and no message is set.
        If lAccID <= 0 Then
            CheckAccountTotalFee = False
            Exit Function
        End If

        ' The values already in this object are reused only when the status is 1 or 2 and the
        ' object holds lAccID. In every other case the account is reloaded through LoadFromDB,
        ' which overwrites any unsaved edits in this object.
        If Not ((lObjStatus = 2 Or lObjStatus = 1) And lMyAccID = lAccID) Then
            ' A failed load here leaves this object cleared by LoadFromDB, and the recalculation
            ' stops.
            If Not LoadFromDB(lAccID) Then
                CheckAccountTotalFee = False
                Exit Function
            End If
        End If
        If lMyAccID <= 0 Then
            CheckAccountTotalFee = False
            Exit Function
        End If
        cSumFee = 0
        cSumCredit = 0

        '刚才假设全部是借方
        rs = G_objService.DB_ExecSelectSQL("Select AccountType,FeeAmount,CreditDebitType From SvcOrderFee Where lMyAccID=" & lMyAccID, False)
        ' Each fee line linked to the account is added to the debit or the credit sum according to
        ' its CreditDebitType. Any value other than Deibt counts as credit.
        Do While Not rs.EOF
            '自己利用相应的条件排布相集合
            '因为是这两种类型,所以就只有这两种的判断
            If rs.Fields("CreditDebitType").Value = SvcCreditDebitConstants.Deibt Then
                cSumFee = cSumFee + rs.Fields("FeeAmount").Value
            Else
                cSumCredit = cSumCredit + rs.Fields("FeeAmount").Value
            End If
            ' AccountType is overwritten on every row, so only the last row read decides the
            ' receivable adjustment below. The order of rows is whatever the query returns.
            lt = rs.Fields("AccountType").Value
            rs.MoveNext()
        Loop
        rs.Close()
        '判断帐单金额到底是贷方还是借方
        If cSumCredit - cSumFee >= 0 Then
            ' Ties go to Credit. Equal sums give 0, which counts as Credit with a total of 0.
            lCD = SvcCreditDebitConstants.Credit
        Else
            lCD = SvcCreditDebitConstants.Deibt
        End If
        ' For example, credits 200 and debits 50 give 150, so the side is Credit and the total
        ' 150.
        cTotal = Math.Abs(cSumCredit - cSumFee)
        ' These are written straight to the fields, bypassing the setters, so the recalculation
        ' never moves the object to the modified state. The new values reach the database only
        ' through the statement below.
        lCreditDebitType = lCD
        cTotalFeeAmount = G_objService.SB_MyFormatCurrency(cTotal)
        ' lt holds the AccountType of the last fee line read, or 0 when there were no lines. For a
        ' receivable account the side is flipped and the amount negated. For example, debits 300
        ' and credits 120 give a net of -180, so the side is Debit and the total 180. As
        ' receivable it becomes Credit with a total of -180.
        If lt = SvcAccountTypeConstants.lgReceivable Then
            If lCD = SvcCreditDebitConstants.Credit Then
                lCreditDebitType = SvcCreditDebitConstants.Deibt
            Else
                lCreditDebitType = SvcCreditDebitConstants.Credit
            End If
            cTotalFeeAmount = -cTotalFeeAmount
        End If
        ' This updates SvcAccount keyed by lMyAccID, not the MyAccount table that LoadFromDB and
        ' SaveToDB use.
        strsql = "Update SvcAccount Set TotalFeeAmount=" & G_objService.SB_MyFormatCurrency(cTotalFeeAmount) & ",CreditDebitType=" & lCreditDebitType & " Where lMyAccID=" & lMyAccID & vbCrLf
        ' The return value is the result of this update unless the zero-total rule below replaces
        ' it. Delete removes the row from MyAccount, while this update targets SvcAccount.
        CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(strsql, False)
        ' A zero total deletes the account when system value lgDelNoFee is above zero. The result
        ' of Delete then replaces the result of the update, and Delete also clears every field of
        ' this object.
        If cTotalFeeAmount = 0 And Val(G_objService.DB_GetSystemValue(SysValue.lgDelNoFee)) > 0 Then
            '那么我们将删除相应的内容
            CheckAccountTotalFee = Delete(lMyAccID)
        End If

    End Function
    '-------------------------------------------------------------------
    Private Function CheckAccOverPart(ByVal strAccID As Integer, ByVal cFeeAmount As Decimal) As Boolean
        '-------------------------------------------------------------------
        '检查部分销帐是否正确
        Dim bReturn As Boolean
        Dim rs As ADODB.Recordset
        Dim strsql As String

        ' A zero amount is rejected before any query.
        If cFeeAmount = 0 Then
            ' A zero amount is refused with a message, and false is returned without a query. A
            ' negative amount is allowed through.
            CheckAccOverPart = False
            strErrorMsg = "部分销帐金额不能为零!"
            Exit Function
        End If
        ' No row is returned when the account is already fully settled (OverFlag 1) or does not
        ' exist. Both cases get the same message.
        strsql = "Select (TotalFeeAmount-OverFeeAmount) From SvcAccount Where OverFlag != 1 And lMyAccID=" & strAccID
        ' The unsettled balance is computed in SQL as TotalFeeAmount minus OverFeeAmount and is
        ' read as the first column of the result.
        rs = G_objService.DB_ExecSelectSQL(strsql, False)
        If Not rs.EOF Then
            ' Both sides are compared as absolute values. For example, total 100 and settled 30
            ' leave 70. An amount of 70 fails, 69.99 passes, and -50 also passes.
            If Math.Abs(G_objService.SB_MyVal(rs.Fields(0).Value)) - Math.Abs(cFeeAmount) > 0 Then
                bReturn = True
            Else
                strErrorMsg = "销帐金额不对,帐单未销帐金额必须大于准备销帐金额!"
                bReturn = False
            End If
        Else
            strErrorMsg = "此帐单为已销帐或未找到!"
            bReturn = False
        End If
        ' The recordset is closed on both branches before the result is returned.
        rs.Close()
        CheckAccOverPart = bReturn
    End Function
    '-------------------------------------------------------------------
    Private Function UpdateAccAttach() As String
        '-------------------------------------------------------------------
        '功能获取更新帐单有关模块值的Sql语句
        Dim strsql As String = ""
        ' With no saved ID, an empty string is returned instead of a statement.
        If lMyAccID > 0 Then
            ' The statement targets fee lines by lMyAccID, the same link that CheckAccountTotalFee
            ' sums and that OverAccount clears on cancel.
            strsql = "Update SvcOrderFee Set "
            ' A blank AccObjNo leaves FeeObjectNo on the fee lines unchanged. The type columns are
            ' always overwritten.
            If strAccObjNo <> "" Then
                strsql = strsql & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strAccObjNo) & "',"
            End If
            strsql = strsql & "AccountType=" & lAccountType & ","
            ' The last assignment has no trailing comma, so the optional FeeObjectNo fragment must
            ' stay before it.
            strsql = strsql & "CurrencyType=" & lCurrencyType & ""
            strsql = strsql & " Where lMyAccID=" & lMyAccID
        End If
        ' Callers must treat an empty result as nothing to run.
        UpdateAccAttach = strsql
    End Function
    '-------------------------------------------------------------------
    Private Sub SetFlowNo()
        '-------------------------------------------------------------------
        '获取单据流水号
        If strAccountCode = "" Then
            Dim strFlowNo As String
            ' FL_GenerateFlowNo is asked for a number of the lGetSvcAccount kind. An empty reply
            ' keeps AccountCode blank.
            strFlowNo = G_objService.FL_GenerateFlowNo(SysConst.AllConstants.lGetSvcAccount, "")
            If strFlowNo <> "" Then strAccountCode = strFlowNo
        End If
    End Sub
    '-------------------------------------------------------------------
    Private Sub CheckObjectName()
        '-------------------------------------------------------------------
        '检查单位名称
        If strObjectName = "" Then
            ' The name is looked up only when it is blank and an account unit number is present.
            If strAccObjNo <> "" Then
                ' MT_GetFieldContent looks up the name by the rgObject maintenance type and the
                ' unit number. Its reply is stored as it is, even when it is empty.
                strObjectName = G_objService.MT_GetFieldContent(MaintainTypeConstants.rgObject, strAccObjNo)
            End If
        End If
        ' While OverFlag is 0, any settled amount held in the object is dropped.
        If lOverFlag = 0 Then
            cOverFeeAmount = 0
        End If
    End Sub
    '-------------------------------------------------------------------
    Private Function DeleteAccountSQL(ByVal lKey As Integer) As String
        '-------------------------------------------------------------------
        Dim strsql As String

        '先删除帐单本身
        strsql = "Delete SvcAccount Where lMyAccID= " & lKey & vbCrLf

        '删除帐单上的费用注销
        strsql = strsql & "Delete SvcOrderFee Where lMyAccID= " & lKey & vbCrLf

        ' The two statements are returned joined by line breaks so that they can be run in one
        ' call: the account first, then its fee lines. The function itself executes nothing.
        DeleteAccountSQL = strsql

    End Function

    '-------------------------------------------------------------------
    Private Sub CheckDepartment()
        '-------------------------------------------------------------------
        '要检查部门的有效性,必须在数据库中
        If strDepartmentNo = "" Then
            ' Defaults come from the logged-in session. An existing value is never replaced.
            strDepartmentNo = G_objService.LG_GetParaStr(Parameter.strDepNo)
        End If
        ' Maker and making date are set together, and only when no maker is recorded. Today gives
        ' the date at midnight.
        If strMakingPersonNo = "" Then
            ' The same session user number fills the person columns in OverAccount.
            strMakingPersonNo = G_objService.LG_GetParaStr(Parameter.lngUserNo)
            dtMakingDate = Today
        End If

    End Sub

    '系统日志定义
    '-------------------------------------------------------------------
    Private Function GetLogString() As String
        '-------------------------------------------------------------------
        Dim strsql As String
        ' Builds one pipe-separated line. Trim turns the numbers into text, for example "IDs:15|".
        strsql = "(Delete Account) -- IDs:" & Trim(lMyAccID) & "|"
        ' The AccountType segment also holds CurrencyType and CreditDebitType, separated by
        ' commas. Most segments pack several fields in this way.
        strsql = strsql & " AccountType=" & Trim(lAccountType) & "," & Trim(lCurrencyType) & "," & Trim(lCreditDebitType) & "|"
        strsql = strsql & " AccountCode=" & Trim(strAccountCode) & "," & Trim(strInvoiceCode) & "," & Trim(strCallCode) & "|"
        ' MakingDate is joined without Format. Its text follows the default date-to-string
        ' conversion, not the yyyy-MM-dd HH:mm:ss form used in SQL.
        strsql = strsql & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        strsql = strsql & " Object=" & Trim(strAccObjNo) & "," & Trim(strObjectName) & "|"
        strsql = strsql & " Amount=" & cTotalFeeAmount & "," & cOverFeeAmount & "|"
        ' The DepNo segment also carries OverPersonNo after the department.
        strsql = strsql & " DepNo=" & Trim(strDepartmentNo) & "," & Trim(strOverPersonNo) & "|"
        ' This segment lists the over, check, receive and print flags in that order.
        strsql = strsql & " OverFlag=" & lOverFlag & "," & Trim(lCheckFlag) & "," & Trim(lReceiveFlag) & "," & Trim(lPrintFlag) & "|"
        ' Person numbers follow the same order as the flags: over, check, receive, print.
        strsql = strsql & " OverPerson=" & strOverPersonNo & "," & Trim(strCheckPersonNo) & "," & Trim(strReceivePersonNo) & "," & Trim(strPrintPersonNo) & "|"
        GetLogString = strsql
    End Function

End Class
