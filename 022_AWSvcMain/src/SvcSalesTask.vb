' Holds one SvcSalesTask row (sales number, year and month, department, task type, TEU count,
' profit amount, making date, maker and section numbers) in memory and moves it to and from the
' database through the service stored by SetService. LoadFromDB fills the fields and sets sosLoad,
' and each data setter that really changes a value calls ChangeObjStatus, which turns sosLoad into
' sosModify. SaveToDB then chooses an INSERT for sosNew, an UPDATE for sosModify or no write for
' sosLoad, so fields are set before saving. CopyFromDB and a successful Delete both leave the
' object in sosNew. Errors return False and leave text in ErrorMessage.
Option Strict Off
Option Explicit On
Imports CalvoBex

Public Class SvcSalesTask
	Inherits CalvoBex.SysBaseCargo

#Region "私有变量"
	''' <summary>
	''' Drives SaveToDB: sosNew inserts, sosModify updates and sosLoad skips the write; any other
	''' value, such as sosNoneExist, makes SaveToDB fail.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Some failures assign a fixed message that the error handler then extends with
	''' ErrorToString(); other paths only append, so text from an earlier failure can remain.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' Holds -1 until a load or insert supplies a real key; LoadFromDB, CopyFromDB and Delete read
	''' a negative value as having no key.
	''' </summary>
	Private lSalesTaskID As Integer
	Private strSalesNo As String
	Private lSalesYear As Integer
	Private lSalesMonth As Integer
	Private strDepartmentNo As String
	Private lTaskType As Integer
	Private lTEUCount As Integer
	''' <summary>
	''' A Decimal that is written into the SQL unquoted, by the same concatenation as the integer
	''' fields.
	''' </summary>
	Private cProfitCount As Decimal
	''' <summary>
	''' ClearData sets 1900-01-01, so a new task saved without a date is stored as '1900-01-01
	''' 00:00:00'.
	''' </summary>
	Private dtMakingdate As Date
	Private strMakingPersonNo As String
	Private strSectionNo As String
#End Region

#Region "类初始化函数"
	Public Sub New()
		MyBase.New()
		
		Call SetDefaultNew()
	End Sub
#End Region

#Region "设置数据库联结"
	''' <summary>
	''' Keeps the service only when it reports a live connection; otherwise it returns False and the
	''' previous G_objService, used by every database method here, stays in place.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect = False Then Return False
		
		G_objService = objSvc
		
		Return True
	End Function
#End Region

#Region "属性定义"
	''' <summary>
	''' Writes the status directly and bypasses ChangeObjStatus, so a caller can force any state,
	''' for example sosModify to make SaveToDB run an UPDATE.
	''' </summary>
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			Return strErrorMsg
		End Get
	End Property
	
	''' <summary>
	''' Does not call ChangeObjStatus, so changing the ID alone leaves the status as it was.
	''' </summary>
	Public Property SalesTaskID() As Integer
		Get
			Return lSalesTaskID
		End Get
		Set(ByVal Value As Integer)
			lSalesTaskID = Value
		End Set
	End Property
	
	Public Property SalesNo() As String
		Get
			Return strSalesNo
		End Get
		Set(ByVal Value As String)
			' Only a real change calls ChangeObjStatus; assigning the current value keeps a loaded
			' object at sosLoad, so SaveToDB writes nothing.
			If strSalesNo <> Value Then
				strSalesNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SalesYear() As Integer
		Get
			Return lSalesYear
		End Get
		Set(ByVal Value As Integer)
			If lSalesYear <> Value Then
				lSalesYear = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SalesMonth() As Integer
		Get
			Return lSalesMonth
		End Get
		Set(ByVal Value As Integer)
			' No range is enforced here; any integer, such as 13, is kept and saved as given.
			If lSalesMonth <> Value Then
				lSalesMonth = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DepartmentNo() As String
		Get
			Return strDepartmentNo
		End Get
		Set(ByVal Value As String)
			If strDepartmentNo <> Value Then
				strDepartmentNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property TaskType() As Integer
		Get
			Return lTaskType
		End Get
		Set(ByVal Value As Integer)
			If lTaskType <> Value Then
				lTaskType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property TEUCount() As Integer
		Get
			Return lTEUCount
		End Get
		Set(ByVal Value As Integer)
			If lTEUCount <> Value Then
				lTEUCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	
	Public Property ProfitCount() As Decimal
		Get
			Return cProfitCount
		End Get
		Set(ByVal Value As Decimal)
			If cProfitCount <> Value Then
				cProfitCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Makingdate() As Date
		Get
			Return dtMakingdate
		End Get
		Set(ByVal Value As Date)
			' Compares the full date and time, so changing only the time still marks a loaded
			' object modified.
			If dtMakingdate <> Value Then
				dtMakingdate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MakingPersonNo() As String
		Get
			Return strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SectionNo() As String
		Get
			Return strSectionNo
		End Get
		Set(ByVal Value As String)
			If strSectionNo <> Value Then
				strSectionNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
