' Maps one row of the TsObjFileAtt table, keyed by ObjFileAttID, to an object whose status decides
' how it is saved. Setters that change a value move an Original object to Update through
' ChangeObjStatus, LoadFromDB fills the fields through LoadDataFromDB and marks them Original, and
' SaveToDB inserts or updates by status using SQL text from GetInsertSQL or GetUpdateSQL. The
' FileData column is not in that SQL: SavePicData writes it afterwards through an updatable
' recordset, and only when bAttachChange is set. SetService must supply a connected G_objService
' before any database method, and the load, save and delete methods report failure as False with
' text added to ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB.DataTypeEnum

Public Class TsObjFileAtt
    Inherits SysBaseCargo
    ''' <summary>
    ''' Read by SaveToDB to choose its path: Add inserts, Update updates, Original succeeds without
    ''' touching the database, and any other value fails.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' ClearData does not reset this; the failure handlers append ErrorToString() to whatever text
    ''' it already holds, so messages from earlier failures can remain in front.
    ''' </summary>
    Private strErrorMsg As String 'error message

    ''' <summary>
    ''' -1 means no stored row. SaveToDB replaces it with the value returned for the insert, and
    ''' ClearData and CopyFromDB set it back to -1.
    ''' </summary>
    Private lObjFileAttID As Integer '编号
    Private strObjectNo As String '被附件者编号
    Private lFileAttachType As Integer '附件类型
    ''' <summary>
    ''' Kept as Object because it is read with GetChunk and written with AppendChunk, never through
    ''' the SQL text.
    ''' </summary>
    Private oFileData As Object '文件数据
    Private strFileName As String '文件名
    Private strFileNote As String '备注
    Private strMakingPersonNo As String '制单员编号
    Private dtMakingDate As Date '制单日期
    Private strLatestPersonNo As String '最后修改者编号
    Private dtLatestDate As Date '最后修改日期
    Private dtValidDate As Date '最后使用时间
    Private lValidFlag As Integer '有效标志
    Private lFileLevel As Integer '文件等级

    ''' <summary>
    ''' True once FileData has been assigned or copied since the last ClearData. SavePicData writes
    ''' the stored contents only when it is set, and loading a row leaves it as it was.
    ''' </summary>
    Private bAttachChange As Boolean

    ''' <summary>
    ''' A new object is an empty Add object with no pending file contents, so filling the properties
    ''' and calling SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        bAttachChange = False
        SetDefaultNew()
    End Sub

    '设置服务端
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The server is stored only when it is already connected; on False, G_objService keeps
        ' whatever it held before.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '重新取得状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Setting the status directly bypasses ChangeObjStatus, so a caller can force Add,
            ' Update or Original and thereby choose what the next SaveToDB does.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '取得错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '取得编号
    Public Property ObjFileAttID() As Integer
        Get
            ObjFileAttID = lObjFileAttID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this leaves the status alone. It changes which row a
            ' key-less LoadFromDB, CopyFromDB or Delete uses, and which row the UPDATE in
            ' GetUpdateSQL targets.
            lObjFileAttID = Value
        End Set
    End Property

    '取得被附件者编号
    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            ' Assigning the same text is skipped, so it keeps an Original object Original and the
            ' next SaveToDB writes nothing.
            If strObjectNo <> Value Then
                strObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '附件类型
    Public Property FileAttachType() As Integer
        Get
            FileAttachType = lFileAttachType
        End Get
        Set(ByVal Value As Integer)
            If lFileAttachType <> Value Then
                lFileAttachType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '文件数据
    Public Property FileData() As Object
        Get
            FileData = oFileData
        End Get
        Set(ByVal Value As Object)
            ' There is no equality test here: any assignment, even of the same value, marks the
            ' object changed and makes the next save write the file contents.
            oFileData = Value
            Call ChangeObjStatus()
            bAttachChange = True
        End Set
    End Property

    '文件名
    Public Property FileName() As String
        Get
            FileName = strFileName
        End Get
        Set(ByVal Value As String)
            If strFileName <> Value Then
                strFileName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '文件备注
    Public Property FileNote() As String
        Get
            FileNote = strFileNote
        End Get
        Set(ByVal Value As String)
            If strFileNote <> Value Then
                strFileNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '制单员编号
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

    '制单日期
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '最后修改员编号
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '最后修改日期
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '最后使用日期
    Public Property ValidDate() As Date
        Get
            ValidDate = dtValidDate
        End Get
        Set(ByVal Value As Date)
            If dtValidDate <> Value Then
                dtValidDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '有效标志
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '文件等级
    Public Property FileLevel() As Integer
        Get
            FileLevel = lFileLevel
        End Get
        Set(ByVal Value As Integer)
            If lFileLevel <> Value Then
                lFileLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 按关键码读取对象信息 
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Every failure path, including a missing row or no connection, ends at L1, which resets
        ' all fields to the ClearData defaults, so a failed load leaves no mix of old and new
        ' values.
        On Error GoTo L1

        ' A negative argument, the default -1, falls back to the current ID; if that is also
        ' negative, as after ClearData, the call returns False without changing any field or
        ' ErrorMessage.
        If lKey < 0 Then
            lKey = lObjFileAttID
        End If

        '如果没有给要求调入记录的关键码
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        '连接数据库
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The ID is taken over only after LoadDataFromDB succeeds, because that method
                ' fills every field except the ID.
                lObjFileAttID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success: the values just read now count as the stored state.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Original

