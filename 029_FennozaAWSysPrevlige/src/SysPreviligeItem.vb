' Holds one SysPreviligeItem row, keyed by PrvItemIndex, and keeps it in step with the database
' using the same New, Loaded and Changed status rules as the detail record. Tracked setters mark a
' Loaded object Changed, and SaveToDB inserts or updates according to that status. LoadFromDB
' fills the fields through LoadDataFromDB, CopyFromDB makes an unsaved copy, and Delete removes a
' row and resets the object. All database work goes through the inherited G_objService, which
' SetService must set first.
Imports CalvoBex.SysConst
Imports ADODB
Imports System.Math


Partial Public Class SysPreviligeItem
    Inherits CalvoBex.SysBaseCargo


    ''' <summary>
    ''' Drives SaveToDB: New inserts, Changed updates, and Loaded writes nothing.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    '**************记录错误信息***********************
    Private strErrorMsg As String

    Public Sub New()
        ' ClearData leaves the key at 0 here, not -1 as in the detail record.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Rejects a disconnected service and, in that case, keeps the previous G_objService.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    '==========对象状态=================================
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Index As SysObjStatusConstants)
            ' Allows forcing a state without checks, for example Changed to make SaveToDB issue an
            ' UPDATE.
            If lObjStatus <> Index Then lObjStatus = Index
        End Set
    End Property
    '=========错误信息==================================
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Index As String)
            strErrorMsg = Index
        End Set
    End Property

    '*************SysPreviligeItem字段声明*************
    Private lPrvItemIndex As Integer  '值域：(0,2147483647)
    Private strDescription As String  '值域：(0, 64)
    Private lDBFieldIndex As Integer  '值域：(0,2147483647)
    Private lFormListIndex As Integer  '值域：(0,2147483647)
    Private lValidFlag As Integer  '值域：(0,2147483647)
    '*************属性和接口声明************************
    Public Property PrvItemIndex() As Integer
        Get
            PrvItemIndex = lPrvItemIndex
        End Get
        Set(ByVal Index As Integer)
            ' This setter has no equality guard and no ChangeObjStatus call, so setting the key
            ' never marks the object Changed. GetUpdateSQL and Delete still target whatever key it
            ' holds.
            lPrvItemIndex = Index
        End Set
    End Property
    Public Property Description() As String
        Get
            Description = strDescription
        End Get
        Set(ByVal Index As String)
            ' Only a real change moves a Loaded object to Changed. The three setters below behave
            ' the same way.
            If strDescription <> Index Then
                strDescription = Index
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DBFieldIndex() As Integer
        Get
            DBFieldIndex = lDBFieldIndex
        End Get
        Set(ByVal Index As Integer)
            If lDBFieldIndex <> Index Then
                lDBFieldIndex = Index
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FormListIndex() As Integer
        Get
            FormListIndex = lFormListIndex
        End Get
        Set(ByVal Index As Integer)
            If lFormListIndex <> Index Then
                lFormListIndex = Index
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Index As Integer)
            If lValidFlag <> Index Then
                lValidFlag = Index
                ChangeObjStatus()
            End If
        End Set
    End Property

    '========系统接口===================================
    Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim bTemp As Boolean
        ' A negative lKey means use the current key. Because ClearData sets that key to 0, a fresh
        ' or failed object called with no argument queries key 0 instead of returning False at
        ' once.
        If lKey < 0 Then lKey = lPrvItemIndex '没有输入编号
        If lKey < 0 Then Return False  '没有编号,则返回
        LoadFromDB = False '初始化为失败
        If G_objService.DB_IsConnect Then '数据库联结OK
            bTemp = LoadDataFromDB(lKey)
            ' An empty result sets no message, so the handler appends only ErrorToString().
            If bTemp = False Then GoTo ErrorHandler  '载入失败
            lPrvItemIndex = lKey  '关联
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler   '没有数据库联结
        End If
        lObjStatus = SysObjStatusConstants.Status_Loaded
        Exit Function