#End Region

#Region "公用函数部分"
	''' <summary>
	''' The key defaults to the object's own ID, which is -1 on a fresh object, so a call without an
	''' argument returns False before touching the database. A missing row or any error jumps to EH,
	''' which clears every field back to sosNew.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo EH
		
		Dim bResult As Boolean
		
		If lKey < 0 Then lKey = lSalesTaskID
		If lKey < 0 Then Return False
		
		bResult = False
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(lKey) Then
				lSalesTaskID = lKey
				bResult = True
			Else
				GoTo EH
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo EH
		End If
		
		lObjStatus = SysConst.SysObjStatusConstants.sosLoad '修改后依然保存在内存
		
		Return bResult
EH: 
		Call ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString()
		
		Return False
		
	End Function
	
	''' <summary>
	''' Uses a stored row as a template for a new record: on success the ID is -1 and the status
	''' sosNew, so the next SaveToDB inserts a copy under a new key.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		Dim bResult As Boolean
		
		If lKey < 0 Then lKey = lSalesTaskID
		If lKey < 0 Then Return False
		
		' The same row is already held unchanged, so its fields are reused without a read. The ID
		' becomes -1 as below, and SaveToDB sets the inserted ID.
		If lKey = lSalesTaskID And lObjStatus = SysConst.SysObjStatusConstants.sosLoad Then
			lSalesTaskID = -1
			lObjStatus = SysConst.SysObjStatusConstants.sosNew
			Return True
		End If
		
		' When a full load is needed and fails, LoadFromDB has already cleared the fields, so the
		' object is left empty at sosNew.
		bResult = LoadFromDB(lKey)
		If bResult Then
			lSalesTaskID = -1
			lObjStatus = SysConst.SysObjStatusConstants.sosNew
			Return True
		Else
			Return False
		End If
		
	End Function
	
	''' <summary>
	''' Call this after setting fields. For a loaded object that was never changed it returns True
	''' without any SQL.
	''' </summary>
	Public Function SaveToDB() As Boolean
		On Error GoTo EH
		
		Dim bResult As Boolean
		Dim strSQL As String
		
		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.sosNew
					
					'获取插入SQL语句
					strSQL = GetInsertSQL()
					lSalesTaskID = G_objService.DB_GetInsertID(strSQL, False)
					' A returned ID of 0 or less is treated as a failed insert, and the ID field
					' keeps that returned value.
					If lSalesTaskID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.sosLoad
						bResult = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo EH
					End If
					
				Case SysConst.SysObjStatusConstants.sosModify
					
					'获取更新SQL语句
					strSQL = GetUpdateSQL()
					
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.sosLoad
						bResult = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo EH
					End If
					
				Case SysConst.SysObjStatusConstants.sosLoad
					bResult = True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo EH
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo EH
		End If
		
		Return bResult
EH: 
		strErrorMsg = strErrorMsg & ErrorToString()
		
		Return False
	End Function
	
	''' <summary>
	''' Deletes by the given key, which may differ from this object's ID. On success the status goes
	''' to sosNew and ClearData then resets all fields; on failure they are kept.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo EH
		
		If lKey < 0 Then lKey = lSalesTaskID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Dim bResult As Boolean
		Dim strSQL As String
		
		bResult = False
		If G_objService.DB_IsConnect Then
			strSQL = "Delete From SvcSalesTask Where SalesTaskID= " & lKey
			
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = SysConst.SysObjStatusConstants.sosNew
				bResult = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo EH
			End If
			bResult = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo EH
		End If
		
		Call ClearData(False)
		Return bResult
EH: 
		strErrorMsg = strErrorMsg & ErrorToString()
		
		Return False
	End Function
#End Region

