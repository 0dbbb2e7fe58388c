' Maps one row of the SysMenuFolder table, keyed by FolderIndex, onto an object that tracks
' whether it matches the database. LoadFromDB fills the fields through LoadDataFromDB and marks
' the object as editing. Each property setter, when the value really changes, calls
' ChangeObjStatus to mark it changed. SaveToDB then picks an insert or an update from that status,
' and Delete removes a row and resets the fields. SetService must first store a connected service,
' because every database method reads g_objService and fails into its error path without one.
Option Strict Off
Option Explicit On

Public Class SysMenuFolder
	Inherits CalvoBex.SysBaseCargo
	
	' ------------------------------ local property begin -----------------------------------
	
	'对象状态
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	
	'错误信息
	Private strErrorMsg As String
	
	'Property FolderIndex As Long
	Private lFolderIndex As Integer
	
	'Property OrderIndex As Long
	Private lOrderIndex As Integer
	
	'Property FolderCapIndex As Long
	Private lFolderCapIndex As Integer
	
	'Property FolderCaption As String
	Private strFolderCaption As String
	
	'Property ValidFlag As Long
	Private lValidFlag As Integer
	
	'Property PvValIndex As Long
	Private lPvValIndex As Integer
	
	'Property PvBitIndex As Long
	Private lPvBitIndex As Integer
	
	'Property FolderIMG As String
	Private strFolderIMG As String
	
	'Property BackIMG As String
	Private strBackIMG As String
	
	'Property InitStatus As Long
	Private lInitStatus As Integer
	
	'Property TypeDesc As String
	Private strTypeDesc As String
	
	'Property ExtFolderIMG As String
	Private strExtFolderIMG As String
	
	'Property PrvShowFlag As Long
	Private lPrvShowFlag As Integer
	
	' ------------------------------ local property end -----------------------------------
	
	Public Sub New()
		MyBase.New()
		' A new object starts with zeroed fields and NEW_COPY status, so saving it without loading
		' performs an insert.
		SetDefaultNew()
	End Sub
	
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		' The service is stored only if it is connected. On False the previously held service, if
		' any, stays in place.
		If objSvc.DB_IsConnect Then
			g_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	
	' ------------------------------ public method property begin -----------------------------------
	
	' Property ObjStatus() As SysConst.SysObjStatusConstants
	' Object Property Status
	' 将对象置于某个特定的状态
	' 可以开放这个Property On Change
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get 
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' Writes the status directly without going through ChangeObjStatus, so a caller can
			' force a state, for example CHANGED to make SaveToDB issue an update.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	' Property ErrorMessage() As String
	' 错误提示信息
	Public ReadOnly Property ErrorMessage() As String
		Get 
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	' Property FolderIndex() As Long
	Public Property FolderIndex() As Integer
		Get 
			FolderIndex = lFolderIndex
		End Get
		Set(ByVal Value As Integer)
			' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key
			' leaves the status alone, so in CHANGED state the next update targets the new key.
			lFolderIndex = Value
		End Set
	End Property
	
	' Property OrderIndex() As Long
	Public Property OrderIndex() As Integer
		Get 
			OrderIndex = lOrderIndex
		End Get
		Set(ByVal Value As Integer)
			' Only a real change marks the object. Assigning the value it already holds keeps
			' EDITING, so SaveToDB writes nothing.
			If lOrderIndex <> Value Then
				lOrderIndex = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property FolderCapIndex() As Long
	Public Property FolderCapIndex() As Integer
		Get 
			FolderCapIndex = lFolderCapIndex
		End Get
		Set(ByVal Value As Integer)
			If lFolderCapIndex <> Value Then
				lFolderCapIndex = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property FolderCaption() As String
	Public Property FolderCaption() As String
		Get 
			FolderCaption = strFolderCaption
		End Get
		Set(ByVal Value As String)
			' VB string comparison treats Nothing and "" as equal, so assigning Nothing over an
			' empty caption does not mark the object changed.
			If strFolderCaption <> Value Then
				strFolderCaption = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property ValidFlag() As Long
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
	
	' Property PvValIndex() As Long
	Public Property PvValIndex() As Integer
		Get 
			PvValIndex = lPvValIndex
		End Get
		Set(ByVal Value As Integer)
			If lPvValIndex <> Value Then
				lPvValIndex = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property PvBitIndex() As Long
	Public Property PvBitIndex() As Integer
		Get 
			PvBitIndex = lPvBitIndex
		End Get
		Set(ByVal Value As Integer)
			If lPvBitIndex <> Value Then
				lPvBitIndex = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property FolderIMG() As String
	Public Property FolderIMG() As String
		Get 
			FolderIMG = strFolderIMG
		End Get
		Set(ByVal Value As String)
			If strFolderIMG <> Value Then
				strFolderIMG = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property BackIMG() As String
	Public Property BackIMG() As String
		Get 
			BackIMG = strBackIMG
		End Get
		Set(ByVal Value As String)
			If strBackIMG <> Value Then
				strBackIMG = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property InitStatus() As Long
	Public Property InitStatus() As Integer
		Get 
			InitStatus = lInitStatus
		End Get
		Set(ByVal Value As Integer)
			If lInitStatus <> Value Then
				lInitStatus = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property TypeDesc() As String
	Public Property TypeDesc() As String
		Get 
			TypeDesc = strTypeDesc
		End Get
		Set(ByVal Value As String)
			If strTypeDesc <> Value Then
				strTypeDesc = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property ExtFolderIMG() As String
	Public Property ExtFolderIMG() As String
		Get 
			ExtFolderIMG = strExtFolderIMG
		End Get
		Set(ByVal Value As String)
			If strExtFolderIMG <> Value Then
				strExtFolderIMG = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Property PrvShowFlag() As Long
	Public Property PrvShowFlag() As Integer
		Get 
			PrvShowFlag = lPrvShowFlag
		End Get
		Set(ByVal Value As Integer)
			If lPrvShowFlag <> Value Then
				lPrvShowFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	' ------------------------------ public method property end -----------------------------------
	
	' ------------------------------ public method function begin -----------------------------------
	
	' Function LoadFromDB() As Boolean
	' 从数据库中读取对象属性
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo LoadFromDB_Error
		' A negative argument means use the current key. After ClearData the key is 0, which is
		' not negative, so the lookup is for key 0.
		If lKey < 0 Then lKey = lFolderIndex
		' Returns before the error handler, so the fields and error text are left untouched.
		If lKey < 0 Then Return False
		LoadFromDB = False
		If g_objService.DB_IsConnect Then
			'ok,let's find
			If LoadDataFromDB(lKey) Then
				' Keeps the requested key even though LoadDataFromDB already read it from the row.
				lFolderIndex = lKey
				LoadFromDB = True
			Else
				GoTo LoadFromDB_Error
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo LoadFromDB_Error
		End If
		' Reached only on success, marking the fields as in step with the stored row.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_EDITING
		Exit Function
		LoadFromDB_Error: 
		' Any failure, including a missing row, wipes the fields and resets the status to NEW_COPY
		' with key 0.
		ClearData(False)
		' Appends the current runtime error text, if any, after the message set above.
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	
	
	' Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
	' 将现在对象的拷贝从数据库中读取
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then lKey = lFolderIndex
		' Fails when neither the argument nor the current key is usable, for example after an
		' earlier copy left the key at -1.
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lFolderIndex And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_EDITING Then 
			lFolderIndex = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW_COPY
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) Then 
			lFolderIndex = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW_COPY
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	
	
	' Function SaveToDB() As Boolean
	' 将对象保存到数据库中
	Public Function SaveToDB() As Boolean
		Dim strSQL As String
		On Error GoTo SaveToDB_Error
		If g_objService.DB_IsConnect Then
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW_COPY
					strSQL = GetInsertSQL()
					' The insert leaves FolderIndex out, so the database assigns it. Any returned
					' value that is not positive is treated as failure, and that value stays in
					' lFolderIndex.
					lFolderIndex = g_objService.DB_GetInsertID(strSQL, False)
					If lFolderIndex > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_EDITING
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo SaveToDB_Error
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_CHANGED
					strSQL = GetUpdateSQL()
					' The update targets lFolderIndex through the WHERE clause built in
					' GetUpdateSQL.
					If g_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_EDITING
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo SaveToDB_Error
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_EDITING
					' Nothing has changed since loading or saving, so success is returned without
					' touching the database.
					SaveToDB = True
				Case Else
					' NONE and any unknown status land here.
					strErrorMsg = "当前对象状态错误!"
					GoTo SaveToDB_Error
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo SaveToDB_Error
		End If
		Exit Function
		SaveToDB_Error: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	
	
	' Function Delete(Optional ByVal lKey As Long = -1) As Boolean
	' Delete selected menu folder data from Database by key
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim strSQL As String
		On Error GoTo Delete_Error
		If lKey < 0 Then lKey = lFolderIndex
		' Unlike LoadFromDB, a missing key here also sets an error message.
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		Delete = False
		If g_objService.DB_IsConnect Then
			'执行删除
			strSQL = "Delete From SysMenuFolder Where FolderIndex= " & lKey
			If g_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' On success this object's fields are cleared further down, even when the deleted
				' key was passed in and differs from the loaded one.
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW_COPY
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo Delete_Error
			End If
			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo Delete_Error
		End If
		' Resets every field to zero or empty, and the status to NEW_COPY, after a successful
		' delete.
		ClearData(False)
		Exit Function
		Delete_Error: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	
	' ------------------------------ public method function end -----------------------------------
	
	' ------------------------------ extended method function begin -----------------------------------
	
	' ------------------------------ extended method function end -----------------------------------
	
	' ------------------------------ local method function begin -----------------------------------
	
	' Function LoadDataFromDB() As Boolean
	' 具体从数据库中读取数据的过程
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim rsInfo As ADODB.Recordset
		On Error GoTo LoadDataFromDB_Error
		' Selects by key, so at most the first matching row is read.
		rsInfo = g_objService.DB_ExecSelectSQL("Select * From SysMenuFolder Where FolderIndex = " & lKey, False)
		' A missing row returns False without setting a message. LoadFromDB then clears the
		' object.
		If rsInfo.EOF Then
			LoadDataFromDB = False
			rsInfo.Close()
			Exit Function
		End If
		LoadDataFromDB = True
		' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim before being
		' stored. The column names must match those used in GetUpdateSQL and GetInsertSQL.
		lFolderIndex = g_objService.SB_MyVal(rsInfo.Fields("FolderIndex").Value)
		lOrderIndex = g_objService.SB_MyVal(rsInfo.Fields("OrderIndex").Value)
		lFolderCapIndex = g_objService.SB_MyVal(rsInfo.Fields("FolderCapIndex").Value)
		strFolderCaption = g_objService.SB_MyTrim(rsInfo.Fields("FolderCaption").Value)
		lValidFlag = g_objService.SB_MyVal(rsInfo.Fields("ValidFlag").Value)
		lPvValIndex = g_objService.SB_MyVal(rsInfo.Fields("PvValIndex").Value)
		lPvBitIndex = g_objService.SB_MyVal(rsInfo.Fields("PvBitIndex").Value)
		strFolderIMG = g_objService.SB_MyTrim(rsInfo.Fields("FolderIMG").Value)
		strBackIMG = g_objService.SB_MyTrim(rsInfo.Fields("BackIMG").Value)
		lInitStatus = g_objService.SB_MyVal(rsInfo.Fields("InitStatus").Value)
		strTypeDesc = g_objService.SB_MyTrim(rsInfo.Fields("TypeDesc").Value)
		strExtFolderIMG = g_objService.SB_MyTrim(rsInfo.Fields("ExtFolderIMG").Value)
		lPrvShowFlag = g_objService.SB_MyVal(rsInfo.Fields("PrvShowFlag").Value)
		rsInfo.Close()
		Exit Function
		LoadDataFromDB_Error: 
		strErrorMsg = strErrorMsg & ErrorToString()
		' rsInfo is Nothing when the select itself raised an error, so it is closed only if it
		' exists and is still open.
		If Not rsInfo Is Nothing AndAlso rsInfo.State = ADODB.ObjectStateEnum.adStateOpen Then rsInfo.Close()
		Return False
	End Function
	
	' Function GetUpdateSQL() As String
	' 具体数据库中更新数据的SQL语句的生成
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		' Writes every column except FolderIndex, which is used only as the WHERE key. Text values
		' are passed through SB_FormatSQLString and quoted, while integers are inlined.
		strSQL = "Update SysMenuFolder Set "
		strSQL = strSQL & "OrderIndex=" & lOrderIndex & ","
		strSQL = strSQL & "FolderCapIndex=" & lFolderCapIndex & ","
		strSQL = strSQL & "FolderCaption='" & g_objService.SB_FormatSQLString(strFolderCaption) & "',"
		strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
		strSQL = strSQL & "PvValIndex=" & lPvValIndex & ","
		strSQL = strSQL & "PvBitIndex=" & lPvBitIndex & ","
		strSQL = strSQL & "FolderIMG='" & g_objService.SB_FormatSQLString(strFolderIMG) & "',"
		strSQL = strSQL & "BackIMG='" & g_objService.SB_FormatSQLString(strBackIMG) & "',"
		strSQL = strSQL & "InitStatus=" & lInitStatus & ","
		strSQL = strSQL & "TypeDesc='" & g_objService.SB_FormatSQLString(strTypeDesc) & "',"
		strSQL = strSQL & "ExtFolderIMG='" & g_objService.SB_FormatSQLString(strExtFolderIMG) & "',"
		strSQL = strSQL & "PrvShowFlag=" & lPrvShowFlag & ""
		strSQL = strSQL & " Where FolderIndex=" & lFolderIndex
		GetUpdateSQL = strSQL
	End Function
	
	' Function GetInsertSQL() As String
	' 具体在数据库中插入一行数据的SQL语句的生成
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		' The 12 names in the column list and the 12 values below must stay in the same order.
		' FolderIndex is omitted so the database can assign it.
		strSQL = "Insert Into SysMenuFolder ("
		'Insert section of SQL
		strSQL = strSQL & "OrderIndex,"
		strSQL = strSQL & "FolderCapIndex,"
		strSQL = strSQL & "FolderCaption,"
		strSQL = strSQL & "ValidFlag,"
		strSQL = strSQL & "PvValIndex,"
		strSQL = strSQL & "PvBitIndex,"
		strSQL = strSQL & "FolderIMG,"
		strSQL = strSQL & "BackIMG,"
		strSQL = strSQL & "InitStatus,"
		strSQL = strSQL & "TypeDesc,"
		strSQL = strSQL & "ExtFolderIMG,"
		strSQL = strSQL & "PrvShowFlag"
		strSQL = strSQL & ") Values("
		'Values section of SQL
		strSQL = strSQL & lOrderIndex & ","
		strSQL = strSQL & lFolderCapIndex & ","
		strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strFolderCaption) & "',"
		strSQL = strSQL & lValidFlag & ","
		strSQL = strSQL & lPvValIndex & ","
		strSQL = strSQL & lPvBitIndex & ","
		strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strFolderIMG) & "',"
		strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strBackIMG) & "',"
		strSQL = strSQL & lInitStatus & ","
		strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strTypeDesc) & "',"
		strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strExtFolderIMG) & "',"
		strSQL = strSQL & lPrvShowFlag & ""
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	
	
	' Sub ClearData()
	' 清除实例中各属性数据的内容为0或空串
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' Does not call ChangeObjStatus, so the status becomes NEW_COPY whatever it was before,
		' and the key becomes 0 rather than -1.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW_COPY
		lFolderIndex = 0
		lOrderIndex = 0
		lFolderCapIndex = 0
		strFolderCaption = ""
		lValidFlag = 0
		lPvValIndex = 0
		lPvBitIndex = 0
		strFolderIMG = ""
		strBackIMG = ""
		lInitStatus = 0
		strTypeDesc = ""
		strExtFolderIMG = ""
		lPrvShowFlag = 0
	End Sub
	
	' Sub SetDefaultNew()
	' 在New方法中设置缺省内容，在ClearData中缺省接内容
	Private Sub SetDefaultNew()
		' Shares ClearData's defaults, so a new object and a cleared object start identical.
		ClearData(False)
	End Sub
	
	' Sub ChangeObjStatus()
	' 更新对象状态
	Private Sub ChangeObjStatus()
		' Only EDITING moves to CHANGED. NEW_COPY stays so the object is still inserted, CHANGED
		' stays as it is, and NONE stays so SaveToDB keeps refusing it.
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW_COPY
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_CHANGED
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_EDITING
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_CHANGED
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NONE
		End Select
	End Sub
	
	' ------------------------------ end  -----------------------------------
	
End Class
