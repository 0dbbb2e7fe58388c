' Keeps one MyJob row in private fields and tracks whether it is new, modified or already stored,
' so that SaveToDB knows whether to insert, update or do nothing. All database work goes through
' G_objService, which SetService assigns only when the given service reports a connection.
' LoadFromDB fills the fields through LoadDataFromDB and marks the object EXIST. The public
' setters then turn EXIST into MODIFY through ChangeObjStatus. CopyFromDB loads a row but resets
' the ID and status, so the next save inserts a copy. OverJob stamps the finish or check columns
' on any row by ID with its own SQL and leaves the loaded fields as they are.
Option Strict Off
Option Explicit On

Imports ADODB

Imports CalvoBex
Imports AWSysWeb.modSysCommon

Public Class MyJob

    ''' <summary>
    ''' Drives SaveToDB: NEW inserts, MODIFY updates, EXIST writes nothing, and any other value
    ''' fails. The constructor starts it at NEW through ClearData.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants '对象状态
    ''' <summary>
    ''' LoadFromDB, SaveToDB, Delete and LoadDataFromDB append to this text rather than replace it,
    ''' and ClearData leaves it alone, so messages pile up across calls until the caller reads them.
    ''' </summary>
    Private strErrorMsg As String '错误信息
    
	''' <summary>
	''' -1 means no stored row. It is filled from DB_GetInsertID after an insert, or from the key
	''' after a successful load.
	''' </summary>
	Private lJobID As Integer
	Private strJobCode As String
	Private lJobType As Integer
	Private lUrgenType As Integer
	Private strCustomerNo As String
	Private strProductNo As String
	Private strDepartmentNo As String
	Private strJobDesc As String
	Private strOverDesc As String
	''' <summary>
	''' MakingDate, OverDate and CheckDate all start at 1900-01-01 after ClearData, and that value
	''' is written as-is if the object is saved unchanged.
	''' </summary>
	Private dtMakingDate As DateTime
	Private strMakingPersonNo As String
	Private strToPersonNo As String
	''' <summary>
	''' OverJob only ever moves this column from 0 to 1, and only in the database; the field itself
	''' is changed only by loading or by the setter.
	''' </summary>
	Private lOverFlag As Integer
	Private dtOverDate As DateTime
	Private strOverPersonNo As String
	Private strJobNote As String
	Private lCheckFlag As Integer
	Private dtCheckDate As DateTime
	Private strCheckPersonNo As String

    ''' <summary>
    ''' Starts every instance cleared: JobID -1, empty strings, zero flags, 1900-01-01 dates and
    ''' status NEW.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
	
    '============ 接口属性设置 ===============================
    '设置服务对象---------------------------------------------
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' On a disconnected service this returns False and keeps the previous G_objService.
        ' G_objService is not a member of this class, so a successful call also changes the
        ' service for other code that reads the same variable.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

	Public Property ObjStatus() As SysConst.SysObjStatusConstants '对象状态
		Set(ByVal value As SysConst.SysObjStatusConstants)
			' Sets the status directly without going through ChangeObjStatus, so a caller can
			' force any state, for example MODIFY to make SaveToDB run an update.
			If lObjStatus <> value Then
				lObjStatus = value
			End If
		End Set
		Get
			ObjStatus = lObjStatus
		End Get
	End Property
	Public ReadOnly Property ErrorMessage() As String '错误信息
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	Public Property JobID() As Integer
		Get
			JobID = lJobID
		End Get
		Set(ByVal Value As Integer)
			' Unlike the other setters, this one does not call ChangeObjStatus, so changing only
			' the ID of an EXIST object leaves SaveToDB with nothing to write.
			lJobID = Value
		End Set
	End Property
	Public Property JobCode() As String
		Get
			JobCode = strJobCode
		End Get
		Set(ByVal Value As String)
			' The equality guard means that assigning the same value again keeps an EXIST object
			' at EXIST, so SaveToDB skips the update.
			If strJobCode <> Value Then
				strJobCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property JobType() As Integer
		Get
			JobType = lJobType
		End Get
		Set(ByVal Value As Integer)
			If lJobType <> Value Then
				lJobType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property UrgenType() As Integer
		Get
			UrgenType = lUrgenType
		End Get
		Set(ByVal Value As Integer)
			If lUrgenType <> Value Then
				lUrgenType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CustomerNo() As String
		Get
			CustomerNo = strCustomerNo
		End Get
		Set(ByVal Value As String)
			If strCustomerNo <> Value Then
				strCustomerNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ProductNo() As String
		Get
			ProductNo = strProductNo
		End Get
		Set(ByVal Value As String)
			If strProductNo <> Value Then
				strProductNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DepartmentNo() As String
		Get
			DepartmentNo = strDepartmentNo
		End Get
		Set(ByVal Value As String)
			If strDepartmentNo <> Value Then
				strDepartmentNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property JobDesc() As String
		Get
			JobDesc = strJobDesc
		End Get
		Set(ByVal Value As String)
			If strJobDesc <> Value Then
				strJobDesc = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property OverDesc() As String
		Get
			OverDesc = strOverDesc
		End Get
		Set(ByVal Value As String)
			If strOverDesc <> Value Then
				strOverDesc = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property MakingDate() As DateTime
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As DateTime)
			' The same guard applies to dates: only a different DateTime counts as a change.
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				Call ChangeObjStatus()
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
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ToPersonNo() As String
		Get
			ToPersonNo = strToPersonNo
		End Get
		Set(ByVal Value As String)
			If strToPersonNo <> Value Then
				strToPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property OverFlag() As Integer
		Get
			OverFlag = lOverFlag
		End Get
		Set(ByVal Value As Integer)
			If lOverFlag <> Value Then
				lOverFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property OverDate() As DateTime
		Get
			OverDate = dtOverDate
		End Get
		Set(ByVal Value As DateTime)
			If dtOverDate <> Value Then
				dtOverDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property OverPersonNo() As String
		Get
			OverPersonNo = strOverPersonNo
		End Get
		Set(ByVal Value As String)
			If strOverPersonNo <> Value Then
				strOverPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property JobNote() As String
		Get
			JobNote = strJobNote
		End Get
		Set(ByVal Value As String)
			If strJobNote <> Value Then
				strJobNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CheckFlag() As Integer
		Get
			CheckFlag = lCheckFlag
		End Get
		Set(ByVal Value As Integer)
			If lCheckFlag <> Value Then
				lCheckFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CheckDate() As DateTime
		Get
			CheckDate = dtCheckDate
		End Get
		Set(ByVal Value As DateTime)
			If dtCheckDate <> Value Then
				dtCheckDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CheckPersonNo() As String
		Get
			CheckPersonNo = strCheckPersonNo
		End Get
		Set(ByVal Value As String)
			If strCheckPersonNo <> Value Then
				strCheckPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'============ 接口方法设置 ====================================
	
    '从数据库中读入数据
    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        ' Any runtime error from here on jumps to ErrorHandler, which also wipes the fields
        ' through ClearData.
        On Error GoTo ErrorHandler

        Dim rsTemp As ADODB.Recordset
        Dim bIsOK As Boolean

        ' With no argument the current JobID is used. A freshly constructed object has JobID -1,
        ' so LoadFromDB() returns False at the next check without touching strErrorMsg or the
        ' fields.
        If lKey < 0 Then
            lKey = Me.lJobID
        End If

        If lKey < 0 Then
            Return False
        End If

        bIsOK = False

        '执行查询
        If G_objService.DB_IsConnect = True Then
            '有数据库联结
            If LoadDataFromDB(lKey) Then
                Me.lJobID = lKey
                bIsOK = True
            Else
                ' A missing row also lands in the handler. A failed load of a missing key
                ' therefore clears any data loaded earlier and leaves JobID -1 and status NEW.
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        '移动成功后以后的操作
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSC_EXIST

        '返回移动结果
        LoadFromDB = bIsOK

        Exit Function
