' Maps one row of the ConMTConUse table to an object holding a container code, a description, a
' from/to date range, a note, an integer flag with its own date, and an integer type. A status
' field drives persistence. ClearData sets it to New and a successful load sets it to Saved. Any
' property setter that receives a different value moves Saved to Changed. SaveToDB then issues an
' INSERT for New and an UPDATE for Changed, using the shared G_objService, which SetService must
' assign with a connected service before any database call. Failures return False and append text
' to ErrorMessage instead of raising.
Option Strict Off
Option Explicit On

Imports System
Imports ADODB

Public Class ConMTConUse
	'系统对象状态
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	'错误信息
	Private strErrorMsg As String
	
	''' <summary>
	''' Every instance starts in the New status with all fields reset, so calling SaveToDB right
	''' after construction inserts a row.
	''' </summary>
	Public Sub New()
		MyBase.New()
		'默认新建
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' The service is stored only when it reports a live connection; on False the previously
	''' assigned service stays in place. Because G_objService is module-wide, the assignment affects
	''' every instance.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		'设置服务对象
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			'返回对象状态
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			'设置目标状态
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			'错误信息
			ErrorMessage = strErrorMsg
		End Get

	End Property
	
	Private lConMTConUseID As Integer

	''' <summary>
	''' Setting the key does not touch the status; LoadFromDB, CopyFromDB and Delete fall back to
	''' this value when called with -1.
	''' </summary>
	Public Property ConMTConUseID() As Integer
		Get
			ConMTConUseID = lConMTConUseID
		End Get
		Set(ByVal value As Integer)
			lConMTConUseID = value
		End Set
	End Property

	Private strContainerCode As String

	Public Property ContainerCode() As String
		Get
			ContainerCode = strContainerCode
		End Get
		Set(ByVal Value As String)
			' An equal value returns before ChangeObjStatus, so re-assigning a loaded value keeps
			' a Saved object Saved, and SaveToDB then writes nothing; the other setters follow the
			' same rule.
			If strContainerCode = Value Then Return
			strContainerCode = Value
			ChangeObjStatus()
		End Set
	End Property

	Private strConUseDesc As String

	Public Property ConUseDesc() As String
		'用箱描述
		Get
			ConUseDesc = strConUseDesc
		End Get
		Set(ByVal Value As String)
			If strConUseDesc = Value Then Return
			strConUseDesc = Value
			ChangeObjStatus()
		End Set
	End Property

	Private dtUseDateFrom As Date

	Public Property UseDateFrom() As Date
		'开始日期
		Get
			UseDateFrom = dtUseDateFrom
		End Get
		Set(ByVal Value As Date)
			If dtUseDateFrom = Value Then Return
			dtUseDateFrom = Value
			ChangeObjStatus()
		End Set
	End Property

	Private dtUseDateTo As Date

	Public Property UseDateTo() As Date
		'结束日期
		Get
			UseDateTo = dtUseDateTo
		End Get
		Set(ByVal Value As Date)
			If dtUseDateTo = Value Then Return
			dtUseDateTo = Value
			ChangeObjStatus()
		End Set
	End Property

	Private strConUseNote As String

	Public Property ConUseNote() As String
		'用箱说明
		Get
			ConUseNote = strConUseNote
		End Get
		Set(ByVal Value As String)
			If strConUseNote = Value Then Return
			strConUseNote = Value
			ChangeObjStatus()
		End Set
	End Property

	Private lAlertFlag As Integer

	Public Property AlertFlag() As Integer
		'标识标志
		Get
			AlertFlag = lAlertFlag
		End Get
		Set(ByVal Value As Integer)
			If lAlertFlag = Value Then Return
			lAlertFlag = Value
			ChangeObjStatus()
		End Set
	End Property

	Private dtAlertDate As Date

	Public Property AlertDate() As Date
		'标识日期
		Get
			AlertDate = dtAlertDate
		End Get
		Set(ByVal Value As Date)
			If dtAlertDate = Value Then Return
			dtAlertDate = Value
			ChangeObjStatus()
		End Set
	End Property

	Private lConUseType As Integer

	Public Property ConUseType() As Integer
		'用箱类型
		Get
			ConUseType = lConUseType
		End Get
		Set(ByVal Value As Integer)
			If lConUseType = Value Then Return
			lConUseType = Value
			ChangeObjStatus()
		End Set
	End Property


	''' <summary>
	''' A negative argument falls back to the current ID; if that is also negative, as after
	''' ClearData, the function returns False without setting a message. A key of 0 still reaches
	''' the query.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'功能描述    :读取对象
		'参数说明    :KeyID:数据记录关键值
		'             -1为调用前设置的值
		'返回值      :读取成功返回True,失败返回False
		On Error GoTo LoadDB_Err
		
		If lKey < 0 Then lKey = Me.lConMTConUseID
		If lKey < 0 Then Exit Function
		
		LoadFromDB = False
		'检查数据库是否联结上
		If G_objService.DB_IsConnect Then
			'从数据库读出数据
			If Me.LoadDataFromDB(lKey) Then
				' The ID is taken only after the row was found, so a failed load never leaves a
				' half-adopted key.
				Me.lConMTConUseID = lKey
				LoadFromDB = True
			Else
				GoTo LoadDB_Err
			End If
		Else
			Me.strErrorMsg = "没有数据库联结!"
			GoTo LoadDB_Err
		End If
		'对象已同步
		Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjSavedStatus
		Exit Function
