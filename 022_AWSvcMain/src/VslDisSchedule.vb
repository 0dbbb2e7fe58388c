' Holds one row of the VslDisSchedule table in memory and moves it to and from the database
' through the G_objService reference, which SetService must set to a connected service before any
' database call. Property setters mark a loaded record as modified. SaveToDB reads that status to
' choose an INSERT with a generated code, an UPDATE, or no write. LoadFromDB fills the fields and
' marks the object existing; CopyFromDB loads a row and then detaches it so the next save creates
' a new row; Delete removes a row by ID and resets the object. Failures return False and append
' text to ErrorMessage.
Option Strict Off
Option Explicit On
Imports ADODB

Public Class VslDisSchedule
	Inherits CalvoBex.SysBaseCargo
	'对象状态
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	'错误信息
	Private strErrorMsg As String
	
	'属性
	Private lDisScheduleID As Integer
	Private strLoadingPortNo As String
	Private strDeliveryPortNo As String
	Private strVessleName As String
	Private strVoyage As String
	Private strDeliAgentNo As String
	Private dtDisETA As Date
	Private dtDisETD As Date
	Private dtDestETA As Date
	Private dtCutDate As Date
	Private strDisNote As String
	Private strDisAgentNo As String
	Private lOrderBillID As Integer
	Private strDisCode As String
	
	Public Sub New()
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' The service is stored only when it reports a connection, so a disconnected service leaves
	''' any earlier reference in place.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect = True Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' Lets callers force a state, for example OBJ_MODIFIED so that SaveToDB issues an
			' UPDATE without any field change.
			If ObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	''' <summary>
	''' Unlike the other setters, this one does not call ChangeObjStatus, so assigning only an ID
	''' gives SaveToDB nothing new to write; it is also the default key for LoadFromDB, CopyFromDB
	''' and Delete.
	''' </summary>
	Public Property DisScheduleID() As Integer
		Get
			DisScheduleID = lDisScheduleID
		End Get
		Set(ByVal Value As Integer)
			lDisScheduleID = Value
		End Set
	End Property
	Public Property LoadingPortNo() As String
		Get
			LoadingPortNo = strLoadingPortNo
		End Get
		Set(ByVal Value As String)
			' Comparing first means assigning the same value leaves an OBJ_EXIST record unmarked,
			' so SaveToDB skips the UPDATE.
			If strLoadingPortNo <> Value Then
				strLoadingPortNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DeliveryPortNo() As String
		Get
			DeliveryPortNo = strDeliveryPortNo
		End Get
		Set(ByVal Value As String)
			If strDeliveryPortNo <> Value Then
				strDeliveryPortNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property VessleName() As String
		Get
			VessleName = strVessleName
		End Get
		Set(ByVal Value As String)
			If strVessleName <> Value Then
				strVessleName = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property Voyage() As String
		Get
			Voyage = strVoyage
		End Get
		Set(ByVal Value As String)
			If strVoyage <> Value Then
				strVoyage = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DeliAgentNo() As String
		Get
			DeliAgentNo = strDeliAgentNo
		End Get
		Set(ByVal Value As String)
			If strDeliAgentNo <> Value Then
				strDeliAgentNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DisETA() As Date
		Get
			DisETA = dtDisETA
		End Get
		Set(ByVal Value As Date)
			If dtDisETA <> Value Then
				dtDisETA = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DisETD() As Date
		Get
			DisETD = dtDisETD
		End Get
		Set(ByVal Value As Date)
			If dtDisETD <> Value Then
				dtDisETD = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DestETA() As Date
		Get
			DestETA = dtDestETA
		End Get
		Set(ByVal Value As Date)
			If dtDestETA <> Value Then
				dtDestETA = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CutDate() As Date
		Get
			CutDate = dtCutDate
		End Get
		Set(ByVal Value As Date)
			If dtCutDate <> Value Then
				dtCutDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DisNote() As String
		Get
			DisNote = strDisNote
		End Get
		Set(ByVal Value As String)
			If strDisNote <> Value Then
				strDisNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DisAgentNo() As String
		Get
			DisAgentNo = strDisAgentNo
		End Get
		Set(ByVal Value As String)
			If strDisAgentNo <> Value Then
				strDisAgentNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' Stored as an Integer and written unquoted into SQL; ClearData sets it to -1.
	''' </summary>
	Public Property OrderBillID() As Integer
		Get
			OrderBillID = lOrderBillID
		End Get
		Set(ByVal Value As Integer)
			If lOrderBillID <> Value Then
				lOrderBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DisCode() As String
		Get
			DisCode = strDisCode
		End Get
		Set(ByVal Value As String)
			If strDisCode <> Value Then
				strDisCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' A negative lKey falls back to the current ID, so with lKey = -1 and DisScheduleID = 42 row
	''' 42 is loaded.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'功能：按照传入的关键字进行单笔数据的载入
		
		'参数：@lKey , 调度ID
		'@LoadFromDB , 是否成功
		
		'版本号：AW.01.00
		'时间：2001-9-28
		
		On Error GoTo L1
		
		If lKey < 0 Then
			lKey = lDisScheduleID
		End If
		
		' With no usable key the function returns False at once, leaving the fields, status and
		' ErrorMessage unchanged.
		If lKey < 0 Then
			Exit Function
		End If
		
		LoadFromDB = False
		
		If G_objService.DB_IsConnect = True Then
			
			' A missing row makes LoadDataFromDB return False, and the jump to L1 clears the
			' fields so no partial data remains.
			If LoadDataFromDB(lKey) = True Then
				
				lDisScheduleID = lKey
				
				LoadFromDB = True
				
			Else
				
				GoTo L1
				
			End If
			
		Else
			
			strErrorMsg = "没有数据库联结!"
			GoTo L1
			
		End If
		
		' OBJ_EXIST is set only on the success path, so a later setter call turns it into
		' OBJ_MODIFIED.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EXIST
		Exit Function