ErrorHandler:

        ' Resets status to NEW and JobID to -1, so after a failed load a SaveToDB would insert an
        ' empty row.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()

        '异常回返
        LoadFromDB = False
    End Function

    '拷贝数据库中数据
    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean

        '取新主键
        If lKey < 0 Then
            ' Same key fallback as LoadFromDB: with no argument the current JobID is copied.
            lKey = Me.lJobID
        End If

        '判断是否有主键
        If lKey < 0 Then
            '没有主键
            CopyFromDB = False
            ' Unlike Delete, this path sets no error message.
            Exit Function
        Else
            ' If the key is the one already loaded, JobID is reset and the status flips to NEW.
            ' JobCode stays as it is, so the next SaveToDB inserts a new row under the same
            ' JobCode unless the caller clears JobCode first.
            If (lKey = Me.lJobID) And (Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSC_EXIST) Then
                '已经是显示此主键数据
                Me.lJobID = -1
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSC_NEW
                ' Returns True without touching the database, because the fields already hold that
                ' row.
                CopyFromDB = True
                Exit Function
            Else
                '移动数据
                If Me.LoadFromDB(lKey) = True Then
                    '成功
                    '重设主键
                    Me.lJobID = -1
                    ' LoadFromDB set EXIST and the key; both are overridden here so that SaveToDB
                    ' takes the insert branch. If LoadFromDB failed, its handler has already
                    ' cleared the fields.
                    Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSC_NEW
                    '返回
                    Return True
                Else
                    '失败 Return from LoadFromDB
                    Return False
                End If
            End If
        End If
    End Function

    '向数据库中存储数据
    Public Function SaveToDB() As Boolean
        ' Every failure below ends at ErrorHandler, which returns False and leaves lObjStatus
        ' unchanged, so calling SaveToDB again retries the same branch.
        On Error GoTo ErrorHandler

        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then
            '有数据库联结
            Select Case Me.lObjStatus
                Case SysConst.SysObjStatusConstants.OSC_NEW '新建状态
                    ' Assigns a generated JobCode only when JobCode is empty. If the insert then
                    ' fails, the generated code stays in the field and a retry reuses it.
                    Call SetFlowNo()
                    strSQL = GetInsertSQL()
                    ' Only a positive returned ID counts as success. On failure lJobID keeps
                    ' whatever value was returned and the status stays NEW.
                    Me.lJobID = G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lJobID > 0 Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.OSC_EXIST
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysConst.SysObjStatusConstants.OSC_MODIFY '修改状态
                    ' The update targets the row by lJobID and rewrites every column, not only the
                    ' ones that changed.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.OSC_EXIST
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                ' Nothing has changed since the last load or save, so there is nothing to write
                ' and the call still succeeds.
                Case SysConst.SysObjStatusConstants.OSC_EXIST
                    SaveToDB = True
                ' OSC_NONE and any other status fall here. ChangeObjStatus never moves an object
                ' out of NONE, so such an object can only be saved after ObjStatus or ClearData
                ' changes its status.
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
        '异常回返
        SaveToDB = False
    End Function

    '删除当前ID数据
    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        ' The key may differ from this object's JobID. For example, with row 7 loaded, Delete(9)
        ' removes row 9 and leaves this object's fields and status untouched.
        On Error GoTo ErrorHandler

        Dim strSQL As String
        Dim bIsOK As Boolean

        If lKey < 0 Then
            lKey = Me.lJobID
        End If

        ' Negative keys are rejected before any database call. Zero is not rejected.
        If lKey < 0 Then
            '没有KEY
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bIsOK = False

        '调用数据库删除语句
        If G_objService.DB_IsConnect = True Then
            '有数据库联结
            strSQL = ""
            ' Both statements are joined by vbCrLf and sent as one DB_ExecUpdateSQL call. That
            ' call removes the job row and every MyJobFile row with the same JobID.
            strSQL = strSQL + "Delete From MyJob Where JobID= " & lKey & vbCrLf
            strSQL = strSQL + "Delete From MyJobFile Where JobID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                '成功
                If lKey = Me.lJobID Then lObjStatus = SysConst.SysObjStatusConstants.OSC_NEW
                bIsOK = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            bIsOK = True
        Else
            '非数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        '删除成功后的后续工作
        If lKey = Me.lJobID Then ClearData()

        '返回删除结果
        Delete = bIsOK

        Exit Function
