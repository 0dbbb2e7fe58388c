''' <summary>
''' Record object for one AdvKeyWord2 row: the private fields mirror the KeyWord2ID, KeyWord2Name,
''' KeyWordMstType, KeyWord2Note and KeyURL columns, and lObjStatus decides what SaveToDB does with
''' them. A typical cycle is SetService, then LoadFromDB, CopyFromDB or ClearData, then property
''' sets, then SaveToDB or Delete.
''' </summary>
Public Class AdvKeyWord2
    Inherits CalvoBex.SysBaseCargo

    '---------------------------------------------
    ' Name:AdvKeyWord2
    ' Note:关键词2的参数设置
    '---------------------------------------------

    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Holds the text behind ErrorMessage. Each failure path assigns a fixed message and then
    ''' appends ErrorToString, and no method here clears it after a success, so it may still carry
    ''' text from an earlier call.
    ''' </summary>
    Private strErrorMsg As String

    '字段定义
    Private lKeyWord2ID As Int32
    ''' <summary>
    ''' The text columns are stored as returned by SB_MyTrim on load and written back inside single
    ''' quotes via SB_FormatSQLString; ClearData resets each to an empty string.
    ''' </summary>
    Private strKeyWord2Name As String
    Private strKeyWordMstType As String
    Private strKeyWord2Note As String
    Private strKeyURL As String

    ''' <summary>
    ''' 初始化对象，设置关联对象
    ''' </summary>
    '初始化设置
    Public Sub New()
        ' Every new instance starts as an empty NEW_INIT record with key -1, so a SaveToDB without
        ' a prior load inserts a row.
        SetDefaultNew()
    End Sub

    '设置服务器
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it reports a live connection; on False the previously
        ' held G_objService stays in place, and all loading, saving and deleting below go through
        ' that field.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
            Exit Function
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus, so a caller can, for
            ' example, set WRITE_MODIFIED to make SaveToDB issue an UPDATE without changing any
            ' field, or set READ_INIT to make it refuse.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' 获取错误信息
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' 编号
    ''' </summary>
    Public Property KeyWord2ID() As Int32
        Get
            Return lKeyWord2ID
        End Get
        Set(ByVal Value As Int32)
            ' Unlike the other setters this one never calls ChangeObjStatus, yet GetUpdateSQL uses
            ' this value in its Where clause, and LoadFromDB, CopyFromDB and Delete fall back to
            ' it when given no key.
            lKeyWord2ID = Value
        End Set
    End Property

    Public Property KeyWord2Name() As String
        Get
            Return strKeyWord2Name
        End Get
        Set(ByVal Value As String)
            ' Assigning an equal value returns early, so an unchanged field does not move a loaded
            ' record to WRITE_MODIFIED; the same check guards the other text setters.
            If strKeyWord2Name = Value Then Exit Property
            strKeyWord2Name = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property KeyWordMstType() As String
        Get
            Return strKeyWordMstType
        End Get
        Set(ByVal Value As String)
            If strKeyWordMstType = Value Then Exit Property
            strKeyWordMstType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property KeyWord2Note() As String
        Get
            Return strKeyWord2Note
        End Get
        Set(ByVal Value As String)
            If strKeyWord2Note = Value Then Exit Property
            strKeyWord2Note = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property KeyURL() As String
        Get
            Return strKeyURL
        End Get
        Set(ByVal Value As String)
            If strKeyURL = Value Then Exit Property
            strKeyURL = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' 根据键值装载一项历史记录
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        On Error GoTo L1

        ' A negative argument, including the default -1, means use the current key; if that is
        ' also negative the function returns its default False without touching the fields or the
        ' error text.
        If lKey < 0 Then
            lKey = lKeyWord2ID
        End If

        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB fills the fields. When no row matches, it returns False without
            ' setting a message, so the L1 path clears the object and adds only whatever
            ' ErrorToString reports.
            If LoadDataFromDB(lKey) = True Then
                lKeyWord2ID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful read, so a freshly loaded record is READ_LOADED and
        ' SaveToDB on it does nothing until a setter marks it modified.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED

        Exit Function
        '处理错误
L1:
        ' Any failure resets the object through ClearData to key -1 and NEW_INIT, so a failed load
        ' never leaves the previous record's values behind.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' 复制一个历史记录到当前记录，主要是为了增加一个新的记录
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lKeyWord2ID
        If lKey < 0 Then
            Return False
        End If
        ' Shortcut when the requested row is already the one loaded: the key is dropped to -1 and
        ' the status flips to NEW_INIT; SaveToDB then inserts and sets the key to the new ID.
        If (lKey = lKeyWord2ID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED) Then
            lKeyWord2ID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
            Return True
        End If

        If LoadFromDB(lKey) = True Then
            ' After reloading, the key is dropped so the object no longer points at the source
            ' row. Example: CopyFromDB(7) loads row 7, sets key -1 and NEW_INIT, and the next
            ' SaveToDB inserts a second row with the same name, type, note and link.
            lKeyWord2ID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 保存到数据库
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            ' The status picks the statement: NEW_INIT inserts, WRITE_MODIFIED updates by the
            ' current key, READ_LOADED needs nothing, and any other value, such as READ_INIT, is
            ' reported as an error.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
                    strSQL = GetInsertSQL()
                    ' The new key comes from DB_GetInsertID and only a positive value counts as
                    ' success. On failure the returned value stays in lKeyWord2ID while the status
                    ' remains NEW_INIT, so a retry inserts again.
                    lKeyWord2ID = G_objService.DB_GetInsertID(strSQL)
                    If lKeyWord2ID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.WRITE_MODIFIED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged loaded record succeeds without contacting the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED
                    SaveToDB = True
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
        ' Shared failure exit: the result stays False and lObjStatus is left as it was, so the
        ' same save can be attempted again.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' 删除一项历史记录
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean

        On Error GoTo L1

        ' Same key fallback as LoadFromDB, but here a negative key sets a message before returning
        ' False.
        If lKey < 0 Then
            lKey = lKeyWord2ID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then
            ' The key is an Int32, so it is written into the statement as a plain number.
            strSQL = "Delete From AdvKeyWord2 " & _
                        "Where KeyWord2ID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                ' A deleted record becomes NEW_INIT, so saving the object afterwards would insert
                ' a fresh row.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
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
        ' Runs after every successful delete, even when an explicit key for a different row was
        ' passed, so this object's own fields are reset to an empty keyless record.
        Call ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    '从数据库装载数据
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean

        On Error GoTo L0

        Dim rcdTmp As ADODB.Recordset

        ' Every column is selected, and only the current row of the returned Recordset is read.
        rcdTmp = G_objService.DB_ExecSelectSQL("Select * From AdvKeyWord2 " & _
                                                    "Where KeyWord2ID = " & lKey)

        With rcdTmp
            ' EOF on the returned Recordset means no row has this key; the fields are left
            ' untouched in that case.
            If .EOF Then
                LoadDataFromDB = False
                rcdTmp.Close()
                Exit Function
            Else
                LoadDataFromDB = True
            End If

            '字段定义
            lKeyWord2ID = G_objService.SB_MyVal(.Fields("KeyWord2ID").Value)
            ' Every column value passes through SB_MyVal or SB_MyTrim before it is stored in the
            ' matching field.
            strKeyWord2Name = G_objService.SB_MyTrim(.Fields("KeyWord2Name").Value)
            strKeyWordMstType = G_objService.SB_MyTrim(.Fields("KeyWordMstType").Value)
            strKeyWord2Note = G_objService.SB_MyTrim(.Fields("KeyWord2Note").Value)
            strKeyURL = G_objService.SB_MyTrim(.Fields("KeyURL").Value)

        End With

        rcdTmp.Close()
        Exit Function
        '处理错误
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rcdTmp Is Nothing AndAlso rcdTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rcdTmp.Close()
        Exit Function
    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites all four text columns from the current fields, whether or not
    ''' each changed. The row is chosen by lKeyWord2ID, so with key 12 the statement ends with Where
    ''' KeyWord2ID=12.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update AdvKeyWord2 Set "

        strSQL = strSQL & "KeyWord2Name='" & G_objService.SB_FormatSQLString(strKeyWord2Name) & "',"
        strSQL = strSQL & "KeyWordMstType='" & G_objService.SB_FormatSQLString(strKeyWordMstType) & "',"
        strSQL = strSQL & "KeyWord2Note='" & G_objService.SB_FormatSQLString(strKeyWord2Note) & "',"
        strSQL = strSQL & "KeyURL='" & G_objService.SB_FormatSQLString(strKeyURL) & "'"

        strSQL = strSQL & " Where KeyWord2ID=" & lKeyWord2ID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds an INSERT that lists the same four columns in the same order as the Values clause.
    ''' KeyWord2ID is not inserted; SaveToDB takes it from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into AdvKeyWord2 ("
        strSQL = strSQL & "KeyWord2Name,"
        strSQL = strSQL & "KeyWordMstType,"
        strSQL = strSQL & "KeyWord2Note,"
        strSQL = strSQL & "KeyURL"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strKeyWord2Name) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strKeyWordMstType) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strKeyWord2Note) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strKeyURL) & "'"

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every field to the new-record state used by the constructor, by failed loads and by
    ''' deletes.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
        lKeyWord2ID = -1
        strKeyWord2Name = ""
        strKeyWordMstType = ""
        strKeyWord2Note = ""
        strKeyURL = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
        '初始化Default
    End Sub

    ''' <summary>
    ''' Only a loaded record changes state on an edit. READ_LOADED becomes WRITE_MODIFIED; NEW_INIT
    ''' stays so it is still inserted, WRITE_MODIFIED stays as it is, and READ_INIT stays so
    ''' SaveToDB keeps rejecting it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
                Exit Sub '新增
            Case CalvoBex.SysConst.SysObjStatusConstants.WRITE_MODIFIED
                Exit Sub '已修改
            Case CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WRITE_MODIFIED
            Case CalvoBex.SysConst.SysObjStatusConstants.READ_INIT
                Exit Sub '只读
        End Select
    End Sub

End Class

''' <summary>
''' Same record pattern as AdvKeyWord2, for the AdvKeyWord3 table, with only a name and a note
''' besides the KeyWord3ID key. Status handling, key fallbacks and error reporting work the same
''' way.
''' </summary>
Public Class AdvKeyWord3
    Inherits CalvoBex.SysBaseCargo

    '---------------------------------------------
    ' Name:AdvKeyWord3
    ' Note:关键词3的参数设置
    '---------------------------------------------

    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Error text for ErrorMessage, built as in AdvKeyWord2: a fixed message plus ErrorToString,
    ''' not cleared after later successes.
    ''' </summary>
    Private strErrorMsg As String

    '字段定义
    Private lKeyWord3ID As Int32
    Private strKeyWord3Name As String
    Private strKeyWord3Note As String

    ''' <summary>
    ''' 初始化对象，设置关联对象
    ''' </summary>
    '初始化设置
    Public Sub New()
        SetDefaultNew()
    End Sub

    '设置服务器
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Keeps the previous service when the offered one is not connected.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
            Exit Function
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' 获取错误信息
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' 编号
    ''' </summary>
    Public Property KeyWord3ID() As Int32
        Get
            Return lKeyWord3ID
        End Get
        Set(ByVal Value As Int32)
            ' Setting the key does not mark the record modified, but it redirects the UPDATE and
            ' serves as the default key for load, copy and delete.
            lKeyWord3ID = Value
        End Set
    End Property

    Public Property KeyWord3Name() As String
        Get
            Return strKeyWord3Name
        End Get
        Set(ByVal Value As String)
            If strKeyWord3Name = Value Then Exit Property
            strKeyWord3Name = Value
            ' Edits after a load turn the record to WRITE_MODIFIED through ChangeObjStatus; equal
            ' values are ignored.
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property KeyWord3Note() As String
        Get
            Return strKeyWord3Note
        End Get
        Set(ByVal Value As String)
            If strKeyWord3Note = Value Then Exit Property
            strKeyWord3Note = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' 根据键值装载一项历史记录
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lKeyWord3ID
        End If

        ' With no usable argument or current key, the function returns False silently and leaves
        ' the fields as they are.
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lKeyWord3ID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED

        Exit Function
        '处理错误
