' Keeps one MyJobFile row in memory as fields and moves it to and from the database through the
' service object set by SetService, which every database method here reads. A status field
' (insert, check or update) decides what SaveToDB does: ClearData starts it at INSERT, a
' successful LoadFromDB or SaveToDB sets it to CHECK, and any property change moves CHECK to
' UPDATE through ChangeObjStatus. Row columns are written with SQL text built by GetInsertSQL or
' GetUpdateSQL. The FileData content never goes into that SQL: SavePicData appends it to the saved
' row afterwards, and only when the content flag was set by the FileData setter.
Option Strict Off
Option Explicit On 

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex

Public Class MyJobFile

    ''' <summary>
    ''' Decides SaveToDB's action: INSERT runs GetInsertSQL, UPDATE runs GetUpdateSQL, CHECK writes
    ''' no columns; any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String

    '***************** 类定义 ******************
    Private lJobFileID As Integer '@ID JobFileID 表关联关系主键
    Private lJobID As Integer '根任务리
    Private lJobDtlID As Integer '任务부任务리
    Private strFileCode As String '附件类别Code
    Private strDocumentNo As String '编号(记录编号)
    Private strFileSubstract As String '文件标识
    Private strFileName As String '档案全名
    Private vFileData As Object '档案内容, Memo格式
    Private strFileNote As String '附件描述, 通常是档案名称
    Private lFileSize As Integer
    Private dtMakingDate As Date '创建日期
    Private strMakingPersonNo As String '创建人
    Private dtLatestDate As Date '最后更新日期
    Private strLatestPersonNo As String '最后更新人
    Private lPrvLevel As Integer '数据开放级别(数字小的, 所属人员的数据主管瞺的到)
    Private lValidFlag As Integer 'Valid Flag
    Private lStatusFileType As Integer '附件Status(首页/任务计画/Inspection/退货)
    ''' <summary>
    ''' Set by the FileData setter and cleared only by ClearData, so it stays True after SaveToDB;
    ''' SavePicData writes the content only while it is True.
    ''' </summary>
    Private bAttachChange As Boolean '传真资料被更动过

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is replaced only when it reports a live connection; on False, the previous
    ''' service is kept.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '执行那一种工作(新增/更新/查询)
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
            ' Content changes count as an update even when the stored status is CHECK; since the
            ' flag survives SaveToDB, a saved object whose FileData was set keeps reporting UPDATE
            ' until ClearData runs.
            If lObjStatus = SysObjStatusConstants.SB_OBJ_CHECK Then
                If bAttachChange Then   '档案内容有更动 , 要特别处理
                    ObjStatus = SysObjStatusConstants.SB_OBJ_UPDATE
                End If
            End If
        End Get
        Set(ByVal NewValue As SysObjStatusConstants)
            If lObjStatus <> NewValue Then
                lObjStatus = NewValue
                ' ChangeObjStatus runs after the new value is stored, so assigning CHECK turns
                ' straight into UPDATE, while INSERT, UPDATE and ERROR are kept as given.
                ChangeObjStatus()
                ' A status of 0 also resets every field through SetDefaultNew, which ends with
                ' status INSERT and ID -1.
                If lObjStatus = 0 Then
                    SetDefaultNew()
                End If
            End If
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    Public Property JobFileID() As Integer
        Get
            JobFileID = lJobFileID
        End Get
        '但是笔者不建议赋值到资料库定义名称
        Set(ByVal NewValue As Integer)
            ' Does not call ChangeObjStatus, yet it changes which row the Where clauses of
            ' GetUpdateSQL and SavePicData point at.
            lJobFileID = NewValue
        End Set
    End Property


    Public Property JobID() As Integer
        Get
            JobID = lJobID
        End Get
        Set(ByVal Value As Integer)
            ' Like the other scalar setters, only a real change calls ChangeObjStatus, so
            ' assigning the same value leaves a CHECK object at CHECK.
            If lJobID <> Value Then
                lJobID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property JobDtlID() As Integer
        Get
            JobDtlID = lJobDtlID
        End Get
        Set(ByVal Value As Integer)
            If lJobDtlID <> Value Then
                lJobDtlID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FileCode() As String
        Get
            FileCode = strFileCode
        End Get
        Set(ByVal Value As String)
            If strFileCode <> Value Then
                strFileCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property DocumentNo() As String
        Get
            DocumentNo = strDocumentNo
        End Get
        Set(ByVal Value As String)
            If strDocumentNo <> Value Then
                strDocumentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FileSubstract() As String
        Get
            FileSubstract = strFileSubstract
        End Get
        Set(ByVal Value As String)
            If strFileSubstract <> Value Then
                strFileSubstract = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FileName() As String
        Get
            FileName = strFileName
        End Get
        Set(ByVal Value As String)
            If strFileName <> Value Then
                strFileName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FileData() As Object
        Get
            FileData = vFileData
        End Get
        Set(ByVal Value As Object)
            ' Object values cannot be compared here, so any assignment, even of the same content,
            ' marks the object changed and sets the content flag.
            vFileData = Value
            ChangeObjStatus()
            bAttachChange = True '档案内容有更动  , 要特别处理
        End Set
    End Property


    Public Property FileNote() As String
        Get
            FileNote = strFileNote
        End Get
        Set(ByVal Value As String)
            If strFileNote <> Value Then
                strFileNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FileSize() As Integer
        Get
            FileSize = lFileSize
        End Get
        '但是笔者不建议赋值到资料库定义名称
        Set(ByVal NewValue As Integer)
            If lFileSize <> NewValue Then
                lFileSize = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PrvLevel() As Integer
        Get
            PrvLevel = lPrvLevel
        End Get
        '但是笔者不建议赋值到资料库定义名称
        Set(ByVal NewValue As Integer)
            If lPrvLevel <> NewValue Then
                lPrvLevel = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        '但是笔者不建议赋值到资料库定义名称
        Set(ByVal NewValue As Integer)
            If lValidFlag <> NewValue Then
                lValidFlag = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StatusFileType() As Integer
        Get
            StatusFileType = lStatusFileType
        End Get
        '但是笔者不建议赋值到资料库定义名称
        Set(ByVal NewValue As Integer)
            If lStatusFileType <> NewValue Then
                lStatusFileType = NewValue
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Function LoadFromDB(Optional ByVal lKey As Long = -1, Optional ByVal bLoadPicData As Boolean = False) As Boolean
        On Error GoTo LoadDBerr

        ' A negative key (the default -1) means reload the row this object already holds; if that
        ' ID is also negative (unsaved object), the function returns False without touching the
        ' fields.
        If lKey < 0 Then
            lKey = Me.lJobFileID
        End If
        If lKey < 0 Then
            SysLogTrace("LoadFromDB: 无此关联relation关系,请检查.")
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then

            ' Field values come from LoadDataFromDB; FileData is read only when bLoadPicData is
            ' True, otherwise vFileData keeps whatever it held before.
            If LoadDataFromDB(lKey, bLoadPicData) Then '有此资料
                lJobFileID = lKey
                LoadFromDB = True
            Else
                '没有此笔记录
                GoTo LoadDBerr
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            SysLogTrace(strErrorMsg)
            GoTo LoadDBerr
        End If
        ' Reached only after a successful read, so the object now matches its row and further
        ' edits will move it to UPDATE.
        lObjStatus = SysObjStatusConstants.SB_OBJ_CHECK
        Exit Function
