' Holds one VslSchedulePort row with eleven data fields in memory and moves it to and from the
' database through the G_objService connection given by SetService. It follows the same status
' cycle as the CFS record. ClearData sets NewStatus, LoadFromDB sets ROStatus, and a setter that
' really changes a value turns ROStatus into UpdateStatus. SaveToDB inserts or updates according
' to the status and returns to ROStatus. Inserts, updates, and deletes with a ScheduleIndex above
' zero are followed by ExecProcedure. SchedulePortID is read-only, so a record is chosen by
' passing a key to LoadFromDB, CopyFromDB or Delete.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

Public Class VslSchedulePort
	Inherits CalvoBex.SysBaseCargo
	
    '船舶配载记录状态
    Private lObjStatus As SysObjStatusConstants
    '错误信息
    Private strErrorMsg As String
    '船舶配载记录索引值
    Private lSchedulePortID As Integer
    '配载值
    Private lScheduleIndex As Integer
    '卸空港口编号
    Private strDischargePortNo As String
    '抵锚日期
    Private dtReachDate As Date
    '直靠码头类型
    Private lDirectType As Integer
    '挂靠说明
    Private strPortNote As String
    '港口类型
    Private lPortType As Integer
    '船舶配载港口类型
    Private lSchedulePortType As Integer
    '港务代理编号
    Private strAgentNo As String
    '离锚日期
    Private dtLeaveDate As Date
    '口岸编号
    Private strPortRegionNo As String
    '顺序值
    Private lOrderIdx As Integer

	''' <summary>
	''' Starts as a blank NewStatus record with SchedulePortID -1 and both dates at 1900-01-01.
	''' </summary>
	Public Sub New()
		'建立时缺省设置
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' The parameter is never reassigned, so ByRef has no effect on the caller here. A disconnected
	''' service is rejected and the previous G_objService is kept.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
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
			If lObjStatus <> Value Then
				' ChangeObjStatus runs first, but the assignment that follows overwrites its
				' result, so the new status is exactly Value.
				ChangeObjStatus()
				lObjStatus = Value
				' Setting NewStatus also clears every field and sets SchedulePortID to -1 through
				' SetDefaultNew, so assign the status before filling fields, not after.
				If lObjStatus = SysObjStatusConstants.NewStatus Then
					'建立时缺省设置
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
	
	''' <summary>
	''' Only LoadFromDB, a successful insert in SaveToDB, and ClearData change this key.
	''' </summary>
	Public ReadOnly Property SchedulePortID() As Integer
		Get
			SchedulePortID = lSchedulePortID
		End Get
	End Property
	
	Public Property ScheduleIndex() As Integer
		Get
			ScheduleIndex = lScheduleIndex
		End Get
		Set(ByVal Value As Integer)
			' Only a real change calls ChangeObjStatus. Reassigning the same value keeps a loaded
			' record in ROStatus, and every setter in this class follows that rule.
			If lScheduleIndex <> Value Then
				lScheduleIndex = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DischargePortNo() As String
		Get
			DischargePortNo = strDischargePortNo
		End Get
		Set(ByVal Value As String)
			If strDischargePortNo <> Value Then
				strDischargePortNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReachDate() As Date
		Get
			ReachDate = dtReachDate
		End Get
		Set(ByVal Value As Date)
			If dtReachDate <> Value Then
				dtReachDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DirectType() As Integer
		Get
			DirectType = lDirectType
		End Get
		Set(ByVal Value As Integer)
			If lDirectType <> Value Then
				lDirectType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PortNote() As String
		Get
			PortNote = strPortNote
		End Get
		Set(ByVal Value As String)
			If strPortNote <> Value Then
				strPortNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PortType() As Integer
		Get
			PortType = lPortType
		End Get
		Set(ByVal Value As Integer)
			If lPortType <> Value Then
				lPortType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SchedulePortType() As Integer
		Get
			SchedulePortType = lSchedulePortType
		End Get
		Set(ByVal Value As Integer)
			If lSchedulePortType <> Value Then
				lSchedulePortType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property AgentNo() As String
		Get
			AgentNo = strAgentNo
		End Get
		Set(ByVal Value As String)
			If strAgentNo <> Value Then
				strAgentNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property LeaveDate() As Date
		Get
			LeaveDate = dtLeaveDate
		End Get
		Set(ByVal Value As Date)
			If dtLeaveDate <> Value Then
				dtLeaveDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PortRegionNo() As String
		Get
			PortRegionNo = strPortRegionNo
		End Get
		Set(ByVal Value As String)
			If strPortRegionNo <> Value Then
				strPortRegionNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
    Public Property OrderIdx() As Integer
        Get
            OrderIdx = lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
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
        If lKey < 0 Then lKey = lSchedulePortID

        ' With no argument and a blank object (SchedulePortID -1), the method returns False at the
        ' next line without touching the fields or ErrorMessage.
        LoadFromDB = False
        '没有输入船舶配载记录编号时，退出
        If lKey < 0 Then	Exit Function

        If G_objService.DB_IsConnect Then
            '装入船舶配载记录信息
            If LoadDataFromDB(lKey) Then
                '装入船舶配载记录的相关信息
                lSchedulePortID = lKey
                LoadFromDB = True
            Else
                ' A key with no matching row also goes to L1, leaving the object cleared.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' This is reached only after a successful load, so a following SaveToDB writes nothing
        ' until a field changes.
        lObjStatus = SysObjStatusConstants.ROStatus
        Exit Function
L1: 
        ' On failure every field is reset and the status becomes NewStatus, so the values held
        ' before the call are lost.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
	
	''' <summary>
	''' Makes the loaded row a template for an insert by setting NewStatus. SchedulePortID keeps the
	''' source key until SaveToDB replaces it with the key returned for the new row. Example: after
	''' LoadFromDB(7), CopyFromDB() reports 7 until a save gives the copy its own key.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		If lKey < 0 Then	lKey = lSchedulePortID
		
		If lKey < 0 Then
			CopyFromDB = False
        ElseIf lKey = lSchedulePortID And lObjStatus = SysObjStatusConstants.ROStatus Then
            ' Same key, already loaded and unedited: there is no reload, only the status changes.
            lObjStatus = SysObjStatusConstants.NewStatus
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) Then 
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
            ' NewStatus inserts, UpdateStatus updates and ROStatus does nothing. ROPtrStatus and
            ' anything else reach Case Else and fail.
            Select Case lObjStatus
                Case SysObjStatusConstants.NewStatus
                    strSQL = GetInsertSQL
                    ' DB_GetInsertID returns the new key; a result of zero or less counts as a
                    ' failed insert.
                    lSchedulePortID = G_objService.DB_GetInsertID(strSQL, False)
                    If lSchedulePortID > 0 Then
                        '设置状态
                        lObjStatus = SysObjStatusConstants.ROStatus
                        SaveToDB = True

                        ' The second argument is 0 here, 1 after an update and 2 after a delete.
                        ' The call's result is not checked, so SaveToDB still returns True.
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
                    ' No change since the last load or save, so success is reported without a
                    ' database call.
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
        ' The failure text is appended to any message set above and to earlier ones, since nothing
        ' here resets strErrorMsg.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by key, defaulting to the current SchedulePortID; passing another key first loads
    ''' that row over the current fields.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1

        '没有输入编号时，使用缺省编号
        If lKey < 0 Then lKey = lSchedulePortID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The row is loaded first so that lScheduleIndex is known for ExecProcedure. The
            ' result is ignored, and a failed load leaves lScheduleIndex at 0.
            LoadFromDB(lKey)
            '生成删除SQL语句
            strSQL = "Delete VslSchedulePort " & "Where SchedulePortID= " & lKey
            '执行SQL语句
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.NewStatus
                Delete = True

                ' Skipped when ScheduleIndex is 0, which is also the value left after a failed
                ' load above.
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
        ' After a successful delete the object is blank again, with SchedulePortID -1 and
        ' NewStatus.
        ClearData()
        Exit Function
