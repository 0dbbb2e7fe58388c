' Keeps one row of the TsUseWorker table in memory as typed fields and moves it to and from the
' database through the service given to SetService. SetService must succeed before LoadFromDB,
' CopyFromDB, SaveToDB or Delete, since each sends its SQL through that service. A status value
' ties the methods together: ClearData marks the object new, a load marks it as read, setters turn
' saved into dirty, and SaveToDB chooses insert, update or nothing from it. Failures are not
' raised to callers; the database methods return False and leave text in ErrorMessage.
Imports ADODB
Imports CalvoBex

Public Class TsUseWorker : Inherits SysBaseCargo

	''' <summary>
	''' Status drives SaveToDB: new objects are inserted, dirty ones updated, saved ones skipped;
	''' ClearData, LoadFromDB, CopyFromDB, Delete and the setters change it.
	''' </summary>
	Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' The error handlers append ErrorToString() to this text rather than replacing it, so it can
	''' grow across several failing calls.
	''' </summary>
	Dim strErrorMsg As String

	'**********************************
	'* 成员数据
	'**********************************
	Dim lUseWorkerID As Integer
	''' <summary>
	''' Column values of one TsUseWorker row; lUseWorkerID is the key used in every WHERE clause and
	''' is -1 after ClearData.
	''' </summary>
	Dim strWorkerGroupNo As String
	Dim lTsWorkType As Integer
	Dim cTsPrice As Decimal
	Dim strWorkPersonNo As String
	Dim strTsWorkNote As String
	Dim cUnitPrice As Decimal
	Dim cWorkAmount As Decimal
	Dim cBasePrice As Decimal
	Dim strProjectNo As String
	Dim strObjectNo As String
	Dim strRouteNo As String
	Dim lJobType As Integer
	Dim lUnit As Integer
	Dim lRoleType As Integer
	Dim cWorkHour As Decimal
	'**********************************
	'* 成员属性定义
	'**********************************
	Public Sub New()
		' Starts cleared, with key -1 and new status, so a first SaveToDB inserts.
		Me.SetDefaultNew
	End Sub

	'********************
	'* 名称：设置服务
	'* 输入：1.SysServer 对象
	'* 时间：2002.2.26
	'********************
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		' A service without a live connection is refused, and any service set earlier stays in
		' place.
		If Not (objSvc.DB_IsConnect) Then
			SetService = False
			Exit Function
		End If
		' Every later database call goes through this service object, so this must succeed first.
		G_objService = objSvc
		SetService = True
	End Function

	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' Assigning status directly bypasses ChangeObjStatus; a caller can force any state,
			' including one that makes SaveToDB skip the write.
			If lObjStatus = Value Then Exit Property
			lObjStatus = Value
		End Set
	End Property
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	Public Property UseWorkerID() As Integer
		Get
			UseWorkerID = lUseWorkerID
		End Get
		Set(ByVal Value As Integer)
			' Unlike the other setters, changing the key does not mark the object dirty; an update
			' simply targets whatever key is held.
			lUseWorkerID = Value
		End Set
	End Property
	Public Property WorkerGroupNo() As String
		Get
			WorkerGroupNo = strWorkerGroupNo
		End Get
		Set(ByVal Value As String)
			' The equality check keeps an unchanged value from moving a saved object to dirty and
			' causing an UPDATE with no real change.
			If strWorkerGroupNo = Value Then Exit Property
			strWorkerGroupNo = Value
			' Only a saved object becomes dirty here; a new one stays new so SaveToDB still
			' inserts it.
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property TsWorkType() As Integer
		Get
			TsWorkType = lTsWorkType
		End Get
		Set(ByVal Value As Integer)
			If lTsWorkType = Value Then Exit Property
			lTsWorkType = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property TsPrice() As Decimal
		Get
			TsPrice = cTsPrice
		End Get
		Set(ByVal Value As Decimal)
			If cTsPrice = Value Then Exit Property
			cTsPrice = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property WorkPersonNo() As String
		Get
			WorkPersonNo = strWorkPersonNo
		End Get
		Set(ByVal Value As String)
			If strWorkPersonNo = Value Then Exit Property
			strWorkPersonNo = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property TsWorkNote() As String
		Get
			TsWorkNote = strTsWorkNote
		End Get
		Set(ByVal Value As String)
			If strTsWorkNote = Value Then Exit Property
			strTsWorkNote = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property UnitPrice() As Decimal
		Get
			UnitPrice = cUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			If cUnitPrice = Value Then Exit Property
			cUnitPrice = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property WorkAmount() As Decimal
		Get
			WorkAmount = cWorkAmount
		End Get
		Set(ByVal Value As Decimal)
			If cWorkAmount = Value Then Exit Property
			cWorkAmount = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property BasePrice() As Decimal
		Get
			BasePrice = cBasePrice
		End Get
		Set(ByVal Value As Decimal)
			If cBasePrice = Value Then Exit Property
			cBasePrice = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property ProjectNo() As String
		Get
			ProjectNo = strProjectNo
		End Get
		Set(ByVal Value As String)
			If strProjectNo = Value Then Exit Property
			strProjectNo = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property ObjectNo() As String
		Get
			ObjectNo = strObjectNo
		End Get
		Set(ByVal Value As String)
			If strObjectNo = Value Then Exit Property
			strObjectNo = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property RouteNo() As String
		Get
			RouteNo = strRouteNo
		End Get
		Set(ByVal Value As String)
			If strRouteNo = Value Then Exit Property
			strRouteNo = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property JobType() As Integer
		Get
			JobType = lJobType
		End Get
		Set(ByVal Value As Integer)
			If lJobType = Value Then Exit Property
			lJobType = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property Unit() As Integer
		Get
			Unit = lUnit
		End Get
		Set(ByVal Value As Integer)
			If lUnit = Value Then Exit Property
			lUnit = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property RoleType() As Integer
		Get
			RoleType = lRoleType
		End Get
		Set(ByVal Value As Integer)
			If lRoleType = Value Then Exit Property
			lRoleType = Value
			Me.ChangeObjStatus
		End Set
	End Property
	Public Property WorkHour() As Decimal
		Get
			WorkHour = cWorkHour
		End Get
		Set(ByVal Value As Decimal)
			If cWorkHour = Value Then Exit Property
			cWorkHour = Value
			Me.ChangeObjStatus
		End Set
	End Property

	'********************
	'* 名称：LoadFromDB
	'* 功能：从数据库载入新的数值
	'* 输入：1.可选的键值
	'* 时间：2002.2.15
	'********************
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

		On Error GoTo ErrorHandle
		'**********************************
		'* 进行键值合法性检测
		'**********************************
		If lKey < 0 Then lKey = lUseWorkerID
		' With no key given and no stored row held (key -1 after ClearData), the call returns
		' False without setting ErrorMessage.
		If lKey < 0 Then
			LoadFromDB = False
			Exit Function
		End If

		'**********************************
		'* 此方法假设没有联结数据库
		'* 设置发生的错误信息,提示数据库重新联结
		'**********************************
		LoadFromDB = False
		If G_objService.DB_IsConnect Then
			' A missing row returns False here with fields and key unchanged and no message set.
			If Me.LoadDataFromDB(lKey) = False Then Exit Function
			' The key is adopted only after the fields were filled, so a failed load never pairs a
			' new key with old values.
			lUseWorkerID = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			Exit Function
		End If

		'**********************************
		'* 状态旗Dirty,被设置成false
		'**********************************
		lObjStatus = 1
		Exit Function