ErrorHandler:
        ' A failed load clears all fields to their defaults, with status New and key 0.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPrvItemIndex
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lPrvItemIndex And lObjStatus = SysObjStatusConstants.Status_Loaded Then  '属于当前记录
            lPrvItemIndex = -1
            lObjStatus = SysObjStatusConstants.Status_New
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lPrvItemIndex = -1 '将编号清空,用于粘贴入库
            lObjStatus = SysObjStatusConstants.Status_New '状态设置:新记录,用于粘贴入库
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        Dim strTemp As String
        SaveToDB = False
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                '======新记录,未入库New=================================
                Case SysObjStatusConstants.Status_New
                    strTemp = GetInsertSQL() '获得新增SQL
                    ' The insert omits the key column and takes the key from DB_GetInsertID. A
                    ' result of 0 or below counts as failure and leaves the status New.
                    lPrvItemIndex = G_objService.DB_GetInsertID(strTemp, False) '新增SQL
                    If lPrvItemIndex > 0 Then
                        lObjStatus = SysObjStatusConstants.Status_Loaded '状态设置:已载入Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                    '======需要刷新的内容修改Changed========================
                Case SysObjStatusConstants.Status_Changed
                    strTemp = GetUpdateSQL() '获得更新SQL
                    ' A failed update keeps the status Changed, so SaveToDB can be retried.
                    If G_objService.DB_ExecUpdateSQL(strTemp, False) Then '更新SQL
                        lObjStatus = SysObjStatusConstants.Status_Loaded '状态设置:已载入Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.Status_Loaded
                    SaveToDB = True
                ' Deleted and any other status end here with an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim strTemp As String
        ' Any key can be deleted. The object is cleared afterwards even if lKey named another row.
        If lKey < 0 Then lKey = lPrvItemIndex '没有输入编号
        If lKey < 0 Then '没有编号,则返回
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False  '初始化为失败
        If G_objService.DB_IsConnect Then    '数据库联结OK
            strTemp = "Delete From SysPreviligeItem Where PrvItemIndex= " & lKey
            If G_objService.DB_ExecUpdateSQL(strTemp, False) Then
                lObjStatus = SysObjStatusConstants.Status_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler   '没有数据库联结
        End If
        ' After success the object resets to defaults, with key 0 and status New. The failure
        ' paths keep the fields.
        ClearData()
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandler
        Dim adoTemp As ADODB.Recordset
        ' Only the first matching row is read.
        adoTemp = G_objService.DB_ExecSelectSQL("Select * From SysPreviligeItem Where PrvItemIndex = " & lKey, False)      '打开表
        If adoTemp.EOF Then
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        lPrvItemIndex = G_objService.SB_MyVal(adoTemp("PrvItemIndex").Value)
        strDescription = G_objService.SB_MyTrim(adoTemp("Description").Value)
        lDBFieldIndex = G_objService.SB_MyVal(adoTemp("DBFieldIndex").Value)
        lFormListIndex = G_objService.SB_MyVal(adoTemp("FormListIndex").Value)
        lValidFlag = G_objService.SB_MyVal(adoTemp("ValidFlag").Value)
        ' Query columns are read next from the same recordset, and an error raised there fails the
        ' whole load.
        Call LoadQryFromDB(adoTemp)
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    '获得当前语句  用于存盘
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SysPreviligeItem Set "
        strSQL = strSQL & "Description='" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQL = strSQL & "DBFieldIndex=" & lDBFieldIndex & ","
        strSQL = strSQL & "FormListIndex=" & lFormListIndex & ","
        ' The text from GetQryUpdateSQL sits between the FormListIndex and ValidFlag assignments,
        ' so it must be empty or end with a comma.
        strSQL = strSQL & GetQryUpdateSQL()
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ""
        ' The WHERE clause uses the in-memory key, which the PrvItemIndex setter can change
        ' without marking the object.
        strSQL = strSQL & " Where PrvItemIndex=" & lPrvItemIndex
        GetUpdateSQL = strSQL
    End Function
    '获得插入语句  用于存盘
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SysPreviligeItem ("
        strSQL = strSQL & "Description,"
        strSQL = strSQL & "DBFieldIndex,"
        strSQL = strSQL & "FormListIndex,"
        ' These six columns take their values from GetQryInsertValues at the matching spot, so
        ' that text must give six values in this order, each followed by a comma.
        strSQL = strSQL & "PrvTableName,PrvFieldName,PrvFieldType,DefOperator,DefValue,DefSQL,"
        strSQL = strSQL & "ValidFlag"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQL = strSQL & lDBFieldIndex & ","
        strSQL = strSQL & lFormListIndex & ","
        strSQL = strSQL & GetQryInsertValues()
        strSQL = strSQL & lValidFlag & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '==========内部调用接口=============================
    '置缺省值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '======状态标志=====================================
        lObjStatus = SysObjStatusConstants.Status_New
        ' The key resets to 0, which passes the lKey < 0 checks in LoadFromDB, CopyFromDB and
        ' Delete.
        lPrvItemIndex = 0 '值域：(0,2147483647)
        strDescription = "" '值域：(0, 64)
        lDBFieldIndex = 0 '值域：(0,2147483647)
        lFormListIndex = 0 '值域：(0,2147483647)
        lValidFlag = 0 '值域：(0,2147483647)
        ' ClearQryData resets the query fields last, matching LoadQryFromDB in the load path.
        Call ClearQryData()
    End Sub
    '设置缺省值
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
    '改变状态
    Private Sub ChangeObjStatus()
        ' Only Loaded changes, to Changed. A New object stays New so that SaveToDB still inserts,
        ' and Deleted is left alone.
        Select Case lObjStatus
            Case SysObjStatusConstants.Status_New
                ' 新对象未存盘,修改或存盘状态不改变
            Case SysObjStatusConstants.Status_Changed
                ' 已变化,不改变
            Case SysObjStatusConstants.Status_Loaded
                lObjStatus = SysObjStatusConstants.Status_Changed
            Case SysObjStatusConstants.Status_Deleted
                ' 对象已删除,不能做任何改变
        End Select
    End Sub
End Class