L1: 
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
	
	''' <summary>
	''' Reads the row for lKey into all eleven fields through the service's conversion helpers, and
	''' returns False without a message of its own when no row matches. The recordset is closed on
	''' each path, including the error handler when it is still open.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim rsTemp As ADODB.Recordset
		Dim strSQL As String
		On Error GoTo L0
		
		strSQL = "Select * From VslSchedulePort " & "Where SchedulePortID = " & lKey
		rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
		With rsTemp
			If .EOF = True Then
				LoadDataFromDB = False
				rsTemp.Close()
				Exit Function
			End If
			LoadDataFromDB = True
			
			lScheduleIndex = G_objService.SB_MyVal(.Fields("ScheduleIndex").Value)
			strDischargePortNo = G_objService.SB_MyTrim(.Fields("DischargePortNo").Value)
			dtReachDate = G_objService.DB_MyDate(.Fields("ReachDate").Value)
			lDirectType = G_objService.SB_MyVal(.Fields("DirectType").Value)
			strPortNote = G_objService.SB_MyTrim(.Fields("PortNote").Value)
			lPortType = G_objService.SB_MyVal(.Fields("PortType").Value)
			lSchedulePortType = G_objService.SB_MyVal(.Fields("SchedulePortType").Value)
			strAgentNo = G_objService.SB_MyTrim(.Fields("AgentNo").Value)
			dtLeaveDate = G_objService.DB_MyDate(.Fields("LeaveDate").Value)
			strPortRegionNo = G_objService.SB_MyTrim(.Fields("PortRegionNo").Value)
            lOrderIdx = G_objService.SB_MyVal(.Fields("OrderIdx").Value)
			rsTemp.Close()
		End With
		Exit Function