LoadDBerr:
        ' Any failure, including a missing row or no connection, wipes the object through
        ' ClearData, so the previously held data and ID are lost.
        ClearData()
        strErrorMsg += ErrorToString()
        SysLogTrace("LoadFromDB: " + strErrorMsg)
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
        If lKey < 0 Then
            lKey = Me.lJobFileID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        ' Already holding this key unchanged, so the fields are kept without a second read, the
        ' ID is cleared and the status becomes INSERT.
        If lKey = Me.lJobFileID And Me.lObjStatus = SysObjStatusConstants.SB_OBJ_CHECK Then
            Me.lJobFileID = -1
            lObjStatus = SysObjStatusConstants.SB_OBJ_INSERT
            CopyFromDB = True
        Else
            ' LoadFromDB is called without bLoadPicData, so FileData is not read; the saved copy
            ' receives file content only if FileData is assigned before SaveToDB, since that sets
            ' the flag SavePicData checks.
            If LoadFromDB(lKey) Then
                ' Clearing the ID and setting INSERT makes the next SaveToDB insert a new row with
                ' the same column values instead of updating the source row.
                Me.lJobFileID = -1
                lObjStatus = SysObjStatusConstants.SB_OBJ_INSERT
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo SaveDBerr

        Dim strSQL As String '
        Dim bSaveData As Boolean

        bSaveData = False
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SB_OBJ_INSERT

                    strSQL = GetInsertSQL
                    ' The new row's key comes from the database; a value of 0 or less is treated
                    ' as a failed insert and leaves the status at INSERT.
                    lJobFileID = G_objService.DB_GetInsertID(strSQL, False)
                    If lJobFileID > 0 Then
                        lObjStatus = SysObjStatusConstants.SB_OBJ_CHECK
                        bSaveData = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SysLogTrace("SaveToDB: " + strErrorMsg)
                        GoTo SaveDBerr
                    End If
                Case SysObjStatusConstants.SB_OBJ_UPDATE
                    '由于有档案, 故更新档案时要用OLE物件清除档案在更新
                    strSQL = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SB_OBJ_CHECK
                        bSaveData = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SysLogTrace("SaveToDB: " + strErrorMsg)
                        GoTo SaveDBerr
                    End If
                ' Nothing changed in the columns, but the call still counts as success and still
                ' reaches SavePicData.
                Case SysObjStatusConstants.SB_OBJ_CHECK
                    bSaveData = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    SysLogTrace("SaveToDB: " + strErrorMsg)
                    GoTo SaveDBerr
            End Select

            If bSaveData Then
                ' Must come after the insert or update, because SavePicData finds the row by
                ' lJobFileID, which an INSERT only receives in the step above.
                SavePicData()
                SaveToDB = True
            Else
                SaveToDB = False
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            SysLogTrace("SaveToDB: " + strErrorMsg)
            GoTo SaveDBerr
        End If
        Exit Function