ErrorHandle:
		' A runtime error wipes the object back to new with key -1 so no half-read row remains.
		Me.ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	''' <summary>
	''' Loads record lKey and then detaches the object from that row. Example: CopyFromDB(7) reads
	''' row 7, keeps its field values, then sets the key to -1 and the status to 0, so row 7 is no
	''' longer the UPDATE target.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

		' Same key rules as LoadFromDB: a negative argument means the held key, and a negative
		' held key fails.
		If lKey < 0 Then lKey = lUseWorkerID
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If

		' Shortcut when this object already holds record lKey with the raw status 1 that
		' LoadFromDB sets. No database read happens, and lUseWorkerID is dropped to -1 here,
		' as in the reload branch below.
		If lKey = lUseWorkerID And lObjStatus = 1 Then
			lUseWorkerID = -1
			lObjStatus = 0
			CopyFromDB = True
		ElseIf Not (Me.LoadFromDB(lKey)) Then
			CopyFromDB = False
		Else
			lUseWorkerID = -1
			lObjStatus = 0
			CopyFromDB = True
		End If
	End Function

	'********************
	'* 名称：SaveToDB
	'* 功能：更新数据库
	'* 时间：2002.2.15
	'********************
	Public Function SaveToDB() As Boolean

		Dim strSQL As String
		On Error GoTo ErrorHandle
		'**********************************
		'* 此方法假设没有联结数据库
		'* 设置发生的错误信息,提示数据库重新联结
		'**********************************
		If G_objService.DB_IsConnect = False Then
			strErrorMsg = "没有数据库联结!"
			SaveToDB = False
			Exit Function
		End If

		'**********************************
		'*创建SQL语句
		'*1.如果Insert,LngKey应该从数据库获得
		'*2.如果是更新方式,什么都不会发生
		'*3.如果对象已经存在,报告一个错误
		'**********************************
		Select Case lObjStatus

			' Insert path: the key comes from the database, not from UseWorkerID.
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJNEW

				strSQL = Me.GetInsertSQL()
				' DB_GetInsertID runs the INSERT and returns the new key, which overwrites
				' lUseWorkerID before it is checked.
				lUseWorkerID = G_objService.DB_GetInsertID(strSQL, False)
				' A key of zero or below counts as failure; the status stays new so a retry
				' inserts again, while lUseWorkerID keeps the returned value.
				If lUseWorkerID > 0 Then
					lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSAVED
					SaveToDB = True
				Else
					strErrorMsg = "新增数据错误!"
					SaveToDB = False
					Exit Function
				End If

			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJDIRTY

				' The UPDATE targets the row named by lUseWorkerID, so the key must be that of the
				' row the fields came from.
				strSQL = Me.GetUpdateSQL
				If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
					lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSAVED
					SaveToDB = True
				Else
					strErrorMsg = "更新数据错误!"
					SaveToDB = False
					Exit Function
				End If

			' Nothing changed since the last save, so no SQL is sent and the call still succeeds.
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSAVED

				SaveToDB = True

			' Any other status, such as deleted, is refused with a message and no SQL.
			Case Else

				strErrorMsg = "当前对象状态错误!"
				SaveToDB = False

		End Select
		Exit Function

ErrorHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function

	'********************
	'* 名称：Delete
	'* 功能：删除数据
	'* 时间：2002.2.15
	'********************
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

		Dim strSQL As String
		On Error GoTo ErrorHandle
		'**********************************
		'*键值
		'**********************************
		If lKey < 0 Then lKey = lUseWorkerID
		' Unlike LoadFromDB, a missing key here also sets a message.
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		'**********************************
		'*删除数据
		'**********************************

		Delete = False
		If G_objService.DB_IsConnect Then
			' The integer key is concatenated into the SQL, e.g. key 12 gives "Delete From
			' TsUseWorker Where UseWorkerID= 12".
			strSQL = "Delete From TsUseWorker Where UseWorkerID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' ClearData below replaces this with the new status and key -1, so after a delete
				' a SaveToDB inserts a fresh row; deleting by an explicit key also clears this
				' object even if it held a different row.
				lObjStatus = 0
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				Exit Function
			End If

			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			Exit Function
		End If

		'* 清除数据
		Me.ClearData
		Exit Function

ErrorHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function

	' #Private Method#
	'********************
	'* 名称：LoadDataFromDB
	'* 功能：从服务器中获取和此对象对应的一条记录
	'* 时间：2002.2.15
	'********************
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

		Dim objRec As Recordset

		On Error GoTo ErrorHandle
		objRec = G_objService.DB_ExecSelectSQL("Select * From TsUseWorker Where UseWorkerID = " & lKey, False)
		' An empty recordset means no row has that key; it is closed and the fields are left
		' untouched.
		If objRec.EOF Then
			LoadDataFromDB = False
			objRec.Close()
			Exit Function
		Else
			LoadDataFromDB = True
		End If

		' Text columns pass through SB_MyTrim and numeric ones through SB_MyVal; the column names
		' here must match those written by GetUpdateSQL and GetInsertSQL.
		strWorkerGroupNo = G_objService.SB_MyTrim(objRec.Fields("WorkerGroupNo").Value)
		lTsWorkType = G_objService.SB_MyVal(objRec.Fields("TsWorkType").Value)
		cTsPrice = G_objService.SB_MyVal(objRec.Fields("TsPrice").Value)
		strWorkPersonNo = G_objService.SB_MyTrim(objRec.Fields("WorkPersonNo").Value)
		strTsWorkNote = G_objService.SB_MyTrim(objRec.Fields("TsWorkNote").Value)
		cUnitPrice = G_objService.SB_MyVal(objRec.Fields("UnitPrice").Value)
		cWorkAmount = G_objService.SB_MyVal(objRec.Fields("WorkAmount").Value)
		cBasePrice = G_objService.SB_MyVal(objRec.Fields("BasePrice").Value)
		strProjectNo = G_objService.SB_MyTrim(objRec.Fields("ProjectNo").Value)
		strObjectNo = G_objService.SB_MyTrim(objRec.Fields("ObjectNo").Value)
		strRouteNo = G_objService.SB_MyTrim(objRec.Fields("RouteNo").Value)
		lJobType = G_objService.SB_MyVal(objRec.Fields("JobType").Value)
		lUnit = G_objService.SB_MyVal(objRec.Fields("Unit").Value)
		lRoleType = G_objService.SB_MyVal(objRec.Fields("RoleType").Value)
		cWorkHour = G_objService.SB_MyVal(objRec.Fields("WorkHour").Value)
		objRec.Close()
		Exit Function

