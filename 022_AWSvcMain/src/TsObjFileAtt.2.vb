' Maps one row of the TsObjFileAtt table, keyed by ObjFileAttID, onto an in-memory attachment
' record with a binary FileData column, and tracks whether the row must be inserted, updated or
' left alone. A caller first hands over a connected SysServer through SetService, then either
' fills properties on a fresh object or calls LoadFromDB, and finally calls SaveToDB. Setters that
' change a value route through ChangeObjStatus, which turns a loaded Normal object into Modify
' while Create stays Create; the ObjFileAttID and ObjStatus setters skip it. Scalar columns go out
' through generated INSERT or UPDATE text, while the binary content is written separately by
' SavePicData through an updatable recordset on the same row. Failures come back as a False return
' plus text appended to ErrorMessage.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class TsObjFileAtt
    Inherits SysBaseCargo

    ''' <summary>
    ''' Selects the SaveToDB path: Create inserts, Modify updates, Normal does nothing, and any
    ''' other value is rejected as an error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants         '对象状态
    ''' <summary>
    ''' Failing calls append to this text rather than replace it, so messages from earlier failures
    ''' stay in front of newer ones.
    ''' </summary>
    Private strErrorMsg As String           '出错信息

    ''' <summary>
    ''' Holds -1 while the object has no row; it takes the insert result after a successful SaveToDB
    ''' and serves as the WHERE key for update, delete and the blob write.
    ''' </summary>
    Private lObjFileAttID As Integer                '编号
    Private strObjectNo As String                   '物件编号
    Private lFileAttachType As Integer              '附件类型
    ''' <summary>
    ''' Holds whatever LoadDataFromDB read with GetChunk or the caller assigned; SavePicData hands
    ''' it unchanged to AppendChunk.
    ''' </summary>
    Private oFileData As Object                     '附件
    Private strFileName As String                   '文档名
    Private strFileNote As String                   '说明
    Private strMakingPersonNo As String             '创建人
    Private dtMakingDate As Date                    '创建日期
    Private strLatestPersonNo As String             '最后更新人
    Private dtLatestDate As Date                    '最后更新日期
    Private dtValidDate As Date                     '有效日期
    Private lValidFlag As Integer                   '有效标志
    Private lFileLevel As Integer                   '附件级别


    ''' <summary>
    ''' Only the FileData setter and CopyFromDB set this flag and only ClearData resets it. It
    ''' decides whether SavePicData touches the binary column. It stays True after a successful save,
    ''' so every later save writes the content again.
    ''' </summary>
    Private bAttachChange As Boolean = False        '附件数据是否改变

    ''' <summary>
    ''' Every instance starts in Create state with ID -1 and empty fields, so a plain SaveToDB on it
    ''' inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()

    End Sub


    ''' <summary>
    ''' The service is installed only when it reports a live connection; on False the previous
    ''' G_objService stays in place and later database calls use that one.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function


    '**
    ' * 类的对象状态
    ' * @remarks 0 新增，1 正常，2 更改, 3 删除
    ' *
    ' * @return 对象状态
'     */
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Direct assignment bypasses ChangeObjStatus, so a caller can force a state such as
            ' Modify to make SaveToDB issue an UPDATE without changing any field.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '**
    ' * 返回操作时的错误信息信息
    ' * @remarks
    ' *
    ' * @return 错误信息的文字说明
    ' *
'     */
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '**
    ' *
    ' * @remarks 编号
    ' *
'     */
    Public Property ObjFileAttID() As Integer
        Get
            ObjFileAttID = lObjFileAttID
        End Get
        Set(ByVal Value As Integer)
            ' The key is set without marking the object changed, so a caller can assign an ID and
            ' then call LoadFromDB or Delete with no argument.
            lObjFileAttID = Value
        End Set
    End Property


    '**
    ' *
    ' * @remarks 物件编号
    ' *
'     */
    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            ' Equal values are ignored, so assigning the same text to a loaded object keeps it
            ' Normal and avoids an UPDATE.
            If strObjectNo <> Value Then
                strObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '**
    ' *
    ' * @remarks 附件类型
    ' *
'     */
    Public Property FileAttachType() As Integer
        Get
            FileAttachType = lFileAttachType
        End Get
        Set(ByVal Value As Integer)
            If lFileAttachType <> Value Then
                lFileAttachType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '**
    ' *
    ' * @remarks 附件
    ' *
'     */
    Public Property FileData() As Object
        Get
            FileData = oFileData
        End Get
        Set(ByVal Value As Object)
            ' Unlike the other setters there is no equality check, so any assignment, even of the
            ' same object, marks the record changed and schedules a blob write.
            oFileData = Value
            ChangeObjStatus()
            bAttachChange = True
        End Set
    End Property

    '**
    ' *
    ' * @remarks 文档名
    ' *
'     */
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

    '**
    ' *
    ' * @remarks 说明
    ' *
'     */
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

    '**
    ' *
    ' * @remarks 创建人
    ' *
