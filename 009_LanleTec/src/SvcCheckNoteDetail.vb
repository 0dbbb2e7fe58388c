' Holds one row of the SvcCheckNoteDetail table in private fields and keeps it in step with the
' database through a shared service object. A caller first hands over a connected service with
' SetService, then loads a row by key, edits properties and calls SaveToDB. Each field setter
' moves a saved object to the changed status. SaveToDB picks insert, update or no write from that
' status, so the status field is the state that ties loading, editing and saving together.
' Failures come back as a False return, with the reason in ErrorMessage.
Option Strict Off
Option Explicit On

Public Class SvcCheckNoteDetail
    Inherits CalvoBex.SysBaseCargo

#Region "内部变量定义"

    ''' <summary>
    ''' Drives SaveToDB: EDISCRETE means not yet in the table (insert), ESTORING means loaded or
    ''' edited (update), ESTORED means there is nothing to write.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants                                                 '对象状态,属性值ObjStatus
    ''' <summary>
    ''' Set only when SaveToDB or Delete fails, and never cleared on success, so it may still hold
    ''' an older message.
    ''' </summary>
    Private strErrorMsg As String

    '对内属性变量定义
    Private lCheckNoteDetailID As Integer    '属性变量CheckNoteDetailID,本表的自动编号,主键
    Private lCheckNoteID As Integer    '属性变量CheckNoteID,票据号码
    Private lAccountID As Integer    '属性变量AccountID,水单号码
    Private cFeeAmount As Decimal    '属性变量FeeAmount,水单金额
    Private lCurrencyType As Integer    '属性变量CurrencyType,币种
    Private cExchRate As Decimal    '属性变量ExchRate,汇率
    Private strMakingPersonNo As String    '属性变量MakingPersonNo,经办人编号
    Private dtMakingDate As Date    '属性变量MakingDate,开票日期
#End Region


#Region "内部方法和函数"

#End Region

#Region "对外接口定义"

    '初始化.
    Public Sub New()
        ' Starts with cleared fields and EDISCRETE status, so a new object saves as an insert.
        SetDefaultNew()
    End Sub

    '类初始化.
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected service is kept; on False the previous G_objService stays in place.
        ' Every database method here goes through it, so this must succeed before loading, saving
        ' or deleting.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
        Exit Function
    End Function

    '设置对象状态.
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns with no check, so a caller can force any status, for example ESTORING to
            ' make SaveToDB issue an update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '错误状态
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '属性 CheckNoteDetailID得到本表的自动编号,主键.
    Public Property CheckNoteDetailID() As Integer
        Get
            Return lCheckNoteDetailID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one leaves the status alone; it only changes which
            ' row GetUpdateSQL and Delete target.
            lCheckNoteDetailID = Value
        End Set
    End Property

    '属性 CheckNoteID得到票据号码.
    Public Property CheckNoteID() As Integer
        Get
            Return lCheckNoteID
        End Get
        Set(ByVal Value As Integer)
            ' Every field setter below follows this pattern: an equal value changes nothing, and a
            ' different one calls ChangeObjStatus.
            If lCheckNoteID <> Value Then
                lCheckNoteID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '属性 AccountID得到水单号码.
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

    '属性 FeeAmount得到水单金额.
    Public Property FeeAmount() As Decimal
        Get
            Return cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            ' For example, a saved object with FeeAmount 100 set to 100 stays ESTORED and saves
            ' with no write; set to 120, it becomes ESTORING and saves as an update.
            If cFeeAmount <> Value Then
                cFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '属性 CurrencyType得到币种.
    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '属性 ExchRate得到汇率.
    Public Property ExchRate() As Decimal
        Get
            Return cExchRate
        End Get
        Set(ByVal Value As Decimal)
            If cExchRate <> Value Then
                cExchRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '属性 MakingPersonNo得到经办人编号.
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them does not change the status.
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '属性 MakingDate得到开票日期.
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

    '从数据库调用数据.
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Falls back to the held id; after ClearData that is -1, so a call with no key on a fresh
        ' object returns False without a query.
        If lKey < 0 Then lKey = lCheckNoteDetailID
        If lKey < 0 Then Return False
        If LoadDataFromDB(lKey) Then
            lCheckNoteDetailID = lKey
            ' A loaded row is marked ESTORING, not ESTORED, so a SaveToDB straight after loading
            ' writes an UPDATE.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ESTORING
            Return True
        Else
            ' A missing or unreadable row leaves the object fully cleared, with id -1 and
            ' EDISCRETE, rather than half-filled.
            Call ClearData()
            Return False
        End If
    End Function

    '复制数据库调用数据
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lCheckNoteDetailID
        If lKey < 0 Then Return False
        ' When this same stored row is already held, no read is made. The current field values are
        ' kept; as on the reload path, the id is reset and the status changes, so the next SaveToDB
        ' inserts them as a new row.
        If lKey = lCheckNoteDetailID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ESTORED Then
            lCheckNoteDetailID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EDISCRETE
            Return True
        End If
        ' On a failed read LoadFromDB has already cleared the object, so False here also leaves it
        ' empty.
        If LoadFromDB(lKey) Then
            lCheckNoteDetailID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EDISCRETE
            Return True
        Else
            Return False
        End If
    End Function

    '保存数据.
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            ' Any status other than the three handled ones, such as EDELETED, is refused with an
            ' error message.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.EDISCRETE
                    strSQL = GetInsertSQL()
                    ' The new key comes back from the service; a value of 0 or below counts as a
                    ' failed insert, and the id then holds that value rather than -1.
                    lCheckNoteDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lCheckNoteDetailID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ESTORED
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ESTORING
                    strSQL = GetUpdateSQL()
                    ' The update targets lCheckNoteDetailID, so changing that property before
                    ' saving points the update at another row.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ESTORED
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ESTORED
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch e As Exception
            ' Exceptions from the service become a False return, with the message kept for
            ' ErrorMessage.
            strErrorMsg = e.Message
            Return False
        End Try
    End Function

    '删除数据.
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        If lKey < 0 Then lKey = lCheckNoteDetailID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' The row is read first so that a key with no row fails before any delete is sent; this
        ' read also overwrites the held field values with that row's data.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        strSQL = "Delete From SvcCheckNoteDetail Where CheckNoteDetailID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EDISCRETE
                ' After a delete the object is reset as if new, so saving it again would insert a
                ' fresh row.
                Call ClearData()
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch e As Exception
            strErrorMsg = e.Message
            Return False
        End Try
    End Function

    '从数据库调用数据到成员变量.
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Try
            ' Only the first returned row is used. The id and status are not touched here; the
            ' callers set them.
            Dim objRs As DataTable = G_objService.DB_ExecSelectSQLTable("Select * From SvcCheckNoteDetail Where CheckNoteDetailID= " & lKey, False)
            If objRs Is Nothing Then Return False
            If objRs.Rows.Count = 0 Then Return False
            lCheckNoteID = G_objService.SB_MyVal(objRs.Rows(0)("CheckNoteID"))
            lAccountID = G_objService.SB_MyVal(objRs.Rows(0)("AccountID"))
            cFeeAmount = G_objService.SB_MyVal(objRs.Rows(0)("FeeAmount"))
            lCurrencyType = G_objService.SB_MyVal(objRs.Rows(0)("CurrencyType"))
            cExchRate = G_objService.SB_MyVal(objRs.Rows(0)("ExchRate"))
            strMakingPersonNo = G_objService.SB_MyTrim(objRs.Rows(0)("MakingPersonNo"))
            dtMakingDate = G_objService.DB_MyDate(objRs.Rows(0)("MakingDate"))
            Return True
        Catch e As Exception
            ' The error is logged, not stored in strErrorMsg, so callers only see a False return.
            G_objService.Sys_WriteDebug("SvcCheckNoteDetail.LoadDataFromDB", e.Message)
            Return False
        End Try
    End Function

    '取得对应的修改SQL
    Public Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcCheckNoteDetail Set "
        ' Numbers are joined in as unquoted text; only the string field is passed through
        ' SB_FormatSQLString and quoted. For example, CheckNoteID 5 and AccountID 7 give
        ' CheckNoteID =5,AccountID =7,.
        strSQL = strSQL & "CheckNoteID =" & lCheckNoteID & ","
        strSQL = strSQL & "AccountID =" & lAccountID & ","
        strSQL = strSQL & "FeeAmount =" & cFeeAmount & ","
        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        strSQL = strSQL & "ExchRate =" & cExchRate & ","
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form, the same format
        ' GetInsertSQL uses.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & " Where CheckNoteDetailID =" & lCheckNoteDetailID
        GetUpdateSQL = strSQL
    End Function

    '取得对应的插入SQL
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        ' CheckNoteDetailID is left out of the column list, and SaveToDB reads the new key back
        ' through DB_GetInsertID. The values below must stay in the same order as these columns.
        strSQL = "Insert Into SvcCheckNoteDetail ("
        strSQL = strSQL & "CheckNoteID,"
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "ExchRate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lCheckNoteID & ","
        strSQL = strSQL & lAccountID & ","
        strSQL = strSQL & cFeeAmount & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & cExchRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清空类内数据.
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status is reset along with the data, so a cleared object saves as an insert.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EDISCRETE

        '清空内部变量
        lCheckNoteDetailID = -1    '本表的自动编号,主键
        lCheckNoteID = -1    '票据号码
        lAccountID = -1    '水单号码
        cFeeAmount = 0.0    '水单金额
        lCurrencyType = 0    '币种
        cExchRate = 0.0    '汇率
        strMakingPersonNo = ""    '经办人编号
        ' The text is turned into a Date by implicit conversion, which Option Strict Off allows.
        dtMakingDate = "1900-01-01"    '开票日期
    End Sub

    '设置默认值
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '变更对象状态
    Private Sub ChangeObjStatus()
        ' Only ESTORED moves, to ESTORING, so a saved object becomes due for an update; EDISCRETE
        ' stays and still inserts, and ESTORING and EDELETED are left unchanged.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.EDISCRETE '不连续:不连续+未存储ID=-1+未存储ID<>-1=不连续(只变状态)
            Case CalvoBex.SysConst.SysObjStatusConstants.ESTORING '未存储ID=-1+已存储ID<>-1=已存储(只变状态)
            Case CalvoBex.SysConst.SysObjStatusConstants.ESTORED '已存储:已存储+未存储ID=-1=未存储ID<>-1+已存储ID<>-1=已存储(只变状态)
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ESTORING
            Case CalvoBex.SysConst.SysObjStatusConstants.EDELETED '已删除:已删除+未存储ID=-1=不连续+已存储ID<>-1 =已存储(只变状态)
        End Select
    End Sub

#End Region
End Class