L1: 
		' Resetting to OBJ_NEWADD with ID -1 means a later SaveToDB inserts a new row and cannot
		' update the row that failed to load.
		ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString
		LoadFromDB = False
	End Function
	
	''' <summary>
	''' Turns an existing row into an unsaved new object with the same field values.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'功能：按照传入的关键字进行单笔数据的复制
		
		'参数：@lKey , 调度ID
		'@CopyFromDB , 是否成功
		
		'版本号：AW.01.00
		'时间：2001-9-28
		If lKey < 0 Then
			lKey = lDisScheduleID
		End If
		
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf (lKey = lDisScheduleID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EXIST) Then 
			'如果传入的key与当前ID一样，并且当前的ID已装载，则不用重新装载
			lDisScheduleID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEWADD
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) Then 
			lDisScheduleID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEWADD
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	
	''' <summary>
	''' The current status selects the action; each branch either sets the return value or jumps to
	''' L1.
	''' </summary>
	Public Function SaveToDB() As Boolean
		'功能：把目前的Object保存到数据库中
		
		'参数：@SaveToDB , 是否成功
		
		'版本号：AW.01.00
		'时间：2001-10-6
		Dim strSQL As String
		
		On Error GoTo L1
		
		If G_objService.DB_IsConnect = True Then
			
			Select Case lObjStatus
				
				Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEWADD
					
					'自动产生单号
					SetFlowNo()
					
					strSQL = GetInsertSQL()
					' The new identity is taken from the insert call; a result of 0 or less counts
					' as failure.
					lDisScheduleID = G_objService.DB_GetInsertID(strSQL, False)
					
					If lDisScheduleID > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EXIST
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
					
				Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_MODIFIED
					
					strSQL = GetUpdateSQL()
					
					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EXIST
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
					
				' Nothing changed since the load or last save, so success is reported without
				' touching the database.
				Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_EXIST
					
					SaveToDB = True
					
				' Covers OBJ_NOEXIST and any other value.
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
		
		strErrorMsg = strErrorMsg & ErrorToString
		SaveToDB = False
		
	End Function
	
	''' <summary>
	''' The key defaults to the current ID. On success the object is cleared, so a following
	''' SaveToDB inserts rather than updates.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		
		Dim strSQL As String
		
		If lKey < 0 Then
			lKey = lDisScheduleID
		End If
		
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		
		If G_objService.DB_IsConnect = True Then
			
			' lKey is an Integer, so the concatenation always forms a numeric literal, e.g.
			' "Delete From VslDisSchedule Where DisScheduleID= 42".
			strSQL = "Delete From VslDisSchedule Where DisScheduleID= " & CStr(lKey)
			
			If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEWADD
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
		
		' Drops the deleted row's values and sets ID back to -1.
		Call ClearData(False)
		
		Exit Function
L1: 
		
		strErrorMsg = strErrorMsg & ErrorToString
		Delete = False
		
	End Function
	
	''' <summary>
	''' Only fills the field variables; the caller sets the ID and status. Each column value passes
	''' through a service helper before it is assigned.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0
		Dim rsData As Recordset
		
		rsData = G_objService.DB_ExecSelectSQL("Select * From VslDisSchedule Where DisScheduleID = " & CStr(lKey), False)
		
		' EOF right after the query means no row matches the key.
		If rsData.EOF Then
			LoadDataFromDB = False
			rsData.Close()
			Exit Function
		Else
			LoadDataFromDB = True
		End If
		strLoadingPortNo = G_objService.SB_MyTrim(rsData.Fields("LoadingPortNo").Value)
		strDeliveryPortNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryPortNo").Value)
		strVessleName = G_objService.SB_MyTrim(rsData.Fields("VessleName").Value)
		strVoyage = G_objService.SB_MyTrim(rsData.Fields("Voyage").Value)
		strDeliAgentNo = G_objService.SB_MyTrim(rsData.Fields("DeliAgentNo").Value)
		dtDisETA = G_objService.DB_MyDate(rsData.Fields("DisETA").Value)
		dtDisETD = G_objService.DB_MyDate(rsData.Fields("DisETD").Value)
		dtDestETA = G_objService.DB_MyDate(rsData.Fields("DestETA").Value)
		dtCutDate = G_objService.DB_MyDate(rsData.Fields("CutDate").Value)
		strDisNote = G_objService.SB_MyTrim(rsData.Fields("DisNote").Value)
		strDisAgentNo = G_objService.SB_MyTrim(rsData.Fields("DisAgentNo").Value)
		' CInt raises an error for a value outside the Integer range, and the handler at L0
		' catches it.
		lOrderBillID = CInt(G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value))
		strDisCode = G_objService.SB_MyTrim(rsData.Fields("DisCode").Value)
		rsData.Close()
		Exit Function