'     */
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

    '**
    ' *
    ' * @remarks 创建日期
    ' *
'     */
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

    '**
    ' *
    ' * @remarks 最后更新人
    ' *
'     */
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

    '**
    ' *
    ' * @remarks 最后更新日期
    ' *
'     */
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

    '**
    ' *
    ' * @remarks 有效日期
    ' *
'     */
    Public Property ValidDate() As Date
        Get
            ValidDate = dtValidDate
        End Get
        Set(ByVal Value As Date)
            If dtValidDate <> Value Then
                dtValidDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '**
    ' *
    ' * @remarks 有效标志
    ' *
'     */
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '**
    ' *
    ' * @remarks 附件级别
    ' *
'     */
    Public Property FileLevel() As Integer
        Get
            FileLevel = lFileLevel
        End Get
        Set(ByVal Value As Integer)
            If lFileLevel <> Value Then
                lFileLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads one row into the fields, reloading the current ObjFileAttID when no key is passed.
    ''' Example: after ClearData the ID is -1, so LoadFromDB() returns False at once without
    ''' touching ErrorMessage or the data.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lObjFileAttID

        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            ' The ID is taken over only after the row was found; on failure the handler wipes the
            ' old ID along with everything else.
            If LoadDataFromDB(lKey) Then
                lObjFileAttID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' LoadDataFromDB writes fields directly rather than through the setters, so the state
        ' stays whatever it was until this point marks it Normal.
        lObjStatus = SysObjStatusConstants.SOSC_Normal      '初始化成功，将状态改为1,正常使用的状态
        Exit Function


