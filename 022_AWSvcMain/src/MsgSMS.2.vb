' Maps one row of the MsgSMS table, keyed by MsgSMSID, to an in-memory record whose lObjStatus
' field works as a small state machine. A caller first passes a connected server to SetService,
' because every load, save and delete goes through G_objService. LoadFromDB fills the fields and
' marks the record SYS_SAVE. Setters that change a value then move it to SYS_UPDATE through
' ChangeObjStatus. SaveToDB picks INSERT for SYS_NEW or UPDATE for SYS_UPDATE and returns to
' SYS_SAVE. Failures return False and add text to ErrorMessage, which no method clears when a call
' starts.
Imports CalvoBex.SysConst
Imports ADODB

''' <summary>
''' Each instance holds one message row; a new instance starts in SYS_NEW with the defaults
''' ClearData sets.
''' </summary>
Public Class MsgSMS
    Inherits CalvoBex.SysBaseCargo

    '  对象状态
    Private lObjStatus As SysObjStatusConstants
    '  错误信息
    Private strErrorMsg As String

    '  短信编号
    Private lMsgSMSID As Integer
    '  短信种类编号
    Private lSMSType As Integer
    '  短信状态
    Private lSMSStatus As Integer
    '  手机号码
    Private strMobileCode As String
    '  短信息内容
    Private strSMSMessage As String

    '  制作日期
    Private dtMakingDate As DateTime
    '  制作人员编码
    Private strMakingPersonNo As String
    '  公司编号
    Private strCompanyNo As String
    '  发送状态
    Private lSendStatus As Integer
    '  外部短信提供商ID
    Private lOutSMSID As Integer

    Public Sub New()
        MyBase.New()
        ' Every instance begins with MsgSMSID -1 and state SYS_NEW, so calling SaveToDB straight
        ' away would insert a row.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected server is kept. On False, G_objService keeps whatever it held before,
        ' and later database calls use that.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '  对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Writes the state directly, without ChangeObjStatus, so a caller can force SYS_NEW to
            ' make SaveToDB insert or SYS_SAVE to make it write nothing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    '  错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '  短信编号
    Public Property MsgSMSID() As Integer
        Get
            Return lMsgSMSID
        End Get
        Set(ByVal Value As Integer)
            ' Setting the key does not mark the record changed. If the state is SYS_SAVE it stays
            ' so, and SaveToDB writes nothing; under SYS_UPDATE the UPDATE's WHERE clause targets
            ' the new ID.
            lMsgSMSID = Value
        End Set
    End Property
    '  短信种类编号
    Public Property SMSType() As Integer
        Get
            Return lSMSType
        End Get
        Set(ByVal Value As Integer)
            ' Comparing first stops a same-value assignment from moving a loaded record to
            ' SYS_UPDATE; every setter below follows this pattern.
            If lSMSType <> Value Then
                lSMSType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '  短信状态
    Public Property SMSStatus() As Integer
        Get
            Return lSMSStatus
        End Get
        Set(ByVal Value As Integer)
            If lSMSStatus <> Value Then
                lSMSStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '  手机号码
    Public Property MobileCode() As String
        Get
            Return strMobileCode
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing and an empty string as equal, so assigning Nothing to a
            ' cleared field does not mark the record changed.
            If strMobileCode <> Value Then
                strMobileCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '  短信息内容
    Public Property SMSMessage() As String
        Get
            Return strSMSMessage
        End Get
        Set(ByVal Value As String)
            If strSMSMessage <> Value Then
                strSMSMessage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '  制作日期
    Public Property MakingDate() As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '  制作人员编码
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
    '  公司编号
    Public Property CompanyNo() As String
        Get
            Return strCompanyNo
        End Get
        Set(ByVal Value As String)
            If strCompanyNo <> Value Then
                strCompanyNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '  发送状态
    Public Property SendStatus() As Integer
        Get
            Return lSendStatus
        End Get
        Set(ByVal Value As Integer)
            If lSendStatus <> Value Then
                lSendStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '  外部短信提供商ID
    Public Property OutSMSID() As Integer
        Get
            Return lOutSMSID
        End Get
        Set(ByVal Value As Integer)
            If lOutSMSID <> Value Then
                lOutSMSID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default -1 means reload the current MsgSMSID. On a fresh object that ID is -1, so the
    ''' call returns False here without touching fields or ErrorMessage.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lMsgSMSID
        If lKey < 0 Then Return False

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills every column field except the key, so the key is stored only
            ' after a row has been found.
            If LoadDataFromDB(lKey) Then
                lMsgSMSID = lKey
                LoadFromDB = True
            Else
                ' No matching row or a read error reaches L1, which runs ClearData, so a failed
                ' reload also discards the data held before.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' SYS_SAVE marks the fields as matching the stored row; the next changing setter turns it
        ' into SYS_UPDATE.
        lObjStatus = SysObjStatusConstants.SYS_SAVE
        Exit Function

L1:
        ' ClearData puts the state back to SYS_NEW and the ID to -1, so a SaveToDB after a failed
        ' load would insert, not update.
        ClearData()
        ' ErrorToString appends the text of the pending runtime error, if there is one, after any
        ' message a branch assigned.
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Loads a row as a template for a new record. On success the fields hold the row's values, the
    ''' ID is -1 and the state is SYS_NEW, so SaveToDB inserts a second row. If the load fails, the
    ''' result is False and the object has been cleared.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lMsgSMSID
        If lKey < 0 Then Return False

        ' Shortcut when that row is already loaded and unedited: the state flips to NEW without a
        ' read, and the ID becomes -1 as after a reload. An edited record reloads instead, losing
        ' its changes.
        If lKey = lMsgSMSID And lObjStatus = SysObjStatusConstants.SYS_SAVE Then
            lMsgSMSID = -1
            lObjStatus = SysObjStatusConstants.SYS_NEW
            Return True
        End If

        If LoadFromDB(lKey) Then
            lMsgSMSID = -1
            lObjStatus = SysObjStatusConstants.SYS_NEW
            Return True
        End If
    End Function

    ''' <summary>
    ''' Chooses the statement by state: SYS_NEW inserts, SYS_UPDATE updates by MsgSMSID, and
    ''' SYS_SAVE writes nothing and returns True. Any other state, such as SYS_INITIAL, is reported
    ''' as an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SYS_NEW
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT, and its result becomes the key. Only a
                    ' positive value counts as success; otherwise the ID keeps the returned value
                    ' and the state stays SYS_NEW.
                    lMsgSMSID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMsgSMSID > 0 Then
                        lObjStatus = SysObjStatusConstants.SYS_SAVE
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SYS_UPDATE
                    strSQL = GetUpdateSQL()
                    ' When the server reports failure, the state stays SYS_UPDATE, so the same
                    ' edits can be saved again.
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
    ''' Deletes the row with the given key, or with the current MsgSMSID when no key is passed. On
    ''' success this object is cleared even when the key named another row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then lKey = lMsgSMSID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect() Then
            ' For example, key 42 gives "Delete From MsgSMS Where MsgSMSID= 42".
            strSQL = "Delete From MsgSMS Where MsgSMSID= " & CStr(lKey)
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

        ' Reached only after a successful delete. The ID becomes -1 so the object no longer points
        ' at the removed row; on failure the fields are kept.
        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Reads one row by key and copies its columns straight into the fields, bypassing the setters
    ''' so the state is left for the caller to set. The key column itself is not read.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsAdoDB As Recordset

        rsAdoDB = G_objService.DB_ExecSelectSQL("Select * From MsgSMS Where MsgSMSID = " & lKey, False)
        ' No row means the key is unknown. The fields keep their previous values, and the
        ' recordset is closed before returning False.
        If rsAdoDB.EOF Then
            LoadDataFromDB = False
            rsAdoDB.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        '短信种类编号
        lSMSType = G_objService.SB_MyVal(rsAdoDB.Fields("SMSType").Value)
        '短信状态
        lSMSStatus = G_objService.SB_MyVal(rsAdoDB.Fields("SMSStatus").Value)
        '手机号码
        strMobileCode = G_objService.SB_MyTrim(rsAdoDB.Fields("MobileCode").Value)
        '短信息内容
        strSMSMessage = G_objService.SB_MyTrim(rsAdoDB.Fields("SMSMessage").Value)
        '制作日期
        dtMakingDate = G_objService.DB_MyDate(rsAdoDB.Fields("MakingDate").Value)
        '制作人员编码
        strMakingPersonNo = G_objService.SB_MyTrim(rsAdoDB.Fields("MakingPersonNo").Value)
        '公司编号
        strCompanyNo = G_objService.SB_MyTrim(rsAdoDB.Fields("CompanyNo").Value)
        '发送状态
        lSendStatus = G_objService.SB_MyVal(rsAdoDB.Fields("SendStatus").Value)
        '外部短信提供商ID
        lOutSMSID = G_objService.SB_MyVal(rsAdoDB.Fields("OutSMSID").Value)

        ' Success path closes the recordset here; the L0 path closes it only if it is still open.
        rsAdoDB.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        If Not rsAdoDB Is Nothing AndAlso rsAdoDB.State = ObjectStateEnum.adStateOpen Then rsAdoDB.Close()
    End Function

    ''' <summary>
    ''' Builds an UPDATE of all nine data columns, with MsgSMSID appearing only in the WHERE clause.
    ''' Strings go through SB_FormatSQLString inside quotes, numbers through CStr, and dates are
    ''' formatted "yyyy-MM-dd HH:mm:ss". For example, a cleared record with ID 42 ends with
    ''' "SendStatus=0,OutSMSID=-1 Where MsgSMSID=42", and the default date is written as '1900-01-01
    ''' 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        GetUpdateSQL = "Update MsgSMS Set "
        '短信种类编号
        GetUpdateSQL = GetUpdateSQL & "SMSType=" & CStr(lSMSType) & ","
        '短信状态
        GetUpdateSQL = GetUpdateSQL & "SMSStatus=" & CStr(lSMSStatus) & ","
        '手机号码
        GetUpdateSQL = GetUpdateSQL & "MobileCode='" & G_objService.SB_FormatSQLString(strMobileCode) & "',"
        '短信息内容
        GetUpdateSQL = GetUpdateSQL & "SMSMessage='" & G_objService.SB_FormatSQLString(strSMSMessage) & "',"
        '制作日期
        GetUpdateSQL = GetUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '制作人员编码
        GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '公司编号
        GetUpdateSQL = GetUpdateSQL & "CompanyNo='" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        '发送状态
        GetUpdateSQL = GetUpdateSQL & "SendStatus=" & CStr(lSendStatus) & ","
        '外部短信提供商ID
        GetUpdateSQL = GetUpdateSQL & "OutSMSID=" & CStr(lOutSMSID) & ""
        GetUpdateSQL = GetUpdateSQL & " Where MsgSMSID=" & CStr(lMsgSMSID)

    End Function

    ''' <summary>
    ''' Lists nine columns and then nine values in the same order, so a new column must be added to
    ''' both halves at the same position. MsgSMSID is left out because SaveToDB takes the new key
    ''' from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String

        GetInsertSQL = "Insert Into MsgSMS ("
        '短信种类编号
        GetInsertSQL = GetInsertSQL & "SMSType,"
        '短信状态
        GetInsertSQL = GetInsertSQL & "SMSStatus,"
        '手机号码
        GetInsertSQL = GetInsertSQL & "MobileCode,"
        '短信息内容
        GetInsertSQL = GetInsertSQL & "SMSMessage,"
        '制作日期
        GetInsertSQL = GetInsertSQL & "MakingDate,"
        '制作人员编码
        GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
        '公司编号
        GetInsertSQL = GetInsertSQL & "CompanyNo,"
        '发送状态
        GetInsertSQL = GetInsertSQL & "SendStatus,"
        '外部短信提供商ID
        GetInsertSQL = GetInsertSQL & "OutSMSID"
        GetInsertSQL = GetInsertSQL & ") Values("
        '短信种类编号
        GetInsertSQL = GetInsertSQL & CStr(lSMSType) & ","
        '短信状态
        GetInsertSQL = GetInsertSQL & CStr(lSMSStatus) & ","
        '手机号码
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMobileCode) & "',"
        '短信息内容
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSMSMessage) & "',"
        '制作日期
        GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '制作人员编码
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '公司编号
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        '发送状态
        GetInsertSQL = GetInsertSQL & CStr(lSendStatus) & ","
        '外部短信提供商ID
        GetInsertSQL = GetInsertSQL & CStr(lOutSMSID) & ""
        GetInsertSQL = GetInsertSQL & ")"

    End Function

    ''' <summary>
    ''' Resets to a new record's values: state SYS_NEW, MsgSMSID and OutSMSID -1, other numbers 0,
    ''' strings empty and MakingDate 1900-01-01. The constructor, a failed load and a successful
    ''' delete all run this.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.SYS_NEW
        lMsgSMSID = -1
        lSMSType = 0
        lSMSStatus = 0
        strMobileCode = ""
        strSMSMessage = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strCompanyNo = ""
        lSendStatus = 0
        lOutSMSID = -1

    End Sub

    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    ''' <summary>
    ''' Only SYS_SAVE changes, moving to SYS_UPDATE. SYS_NEW stays so an edited new record is still
    ''' inserted; SYS_UPDATE and SYS_INITIAL are left as they are.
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