ErrorHandler:

        strErrorMsg = strErrorMsg & ErrorToString()

        '异常回返
        Delete = False
    End Function

    '============ 接口方法结束 ====================================

    '从数据库中读入数据
    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        ' The caller, LoadFromDB, decides what a False result means. This method only reports
        ' whether a row was found and copied.
        On Error GoTo ErrorHandler

        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset

        '生成查询SQL
        strSQL = "Select * From MyJob Where JobID = " & lKey
        '执行查询
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

        With rsTemp
            ' No row for the key: the recordset is closed here and the fields keep their previous
            ' values.
            If .EOF = True Then
                '记录集中没有记录
                LoadDataFromDB = False
                .Close()
                Exit Function
            Else
                LoadDataFromDB = True
            End If

            '填入基本信息
            Me.strJobCode = G_objService.SB_MyTrim(.Fields("JobCode").Value)
            Me.lJobType = G_objService.SB_MyVal(.Fields("JobType").Value)
            Me.lUrgenType = G_objService.SB_MyVal(.Fields("UrgenType").Value)
            Me.strCustomerNo = G_objService.SB_MyTrim(.Fields("CustomerNo").Value)
            Me.strProductNo = G_objService.SB_MyTrim(.Fields("ProductNo").Value)
            Me.strDepartmentNo = G_objService.SB_MyTrim(.Fields("DepartmentNo").Value)
            Me.strJobDesc = G_objService.SB_MyTrim(.Fields("JobDesc").Value)
            Me.strOverDesc = G_objService.SB_MyTrim(.Fields("OverDesc").Value)
            Me.dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            Me.strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            Me.strToPersonNo = G_objService.SB_MyTrim(.Fields("ToPersonNo").Value)
            Me.lOverFlag = G_objService.SB_MyVal(.Fields("OverFlag").Value)
            Me.dtOverDate = G_objService.DB_MyDate(.Fields("OverDate").Value)
            Me.strOverPersonNo = G_objService.SB_MyTrim(.Fields("OverPersonNo").Value)
            Me.strJobNote = G_objService.SB_MyTrim(.Fields("JobNote").Value)
            Me.lCheckFlag = G_objService.SB_MyVal(.Fields("CheckFlag").Value)
            Me.dtCheckDate = G_objService.DB_MyDate(.Fields("CheckDate").Value)
            Me.strCheckPersonNo = G_objService.SB_MyTrim(.Fields("CheckPersonNo").Value)
        End With
        rsTemp.Close()

        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString
        LoadDataFromDB = False
        ' rsTemp may be Nothing if DB_ExecSelectSQL raised an error, and may already be closed if
        ' the error came after a Close, so both are checked before closing.
        If Not rsTemp Is Nothing Then
            If (rsTemp.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
                rsTemp.Close()
            End If
        End If
    End Function

    '生成修改数据SQL
    Private Function GetUpdateSQL() As String
        ' Builds one UPDATE with every column. Strings go through SB_FormatSQLString and single
        ' quotes, integers are inlined, and dates use yyyy-MM-dd HH:mm:ss. For example, JobType 3
        ' gives JobType=3, and a cleared MakingDate gives MakingDate='1900-01-01 00:00:00'. The
        ' last column has no trailing comma before the WHERE.
        Dim strSQL As String

        strSQL = "Update MyJob Set "
        strSQL = strSQL & "JobCode='" & G_objService.SB_FormatSQLString(Me.strJobCode) & "',"
        strSQL = strSQL & "JobType=" & Me.lJobType & ","
        strSQL = strSQL & "UrgenType=" & Me.lUrgenType & ","
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(Me.strCustomerNo) & "',"
        strSQL = strSQL & "ProductNo='" & G_objService.SB_FormatSQLString(Me.strProductNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        strSQL = strSQL & "JobDesc='" & G_objService.SB_FormatSQLString(Me.strJobDesc) & "',"
        strSQL = strSQL & "OverDesc='" & G_objService.SB_FormatSQLString(Me.strOverDesc) & "',"
        strSQL = strSQL & "MakingDate='" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strSQL = strSQL & "ToPersonNo='" & G_objService.SB_FormatSQLString(Me.strToPersonNo) & "',"
        strSQL = strSQL & "OverFlag=" & Me.lOverFlag & ","
        strSQL = strSQL & "OverDate='" & Format(Me.dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(Me.strOverPersonNo) & "',"
        strSQL = strSQL & "JobNote='" & G_objService.SB_FormatSQLString(Me.strJobNote) & "',"
        strSQL = strSQL & "CheckFlag=" & Me.lCheckFlag & ","
        strSQL = strSQL & "CheckDate='" & Format(Me.dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(Me.strCheckPersonNo) & "'"
        strSQL = strSQL & " Where JobID=" & Me.lJobID
        GetUpdateSQL = strSQL
    End Function

    '生成插入数据SQL
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the Values list below must stay in the same order and count. JobID
        ' is in neither list, and SaveToDB takes the new ID from DB_GetInsertID's return value.
        strSQL = "Insert Into MyJob ("
        strSQL = strSQL & "JobCode"
        strSQL = strSQL & ",JobType"
        strSQL = strSQL & ",UrgenType"
        strSQL = strSQL & ",CustomerNo"
        strSQL = strSQL & ",ProductNo"
        strSQL = strSQL & ",DepartmentNo"
        strSQL = strSQL & ",JobDesc"
        strSQL = strSQL & ",OverDesc"
        strSQL = strSQL & ",MakingDate"
        strSQL = strSQL & ",MakingPersonNo"
        strSQL = strSQL & ",ToPersonNo"
        strSQL = strSQL & ",OverFlag"
        strSQL = strSQL & ",OverDate"
        strSQL = strSQL & ",OverPersonNo"
        strSQL = strSQL & ",JobNote"
        strSQL = strSQL & ",CheckFlag"
        strSQL = strSQL & ",CheckDate"
        strSQL = strSQL & ",CheckPersonNo"
        strSQL = strSQL & ") Values("
        ' Values follow the same formatting as GetUpdateSQL, so a field that is added there needs
        ' matching entries in both lists here.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strJobCode) & "',"
        strSQL = strSQL & "" & Me.lJobType & ","
        strSQL = strSQL & "" & Me.lUrgenType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strProductNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strJobDesc) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOverDesc) & "',"
        strSQL = strSQL & "'" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strToPersonNo) & "',"
        strSQL = strSQL & "" & Me.lOverFlag & ","
        strSQL = strSQL & "'" & Format(Me.dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strJobNote) & "',"
        strSQL = strSQL & "" & Me.lCheckFlag & ","
        strSQL = strSQL & "'" & Format(Me.dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCheckPersonNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清除数据项目
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets the status as well as the data. Calling this on a loaded object therefore makes
        ' the next SaveToDB insert a new row rather than update the old one.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSC_NEW

        lJobID = -1
        strJobCode = ""
        lJobType = 0
        lUrgenType = 0
        strCustomerNo = ""
        strProductNo = ""
        strDepartmentNo = ""
        strJobDesc = ""
        strOverDesc = ""
        ' The same date is used for all three date fields, so it marks an unset date both in
        ' memory and in any row saved without a real date.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strToPersonNo = ""
        lOverFlag = 0
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        strJobNote = ""
        lCheckFlag = 0
        dtCheckDate = CDate("1900-01-01")
        strCheckPersonNo = ""

    End Sub

    '缺省设置数据项目
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '改变对象状态
    Private Sub ChangeObjStatus()
        ' Only EXIST becomes MODIFY. NEW stays NEW, so edits made before the first save still lead
        ' to an insert. NONE stays NONE, which SaveToDB then rejects.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OSC_NEW
                '新建状态维持不变
            Case CalvoBex.SysConst.SysObjStatusConstants.OSC_MODIFY
                '修改状态维持不变
            Case CalvoBex.SysConst.SysObjStatusConstants.OSC_EXIST
                '原有状态改变为修改
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSC_MODIFY
            Case CalvoBex.SysConst.SysObjStatusConstants.OSC_NONE
                '无状态维持不变
        End Select
    End Sub

    '对流水帐号的处理
    Private Sub SetFlowNo()
        Dim strFlowNo As String

        ' A JobCode set by the caller is kept. Only an empty code is replaced by the value
        ' FL_GenerateFlowNo returns for the arguments 2500 and an empty string.
        If Me.strJobCode = "" Then
            strFlowNo = G_objService.FL_GenerateFlowNo(2500, "")
            Me.strJobCode = strFlowNo
        End If
    End Sub

    '帐单处理
    Public Function OverJob(ByVal lOprate As Integer, _
                             ByVal lMyJobID As Integer) As Boolean
        Dim strSQL As String
        Dim bResult As Boolean

        strSQL = ""
        bResult = False

        ' An operation of 0 is rejected with a message. Values other than 1 and 2 pass this check
        ' but build no SQL below, so they return False with no message.
        If lOprate = 0 Then
            OverJob = False
            strErrorMsg = "必须选择进行的操作!"
            Exit Function
        End If

        ' The check is on this object's status, not on the target row. The row changed is the one
        ' named by lMyJobID, whatever data this object holds.
        If Me.lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.OSC_NEW Then
            OverJob = False
            strErrorMsg = "帐单当前必须为新增!"
            Exit Function
        End If

        ' An ID of zero or below skips the update and returns False without a message.
        If lMyJobID > 0 Then

            Select Case lOprate
                Case 1
                    ' Operation 1 stamps OverFlag, OverDate (now) and OverPersonNo (from
                    ' LG_GetParaStr(101)). The OverFlag=0 condition stops a row that is already
                    ' finished from being stamped again.
                    strSQL = "Update MyJob Set OverFlag=1," _
                            & "OverDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "'," _
                            & "OverPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "'" _
                            & " Where " _
                            & "(JobID=" & lMyJobID & ")" _
                            & " And OverFlag=0"
                Case 2
                    ' Operation 2 does the same for the check columns, guarded by CheckFlag=0.
                    strSQL = "Update MyJob Set CheckFlag=1," _
                            & "CheckDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "'," _
                            & "CheckPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "'" _
                            & " Where " _
                            & "(JobID=" & lMyJobID & ")" _
                            & " And CheckFlag=0"
            End Select

            If Len(strSQL) > 0 Then
                bResult = G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If
        End If

        ' Returns the result of DB_ExecUpdateSQL. The in-memory flag, date and person fields are
        ' not refreshed, so callers must reload to see the new values.
        OverJob = bResult
    End Function

End Class