ErrorHandle:
        ' Any failure resets the whole object to a blank Create record, so a failed reload also
        ' discards the caller's unsaved values.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False


    End Function

    ''' <summary>
    ''' Turns a stored row into a template for a new one: the data stays but the ID becomes -1 and
    ''' the state Create, so the next SaveToDB inserts a copy. Example: for an object loaded with
    ''' key 7 and still Normal, CopyFromDB(7) skips the reread and only detaches; if it was Modify,
    ''' row 7 is reloaded first and the edits are dropped.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lObjFileAttID

        If lKey < 0 Then
            Return False
        End If

        If lKey = lObjFileAttID And lObjStatus = SysObjStatusConstants.SOSC_Normal Then  '如果是同一个Key则可以不用刷新数据
            lObjFileAttID = -1
            lObjStatus = SysObjStatusConstants.SOSC_Create
            ' Forces SavePicData to run after the coming insert, because FileData came from the
            ' source row and would otherwise not reach the new row.
            bAttachChange = True
            Return True
        End If

        If Me.LoadFromDB(lKey) Then
            lObjFileAttID = -1
            bAttachChange = True

            lObjStatus = SysObjStatusConstants.SOSC_Create
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Persists according to lObjStatus and returns the object to Normal on success; the Delete
    ''' state and unknown values fall into the error branch.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo ErrorHandle

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then

            Select Case lObjStatus

                Case SysObjStatusConstants.SOSC_Create  '新增
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key; 0 or less is treated
                    ' as a failed insert and leaves the state at Create.
                    lObjFileAttID = G_objService.DB_GetInsertID(strSQL, False)  '获取编号
                    If lObjFileAttID > 0 Then
                        '保存文件
                        SavePicData()
                        lObjStatus = SysObjStatusConstants.SOSC_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysObjStatusConstants.SOSC_Modify  '更新
                    '保存文件
                    SavePicData()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SOSC_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysObjStatusConstants.SOSC_Normal    '未改变, 不需要更新

                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If


        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Removes the row for the given key, or for the current ID when none is given, then resets
    ''' this object to a blank Create record, even when a different key was passed.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        '删除对象
        On Error GoTo ErrorHandle
        If lKey < 0 Then
            lKey = lObjFileAttID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From TsObjFileAtt Where ObjFileAttID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SOSC_Create
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Reached only after a successful delete, so a failed delete keeps the object's data and
        ' state.
        ClearData()

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    ''' <summary>
    ''' Fills every field from one row by way of the service's SB_MyTrim, SB_MyVal and DB_MyDate. It
    ''' returns False both when no row exists and when an error is raised.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandle
        Dim rsRecordset As ADODB.Recordset

        rsRecordset = G_objService.DB_ExecSelectSQL("Select * From TsObjFileAtt Where ObjFileAttID = " & lKey, False)

        ' A missing row sets no message here, so LoadFromDB's handler adds only what ErrorToString
        ' reports.
        If rsRecordset.EOF Then
            LoadDataFromDB = False
            rsRecordset.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        strObjectNo = G_objService.SB_MyTrim(rsRecordset.Fields("ObjectNo").Value)
        lFileAttachType = G_objService.SB_MyVal(rsRecordset.Fields("FileAttachType").Value)
        strFileName = G_objService.SB_MyTrim(rsRecordset.Fields("FileName").Value)
        strFileNote = G_objService.SB_MyTrim(rsRecordset.Fields("FileNote").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsRecordset.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsRecordset.Fields("MakingDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsRecordset.Fields("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsRecordset.Fields("LatestDate").Value)
        dtValidDate = G_objService.DB_MyDate(rsRecordset.Fields("ValidDate").Value)
        lValidFlag = G_objService.SB_MyVal(rsRecordset.Fields("ValidFlag").Value)
        lFileLevel = G_objService.SB_MyVal(rsRecordset.Fields("FileLevel").Value)

        ' GetChunk reads up to 20,000,000 units of the field in one call, and its result is stored
        ' as returned, without the helper conversions used for the other columns.
        oFileData = rsRecordset.Fields("FileData").GetChunk(20000000)
        rsRecordset.Close()


        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is Nothing when the select itself raised, so it is null-checked before its
        ' state is tested and it is closed.
        If Not rsRecordset Is Nothing AndAlso rsRecordset.State <> ADODB.ObjectStateEnum.adStateClosed Then rsRecordset.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every scalar column of the row keyed by lObjFileAttID,
    ''' leaving FileData to SavePicData. Strings pass through SB_FormatSQLString and dates are
    ''' formatted as text; a MakingDate still at its ClearData default becomes '1900-01-01
    ''' 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TsObjFileAtt Set "
        strSQL = strSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "FileAttachType=" & lFileAttachType & ","
        strSQL = strSQL & "FileName='" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSQL = strSQL & "FileNote='" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidDate='" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        ' The last column carries no trailing comma, so a column appended after it needs the comma
        ' moved.
        strSQL = strSQL & "FileLevel=" & lFileLevel & ""
        strSQL = strSQL & " Where ObjFileAttID=" & lObjFileAttID

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. ObjFileAttID is left out of
    ''' both, and its value comes back from DB_GetInsertID in SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TsObjFileAtt ("
        strSQL = strSQL & "ObjectNo,"
        strSQL = strSQL & "FileAttachType,"
        strSQL = strSQL & "FileName,"
        strSQL = strSQL & "FileNote,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "ValidDate,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "FileLevel"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & lFileAttachType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lFileLevel & ""
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets to a blank Create record with ID -1 and no pending blob write; the constructor,
    ''' failed loads and successful deletes all end here.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SOSC_Create    '新增模式
        lObjFileAttID = -1
        strObjectNo = ""
        ' Assigning Nothing to an Integer gives 0, so type, flag and level all restart at 0.
        lFileAttachType = Nothing
        oFileData = Nothing
        strFileName = ""
        strFileNote = ""
        strMakingPersonNo = ""
        ' With Option Strict Off the string converts to a Date at midnight of that day, which is
        ' what INSERT writes if the caller never sets the date.
        dtMakingDate = "1900-01-01"
        strLatestPersonNo = ""
        dtLatestDate = "1900-01-01"
        dtValidDate = "1900-01-01"
        lValidFlag = Nothing
        lFileLevel = Nothing
        bAttachChange = False

    End Sub
    '**
    ' * 初始化类为新增状态
    ' * 设置对象为新增状态(0)
    ' *
'     */
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal moves to Modify: Create must stay Create so a new record is still inserted, and
    ''' Delete is left alone so SaveToDB rejects it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SOSC_Create  '新增
                '不变
            Case SysObjStatusConstants.SOSC_Modify  '更新
                '不变
            Case SysObjStatusConstants.SOSC_Normal    '常态 不用修改
                lObjStatus = SysObjStatusConstants.SOSC_Modify
            Case SysObjStatusConstants.SOSC_Delete
                '已删除，不可以再保存
        End Select
    End Sub

    ''' <summary>
    ''' Writes FileData into the existing row through an updatable static recordset with optimistic
    ''' locking. It does nothing when bAttachChange is False or when no row has the current ID.
    ''' </summary>
    Private Sub SavePicData()
        Dim rsRecordset As New ADODB.Recordset
        Dim strSQL As String

        '保存文本文件
        If bAttachChange Then

            strSQL = "Select FileData From TsObjFileAtt Where ObjFileAttID = " & lObjFileAttID
            G_objService.DB_GetRecordSet(rsRecordset, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic, -1)

            Try
                If Not rsRecordset.EOF Then
                    ' The whole content goes in one AppendChunk call and is committed by Update on
                    ' the same row.
                    rsRecordset.Fields("FileData").AppendChunk(oFileData)
                    rsRecordset.Update()
                End If
            Finally
                If rsRecordset.State = ObjectStateEnum.adStateOpen Then
                    ' If AppendChunk or Update raised, the pending edit is cancelled before
                    ' closing, and the exception still reaches the caller's error handler.
                    If rsRecordset.EditMode <> EditModeEnum.adEditNone Then rsRecordset.CancelUpdate()
                    rsRecordset.Close()
                End If
            End Try
        End If

    End Sub

End Class
