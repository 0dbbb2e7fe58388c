' Maps one row of the MsgToPerson table, keyed by ToPersonID, to an in-memory record tracked
' through lObjStatus. SetService must first supply a connected server, because G_objService
' carries every query. LoadFromDB reads a row and sets SYS_SAVE, and any setter that changes a
' value moves that to SYS_UPDATE. SaveToDB then inserts for SYS_NEW or updates for SYS_UPDATE and
' returns to SYS_SAVE. CopyFromDB reuses a loaded row as the start of a new one, and Delete
' removes a row and clears the object. Errors come back as False with text added to ErrorMessage.
Imports ADODB
Imports CalvoBex.SysConst

''' <summary>
''' One instance stands for one recipient row and starts in SYS_NEW with both ToPersonID and
''' MessageID at -1.
''' </summary>
Public Class OAMsgTo
    Inherits CalvoBex.SysBaseCargo

    ' 对象状态
    Private lObjStatus As SysObjStatusConstants
    ' 错误信息
    Private strErrorMsg As String

    ' 收件人编号
    Private lToPersonID As Integer
    ' 消息编号
    Private lMessageID As Integer
    ' 登录名
    Private strToPersonNo As String
    ' 读消息标识
    Private lReadFlag As Integer
    ' 删除标识
    Private lDeleteFlag As Integer
    ' 货运MSN通知标识
    Private lCargoMSNFlag As Integer
    ' 货运MSN通知名称
    Private strCargoMSNName As String
    ' email通知标识
    Private lEmailFlag As Integer
    ' email通知名称
    Private strEmailName As String
    ' 短信通知标识
    Private lSMSFlag As Integer
    ' 短信通知名称
    Private strSMSName As String
    ' 读取日期时间
    Private dtReadDate As DateTime

    Public Sub New()
        ' Every instance gets the ClearData defaults, so SaveToDB on an untouched object would
        ' insert a row.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The server is stored only when it reports a connection; otherwise False comes back and
        ' the previous G_objService stays in use.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ' 对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The state is set without ChangeObjStatus, so a caller can force SYS_NEW to get an
            ' insert or SYS_SAVE to get no write at all.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ' 错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ' 收件人编号
    Public Property ToPersonID() As Integer
        Get
            Return lToPersonID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not mark the record dirty. Under SYS_SAVE nothing is written;
            ' under SYS_UPDATE the UPDATE's WHERE clause follows the new ToPersonID.
            lToPersonID = Value
        End Set
    End Property
    ' 消息编号
    Public Property MessageID() As Integer
        Get
            Return lMessageID
        End Get
        Set(ByVal Value As Integer)
            ' The comparison keeps a same-value assignment from moving a loaded record to
            ' SYS_UPDATE; each setter below uses the same guard.
            If lMessageID <> Value Then
                lMessageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 登录名
    Public Property ToPersonNo() As String
        Get
            Return strToPersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string <> sees Nothing and an empty string as equal, so assigning Nothing to a
            ' cleared name leaves the state alone.
            If strToPersonNo <> Value Then
                strToPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 读消息标识
    Public Property ReadFlag() As Integer
        Get
            Return lReadFlag
        End Get
        Set(ByVal Value As Integer)
            If lReadFlag <> Value Then
                lReadFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 删除标识
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 货运MSN通知标识
    Public Property CargoMSNFlag() As Integer
        Get
            Return lCargoMSNFlag
        End Get
        Set(ByVal Value As Integer)
            If lCargoMSNFlag <> Value Then
                lCargoMSNFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 货运MSN通知名称
    Public Property CargoMSNName() As String
        Get
            Return strCargoMSNName
        End Get
        Set(ByVal Value As String)
            If strCargoMSNName <> Value Then
                strCargoMSNName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' email通知标识
    Public Property EmailFlag() As Integer
        Get
            Return lEmailFlag
        End Get
        Set(ByVal Value As Integer)
            If lEmailFlag <> Value Then
                lEmailFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' email通知名称
    Public Property EmailName() As String
        Get
            Return strEmailName
        End Get
        Set(ByVal Value As String)
            If strEmailName <> Value Then
                strEmailName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 短信通知标识
    Public Property SMSFlag() As Integer
        Get
            Return lSMSFlag
        End Get
        Set(ByVal Value As Integer)
            If lSMSFlag <> Value Then
                lSMSFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 短信通知名称
    Public Property SMSName() As String
        Get
            Return strSMSName
        End Get
        Set(ByVal Value As String)
            If strSMSName <> Value Then
                strSMSName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 读取日期时间
    Public Property ReadDate() As DateTime
        Get
            Return dtReadDate
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime comparison is by exact value, so assigning the same moment again does not
            ' mark the record changed.
            If dtReadDate <> Value Then
                dtReadDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default -1 means use the current ToPersonID. A fresh object holds -1, so the call
    ''' returns False at once, with fields and ErrorMessage untouched.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lToPersonID
        End If

        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after LoadDataFromDB has found a row, since that method
                ' reads every column except ToPersonID.
                lToPersonID = lKey
                LoadFromDB = True
            Else
                ' A missing row or a read error jumps to L1, where ClearData discards whatever the
                ' object held before the call.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' SYS_SAVE records that the fields match the stored row; the first changing setter turns
        ' it into SYS_UPDATE.
        lObjStatus = SysObjStatusConstants.SYS_SAVE
        Exit Function

L1:
        ' After ClearData the state is SYS_NEW and the key -1, so a SaveToDB following a failed
        ' load inserts instead of updating.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    ''' <summary>
    ''' Makes this object a copy-to-be of an existing row. After success the fields hold that row's
    ''' values, ToPersonID is -1 and the state is SYS_NEW, so SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lToPersonID
        End If

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' Shortcut when the same row is already loaded and unedited: no database read, and
        ' the source key is dropped as on the reload path. A record in UPDATE state takes the
        ' reload path, which discards its unsaved edits.
        If lKey = lToPersonID And lObjStatus = SysObjStatusConstants.SYS_SAVE Then
            lToPersonID = -1
            lObjStatus = SysObjStatusConstants.SYS_NEW
            CopyFromDB = True
            Exit Function
        End If

        ' The result follows LoadFromDB. When that fails, False is returned and the object has
        ' already been cleared by LoadFromDB's error path.
        CopyFromDB = LoadFromDB(lKey)

        If CopyFromDB = True Then
            lToPersonID = -1
            lObjStatus = SysObjStatusConstants.SYS_NEW
            Return True
        End If

    End Function

    ''' <summary>
    ''' The state picks the work: SYS_NEW builds an INSERT, SYS_UPDATE builds an UPDATE by
    ''' ToPersonID, and SYS_SAVE returns True without a query. Anything else, such as SYS_INITIAL,
    ''' is treated as an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SYS_NEW
                    strSQL = GetInsertSQL()
                    ' The value from DB_GetInsertID becomes the key, and only a positive one
                    ' counts as success. On failure ToPersonID keeps that returned value and the
                    ' state stays SYS_NEW.
                    lToPersonID = G_objService.DB_GetInsertID(strSQL, False)
                    If lToPersonID > 0 Then
                        lObjStatus = SysObjStatusConstants.SYS_SAVE
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SYS_UPDATE
                    strSQL = GetUpdateSQL()
                    ' A False from the server keeps the state SYS_UPDATE, so the edits remain
                    ' pending and can be saved again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SYS_SAVE
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SYS_SAVE
                    Return True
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

    End Function

    ''' <summary>
    ''' Deletes from MsgToPerson by the given key, falling back to the current ToPersonID. A
    ''' successful delete clears this object even when the key named a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then
            lKey = lToPersonID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect() Then
            ' For example, key 7 produces "Delete From MsgToPerson Where ToPersonID= 7".
            strSQL = "Delete From MsgToPerson Where ToPersonID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SYS_NEW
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

        ' Reached only when the delete succeeded. ClearData drops the removed row's key and
        ' values; a failed delete leaves the fields as they were.
        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    ''' <summary>
    ''' Selects one row by key and copies each column straight into its field, bypassing the setters
    ''' so the state is decided by the caller. ToPersonID itself is not read.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsAdoDB As Recordset

        rsAdoDB = G_objService.DB_ExecSelectSQL("Select * From MsgToPerson Where ToPersonID = " & lKey, False)
        ' No matching row leaves every field unchanged; the recordset is closed before returning
        ' False.
        If rsAdoDB.EOF Then
            LoadDataFromDB = False
            rsAdoDB.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        '消息编号
        lMessageID = G_objService.SB_MyVal(rsAdoDB.Fields("MessageID").Value)
        '登录名
        strToPersonNo = G_objService.SB_MyTrim(rsAdoDB.Fields("ToPersonNo").Value)
        '读消息标识
        lReadFlag = G_objService.SB_MyVal(rsAdoDB.Fields("ReadFlag").Value)
        '删除标识
        lDeleteFlag = G_objService.SB_MyVal(rsAdoDB.Fields("DeleteFlag").Value)
        '货运MSN通知标识 无
        lCargoMSNFlag = G_objService.SB_MyVal(rsAdoDB.Fields("CargoMSNFlag").Value)
        '货运MSN通知名称
        strCargoMSNName = G_objService.SB_MyTrim(rsAdoDB.Fields("CargoMSNName").Value)
        'email通知标识
        lEmailFlag = G_objService.SB_MyVal(rsAdoDB.Fields("EmailFlag").Value)
        'email通知名称
        strEmailName = G_objService.SB_MyTrim(rsAdoDB.Fields("EmailName").Value)
        '短信通知标识
        lSMSFlag = G_objService.SB_MyVal(rsAdoDB.Fields("SMSFlag").Value)
        '短信通知名称
        strSMSName = G_objService.SB_MyTrim(rsAdoDB.Fields("SMSName").Value)
        '读取日期时间
        dtReadDate = G_objService.DB_MyDate(rsAdoDB.Fields("ReadDate").Value)
        ' This closes the recordset on the normal path; the L0 path closes it only when its State
        ' is not adStateClosed.
        rsAdoDB.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsAdoDB Is Nothing AndAlso rsAdoDB.State <> ObjectStateEnum.adStateClosed Then rsAdoDB.Close()

    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets all eleven data columns from the fields, with ToPersonID used
    ''' only in the WHERE clause. Text values go through SB_FormatSQLString inside quotes, numbers
    ''' through CStr, and ReadDate is formatted "yyyy-MM-dd HH:mm:ss". For example, a cleared record
    ''' with key 7 ends with "ReadDate='1900-01-01 00:00:00' Where ToPersonID=7".
    ''' </summary>
    Private Function GetUpdateSQL() As String

        GetUpdateSQL = "Update MsgToPerson Set "
        '消息编号
        GetUpdateSQL = GetUpdateSQL & "MessageID=" & CStr(lMessageID) & ","
        '登录名
        GetUpdateSQL = GetUpdateSQL & "ToPersonNo='" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        '读消息标识
        GetUpdateSQL = GetUpdateSQL & "ReadFlag=" & CStr(lReadFlag) & ","
        '删除标识
        GetUpdateSQL = GetUpdateSQL & "DeleteFlag=" & CStr(lDeleteFlag) & ","
        '货运MSN通知标识 无
        GetUpdateSQL = GetUpdateSQL & "CargoMSNFlag=" & CStr(lCargoMSNFlag) & ","
        '货运MSN通知名称
        GetUpdateSQL = GetUpdateSQL & "CargoMSNName='" & G_objService.SB_FormatSQLString(strCargoMSNName) & "',"
        'email通知标识
        GetUpdateSQL = GetUpdateSQL & "EmailFlag=" & CStr(lEmailFlag) & ","
        'email通知名称
        GetUpdateSQL = GetUpdateSQL & "EmailName='" & G_objService.SB_FormatSQLString(strEmailName) & "',"
        '短信通知标识
        GetUpdateSQL = GetUpdateSQL & "SMSFlag=" & CStr(lSMSFlag) & ","
        '短信通知名称
        GetUpdateSQL = GetUpdateSQL & "SMSName='" & G_objService.SB_FormatSQLString(strSMSName) & "',"
        '读取日期时间
        GetUpdateSQL = GetUpdateSQL & "ReadDate='" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "'"
        GetUpdateSQL = GetUpdateSQL & " Where ToPersonID=" & CStr(lToPersonID)

    End Function

    ''' <summary>
    ''' Writes eleven column names and then eleven values, and both lists must stay in the same
    ''' order. MessageID comes first and ReadDate last, with no trailing comma before the closing
    ''' parenthesis. ToPersonID is left out, and SaveToDB reads the new key from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String

        GetInsertSQL = "Insert Into MsgToPerson ("
        '消息编号
        GetInsertSQL = GetInsertSQL & "MessageID,"
        '登录名
        GetInsertSQL = GetInsertSQL & "ToPersonNo,"
        '读消息标识
        GetInsertSQL = GetInsertSQL & "ReadFlag,"
        '删除标识
        GetInsertSQL = GetInsertSQL & "DeleteFlag,"
        '货运MSN通知标识 无
        GetInsertSQL = GetInsertSQL & "CargoMSNFlag,"
        '货运MSN通知名称
        GetInsertSQL = GetInsertSQL & "CargoMSNName,"
        'email通知标识
        GetInsertSQL = GetInsertSQL & "EmailFlag,"
        'email通知名称
        GetInsertSQL = GetInsertSQL & "EmailName,"
        '短信通知标识
        GetInsertSQL = GetInsertSQL & "SMSFlag,"
        '短信通知名称
        GetInsertSQL = GetInsertSQL & "SMSName,"
        '读取日期时间
        GetInsertSQL = GetInsertSQL & "ReadDate"
        GetInsertSQL = GetInsertSQL & ") Values("
        '消息编号
        GetInsertSQL = GetInsertSQL & CStr(lMessageID) & ","
        '登录名
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        '读消息标识
        GetInsertSQL = GetInsertSQL & CStr(lReadFlag) & ","
        '删除标识
        GetInsertSQL = GetInsertSQL & CStr(lDeleteFlag) & ","
        '货运MSN通知标识 无
        GetInsertSQL = GetInsertSQL & CStr(lCargoMSNFlag) & ","
        '货运MSN通知名称
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCargoMSNName) & "',"
        'email通知标识
        GetInsertSQL = GetInsertSQL & CStr(lEmailFlag) & ","
        'email通知名称
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strEmailName) & "',"
        '短信通知标识
        GetInsertSQL = GetInsertSQL & CStr(lSMSFlag) & ","
        '短信通知名称
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSMSName) & "',"
        '读取日期时间
        GetInsertSQL = GetInsertSQL & "'" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "'"
        GetInsertSQL = GetInsertSQL & ")"

    End Function

    ''' <summary>
    ''' Restores a new record's values: state SYS_NEW, ToPersonID and MessageID -1, all flags 0,
    ''' names empty and ReadDate 1900-01-01. The constructor, a failed load and a successful delete
    ''' all reset through here.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.SYS_NEW
        lToPersonID = -1
        lMessageID = -1
        strToPersonNo = ""
        lReadFlag = 0
        lDeleteFlag = 0
        lCargoMSNFlag = 0
        strCargoMSNName = ""
        lEmailFlag = 0
        strEmailName = ""
        lSMSFlag = 0
        strSMSName = ""
        dtReadDate = CDate("1900-01-01")

    End Sub

    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    ''' <summary>
    ''' Only SYS_SAVE moves, to SYS_UPDATE. SYS_NEW is kept so an edited new record still takes the
    ''' insert path; SYS_UPDATE and SYS_INITIAL are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_NEW '  新建对象
            Case SysObjStatusConstants.SYS_UPDATE '  已更新数据库
            Case SysObjStatusConstants.SYS_SAVE '  已存数据库
                lObjStatus = SysObjStatusConstants.SYS_UPDATE
            Case SysObjStatusConstants.SYS_INITIAL '  对象初始状态
        End Select

    End Sub

End Class