L1:
        ' On any failed load the object is reset to a keyless NEW_INIT record.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' 复制一个历史记录到当前记录，主要是为了增加一个新的记录
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lKeyWord3ID
        If lKey < 0 Then
            Return False
        End If
        ' If row lKey is already loaded it is not read again: the status becomes NEW_INIT and the
        ' key is -1 until SaveToDB sets it to the inserted ID.
        If (lKey = lKeyWord3ID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED) Then
            lKeyWord3ID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
            Return True
        End If

        If LoadFromDB(lKey) = True Then
            ' Example: with row 4 loaded, CopyFromDB(9) reads row 9, then sets key -1 and
            ' NEW_INIT, so SaveToDB inserts a copy of row 9's name and note.
            lKeyWord3ID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 保存到数据库
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
                    strSQL = GetInsertSQL()
                    ' Only a positive ID from DB_GetInsertID moves the record to READ_LOADED.
                    lKeyWord3ID = G_objService.DB_GetInsertID(strSQL)
                    If lKeyWord3ID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.WRITE_MODIFIED
                    strSQL = GetUpdateSQL()
                    ' The update targets the current lKeyWord3ID. A failed execution leaves the
                    ' status WRITE_MODIFIED so the save can be retried.
                    If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED
                    SaveToDB = True
                ' READ_INIT and any other status not handled above are refused with an error
                ' message.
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
        Exit Function
    End Function

    ''' <summary>
    ''' 删除一项历史记录
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lKeyWord3ID
        End If

        ' Without a usable key the delete stops before any database call.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then
            ' Removes the row by key; the object itself does not need to hold that row.
            strSQL = "Delete From AdvKeyWord3 " & _
                        "Where KeyWord3ID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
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

        ' After a successful delete the fields are cleared, whichever key was deleted.
        Call ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    '从数据库装载数据
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean

        On Error GoTo L0

        Dim rcdTmp As ADODB.Recordset

        ' Reads all columns of the matching row; a missing row gives EOF and a False result.
        rcdTmp = G_objService.DB_ExecSelectSQL("Select * From AdvKeyWord3 " & _
                                                    "Where KeyWord3ID = " & lKey)

        With rcdTmp
            If .EOF Then
                LoadDataFromDB = False
                rcdTmp.Close()
                Exit Function
            Else
                LoadDataFromDB = True
            End If

            '字段定义
            lKeyWord3ID = G_objService.SB_MyVal(.Fields("KeyWord3ID").Value)
            strKeyWord3Name = G_objService.SB_MyTrim(.Fields("KeyWord3Name").Value)
            ' The fields are set only after the EOF check, so a missing row leaves the previous
            ' values in place until LoadFromDB's failure path clears them.
            strKeyWord3Note = G_objService.SB_MyTrim(.Fields("KeyWord3Note").Value)

        End With

        rcdTmp.Close()
        Exit Function
        '处理错误
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rcdTmp Is Nothing AndAlso rcdTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rcdTmp.Close()
        Exit Function
    End Function

    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update AdvKeyWord3 Set "

        strSQL = strSQL & "KeyWord3Name='" & G_objService.SB_FormatSQLString(strKeyWord3Name) & "',"
        strSQL = strSQL & "KeyWord3Note='" & G_objService.SB_FormatSQLString(strKeyWord3Note) & "'"

        ' Both text columns are always written, and the row is chosen by lKeyWord3ID; for key 5
        ' the statement ends with Where KeyWord3ID=5.
        strSQL = strSQL & " Where KeyWord3ID=" & lKeyWord3ID

        GetUpdateSQL = strSQL

    End Function

    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into AdvKeyWord3 ("
        strSQL = strSQL & "KeyWord3Name,"
        strSQL = strSQL & "KeyWord3Note"

        strSQL = strSQL & ") Values("

        ' The values follow the column list order, name then note, each wrapped in single quotes
        ' around SB_FormatSQLString's result. The key is not inserted; it is taken from
        ' DB_GetInsertID.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strKeyWord3Name) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strKeyWord3Note) & "'"

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Puts the object in the same empty state the constructor sets: NEW_INIT, key -1, and an empty
    ''' name and note.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
        lKeyWord3ID = -1
        strKeyWord3Name = ""
        strKeyWord3Note = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
        '初始化Default
    End Sub

    Private Sub ChangeObjStatus()
        ' Only READ_LOADED reacts to an edit, becoming WRITE_MODIFIED; the other states keep their
        ' meaning for SaveToDB.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NEW_INIT
                Exit Sub '新增
            Case CalvoBex.SysConst.SysObjStatusConstants.WRITE_MODIFIED
                Exit Sub '已修改
            Case CalvoBex.SysConst.SysObjStatusConstants.READ_LOADED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.WRITE_MODIFIED
            Case CalvoBex.SysConst.SysObjStatusConstants.READ_INIT
                Exit Sub '只读
        End Select
    End Sub

End Class