#Region "私有函数部分"
	''' <summary>
	''' Returns False with the fields untouched when no row matches. Otherwise it fills all ten data
	''' fields from the recordset and closes it before returning.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo EH
		
		Dim bResult As Boolean
		
		Dim oRs As ADODB.Recordset
		Dim strSQL As String
		
		strSQL = "Select * From SvcSalesTask Where SalesTaskID = " & lKey
		
		oRs = G_objService.DB_ExecSelectSQL(strSQL, False)
		If oRs.EOF Then
			oRs.Close()
			bResult = False
			Exit Function
		End If
		
		bResult = True
		
		strSalesNo = G_objService.SB_MyTrim(oRs.Fields("SalesNo").Value)
		
		lSalesYear = G_objService.SB_MyVal(oRs.Fields("SalesYear").Value)
		
		lSalesMonth = G_objService.SB_MyVal(oRs.Fields("SalesMonth").Value)
		
		strDepartmentNo = G_objService.SB_MyTrim(oRs.Fields("DepartmentNo").Value)
		
		lTaskType = G_objService.SB_MyVal(oRs.Fields("TaskType").Value)
		
		lTEUCount = G_objService.SB_MyVal(oRs.Fields("TEUCount").Value)
		
		' The profit column is read through SB_MyVal like the integer columns and assigned into
		' the Decimal field.
		cProfitCount = G_objService.SB_MyVal(oRs.Fields("ProfitCount").Value)
		
		' The date column goes through DB_MyDate rather than SB_MyVal or SB_MyTrim.
		dtMakingdate = G_objService.DB_MyDate(oRs.Fields("Makingdate").Value)
		
		strMakingPersonNo = G_objService.SB_MyTrim(oRs.Fields("MakingPersonNo").Value)
		
		strSectionNo = G_objService.SB_MyTrim(oRs.Fields("SectionNo").Value)
		oRs.Close()
		
		Return bResult
EH: 
		
		strErrorMsg = strErrorMsg & ErrorToString()
		' Closes only a recordset that exists and is still open, so an error from the select call
		' itself does not trigger a second error here.
		If Not oRs Is Nothing AndAlso oRs.State <> ADODB.ObjectStateEnum.adStateClosed Then oRs.Close()
		
		Return False
		
	End Function
	
	
	''' <summary>
	''' String fields pass through SB_FormatSQLString inside single quotes, and numeric fields are
	''' concatenated bare. The WHERE clause uses the current ID, so this is only meaningful for a
	''' loaded key, which the sosModify path ensures.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		
		strSQL = "Update SvcSalesTask Set "
		strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
		strSQL = strSQL & "SalesYear=" & lSalesYear & ","
		strSQL = strSQL & "SalesMonth=" & lSalesMonth & ","
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "TaskType=" & lTaskType & ","
		strSQL = strSQL & "TEUCount=" & lTEUCount & ","
		strSQL = strSQL & "ProfitCount=" & cProfitCount & ","
		' The date is written as quoted text; 2 p.m. on the default date, for example, gives
		' '1900-01-01 14:00:00'.
		strSQL = strSQL & "Makingdate='" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "'"
		
		strSQL = strSQL & " Where SalesTaskID=" & lSalesTaskID
		
		Return strSQL
	End Function
	
	''' <summary>
	''' The ID column is omitted and SaveToDB takes the new key from DB_GetInsertID; the column
	''' order here must match the value order below.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		
		strSQL = "Insert Into SvcSalesTask ("
		strSQL = strSQL & "SalesNo,"
		strSQL = strSQL & "SalesYear,"
		strSQL = strSQL & "SalesMonth,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "TaskType,"
		strSQL = strSQL & "TEUCount,"
		strSQL = strSQL & "ProfitCount,"
		strSQL = strSQL & "Makingdate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "SectionNo"
		
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
		strSQL = strSQL & lSalesYear & ","
		strSQL = strSQL & lSalesMonth & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & lTaskType & ","
		strSQL = strSQL & lTEUCount & ","
		strSQL = strSQL & cProfitCount & ","
		strSQL = strSQL & "'" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "'"
		
		strSQL = strSQL & ")"
		
		Return strSQL
	End Function
	
	''' <summary>
	''' Resets to the constructor's defaults: status sosNew, ID -1, empty strings, zero numbers and
	''' a 1900-01-01 making date.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		lObjStatus = SysConst.SysObjStatusConstants.sosNew
		lSalesTaskID = -1
		strSalesNo = ""
		lSalesYear = 0
		lSalesMonth = 0
		strDepartmentNo = ""
		lTaskType = 0
		lTEUCount = 0
		cProfitCount = 0
		dtMakingdate = CDate("1900-01-01")
		strMakingPersonNo = ""
		strSectionNo = ""
	End Sub
	
	Private Sub SetDefaultNew()
		
		Call ClearData()
	End Sub
	
	''' <summary>
	''' Only sosLoad changes, to sosModify; a new record stays sosNew so that it is still inserted
	''' rather than updated.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		Select Case lObjStatus
			Case SysConst.SysObjStatusConstants.sosNoneExist
				'不存在，不必修改状态
			Case SysConst.SysObjStatusConstants.sosNew
				'新增状态不改变
			Case SysConst.SysObjStatusConstants.sosLoad
				lObjStatus = SysConst.SysObjStatusConstants.sosModify
			Case SysConst.SysObjStatusConstants.sosModify
				'修改状态不改变
		End Select
	End Sub
#End Region
End Class