Exit Function
L1:
        Call ClearData(False)
        ' With no argument ErrorToString() describes the current Err, so on the GoTo paths without
        ' a run-time error it may add little or nothing to the message.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
End Function

    '从数据库复制内容
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' There are three outcomes. No key gives False. If the same row is already loaded and
        ' unchanged, it becomes Add without a reread and its ID is set to -1. Otherwise the row
        ' is loaded and its ID set to -1. Either success makes the next
        ' SaveToDB insert a new row with the held values.
        If lKey < 0 Then
            lKey = lObjFileAttID
        End If

        '如果没有给要求调入记录的关键码
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        ElseIf lKey = lObjFileAttID And lObjStatus = SysObjStatusConstants.SysObjStatus_Original Then
            '如果以前已装入且状态正常
            lObjFileAttID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_Add
            ' Setting the flag makes SaveSaveToDB's SavePicData write the held file contents into
            ' the new row, since the INSERT text leaves FileData out.
            bAttachChange = True
            CopyFromDB = True
            Exit Function
        ElseIf LoadFromDB(lKey) Then
            lObjFileAttID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_Add
            bAttachChange = True
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '把对象信息存入数据库
    Public Function SaveToDB() As Boolean

        ' Each path that writes ends with status Original, so a second call in a row writes
        ' nothing. On failure the status is left as it was.
        On Error GoTo L1

        '先查是否连接?如果没有，返回出错信息
        If G_objService.DB_IsConnect Then
            Dim strSql As String
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_Add
                    strSql = GetInsertSQL()
                    ' The result stored as the key decides success: a value not above zero is
                    ' treated as a failed insert and stays in ObjFileAttID.
                    lObjFileAttID = G_objService.DB_GetInsertID(strSql, False)
                    If lObjFileAttID > 0 Then
                        ' The file contents go in only after the row exists, because SavePicData
                        ' finds the row by the new ID.
                        Call SavePicData()
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Original
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatus_Update
                    ' The row already exists under lObjFileAttID here, so SavePicData can run
                    ' before the UPDATE statement.
                    Call SavePicData()
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Original
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the last load or save, so this succeeds without any
                ' database call.
                Case SysObjStatusConstants.SysObjStatus_Original
                    SaveToDB = True
                ' Any other status, such as Delete, is rejected with a message.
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

    ' 从数据库中删除指定编号对象的信息
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        ' On success the object is cleared to an empty Add object whichever key was passed, even
        ' one other than the current ID.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lObjFileAttID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            Dim strSql As String = "Delete From TsObjFileAtt Where ObjFileAttID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_Add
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

        ' Reached only after a successful delete; on failure the fields keep their values.
        Call ClearData(False)

Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '从数据库调入对象信息
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' Reads one row by key into every field except the ID; the caller sets the ID and status.
        ' An empty result returns False with no field changed.
        On Error GoTo L0

        Dim rsTmp As Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From TsObjFileAtt Where ObjFileAttID = " & lKey, False)

        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Fields are assigned one after another; an error part way leaves some overwritten, which
        ' LoadFromDB then wipes through ClearData.
        strObjectNo = G_objService.SB_MyTrim(rsTmp.Fields("ObjectNo").Value)
        lFileAttachType = G_objService.SB_MyVal(rsTmp.Fields("FileAttachType").Value)
        strFileName = G_objService.SB_MyTrim(rsTmp.Fields("FileName").Value)
        strFileNote = G_objService.SB_MyTrim(rsTmp.Fields("FileNote").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)
        dtValidDate = G_objService.DB_MyDate(rsTmp.Fields("ValidDate").Value)
        lValidFlag = G_objService.SB_MyVal(rsTmp.Fields("ValidFlag").Value)
        lFileLevel = G_objService.SB_MyVal(rsTmp.Fields("FileLevel").Value)
        ' The blob is read with one GetChunk call, so the held value is what that single call
        ' returns; SavePicData writes it back with AppendChunk.
        oFileData = rsTmp.Fields("FileData").GetChunk(20000000)
        rsTmp.Close()

Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The Nothing test covers a failure inside DB_ExecSelectSQL itself, when there is no
        ' recordset to close.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
        LoadDataFromDB = False
    End Function

    '取得更新SQL
    Private Function GetUpdateSQL() As String
        ' Sets every column except FileData and the key: strings go through SB_FormatSQLString
        ' inside single quotes, numbers are inlined, and a date of 1900-01-01 is written as
        ' '1900-01-01 00:00:00'.
        Dim strSql As String = "Update TsObjFileAtt Set "
        strSql = strSql & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSql = strSql & "FileAttachType=" & lFileAttachType & ","
        strSql = strSql & "FileName='" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSql = strSql & "FileNote='" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSql = strSql & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "ValidDate='" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "ValidFlag=" & lValidFlag & ","
        strSql = strSql & "FileLevel=" & lFileLevel & ""
        ' The WHERE clause uses the current lObjFileAttID, so in Update status the ID must still
        ' be that of the loaded row.
        strSql = strSql & " Where ObjFileAttID=" & lObjFileAttID
        GetUpdateSQL = strSql
    End Function

    '取得插入SQL
    Private Function GetInsertSQL() As String
        ' Column names and values must stay in the same order. ObjFileAttID is omitted because
        ' SaveToDB takes the key from DB_GetInsertID, and FileData is left to SavePicData.
        Dim strSql As String = "Insert Into TsObjFileAtt ("
        strSql = strSql & "ObjectNo,"
        strSql = strSql & "FileAttachType,"
        strSql = strSql & "FileName,"
        strSql = strSql & "FileNote,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "LatestPersonNo,"
        strSql = strSql & "LatestDate,"
        strSql = strSql & "ValidDate,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "FileLevel"
        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSql = strSql & "" & lFileAttachType & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSql = strSql & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "" & lValidFlag & ","
        strSql = strSql & "" & lFileLevel & ""
        strSql = strSql & ")"
        GetInsertSQL = strSql
    End Function

    ' 重新设置对象的数据成员的初值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets to a new Add object with no key. strErrorMsg and G_objService are left as they
        ' are.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Add 'reset objStatus
        lObjFileAttID = -1 '编号
        strObjectNo = "" '被附件者编号
        lFileAttachType = 0 '附件类型
        ' Clearing the data together with bAttachChange means a save after ClearData writes no
        ' file contents until FileData is assigned again.
        oFileData = Nothing '文件数据
        strFileName = "" '文件名
        strFileNote = "" '备注
        strMakingPersonNo = "" '制单员编号
        ' Dates default to 1900-01-01 rather than Nothing, so the SQL builders always have a value
        ' to format.
        dtMakingDate = CDate("1900-01-01") '制单日期
        strLatestPersonNo = "" '最后修改者编号
        dtLatestDate = CDate("1900-01-01") '最后修改日期
        dtValidDate = CDate("1900-01-01") '最后使用时间
        lValidFlag = 0 '有效标志
        lFileLevel = 0 '文件等级

        bAttachChange = False

    End Sub

    ' 赋予一个新对象缺省的数据成员值
    Private Sub SetDefaultNew()
        '设置新对象的缺省值.

        Call ClearData()

    End Sub

    '改变对象的状态，如果是“原始”则改成“修改”，其他的不变
    Private Sub ChangeObjStatus()
        ' Keeping Add as it is lets a new object be filled through the setters and still be
        ' inserted rather than updated.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_Add
                '新增状态不用改
            Case SysObjStatusConstants.SysObjStatus_Update
                '更新状态不用改
            Case SysObjStatusConstants.SysObjStatus_Original
                lObjStatus = SysObjStatusConstants.SysObjStatus_Update
            Case SysObjStatusConstants.SysObjStatus_Delete
                '删除状态不可改
        End Select
    End Sub

    ''' <summary>
    ''' Writes oFileData into the FileData column of the row with the current ID through a static,
    ''' optimistically locked recordset, then commits it with Update. It returns at once when
    ''' bAttachChange is clear, writes nothing if no row matches, and does not clear the flag, so
    ''' later saves write the contents again. Errors here are not handled locally and reach
    ''' SaveToDB's handler.
    ''' </summary>
    Private Sub SavePicData()
        Dim rsTmp As New Recordset
        Dim strSql As String

        If bAttachChange = False Then
            Exit Sub
        End If

        strSql = "Select FileData From TsObjFileAtt Where ObjFileAttID = " & lObjFileAttID
        G_objService.DB_GetRecordSet(rsTmp, strSql, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic, -1)
        If Not rsTmp.EOF Then
            rsTmp.Fields("FileData").AppendChunk((oFileData))
            rsTmp.Update()
        End If
        rsTmp.Close()
    End Sub
End Class
