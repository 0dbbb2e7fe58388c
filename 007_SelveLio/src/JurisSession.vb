' Holds one JurisSession row in memory and moves it to and from the database with hand-built SQL.
' A status field ties the parts together. ClearData and CopyFromDB make the object Transient,
' LoadFromDB makes it Persistence, and any property setter that really changes a value turns
' Persistence into Dirty. SaveToDB then picks INSERT, UPDATE or no SQL from that status. A key of
' -1 means no row, and LoadFromDB, CopyFromDB and Delete fall back to the current key when called
' without one. SetService must have stored a connected service first, because every database call
' goes through G_objService.
Imports CalvoBex

    
Public Class JurisSession
    Inherits SysBaseCargo

#Region "类变量定义区"
    '对象状态
    Private lObjStatus As SysConst.SysObjStatusConstants
    '错误信息
    Private strErrorMsg As String

    ' ID主键
    Private lJurisSessionID As Integer

    ' 基本资料编号
    Private strCRMBaseNo As String

    ' 协议编号
    Private strCRMAgreementNo As String

    ' 项目编号
    Private strCRMProObjectNo As String

    ' 部门编号
    Private strSessionNo As String

    ' 建立时间
    Private dtMakingDate As DateTime

    ' 制单人编号
    Private strMakingPersonNo As String

