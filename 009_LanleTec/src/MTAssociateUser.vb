''' <summary>
''' Keeps one row of the MTAssociateUser table in memory, linking an employee number to two openid
''' values, with a status flag that steers SaveToDB. Data setters call ChangeObjStatus only when a
''' value really changes, which moves Saved to EditStatus. SaveToDB then runs the INSERT from
''' GetInsertSQL for New, the UPDATE from GetUpdateSQL for EditStatus, or nothing for Saved.
''' LoadFromDB reads a row through LoadDataFromDB and marks it Saved, and CopyFromDB and ClearData
''' return the object to New with ID -1. Every query goes through G_objService, which SetService
''' replaces only when the given server is connected.
''' </summary>
Public Class MTAssociateUser
    Inherits CalvoBex.SysBaseCargo


    '-- 基本属性 --
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants      ' 对象状态,0-新增,1-保存态,2-编辑态,3-删除态
    ''' <summary>
    ''' The ErrorMessage setter can overwrite this, for example to empty it before a call. Without
    ''' that, failing paths keep appending ErrorToString text to whatever is already here.
    ''' </summary>
    Private strErrorMsg As String                               ' 错误消息

    ''' <summary>
    ''' The row key, where -1 means not yet stored; ClearData and CopyFromDB put that value back.
    ''' Its setter skips ChangeObjStatus, so changing only the key leaves a Saved object Saved.
    ''' </summary>
    Private lAssociateUserID As Integer
    Private strObectNo As String
    Private strEmployeeNo As String                             ' 员工编号
    Private strWXPublicOpenID As String                         ' 微信公众号接口中openid
    Private strWXProgramOpenID As String                        ' 微信小程序接口中openid
    Private strMakingPersonNo As String                         ' 制单人
    Private dtMakingDate As Date                                ' 制单时间
    Private strLastPersonNo As String                           ' 最后修改人
    Private dtLastDate As Date                                  ' 最后修改时间

    Public Sub New()
        ' Every new instance starts through ClearData as New with ID -1, so a first SaveToDB
        ' inserts.
        Call SetDefaultNew()
    End Sub


    '-- 结构定义 --

    '-- 属性操作 --
    '-- 设置服务器 --
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' If the server is not connected, G_objService keeps its earlier value and False is
        ' returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    '-- 对象状态 --
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' A direct assignment bypasses ChangeObjStatus. Saved suppresses the next write, and
            ' EditStatus forces an UPDATE on the current ID.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    '-- 错误消息 --
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    Public Property AssociateUserID() As Integer
        Get
            Return lAssociateUserID
        End Get
        Set(ByVal Value As Integer)
            lAssociateUserID = Value
        End Set
    End Property

    Public Property ObectNo() As String
        Get
            Return strObectNo
        End Get
        Set(ByVal Value As String)
            ' Returning early on an equal value, including Nothing against "" under VB string
            ' equality, keeps a loaded, unchanged object Saved so SaveToDB writes nothing.
            If strObectNo = Value Then Exit Property
            strObectNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '-- 员工编号 --
    Public Property EmployeeNo() As String
        Get
            Return strEmployeeNo
        End Get
        Set(ByVal Value As String)
            If strEmployeeNo = Value Then Exit Property
            strEmployeeNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '-- 微信公众号接口中openid --
    Public Property WXPublicOpenID() As String
        Get
            Return strWXPublicOpenID
        End Get
        Set(ByVal Value As String)
            If strWXPublicOpenID = Value Then Exit Property
            strWXPublicOpenID = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '-- 微信小程序接口中openid --
    Public Property WXProgramOpenID() As String
        Get
            Return strWXProgramOpenID
        End Get
        Set(ByVal Value As String)
            If strWXProgramOpenID = Value Then Exit Property
            strWXProgramOpenID = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '-- 制单人 --
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '-- 制单时间 --
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '-- 最后修改人 --
    Public Property LastPersonNo() As String
        Get
            Return strLastPersonNo
        End Get
        Set(ByVal Value As String)
            If strLastPersonNo = Value Then Exit Property
            strLastPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    '-- 最后修改时间 --
    Public Property LastDate() As Date
        Get
            Return dtLastDate
        End Get
        Set(ByVal Value As Date)
            If dtLastDate = Value Then Exit Property
            dtLastDate = Value
            Call ChangeObjStatus()
        End Set
    End Property


    '****************************************************************************
    '功能：从数据库载入数据
    '参数：lKey－系统编号
    '     <缺省> －以lCode装载数据
    '返回：成功true/失败false
    '****************************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A negative argument, including the default -1, falls back to the current ID. When that
        ' is negative too, False is returned without any query and without a message.
        If lKey < 0 Then lKey = lAssociateUserID
        If lKey < 0 Then Return False
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' Any miss or read error goes to L1, and ClearData there leaves the object New with ID
            ' -1 instead of with partly loaded values.
            If LoadDataFromDB(lKey) Then
                lAssociateUserID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only after a successful read: the object is Saved until a setter changes a
        ' field.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
        Exit Function

L1:     '表示出现错误或没有找到
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '****************************************************************************
    '功能：拷贝数据
    '参数：lKey－系统编号
    '     <缺省> －以lCode装载数据
    '返回：成功true/失败false
    '****************************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRtn As Boolean

        If lKey < 0 Then lKey = lAssociateUserID
        If lKey < 0 Then Return False
        ' If this record is already loaded and unchanged, it is not read again. As on the reload
        ' path, the ID drops to -1 and the status becomes New, so the next save adds a duplicate
        ' row.
        If lKey = lAssociateUserID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved Then
            lAssociateUserID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
            Return True
        Else
            ' When LoadFromDB fails, its L1 path has already cleared the object, so False comes
            ' back with the object reset.
            bRtn = LoadFromDB(lKey)
            If bRtn Then
                lAssociateUserID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
                Return True
            Else
                Return bRtn
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        SaveToDB = False
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
                    '--新增状态--
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID's result becomes the key. A value of zero or below counts as
                    ' failure, and that value stays in the ID field.
                    lAssociateUserID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAssociateUserID > 0 Then
                        '--执行新增数据--
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
                        '--保存对象-状态为以保存--
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_EditStatus
                    '--编辑状态--
                    strSQL = GetUpdateSQL()
                    ' Success depends only on DB_ExecUpdateSQL's result. On True the status
                    ' returns to Saved, so a repeated SaveToDB without changes runs no SQL.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        '--执行编辑语句--
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
                    '--保存态--
                    SaveToDB = True
                ' Deleted, or any other status set through ObjStatus, reports an error here
                ' without running SQL.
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
        SaveToDB = False
    End Function


    '****************************************************************************
    '使用lCode从数据库中删除数据
    '****************************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        ' A negative key falls back to the current ID. If both are negative the call stops with a
        ' prompt message and never reaches the database.
        If lKey < 0 Then lKey = lAssociateUserID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        ' Unlike MTAccountingRate.Delete, no row is read first. The DELETE runs for any
        ' non-negative key, and DB_ExecUpdateSQL's result alone decides what is returned.
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From MTAssociateUser" & " Where AssociateUserID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After the DELETE the object goes back to New, and ClearData below resets every
                ' field so the instance can be reused for a new record.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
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

        ' Reached only on success; a failed DELETE leaves the fields and ID as they were.
        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        Dim strSQL As String

        ' The Integer key is joined into the text, so only a number can appear in the Where
        ' clause.
        strSQL = "Select * From MTAssociateUser Where AssociateUserID = " & lKey
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' With no row, False is returned and the fields keep their previous values; LoadFromDB's
        ' error path then clears them.
        If rs.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True

        ' Unlike MTAccountingRate, the key column is read back from the row, and LoadFromDB
        ' afterwards sets the ID to the requested key again. Each value passes through SB_MyVal,
        ' SB_MyTrim or DB_MyDate from the service.
        lAssociateUserID = G_objService.SB_MyVal(rs.Fields("AssociateUserID").Value)
        strObectNo = G_objService.SB_MyTrim(rs.Fields("ObectNo").Value)
        strEmployeeNo = G_objService.SB_MyTrim(rs.Fields("EmployeeNo").Value)
        strWXPublicOpenID = G_objService.SB_MyTrim(rs.Fields("WXPublicOpenID").Value)
        strWXProgramOpenID = G_objService.SB_MyTrim(rs.Fields("WXProgramOpenID").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strLastPersonNo = G_objService.SB_MyTrim(rs.Fields("LastPersonNo").Value)
        dtLastDate = G_objService.DB_MyDate(rs.Fields("LastDate").Value)

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Produces an UPDATE that writes all eight data columns and is keyed on lAssociateUserID.
    ''' Strings go through SB_FormatSQLString inside single quotes and dates become yyyy-MM-dd
    ''' HH:mm:ss text, so an ID of 5 ends the statement with " Where AssociateUserID=5".
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MTAssociateUser Set "
        strSQL = strSQL & "ObectNo='" & G_objService.SB_FormatSQLString(strObectNo) & "',"
        strSQL = strSQL & "EmployeeNo='" & G_objService.SB_FormatSQLString(strEmployeeNo) & "',"
        strSQL = strSQL & "WXPublicOpenID='" & G_objService.SB_FormatSQLString(strWXPublicOpenID) & "',"
        strSQL = strSQL & "WXProgramOpenID='" & G_objService.SB_FormatSQLString(strWXProgramOpenID) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LastPersonNo='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & " Where AssociateUserID=" & lAssociateUserID

        GetUpdateSQL = strSQL
    End Function


    ''' <summary>
    ''' Lists eight columns and then eight values in matching order, so a new column needs an entry
    ''' in both lists. The key is not written and comes back through DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTAssociateUser ("
        strSQL = strSQL & "ObectNo,"
        strSQL = strSQL & "EmployeeNo,"
        strSQL = strSQL & "WXPublicOpenID,"
        strSQL = strSQL & "WXProgramOpenID,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LastPersonNo,"
        strSQL = strSQL & "LastDate"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmployeeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWXPublicOpenID) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWXProgramOpenID) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '****************************************************************************
    '功能：清除数据
    '****************************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the object to New with ID -1, empty strings and 1900-01-01 dates, so the next
        ' SaveToDB inserts. strErrorMsg is not touched.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
        lAssociateUserID = -1
        strObectNo = ""
        strEmployeeNo = ""
        strWXPublicOpenID = ""
        strWXProgramOpenID = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strLastPersonNo = ""
        dtLastDate = CDate("1900-01-01")

    End Sub

    '****************************************************************************
    '功能：初始化,当建立Object的时候执行
    '****************************************************************************
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub


    '****************************************************************************
    '功能：改变对象状态
    '****************************************************************************
    Private Sub ChangeObjStatus()
        ' Only Saved changes, and it becomes EditStatus. New remains New so an unsaved object
        ' still inserts, and Deleted is left unchanged.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_New
                '新增状态不受任何影响
                '不需要任何操作
            Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_EditStatus
                '编辑态也不受任何影响
                '不需要任何操作
            Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Saved
                '保存态
                '改变到编辑状态
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_EditStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.cObjStatus_Deleted
                '删除状态
                Return
        End Select
    End Sub

End Class
