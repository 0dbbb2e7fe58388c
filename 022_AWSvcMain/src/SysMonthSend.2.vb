' Holds one row of the SysMonthSend table in memory: a scheduled-sending setting with channel
' flags for inner message, cargo message, email and SMS, frequency and schedule dates, a template
' ID, and a title and content. An object status field drives persistence. ClearData starts the
' object as New, LoadFromDB marks it Unchange, and any real change through a property setter turns
' Unchange into Change. SaveToDB then inserts, updates or does nothing depending on that status.
' Every database method first checks G_objService.DB_IsConnect, so SetService must have stored a
' connected server before loading, saving or deleting. Failures append text to strErrorMsg, which
' callers read through ErrorMessage.
Imports CalvoBex.SysConst
Imports CalvoBex.CommFuns
Public Class SysMonthSend
    Inherits CalvoBex.SysBaseCargo

    '
    ' 类定义：系统在指定时间发送邮件、短信、发送消息等
    ' 该类主要用于信息发布
    '

    '
    ' 注意：
    ' 1、在每次修改数据结构后，要将该物件从XML序列化中删除！
    '
    ' '
    ' 缓存数据、对象属性定义
    ' '
    '物件状态
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    '数据库存储错误信息
    Private strErrorMsg As String

    '信息发布设置编号
    Private lMonthSendID As Integer

    '发送类型(1：月度考勤)
    Private lSendType As Integer

    '系统月度考勤参数分组设置 SysMonthGrp.MonthGrpIdx
    Private lMonthGrpIdx As Integer
    '接收人员编号
    Private strToPersonNo As String
    ' '接收人员编号  :SysPrevlige 权限表达式
    Private strPrvAttSQL As String
    '发送内部消息标志(1：发送)
    Private lInnerMSGFlag As Integer
    '予存消息发送标志：0-不发送，1-发送，共享(Shared)，2-发送，独立(Independent)
    Private lCargoMSNFlag As Integer
    '予存消息名
    Private strCargoMSNName As String
    '发送Email标志
    Private lEmailFlag As Integer
    '发送Email名
    Private strEmailName As String
    '发送SMS标志
    Private lSMSFlag As Integer
    '发送SMS名
    Private strSMSName As String
    '执行频率类型(1:天,2:周,3:月,5:不限次数)
    Private lFrequencyType As Integer
    '执行频率天数(FrequencyType为-1时,每月该日；FrequencyType为1时,每个Weekday星期几；)
    Private lFrequencyDay As Integer
    '设置备注
    Private strSendNote As String
    '制单时间
    Private dtMakingDate As Date
    '制单人员编号
    Private strMakingPersonNo As String
    '上次执行时间
    Private dtLastExecDate As Date
    '下次执行日期
    Private dtScheduleDate As Date
    '有效标志
    Private lValidFlag As Integer

    '
    '   消息模板文件，如果有程序自动选择 ; if 'SysPrtFileID' <1 then AUTO CONFIRM IT
    '
    Private lSysPrtFileID As Integer
    '发送消息标题 ; if 'SendTitle' is empty then AUTO CREATE IT
    Private strSendTitle As String
    '发送消息内容 ; if 'SendTitle' is empty then AUTO CREATE IT
    Private strSendContent As String

    ''' <summary>
    ''' Starting from ClearData gives a new object ID -1 and status New, so its first SaveToDB
    ''' inserts a row instead of updating one.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it is already connected; on False the previously stored
        ' service, if any, stays in place.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The setter writes the status directly and bypasses ChangeObjStatus, so a caller can
            ' force Change to get an update, or New to get an insert of the current field values.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    'Attribute definition
    Public Property MonthSendID() As Integer
        Get
            Return lMonthSendID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one never calls ChangeObjStatus, so changing the key
            ' alone does not mark the object changed; it is still the key used by the default
            ' LoadFromDB, CopyFromDB and Delete calls and by the WHERE clause of the update.
            lMonthSendID = Value
        End Set
    End Property
    Public Property SendType() As Integer
        Get
            Return lSendType
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter from here on returns early when the value is equal, so assigning
            ' the same value does not mark a loaded object as changed; only a different value
            ' reaches ChangeObjStatus.
            If lSendType = Value Then Exit Property
            lSendType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MonthGrpIdx() As Integer
        Get
            Return lMonthGrpIdx
        End Get
        Set(ByVal Value As Integer)
            ' ClearData starts this at -1, so a blank object refers to no group until a value is
            ' set.
            If lMonthGrpIdx = Value Then Exit Property
            lMonthGrpIdx = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ToPersonNo() As String
        Get
            Return strToPersonNo
        End Get
        Set(ByVal Value As String)
            If strToPersonNo = Value Then Exit Property
            strToPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property PrvAttSQL() As String
        Get
            Return strPrvAttSQL
        End Get
        Set(ByVal Value As String)
            If strPrvAttSQL = Value Then Exit Property
            strPrvAttSQL = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property InnerMSGFlag() As Integer
        Get
            Return lInnerMSGFlag
        End Get
        Set(ByVal Value As Integer)
            If lInnerMSGFlag = Value Then Exit Property
            lInnerMSGFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CargoMSNFlag() As Integer
        Get
            Return lCargoMSNFlag
        End Get
        Set(ByVal Value As Integer)
            If lCargoMSNFlag = Value Then Exit Property
            lCargoMSNFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CargoMSNName() As String
        Get
            Return strCargoMSNName
        End Get
        Set(ByVal Value As String)
            If strCargoMSNName = Value Then Exit Property
            strCargoMSNName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property EmailFlag() As Integer
        Get
            Return lEmailFlag
        End Get
        Set(ByVal Value As Integer)
            If lEmailFlag = Value Then Exit Property
            lEmailFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property EmailName() As String
        Get
            Return strEmailName
        End Get
        Set(ByVal Value As String)
            If strEmailName = Value Then Exit Property
            strEmailName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SMSFlag() As Integer
        Get
            Return lSMSFlag
        End Get
        Set(ByVal Value As Integer)
            If lSMSFlag = Value Then Exit Property
            lSMSFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SMSName() As String
        Get
            Return strSMSName
        End Get
        Set(ByVal Value As String)
            If strSMSName = Value Then Exit Property
            strSMSName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property FrequencyType() As Integer
        Get
            Return lFrequencyType
        End Get
        Set(ByVal Value As Integer)
            ' ClearData defaults this to 3, so a new setting uses the monthly type unless another
            ' type is assigned.
            If lFrequencyType = Value Then Exit Property
            lFrequencyType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property FrequencyDay() As Integer
        Get
            Return lFrequencyDay
        End Get
        Set(ByVal Value As Integer)
            If lFrequencyDay = Value Then Exit Property
            lFrequencyDay = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SendNote() As String
        Get
            Return strSendNote
        End Get
        Set(ByVal Value As String)
            If strSendNote = Value Then Exit Property
            strSendNote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property LastExecDate() As Date
        Get
            Return dtLastExecDate
        End Get
        Set(ByVal Value As Date)
            If dtLastExecDate = Value Then Exit Property
            dtLastExecDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ScheduleDate() As Date
        Get
            Return dtScheduleDate
        End Get
        Set(ByVal Value As Date)
            If dtScheduleDate = Value Then Exit Property
            dtScheduleDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SysPrtFileID() As Integer
        Get
            Return lSysPrtFileID
        End Get
        Set(ByVal Value As Integer)
            ' ClearData defaults this to -1, which falls under the field's rule for values below
            ' 1.
            If lSysPrtFileID = Value Then Exit Property
            lSysPrtFileID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SendTitle() As String
        Get
            Return strSendTitle
        End Get
        Set(ByVal Value As String)
            If strSendTitle = Value Then Exit Property
            strSendTitle = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SendContent() As String
        Get
            Return strSendContent
        End Get
        Set(ByVal Value As String)
            If strSendContent = Value Then Exit Property
            strSendContent = Value
            ChangeObjStatus()
        End Set
    End Property
    '
    '从数据库中读取数据
    '
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error here, including one raised inside G_objService or LoadDataFromDB,
        ' jumps to L1, so the caller gets False and never an exception.
        On Error GoTo L1

        Dim bResult As Boolean

        ' A key of -1 means "reload the current ID"; if that is still negative, as for a new
        ' object, the function returns False with no message and leaves the data as it was.
        If lKey < 0 Then lKey = lMonthSendID
        If lKey < 0 Then Exit Function

        bResult = False
        If G_objService.DB_IsConnect() = True Then
            ' LoadDataFromDB gives False both when no row has this key and when reading fails, and
            ' either case ends at L1.
            If Me.LoadDataFromDB(lKey) = True Then
                ' The ID is replaced only after the row has been read, so a failed load never
                ' leaves a new key paired with old data.
                lMonthSendID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Marking the freshly read data Unchange is what lets a later setter call move it to
        ' Change, so that SaveToDB updates instead of inserting.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cnstObjUnchange
        LoadFromDB = bResult
        Exit Function
L1:
        ' On failure the object is reset to blank New defaults, so the previously held data is
        ' lost. strErrorMsg is never cleared here, so messages from earlier calls stay in front of
        ' the new text.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '
    '从数据库中读取数据
    ' 1、增加新记录，并向页面返回记录ID
    ' 2、复制一个已有的对象
    '
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The key follows the same defaulting as LoadFromDB: -1 means the current ID, and a key
        ' that is still negative returns False.
        If lKey < 0 Then lKey = lMonthSendID
        If lKey < 0 Then Exit Function
        ' The data for this key is already loaded and unchanged, so it is not read again. The
        ' object is only marked New, and its ID becomes -1 as below until SaveToDB sets it to the
        ' inserted row's ID.
        If lKey = lMonthSendID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cnstObjUnchange Then
            lMonthSendID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cnstObjNew
            CopyFromDB = True
            Exit Function
        End If
        ' A different key, or a key whose data has been edited, is read again from the table; a
        ' failed read leaves the object cleared by LoadFromDB and returns False.
        If Me.LoadFromDB(lKey) = True Then
            ' With ID -1 and status New, the next SaveToDB inserts these values as a new row. For
            ' example, a copy of row 12 saves under the ID that DB_GetInsertID returns, and row 12
            ' is left untouched.
            lMonthSendID = -1 '将记录ID置为-1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cnstObjNew
            CopyFromDB = True
            Exit Function
        End If
        '
        CopyFromDB = False
    End Function

    '
    '将数据存入数据库
    '
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim bResult As Boolean
        Dim s As String

        If G_objService.DB_IsConnect() = True Then
            ' The status alone chooses the action: New inserts, Change updates, Unchange writes
            ' nothing and succeeds. Any other status, such as Delete set through ObjStatus, is
            ' reported as an error.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.cnstObjNew
                    'sql server 2008为了处理缺省日期温度，在inertsql语句中要传入日期字符串值否则程序会报错，具体看insertsql的字段
                    s = GetInsertSQL()
                    ' The returned ID is stored even when it is 0 or negative, so after a failed
                    ' insert lMonthSendID holds that value and the status stays New.
                    lMonthSendID = G_objService.DB_GetInsertID(s, AddLog)

                    If lMonthSendID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cnstObjUnchange
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.cnstObjChange
                    ' The update targets the row whose ID is lMonthSendID, so the ID must still be
                    ' the one that was loaded or inserted.
                    s = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(s, AddLog) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cnstObjUnchange
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.cnstObjUnchange
                    bResult = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        SaveToDB = bResult
        Exit Function
L1:
        ' The status is not changed on failure, so calling SaveToDB again repeats the same insert
        ' or update.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    '
    '删除物件对象
    '
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bResult As Boolean
        Dim s As String
        ' The key follows the same defaulting as LoadFromDB, but a negative key gives a message
        ' and False without touching the database.
        If lKey < 0 Then lKey = lMonthSendID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bResult = False
        If G_objService.DB_IsConnect() = True Then
            ' The row deleted is the one with the given key, which need not be the row this object
            ' holds. On success the object is cleared either way, so Delete(5) on an object that
            ' holds row 7 still blanks it.
            s = "Delete From SysMonthSend Where MonthSendID= " & lKey
            If G_objService.DB_ExecUpdateSQL(s, AddLog) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cnstObjDelete
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' ClearData runs after the status is set to Delete and resets it to New with ID -1, so a
        ' successfully deleted object ends as a blank new one.
        Me.ClearData()
        Delete = bResult
        Exit Function
L1:
        ' On failure the fields and the status are left as they were before the call.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    '
    '从数据库中读取数据
    '
    ' Returns:
    'True:数据有改变
    'False:数据没有改变
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Returns True when a row with the key exists and all its columns have been copied into
        ' the fields. It sets neither the ID nor the status; LoadFromDB does that after a True
        ' result.
        On Error GoTo L0
        Dim bResult As Boolean
        Dim rs As ADODB.Recordset, s As String
        '
        '数据物理表名：SysMonthSend
        '
        rs = G_objService.DB_ExecSelectSQL("Select * From SysMonthSend Where MonthSendID = " & lKey, AddLog)
        ' An empty result means no row has this key, which is reported as False with no error text
        ' added.
        If rs.EOF = True Then
            rs.Close()
            bResult = False
            LoadDataFromDB = bResult
            Exit Function
        End If

        bResult = True
        ' Columns are written straight into the fields, not through the properties, so reading a
        ' row never calls ChangeObjStatus. Each value passes through SB_MyVal, SB_MyTrim or
        ' DB_MyDate first.
        lSendType = G_objService.SB_MyVal(rs.Fields("SendType").Value)
        lMonthGrpIdx = G_objService.SB_MyVal(rs.Fields("MonthGrpIdx").Value)
        strToPersonNo = G_objService.SB_MyTrim(rs.Fields("ToPersonNo").Value)
        strPrvAttSQL = G_objService.SB_MyTrim(rs.Fields("PrvAttSQL").Value)
        lInnerMSGFlag = G_objService.SB_MyVal(rs.Fields("InnerMSGFlag").Value)
        lCargoMSNFlag = G_objService.SB_MyVal(rs.Fields("CargoMSNFlag").Value)
        strCargoMSNName = G_objService.SB_MyTrim(rs.Fields("CargoMSNName").Value)
        lEmailFlag = G_objService.SB_MyVal(rs.Fields("EmailFlag").Value)
        strEmailName = G_objService.SB_MyTrim(rs.Fields("EmailName").Value)
        lSMSFlag = G_objService.SB_MyVal(rs.Fields("SMSFlag").Value)
        strSMSName = G_objService.SB_MyTrim(rs.Fields("SMSName").Value)
        lFrequencyType = G_objService.SB_MyVal(rs.Fields("FrequencyType").Value)
        lFrequencyDay = G_objService.SB_MyVal(rs.Fields("FrequencyDay").Value)
        strSendNote = G_objService.SB_MyTrim(rs.Fields("SendNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        dtLastExecDate = G_objService.DB_MyDate(rs.Fields("LastExecDate").Value)
        dtScheduleDate = G_objService.DB_MyDate(rs.Fields("ScheduleDate").Value)
        lValidFlag = G_objService.SB_MyVal(rs.Fields("ValidFlag").Value)
        lSysPrtFileID = G_objService.SB_MyVal(rs.Fields("SysPrtFileID").Value)
        strSendTitle = G_objService.SB_MyTrim(rs.Fields("SendTitle").Value)
        strSendContent = G_objService.SB_MyTrim(rs.Fields("SendContent").Value)
        rs.Close()

        LoadDataFromDB = bResult
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was created and is still open. Fields assigned before
        ' the error keep their values until LoadFromDB clears them.
        If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        LoadDataFromDB = False
    End Function
    '
    '取得更新的SQL语句
    '
    Private Function GetUpdateSQL() As String
        ' Builds one statement that rewrites every data column. Integers are inserted as plain
        ' numbers, text goes between single quotes after SB_FormatSQLString, and dates use a fixed
        ' format. For SendType 1 and ID 12 the result starts "Update SysMonthSend Set SendType=1,"
        ' and ends " Where MonthSendID=12".
        Dim s As String

        s = "Update SysMonthSend Set "
        s = s & "SendType=" & lSendType & ","
        s = s & "MonthGrpIdx=" & lMonthGrpIdx & ","
        s = s & "ToPersonNo='" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        s = s & "PrvAttSQL='" & G_objService.SB_FormatSQLString(strPrvAttSQL) & "',"
        s = s & "InnerMSGFlag=" & lInnerMSGFlag & ","
        s = s & "CargoMSNFlag=" & lCargoMSNFlag & ","
        s = s & "CargoMSNName='" & G_objService.SB_FormatSQLString(strCargoMSNName) & "',"
        s = s & "EmailFlag=" & lEmailFlag & ","
        s = s & "EmailName='" & G_objService.SB_FormatSQLString(strEmailName) & "',"
        s = s & "SMSFlag=" & lSMSFlag & ","
        s = s & "SMSName='" & G_objService.SB_FormatSQLString(strSMSName) & "',"
        s = s & "FrequencyType=" & lFrequencyType & ","
        s = s & "FrequencyDay=" & lFrequencyDay & ","
        s = s & "SendNote='" & G_objService.SB_FormatSQLString(strSendNote) & "',"
        ' The fixed pattern makes the default date from ClearData appear as '1900-01-01 00:00:00',
        ' whatever the machine's regional date settings are.
        s = s & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        s = s & "LastExecDate='" & Format(dtLastExecDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "ScheduleDate='" & Format(dtScheduleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "ValidFlag=" & lValidFlag & ","
        s = s & "SysPrtFileID=" & lSysPrtFileID & ","
        s = s & "SendTitle='" & G_objService.SB_FormatSQLString(strSendTitle) & "',"
        s = s & "SendContent='" & G_objService.SB_FormatSQLString(strSendContent) & "'"

        s = s & " Where MonthSendID=" & lMonthSendID

        GetUpdateSQL = s
    End Function
    '
    '取得新增的SQL语句
    '
    Private Function GetInsertSQL() As String
        ' The column list and the values list must stay in the same order, with 22 entries each.
        ' MonthSendID is left out because DB_GetInsertID supplies the new ID. A new column has to
        ' be added to both lists, and also to GetUpdateSQL, LoadDataFromDB and ClearData.
        Dim s As String

        s = "Insert Into SysMonthSend ("
        s = s & "SendType,"
        s = s & "MonthGrpIdx,"
        s = s & "ToPersonNo,"
        s = s & "PrvAttSQL,"
        s = s & "InnerMSGFlag,"
        s = s & "CargoMSNFlag,"
        s = s & "CargoMSNName,"
        s = s & "EmailFlag,"
        s = s & "EmailName,"
        s = s & "SMSFlag,"
        s = s & "SMSName,"
        s = s & "FrequencyType,"
        s = s & "FrequencyDay,"
        s = s & "SendNote,"
        s = s & "MakingDate,"
        s = s & "MakingPersonNo,"
        s = s & "LastExecDate,"
        s = s & "ScheduleDate,"
        s = s & "ValidFlag,"
        s = s & "SysPrtFileID,"
        s = s & "SendTitle,"
        s = s & "SendContent"
        'sql server 2008为了处理缺省日期温度，在inertsql语句中要传入日期字符串值否则程序会报错，具体看insertsql的字段
        s = s & ") Values("
        s = s & lSendType & ","
        s = s & lMonthGrpIdx & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strPrvAttSQL) & "',"
        s = s & lInnerMSGFlag & ","
        s = s & lCargoMSNFlag & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strCargoMSNName) & "',"
        s = s & lEmailFlag & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strEmailName) & "',"
        s = s & lSMSFlag & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strSMSName) & "',"
        s = s & lFrequencyType & ","
        s = s & lFrequencyDay & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strSendNote) & "',"
        ' All three dates are always sent as quoted strings, even when they still hold the
        ' 1900-01-01 default, as the comment above the values list requires.
        s = s & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        s = s & "'" & Format(dtLastExecDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & Format(dtScheduleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & lValidFlag & ","
        s = s & lSysPrtFileID & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strSendTitle) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strSendContent) & "'"
        s = s & ")"
        GetInsertSQL = s
    End Function

    ''' <summary>
    ''' Resets every field to the defaults used for a blank setting and sets the status to New. The
    ''' constructor, a failed LoadFromDB and a successful Delete all call it.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '清空数据
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cnstObjNew

        lMonthSendID = -1
        lSendType = 0
        lMonthGrpIdx = -1
        strToPersonNo = ""
        strPrvAttSQL = ""
        ' A blank setting has the inner-message flag and ValidFlag set to 1, while the
        ' cargo-message, email and SMS flags start at 0.
        lInnerMSGFlag = 1
        lCargoMSNFlag = 0
        strCargoMSNName = ""
        lEmailFlag = 0
        strEmailName = ""
        lSMSFlag = 0
        strSMSName = ""
        lFrequencyType = 3
        lFrequencyDay = 0
        strSendNote = ""
        ' The same 1900-01-01 date is used for all three date fields, and the SQL builders write
        ' it out as a literal value.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLastExecDate = CDate("1900-01-01")
        dtScheduleDate = CDate("1900-01-01")
        lValidFlag = 1
        lSysPrtFileID = -1
        strSendTitle = ""
        strSendContent = ""

    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    '
    '改变状态
    '
    Private Sub ChangeObjStatus()
        ' Only Unchange moves to Change. A New object stays New so that it still inserts, and
        ' Change and Delete are left as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.cnstObjNew
                Exit Sub
            Case CalvoBex.SysConst.SysObjStatusConstants.cnstObjChange
                Exit Sub
            Case CalvoBex.SysConst.SysObjStatusConstants.cnstObjUnchange
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cnstObjChange
                Exit Sub
            Case CalvoBex.SysConst.SysObjStatusConstants.cnstObjDelete
                Exit Sub
        End Select
    End Sub

End Class
