' Maps one row of the SysBLLog table onto an in-memory object and moves it to and from the
' database through the service held in G_objService, which SetService supplies only while
' connected. lObjStatus decides how the object is saved. Construction and ClearData leave it
' ObjDisAvailable with BLLogID -1, so SaveToDB inserts it. LoadFromDB marks it ObjAvailable, and
' any setter that really changes a value moves ObjAvailable to ObjChanged, so SaveToDB issues an
' update. CopyFromDB loads a stored row and then detaches its key, so the row becomes the template
' for a new one. Failures return False and append text to strErrorMsg, which nothing here clears.
Option Strict Off
Option Explicit On
Imports ADODB
Public Class SysBLLog
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state that SaveToDB reads to choose insert, update or no-op; it is changed by
    ''' ChangeObjStatus, the ObjStatus setter and the load, copy, save, delete and clear paths.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text builds up over time: the failure paths append to it, and ClearData leaves it
    ''' untouched, so a caller who wants only the latest error must read it before the next call
    ''' that fails.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Key of the row; -1 means no row, and a successful insert replaces it with the number
    ''' returned by DB_GetInsertID.
    ''' </summary>
    Private lBLLogID As Integer
    Private lBLLogType As Integer
    ''' <summary>
    ''' ClearData resets this to -1, while the other integer fields reset to 0.
    ''' </summary>
    Private lHBLID As Integer
    ''' <summary>
    ''' Along with strOperatePersonNo, this is written by the update statement but not by the
    ''' insert, so after an insert both can differ from the stored row until the object is reloaded.
    ''' </summary>
    Private dtOperateDate As Date
    Private strOperatePersonNo As String
    Private lDBFieldIdx As Integer
    Private strDBCaption As String
    Private strLogContent As String
    Private strValueInit As String
    Private strValueDest As String
    Private strFieldName As String
    Private strFieldNameSub As String
    Private lUpdateFlag As Integer
    Private dtUpdateDate As Date
    Private strUpdatePersonNo As String
    Private strUpdateNote As String
    Private lConfirmFlag As Integer
    Private strConfirmPersonNo As String
    Private dtConfirmDate As Date
    Private strConfirmNote As String

    '=============================================================
    '外部接口
    '=============================================================
    '初始化
    Public Sub New()
        ' Every instance therefore starts as ObjDisAvailable with key -1, so saving a new object
        ' straight away inserts it.
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' When the service is not connected, the method returns False and G_objService keeps whatever
    ''' it held before; every load, save and delete below works through that field.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        'DESCRIPTION:Server
        '   如果连接数据库
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            '定义:1:可用(没有改变),2:变更的
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus. Setting ObjChanged forces an
            ' update keyed by BLLogID on the next SaveToDB, ObjDisAvailable forces an insert that
            ' overwrites BLLogID, and ObjNew makes SaveToDB fail.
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
    '==============================================================
    Public Property BLLogID() As Integer
        Get
            Return lBLLogID
        End Get
        Set(ByVal value As Integer)
            ' Unlike the other setters, this one never marks the object changed. Changing the key
            ' of an ObjAvailable object and saving does nothing, while on an ObjChanged object the
            ' update is aimed at the new key.
            lBLLogID = value
        End Set
    End Property
    'NAME:BLLogType AS Integer
    'DESCRIPTION:操作类型
    '100:更改HBL相关资料
    '200:更改AP相关资料（输入发票资料、付款资料）
    '300:更改AR相关资料（输入发票资料、收款资料）
    Public Property BLLogType() As Integer
        Get
            Return lBLLogType
        End Get
        Set(ByVal Value As Integer)
            If lBLLogType <> Value Then
                ' The guard means that assigning the current value leaves the status alone; only a
                ' real change lets ChangeObjStatus move ObjAvailable to ObjChanged.
                lBLLogType = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:HBLID AS Integer
    Public Property HBLID() As Integer
        Get
            Return lHBLID
        End Get
        Set(ByVal Value As Integer)
            If lHBLID <> Value Then
                lHBLID = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:OperateDate AS Date
    Public Property OperateDate() As Date
        Get
            Return dtOperateDate
        End Get
        Set(ByVal Value As Date)
            If dtOperateDate <> Value Then
                dtOperateDate = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:OperatePersonNo AS String
    Public Property OperatePersonNo() As String
        Get
            Return strOperatePersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing over ""
            ' counts as no change and the field keeps "".
            If strOperatePersonNo <> Value Then
                strOperatePersonNo = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:DBFieldIdx AS Integer
    'DESCRIPTION:数据库字段排序
    '-------------------------------------------------------------------
    Public Property DBFieldIdx() As Integer
        Get
            Return lDBFieldIdx
        End Get
        Set(ByVal Value As Integer)
            If lDBFieldIdx <> Value Then
                lDBFieldIdx = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:DBCaption AS String
    '-------------------------------------------------------------------
    Public Property DBCaption() As String
        Get
            Return strDBCaption
        End Get
        Set(ByVal Value As String)
            If strDBCaption <> Value Then
                strDBCaption = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:LogContent AS String
    Public Property LogContent() As String
        Get
            Return strLogContent
        End Get
        Set(ByVal Value As String)
            If strLogContent <> Value Then
                strLogContent = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:ValueInit AS String
    Public Property ValueInit() As String
        Get
            Return strValueInit
        End Get
        Set(ByVal Value As String)
            If strValueInit <> Value Then
                strValueInit = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:ValueDest AS String
    Public Property ValueDest() As String
        Get
            Return strValueDest
        End Get
        Set(ByVal Value As String)
            If strValueDest <> Value Then
                strValueDest = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:FieldName AS String
    'DESCRIPTION:数据库字段名
    Public Property FieldName() As String
        Get
            Return strFieldName
        End Get
        Set(ByVal Value As String)
            If strFieldName <> Value Then
                strFieldName = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:FieldNameSub AS String
    'DESCRIPTION:数据库子字段名
    '-------------------------------------------------------------------
    Public Property FieldNameSub() As String
        Get
            Return strFieldNameSub
        End Get
        Set(ByVal Value As String)
            If strFieldNameSub <> Value Then
                strFieldNameSub = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:UpdateFlag AS Integer
    'DESCRIPTION:
    '0:没有更新
    '1:已更新
    '注意：
    '因为这时后续程序要用象
    'AP 重新计算
    '所以必须标记在 DBFieldTable 中，请见“SysDBFieldTable.vb”
    Public Property UpdateFlag() As Integer
        Get
            Return lUpdateFlag
        End Get
        Set(ByVal Value As Integer)
            If lUpdateFlag <> Value Then
                lUpdateFlag = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:UpdateDate AS Date
    Public Property UpdateDate() As Date
        Get
            Return dtUpdateDate
        End Get
        Set(ByVal Value As Date)
            If dtUpdateDate <> Value Then
                ' Both insert and update write this value; if it is never set, the ClearData
                ' default is stored as '1900-01-01 00:00:00'.
                dtUpdateDate = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:UpdatePersonNo AS String
    Public Property UpdatePersonNo() As String
        Get
            Return strUpdatePersonNo
        End Get
        Set(ByVal Value As String)
            If strUpdatePersonNo <> Value Then
                strUpdatePersonNo = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:UpdateNote AS String
    Public Property UpdateNote() As String
        Get
            Return strUpdateNote
        End Get
        Set(ByVal Value As String)
            If strUpdateNote <> Value Then
                strUpdateNote = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:ConfirmFlag AS Integer
    'DESCRIPTION:确认
    '0:没有确认
    '1:已确认
    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:ConfirmPersonNo AS String
    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:ConfirmDate AS Date
    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NAME:ConfirmNote AS String
    Public Property ConfirmNote() As String
        Get
            Return strConfirmNote
        End Get
        Set(ByVal Value As String)
            If strConfirmNote <> Value Then
                strConfirmNote = Value
                '设定StatusFlag
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads the row for lKey, or for the current BLLogID when the argument is omitted or negative;
    ''' any unsaved edits are discarded. For example, LoadFromDB(57) with a matching row leaves
    ''' BLLogID 57 and ObjAvailable, and with no such row it clears the object to key -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        'key
        If lKey < 0 Then lKey = lBLLogID

        ' When both keys are negative, the function returns before anything is cleared, so the
        ' current data stays and no error text is added.
        If lKey < 0 Then
            '   返回:false(未找到自动赋新值，否则是原值)
            Return False
        End If

        LoadFromDB = False
        '如果连接数据库
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes straight into the private fields without the setters, so the
            ' status is set explicitly afterwards rather than being pushed to ObjChanged.
            If LoadDataFromDB(lKey) Then
                Me.lBLLogID = lKey
                LoadFromDB = True
            Else
                ' A missing row also comes here, so a row that is not found and a read error both
                ' end in ClearData.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '对象状态:1:可用
        '   返回:true
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjAvailable
        Exit Function
L1:
        ' Clearing on every failure leaves no half-loaded mix of old and new values; the object
        ' ends empty, ObjDisAvailable, with key -1.
        Call ClearData()
        '状态:出错
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    'NAME:CopyFromDB
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '复制后是一个新的数据对象，他不指向所给的键对应的数据项
        '=1仍然是指向所给的键对应的数据项
        '更改所知道的全部资料，一旦把此对象存入DB，确认为一个新的数据项
        '=0下一个更改变态为新的，键改变成自动赋新值
        '=0没有效益
        '此函数时简化编写，如果没有做 _Control 时使用。
        '   参数初始化
        If lKey < 0 Then lKey = lBLLogID

        If lKey < 0 Then
            '   返回:false(未找到自动赋新值，否则是原值)
            Return False
        End If

        ' When this object already holds that row unchanged, no reload is needed. The status
        ' flips to ObjDisAvailable and BLLogID becomes -1 as below; the next SaveToDB inserts
        ' and sets the new key.
        If lKey = Me.lBLLogID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjAvailable Then
            '   对象状态:0:不可用
            '       改变载入数为新的对象数据行
            Me.lBLLogID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjDisAvailable
            '   返回:true
            Return True
        Else
            '   载入数据
            If LoadFromDB(lKey) Then
                '       改变载入数为新的对象数据行
                Me.lBLLogID = -1
                ' This branch runs whenever the key differs or the object has unsaved edits. For
                ' example, an ObjChanged object with key 57 calling CopyFromDB() reloads row 57,
                ' dropping its edits, and then detaches. If the load fails, LoadFromDB has already
                ' cleared this object.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjDisAvailable
                '   返回:true
                Return True
            Else
                '   返回:false
                Return False
            End If
        End If
    End Function

    'NAME:SaveToDB
    Public Function SaveToDB() As Boolean
        ' The SQL depends on the status. ObjDisAvailable inserts, ObjChanged updates the row keyed
        ' by BLLogID, ObjAvailable returns True with no database work, and any other status fails.
        ' Fields are not cleared on failure, so the caller can correct them and retry.
        On Error GoTo L1
        Dim sSql As String
        '如果连接数据库
        If G_objService.DB_IsConnect Then
            '对象状态：0 不可用，1 可用 (没有改变)，2 改变的，3 新的
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjDisAvailable
                    '   转化新的资料成Insert SQL方程式
                    sSql = GetInsertSQL
                    '   插入信息，返回自动编号的号码
                    lBLLogID = G_objService.DB_GetInsertID(sSql, False)
                    '   检查对象状态
                    If lBLLogID > 0 Then
                        '       对象状态=1 可用
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjAvailable
                        '       返回 true
                        SaveToDB = True
                    Else
                        '       状态：出错
                        strErrorMsg = "新增数据错误!"
                        ' lBLLogID now holds the non-positive value that came back, and the status
                        ' is still ObjDisAvailable, so a retry attempts the insert again.
                        GoTo L1
                    End If
                ' The update writes every column from the fields, including OperateDate and
                ' OperatePersonNo, whatever the insert stored for them.
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjChanged
                    '   转化新的资料成update SQL方程式
                    sSql = GetUpdateSQL
                    '   检查更新：
                    If G_objService.DB_ExecUpdateSQL(sSql, False) Then
                        '       对象状态:1，可用
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjAvailable
                        '       返回 true
                        SaveToDB = True
                    Else
                        '       状态：出错
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjAvailable
                    '   返回 true
                    SaveToDB = True
                Case Else
                    '状态：出错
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

    'NAME:Delete(Optional ByVal lKey As Integer = -1) AS Boolean
    '因为是多用户环境，所以当你读
    'table时，最好用键找回
    'tabl子项目
    '查看此资料还在不在，即是在键找回资料时要加限制
    'tabl主页目
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Deletes the row for lKey, or for the current BLLogID when the argument is omitted. On
        ' success this object is cleared even if lKey named another row: an object holding row 57
        ' that calls Delete(60) ends with key -1 and empty fields.
        On Error GoTo L1
        '   lKey 缺省=-1，转化键数为目前数据行
        If lKey < 0 Then lKey = lBLLogID

        If lKey < 0 Then
            '   返回:false(未找到自动赋新值，否则是原值)，状态：出错
            Delete = False
            ' Unlike the other failure paths, this one replaces strErrorMsg instead of appending
            ' to it.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        '   如果连接数据库
        If G_objService.DB_IsConnect Then
            '       删除:对象键所指的数据行
            Dim sDeleteSQL As String = "Delete From SysBLLog Where BLLogID= " & lKey
            ' The key is an Integer joined into the statement, so it needs no quoting.
            If G_objService.DB_ExecUpdateSQL(sDeleteSQL, False) Then
                '           对象状态：0，不可用
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjDisAvailable
                '           返回 true
                Delete = True
            Else
                '           状态：出错
                strErrorMsg = "删除数据错误!"
                ' On failure, the object's fields and status stay as they were.
                GoTo L1
            End If
            Delete = True
        Else
            '   状态：出错
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '对象数据复位
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    '=============================================================
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTemp As Recordset

        ' Every column except BLLogID is read here, and the caller assigns the key. When no row
        ' matches, the function returns False without adding error text.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SysBLLog Where BLLogID = " & lKey, False)

        '如果有数据
        If rsTemp.EOF Then
            rsTemp.Close()
            '   返回:false
            LoadDataFromDB = False
            Exit Function
        End If
        ' An error in any later field read still ends in False through L0, with the earlier fields
        ' already overwritten; LoadFromDB's ClearData then removes that partial state.
        LoadDataFromDB = True
        '数据赋值
        '   转载数据:数据库-->计算机新建的对象
        '数据库整合性或非空-->按类型赋初始值
        'Fields键
        lBLLogType = G_objService.SB_MyVal(rsTemp.Fields("BLLogType").Value)
        'Fields键
        lHBLID = G_objService.SB_MyVal(rsTemp.Fields("HBLID").Value)
        'Fields键
        dtOperateDate = G_objService.DB_MyDate(rsTemp.Fields("OperateDate").Value)
        'Fields键
        strOperatePersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OperatePersonNo").Value)
        'Fields键
        lDBFieldIdx = G_objService.SB_MyVal(rsTemp.Fields("DBFieldIdx").Value)
        'Fields键
        strDBCaption = G_objService.SB_MyTrim(rsTemp.Fields("DBCaption").Value)
        'Fields键
        strLogContent = G_objService.SB_MyTrim(rsTemp.Fields("LogContent").Value)
        'Fields键
        strValueInit = G_objService.SB_MyTrim(rsTemp.Fields("ValueInit").Value)
        'Fields键
        strValueDest = G_objService.SB_MyTrim(rsTemp.Fields("ValueDest").Value)
        'Fields键
        strFieldName = G_objService.SB_MyTrim(rsTemp.Fields("FieldName").Value)
        'Fields键
        strFieldNameSub = G_objService.SB_MyTrim(rsTemp.Fields("FieldNameSub").Value)
        'Fields键
        lUpdateFlag = G_objService.SB_MyVal(rsTemp.Fields("UpdateFlag").Value)
        'Fields键
        dtUpdateDate = G_objService.DB_MyDate(rsTemp.Fields("UpdateDate").Value)
        'Fields键
        strUpdatePersonNo = G_objService.SB_MyTrim(rsTemp.Fields("UpdatePersonNo").Value)
        'Fields键
        strUpdateNote = G_objService.SB_MyTrim(rsTemp.Fields("UpdateNote").Value)
        'Fields键
        lConfirmFlag = G_objService.SB_MyVal(rsTemp.Fields("ConfirmFlag").Value)
        'Fields键
        strConfirmPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("ConfirmPersonNo").Value)
        'Fields键
        dtConfirmDate = G_objService.DB_MyDate(rsTemp.Fields("ConfirmDate").Value)
        'Fields键
        strConfirmNote = G_objService.SB_MyTrim(rsTemp.Fields("ConfirmNote").Value)
        rsTemp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is still open, because the error may come
        ' from the select itself, before rsTemp was assigned.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ObjectStateEnum.adStateClosed Then rsTemp.Close()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds a full-row update from the current fields. Integers are inlined, dates are quoted as
    ''' yyyy-MM-dd HH:mm:ss, and strings pass through SB_FormatSQLString before quoting. Only the
    ''' last assignment has no trailing comma, so a new column placed after it must add one.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        '   先写update语句
        GetUpdateSQL = "Update SysBLLog Set "
        'BLLogType
        'HBLID
        'OperateDate
        'OperatePersonNo
        'DBFieldIdx
        'DBCaption
        'LogContent
        'ValueInit
        'ValueDest
        'FieldName
        'FieldNameSub
        'UpdateFlag
        'UpdateDate
        'UpdatePersonNo
        'UpdateNote
        'ConfirmFlag
        'ConfirmPersonNo
        'ConfirmDate
        'ConfirmNote
        GetUpdateSQL = GetUpdateSQL & "BLLogType=" & lBLLogType & ","
        GetUpdateSQL = GetUpdateSQL & "HBLID=" & lHBLID & ","
        GetUpdateSQL = GetUpdateSQL & "OperateDate='" & Format(dtOperateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "OperatePersonNo='" & G_objService.SB_FormatSQLString(strOperatePersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "DBFieldIdx=" & lDBFieldIdx & ","
        GetUpdateSQL = GetUpdateSQL & "DBCaption='" & G_objService.SB_FormatSQLString(strDBCaption) & "',"
        GetUpdateSQL = GetUpdateSQL & "LogContent='" & G_objService.SB_FormatSQLString(strLogContent) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValueInit='" & G_objService.SB_FormatSQLString(strValueInit) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValueDest='" & G_objService.SB_FormatSQLString(strValueDest) & "',"
        GetUpdateSQL = GetUpdateSQL & "FieldName='" & G_objService.SB_FormatSQLString(strFieldName) & "',"
        GetUpdateSQL = GetUpdateSQL & "FieldNameSub='" & G_objService.SB_FormatSQLString(strFieldNameSub) & "',"
        GetUpdateSQL = GetUpdateSQL & "UpdateFlag=" & lUpdateFlag & ","
        GetUpdateSQL = GetUpdateSQL & "UpdateDate='" & Format(dtUpdateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "UpdatePersonNo='" & G_objService.SB_FormatSQLString(strUpdatePersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "UpdateNote='" & G_objService.SB_FormatSQLString(strUpdateNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "ConfirmFlag=" & lConfirmFlag & ","
        GetUpdateSQL = GetUpdateSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "ConfirmNote='" & G_objService.SB_FormatSQLString(strConfirmNote) & "'"
        ' The WHERE clause uses the in-memory key, so the BLLogID property decides which row is
        ' overwritten.
        GetUpdateSQL = GetUpdateSQL & " Where BLLogID=" & lBLLogID
    End Function
    ''' <summary>
    ''' The column list and the values list match only by position, so a column added or moved in
    ''' one list must change at the same place in the other. BLLogID is omitted so that the database
    ''' assigns it.
    ''' </summary>
    Private Function GetInsertSQL() As String
        'DESCRIPTION:写Insert SQL语句
        '   转载校正过的资料
        '   先写insert语句
        GetInsertSQL = "Insert Into SysBLLog ("
        GetInsertSQL = GetInsertSQL & "BLLogType,"
        GetInsertSQL = GetInsertSQL & "HBLID,"
        GetInsertSQL = GetInsertSQL & "OperateDate,"
        GetInsertSQL = GetInsertSQL & "OperatePersonNo,"
        GetInsertSQL = GetInsertSQL & "DBFieldIdx,"
        GetInsertSQL = GetInsertSQL & "DBCaption,"
        GetInsertSQL = GetInsertSQL & "LogContent,"
        GetInsertSQL = GetInsertSQL & "ValueInit,"
        GetInsertSQL = GetInsertSQL & "ValueDest,"
        GetInsertSQL = GetInsertSQL & "FieldName,"
        GetInsertSQL = GetInsertSQL & "FieldNameSub,"
        GetInsertSQL = GetInsertSQL & "UpdateFlag,"
        GetInsertSQL = GetInsertSQL & "UpdateDate,"
        GetInsertSQL = GetInsertSQL & "UpdatePersonNo,"
        GetInsertSQL = GetInsertSQL & "UpdateNote,"
        GetInsertSQL = GetInsertSQL & "ConfirmFlag,"
        GetInsertSQL = GetInsertSQL & "ConfirmPersonNo,"
        GetInsertSQL = GetInsertSQL & "ConfirmDate,"
        GetInsertSQL = GetInsertSQL & "ConfirmNote"
        GetInsertSQL = GetInsertSQL & ") Values("
        'BLLogType
        'HBLID
        'OperateDate
        'OperatePersonNo
        'DBFieldIdx
        'DBCaption
        'LogContent
        'ValueInit
        'ValueDest
        'FieldName
        'FieldNameSub
        'UpdateFlag
        'UpdateDate
        'UpdatePersonNo
        'UpdateNote
        'ConfirmFlag
        'ConfirmPersonNo
        'ConfirmDate
        'ConfirmNote
        GetInsertSQL = GetInsertSQL & lBLLogType & ","
        GetInsertSQL = GetInsertSQL & lHBLID & ","
        ' The value is taken from SB_GetTimeNow on the service rather than from dtOperateDate.
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        ' The value is taken from LG_GetParaStr(101) on the service rather than from
        ' strOperatePersonNo.
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        GetInsertSQL = GetInsertSQL & lDBFieldIdx & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDBCaption) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLogContent) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strValueInit) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strValueDest) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strFieldName) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strFieldNameSub) & "',"
        GetInsertSQL = GetInsertSQL & lUpdateFlag & ","
        GetInsertSQL = GetInsertSQL & "'" & Format(dtUpdateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strUpdatePersonNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strUpdateNote) & "',"
        GetInsertSQL = GetInsertSQL & lConfirmFlag & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConfirmNote) & "'"
        GetInsertSQL = GetInsertSQL & ")"
    End Function
    ''' <summary>
    ''' Resets every stored field and sets ObjDisAvailable, so a following SaveToDB inserts a new
    ''' row instead of updating the old one.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjDisAvailable
        lBLLogID = -1
        lBLLogType = 0
        lHBLID = -1
        ' With Option Strict Off, the string literal is converted to a Date at run time; this is
        ' what the insert stores for UpdateDate and ConfirmDate when they are never set.
        dtOperateDate = "1900-01-01"
        strOperatePersonNo = ""
        lDBFieldIdx = 0
        strDBCaption = ""
        strLogContent = ""
        strValueInit = ""
        strValueDest = ""
        strFieldName = ""
        strFieldNameSub = ""
        lUpdateFlag = 0
        dtUpdateDate = "1900-01-01"
        strUpdatePersonNo = ""
        strUpdateNote = ""
        lConfirmFlag = 0
        strConfirmPersonNo = ""
        dtConfirmDate = "1900-01-01"
        strConfirmNote = ""
    End Sub
    Private Sub SetDefaultNew()
        '状态：已清除资料
        ClearData()
    End Sub
    ''' <summary>
    ''' Only ObjAvailable moves, to ObjChanged. ObjDisAvailable, ObjChanged and ObjNew stay as they
    ''' are, and SaveToDB then rejects ObjNew.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '   对象状态：0，不可用，
        '             1,可用 (没有改变)，
        '             2,改变的(数据库资料已改变)，
        '             3,新的
        Select Case lObjStatus
            ' This empty case matters. Edits to a never-saved object must not turn it into
            ' ObjChanged, or SaveToDB would run an update with key -1 instead of an insert.
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjDisAvailable
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjAvailable
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjNew
        End Select

    End Sub
End Class
