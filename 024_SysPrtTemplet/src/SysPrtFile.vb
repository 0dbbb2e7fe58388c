' Holds one row of the SysPrtFile table and loads, inserts, updates and deletes it through
' G_objService, which SetService can replace with a connected service. A status field drives
' persistence. ClearData sets New, a successful load sets AfterLoad, and changing a property moves
' AfterLoad to ToBeUpdate. SaveToDB inserts when the status is New and updates when it is
' AfterLoad or ToBeUpdate. The TempletData text stays out of the generated INSERT and UPDATE
' statements; SaveAttachData writes it afterwards as a chunk on the saved row, and only while
' bDataChange is set.
Imports ADODB

Public Class SysPrtFile
    ''' <summary>
    ''' Read by SaveToDB to choose between insert and update; ChangeObjStatus changes it only from
    ''' AfterLoad to ToBeUpdate.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' LoadFromDB, SaveToDB and Delete clear this on entry, then on failure append their own
    ''' message and ErrorToString.
    ''' </summary>
    Private strErrorMsg As String

    ' SysPrtFile Table
    Private lSysPrtFileID As Integer   ' 单证EXCELID

    Private lTempletIdx As Integer   ' 模版类型
    Private lOrderIdx As Integer   ' 模版显示顺序
    Private strFileName As String   ' 真实文件名
    Private strInnerName As String   ' 内部文件名
    Private strTempletData As String   ' 模版文件内容
    Private strFileNote As String   ' 文件说明
    Private dtMakingDate As Date   ' 文件建立时间
    Private strMakingPersonNo As String   ' 文件建立人
    Private dtLatestDate As Date   ' 更改时间
    Private strLatestPersonNo As String   ' 更改人
    Private strDepartmentNo As String   ' 更改部门
    Private lEditFlag As Integer   ' 0-不能编辑 1-可以编辑
    Private strExpFileName As String

    ''' <summary>
    ''' Set by the TempletData setter and by CopyFromDB, and cleared by SaveAttachData.
    ''' LoadDataFromDB leaves it alone, so a new object starts with it set, because ClearData
    ''' assigns TempletData through its setter.
    ''' </summary>
    Private bDataChange As Boolean = False

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only when DB_IsConnect reports a connection; otherwise it returns False
    ''' and keeps the previous G_objService.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    '对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
        Get
            ObjStatus = lObjStatus
        End Get
    End Property

    '错误信息:只可以通过=Get
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property SysPrtFileID() As Integer
        Set(ByVal value As Integer)
            ' Setting the key does not mark the object changed; it only picks the row used by
            ' key-less loads and deletes and by the UPDATE's WHERE clause.
            lSysPrtFileID = value
        End Set
        Get
            SysPrtFileID = lSysPrtFileID
        End Get
    End Property

    Public Property TempletIdx() As Integer
        Set(ByVal value As Integer)
            ' Like the setters below, this marks the object changed only when the value differs,
            ' so reassigning a loaded value keeps the status at AfterLoad.
            If lTempletIdx <> value Then
                lTempletIdx = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            TempletIdx = lTempletIdx
        End Get
    End Property

    Public Property OrderIdx() As Integer
        Set(ByVal value As Integer)
            If lOrderIdx <> value Then
                lOrderIdx = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            OrderIdx = lOrderIdx
        End Get
    End Property

    Public Property FileName() As String
        Set(ByVal value As String)
            If strFileName <> value Then
                strFileName = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FileName = strFileName
        End Get
    End Property

    Public Property InnerName() As String
        Set(ByVal value As String)
            If strInnerName <> value Then
                strInnerName = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            InnerName = strInnerName
        End Get
    End Property

    Public Property TempletData() As String
        Set(ByVal value As String)
            ' No equality check here: any assignment, even of identical text, marks the object
            ' changed and makes the next save rewrite the column.
            strTempletData = value
            Call ChangeObjStatus()
            bDataChange = True
        End Set
        Get
            TempletData = strTempletData
        End Get
    End Property

    Public Property FileNote() As String
        Set(ByVal value As String)
            If strFileNote <> value Then
                strFileNote = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FileNote = strFileNote
        End Get
    End Property

    Public Property MakingDate() As Date
        Set(ByVal value As Date)
            ' Neither SQL builder writes this field. The insert stores SB_GetTimeNow and the
            ' update leaves MakingDate alone, so LatestDate likewise gets SB_GetTimeNow on every
            ' save.
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            MakingDate = dtMakingDate
        End Get
    End Property

    Public Property MakingPersonNo() As String
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
    End Property

    Public Property LatestDate() As Date
        Set(ByVal value As Date)
            If dtLatestDate <> value Then
                dtLatestDate = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            LatestDate = dtLatestDate
        End Get
    End Property

    Public Property LatestPersonNo() As String
        Set(ByVal value As String)
            If strLatestPersonNo <> value Then
                strLatestPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
    End Property

    Public Property DepartmentNo() As String
        Set(ByVal value As String)
            ' An empty value is filled in by CheckInitDep just before each insert or update.
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            DepartmentNo = strDepartmentNo
        End Get
    End Property

    Public Property EditFlag() As Integer
        Set(ByVal value As Integer)
            If lEditFlag <> value Then
                lEditFlag = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            EditFlag = lEditFlag
        End Get
    End Property

    Public Property ExpFileName() As String
        Set(ByVal value As String)
            If strExpFileName <> value Then
                strExpFileName = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ExpFileName = strExpFileName
        End Get
    End Property

    ''' <summary>
    ''' A negative lKey means use the current SysPrtFileID, and if that is also negative the call
    ''' returns False with no query. A missing row or any error resets every field through
    ''' ClearData. Example: with SysPrtFileID 7 and no row 7, the object ends up New with ID -1 and
    ''' the call returns False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bFlag As Boolean

        On Error GoTo ErrorHandle
        strErrorMsg = ""
        If lKey < 0 Then lKey = lSysPrtFileID
        If lKey < 0 Then
            Return False
        End If
        bFlag = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lSysPrtFileID = lKey
                bFlag = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' LoadDataFromDB bypasses the setters, so the status is fixed here; later setter calls
        ' then move it to ToBeUpdate.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusAfterLoad
        Return bFlag
