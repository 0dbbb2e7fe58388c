' Maps one SysPreviligeDetail table row onto an object and keeps the two in step through a small
' status machine. Setting a tracked property moves a Loaded object to Changed through
' ChangeObjStatus. SaveToDB then issues an INSERT for New, an UPDATE for Changed, or nothing for
' Loaded, and ends in Loaded on success. LoadFromDB fills the fields through LoadDataFromDB,
' CopyFromDB turns a row into an unsaved New copy, and Delete removes a row and resets the object.
' Every database call reads the inherited G_objService, so SetService must succeed first.
Imports CalvoBex.SysConst
Imports ADODB
Imports System.Math

Partial Public Class SysPreviligeDetail
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Chooses the SaveToDB branch. It starts as New from the constructor, becomes Loaded after a
    ''' load or a successful save, and becomes Changed when a tracked property is set while Loaded.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    '**************记录错误信息***********************
    Private strErrorMsg As String

    Public Sub New()
        ' Runs ClearData, so a new object has key -1 and status New, and a SaveToDB at this point
        ' would insert a row.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Keeps the service only when it reports a live connection. On False the previous G_objService
    ''' stays in place, and every load, save and delete reads that field.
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
            ' Lets a caller force a state with no check of the transition, for example Changed so
            ' that SaveToDB issues an UPDATE without any property edit.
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

    '*************SysPreviligeDetail字段声明*************
    Private lPrvDetailID As Integer  '值域：(0,2147483647)
    ''' <summary>
    ''' ClearData sets this to -1, below the noted range, to mark it as not yet given.
    ''' </summary>
    Private lPreviligeID As Integer  '值域：(0,2147483647)
    Private lPrvItemIndex As Integer  '值域：(0,2147483647)
    Private lOperatorType As Integer  '值域：(0,2147483647)
    Private lValueType As Integer  '值域：(0,2147483647)
    Private strMyValue As String  '值域：(0, 30)
    Private lRelationType As Integer  '值域：(0,2147483647)
    Private lDBFieldIndex As Integer  '值域：(0,2147483647)
    Private lFormListIndex As Integer  '值域：(0,2147483647)
    '*************属性和接口声明************************
    Public Property PrvDetailID() As Integer
        Get
            PrvDetailID = lPrvDetailID
        End Get
        Set(ByVal Index As Integer)
            ' Unlike the other setters this does not call ChangeObjStatus, so altering only the
            ' key leaves the status as is. GetUpdateSQL and Delete still use this value in their
            ' WHERE clause.
            lPrvDetailID = Index
        End Set
    End Property
    Public Property PreviligeID() As Integer
        Get
            PreviligeID = lPreviligeID
        End Get
        Set(ByVal Index As Integer)
            ' The equality guard keeps a repeated assignment of the same value from moving a
            ' Loaded object to Changed. The other tracked setters below follow the same pattern.
            If lPreviligeID <> Index Then
                lPreviligeID = Index
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrvItemIndex() As Integer
        Get
            PrvItemIndex = lPrvItemIndex
        End Get
        Set(ByVal Index As Integer)
            If lPrvItemIndex <> Index Then
                lPrvItemIndex = Index
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OperatorType() As Integer
        Get
            OperatorType = lOperatorType
        End Get
        Set(ByVal Index As Integer)
            If lOperatorType <> Index Then
                lOperatorType = Index
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueType() As Integer
        Get
            ValueType = lValueType
        End Get
        Set(ByVal Index As Integer)
            If lValueType <> Index Then
                lValueType = Index
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MyValue() As String
        Get
            MyValue = strMyValue
        End Get
        Set(ByVal Index As String)
            ' Example: on a Loaded object, setting MyValue from "a" to "b" makes it Changed, while
            ' setting "b" a second time does nothing.
            If strMyValue <> Index Then
                strMyValue = Index
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RelationType() As Integer
        Get
            RelationType = lRelationType
        End Get
        Set(ByVal Index As Integer)
            If lRelationType <> Index Then
                lRelationType = Index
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

    '========系统接口===================================
    Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim bTemp As Boolean
        ' A negative lKey, including the default -1, means use the object's own key. If that is
        ' also negative, as after ClearData, the call returns False with no change to state or
        ' message.
        If lKey < 0 Then lKey = lPrvDetailID '没有输入编号
        If lKey < 0 Then Return False  '没有编号,则返回
        LoadFromDB = False '初始化为失败
        If G_objService.DB_IsConnect Then '数据库联结OK
            bTemp = LoadDataFromDB(lKey)
            ' LoadDataFromDB returns False on an empty result without setting a message, so the
            ' handler appends only ErrorToString() to whatever strErrorMsg already held.
            If bTemp = False Then GoTo ErrorHandler  '载入失败
            lPrvDetailID = lKey  '关联
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler   '没有数据库联结
        End If
        ' Reached only on success. Setting Loaded after the fields are filled means a following
        ' SaveToDB finds nothing to write.
        lObjStatus = SysObjStatusConstants.Status_Loaded
        Exit Function
ErrorHandler:
        ' Any failure wipes the fields through ClearData, so a failed load leaves a blank New
        ' object with key -1 instead of the previous data.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPrvDetailID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lPrvDetailID And lObjStatus = SysObjStatusConstants.Status_Loaded Then  '属于当前记录
            ' Key -1 and status New send the next SaveToDB down the INSERT branch, which creates a
            ' second row and gives the object a new key.
            lPrvDetailID = -1
            lObjStatus = SysObjStatusConstants.Status_New
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lPrvDetailID = -1 '将编号清空,用于粘贴入库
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
            ' Deleted and any other status fall through to Case Else and fail.
            Select Case lObjStatus
                '======新记录,未入库New=================================
                Case SysObjStatusConstants.Status_New
                    strTemp = GetInsertSQL() '获得新增SQL
                    ' GetInsertSQL leaves the key column out, so the key comes back from
                    ' DB_GetInsertID. A result of 0 or below is treated as a failed insert, and
                    ' the status stays New.
                    lPrvDetailID = G_objService.DB_GetInsertID(strTemp, False) '新增SQL
                    If lPrvDetailID > 0 Then
                        lObjStatus = SysObjStatusConstants.Status_Loaded '状态设置:已载入Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                    '======需要刷新的内容修改Changed========================
                Case SysObjStatusConstants.Status_Changed
                    strTemp = GetUpdateSQL() '获得更新SQL
                    ' On failure the status stays Changed, so calling SaveToDB again retries the
                    ' same UPDATE.
                    If G_objService.DB_ExecUpdateSQL(strTemp, False) Then '更新SQL
                        lObjStatus = SysObjStatusConstants.Status_Loaded '状态设置:已载入Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.Status_Loaded
                    ' A Loaded object has no pending edits, so success is reported without
                    ' touching the database.
                    SaveToDB = True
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
        ' Any key can be targeted. An explicit lKey other than this object's own still ends with
        ' ClearData wiping the current fields.
        If lKey < 0 Then lKey = lPrvDetailID '没有输入编号
        If lKey < 0 Then '没有编号,则返回
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False  '初始化为失败
        If G_objService.DB_IsConnect Then    '数据库联结OK
            strTemp = "Delete From SysPreviligeDetail Where PrvDetailID= " & lKey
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
        ' After a successful delete the object is reset to key -1 and status New, so a following
        ' SaveToDB would insert the default values as a new row. The failure paths skip this and
        ' keep the fields.
        ClearData()
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandler
        Dim adoTemp As ADODB.Recordset
        ' The Integer key is joined into the query text, and only the first returned row, if any,
        ' is read.
        adoTemp = G_objService.DB_ExecSelectSQL("Select * From SysPreviligeDetail Where PrvDetailID = " & lKey, False)      '打开表
        If adoTemp.EOF Then
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column is read by name, numbers through SB_MyVal and the string through SB_MyTrim.
        ' LoadFromDB then sets the key again from lKey.
        lPrvDetailID = G_objService.SB_MyVal(adoTemp("PrvDetailID").Value)
        lPreviligeID = G_objService.SB_MyVal(adoTemp("PreviligeID").Value)
        lPrvItemIndex = G_objService.SB_MyVal(adoTemp("PrvItemIndex").Value)
        lOperatorType = G_objService.SB_MyVal(adoTemp("OperatorType").Value)
        lValueType = G_objService.SB_MyVal(adoTemp("ValueType").Value)
        strMyValue = G_objService.SB_MyTrim(adoTemp("MyValue").Value)
        lRelationType = G_objService.SB_MyVal(adoTemp("RelationType").Value)
        lDBFieldIndex = G_objService.SB_MyVal(adoTemp("DBFieldIndex").Value)
        lFormListIndex = G_objService.SB_MyVal(adoTemp("FormListIndex").Value)
        ' Extra query columns are read from the same recordset after the table fields. An error
        ' raised there also makes the load fail through the handler.
        Call LoadQryFromDB(adoTemp)
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    '获得当前语句  用于存盘
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SysPreviligeDetail Set "
        ' Numbers are joined in unquoted. Only MyValue is quoted, and it is passed through
        ' SB_FormatSQLString first.
        strSQL = strSQL & "PreviligeID=" & lPreviligeID & ","
        strSQL = strSQL & "PrvItemIndex=" & lPrvItemIndex & ","
        strSQL = strSQL & "OperatorType=" & lOperatorType & ","
        strSQL = strSQL & "ValueType=" & lValueType & ","
        strSQL = strSQL & "MyValue='" & G_objService.SB_FormatSQLString(strMyValue) & "',"
        strSQL = strSQL & "RelationType=" & lRelationType & ","
        strSQL = strSQL & "DBFieldIndex=" & lDBFieldIndex & ","
        ' The text from GetQryUpdateSQL sits between the DBFieldIndex and FormListIndex
        ' assignments, so it must be empty or end with a comma for the statement to stay valid.
        strSQL = strSQL & GetQryUpdateSQL()
        strSQL = strSQL & "FormListIndex=" & lFormListIndex & ""
        ' The WHERE clause uses the in-memory key, so an object whose key was altered through
        ' PrvDetailID updates that other row.
        strSQL = strSQL & " Where PrvDetailID=" & lPrvDetailID
        GetUpdateSQL = strSQL
    End Function
    '获得插入语句  用于存盘
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SysPreviligeDetail ("
        strSQL = strSQL & "PreviligeID,"
        strSQL = strSQL & "PrvItemIndex,"
        strSQL = strSQL & "OperatorType,"
        strSQL = strSQL & "ValueType,"
        strSQL = strSQL & "MyValue,"
        strSQL = strSQL & "RelationType,"
        strSQL = strSQL & "DBFieldIndex,"
        ' These three columns take their values from GetQryInsertValues at the matching position.
        ' That text must therefore give three values in this order, each followed by a comma.
        strSQL = strSQL & "OrderIdx,BracketLeft,BracketRight,"
        strSQL = strSQL & "FormListIndex"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPreviligeID & ","
        strSQL = strSQL & lPrvItemIndex & ","
        strSQL = strSQL & lOperatorType & ","
        strSQL = strSQL & lValueType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMyValue) & "',"
        strSQL = strSQL & lRelationType & ","
        strSQL = strSQL & lDBFieldIndex & ","
        strSQL = strSQL & GetQryInsertValues()
        strSQL = strSQL & lFormListIndex & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '==========内部调用接口=============================
    '置缺省值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '======状态标志=====================================
        lObjStatus = SysObjStatusConstants.Status_New
        ' Key and PreviligeID use -1 as the unset marker, which the lKey < 0 checks in LoadFromDB,
        ' CopyFromDB and Delete detect. The remaining fields reset to 0 or an empty string.
        lPrvDetailID = -1  '值域：(0,2147483647)，不空
        lPreviligeID = -1  '值域：(0,2147483647)，不空
        lPrvItemIndex = 0 '值域：(0,2147483647)
        lOperatorType = 0 '值域：(0,2147483647)
        lValueType = 0 '值域：(0,2147483647)
        strMyValue = "" '值域：(0, 30)
        lRelationType = 0 '值域：(0,2147483647)
        lDBFieldIndex = 0 '值域：(0,2147483647)
        lFormListIndex = 0 '值域：(0,2147483647)
        ' Query fields are reset last through ClearQryData, mirroring LoadQryFromDB in the load
        ' path.
        Call ClearQryData()
    End Sub
    '设置缺省值
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
    '改变状态
    Private Sub ChangeObjStatus()
        ' Only Loaded moves, to Changed. A New object stays New so that SaveToDB still inserts all
        ' current values, and Changed or Deleted are left as they are.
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
