' Holds one row of the MyExamine table in memory and moves it to and from the database through the
' shared G_objService. SetService must run first, because LoadFromDB, SaveToDB and Delete all call
' G_objService. The object follows a small status cycle. The constructor and ClearData give objNew
' with ID -1. A successful load or save gives objComplete. Any real property change then turns
' objComplete into objModified. SaveToDB reads this status to choose between an INSERT, an UPDATE
' or no write at all.
Imports CalvoBex

Public Class MyExamine
	''' <summary>
	''' SaveToDB picks its action from this status, and only LoadFromDB, SaveToDB, Delete,
	''' CopyFromDB, ClearData and the ObjStatus setter change it directly.
	''' </summary>
	Dim lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Error handlers append the runtime error text to this field, while other failures overwrite
	''' it. ClearData does not reset it, so it can still hold text from an earlier call.
	''' </summary>
	Dim strErrorMsg As String
	'- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
	Dim lExamineID AS Integer	'考核编号
	Dim lExamineType AS Integer	'考核类别
	Dim strExamineNo AS String	'考核单据号
	Dim dtMakingDate AS Date	'制单日期
	Dim strMakingPersonNo AS String	'制单人
	Dim strDepartmentNo AS String	'制单部门
	Dim strExamineDesc AS String	'考核描述
	Dim dtBeginDate AS Date	'开始时间
	Dim dtEndDate AS Date	'结束时间
	Dim lExamineStatus AS Integer	'考核结果
	Dim cScoreFull AS Decimal	'总分计入
	Dim lCertFlag AS Integer	'-1为未审核，0为已审核
	Dim dtCertDate AS Date	'审核时间
	Dim strCertPersonNo AS String	'审核人
	'考核编号
	Public Property ExamineID() As Integer
		Get
			ExamineID = lExamineID
		End Get
		Set 
			lExamineID = value
		End Set	
	End Property
	'考核类别
	Public Property ExamineType() As Integer
		Get
			ExamineType = lExamineType
		End Get
		Set 
			' Each setter compares before assigning, so writing back the same value leaves a
			' loaded object objComplete and SaveToDB skips the write.
			If lExamineType<> value Then
				lExamineType = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'考核单据号
	Public Property ExamineNo() As String
		Get
			ExamineNo = strExamineNo
		End Get
		Set 
			If strExamineNo<> value Then
				strExamineNo = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'制单日期
	Public Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		Set 
			If dtMakingDate<> value Then
				dtMakingDate = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'制单人
	Public Property MakingPersonNo() As String
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set 
			If strMakingPersonNo<> value Then
				strMakingPersonNo = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'制单部门
	Public Property DepartmentNo() As String
		Get
			DepartmentNo = strDepartmentNo
		End Get
		Set 
			If strDepartmentNo<> value Then
				strDepartmentNo = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'考核描述
	Public Property ExamineDesc() As String
		Get
			ExamineDesc = strExamineDesc
		End Get
		Set 
			If strExamineDesc<> value Then
				strExamineDesc = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'开始时间
	Public Property BeginDate() As Date
		Get
			BeginDate = dtBeginDate
		End Get
		Set 
			If dtBeginDate<> value Then
				dtBeginDate = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'结束时间
	Public Property EndDate() As Date
		Get
			EndDate = dtEndDate
		End Get
		Set 
			If dtEndDate<> value Then
				dtEndDate = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'考核结果
	Public Property ExamineStatus() As Integer
		Get
			ExamineStatus = lExamineStatus
		End Get
		Set 
			If lExamineStatus<> value Then
				lExamineStatus = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'总分计入
	Public Property ScoreFull() As Decimal
		Get
			ScoreFull = cScoreFull
		End Get
		Set 
			If cScoreFull<> value Then
				cScoreFull = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'-1为未审核，0为已审核
	Public Property CertFlag() As Integer
		Get
			CertFlag = lCertFlag
		End Get
		Set 
			If lCertFlag<> value Then
				lCertFlag = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'审核时间
	Public Property CertDate() As Date
		Get
			CertDate = dtCertDate
		End Get
		Set 
			If dtCertDate<> value Then
				dtCertDate = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property
	'审核人
	Public Property CertPersonNo() As String
		Get
			CertPersonNo = strCertPersonNo
		End Get
		Set 
			If strCertPersonNo<> value Then
				strCertPersonNo = value
				Call ChangeObjStatus()
			End If		
		End Set	
	End Property

	''' <summary>
	''' Runs ClearData through SetDefaultNew, so a fresh object starts as objNew with ID -1 and
	''' placeholder dates.
	''' </summary>
	Public Sub New()
		Call SetDefaultNew()
	End Sub

	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set
			' Writes the status directly without ChangeObjStatus, so a caller can force a state,
			' for example objModified to make SaveToDB run an UPDATE.
			If lObjStatus <> value Then lObjStatus = value
		End Set
	End Property

	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property

	''' <summary>
	''' Stores the service only if it reports a connection. Otherwise it returns false and keeps
	''' whatever service was there before.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			SetService = true
		Else
			SetService = false
		End If
	End Function

	Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
	On Error GoTo L1

		Dim bReturn As Boolean

		' With the default -1 the stored ID is used. For a new object both are -1, so the call
		' returns false without setting an error message.
		If lKey < 0 Then lKey = lExamineID
		If lKey < 0 Then
			LoadFromDB = false
			Exit Function
		End If

		bReturn = false

		If G_objService.DB_IsConnect() Then
			If Not LoadDataFromDB(lKey) Then Exit Function
			' The key is written only after a successful read, because LoadDataFromDB fills every
			' field except the ID.
			lExamineID = lKey
			bReturn = true
		Else
			strErrorMsg = "没有数据库联结!"
			Exit Function
		End If

		' Marking the object complete lets later setter calls turn it into objModified.
		lObjStatus = SysConst.SysObjStatusConstants.objComplete
		LoadFromDB = bReturn
		Exit Function

L1:
		' A runtime error leaves the object reset to a blank objNew, not half loaded.
		Call ClearData(false)
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = false
	End Function

	Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
		' The result becomes an unsaved duplicate. Example: the object holds row 5 as objComplete,
		' and CopyFromDB() only sets the ID to -1 and the status to objNew, so the next SaveToDB
		' inserts a new row with the same field values.
		If lKey < 0 Then lKey = lExamineID
		If lKey < 0 Then
			CopyFromDB = false
		ElseIf lKey = lExamineID And lObjStatus = SysConst.SysObjStatusConstants.objComplete Then
			lExamineID = -1
			lObjStatus = SysConst.SysObjStatusConstants.objNew
			CopyFromDB = true
		ElseIf LoadFromDB(lKey) Then
			lExamineID = -1
			lObjStatus = SysConst.SysObjStatusConstants.objNew
			CopyFromDB = true
		Else
			CopyFromDB = false
		End If
	End Function

	Public Function SaveToDB() As Boolean
	On Error GoTo L1
		Dim bReturn As Boolean
		Dim strSQL As String

		If G_objService.DB_IsConnect() Then
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.objNew
					strSQL = GetInsertSQL()
					' The key returned by DB_GetInsertID becomes this object's ID. A value of zero
					' or less counts as failure, and the status stays objNew.
					lExamineID = G_objService.DB_GetInsertID(strSQL, False)
					If lExamineID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.objComplete
						bReturn = true
					Else
						strErrorMsg = "新增数据错误!"
						Exit Function
					End If
					
				Case SysConst.SysObjStatusConstants.objModified
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.objComplete
						bReturn = true
					Else
						strErrorMsg = "更新数据错误!"
						Exit Function
					End If
					
				' An unchanged object needs no write and still counts as saved.
				Case SysConst.SysObjStatusConstants.objComplete
					bReturn = true
					
				' Any other status, such as objDeleted, is refused with a message.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					Exit Function
					
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			Exit Function
		End If
		SaveToDB = bReturn
		Exit Function

L1:
		strErrorMsg = strErrorMsg & ErrorToString
		SaveToDB = false
	End Function

	Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
	On Error GoTo L1
		Dim bReturn As Boolean
		Dim strSQL As String

		' Uses the same key fallback as LoadFromDB, but it sets a message when no key is
		' available.
		If lKey < 0 Then lKey = lExamineID
		If lKey < 0 Then
			Delete = false
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		bReturn = false
		If G_objService.DB_IsConnect() Then
			' An explicit key may name another row; this object is cleared below only when the
			' delete of its own row succeeds.
			strSQL = "Delete From MyExamine Where ExamineID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				If lKey = lExamineID Then lObjStatus = SysConst.SysObjStatusConstants.objNew
				bReturn = true
			Else
				strErrorMsg = "删除数据错误!"
				Exit Function
			End If

			bReturn = true
		Else
			strErrorMsg = "没有数据库联结!"
			Exit Function
		End If

		' Deleting this object's own row resets it through ClearData to ID -1 and objNew, so it
		' can be filled again and inserted as a new row.
		If lKey = lExamineID Then Call ClearData(false)
		Delete = bReturn
		Exit Function
L1:
		strErrorMsg = strErrorMsg & ErrorToString
		Delete = false
	End Function

	''' <summary>
	''' Reads a single row by key into the fields. It returns true only when a row was found and
	''' every column was read.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
	On Error GoTo L0

		Dim objRecord As ADODB.Recordset
		Dim bReturn As Boolean

		objRecord = G_objService.DB_ExecSelectSQL( _
			"Select * From MyExamine Where ExamineID = " & lKey, False)

		' A missing row returns false with no message and leaves the current field values as they
		' were.
		If objRecord.EOF Then
			bReturn = false
			objRecord.Close()
			Exit Function
		End If

		bReturn = true
		' Each column goes through the service's SB_MyVal, SB_MyTrim or DB_MyDate helper before it
		' is stored. The column names here must match those used in GetUpdateSQL and GetInsertSQL.
		lExamineType = G_objService.SB_MyVal(objRecord.Fields("ExamineType").Value)
		strExamineNo = G_objService.SB_MyTrim(objRecord.Fields("ExamineNo").Value)
		dtMakingDate = G_objService.DB_MyDate(objRecord.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(objRecord.Fields("MakingPersonNo").Value)
		strDepartmentNo = G_objService.SB_MyTrim(objRecord.Fields("DepartmentNo").Value)
		strExamineDesc = G_objService.SB_MyTrim(objRecord.Fields("ExamineDesc").Value)
		dtBeginDate = G_objService.DB_MyDate(objRecord.Fields("BeginDate").Value)
		dtEndDate = G_objService.DB_MyDate(objRecord.Fields("EndDate").Value)
		lExamineStatus = G_objService.SB_MyVal(objRecord.Fields("ExamineStatus").Value)
		cScoreFull = G_objService.SB_MyVal(objRecord.Fields("ScoreFull").Value)
		lCertFlag = G_objService.SB_MyVal(objRecord.Fields("CertFlag").Value)
		dtCertDate = G_objService.DB_MyDate(objRecord.Fields("CertDate").Value)
		strCertPersonNo = G_objService.SB_MyTrim(objRecord.Fields("CertPersonNo").Value)
		objRecord.Close()
		LoadDataFromDB = bReturn
		Exit Function

L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		' The recordset may be unset or already closed, depending on where the error happened, so
		' it is closed only when it is still open.
		If objRecord IsNot Nothing AndAlso objRecord.State <> ADODB.ObjectStateEnum.adStateClosed Then objRecord.Close()
		Call ClearData(false)
		LoadDataFromDB = false
	End Function

	''' <summary>
	''' Rebuilds every column from the current fields, not just the changed ones. String fields pass
	''' through SB_FormatSQLString and are quoted, while numeric fields are added unquoted.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		strSQL = "Update MyExamine Set "
		strSQL = strSQL & "ExamineType=" & lExamineType & ","
		strSQL = strSQL & "ExamineNo='" & G_objService.SB_FormatSQLString(strExamineNo) & "',"
		' Dates are written as quoted text. The ClearData placeholder, for example, appears as
		' '1900-01-01 00:00:00'.
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "ExamineDesc='" & G_objService.SB_FormatSQLString(strExamineDesc) & "',"
		strSQL = strSQL & "BeginDate='" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "EndDate='" & Format(dtEndDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ExamineStatus=" & lExamineStatus & ","
		strSQL = strSQL & "ScoreFull=" & cScoreFull & ","
		strSQL = strSQL & "CertFlag=" & lCertFlag & ","
		strSQL = strSQL & "CertDate='" & Format(dtCertDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "CertPersonNo='" & G_objService.SB_FormatSQLString(strCertPersonNo) & "'"
		' The WHERE clause uses the stored ID, so this statement is only meaningful once the
		' object has been loaded or inserted.
		strSQL = strSQL & " Where ExamineID=" & lExamineID
		GetUpdateSQL = strSQL
	End Function

	''' <summary>
	''' ExamineID is left out, so the database assigns it and SaveToDB reads it back. The column
	''' list and the value list must stay in the same order.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		strSQL = "Insert Into MyExamine ("
		strSQL = strSQL & "ExamineType,"
		strSQL = strSQL & "ExamineNo,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "ExamineDesc,"
		strSQL = strSQL & "BeginDate,"
		strSQL = strSQL & "EndDate,"
		strSQL = strSQL & "ExamineStatus,"
		strSQL = strSQL & "ScoreFull,"
		strSQL = strSQL & "CertFlag,"
		strSQL = strSQL & "CertDate,"
		strSQL = strSQL & "CertPersonNo"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lExamineType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExamineNo) & "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExamineDesc) & "',"
		strSQL = strSQL & "'" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtEndDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & lExamineStatus & ","
		strSQL = strSQL & cScoreFull & ","
		strSQL = strSQL & lCertFlag & ","
		strSQL = strSQL & "'" & Format(dtCertDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCertPersonNo) & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' Resets every field and sets the status to objNew, so the next SaveToDB inserts. The
	''' constructor, Delete and the error handlers all rely on this reset.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = false)
		lObjStatus = SysConst.SysObjStatusConstants.objNew
		lExamineID = -1
		lExamineType = 0
		strExamineNo = ""
		' The string is converted to a Date at midnight on 1 January 1900. This is the value saved
		' for any date that was never set.
		dtMakingDate = "1900-01-01"
		strMakingPersonNo = ""
		strDepartmentNo = ""
		strExamineDesc = ""
		dtBeginDate = "1900-01-01"
		dtEndDate = "1900-01-01"
		lExamineStatus = 0
		cScoreFull = 0.00
		lCertFlag = 0
		dtCertDate = "1900-01-01"
		strCertPersonNo = ""
	End Sub

	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	''' <summary>
	''' Only objComplete moves to objModified. New objects stay objNew so they still insert, and
	''' objModified and objDeleted stay as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
	Select Case lObjStatus
		Case SysConst.SysObjStatusConstants.objComplete
			lObjStatus = SysConst.SysObjStatusConstants.objModified

		Case SysConst.SysObjStatusConstants.objNew

		Case SysConst.SysObjStatusConstants.objModified

		Case SysConst.SysObjStatusConstants.objDeleted

	End Select
	End Sub

End Class
