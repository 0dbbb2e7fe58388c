' Holds one row of the SvcOrderTrace table in private fields and writes it back with SQL built
' from those fields. A status value records whether the object is new, unchanged since it was
' read, or edited after reading, and SaveToDB uses it to choose an insert, an update or no write.
' Record setters call ChangeObjStatus only when the value really changes. LoadFromDB fills the
' fields through LoadDataFromDB, while CopyFromDB loads a row and then detaches it so the next
' save inserts a copy. Every database call goes through G_objService, which SetService assigns
' from a connected SysServer, and failures are reported through ErrorMessage instead of being
' raised.
Imports EvaluationEngine
Imports CalvoBex

Public Class SvcOrderTrace
	Inherits SysBaseCargo
	''' <summary>
	''' Chooses what SaveToDB does: ClearData sets soNew, a successful load or save sets
	''' soReadFromDatabase, and ChangeObjStatus moves soReadFromDatabase to
	''' soReadFromDatabaseChanged.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants	'对象状态
	''' <summary>
	''' Failure paths append to this text rather than replace it, and no method here empties it.
	''' </summary>
	Private strErrorMsg As String							'最近一次错误信息

	''' <summary>
	''' Holds -1 while the object has no row; after an insert it holds the key returned by
	''' DB_GetInsertID, and GetUpdateSQL and Delete use it to find the row.
	''' </summary>
	Private lTraceID As Integer	'追踪ID
	Private lOrderBillID As Integer	'主单位ID
	Private lExpressID As Integer	'运输单位ID
	Private lTruckBillID As Integer	'汽车运输单ID
	Private lTrkCarBillID As Integer	'汽车单ID
	Private lTrcInnerType As Integer	'追踪内容类型
	Private lTrcStatusType As Integer	'追踪状态类型
	Private dtTrcBeginTime As Date	'追踪开始时间
	Private strTraceNote As String	'追踪说明
	Private strMakingPerson As String	'制单人
	Private dtMakingDate As Date	'制单日期
	Private lShowFlag As Integer	'显示标记
	Private strDepartmentNo As String	'部门编号

	Public Sub New()
		' SetDefaultNew calls ClearData, so a new object starts as soNew with -1 keys and
		' 1900-01-01 dates.
		Call SetDefaultNew()
	End Sub

	'=================================
	'设置数据库操作对象
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		' A service that is not connected is refused and G_objService keeps its previous value, so
		' the caller must check the returned flag.
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function

	'=================================
	'获取对象状态
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal nv As SysConst.SysObjStatusConstants)
			' Writes the status directly and bypasses ChangeObjStatus, so the caller can force any
			' state, including one SaveToDB rejects.
			If lObjStatus = nv Then Exit Property
			lObjStatus = nv
		End Set
	End Property

	'=================================
	'获取错误信息
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property

	'=================================
	'追踪ID 
	Public Property TraceID() As Integer
		Get
			TraceID = lTraceID
		End Get
		Set(ByVal nv As Integer)
			' Unlike the other setters this one does not mark the object changed, yet the new key
			' is used by the WHERE clause of the next update and as the default key for
			' LoadFromDB, CopyFromDB and Delete.
			lTraceID = nv
		End Set
	End Property

	'=================================
	'主单位ID 
	Public Property OrderBillID() As Integer
		Get
			OrderBillID = lOrderBillID
		End Get
		Set(ByVal nv As Integer)
			' Returns early when the value is unchanged, so assigning the same value again does
			' not trigger an update on save; every record setter below follows this pattern.
			If lOrderBillID = nv Then Exit Property
			lOrderBillID = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'运输单位ID 
	Public Property ExpressID() As Integer
		Get
			ExpressID = lExpressID
		End Get
		Set(ByVal nv As Integer)
			If lExpressID = nv Then Exit Property
			lExpressID = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'汽车运输单ID 
	Public Property TruckBillID() As Integer
		Get
			TruckBillID = lTruckBillID
		End Get
		Set(ByVal nv As Integer)
			If lTruckBillID = nv Then Exit Property
			lTruckBillID = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'汽车单ID 
	Public Property TrkCarBillID() As Integer
		Get
			TrkCarBillID = lTrkCarBillID
		End Get
		Set(ByVal nv As Integer)
			If lTrkCarBillID = nv Then Exit Property
			lTrkCarBillID = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'追踪内容类型 
	Public Property TrcInnerType() As Integer
		Get
			TrcInnerType = lTrcInnerType
		End Get
		Set(ByVal nv As Integer)
			If lTrcInnerType = nv Then Exit Property
			lTrcInnerType = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'追踪状态类型 
	Public Property TrcStatusType() As Integer
		Get
			TrcStatusType = lTrcStatusType
		End Get
		Set(ByVal nv As Integer)
			If lTrcStatusType = nv Then Exit Property
			lTrcStatusType = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'追踪开始时间 
	Public Property TrcBeginTime() As Date
		Get
			TrcBeginTime = dtTrcBeginTime
		End Get
		Set(ByVal nv As Date)
			If dtTrcBeginTime = nv Then Exit Property
			dtTrcBeginTime = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'追踪说明 
	Public Property TraceNote() As String
		Get
			TraceNote = strTraceNote
		End Get
		Set(ByVal nv As String)
			' VB string "=" treats Nothing and "" as equal, so assigning Nothing to an empty note
			' does not mark the object changed.
			If strTraceNote = nv Then Exit Property
			strTraceNote = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'制单人 
	Public Property MakingPerson() As String
		Get
			MakingPerson = strMakingPerson
		End Get
		Set(ByVal nv As String)
			If strMakingPerson = nv Then Exit Property
			strMakingPerson = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'制单日期 
	Public Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal nv As Date)
			If dtMakingDate = nv Then Exit Property
			dtMakingDate = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'显示标记 
	Public Property ShowFlag() As Integer
		Get
			ShowFlag = lShowFlag
		End Get
		Set(ByVal nv As Integer)
			If lShowFlag = nv Then Exit Property
			lShowFlag = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'部门编号 
	Public Property DepartmentNo() As String
		Get
			DepartmentNo = strDepartmentNo
		End Get
		Set(ByVal nv As String)
			If strDepartmentNo = nv Then Exit Property
			strDepartmentNo = nv
			Call ChangeObjStatus()
		End Set
	End Property

	'=================================
	'读取
Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
       On Error GoTo L1
       ' A negative or omitted key falls back to the current TraceID; if that is also negative the
       ' function returns False without touching the fields or the error text.
       If lKey < 0 Then lKey = lTraceID
       If lKey < 0 Then
           Exit Function
       End If

       LoadFromDB = False

       If G_objService.DB_IsConnect Then
           If Me.LoadDataFromDB(lKey) = True Then	'读数据
               ' The key is stored only after the read succeeds, so later updates target the row
               ' just read.
               lTraceID = lKey
               LoadFromDB = True
           Else
               GoTo L1
           End If
       Else
           strErrorMsg = "没有数据库联结!"
           GoTo L1
       End If
       ' Set only on success, so setters called after a load mark the object
       ' soReadFromDatabaseChanged.
       lObjStatus = SysConst.SysObjStatusConstants.soReadFromDatabase
       Exit Function
L1:
       ' Any failure wipes the previous data, sets TraceID to -1 and resets status to soNew, so
       ' the object never keeps stale values after a failed load.
       Call ClearData()
       strErrorMsg = strErrorMsg & ErrorToString()
       LoadFromDB = False
   End Function


'=================================
'根据索引从数据库读入
Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
	If lKey < 0 Then lKey = lTraceID
	If lKey < 0 Then
		CopyFromDB = False
	ElseIf lKey = lTraceID And lObjStatus = SysConst.SysObjStatusConstants.soReadFromDatabase Then
		lTraceID = -1
		lObjStatus = SysConst.SysObjStatusConstants.soNew
		CopyFromDB = True
	ElseIf LoadFromDB(lKey) = True Then	'通过读数据来复制
		lTraceID = -1	'必须设为新
		lObjStatus = SysConst.SysObjStatusConstants.soNew
		CopyFromDB = True
	Else
		CopyFromDB = False
	End If
End Function

   '=================================
   Public Function SaveToDB() As Boolean
       On Error GoTo L1
       If G_objService.DB_IsConnect Then
           Dim strSql As String
           Select Case lObjStatus
               Case SysConst.SysObjStatusConstants.soNew
                   strSql = GetInsertSQL()
                   ' The insert returns the new key; any value of 0 or less counts as failure and
                   ' stays in lTraceID.
                   lTraceID = G_objService.DB_GetInsertID(strSql, False)
                   If lTraceID > 0 Then
                       lObjStatus = SysConst.SysObjStatusConstants.soReadFromDatabase
                       SaveToDB = True
                   Else
                       strErrorMsg = "新增数据错误!"
                       GoTo L1
                   End If
               Case SysConst.SysObjStatusConstants.soReadFromDatabaseChanged
                   strSql = GetUpdateSQL()
                   If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                       lObjStatus = SysConst.SysObjStatusConstants.soReadFromDatabase
                       SaveToDB = True
                   Else
                       strErrorMsg = "更新数据错误!"
                       GoTo L1
                   End If
               ' Nothing was edited since the last read or save, so no SQL is sent and the call
               ' still succeeds.
               Case SysConst.SysObjStatusConstants.soReadFromDatabase
                   SaveToDB = True
               ' Any other status, soNewChanged included, ends here as a failure.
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

   '=================================
   '删除
   Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
       On Error GoTo L1
       If lKey < 0 Then lKey = lTraceID
       ' Deletion needs an explicit key or a loaded TraceID.
       If lKey < 0 Then
           strErrorMsg = "请输入编号!"
           Delete = False
           Exit Function
       End If

       Delete = False

       If G_objService.DB_IsConnect Then
           Dim strSql As String
           ' Deletes by lKey, which can differ from this object's own TraceID; the object is still
           ' cleared afterwards.
           strSql = "Delete From SvcOrderTrace Where " & "TraceID= " & lKey

           If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
               lObjStatus = SysConst.SysObjStatusConstants.soNew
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

       ' Reached only after a successful delete; it empties the fields so the object no longer
       ' describes the removed row.
       Call ClearData()
       Exit Function
L1:
       strErrorMsg = strErrorMsg & ErrorToString()
       Delete = False
   End Function

   '=================================
   '从数据库中读一条记录
   Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
       On Error GoTo L0

       Dim rs As ADODB.Recordset
       ' Reads the row by key; the columns are then taken by name, so column order in the table
       ' does not matter.
       rs = G_objService.DB_ExecSelectSQL("Select * From SvcOrderTrace Where TraceID = " & lKey & "", False)
       With rs
           ' An empty result means no row has this key; the recordset is closed and LoadFromDB
           ' treats it as a failure.
           If .EOF Then
               .Close()
               LoadDataFromDB = False
               Exit Function
           End If

           ' Set before the fields are read; if reading a field raises an error, L0 turns the
           ' result back to False.
           LoadDataFromDB = True
           ' Each column goes through a G_objService helper chosen by its type: SB_MyVal for
           ' numbers, DB_MyDate for dates and SB_MyTrim for text.
           lOrderBillID = G_objService.SB_MyVal(.Fields("OrderBillID").Value)
           lExpressID = G_objService.SB_MyVal(.Fields("ExpressID").Value)
           lTruckBillID = G_objService.SB_MyVal(.Fields("TruckBillID").Value)
           lTrkCarBillID = G_objService.SB_MyVal(.Fields("TrkCarBillID").Value)
           lTrcInnerType = G_objService.SB_MyVal(.Fields("TrcInnerType").Value)
           lTrcStatusType = G_objService.SB_MyVal(.Fields("TrcStatusType").Value)
           dtTrcBeginTime = G_objService.DB_MyDate(.Fields("TrcBeginTime").Value)
           strTraceNote = G_objService.SB_MyTrim(.Fields("TraceNote").Value)
           strMakingPerson = G_objService.SB_MyTrim(.Fields("MakingPerson").Value)
           dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
           lShowFlag = G_objService.SB_MyVal(.Fields("ShowFlag").Value)
           strDepartmentNo = G_objService.SB_MyTrim(.Fields("DepartmentNo").Value)
           .Close()
       End With
       Exit Function
L0:
       strErrorMsg = strErrorMsg & ErrorToString()
       ' rs is Nothing when the query call itself failed, so it is closed only if it exists and is
       ' still open.
       If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
       LoadDataFromDB = False
   End Function

   '=================================

   Private Function GetUpdateSQL() As String
       Dim strSql As String
       ' Rewrites all twelve data columns on every update, not only the edited ones; TraceID
       ' appears only in the WHERE clause.
       strSql = "Update SvcOrderTrace Set "

       strSql = strSql & "OrderBillID=" & lOrderBillID & ","
       strSql = strSql & "ExpressID=" & lExpressID & ","
       strSql = strSql & "TruckBillID=" & lTruckBillID & ","
       strSql = strSql & "TrkCarBillID=" & lTrkCarBillID & ","
       strSql = strSql & "TrcInnerType=" & lTrcInnerType & ","
       strSql = strSql & "TrcStatusType=" & lTrcStatusType & ","
       ' Dates are written as quoted yyyy-MM-dd HH:mm:ss text, so the cleared default becomes
       ' '1900-01-01 00:00:00'; text fields go through SB_FormatSQLString before they are quoted.
       strSql = strSql & "TrcBeginTime='" & Format(dtTrcBeginTime, "yyyy-MM-dd HH:mm:ss") & "',"
       strSql = strSql & "TraceNote='" & G_objService.SB_FormatSQLString(strTraceNote) & "',"
       strSql = strSql & "MakingPerson='" & G_objService.SB_FormatSQLString(strMakingPerson) & "',"
       strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
       strSql = strSql & "ShowFlag=" & lShowFlag & ","
       strSql = strSql & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
       strSql = strSql & " Where TraceID=" & lTraceID & ""
       GetUpdateSQL = strSql
   End Function

   '=================================
   '获取插入SQL语句
   Private Function GetInsertSQL() As String
       Dim strSql As String
       ' TraceID is left out because the database supplies the key, which SaveToDB reads back
       ' through DB_GetInsertID; the column list and the value list below must keep the same
       ' order.
       strSql = "Insert Into SvcOrderTrace ("
       strSql = strSql & "OrderBillID,"
       strSql = strSql & "ExpressID,"
       strSql = strSql & "TruckBillID,"
       strSql = strSql & "TrkCarBillID,"
       strSql = strSql & "TrcInnerType,"
       strSql = strSql & "TrcStatusType,"
       strSql = strSql & "TrcBeginTime,"
       strSql = strSql & "TraceNote,"
       strSql = strSql & "MakingPerson,"
       strSql = strSql & "MakingDate,"
       strSql = strSql & "ShowFlag,"
       strSql = strSql & "DepartmentNo"
       strSql = strSql & ") Values("
       strSql = strSql & lOrderBillID & ","
       strSql = strSql & lExpressID & ","
       strSql = strSql & lTruckBillID & ","
       strSql = strSql & lTrkCarBillID & ","
       strSql = strSql & lTrcInnerType & ","
       strSql = strSql & lTrcStatusType & ","
       strSql = strSql & "'" & Format(dtTrcBeginTime, "yyyy-MM-dd HH:mm:ss") & "',"
       strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTraceNote) & "',"
       strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPerson) & "',"
       strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
       strSql = strSql & lShowFlag & ","
       strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
       strSql = strSql & ")"
       GetInsertSQL = strSql
   End Function

   '=================================
   '清除数据，设置状态为soNew 
   Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
       ' Setting soNew here means the next SaveToDB will insert rather than update.
       lObjStatus = SysConst.SysObjStatusConstants.soNew

       lTraceID = -1
       ' Reference IDs reset to -1 while the type, status and flag fields reset to 0.
       lOrderBillID = -1
       lExpressID = -1
       lTruckBillID = -1
       lTrkCarBillID = -1
       lTrcInnerType = 0
       lTrcStatusType = 0
       ' The string literal is converted implicitly to a Date at midnight.
       dtTrcBeginTime = "1900-01-01"
       strTraceNote = ""
       strMakingPerson = ""
       dtMakingDate = "1900-01-01"
       lShowFlag = 0
       strDepartmentNo = ""
   End Sub

   '=================================
   '设置默认为新的有效状态
   Private Sub SetDefaultNew()
	' The constructor's only step, so a new object and a cleared object hold the same defaults.
	Call ClearData()
End Sub

'=================================
'改变对象状态
Private Sub ChangeObjStatus()
	Select Case lObjStatus
		' A new object stays soNew after edits, so its first save is still an insert.
		Case SysConst.SysObjStatusConstants.soNew
			Exit Sub
		Case SysConst.SysObjStatusConstants.soReadFromDatabaseChanged
			Exit Sub
		Case SysConst.SysObjStatusConstants.soReadFromDatabase
			' Only an object read from the database moves to the changed state;
			' soReadFromDatabaseChanged stays as it is and soNewChanged is left unchanged.
			lObjStatus = SysConst.SysObjStatusConstants.soReadFromDatabaseChanged
		Case SysConst.SysObjStatusConstants.soNewChanged
	End Select
End Sub
End Class
