' Maps one row of the SysAccOverLog table to an in-memory record and moves it to and from the
' database through the service object G_objService, which SetService assigns. Each data property
' setter that changes a value calls ChangeObjStatus, and lObjStatus then decides what SaveToDB
' does: insert when InitNew, update when ToModify, nothing when Normal. LoadFromDB and Delete read
' the row through LoadDataFromDB. CopyFromDB loads a row and then detaches it so the next save
' inserts a copy. The SQL text comes from GetInsertSQL and GetUpdateSQL using the current field
' values, and ClearData resets everything to the new-record defaults that the constructor also
' uses.
Option Strict Off
Option Explicit On


''' <summary>
''' One instance holds one record at a time. The key lAccOverLogID is -1 while no table row is
''' attached, and it takes the row's key after a successful insert or load.
''' </summary>
Public Class SysAccOverLog
    Inherits CalvoBex.SysBaseCargo
    ' 对象状态变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds the text of the most recent failure from SaveToDB or Delete. Only failure paths assign
    ''' it, so a later success leaves an old message in place.
    ''' </summary>
    Private strErrorMsg As String

    ' --C0-- 成员变量定义
    Private lAccOverLogID As Integer ' 过账错误编号
    Private lAccountID As Integer ' 账户编号
    Private lVoucherID As Integer ' 凭证编号
    Private lAccOverType As Integer ' 账务错误类型
    ''' <summary>
    ''' Like the other date fields, this defaults to 1900-01-01 in ClearData. Both SQL builders
    ''' write it as quoted yyyy-MM-dd HH:mm:ss text.
    ''' </summary>
    Private dtMakingDate As Date ' 制单日期
    Private strMakingPersonNo As String ' 制单人编号
    Private cOverFee As Decimal ' 发生额
    Private lOverCurrType As Integer ' 发生额币种类型
    Private lOverPayType As Integer ' 发生款项类型
    Private strOverInvoCode As String ' 发生票据信息： 号码
    Private strOverCallCode As String ' 发生票据信息： 手机串号
    Private strOverCheckCode As String ' 发生票据信息： 支票号码
    Private strOverSubAccCode As String ' 发生票据信息： 内置卡（副卡）编号
    Private strOverNote As String ' 发生票据信息： 附件说明
    ''' <summary>
    ''' Stored and written as a plain integer. Nothing in this class checks that it is 0 or 1.
    ''' </summary>
    Private lLogOverFlag As Integer ' 记账已转移标识( 0-未过账, 1-已过账 )
    Private dtLogOverDate As Date ' 记账已转移日期
    Private strLogOverPersonNo As String ' 已记账转移操作人员编号
    Private lLogBackFlag As Integer ' 记账已解析标识（0:未解析, 1-已解析）
    Private dtLogBackDate As Date ' 记账已解析日期
    Private strLogBackPersonNo As String ' 记账已解析人员
    Private strBankNo As String ' 银行编号
    Private dtOPOverDate As Date ' 建议处理日期
    Private cPayAmount As Decimal ' 付款金额
    Private lPayCurrencyType As Integer ' 付款金额币种类型
    Private strErrorNote As String ' 错误描述
    Private cOverExchRate As Decimal ' 过账汇率
    Private cInitExchRate As Decimal ' 初始汇率
    Private cExchAmount As Decimal ' 币种往来金额
    Private cFinAmount As Decimal '汇兑损益金额

    '=== 函数定义开始 ===
    Public Sub New()
        ' --- 变量取缺省值
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Adopts objSvc as G_objService only when it reports a live connection. On False the previous
    ''' service object stays in place, so loading or saving afterwards still uses whatever was set
    ''' before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ' - 存取对象属性 -
    '--- 对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the same state does nothing. Any other value is taken as is, with no
            ' transition check, so a caller can force SaveToDB into insert or update mode
            ' directly.
            If lObjStatus = Value Then Return
            lObjStatus = Value
        End Set
    End Property

    ' - 错误信息描述
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ' 对外公开属性。
    ' C1-- 过账错误编号
    Public Property AccOverLogID() As Integer
        Get
            Return lAccOverLogID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one never calls ChangeObjStatus. Changing the key
            ' alone leaves a Normal record Normal, and SaveToDB will not write it until some other
            ' setter marks it ToModify.
            lAccOverLogID = Value
        End Set
    End Property

    ' C2-- 账户编号
    Public Property AccountID() As Integer
        Get
            Return lAccountID
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter below follows this pattern. An equal value returns early and
            ' leaves lObjStatus alone. A different value is stored, and ChangeObjStatus turns
            ' Normal into ToModify. Example: a record just saved (Normal) with AccountID 5 stays
            ' Normal when given 5 and becomes ToModify when given 6.
            If lAccountID = Value Then Return
            lAccountID = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C3-- 凭证编号
    Public Property VoucherID() As Integer
        Get
            Return lVoucherID
        End Get
        Set(ByVal Value As Integer)
            If lVoucherID = Value Then Return
            lVoucherID = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C4-- 账务错误类型
    Public Property AccOverType() As Integer
        Get
            Return lAccOverType
        End Get
        Set(ByVal Value As Integer)
            If lAccOverType = Value Then Return
            lAccOverType = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C5-- 制单日期
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Return
            dtMakingDate = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C6-- 制单人编号
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string equality treats Nothing and an empty string as equal. Setting Nothing over
            ' an empty value therefore returns early without a status change.
            If strMakingPersonNo = Value Then Return
            strMakingPersonNo = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C7-- 发生额
    Public Property OverFee() As Decimal
        Get
            Return cOverFee
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores trailing zeros, so setting 1.50 over a stored 1.5 counts as
            ' no change and the state stays as it was.
            If cOverFee = Value Then Return
            cOverFee = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C8-- 发生额币种类型
    Public Property OverCurrType() As Integer
        Get
            Return lOverCurrType
        End Get
        Set(ByVal Value As Integer)
            If lOverCurrType = Value Then Return
            lOverCurrType = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C9-- 发生款项类型
    Public Property OverPayType() As Integer
        Get
            Return lOverPayType
        End Get
        Set(ByVal Value As Integer)
            If lOverPayType = Value Then Return
            lOverPayType = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C10-- 发生票据信息： 号码
    Public Property OverInvoCode() As String
        Get
            Return strOverInvoCode
        End Get
        Set(ByVal Value As String)
            If strOverInvoCode = Value Then Return
            strOverInvoCode = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C11-- 发生票据信息： 手机串号
    Public Property OverCallCode() As String
        Get
            Return strOverCallCode
        End Get
        Set(ByVal Value As String)
            If strOverCallCode = Value Then Return
            strOverCallCode = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C12-- 发生票据信息： 支票号码
    Public Property OverCheckCode() As String
        Get
            Return strOverCheckCode
        End Get
        Set(ByVal Value As String)
            If strOverCheckCode = Value Then Return
            strOverCheckCode = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C13-- 发生票据信息： 内置卡（副卡）编号
    Public Property OverSubAccCode() As String
        Get
            Return strOverSubAccCode
        End Get
        Set(ByVal Value As String)
            If strOverSubAccCode = Value Then Return
            strOverSubAccCode = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C14-- 发生票据信息： 附件说明
    Public Property OverNote() As String
        Get
            Return strOverNote
        End Get
        Set(ByVal Value As String)
            If strOverNote = Value Then Return
            strOverNote = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C15-- 记账已转移标识( 0-未过账, 1-已过账 )
    Public Property LogOverFlag() As Integer
        Get
            Return lLogOverFlag
        End Get
        Set(ByVal Value As Integer)
            ' Any integer is accepted here. The early return still applies, so repeating the
            ' current flag does not mark the record for update.
            If lLogOverFlag = Value Then Return
            lLogOverFlag = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C16-- 记账已转移日期
    Public Property LogOverDate() As Date
        Get
            Return dtLogOverDate
        End Get
        Set(ByVal Value As Date)
            If dtLogOverDate = Value Then Return
            dtLogOverDate = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C17-- 已记账转移操作人员编号
    Public Property LogOverPersonNo() As String
        Get
            Return strLogOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strLogOverPersonNo = Value Then Return
            strLogOverPersonNo = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C18-- 记账已解析标识（0:未解析, 1-已解析）
    Public Property LogBackFlag() As Integer
        Get
            Return lLogBackFlag
        End Get
        Set(ByVal Value As Integer)
            If lLogBackFlag = Value Then Return
            lLogBackFlag = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C19-- 记账已解析日期
    Public Property LogBackDate() As Date
        Get
            Return dtLogBackDate
        End Get
        Set(ByVal Value As Date)
            If dtLogBackDate = Value Then Return
            dtLogBackDate = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C20-- 记账已解析人员
    Public Property LogBackPersonNo() As String
        Get
            Return strLogBackPersonNo
        End Get
        Set(ByVal Value As String)
            If strLogBackPersonNo = Value Then Return
            strLogBackPersonNo = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C21-- 银行编号
    Public Property BankNo() As String
        Get
            Return strBankNo
        End Get
        Set(ByVal Value As String)
            If strBankNo = Value Then Return
            strBankNo = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C22-- 建议处理日期
    Public Property OPOverDate() As Date
        Get
            Return dtOPOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOPOverDate = Value Then Return
            dtOPOverDate = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C23-- 付款金额
    Public Property PayAmount() As Decimal
        Get
            Return cPayAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPayAmount = Value Then Return
            cPayAmount = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C24-- 付款金额币种类型
    Public Property PayCurrencyType() As Integer
        Get
            Return lPayCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lPayCurrencyType = Value Then Return
            lPayCurrencyType = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C25-- 错误描述
    Public Property ErrorNote() As String
        Get
            Return strErrorNote
        End Get
        Set(ByVal Value As String)
            If strErrorNote = Value Then Return
            strErrorNote = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C26-- 过账汇率
    Public Property OverExchRate() As Decimal
        Get
            Return cOverExchRate
        End Get
        Set(ByVal Value As Decimal)
            If cOverExchRate = Value Then Return
            cOverExchRate = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C27-- 初始汇率
    Public Property InitExchRate() As Decimal
        Get
            Return cInitExchRate
        End Get
        Set(ByVal Value As Decimal)
            If cInitExchRate = Value Then Return
            cInitExchRate = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C28-- 币种往来金额
    Public Property ExchAmount() As Decimal
        Get
            Return cExchAmount
        End Get
        Set(ByVal Value As Decimal)
            If cExchAmount = Value Then Return
            cExchAmount = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' C29-- 汇兑损益金额
    Public Property FinAmount() As Decimal
        Get
            Return cFinAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFinAmount = Value Then Return
            cFinAmount = Value
            ChangeObjStatus() ' 改变对象状态。
        End Set
    End Property

    ' 从数据库载入对象属性
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The default -1 means "use the current key". If the record itself has no key (-1), the
        ' call fails before any database access. Zero passes this check and is queried like any
        ' other key.
        If lKey < 0 Then lKey = lAccOverLogID
        If lKey < 0 Then Return False ' 主键无效。

        ' The key is set here because LoadDataFromDB fills only the data fields. The state becomes
        ' ToModify rather than Normal, so a following SaveToDB issues an UPDATE even when no
        ' property changed.
        If LoadDataFromDB(lKey) = True Then
            ' 存入数据正确。
            lAccOverLogID = lKey
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjToModify ' 设置对象状态。
            Return True
        End If

        ' Any failure wipes every field, sets the key to -1 and returns the object to InitNew, so
        ' partly read values never remain. Failures include no matching row and an exception while
        ' reading.
        ClearData()
        Return False ' 发生数据库错误。
    End Function

    ' 从数据库装入对象属性副本
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key fallback as LoadFromDB. A record with key -1 and no argument fails at once.
        If lKey < 0 Then lKey = lAccOverLogID
        If lKey < 0 Then Return False ' 主键无效。

        ' --- 若是同类主键，就直接更新状态并返回
        If lKey = lAccOverLogID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal Then
            lAccOverLogID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjInitNew ' - 改变对象状态
            Return True
        End If

        ' --- 装入数据
        If LoadFromDB(lKey) = True Then
            ' 存入数据正确。
            lAccOverLogID = -1
            ' Dropping the key and returning to InitNew is what makes this a copy. The next
            ' SaveToDB runs GetInsertSQL, which produces a new row and leaves the source row
            ' untouched.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjInitNew ' - 改变对象状态
            Return True
        End If

        ' Failure can only come from LoadFromDB, which has already cleared the record to its
        ' defaults.
        Return False
    End Function

    ' 保存属性数据
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            ' The state alone picks the action. Deleted, or any state other than the three
            ' handled, falls to Case Else and fails without touching the database.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjInitNew
                    strSQL = GetInsertSQL()
                    ' The value DB_GetInsertID returns becomes the key. A result of 0 or below
                    ' counts as failure. The key then keeps that value and the state stays
                    ' InitNew, so another SaveToDB call tries a fresh insert.
                    lAccOverLogID = G_objService.DB_GetInsertID(strSQL, False) ' 执行Sql的校正。
                    If lAccOverLogID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjToModify
                    strSQL = GetUpdateSQL()
                    ' The update targets the current lAccOverLogID. Success returns the record to
                    ' Normal, and further saves do nothing until a setter changes a value.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' In this state nothing has changed since the last save, so no SQL runs and the
                ' call reports success.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal
                    Return True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' An exception from building or running the SQL becomes a False result, with the
            ' exception text in ErrorMessage. The key and state stay as they were when the
            ' exception was thrown.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ' 删除数据表记录, 输入主键
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        ' Uses the same key fallback as LoadFromDB. With no key available, the error message asks
        ' the caller to supply one.
        If lKey < 0 Then lKey = lAccOverLogID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' The row is read first so that a missing key fails before any DELETE runs. This
        ' overwrites the in-memory data fields, but not the key, with that row's values. If the
        ' DELETE then fails, those loaded values remain in the object.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is turned into text with CStr. Example: key 42 gives "Delete From SysAccOverLog
        ' Where AccOverLogID= 42".
        strSQL = "Delete From SysAccOverLog Where AccOverLogID= " & CStr(lKey)
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a successful delete the object becomes a blank new record. ClearData sets
                ' InitNew again and sets the key to -1, so a later SaveToDB would insert the
                ' cleared defaults as a new row.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjInitNew
                Call ClearData()
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '=== 以下是一些私有定义的过程和函数。
    ' C- 从数据库中提取属性数值
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim dtData As DataTable
        Try
            ' Only the first row of the result is used. The key column is not copied, which is why
            ' LoadFromDB sets lAccOverLogID itself.
            dtData = G_objService.DB_ExecSelectSQLTable("Select * From SysAccOverLog Where AccOverLogID= " & CStr(lKey), False)
            If dtData Is Nothing Then Return False ' 数据不存在。
            ' An empty result means no row has this key. It is reported the same way as a missing
            ' table result, as False with nothing assigned.
            If dtData.Rows.Count = 0 Then Return False
            With dtData.Rows(0)
                ' Each column passes through a service helper that matches its kind: SB_MyVal for
                ' numbers, DB_MyDate for dates, SB_MyTrim for text. Option Strict Off lets the
                ' helper results convert implicitly into the Integer and Decimal fields.
                lAccountID = G_objService.SB_MyVal(.Item("AccountID")) ' C2: 账户编号
                lVoucherID = G_objService.SB_MyVal(.Item("VoucherID")) ' C3: 凭证编号
                lAccOverType = G_objService.SB_MyVal(.Item("AccOverType")) ' C4: 账务错误类型
                dtMakingDate = G_objService.DB_MyDate(.Item("MakingDate")) ' C5: 制单日期
                strMakingPersonNo = G_objService.SB_MyTrim(.Item("MakingPersonNo")) ' C6: 制单人编号
                cOverFee = G_objService.SB_MyVal(.Item("OverFee")) ' C7: 发生额
                lOverCurrType = G_objService.SB_MyVal(.Item("OverCurrType")) ' C8: 发生额币种类型
                lOverPayType = G_objService.SB_MyVal(.Item("OverPayType")) ' C9: 发生款项类型
                strOverInvoCode = G_objService.SB_MyTrim(.Item("OverInvoCode")) ' C10: 发生票据信息： 号码
                strOverCallCode = G_objService.SB_MyTrim(.Item("OverCallCode")) ' C11: 发生票据信息： 手机串号
                strOverCheckCode = G_objService.SB_MyTrim(.Item("OverCheckCode")) ' C12: 发生票据信息： 支票号码
                strOverSubAccCode = G_objService.SB_MyTrim(.Item("OverSubAccCode")) ' C13: 发生票据信息： 内置卡（副卡）编号
                strOverNote = G_objService.SB_MyTrim(.Item("OverNote")) ' C14: 发生票据信息： 附件说明
                lLogOverFlag = G_objService.SB_MyVal(.Item("LogOverFlag")) ' C15: 记账已转移标识( 0-未过账, 1-已过账 )
                dtLogOverDate = G_objService.DB_MyDate(.Item("LogOverDate")) ' C16: 记账已转移日期
                strLogOverPersonNo = G_objService.SB_MyTrim(.Item("LogOverPersonNo")) ' C17: 已记账转移操作人员编号
                lLogBackFlag = G_objService.SB_MyVal(.Item("LogBackFlag")) ' C18: 记账已解析标识（0:未解析, 1-已解析）
                dtLogBackDate = G_objService.DB_MyDate(.Item("LogBackDate")) ' C19: 记账已解析日期
                strLogBackPersonNo = G_objService.SB_MyTrim(.Item("LogBackPersonNo")) ' C20: 记账已解析人员
                strBankNo = G_objService.SB_MyTrim(.Item("BankNo")) ' C21: 银行编号
                dtOPOverDate = G_objService.DB_MyDate(.Item("OPOverDate")) ' C22: 建议处理日期
                cPayAmount = G_objService.SB_MyVal(.Item("PayAmount")) ' C23: 付款金额
                lPayCurrencyType = G_objService.SB_MyVal(.Item("PayCurrencyType")) ' C24: 付款金额币种类型
                strErrorNote = G_objService.SB_MyTrim(.Item("ErrorNote")) ' C25: 错误描述
                cOverExchRate = G_objService.SB_MyVal(.Item("OverExchRate")) ' C26: 过账汇率
                cInitExchRate = G_objService.SB_MyVal(.Item("InitExchRate")) ' C27: 初始汇率
                cExchAmount = G_objService.SB_MyVal(.Item("ExchAmount")) ' C28: 币种往来金额
                cFinAmount = G_objService.SB_MyVal(.Item("FinAmount")) ' C29: 汇兑损益金额
            End With
            Return True
        Catch e As System.Exception
            ' Errors go to the debug log under this method's name and are reported as False.
            ' Fields assigned before the failing column keep their new values until the caller
            ' clears them.
            G_objService.Sys_WriteDebug("SysAccOverLog.LoadDataFromDB", e.Message)
            Return False
        End Try
    End Function

    ' 获取更新SQL
    Public Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Every data column is written on each update, not only the changed ones. The key appears
        ' only in the WHERE clause.
        strSQL = "Update SysAccOverLog Set "
        strSQL = strSQL & "AccountID =" & CStr(lAccountID) & "," ' C2: 账户编号
        strSQL = strSQL & "VoucherID =" & CStr(lVoucherID) & "," ' C3: 凭证编号
        strSQL = strSQL & "AccOverType =" & CStr(lAccOverType) & "," ' C4: 账务错误类型
        ' Dates go in as quoted text. A cleared date is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'," ' C5: 制单日期
        ' Each string passes through SB_FormatSQLString before it is placed inside single quotes.
        ' Numeric columns are written unquoted through CStr.
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'," ' C6: 制单人编号
        strSQL = strSQL & "OverFee =" & CStr(cOverFee) & "," ' C7: 发生额
        strSQL = strSQL & "OverCurrType =" & CStr(lOverCurrType) & "," ' C8: 发生额币种类型
        strSQL = strSQL & "OverPayType =" & CStr(lOverPayType) & "," ' C9: 发生款项类型
        strSQL = strSQL & "OverInvoCode ='" & G_objService.SB_FormatSQLString(strOverInvoCode) & "'," ' C10: 发生票据信息： 号码
        strSQL = strSQL & "OverCallCode ='" & G_objService.SB_FormatSQLString(strOverCallCode) & "'," ' C11: 发生票据信息： 手机串号
        strSQL = strSQL & "OverCheckCode ='" & G_objService.SB_FormatSQLString(strOverCheckCode) & "'," ' C12: 发生票据信息： 支票号码
        strSQL = strSQL & "OverSubAccCode ='" & G_objService.SB_FormatSQLString(strOverSubAccCode) & "'," ' C13: 发生票据信息： 内置卡（副卡）编号
        strSQL = strSQL & "OverNote ='" & G_objService.SB_FormatSQLString(strOverNote) & "'," ' C14: 发生票据信息： 附件说明
        strSQL = strSQL & "LogOverFlag =" & CStr(lLogOverFlag) & "," ' C15: 记账已转移标识( 0-未过账, 1-已过账 )
        strSQL = strSQL & "LogOverDate ='" & Format(dtLogOverDate, "yyyy-MM-dd HH:mm:ss") & "'," ' C16: 记账已转移日期
        strSQL = strSQL & "LogOverPersonNo ='" & G_objService.SB_FormatSQLString(strLogOverPersonNo) & "'," ' C17: 已记账转移操作人员编号
        strSQL = strSQL & "LogBackFlag =" & CStr(lLogBackFlag) & "," ' C18: 记账已解析标识（0:未解析, 1-已解析）
        strSQL = strSQL & "LogBackDate ='" & Format(dtLogBackDate, "yyyy-MM-dd HH:mm:ss") & "'," ' C19: 记账已解析日期
        strSQL = strSQL & "LogBackPersonNo ='" & G_objService.SB_FormatSQLString(strLogBackPersonNo) & "'," ' C20: 记账已解析人员
        strSQL = strSQL & "BankNo ='" & G_objService.SB_FormatSQLString(strBankNo) & "'," ' C21: 银行编号
        strSQL = strSQL & "OPOverDate ='" & Format(dtOPOverDate, "yyyy-MM-dd HH:mm:ss") & "'," ' C22: 建议处理日期
        strSQL = strSQL & "PayAmount =" & CStr(cPayAmount) & "," ' C23: 付款金额
        strSQL = strSQL & "PayCurrencyType =" & CStr(lPayCurrencyType) & "," ' C24: 付款金额币种类型
        strSQL = strSQL & "ErrorNote ='" & G_objService.SB_FormatSQLString(strErrorNote) & "'," ' C25: 错误描述
        strSQL = strSQL & "OverExchRate =" & CStr(cOverExchRate) & "," ' C26: 过账汇率
        strSQL = strSQL & "InitExchRate =" & CStr(cInitExchRate) & "," ' C27: 初始汇率
        strSQL = strSQL & "ExchAmount =" & CStr(cExchAmount) & "," ' C28: 币种往来金额
        ' The last column has no trailing comma. When adding a column, keep a comma after every
        ' item except the final one.
        strSQL = strSQL & "FinAmount =" & CStr(cFinAmount) & "" ' C29: 汇兑损益金额
        ' Example: key 42 with AccountID 12 gives "Update SysAccOverLog Set AccountID
        ' =12,...,FinAmount =0 Where AccOverLogID =42". A record still at key -1 targets
        ' AccOverLogID -1.
        strSQL = strSQL & " Where AccOverLogID =" & CStr(lAccOverLogID)
        Return strSQL
    End Function

    ' 获取插入数据库SQL
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        ' The key column is left out, and SaveToDB takes the new key from DB_GetInsertID. The
        ' column list and the Values list are positional: the Nth name pairs with the Nth value.
        ' Any column added or removed must change in both halves at the same place.
        strSQL = "Insert Into SysAccOverLog ("
        strSQL = strSQL & "AccountID," ' C2: 账户编号
        strSQL = strSQL & "VoucherID," ' C3: 凭证编号
        strSQL = strSQL & "AccOverType," ' C4: 账务错误类型
        strSQL = strSQL & "MakingDate," ' C5: 制单日期
        strSQL = strSQL & "MakingPersonNo," ' C6: 制单人编号
        strSQL = strSQL & "OverFee," ' C7: 发生额
        strSQL = strSQL & "OverCurrType," ' C8: 发生额币种类型
        strSQL = strSQL & "OverPayType," ' C9: 发生款项类型
        strSQL = strSQL & "OverInvoCode," ' C10: 发生票据信息： 号码
        strSQL = strSQL & "OverCallCode," ' C11: 发生票据信息： 手机串号
        strSQL = strSQL & "OverCheckCode," ' C12: 发生票据信息： 支票号码
        strSQL = strSQL & "OverSubAccCode," ' C13: 发生票据信息： 内置卡（副卡）编号
        strSQL = strSQL & "OverNote," ' C14: 发生票据信息： 附件说明
        strSQL = strSQL & "LogOverFlag," ' C15: 记账已转移标识( 0-未过账, 1-已过账 )
        strSQL = strSQL & "LogOverDate," ' C16: 记账已转移日期
        strSQL = strSQL & "LogOverPersonNo," ' C17: 已记账转移操作人员编号
        strSQL = strSQL & "LogBackFlag," ' C18: 记账已解析标识（0:未解析, 1-已解析）
        strSQL = strSQL & "LogBackDate," ' C19: 记账已解析日期
        strSQL = strSQL & "LogBackPersonNo," ' C20: 记账已解析人员
        strSQL = strSQL & "BankNo," ' C21: 银行编号
        strSQL = strSQL & "OPOverDate," ' C22: 建议处理日期
        strSQL = strSQL & "PayAmount," ' C23: 付款金额
        strSQL = strSQL & "PayCurrencyType," ' C24: 付款金额币种类型
        strSQL = strSQL & "ErrorNote," ' C25: 错误描述
        strSQL = strSQL & "OverExchRate," ' C26: 过账汇率
        strSQL = strSQL & "InitExchRate," ' C27: 初始汇率
        strSQL = strSQL & "ExchAmount," ' C28: 币种往来金额
        strSQL = strSQL & "FinAmount" ' C29: 汇兑损益金额
        strSQL = strSQL & ") Values("
        ' A new record left at its defaults inserts -1 for AccountID and VoucherID, because
        ' ClearData sets both to -1.
        strSQL = strSQL & CStr(lAccountID) & "," ' C2: 账户编号
        strSQL = strSQL & CStr(lVoucherID) & "," ' C3: 凭证编号
        strSQL = strSQL & CStr(lAccOverType) & "," ' C4: 账务错误类型
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'," ' C5: 制单日期
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'," ' C6: 制单人编号
        strSQL = strSQL & CStr(cOverFee) & "," ' C7: 发生额
        strSQL = strSQL & CStr(lOverCurrType) & "," ' C8: 发生额币种类型
        strSQL = strSQL & CStr(lOverPayType) & "," ' C9: 发生款项类型
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverInvoCode) & "'," ' C10: 发生票据信息： 号码
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverCallCode) & "'," ' C11: 发生票据信息： 手机串号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverCheckCode) & "'," ' C12: 发生票据信息： 支票号码
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverSubAccCode) & "'," ' C13: 发生票据信息： 内置卡（副卡）编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverNote) & "'," ' C14: 发生票据信息： 附件说明
        strSQL = strSQL & CStr(lLogOverFlag) & "," ' C15: 记账已转移标识( 0-未过账, 1-已过账 )
        strSQL = strSQL & "'" & Format(dtLogOverDate, "yyyy-MM-dd HH:mm:ss") & "'," ' C16: 记账已转移日期
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogOverPersonNo) & "'," ' C17: 已记账转移操作人员编号
        strSQL = strSQL & CStr(lLogBackFlag) & "," ' C18: 记账已解析标识（0:未解析, 1-已解析）
        strSQL = strSQL & "'" & Format(dtLogBackDate, "yyyy-MM-dd HH:mm:ss") & "'," ' C19: 记账已解析日期
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogBackPersonNo) & "'," ' C20: 记账已解析人员
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBankNo) & "'," ' C21: 银行编号
        strSQL = strSQL & "'" & Format(dtOPOverDate, "yyyy-MM-dd HH:mm:ss") & "'," ' C22: 建议处理日期
        strSQL = strSQL & CStr(cPayAmount) & "," ' C23: 付款金额
        strSQL = strSQL & CStr(lPayCurrencyType) & "," ' C24: 付款金额币种类型
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strErrorNote) & "'," ' C25: 错误描述
        strSQL = strSQL & CStr(cOverExchRate) & "," ' C26: 过账汇率
        strSQL = strSQL & CStr(cInitExchRate) & "," ' C27: 初始汇率
        strSQL = strSQL & CStr(cExchAmount) & "," ' C28: 币种往来金额
        strSQL = strSQL & CStr(cFinAmount) & "" ' C29: 汇兑损益金额
        ' The closing parenthesis ends the Values list. The finished statement is passed straight
        ' to DB_GetInsertID by SaveToDB.
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ' 清除所有成员数值 - ClearData([bCopy as boolean=false])
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' 成员数值
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjInitNew ' 改变对象状态。
        ' The defaults are: keys -1, flags, types and amounts 0, text empty, and dates 1900-01-01.
        ' These are exactly the values a new or cleared record would insert.
        lAccOverLogID = -1 ' 过账错误编号
        lAccountID = -1 ' 账户编号
        lVoucherID = -1 ' 凭证编号
        lAccOverType = 0 ' 账务错误类型
        ' CDate parses this literal in a fixed year-month-day form. The same default is used for
        ' all four date fields, so a save writes it back as '1900-01-01 00:00:00'.
        dtMakingDate = CDate("1900-01-01") ' 制单日期
        strMakingPersonNo = "" ' 制单人编号
        cOverFee = 0 ' 发生额
        lOverCurrType = 0 ' 发生额币种类型
        lOverPayType = 0 ' 发生款项类型
        strOverInvoCode = "" ' 发生票据信息： 号码
        strOverCallCode = "" ' 发生票据信息： 手机串号
        strOverCheckCode = "" ' 发生票据信息： 支票号码
        strOverSubAccCode = "" ' 发生票据信息： 内置卡（副卡）编号
        strOverNote = "" ' 发生票据信息： 附件说明
        lLogOverFlag = 0 ' 记账已转移标识( 0-未过账, 1-已过账 )
        dtLogOverDate = CDate("1900-01-01") ' 记账已转移日期
        strLogOverPersonNo = "" ' 已记账转移操作人员编号
        lLogBackFlag = 0 ' 记账已解析标识（0:未解析, 1-已解析）
        dtLogBackDate = CDate("1900-01-01") ' 记账已解析日期
        strLogBackPersonNo = "" ' 记账已解析人员
        strBankNo = "" ' 银行编号
        dtOPOverDate = CDate("1900-01-01") ' 建议处理日期
        cPayAmount = 0 ' 付款金额
        lPayCurrencyType = 0 ' 付款金额币种类型
        strErrorNote = "" ' 错误描述
        cOverExchRate = 0 ' 过账汇率
        cInitExchRate = 0 ' 初始汇率
        cExchAmount = 0 ' 币种往来金额
        cFinAmount = 0 ' 汇兑损益金额
    End Sub

    ''' <summary>
    ''' Called only from the constructor. It puts a new object into InitNew with key -1 and every
    ''' field at its ClearData default.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal moves, and it moves to ToModify. InitNew stays InitNew, so a never-saved record
    ''' still inserts. ToModify is already pending. Deleted is left alone, so SaveToDB keeps
    ''' rejecting it. Any other state value is also left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjInitNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjToModify
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNormal
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjToModify
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjDeleted
        End Select
    End Sub
    '=== 函数定义结束 ===

End Class