SaveDBerr:
        ' The error path leaves status and fields unchanged, so the caller can correct them and
        ' call SaveToDB again.
        strErrorMsg += ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo DeleteDBerr

        Dim strSQL As String 'SQL命令字符串
        
        If lKey < 0 Then
            lKey = Me.lJobFileID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            SysLogTrace("Delete: " + strErrorMsg)
            Delete = False
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect Then
            ' Deleting by any key is allowed; this object's status and fields change only when
            ' lKey equals its own ID.
            strSQL = "Delete From MyJobFile Where JobFileID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below also sets INSERT and ID -1, so after deleting its own row the
                ' object is blank and a later SaveToDB would insert it as new.
                If lKey = Me.lJobFileID Then lObjStatus = SysObjStatusConstants.SB_OBJ_INSERT
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                SysLogTrace("Delete: " + strErrorMsg)
                GoTo DeleteDBerr
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            SysLogTrace("Delete: " + strErrorMsg)
            GoTo DeleteDBerr
        End If
        ' Clears this object only when lKey named the record it holds.
        If lKey = Me.lJobFileID Then ClearData()
        Exit Function
DeleteDBerr:
        strErrorMsg += ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Long, _
    ByVal bLoadPicData As Boolean) As Boolean
        On Error GoTo LoadDataerr

        Dim rsTemp As Recordset
        Dim strSQL As String '

        strSQL = "Select * From MyJobFile Where JobFileID = " & lKey
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row: the fields are left untouched and LoadFromDB treats False as a failed
        ' load.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Each column passes through a service conversion helper before landing in its field, and
        ' this method never changes lObjStatus.
        lJobID = G_objService.SB_MyVal(rsTemp.Fields("JobID").Value)
        lJobDtlID = G_objService.SB_MyVal(rsTemp.Fields("JobDtlID").Value)
        strFileCode = G_objService.SB_MyTrim(rsTemp.Fields("FileCode").Value)
        strDocumentNo = G_objService.SB_MyTrim(rsTemp.Fields("DocumentNo").Value)
        strFileSubstract = G_objService.SB_MyTrim(rsTemp.Fields("FileSubstract").Value)
        strFileName = G_objService.SB_MyTrim(rsTemp.Fields("FileName").Value)
        strFileNote = G_objService.SB_MyTrim(rsTemp.Fields("FileNote").Value)
        lFileSize = G_objService.SB_MyVal(rsTemp.Fields("FileSize").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTemp.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("LatestPersonNo").Value)
        lPrvLevel = G_objService.SB_MyVal(rsTemp.Fields("PrvLevel").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        lStatusFileType = G_objService.SB_MyVal(rsTemp.Fields("StatusFileType").Value)

        If bLoadPicData Then
            ' GetChunk returns at most 10000000 bytes of the FileData column, so longer content is
            ' cut at that length.
            vFileData = rsTemp.Fields("FileData").GetChunk(10000000)
        End If
        rsTemp.Close()
        

        Exit Function
LoadDataerr:
        strErrorMsg += ErrorToString()
        ' The recordset is closed here only if it was created and is still open, since the error
        ' may come from the query itself.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        SysLogTrace("LoadDataFromDB: " + strErrorMsg)
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update MyJobFile Set "
        ' Numbers are written bare, text goes through SB_FormatSQLString inside quotes, e.g. JobID
        ' 12 and FileCode A gives "JobID=12,JobDtlID=...,FileCode='A',".
        strSQL += "JobID=" & lJobID & ","
        strSQL += "JobDtlID=" & lJobDtlID & ","
        strSQL += "FileCode='" & G_objService.SB_FormatSQLString(strFileCode) & "',"
        strSQL += "DocumentNo='" & G_objService.SB_FormatSQLString(strDocumentNo) & "',"
        strSQL += "FileSubstract='" & G_objService.SB_FormatSQLString(strFileSubstract) & "',"
        strSQL += "FileName='" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSQL += "FileNote='" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSQL += "FileSize=" & lFileSize & ","
        strSQL += "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate and LatestPersonNo are not taken from their fields: the current time and the
        ' value from LG_GetParaStr(101) are written instead, and the in-memory fields are not
        ' updated to match.
        strSQL += "LatestDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss ") & "',"
        strSQL += "LatestPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSQL += "PrvLevel=" & lPrvLevel & ","
        strSQL += "ValidFlag=" & lValidFlag & ","
        strSQL += "StatusFileType=" & lStatusFileType & ""
        ' FileData is absent from the statement; its content is written separately by SavePicData
        ' after this update succeeds.
        strSQL += " Where JobFileID=" & lJobFileID

        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String

        Dim strSQL As String

        ' JobFileID is left out so the database assigns it; the fifteen column names here must
        ' stay in the same order as the fifteen values below.
        strSQL = "Insert Into MyJobFile ("
        strSQL += "JobID,"
        strSQL += "JobDtlID,"
        strSQL += "FileCode,"
        strSQL += "DocumentNo,"
        strSQL += "FileSubstract,"
        strSQL += "FileName,"
        strSQL += "FileNote,"
        strSQL += "FileSize,"
        strSQL += "MakingDate,"
        strSQL += "MakingPersonNo,"
        strSQL += "LatestDate,"
        strSQL += "LatestPersonNo,"
        strSQL += "PrvLevel,"
        strSQL += "ValidFlag,"
        strSQL += "StatusFileType"
        strSQL += ") Values("
        strSQL += lJobID & ","
        strSQL += lJobDtlID & ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strFileCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strDocumentNo) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strFileSubstract) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSQL += lFileSize & ","
        strSQL += "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' As in GetUpdateSQL, the row's latest date and person come from Now and
        ' LG_GetParaStr(101), not from the object's fields.
        strSQL += "'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSQL += lPrvLevel & ","
        strSQL += lValidFlag & ","
        strSQL += lStatusFileType & ""

        strSQL += ")"

        GetInsertSQL = strSQL
    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Leaves the object as a new, unsaved record: status INSERT and ID -1, so the next
        ' SaveToDB inserts.
        lObjStatus = SysObjStatusConstants.SB_OBJ_INSERT
        lJobFileID = -1

        lJobID = -1
        lJobDtlID = -1
        strFileCode = ""
        strDocumentNo = ""
        strFileSubstract = ""
        strFileName = ""
        ' Goes through the FileData setter, which raises the content flag; the reset of
        ' bAttachChange at the end of this method must stay after this line or a blank object
        ' would overwrite the stored content on save.
        FileData = Nothing
        strFileNote = ""
        lFileSize = 0
        ' The string is converted to a Date implicitly, which Option Strict Off allows.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lPrvLevel = 0
        ' A new record starts with ValidFlag 1, while the other numeric flags start at 0.
        lValidFlag = 1
        lStatusFileType = 0
        bAttachChange = False
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            ' INSERT stays INSERT so edits to an unsaved object still end in an insert, UPDATE is
            ' already pending, and ERROR is left for the caller.
            Case SysObjStatusConstants.SB_OBJ_INSERT

            Case SysObjStatusConstants.SB_OBJ_UPDATE

            Case SysObjStatusConstants.SB_OBJ_CHECK
                lObjStatus = SysObjStatusConstants.SB_OBJ_UPDATE
            Case SysObjStatusConstants.SB_OBJ_ERROR

        End Select
    End Sub

    Private Sub SavePicData()
        Dim rsTemp As New Recordset
        Dim strSQL As String

        ' Only content assigned through FileData is written; a load or copy alone never rewrites
        ' the stored file.
        If bAttachChange Then
            strSQL = "Select FileData From MyJobFile Where JobFileID = " & lJobFileID

            ' Opened as a keyset recordset with optimistic locking so the FileData field can be
            ' written back through the recordset.
            G_objService.DB_GetRecordSet(rsTemp, strSQL, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic, -1)
            ' If no row has this ID, nothing is written and no error is raised, so SaveToDB still
            ' returns True.
            If Not rsTemp.EOF Then
                rsTemp.Fields("FileData").AppendChunk(vFileData)
                rsTemp.Update()
            End If
            rsTemp.Close()
        End If
    End Sub

End Class