ErrorHandle:
		' The return value is True only once the row was found, so an error while reading fields
		' clears the partly filled object, while an error in the query leaves it as it was.
		If LoadDataFromDB Then Me.ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
		' The recordset is closed only if it exists and is still open, since the error may come
		' before or after the Close calls above.
		If Not objRec Is Nothing AndAlso objRec.State <> ADODB.ObjectStateEnum.adStateClosed Then objRec.Close()
	End Function

	' #Private Method#
	'********************
	'* 名称：GetUpdateSQL
	'* 功能：返回Updata SQL 语句,旁路任何写表的管理
	'* 时间：2002.2.15
	'********************
	Private Function GetUpdateSQL() As String

		Dim strSQL As String

		' Text values are quoted after SB_FormatSQLString, numbers are written bare, and the key
		' is not in the SET list.
		strSQL = "Update TsUseWorker Set "
		strSQL = strSQL & "WorkerGroupNo='" & G_objService.SB_FormatSQLString(strWorkerGroupNo) & "',"
		strSQL = strSQL & "TsWorkType=" & lTsWorkType & ","
		strSQL = strSQL & "TsPrice=" & cTsPrice & ","
		strSQL = strSQL & "WorkPersonNo='" & G_objService.SB_FormatSQLString(strWorkPersonNo) & "',"
		strSQL = strSQL & "TsWorkNote='" & G_objService.SB_FormatSQLString(strTsWorkNote) & "',"
		strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
		strSQL = strSQL & "WorkAmount=" & cWorkAmount & ","
		strSQL = strSQL & "BasePrice=" & cBasePrice & ","
		strSQL = strSQL & "ProjectNo='" & G_objService.SB_FormatSQLString(strProjectNo) & "',"
		strSQL = strSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
		strSQL = strSQL & "RouteNo='" & G_objService.SB_FormatSQLString(strRouteNo) & "',"
		strSQL = strSQL & "JobType=" & lJobType & ","
		strSQL = strSQL & "Unit=" & lUnit & ","
		strSQL = strSQL & "RoleType=" & lRoleType & ","
		strSQL = strSQL & "WorkHour=" & cWorkHour & ""
		' Without this WHERE the statement would change every row in the table.
		strSQL = strSQL & " Where UseWorkerID=" & lUseWorkerID

		GetUpdateSQL = strSQL
	End Function


	'********************
	'* 名称：GetInsertSQL
	'* 功能：返回Insert SQL 语句,旁路任何写表的管理
	'* 时间：2002.2.15
	'********************
	Private Function GetInsertSQL() As String

		Dim strSQL As String

		' Column list and value list must keep the same order and count, 15 each; UseWorkerID is
		' left out so the database assigns it.
		strSQL = "Insert Into TsUseWorker ("
		strSQL = strSQL & "WorkerGroupNo,"
		strSQL = strSQL & "TsWorkType,"
		strSQL = strSQL & "TsPrice,"
		strSQL = strSQL & "WorkPersonNo,"
		strSQL = strSQL & "TsWorkNote,"
		strSQL = strSQL & "UnitPrice,"
		strSQL = strSQL & "WorkAmount,"
		strSQL = strSQL & "BasePrice,"
		strSQL = strSQL & "ProjectNo,"
		strSQL = strSQL & "ObjectNo,"
		strSQL = strSQL & "RouteNo,"
		strSQL = strSQL & "JobType,"
		strSQL = strSQL & "Unit,"
		strSQL = strSQL & "RoleType,"
		strSQL = strSQL & "WorkHour"
		strSQL = strSQL & ") Values("
		' Example: group "A1" and work type 2 begin the values as ('A1',2, followed by the price.
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerGroupNo) & "',"
		strSQL = strSQL & lTsWorkType & ","
		strSQL = strSQL & cTsPrice & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTsWorkNote) & "',"
		strSQL = strSQL & cUnitPrice & ","
		strSQL = strSQL & cWorkAmount & ","
		strSQL = strSQL & cBasePrice & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProjectNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRouteNo) & "',"
		strSQL = strSQL & lJobType & ","
		strSQL = strSQL & lUnit & ","
		strSQL = strSQL & lRoleType & ","
		strSQL = strSQL & cWorkHour & ""
		strSQL = strSQL & ")"

		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' Resets all fields and makes the object new with key -1; the constructor, Delete and the load
	''' error handlers rely on it.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJNEW
		lUseWorkerID = -1
		strWorkerGroupNo = ""
		lTsWorkType = 0
		cTsPrice = 0
		strWorkPersonNo = ""
		strTsWorkNote = ""
		cUnitPrice = 0
		cWorkAmount = 0
		cBasePrice = 0
		strProjectNo = ""
		strObjectNo = ""
		strRouteNo = ""
		' These three integer codes reset to -1, while the other numbers reset to 0.
		lJobType = -1
		lUnit = -1
		lRoleType = -1
		cWorkHour = 0
	End Sub
	' #Private Procedure#
	'********************
	'* 名称：SetDefaultNew
	'* 时间：2002.2.15
	'********************
	Private Sub SetDefaultNew()
		Me.ClearData
	End Sub


	' #Private Procedure#
	'********************
	'* 名称：ChangeObjStatus
	'* 时间：2002.2.15
	'********************
	Private Sub ChangeObjStatus()
		' Only the saved state changes; new and deleted objects keep their status on edits, and
		' dirty is already set.
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJNEW
				'** DO NOTHING

			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJDIRTY
				'** DO NOTHING

			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSAVED
				' Example: after SaveToDB marks the object saved, changing TsPrice from 10 to 12
				' moves it here to dirty, so the next SaveToDB sends an UPDATE.
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJDIRTY

			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJDELETED
				'** DO NOTHING
		End Select
	End Sub
End Class