L0: 
		strErrorMsg = strErrorMsg & ErrorToString
		' The error may occur before the recordset exists or after it is closed, so it is closed
		' only when it is present and still open.
		If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Builds the UPDATE. Strings pass through SB_FormatSQLString and are quoted, dates use the
	''' yyyy-MM-dd HH:mm:ss pattern, and OrderBillID stays unquoted; with ID 42 the statement ends "
	''' Where DisScheduleID=42".
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		
		strSQL = "Update VslDisSchedule Set "
		strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
		strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
		strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
		strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
		strSQL = strSQL & "DeliAgentNo='" & G_objService.SB_FormatSQLString(strDeliAgentNo) & "',"
		strSQL = strSQL & "DisETA='" & Format(dtDisETA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "DisETD='" & Format(dtDisETD, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "DestETA='" & Format(dtDestETA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "CutDate='" & Format(dtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "DisNote='" & G_objService.SB_FormatSQLString(strDisNote) & "',"
		strSQL = strSQL & "DisAgentNo='" & G_objService.SB_FormatSQLString(strDisAgentNo) & "',"
		strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
		strSQL = strSQL & "DisCode='" & G_objService.SB_FormatSQLString(strDisCode) & "'"
		strSQL = strSQL & " Where DisScheduleID=" & CStr(lDisScheduleID)
		GetUpdateSQL = strSQL
	End Function
	
	''' <summary>
	''' Column list and value list follow the same order, so adding a column means editing both.
	''' DisScheduleID is left out because SaveToDB takes it from DB_GetInsertID.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		
		strSQL = "Insert Into VslDisSchedule ("
		strSQL = strSQL & "LoadingPortNo,"
		strSQL = strSQL & "DeliveryPortNo,"
		strSQL = strSQL & "VessleName,"
		strSQL = strSQL & "Voyage,"
		strSQL = strSQL & "DeliAgentNo,"
		strSQL = strSQL & "DisETA,"
		strSQL = strSQL & "DisETD,"
		strSQL = strSQL & "DestETA,"
		strSQL = strSQL & "CutDate,"
		strSQL = strSQL & "DisNote,"
		strSQL = strSQL & "DisAgentNo,"
		strSQL = strSQL & "OrderBillID,"
		strSQL = strSQL & "DisCode"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliAgentNo) & "',"
		strSQL = strSQL & "'" & Format(dtDisETA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtDisETD, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtDestETA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisNote) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisAgentNo) & "',"
		strSQL = strSQL & CStr(lOrderBillID) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisCode) & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	
	''' <summary>
	''' Resets every field, sets the dates to 1900-01-01 and both IDs to -1, and sets the status to
	''' OBJ_NEWADD.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		'功能：清空当前的Object
		
		'参数：
		
		'版本号：AW.01.00
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEWADD
		lDisScheduleID = -1
		strLoadingPortNo = ""
		strDeliveryPortNo = ""
		strVessleName = ""
		strVoyage = ""
		strDeliAgentNo = ""
		dtDisETA = CDate("1900-01-01")
		dtDisETD = CDate("1900-01-01")
		dtDestETA = CDate("1900-01-01")
		dtCutDate = CDate("1900-01-01")
		strDisNote = ""
		strDisAgentNo = ""
		lOrderBillID = -1
		strDisCode = ""
	End Sub
	
	''' <summary>
	''' Called from the constructor, so a new object starts in the same state as a cleared one.
	''' </summary>
	Private Sub SetDefaultNew()
		'功能：设置新增的默认值
		
		'参数：
		
		'版本号：AW.01.00
		
		ClearData(False)
	End Sub
	
	''' <summary>
	''' Only OBJ_EXIST moves to OBJ_MODIFIED; an OBJ_NEWADD object must stay as it is so SaveToDB
	''' still inserts it.
	''' </summary>
	Private Sub ChangeObjStatus()
		'功能：把Object的状态转成Modify
		
		'参数：
		
		'版本号：AW.01.00
		
		'如果状态是 EXIST 改变成 MODIFY，其他状态不改变
		
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEWADD
				'不改变
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_MODIFIED
				'不改变
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_EXIST
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_MODIFIED
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NOEXIST
				'不改变
		End Select
	End Sub
	
	''' <summary>
	''' Called only on the insert path, just before the INSERT statement is built.
	''' </summary>
	Private Sub SetFlowNo()
		'功能：自动设置单号
		
		'参数：
		
		'版本号：AW.16.05
		Dim strFlowNo As String
		' A code set by the caller is kept. If the generator returns an empty string, the insert
		' still goes ahead with a blank code.
		If strDisCode = "" Then
			'自动产生单号
			strFlowNo = G_objService.FL_GenerateFlowNo(91, "")
			If strFlowNo <> "" Then
				strDisCode = strFlowNo
			End If
		End If
	End Sub
End Class