L0: 
		strErrorMsg = strErrorMsg & ErrorToString()
		If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Writes every field back, keyed on the current lSchedulePortID. Strings go through
	''' SB_FormatSQLString and are quoted, integers are concatenated bare, and both dates become
	''' yyyy-MM-dd HH:mm:ss text.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strTemp As String
		'生成船舶配载记录信息的更新SQL语句
		strTemp = "Update VslSchedulePort Set "
		
		strTemp = strTemp & "ScheduleIndex=" & lScheduleIndex & ","
		strTemp = strTemp & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
		strTemp = strTemp & "ReachDate='" & Format(dtReachDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "DirectType=" & lDirectType & ","
		strTemp = strTemp & "PortNote='" & G_objService.SB_FormatSQLString(strPortNote) & "',"
		strTemp = strTemp & "PortType=" & lPortType & ","
		strTemp = strTemp & "SchedulePortType=" & lSchedulePortType & ","
		strTemp = strTemp & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
		strTemp = strTemp & "LeaveDate='" & Format(dtLeaveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "PortRegionNo='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        ' OrderIdx is the last SET column, so it carries no trailing comma before the WHERE
        ' clause.
        strTemp = strTemp & "OrderIdx=" & lOrderIdx & ""
		strTemp = strTemp & " Where SchedulePortID=" & lSchedulePortID
		GetUpdateSQL = strTemp
	End Function
	
	''' <summary>
	''' SchedulePortID is left to the database; SaveToDB reads it back through DB_GetInsertID.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strTemp As String
		'生成船舶船舶配载记录的新增SQL语句
		strTemp = "Insert Into VslSchedulePort ("
		
		strTemp = strTemp & "ScheduleIndex,"
		strTemp = strTemp & "DischargePortNo,"
		strTemp = strTemp & "ReachDate,"
		strTemp = strTemp & "DirectType,"
		strTemp = strTemp & "PortNote,"
		strTemp = strTemp & "PortType,"
		strTemp = strTemp & "SchedulePortType,"
		strTemp = strTemp & "AgentNo,"
		strTemp = strTemp & "LeaveDate,"
        strTemp = strTemp & "PortRegionNo,"
        strTemp = strTemp & "OrderIdx"
		strTemp = strTemp & ") Values("
		' Values follow the column list above one to one. Adding a column means changing both
		' lists and GetUpdateSQL together.
		strTemp = strTemp & lScheduleIndex & ","
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
		strTemp = strTemp & "'" & Format(dtReachDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & lDirectType & ","
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPortNote) & "',"
		strTemp = strTemp & lPortType & ","
		strTemp = strTemp & lSchedulePortType & ","
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
		strTemp = strTemp & "'" & Format(dtLeaveDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strTemp = strTemp & lOrderIdx & ""
		strTemp = strTemp & ")"
		GetInsertSQL = strTemp
	End Function
	
    ''' <summary>
    ''' Reached from SetDefaultNew, a failed LoadFromDB, a successful Delete, and the ObjStatus
    ''' setter when it is given NewStatus. Both dates default to 1900-01-01 and all integers to 0.
    ''' </summary>
    Private Sub ClearData()
        lObjStatus = SysObjStatusConstants.NewStatus
        lSchedulePortID = -1
        lScheduleIndex = 0
        strDischargePortNo = ""
        dtReachDate = CDate("1900-01-01")
        lDirectType = 0
        strPortNote = ""
        lPortType = 0
        lSchedulePortType = 0
        strAgentNo = ""
        dtLeaveDate = CDate("1900-01-01")
        strPortRegionNo = ""
        lOrderIdx = 0
    End Sub

    ''' <summary>
    ''' Runs at construction and whenever ObjStatus is set to NewStatus.
    ''' </summary>
    Private Sub SetDefaultNew()
        '建立时缺省设置
        ClearData()
    End Sub
	
	'状态转化
	Private Sub ChangeObjStatus()
		' Only ROStatus changes, to UpdateStatus. NewStatus stays NewStatus, so edits before the
		' first save still insert, and UpdateStatus and ROPtrStatus are left as they are.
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
