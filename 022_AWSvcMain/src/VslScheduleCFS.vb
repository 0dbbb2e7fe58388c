' Keeps one VslScheduleCFS row in memory and moves it to and from the database through the
' G_objService connection given by SetService. A status field drives the flow. ClearData starts a
' blank record in NewStatus, and LoadFromDB fills the fields and marks them ROStatus. Any property
' setter that really changes a value turns ROStatus into UpdateStatus, and SaveToDB picks an
' INSERT or UPDATE from that status and then returns to ROStatus. After a successful insert or
' update, and after a delete whose ScheduleIndex is above zero, ExecProcedure is called with the
' ScheduleIndex. Failures are not raised to callers; they come back as a False result, in most
' paths with text appended to ErrorMessage.
Option Strict Off
Option Explicit On 

Imports CalvoBex.SysConst

Public Class VslScheduleCFS
	Inherits CalvoBex.SysBaseCargo
	
    '船舶配载记录状态
    Private lObjStatus As SysObjStatusConstants
    '错误信息
    Private strErrorMsg As String
    '船舶配载记录索引值
    Private lScheduleCFSID As Integer
    '配载值
    Private lScheduleIndex As Integer
    '理货公司编号
    Private strStockCompanyNo As String
    '理货截单日期
    Private dtStockCutDate As Date
    '理货截单时间
    Private strStockCutTime As String

	
	''' <summary>
	''' Every instance starts as a blank NewStatus record with ScheduleCFSID -1, so calling SaveToDB
	''' without a load performs an insert.
	''' </summary>
	Public Sub New()
		'建立时缺省设置
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' The service is stored only when it reports a live connection; on False the previously
	''' assigned G_objService stays in place, and every database method below depends on it.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			' The status is assigned directly, without clearing fields or calling ChangeObjStatus.
			' A caller can therefore force UpdateStatus to make SaveToDB issue an UPDATE for the
			' current ScheduleCFSID.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	Public Property ScheduleCFSID() As Integer
		Get
            Return lScheduleCFSID
		End Get
		Set(ByVal Value As Integer)
			' Changing the key leaves the status alone. Setting it and then calling LoadFromDB()
			' with no argument loads that row, because LoadFromDB falls back to lScheduleCFSID.
			lScheduleCFSID = Value
		End Set
	End Property
	
    Public Property ScheduleIndex() As Integer
        Get
            Return lScheduleIndex
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change calls ChangeObjStatus. Assigning the value already held keeps a
            ' loaded record in ROStatus, so SaveToDB then writes nothing; the same holds for every
            ' setter below.
            If lScheduleIndex <> Value Then
                lScheduleIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockCompanyNo() As String
        Get
            Return strStockCompanyNo
        End Get
        Set(ByVal Value As String)
            If strStockCompanyNo <> Value Then
                strStockCompanyNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockCutDate() As Date
        Get
            Return dtStockCutDate
        End Get
        Set(ByVal Value As Date)
            If dtStockCutDate <> Value Then
                dtStockCutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockCutTime() As String
        Get
            Return strStockCutTime
        End Get
        Set(ByVal Value As String)
            If strStockCutTime <> Value Then
                strStockCutTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
    '装入船舶配载记录
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error jumps to L1, which clears the object and returns False instead of
        ' raising.
        On Error GoTo L1

        '没有输入船舶配载记录编号时，装入缺省记录
        If lKey < 0 Then lKey = lScheduleCFSID

        ' With no argument and a blank object (ScheduleCFSID -1 after ClearData), the method
        ' returns False at the next line without touching the fields or ErrorMessage.
        LoadFromDB = False
        '没有输入船舶配载记录编号时，退出
        If lKey < 0 Then	Exit Function

        If G_objService.DB_IsConnect Then
            '装入船舶配载记录信息
            If LoadDataFromDB(lKey) Then
                '装入船舶配载记录的相关信息
                lScheduleCFSID = lKey
                LoadFromDB = True
            Else
                ' A key with no matching row also goes to L1, so the object ends up cleared as if
                ' newly created.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' This is reached only after a successful load; the fields now match the database, so an
        ' immediate SaveToDB does nothing.
        lObjStatus = SysObjStatusConstants.ROStatus
        Exit Function
L1: 
        ' On failure every field is reset, ScheduleCFSID goes to -1 and the status to NewStatus,
        ' so the values held before the call are lost.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
	
	''' <summary>
	''' Turns a stored row into a template for a new one: the fields keep the row's values, but
	''' ScheduleCFSID becomes -1 and the status NewStatus, so the next SaveToDB inserts a fresh row.
	''' Example: after LoadFromDB(42), CopyFromDB() finds key 42 already loaded in ROStatus and
	''' skips the reload, and SaveToDB then inserts and stores the new key.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		If lKey < 0 Then	lKey = lScheduleCFSID
		
		If lKey < 0 Then
			CopyFromDB = False
        ElseIf lKey = lScheduleCFSID And lObjStatus = SysObjStatusConstants.ROStatus Then
            lScheduleCFSID = -1
            lObjStatus = SysObjStatusConstants.NewStatus
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) Then 
            lScheduleCFSID = -1
            lObjStatus = SysObjStatusConstants.NewStatus
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
    End Function

    '保存综合船舶船舶配载记录
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            ' ROPtrStatus and any other value fall through to Case Else and fail.
            Select Case lObjStatus
                Case SysObjStatusConstants.NewStatus
                    strSQL = GetInsertSQL
                    ' DB_GetInsertID returns the new row's key; anything not above zero is treated
                    ' as a failed insert.
                    lScheduleCFSID = G_objService.DB_GetInsertID(strSQL, False)
                    If lScheduleCFSID > 0 Then
                        '设置状态
                        lObjStatus = SysObjStatusConstants.ROStatus
                        SaveToDB = True

                        ' Runs after the row is written and the status is set. The second argument
                        ' is 0 here, 1 after an update and 2 after a delete. Its result is not
                        ' checked, so SaveToDB still returns True.
                        ExecProcedure(G_objService, 8, 0, lScheduleIndex, 0, "", "")
                    Else
                        '新增数据错误
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.UpdateStatus
                    strSQL = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        '设置状态
                        lObjStatus = SysObjStatusConstants.ROStatus
                        SaveToDB = True

                        ExecProcedure(G_objService, 8, 1, lScheduleIndex, 0, "", "")
                    Else
                        '更新数据错误
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.ROStatus
                    ' Nothing has changed since the last load or save, so success is reported
                    ' without touching the database.
                    SaveToDB = True

                Case Else
                    '错误的当前状态
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1: 
        ' The failure text is appended to any message set above and to messages left by earlier
        ' calls, since ClearData does not reset it.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by key, defaulting to the current ScheduleCFSID. Any other key also replaces the
    ''' fields held in memory, because that row is loaded first.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1

        '没有输入编号时，使用缺省编号
        If lKey < 0 Then lKey = lScheduleCFSID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The row is loaded first so that lScheduleIndex is known for ExecProcedure. The load
            ' result is ignored; if it fails, ClearData leaves lScheduleIndex at 0 and the
            ' procedure call below is skipped.
            LoadFromDB(lKey)
            '生成删除SQL语句
            strSQL = "Delete From VslScheduleCFS " & "Where ScheduleCFSID= " & lKey
            '执行SQL语句
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.NewStatus
                Delete = True

                If lScheduleIndex > 0 Then
                    ExecProcedure(G_objService, 8, 2, lScheduleIndex, 0, "", "")
                End If
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete the object is blank again, with ScheduleCFSID -1 and
        ' NewStatus.
        ClearData()
        Exit Function
L1: 
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row for lKey into the fields through the service's conversion helpers, and returns
    ''' False with no message of its own when no row matches. The recordset is closed on each path,
    ''' including the error handler when it is still open.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        On Error GoTo L0

        strSQL = "Select * From VslScheduleCFS " & "Where ScheduleCFSID = " & lKey
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        With rsTemp
            If .EOF = True Then
                LoadDataFromDB = False
                rsTemp.Close()
                Exit Function
            End If
            LoadDataFromDB = True

            lScheduleIndex = G_objService.SB_MyVal(.Fields("ScheduleIndex").Value)
            strStockCompanyNo = G_objService.SB_MyTrim(.Fields("StockCompanyNo").Value)
            dtStockCutDate = G_objService.DB_MyDate(.Fields("StockCutDate").Value)
            strStockCutTime = G_objService.SB_MyTrim(.Fields("StockCutTime").Value)
            rsTemp.Close()
        End With
        Exit Function
L0: 
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
        LoadDataFromDB = False
    End Function
	
	''' <summary>
	''' Writes every field back, keyed on the current lScheduleCFSID. String fields pass through
	''' SB_FormatSQLString and are quoted, numbers are concatenated bare, and the date is rendered
	''' as yyyy-MM-dd HH:mm:ss text.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strTemp As String
		'生成船舶配载记录信息的更新SQL语句
		strTemp = "Update VslScheduleCFS Set "
		
		strTemp = strTemp & "ScheduleIndex=" & lScheduleIndex & ","
		strTemp = strTemp & "StockCompanyNo='" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
		strTemp = strTemp & "StockCutDate='" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "StockCutTime='" & G_objService.SB_FormatSQLString(strStockCutTime) & "'"
		strTemp = strTemp & " Where ScheduleCFSID=" & lScheduleCFSID
		GetUpdateSQL = strTemp
	End Function
	
	''' <summary>
	''' Uses the same column order and formatting as GetUpdateSQL and leaves ScheduleCFSID to the
	''' database; SaveToDB reads the new key back through DB_GetInsertID.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strTemp As String
		'生成船舶船舶配载记录的新增SQL语句
		strTemp = "Insert Into VslScheduleCFS ("
		
		strTemp = strTemp & "ScheduleIndex,"
		strTemp = strTemp & "StockCompanyNo,"
		strTemp = strTemp & "StockCutDate,"
        strTemp = strTemp & "StockCutTime"
		strTemp = strTemp & ") Values("
		strTemp = strTemp & lScheduleIndex & ","
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
		strTemp = strTemp & "'" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strStockCutTime) & "'"
		strTemp = strTemp & ")"
		GetInsertSQL = strTemp
	End Function
	
	''' <summary>
	''' This method is public, so callers can reset the object directly. Dates default to
	''' 1900-01-01, and ScheduleIndex defaults to 0, which Delete treats as nothing to pass to
	''' ExecProcedure.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysObjStatusConstants.NewStatus
        lScheduleCFSID = -1
        lScheduleIndex = 0
        strStockCompanyNo = ""
        dtStockCutDate = CDate("1900-01-01")
        strStockCutTime = ""
	End Sub

	Private Sub SetDefaultNew()
		'建立时缺省设置
		ClearData()
	End Sub
	
	'状态转化
	Private Sub ChangeObjStatus()
		' Only ROStatus changes, to UpdateStatus. A NewStatus record stays NewStatus, so edits
		' before the first save still lead to an INSERT, and UpdateStatus and ROPtrStatus are left
		' unchanged.
		Select Case lObjStatus
			Case SysObjStatusConstants.NewStatus
				'什么也不做
			Case SysObjStatusConstants.ROPtrStatus
				'什么也不做
			Case SysObjStatusConstants.ROStatus
				lObjStatus = SysObjStatusConstants.UpdateStatus
			Case SysObjStatusConstants.UpdateStatus
				'什么也不做
		End Select
	End Sub
End Class