LoadDB_Err: 
		' Any failure wipes the object through ClearData (status New, ID -1), so values held
		' before the call are lost, not kept.
		Me.ClearData(False)
		Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	
	''' <summary>
	''' Produces an unsaved duplicate of a stored row: the fields are loaded, then the key is
	''' dropped and the status set to New, so SaveToDB inserts instead of updating.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'功能描述    :从数据库中装入对象的补本
		'参数说明    :KeyID:数据记录关键值
		'             -1为调用前设置的值
		'返回值      :读取成功返回True,失败返回False
		Dim bOK As Boolean
		
		If lKey < 0 Then lKey = lConMTConUseID
		
		' No usable key returns False without any message.
		If lKey < 0 Then
			'如果没有输入关键值
			CopyFromDB = False
		ElseIf (lKey = lConMTConUseID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjSavedStatus) Then 
			'如果与原关键值相同，且已经装入数据
			lConMTConUseID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNewStatus
			' Same key already loaded: the row is not read again; as on the reload path, the ID drops
			' to -1 and the status turns New, so the next SaveToDB inserts a new row.
			CopyFromDB = True
		Else
			' On a failed load, LoadFromDB has already cleared this object.
			bOK = LoadFromDB(lKey)
			If bOK Then
				lConMTConUseID = -1 ' Set ID Not be key value to disable update db
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNewStatus
				CopyFromDB = True
			Else
				CopyFromDB = False
			End If
		End If
	End Function
	
	''' <summary>
	''' The status chooses the action: New inserts and adopts the generated ID, Changed updates by
	''' the current ID, and Saved does nothing.
	''' </summary>
	Public Function SaveToDB() As Boolean
		'功能描述    :将对象存入数据库
		'参数说明    :不带参数表示所有字段,无论是否改变
		'返回值      :TRUE--成功；False--失败
		On Error GoTo SaveToDB_Err
		Dim strSql As String
		Dim bOK As Boolean
		
		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNewStatus
					'新建状态,insert
					strSql = GetInsertSQL()
					
					'Insert语句生效，获取新插入记录的ID
					lConMTConUseID = G_objService.DB_GetInsertID(strSql, False)
					' Only an ID above zero counts as success; otherwise the returned value stays
					' in the ID field while the status remains New.
					If lConMTConUseID > 0 Then
						bOK = True
					Else
						bOK = False
					End If
					
					If bOK Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjSavedStatus
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo SaveToDB_Err
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.SysObjChangedStatus
					'对象状态有改变，update
					strSql = GetUpdateSQL()
					bOK = G_objService.DB_ExecUpdateSQL(strSql, False)
					If bOK Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjSavedStatus
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo SaveToDB_Err
					End If
				' Nothing changed since the last load or save, so no database call is made.
				Case CalvoBex.SysConst.SysObjStatusConstants.SysObjSavedStatus
					SaveToDB = True
				' Any other status, such as Ready, is refused.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo SaveToDB_Err
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo SaveToDB_Err
		End If
		Exit Function
SaveToDB_Err: 
		' strErrorMsg is never reset in this class, so text from earlier failures stays in front
		' of the new message.
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function
	
	''' <summary>
	''' Deleting another key removes that row and leaves this object's fields and status as they
	''' were.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		'功能描述    :将对象从数据库中删除
		'参数说明    :lKey:数据记录关键值
		'             -1:调用前设置的值
		'返回值      :删除成功返回TRUE,失败返回FALSE
		On Error GoTo Delete_Err
		Dim strSql As String
		
		If lKey < 0 Then lKey = lConMTConUseID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		Delete = False
		'检查数据库是否联结上
		If G_objService.DB_IsConnect Then
			' The key is an Integer, so it is concatenated straight into the statement without
			' quoting.
			strSql = "Delete From ConMTConUse Where ConMTConUseID= " & CStr(lKey)
			If G_objService.DB_ExecUpdateSQL(strSql, False) Then
				' After a delete of its own row the status is New and ClearData resets the fields, so
				' a later SaveToDB inserts a new row.
				If lKey = lConMTConUseID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNewStatus
			Else
				strErrorMsg = "删除数据错误!"
				GoTo Delete_Err
			End If
			
			Delete = True
			
		Else
			
			strErrorMsg = "没有数据库联结!"
			GoTo Delete_Err
			
		End If
		' Reached only on success, because every failure path jumps to the handler first.
		If lKey = lConMTConUseID Then ClearData(False)
		
		Exit Function
