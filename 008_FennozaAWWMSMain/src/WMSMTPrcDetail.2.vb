''' <summary>
''' Holds one WMSMTPrcDetail row in memory and tracks its state so that SaveToDB knows whether to
''' insert, update or do nothing. Call SetService first, because every database method goes through
''' G_objService. LoadFromDB reads a row by key through LoadDataFromDB and marks the object
''' enuReadFromDB. Each property setter except the key's calls ChangeObjStatus when its value really
''' changes, which turns enuReadFromDB into enuEdited. SaveToDB then builds its SQL text from the
''' current field values with GetInsertSQL or GetUpdateSQL, and Delete and failed loads reset the
''' fields through ClearData.
''' </summary>
Public Class WMSMTPrcDetail
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Decides what SaveToDB does: enuNew inserts, enuEdited updates, enuReadFromDB does nothing,
    ''' and any other value is an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.enuNew
    ''' <summary>
    ''' Each failure appends to this text and nothing here empties it, so it can hold messages from
    ''' more than one failed call.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' The primary key; ClearData sets it to -1, which the key-taking methods treat as "no row".
    ''' </summary>
    Private lWMSPrcDetailID As Integer
    Private lWMSProcessID As Integer
    Private lPrcInnerType As Integer
    Private lPrcDetailType As Integer
    Private strSubCargoNo As String
    Private strSubPackageID As String
    Private cSubCargoQty As Decimal
    Private strPrcDetailNote As String

    ''' <summary>
    ''' Starts every instance with the ClearData defaults, so a new object is enuNew with key -1 and
    ''' saving it inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is kept only if it reports an open connection; otherwise the call returns False
    ''' and any service stored earlier is left as it was.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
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
            ' Setting the status directly bypasses ChangeObjStatus, so a caller can force an
            ' insert or update on the next save.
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

    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing the key alone
    ''' does not mark the object for an update.
    ''' </summary>
    Public Property WMSPrcDetailID() As Integer
        Get
            Return lWMSPrcDetailID
        End Get
        Set(ByVal Value As Integer)
            lWMSPrcDetailID = Value
        End Set
    End Property


    Public Property WMSProcessID() As Integer
        Get
            Return lWMSProcessID
        End Get
        Set(ByVal Value As Integer)
            ' The comparison guards against spurious edits: with status enuReadFromDB, setting 5
            ' to 7 marks the object enuEdited, while setting 5 to 5 leaves it unchanged.
            If lWMSProcessID <> Value Then
                lWMSProcessID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrcInnerType() As Integer
        Get
            Return lPrcInnerType
        End Get
        Set(ByVal Value As Integer)
            If lPrcInnerType <> Value Then
                lPrcInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrcDetailType() As Integer
        Get
            Return lPrcDetailType
        End Get
        Set(ByVal Value As Integer)
            If lPrcDetailType <> Value Then
                lPrcDetailType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubCargoNo() As String
        Get
            Return strSubCargoNo
        End Get
        Set(ByVal Value As String)
            ' In VB, string <> treats Nothing and "" as equal, so replacing one with the other
            ' does not mark the object edited.
            If strSubCargoNo <> Value Then
                strSubCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubPackageID() As String
        Get
            Return strSubPackageID
        End Get
        Set(ByVal Value As String)
            If strSubPackageID <> Value Then
                strSubPackageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubCargoQty() As Decimal
        Get
            Return cSubCargoQty
        End Get
        Set(ByVal Value As Decimal)
            If cSubCargoQty <> Value Then
                cSubCargoQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PrcDetailNote() As String
        Get
            Return strPrcDetailNote
        End Get
        Set(ByVal Value As String)
            If strPrcDetailNote <> Value Then
                strPrcDetailNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '-----------------------------------------------------------------
    ' 功能描述:
    '   指定主键的情况下,把数据从数据库中读取到类的成员中
    ' 参数描述:
    '   lKey   输入参数,要读取数据的主键值
    ' 返回值
    '   如果成功加载数据则为True,否则为False
    '-----------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandle
        ' A missing or negative argument falls back to the current key, so a loaded object can be
        ' reloaded with no argument.
        If lKey < 0 Then
            lKey = lWMSPrcDetailID
        End If
        ' After ClearData the key is -1, so this returns False at once without setting an error
        ' message.
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            If Not LoadDataFromDB(lKey) Then
                GoTo ErrHandle
            End If
            ' The key is stored only after the row has been read, so a failed read never leaves
            ' the object holding a key it could not load.
            lWMSPrcDetailID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        ' Only a successful read reaches this line, so later setter changes start from a clean
        ' enuReadFromDB state.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuReadFromDB
        Exit Function