ErrorHandle:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Makes the object an unsaved copy of a row, so the next SaveToDB inserts a new record and,
    ''' with bDataChange set, writes its TempletData too. An unedited loaded row (AfterLoad, same
    ''' key) is reused without a query, and its old ID stays until the insert replaces it. Otherwise
    ''' the row is reloaded, which discards pending edits, and the ID becomes -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bFlag As Boolean

        bFlag = (lKey < 0)
        If bFlag Then lKey = lSysPrtFileID

        bFlag = lKey < 0
        If bFlag Then
            Return False
        End If

        bFlag = (lKey = lSysPrtFileID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusAfterLoad)
        If bFlag Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
            bDataChange = True
            Return True
        End If

        bFlag = LoadFromDB(lKey)
        If bFlag Then
            lSysPrtFileID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
            bDataChange = True
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' An insert needs a positive ID from DB_GetInsertID. AfterLoad also updates, so saving an
    ''' unchanged loaded object still issues an UPDATE and refreshes LatestDate. Any other status
    ''' fails with a message.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        Dim bFlag As Boolean

        On Error GoTo ErrorHandle
        strErrorMsg = ""

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
                Call CheckInitDep()
                strSQL = GetInsertSQL()
                lSysPrtFileID = G_objService.DB_GetInsertID(strSQL, False)
                If lSysPrtFileID > 0 Then
                    ' The status leaves New before the blob write. If SaveAttachData raises, the
                    ' object keeps its new ID in ToBeUpdate, so a retry updates that row instead
                    ' of inserting another.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusToBeUpdate
                    Call SaveAttachData(lSysPrtFileID)
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusAfterLoad
                    bFlag = True
                Else
                    ' The non-positive ID stays in SysPrtFileID while the status stays New, so
                    ' another SaveToDB attempts a fresh insert.
                    strErrorMsg = "新增数据错误!"
                    GoTo ErrorHandle
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusAfterLoad, CalvoBex.SysConst.SysObjStatusConstants.ObjStatusToBeUpdate
                Call CheckInitDep()
                strSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    Call SaveAttachData(lSysPrtFileID)
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusAfterLoad
                    bFlag = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo ErrorHandle
                End If
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Return bFlag

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False
    End Function

    ''' <summary>
    ''' Deletes by lKey, or by the current ID when lKey is negative. On success it clears this
    ''' object through ClearData, even when the deleted key was not the loaded one.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bFlag As Boolean

        On Error GoTo ErrorHandle
        strErrorMsg = ""

        If lKey < 0 Then lKey = lSysPrtFileID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bFlag = False

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SysPrtFile Where SysPrtFileID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
                bFlag = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            bFlag = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        Call ClearData()

        Return bFlag

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False
    End Function

    ''' <summary>
    ''' Copies every column into the backing fields directly, so neither the status nor bDataChange
    ''' moves; no matching row returns False.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim adoRst As Recordset
        On Error GoTo ErrorHandle

        adoRst = G_objService.DB_ExecSelectSQL("Select * From SysPrtFile Where SysPrtFileID = " & lKey, False)
        If adoRst.EOF Then
            LoadDataFromDB = False
            adoRst.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        lTempletIdx = G_objService.SB_MyVal(adoRst.Fields("TempletIdx").Value)
        lOrderIdx = G_objService.SB_MyVal(adoRst.Fields("OrderIdx").Value)
        strFileName = G_objService.SB_MyTrim(adoRst.Fields("FileName").Value)
        strInnerName = G_objService.SB_MyTrim(adoRst.Fields("InnerName").Value)
        ' The text is read in one GetChunk sized by ActualSize; a zero size skips GetChunk and
        ' yields an empty string.
        If adoRst.Fields("TempletData").ActualSize > 0 Then
            strTempletData = G_objService.SB_MyTrim(adoRst.Fields("TempletData").GetChunk(adoRst.Fields("TempletData").ActualSize))
        Else
            strTempletData = ""
        End If
        strFileNote = G_objService.SB_MyTrim(adoRst.Fields("FileNote").Value)
        dtMakingDate = G_objService.DB_MyDate(adoRst.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(adoRst.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(adoRst.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(adoRst.Fields("LatestPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(adoRst.Fields("DepartmentNo").Value)
        lEditFlag = G_objService.SB_MyVal(adoRst.Fields("EditFlag").Value)
        strExpFileName = G_objService.SB_MyTrim(adoRst.Fields("ExpFileName").Value)
        adoRst.Close()

        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The error may come before the recordset is assigned or after it is closed, so it is
        ' closed only if it exists and is open.
        If Not adoRst Is Nothing AndAlso adoRst.State = ObjectStateEnum.adStateOpen Then adoRst.Close()
        Return False
    End Function

    ''' <summary>
    ''' Numbers are inlined, and strings are quoted after SB_FormatSQLString. TempletData,
    ''' MakingDate and MakingPersonNo are left out, and LatestDate takes the current time.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysPrtFile Set "
        strSQL = strSQL & "TempletIdx=" & lTempletIdx & ","
        strSQL = strSQL & "OrderIdx=" & lOrderIdx & ","
        strSQL = strSQL & "FileName='" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSQL = strSQL & "InnerName='" & G_objService.SB_FormatSQLString(strInnerName) & "',"
        strSQL = strSQL & "FileNote='" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "EditFlag=" & lEditFlag & ","
        strSQL = strSQL & "ExpFileName='" & G_objService.SB_FormatSQLString(strExpFileName) & "'"
        strSQL = strSQL + " Where SysPrtFileID=" & lSysPrtFileID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' SysPrtFileID is omitted because SaveToDB reads it back through DB_GetInsertID; TempletData
    ''' is omitted because SaveAttachData writes it afterwards.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysPrtFile ("
        strSQL = strSQL & "TempletIdx,"
        strSQL = strSQL & "OrderIdx,"
        strSQL = strSQL & "FileName,"
        strSQL = strSQL & "InnerName,"
        strSQL = strSQL & "FileNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "EditFlag,"
        strSQL = strSQL & "ExpFileName"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lTempletIdx & ","
        strSQL = strSQL & lOrderIdx & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInnerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lEditFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpFileName) & "'"
        strSQL = strSQL + ")"
        GetInsertSQL = strSQL
    End Function

    '清空数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status is set before TempletData, so that setter's ChangeObjStatus call finds New
        ' and leaves it. The setter still sets bDataChange, so the next save writes TempletData
        ' even when it is empty.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
        lSysPrtFileID = -1
        lTempletIdx = 0
        lOrderIdx = 0
        strFileName = ""
        strInnerName = ""
        TempletData = ""
        strFileNote = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        strDepartmentNo = ""
        lEditFlag = 1
        strExpFileName = ""

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub


    '改变对象状态
    Private Sub ChangeObjStatus()
        ' Only AfterLoad changes, to ToBeUpdate; New stays New so edits are still inserted, and
        ' Deleted stays Deleted.
        Select Case lObjStatus
        Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
        Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusToBeUpdate
        Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusAfterLoad
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusToBeUpdate
        Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusDeleted
        End Select
    End Sub

    ''' <summary>
    ''' Runs only for a positive key with bDataChange set. It opens that row's TempletData with a
    ''' keyset cursor and optimistic locking, appends the text as a chunk and calls Update. Finally
    ''' cancels any edit left pending by a failed Update. The flag clears even when no row matched,
    ''' but not when an exception escapes.
    ''' </summary>
    Private Sub SaveAttachData(ByVal lKey As Integer)
        Dim adoRst As New Recordset
        Dim strSQL As String
        Dim bFlag As Boolean

        bFlag = lKey > 0 And bDataChange
        If bFlag Then
            strSQL = "Select TempletData From SysPrtFile Where SysPrtFileID=" & lKey
            adoRst.Open(strSQL, G_objService.DBConnection, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            Try
                bFlag = Not adoRst.EOF()
                If bFlag Then
                    adoRst.Fields("TempletData").AppendChunk(strTempletData)
                    adoRst.Update()
                End If
            Finally
                If adoRst.EditMode <> EditModeEnum.adEditNone Then adoRst.CancelUpdate()
                adoRst.Close()
            End Try
            bDataChange = False
        End If
    End Sub

    ' 检查并设置初始部门号
    Private Sub CheckInitDep()
        ' SaveToDB calls this before building either statement, so an empty DepartmentNo is
        ' replaced by whatever LG_GetParaStr returns for 100.
        If Len(strDepartmentNo) = 0 Then strDepartmentNo = G_objService.LG_GetParaStr(100)
    End Sub


End Class