#End Region

    ''' <summary>
    ''' A new object starts Transient with key -1 and empty fields, so saving it straight away would
    ''' insert a row.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

#Region "属性定义区"
    ' 服务组件
    ' 设置数据库操作组件
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' When the service is not connected, this returns False and leaves any earlier
        ' G_objService in place.
        If (objSvc.DB_IsConnect()) Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '对象状态变量
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '错误信息变量
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    ' ID主键
    Public Property JurisSessionID() As Integer
        Get
            JurisSessionID = lJurisSessionID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not touch the status. Changing the key on a
            ' Persistence object therefore causes no update, while on a Dirty object it redirects
            ' the next UPDATE to the new key.
            lJurisSessionID = Value
        End Set
    End Property

    ' 基本资料编号
    Public Property CRMBaseNo() As String
        Get
            CRMBaseNo = strCRMBaseNo
        End Get
        Set(ByVal Value As String)
            ' Only a real change calls ChangeObjStatus. Example: on a loaded object, assigning the
            ' same base number keeps Persistence and SaveToDB sends no SQL, while a new value
            ' makes the object Dirty and SaveToDB sends an UPDATE.
            If strCRMBaseNo <> Value Then
                strCRMBaseNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 协议编号
    Public Property CRMAgreementNo() As String
        Get
            CRMAgreementNo = strCRMAgreementNo
        End Get
        Set(ByVal Value As String)
            If strCRMAgreementNo <> Value Then
                strCRMAgreementNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 项目编号
    Public Property CRMProObjectNo() As String
        Get
            CRMProObjectNo = strCRMProObjectNo
        End Get
        Set(ByVal Value As String)
            If strCRMProObjectNo <> Value Then
                strCRMProObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 部门编号
    Public Property SessionNo() As String
        Get
            SessionNo = strSessionNo
        End Get
        Set(ByVal Value As String)
            If strSessionNo <> Value Then
                strSessionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 建立时间
    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            ' The date is compared the same way, so assigning Now() to a loaded object nearly
            ' always counts as a change.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 制单人编号
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "数据加载/保存/删除"
    '从数据库载入一条记录到数据成员
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error jumps to L1, which clears the object and appends the error text to
        ' ErrorMessage.
        On Error GoTo L1

        '检查键值
        If lKey < 0 Then
            lKey = lJurisSessionID
        End If
        ' With no argument and a cleared object the key is still -1, so the function returns its
        ' default False without a query and without setting ErrorMessage.
        If lKey < 0 Then
            Exit Function
        End If

        '加载记录
        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills the fields but leaves the status alone. The key and the
            ' Persistence status are set here only after it reports a row.
            If LoadDataFromDB(lKey) Then
                lJurisSessionID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysConst.SysObjStatusConstants.ObjPersistence

        Exit Function
L1:
        ' A failed load also wipes whatever the object held before, including a row it had loaded
        ' earlier.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    '从另外一个对象拷贝记录到数据成员
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '检查键值
        If lKey < 0 Then
            lKey = lJurisSessionID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        '判断是否可以不用访问数据库
        If lKey = lJurisSessionID And lObjStatus = SysConst.SysObjStatusConstants.ObjPersistence Then
            lJurisSessionID = -1
            lObjStatus = SysConst.SysObjStatusConstants.ObjTransient
            CopyFromDB = True
            Exit Function
        End If

        ' Otherwise the row is loaded first and then detached the same way. If the load fails,
        ' LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) Then
            lJurisSessionID = -1
            lObjStatus = SysConst.SysObjStatusConstants.ObjTransient
            CopyFromDB = True
        Else
            Exit Function
        End If
    End Function

    '保存数据库
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            ' Example: after ClearData the status is Transient and an INSERT runs. After
            ' LoadFromDB plus one changed property it is Dirty and an UPDATE keyed on
            ' lJurisSessionID runs. With nothing changed, no SQL is sent and the result is True.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.ObjTransient
                    Dim INSERTSQL As String
                    INSERTSQL = GetInsertSQL()

                    ' DB_GetInsertID returns the new row's key. Only a value above 0 counts as
                    ' success and makes the object Persistence.
                    lJurisSessionID = G_objService.DB_GetInsertID(INSERTSQL, False)
                    If lJurisSessionID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.ObjPersistence
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.ObjDirty
                    Dim UPDATESQL As String
                    UPDATESQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(UPDATESQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.ObjPersistence
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.ObjPersistence
                    SaveToDB = True
                ' Any other status, such as ObjDeleted, is refused.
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
        ' Unlike LoadFromDB, a failed save keeps the field values and the status, so a caller can
        ' read them or call SaveToDB again.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    '根据键值从数据库删除一条记录
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' 检查键值
        If lKey < 0 Then
            lKey = lJurisSessionID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        ' 检查联结
        If G_objService.DB_IsConnect() Then
            '删除当前记录
            Dim DELETESQL As String

            ' The key is an Integer, so it is concatenated without quotes.
            DELETESQL = "Delete From JurisSession Where JurisSessionID= " & lKey
            If G_objService.DB_ExecUpdateSQL(DELETESQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.ObjTransient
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

        ' After a successful delete the object is cleared, even when lKey named a row other than
        ' the one it held.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    '根据键值给数据成员赋值
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim ADOR As ADODB.Recordset

        LoadDataFromDB = False
        ' Reads by key. An empty result closes the recordset and returns False, which LoadFromDB
        ' treats as a failed load.
        ADOR = G_objService.DB_ExecSelectSQL("Select * From JurisSession Where JurisSessionID = " & lKey, False)
        If ADOR.EOF Then
            LoadDataFromDB = False
            ADOR.Close()
            Exit Function
        End If

        '初始化数据成员
        LoadDataFromDB = True

        ' ID主键
        lJurisSessionID = CInt(G_objService.SB_MyVal(ADOR.Fields("JurisSessionID").Value))
        ' 基本资料编号
        strCRMBaseNo = G_objService.SB_MyTrim(ADOR.Fields("CRMBaseNo").Value)
        ' 协议编号
        strCRMAgreementNo = G_objService.SB_MyTrim(ADOR.Fields("CRMAgreementNo").Value)
        ' 项目编号
        strCRMProObjectNo = G_objService.SB_MyTrim(ADOR.Fields("CRMProObjectNo").Value)
        ' 部门编号
        strSessionNo = G_objService.SB_MyTrim(ADOR.Fields("SessionNo").Value)
        ' 建立时间
        dtMakingDate = G_objService.DB_MyDate(ADOR.Fields("MakingDate").Value)
        ' 制单人编号
        strMakingPersonNo = G_objService.SB_MyTrim(ADOR.Fields("MakingPersonNo").Value)
        ' Each column goes through SB_MyVal, SB_MyTrim or DB_MyDate before it is stored. The
        ' recordset is closed on each exit path, including the error path at L0.
        ADOR.Close()

        Exit Function
L0:
        ' The recordset is still Nothing if the select itself raised the error, so it is tested
        ' before Close.
        If Not ADOR Is Nothing AndAlso ADOR.State = ADODB.ObjectStateEnum.adStateOpen Then ADOR.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Exit Function
    End Function

    '得到修改数据库的语句
    Friend Function GetUpdateSQL() As String
        Dim SQL As String
        ' Writes all six data columns back whichever one changed. The key in the WHERE clause
        ' alone decides which row is updated.
        SQL = "Update JurisSession Set "
        ' 基本资料编号
        SQL = SQL & "CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        ' 协议编号
        SQL = SQL & "CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        ' 项目编号
        SQL = SQL & "CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        ' 部门编号
        SQL = SQL & "SessionNo='" & G_objService.SB_FormatSQLString(strSessionNo) & "',"
        ' 建立时间
        SQL = SQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' 制单人编号
        SQL = SQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        ' Example: key 12 ends the statement with "Where JurisSessionID=12". MakingDate is written
        ' as text in the yyyy-MM-dd HH:mm:ss pattern on a 24-hour clock.
        SQL = SQL & " Where JurisSessionID=" & lJurisSessionID

        GetUpdateSQL = SQL
    End Function

    '得到新增的插入语句
    Friend Function GetInsertSQL() As String
        Dim SQL As String
        ' The column list and the value list must stay in the same order. The key column is left
        ' out, and SaveToDB takes the new key from DB_GetInsertID.
        SQL = "Insert Into JurisSession ("

        SQL = SQL & "CRMBaseNo,"
        SQL = SQL & "CRMAgreementNo,"
        SQL = SQL & "CRMProObjectNo,"
        SQL = SQL & "SessionNo,"
        SQL = SQL & "MakingDate,"
        SQL = SQL & "MakingPersonNo"
        SQL = SQL & ") Values("

        ' 基本资料编号
        SQL = SQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        ' 协议编号
        SQL = SQL & "'" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        ' 项目编号
        SQL = SQL & "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        ' 部门编号
        SQL = SQL & "'" & G_objService.SB_FormatSQLString(strSessionNo) & "',"
        ' 建立时间
        SQL = SQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' 制单人编号
        SQL = SQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        SQL = SQL & ")"

        GetInsertSQL = SQL
    End Function

    '初始化数据成员
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets to a new unsaved object. Transient makes the next save insert, key -1 makes
        ' key-less LoadFromDB and Delete refuse to run, and 1900-01-01 serves as the empty date.
        lObjStatus = SysConst.SysObjStatusConstants.ObjTransient
        lJurisSessionID = -1
        strCRMBaseNo = ""
        strCRMAgreementNo = ""
        strCRMProObjectNo = ""
        strSessionNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
    End Sub

    ' 初始化成缺省的新纪录
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ' 改变对象状态
    Private Sub ChangeObjStatus()
        ' Only a saved, unchanged object moves, and it moves to Dirty. A Transient object stays
        ' Transient so it is still inserted, and Dirty or Deleted objects are left as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.ObjTransient
            Case SysConst.SysObjStatusConstants.ObjDirty
            Case SysConst.SysObjStatusConstants.ObjPersistence
                lObjStatus = SysConst.SysObjStatusConstants.ObjDirty
            Case SysConst.SysObjStatusConstants.ObjDeleted
        End Select
    End Sub
#End Region

End Class