ErrHandle:
        ' Any failure, including a key with no row, wipes the fields and resets the status to
        ' enuNew, so stale values never remain.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '-----------------------------------------------------------------
    ' 功能描述:
    '   指定主键的情况下,把数据库的数据复制到类的成员中,与LoadFromDB的
    '   区别是,如果原来的状态中数据已经是所求主键值,可以不再执行
    '   读数据库的过程,提高系统的操作效率
    ' 参数描述:
    '   lKey  输入参数,要复制数据的主键值
    ' 返回值:
    '   如果成功复制则返回True
    '-----------------------------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Unlike LoadFromDB, the outcome leaves the row's data in memory but detached from its
        ' key, so the next SaveToDB inserts a duplicate.
        If lKey < 0 Then
            lKey = lWMSPrcDetailID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lWMSPrcDetailID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuReadFromDB Then
            lWMSPrcDetailID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lWMSPrcDetailID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '-----------------------------------------------------------------
    ' 功能描述:
    '   将类中数据更新到数据库中
    ' 参数描述:
    '   无
    ' 返回值:
    '   如果成功保存则为True,否则为False
    '-----------------------------------------------------------------
    Public Function SaveToDB() As Boolean
        Dim strSql As String
        On Error GoTo ErrHandle

        If G_objService.DB_IsConnect = True Then
            ' A successful insert or update both end in enuReadFromDB, so a second SaveToDB with
            ' no edits in between does nothing.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.enuNew
                    strSql = GetInsertSQL()
                    ' The key returned by the insert becomes this object's key. A value of 0 or
                    ' less is treated as failure and the status stays enuNew.
                    lWMSPrcDetailID = G_objService.DB_GetInsertID(strSql, False)
                    If lWMSPrcDetailID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuReadFromDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.enuEdited
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuReadFromDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandle
                    End If
                ' An unchanged object counts as saved without touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.enuReadFromDB
                    SaveToDB = True
                ' Any other status, for example enuDeleted, falls here and fails with an error
                ' message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        Exit Function
ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '-----------------------------------------------------------------
    ' 功能描述:
    '   指定主键的情况下,删除数据库的数据项
    ' 参数描述:
    '   lKey  输入参数,要删除的数据的主键号
    ' 返回值:
    '   如果删除数据则为True,否则为False
    '-----------------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSql As String

        On Error GoTo ErrHandle

        ' As in LoadFromDB, a missing argument falls back to the current key, and with no key at
        ' all the call fails before touching the database.
        If lKey < 0 Then
            lKey = lWMSPrcDetailID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer, so it can be joined straight into the SQL text without
            ' quoting.
            strSql = "Delete From WMSMTPrcDetail Where WMSPrcDetailID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If

        ' A successful delete clears the fields and sets the key to -1, so this object no longer
        ' refers to the removed row.
        Call ClearData()
        Exit Function
ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '-----------------------------------------------------------------
    ' 从数据库中读取数据，如正常获取则返回True其他情况返回False
    '-----------------------------------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrHandle
        Dim rec As ADODB.Recordset
        ' Only this method reads the database. LoadFromDB relies on it returning False both when
        ' no row matches and when an error occurs.
        rec = G_objService.DB_ExecSelectSQL("Select * From WMSMTPrcDetail Where WMSPrcDetailID = " & lKey, False)
        ' An empty result returns False without an error message, and LoadFromDB then treats it as
        ' a failed load.
        If rec.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True

            ' The service helpers convert each field value before it is stored; numeric columns
            ' pass through SB_MyVal and text columns through SB_MyTrim.
            lWMSProcessID = G_objService.SB_MyVal(rec.Fields("WMSProcessID").Value)
            lPrcInnerType = G_objService.SB_MyVal(rec.Fields("PrcInnerType").Value)
            lPrcDetailType = G_objService.SB_MyVal(rec.Fields("PrcDetailType").Value)
            strSubCargoNo = G_objService.SB_MyTrim(rec.Fields("SubCargoNo").Value)
            strSubPackageID = G_objService.SB_MyTrim(rec.Fields("SubPackageID").Value)
            cSubCargoQty = G_objService.SB_MyVal(rec.Fields("SubCargoQty").Value)
            strPrcDetailNote = G_objService.SB_MyTrim(rec.Fields("PrcDetailNote").Value)
        End If
        rec.Close()
        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed here only if it was created and is still open, since the error
        ' may happen before or after it is opened.
        If Not rec Is Nothing Then
            If rec.State <> ADODB.ObjectStateEnum.adStateClosed Then rec.Close()
        End If
    End Function

    ''' <summary>
    ''' Writes every column, not only the changed ones, and addresses the row by lWMSPrcDetailID, so
    ''' the object must hold the row's key when saved as enuEdited.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql As String

        strSql = "Update WMSMTPrcDetail Set "
        strSql = strSql & "WMSProcessID=" & lWMSProcessID & ","
        strSql = strSql & "PrcInnerType=" & lPrcInnerType & ","
        strSql = strSql & "PrcDetailType=" & lPrcDetailType & ","
        ' Text values pass through SB_FormatSQLString before being wrapped in single quotes;
        ' numbers are joined in as they are.
        strSql = strSql & "SubCargoNo='" & G_objService.SB_FormatSQLString(strSubCargoNo) & "',"
        strSql = strSql & "SubPackageID='" & G_objService.SB_FormatSQLString(strSubPackageID) & "',"
        strSql = strSql & "SubCargoQty=" & cSubCargoQty & ","
        strSql = strSql & "PrcDetailNote='" & G_objService.SB_FormatSQLString(strPrcDetailNote) & "'"
        strSql = strSql & " Where WMSPrcDetailID=" & lWMSPrcDetailID

        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' Leaves WMSPrcDetailID out of the column list, so the database supplies the key, which
    ''' SaveToDB reads back through DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql As String

        strSql = "Insert Into WMSMTPrcDetail ("
        strSql = strSql & "WMSProcessID,"
        strSql = strSql & "PrcInnerType,"
        strSql = strSql & "PrcDetailType,"
        strSql = strSql & "SubCargoNo,"
        strSql = strSql & "SubPackageID,"
        strSql = strSql & "SubCargoQty,"
        strSql = strSql & "PrcDetailNote"
        strSql = strSql & ") Values("
        strSql = strSql & lWMSProcessID & ","
        strSql = strSql & lPrcInnerType & ","
        strSql = strSql & lPrcDetailType & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSubCargoNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSubPackageID) & "',"
        strSql = strSql & cSubCargoQty & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPrcDetailNote) & "'"
        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

    '-----------------------------------------------------------------
    ' 功能描述:
    '   把类中的数据清掉
    ' 参数描述:
    '   bCopy  是否复制操作
    '-----------------------------------------------------------------
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resetting the status together with the data is what makes a cleared object save as a new
        ' row.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNew
        lWMSPrcDetailID = -1

        ' The default for WMSProcessID is -1, while the two type codes and the quantity default to
        ' 0.
        lWMSProcessID = -1
        lPrcInnerType = 0
        lPrcDetailType = 0
        strSubCargoNo = ""
        strSubPackageID = ""
        cSubCargoQty = 0
        strPrcDetailNote = ""

    End Sub

    '-----------------------------------------------------------------
    ' 功能描述:
    '   把类中的数据设为默认值
    ' 参数描述:
    '   无
    ' 返回值
    '   无
    '-----------------------------------------------------------------
    Private Sub SetDefaultNew()

        ' Defaults are set through ClearData, so the constructor and a reset always produce the
        ' same starting state.
        ClearData(False)

    End Sub

    '-----------------------------------------------------------------
    ' 修改对象的状态
    '   当对象为新建时一般不做处理,当已从表中读取时转换成已修改状态,
    '   当处于已修改状态时不做处理
    '-----------------------------------------------------------------
    Private Sub ChangeObjStatus()
        ' Only enuReadFromDB changes, to enuEdited. New and already-edited objects keep their
        ' status, and so does enuDeleted, which SaveToDB rejects.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.enuNew
            Case CalvoBex.SysConst.SysObjStatusConstants.enuEdited
            Case CalvoBex.SysConst.SysObjStatusConstants.enuReadFromDB
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuEdited
            Case CalvoBex.SysConst.SysObjStatusConstants.enuDeleted
        End Select
    End Sub
End Class