Delete_Err: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function

	''' <summary>
	''' Columns are written straight into the backing fields, so ChangeObjStatus never runs during a
	''' load; LoadFromDB sets Saved afterwards.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		'功能描述    :读取对象
		'参数说明    :KeyID:数据记录关键值
		'返回值      :读取成功返回True,失败返回False
		On Error GoTo LoadDataFromDB_Err
		Dim rsTemp As ADODB.Recordset
		'ADO记录集
		Dim strSql As String
		
		strSql = "Select * From ConMTConUse Where ConMTConUseID = " & CStr(lKey)
		rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
		' A missing row returns False without a message, so the caller's handler adds only the
		' ErrorToString text.
		If rsTemp.EOF Then
			LoadDataFromDB = False
			rsTemp.Close()
			Exit Function
		Else
			LoadDataFromDB = True
		End If
		strContainerCode = G_objService.SB_MyTrim(rsTemp.Fields("ContainerCode").Value)
		strConUseDesc = G_objService.SB_MyTrim(rsTemp.Fields("ConUseDesc").Value)
		dtUseDateFrom = G_objService.DB_MyDate(rsTemp.Fields("UseDateFrom").Value)
		dtUseDateTo = G_objService.DB_MyDate(rsTemp.Fields("UseDateTo").Value)
		strConUseNote = G_objService.SB_MyTrim(rsTemp.Fields("ConUseNote").Value)
		' A value outside the Integer range raises here; the handler returns False, and LoadFromDB
		' then clears the fields already filled.
		lAlertFlag = CInt(G_objService.SB_MyVal(rsTemp.Fields("AlertFlag").Value))
		dtAlertDate = G_objService.DB_MyDate(rsTemp.Fields("AlertDate").Value)
		lConUseType = CInt(G_objService.SB_MyVal(rsTemp.Fields("ConUseType").Value))
		rsTemp.Close()
		Exit Function
LoadDataFromDB_Err: 
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
		' The recordset is closed only when it exists and is still open, because the error may
		' occur before or after the earlier Close.
		If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
	End Function
	
	''' <summary>
	''' Every column is written, changed or not. Text goes through SB_FormatSQLString, and dates are
	''' written as 'yyyy-MM-dd' text, so any time of day is dropped on save. For example, AlertFlag
	''' 5 and ConUseType 2 give "AlertFlag=5,…,ConUseType=2 Where ConMTConUseID=" plus the ID.
	''' </summary>
	Private Function GetUpdateSQL() As String
		'功能描述    :生成UPDATE语句
		'返回值      :UPDATE语句
		Dim strSql As String
		
		strSql = "Update ConMTConUse Set "
		strSql = strSql & "ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
		strSql = strSql & "ConUseDesc='" & G_objService.SB_FormatSQLString(strConUseDesc) & "',"
		strSql = strSql & "UseDateFrom='" & Format(dtUseDateFrom, "yyyy-MM-dd") & "',"
		strSql = strSql & "UseDateTo='" & Format(dtUseDateTo, "yyyy-MM-dd") & "',"
		strSql = strSql & "ConUseNote='" & G_objService.SB_FormatSQLString(strConUseNote) & "',"
		strSql = strSql & "AlertFlag=" & lAlertFlag & ","
		strSql = strSql & "AlertDate='" & Format(dtAlertDate, "yyyy-MM-dd") & "',"
		strSql = strSql & "ConUseType=" & lConUseType & ""
		strSql = strSql & " Where ConMTConUseID=" & lConMTConUseID
		GetUpdateSQL = strSql
	End Function
	
	''' <summary>
	''' The key column is left out and assigned by the database; SaveToDB reads it back with
	''' DB_GetInsertID. The order of the value list must match the column list above it.
	''' </summary>
	Private Function GetInsertSQL() As String
		'功能描述    :生成INSERT语句
		'返回值      :INSERT语句
		Dim strSql As String
		
		strSql = "Insert Into ConMTConUse ("
		strSql = strSql & "ContainerCode,"
		strSql = strSql & "ConUseDesc,"
		strSql = strSql & "UseDateFrom,"
		strSql = strSql & "UseDateTo,"
		strSql = strSql & "ConUseNote,"
		strSql = strSql & "AlertFlag,"
		strSql = strSql & "AlertDate,"
		strSql = strSql & "ConUseType"
		strSql = strSql & ") Values("
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strConUseDesc) & "',"
		strSql = strSql & "'" & Format(dtUseDateFrom, "yyyy-MM-dd") & "',"
		strSql = strSql & "'" & Format(dtUseDateTo, "yyyy-MM-dd") & "',"
		strSql = strSql & "'" & G_objService.SB_FormatSQLString(strConUseNote) & "',"
		strSql = strSql & lAlertFlag & ","
		strSql = strSql & "'" & Format(dtAlertDate, "yyyy-MM-dd") & "',"
		strSql = strSql & lConUseType & ""
		strSql = strSql & ")"
		GetInsertSQL = strSql
	End Function
	
	''' <summary>
	''' Resets the fields to the defaults shown, the ID to -1 and the status to New; ErrorMessage is
	''' left untouched.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		'初始化数据
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNewStatus
		lConMTConUseID = -1
		strContainerCode = ""
		strConUseDesc = ""
		dtUseDateFrom = CDate("1900-01-01")
		dtUseDateTo = CDate("1900-01-01")
		strConUseNote = ""
		lAlertFlag = 0
		dtAlertDate = CDate("1900-01-01")
		lConUseType = 0
	End Sub
	
	Private Sub SetDefaultNew()
		'默认新建
		ClearData(False)
		
	End Sub
	
	''' <summary>
	''' Only Saved moves to Changed. New stays New, so an unsaved object still inserts; Changed and
	''' Ready are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		'设置状态为任何数据改变
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNewStatus
				Exit Sub
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjChangedStatus
				Exit Sub
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjSavedStatus
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjChangedStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjReadyStatus
				Exit Sub
		End Select
	End Sub
End Class
