' Keeps one row of the WMSTsImpStkMain table in memory and tracks whether it is new, loaded,
' changed or saved, so that SaveToDB knows whether to insert or update. A caller first hands over
' a connected service with SetService. It then fills the fields with LoadFromDB or CopyFromDB,
' changes them through the properties and calls SaveToDB. Each property setter that receives a
' different value calls ChangeObjStatus, which turns a loaded or saved record into a modified one.
' MakeDataCheck and MakeDataImportCancel act on the stored WMSTsImpStkDtl rows and confirmation
' columns, and Delete removes the main row together with its detail rows.
Option Strict Off
Imports ADODB
Imports CalvoBex
Public Class WMSTsImpStkMain
	Inherits SysBaseCargo
	''' <summary>
	''' Decides what SaveToDB does: Just_New inserts, Modified updates and Just_Save writes nothing.
	''' It starts as Just_New, and ClearData resets it to that value.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.Status_Just_New
	
	''' <summary>
	''' Only MakeDataCheck empties this. Failures elsewhere append to it, so text from earlier
	''' failed calls stays in front of newer text.
	''' </summary>
	Private strErrorMsg As String = ""
	
	'=========================================================================
	'定义数据表的相关字段常数
	'=========================================================================
	Private lImpStkMainID As Integer '盘点主档编号
	''' <summary>
	''' ClearData and CopyFromDB empty this, and SaveToDB fills it from the flow-number generator
	''' only when it is still empty at insert time.
	''' </summary>
	Private strImpStkMainFlowNo As String '盘点主档流水编码
	Private strImpStkMainCode As String '盘点编号
	Private lImpMainType As Integer '盘点类型
	Private strImpMainNote As String '盘点备注
	''' <summary>
	''' MakeDataCheck writes 1 or 0 to this column of the stored row but leaves this field
	''' unchanged.
	''' </summary>
	Private lImpMainStatus As Integer '盘点状态
	Private dtMakingDate As Date '制作日期
	Private strMakingPersonNo As String '制作人员编号
	Private strWareHouseNo As String '仓库编号
	Private strCustomerNo As String '客户编号
	Private strDepartmentNo As String '客户部门编号
	''' <summary>
	''' Delete and MakeDataCheck refuse to run when this is above 0. MakeDataImportCancel runs only
	''' when it is not 0, and it resets the value in the database.
	''' </summary>
	Private lConfirmFlag As Integer '导入标志
	Private dtConfirmDate As Date '导入日期
	Private strConfirmPersonNo As String '导入操作员编号
	
	Sub New()
		'=========================================================================
		'设置表中数据的初始值和状态
		'=========================================================================
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' Stores the service only when it reports a connection. On False, any service held before
	''' stays in place. Every database method here goes through that service, so this call must come
	''' first.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function
	
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			' Setting the status directly skips ChangeObjStatus, so a caller can force the insert
			' or update path of SaveToDB. An equal value is ignored.
			If lObjStatus = Value Then
				Exit Property
			End If
			
			lObjStatus = Value
		End Set
	End Property
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	Public Property ImpStkMainID() As Integer
		Get
			ImpStkMainID = lImpStkMainID
		End Get
		Set(ByVal Value As Integer)
			' Unlike the other setters, changing the ID leaves the status alone. The ID only
			' chooses which row LoadFromDB, Delete or the update statement addresses.
			lImpStkMainID = Value
		End Set
	End Property
	
	Public Property ImpStkMainFlowNo() As String
		Get
			ImpStkMainFlowNo = strImpStkMainFlowNo
		End Get
		Set(ByVal Value As String)
			' Every setter below follows this pattern: an identical value leaves the status alone,
			' so reassigning loaded data does not mark the record Modified and trigger an extra
			' update.
			If strImpStkMainFlowNo = Value Then
				Exit Property
			Else
				strImpStkMainFlowNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ImpStkMainCode() As String
		Get
			ImpStkMainCode = strImpStkMainCode
		End Get
		Set(ByVal Value As String)
			If strImpStkMainCode = Value Then
				Exit Property
			Else
				strImpStkMainCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ImpMainType() As Integer
		Get
			ImpMainType = lImpMainType
		End Get
		Set(ByVal Value As Integer)
			If lImpMainType = Value Then
				Exit Property
			Else
				lImpMainType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ImpMainNote() As String
		Get
			ImpMainNote = strImpMainNote
		End Get
		Set(ByVal Value As String)
			If strImpMainNote = Value Then
				Exit Property
			Else
				strImpMainNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ImpMainStatus() As Integer
		Get
			ImpMainStatus = lImpMainStatus
		End Get
		Set(ByVal Value As Integer)
			If lImpMainStatus = Value Then
				Exit Property
			Else
				lImpMainStatus = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As Date)
			If dtMakingDate = Value Then
				Exit Property
			Else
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
			If strMakingPersonNo = Value Then
				Exit Property
			Else
				strMakingPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property WareHouseNo() As String
		Get
			WareHouseNo = strWareHouseNo
		End Get
		Set(ByVal Value As String)
			If strWareHouseNo = Value Then
				Exit Property
			Else
				strWareHouseNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CustomerNo() As String
		Get
			CustomerNo = strCustomerNo
		End Get
		Set(ByVal Value As String)
			If strCustomerNo = Value Then
				Exit Property
			Else
				strCustomerNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DepartmentNo() As String
		Get
			DepartmentNo = strDepartmentNo
		End Get
		Set(ByVal Value As String)
			If strDepartmentNo = Value Then
				Exit Property
			Else
				strDepartmentNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ConfirmFlag() As Integer
		Get
			ConfirmFlag = lConfirmFlag
		End Get
		Set(ByVal Value As Integer)
			If lConfirmFlag = Value Then
				Exit Property
			Else
				lConfirmFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ConfirmDate() As Date
		Get
			ConfirmDate = dtConfirmDate
		End Get
		Set(ByVal Value As Date)
			If dtConfirmDate = Value Then
				Exit Property
			Else
				dtConfirmDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ConfirmPersonNo() As String
		Get
			ConfirmPersonNo = strConfirmPersonNo
		End Get
		Set(ByVal Value As String)
			If strConfirmPersonNo = Value Then
				Exit Property
			Else
				strConfirmPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' Reads the row with the given key, or with the current ID when the key is negative. If both
	''' are negative it returns False without touching any field. On success the status becomes
	''' Just_Load, so the next changed property marks the record Modified.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'=========================================================================
		'从数据库中提取数据, 唯一关键字为lKey
		'=========================================================================
		Dim bFunctionReturnValue As Boolean
		
		
		On Error GoTo LoadMyErr
		
		'检查lkey
		If lKey < 0 Then
			lKey = lImpStkMainID
		End If
		If lKey < 0 Then
			bFunctionReturnValue = False
			Exit Function
		End If
		
		bFunctionReturnValue = False
		
		'检查数据库联接
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(lKey) Then
				Me.lImpStkMainID = lKey
				bFunctionReturnValue = True
			Else
				' A missing row or a read error jumps to the handler. The handler clears every
				' field, leaving ID -1 and status Just_New rather than Status_Load_Fail.
				GoTo LoadMyErr
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo LoadMyErr
		End If
		
		lObjStatus = SysConst.SysObjStatusConstants.Status_Just_Load
		
		LoadFromDB = bFunctionReturnValue
		Exit Function
		
LoadMyErr: 
		Call ClearData()
		' Appends ErrorToString to any message already set, such as the no-connection text above.
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	
	''' <summary>
	''' Loads a record and turns it into a new, unsaved one with ID -1 and an empty flow number, so
	''' SaveToDB inserts a duplicate under a new ID and a new flow number. Returns False when
	''' loading fails, or when the key and the current ID are both negative.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'=========================================================================
		'从数据库中复制数据, 只设置关键字, 不设置状态,
		'以便在程序中修改后保存为新的记录
		'=========================================================================
		If lKey < 0 Then
			lKey = lImpStkMainID
		End If
		
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If
		
		' The record is already loaded, so no reload: the ID drops to -1 and the status changes.
		' SaveToDB will then insert it and take the new ID.
		If lKey = lImpStkMainID And lObjStatus = SysConst.SysObjStatusConstants.Status_Just_Load Then
			Me.lImpStkMainID = -1
			strImpStkMainFlowNo = ""
			lObjStatus = SysConst.SysObjStatusConstants.Status_Just_New
			CopyFromDB = True
			Exit Function
		End If
		
		' Reached when the key names another record or the object changed since loading. The row
		' is read fresh here, so any unsaved edits are discarded.
		If LoadFromDB(lKey) Then
			Me.lImpStkMainID = -1
			strImpStkMainFlowNo = ""
			lObjStatus = SysConst.SysObjStatusConstants.Status_Just_New
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	
	''' <summary>
	''' Chooses insert or update from lObjStatus. A Just_Save object returns True without writing,
	''' and Load_Fail or any other status fails with a status error. Each successful path leaves the
	''' status at Just_Save.
	''' </summary>
	Public Function SaveToDB() As Boolean
		'=========================================================================
		'根据对象的不同状态将新记录插入或更新到数据库
		'=========================================================================
		Dim strSQL As String
		
		On Error GoTo SaveMyErr
		
		If G_objService.DB_IsConnect Then
			'检查数据库联接正常
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.Status_Just_New
					' A flow number is generated only for a new record that has none. CopyFromDB
					' clears the source's flow number, so a copy gets a new one.
					If strImpStkMainFlowNo.Length = 0 Then
						strImpStkMainFlowNo = G_objService.FL_GenerateFlowNo(1027, "")
					End If
					strSQL = GetInsertSQL
					
					
					'执行数据插入
					lImpStkMainID = G_objService.DB_GetInsertID(strSQL, False)
					
					' The ID field takes whatever DB_GetInsertID returns. A value of 0 or less
					' counts as a failed insert, and the field keeps that value.
					If lImpStkMainID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.Status_Just_Save
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo SaveMyErr
					End If
				Case SysConst.SysObjStatusConstants.Status_Modified
					' The update addresses the row by lImpStkMainID, so a Modified object must
					' hold the ID of a stored record.
					strSQL = GetUpdateSQL
					
					'执行数据更新
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.Status_Just_Save
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo SaveMyErr
					End If
				Case SysConst.SysObjStatusConstants.Status_Just_Save
					SaveToDB = True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo SaveMyErr
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo SaveMyErr
		End If
		Exit Function
SaveMyErr: 
		' Unlike the LoadFromDB handler, a failed save leaves fields and status untouched, so the
		' caller can correct the data and call SaveToDB again.
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
		Exit Function
	End Function
	
	''' <summary>
	''' Deletes the main row and its WMSTsImpStkDtl rows by key, or by the current ID when the key
	''' is negative. A record with ConfirmFlag above 0 is refused. That check loads a separate
	''' instance, so this object's fields are not overwritten by it.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim strSQL As String
		
		On Error GoTo DeleteMyErr
		
		If lKey < 0 Then
			lKey = lImpStkMainID
		End If
		
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		Dim TsImpStk As New WMSTsImpStkMain
		TsImpStk.SetService(G_objService)
		' If that record cannot be loaded, the confirm check is skipped and the delete statements
		' still run.
		If TsImpStk.LoadFromDB(lKey) = True Then
			If TsImpStk.ConfirmFlag > 0 Then
				strErrorMsg = "已经导入完成，不可删除!"
				Delete = False
				Exit Function
			End If
		End If
		
		Delete = False
		'检查数据库联接
		If G_objService.DB_IsConnect Then
			strSQL = "Delete From WMSTsImpStkMain Where ImpStkMainID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' Detail rows are removed only after the main-row delete succeeds. The result of
				' this second statement is not checked, so Delete returns True even if it fails.
				strSQL = "Delete From WMSTsImpStkDtl Where ImpStkMainID= " & lKey
				G_objService.DB_ExecUpdateSQL(strSQL, False)
				'更新对象状态
				lObjStatus = SysConst.SysObjStatusConstants.Status_Just_New
				
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo DeleteMyErr
			End If
			' After success the fields are cleared, so this object no longer holds a record, even
			' when a different key was passed in.
			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo DeleteMyErr
		End If
		
		'清除空间中的数据
		Call ClearData()
		
		Exit Function
		
DeleteMyErr: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	''' <summary>
	''' Copies one row into the fields without touching lObjStatus; LoadFromDB sets the status. An
	''' empty result returns False without setting a message, so only the LoadFromDB handler adds
	''' text.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		'=========================================================================
		'从数据库中提取数据到变量
		'=========================================================================
		
		Dim RecTmp As Recordset
		Dim strSQL As String
		
		On Error GoTo LoadMyErr
		
		strSQL = "Select * From WMSTsImpStkMain Where ImpStkMainID = " & lKey
		
		RecTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
		
		If RecTmp.EOF Then
			LoadDataFromDB = False
			RecTmp.Close()
			Exit Function
		End If
		
		LoadDataFromDB = True
		lImpStkMainID = G_objService.SB_MyVal(RecTmp.Fields("ImpStkMainID").Value)
		strImpStkMainFlowNo = G_objService.SB_MyTrim(RecTmp.Fields("ImpStkMainFlowNo").Value)
		strImpStkMainCode = G_objService.SB_MyTrim(RecTmp.Fields("ImpStkMainCode").Value)
		lImpMainType = G_objService.SB_MyVal(RecTmp.Fields("ImpMainType").Value)
		strImpMainNote = G_objService.SB_MyTrim(RecTmp.Fields("ImpMainNote").Value)
		lImpMainStatus = G_objService.SB_MyVal(RecTmp.Fields("ImpMainStatus").Value)
		dtMakingDate = G_objService.DB_MyDate(RecTmp.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(RecTmp.Fields("MakingPersonNo").Value)
		strWareHouseNo = G_objService.SB_MyTrim(RecTmp.Fields("WareHouseNo").Value)
		strCustomerNo = G_objService.SB_MyTrim(RecTmp.Fields("CustomerNo").Value)
		strDepartmentNo = G_objService.SB_MyTrim(RecTmp.Fields("DepartmentNo").Value)
		lConfirmFlag = G_objService.SB_MyVal(RecTmp.Fields("ConfirmFlag").Value)
		dtConfirmDate = G_objService.DB_MyDate(RecTmp.Fields("ConfirmDate").Value)
		strConfirmPersonNo = G_objService.SB_MyTrim(RecTmp.Fields("ConfirmPersonNo").Value)
		RecTmp.Close()
		
		Exit Function
LoadMyErr: 
		strErrorMsg = strErrorMsg & ErrorToString()
		' Closes the recordset only when it is open, because the error may come from the query
		' before RecTmp is assigned.
		If Not RecTmp Is Nothing AndAlso RecTmp.State = ADODB.ObjectStateEnum.adStateOpen Then RecTmp.Close()
		LoadDataFromDB = False
		Exit Function
	End Function
	
	''' <summary>
	''' Rewrites every column, not only the changed ones, and keys the row on lImpStkMainID. Text
	''' goes through SB_FormatSQLString, and dates are written as yyyy-MM-dd HH:mm:ss, so a date
	''' cleared by ClearData goes out as 1900-01-01 00:00:00.
	''' </summary>
	Friend Function GetUpdateSQL() As String
		'=========================================================================
		'返回更新记录的SQL文
		'=========================================================================
		Dim strSQL As String
		
		strSQL = "Update WMSTsImpStkMain Set "
		strSQL = strSQL & "ImpStkMainFlowNo='" & G_objService.SB_FormatSQLString(strImpStkMainFlowNo) & "',"
		strSQL = strSQL & "ImpStkMainCode='" & G_objService.SB_FormatSQLString(strImpStkMainCode) & "',"
		strSQL = strSQL & "ImpMainType=" & lImpMainType & ","
		strSQL = strSQL & "ImpMainNote='" & G_objService.SB_FormatSQLString(strImpMainNote) & "',"
		strSQL = strSQL & "ImpMainStatus=" & lImpMainStatus & ","
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
		strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
		strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"
		strSQL = strSQL & " Where ImpStkMainID=" & lImpStkMainID
		
		GetUpdateSQL = strSQL
	End Function
	
	''' <summary>
	''' Leaves ImpStkMainID out of the column list so the database assigns it, and SaveToDB reads it
	''' back through DB_GetInsertID. The value list must stay in the same order as the column list.
	''' </summary>
	Friend Function GetInsertSQL() As String
		'=========================================================================
		'返回插入新记录的SQL文
		'=========================================================================
		Dim strSQL As String
		strSQL = "Insert Into WMSTsImpStkMain ("
		
		strSQL = strSQL & "ImpStkMainFlowNo,"
		strSQL = strSQL & "ImpStkMainCode,"
		strSQL = strSQL & "ImpMainType,"
		strSQL = strSQL & "ImpMainNote,"
		strSQL = strSQL & "ImpMainStatus,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "WareHouseNo,"
		strSQL = strSQL & "CustomerNo,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "ConfirmFlag,"
		strSQL = strSQL & "ConfirmDate,"
		strSQL = strSQL & "ConfirmPersonNo"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImpStkMainFlowNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImpStkMainCode) & "',"
		strSQL = strSQL & lImpMainType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImpMainNote) & "',"
		strSQL = strSQL & lImpMainStatus & ","
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & lConfirmFlag & ","
		strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"
		strSQL = strSQL & ")"
		
		GetInsertSQL = strSQL
	End Function
	
	''' <summary>
	''' Resets every field to the empty state: ID -1, empty texts, integers 0 (Nothing), dates
	''' 1900-01-01 and status Just_New. The failure path of LoadFromDB and a successful Delete both
	''' end here.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysConst.SysObjStatusConstants.Status_Just_New
		lImpStkMainID = -1
		strImpStkMainFlowNo = ""
		strImpStkMainCode = ""
		lImpMainType = Nothing
		strImpMainNote = ""
		lImpMainStatus = Nothing
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		strWareHouseNo = ""
		strCustomerNo = ""
		strDepartmentNo = ""
		lConfirmFlag = Nothing
		dtConfirmDate = CDate("1900-01-01")
		strConfirmPersonNo = ""
		
	End Sub
	
	Private Sub SetDefaultNew()
		'=========================================================================
		'将数据变量置为初始值
		'=========================================================================
		Call ClearData()
		
	End Sub
	
	''' <summary>
	''' The setters call this after a real change. Just_Load and Just_Save become Modified so that
	''' SaveToDB updates, Just_New stays so that it still inserts, and Modified and Load_Fail are
	''' left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysConst.SysObjStatusConstants.Status_Just_New
				'新增为新增未修改
			Case SysConst.SysObjStatusConstants.Status_Modified
				'已修改为已修改(再有任何修改保留已修改状态)
			Case SysConst.SysObjStatusConstants.Status_Just_Load
				'从数据库刚提取为已修改
				lObjStatus = SysConst.SysObjStatusConstants.Status_Modified
			Case SysConst.SysObjStatusConstants.Status_Just_Save
				'刚存盘后为已修改
				lObjStatus = SysConst.SysObjStatusConstants.Status_Modified
			Case SysConst.SysObjStatusConstants.Status_Load_Fail
				'从数据库读取失败为错误状态
				
		End Select
	End Sub
	
	''' <summary>
	''' Checks the detail rows of a stored, unconfirmed record and records the result in the
	''' ImpMainStatus column of the main row. It loads the record first, so afterwards this object's
	''' fields hold the stored values and the ID equals the argument.
	''' </summary>
	Public Function MakeDataCheck(ByVal lMyImpStkMainID As Integer) As Boolean
		Dim RecTmp As ADODB.Recordset
		Dim strSQL As String
		Dim strFieldName As String
		
		If LoadFromDB(lMyImpStkMainID) = False Then
			MakeDataCheck = False
			Exit Function
		End If
		
		If lConfirmFlag > 0 Then
			strErrorMsg = "已经导入完成，不可操作!"
			MakeDataCheck = False
			Exit Function
		End If
		
		'将客户、仓库、品名、库位不在台账的数据清除
		strSQL = "Update WMSTsImpStkDtl Set CustomerNo='' Where " & "(ImpStkMainID=" & lMyImpStkMainID & ") And " & "CustomerNo Not IN(Select ObjectNo From MTObject Where ValidFlag=1)"
		strSQL = strSQL & ";Update WMSTsImpStkDtl Set WareHouseNo='' Where " & "(ImpStkMainID=" & lMyImpStkMainID & ") And " & "WareHouseNo Not IN(Select ObjectNo From MTObject Where ValidFlag=1)"
		strSQL = strSQL & ";Update WMSTsImpStkDtl Set InItemCargoNo='' Where " & "(ImpStkMainID=" & lMyImpStkMainID & ") And " & "InItemCargoNo Not IN(Select MaterialNo From MTMaterial Where ValidFlag=1)"
		strSQL = strSQL & ";Update WMSTsImpStkDtl Set LocationNo='' Where " & "(ImpStkMainID=" & lMyImpStkMainID & ") And " & "LocationNo Not IN(Select LocationNo From MTLocation Where ValidFlag=1)"
		Call G_objService.DB_ExecUpdateSQL(strSQL, False)
		
		' Cleared here so the message holds only this check's row problems.
		strErrorMsg = ""
		' The sort order of the rows sets the order in which row messages appear.
		strSQL = "Select * From WMSTsImpStkDtl Where ImpStkMainID=" & lMyImpStkMainID & " Order By InMainDate,CustomerNo,WareHouseNo,InItemCargoNo,LocationNo"
		RecTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
		Do While Not RecTmp.EOF
			strFieldName = ""
			' Collects the labels of all empty fields in the row, separated by commas. For
			' example, a row with empty customer and location and quantity 0 gives 委托客户,库位,数量.
			If G_objService.SB_MyTrim(RecTmp.Fields("CustomerNo").Value).Length = 0 Then
				strFieldName = strFieldName & "委托客户"
			End If
			If G_objService.SB_MyTrim(RecTmp.Fields("WareHouseNo").Value).Length = 0 Then
				If strFieldName.Length > 0 Then
					strFieldName = strFieldName & ",操作仓库"
				Else
					strFieldName = strFieldName & "操作仓库"
				End If
			End If
			If G_objService.SB_MyTrim(RecTmp.Fields("InItemCargoNo").Value).Length = 0 Then
				If strFieldName.Length > 0 Then
					strFieldName = strFieldName & ",品名"
				Else
					strFieldName = strFieldName & "品名"
				End If
			End If
			If G_objService.SB_MyTrim(RecTmp.Fields("LocationNo").Value).Length = 0 Then
				If strFieldName.Length > 0 Then
					strFieldName = strFieldName & ",库位"
				Else
					strFieldName = strFieldName & "库位"
				End If
			End If
			If G_objService.SB_MyVal(RecTmp.Fields("InItemQty").Value) <= 0 Then
				If strFieldName.Length > 0 Then
					strFieldName = strFieldName & ",数量"
				Else
					strFieldName = strFieldName & "数量"
				End If
			End If
			' Any entry date before 2000-01-01 counts as empty, so the 1900-01-01 value that
			' ClearData uses fails this check.
			If G_objService.DB_MyDate(RecTmp.Fields("InMainDate").Value) < CDate("2000-01-01") Then
				If strFieldName.Length > 0 Then
					strFieldName = strFieldName & ",入库日期"
				Else
					strFieldName = strFieldName & "入库日期"
				End If
			End If
			If strFieldName.Length > 0 Then
				' The customer code is followed directly by the labels with no separator, and each
				' row's message ends with an HTML <BR> break.
				strFieldName = "订单号:" & G_objService.SB_MyTrim(RecTmp.Fields("CustomerCode").Value) & strFieldName & "不能为空!"
				strErrorMsg = strErrorMsg & strFieldName & "<BR>"
			End If
			RecTmp.MoveNext()
		Loop 
		
		RecTmp.Close()
		
		' Any row problem sets the stored ImpMainStatus to 0 and returns False. With no problems
		' it sets 1 and returns the update's result. The in-memory lImpMainStatus is not changed
		' either way.
		If strErrorMsg.Length = 0 Then
			strSQL = "Update WMSTsImpStkMain Set ImpMainStatus=1 Where ImpStkMainID=" & lImpStkMainID
			MakeDataCheck = G_objService.DB_ExecUpdateSQL(strSQL, False)
		Else
			strSQL = "Update WMSTsImpStkMain Set ImpMainStatus=0 Where ImpStkMainID=" & lImpStkMainID
			Call G_objService.DB_ExecUpdateSQL(strSQL, False)
			MakeDataCheck = False
		End If
	End Function
	
	''' <summary>
	''' Undoes the import confirmation by resetting ConfirmFlag, ConfirmDate and ConfirmPersonNo in
	''' the stored main row, and refuses a record whose ConfirmFlag is 0. Only the database row
	''' changes, so the loaded fields keep their confirmed values until LoadFromDB runs again.
	''' Detail rows and ImpMainStatus are not touched.
	''' </summary>
	Public Function MakeDataImportCancel(ByVal lMyImpStkMainID As Integer) As Boolean
		Dim strSQL As String
		If LoadFromDB(lMyImpStkMainID) = False Then
			MakeDataImportCancel = False
			Exit Function
		End If
		If lConfirmFlag = 0 Then
			strErrorMsg = "导入未完成，无需操作!"
			MakeDataImportCancel = False
			Exit Function
		End If
		
		strSQL = ""
		'更新盘点主档
		strSQL = "Update WMSTsImpStkMain Set ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='' Where ImpStkMainID=" & lMyImpStkMainID
		MakeDataImportCancel = G_objService.DB_ExecUpdateSQL(strSQL, False)
	End Function
	
	'根据大板条码返回托板编号
	Private Function SubGetPalletID(ByVal strPalletBarCode As String) As Integer
		Dim RecTmp As ADODB.Recordset
		Dim strSQL As String
		strSQL = "Select PalletID From WMSPallet Where PalletBarCode='" & G_objService.SB_FormatSQLString(strPalletBarCode) & "'"
		RecTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
		' Returns the PalletID of the first row read for this bar code, or -1 when no pallet
		' matches.
		If Not RecTmp.EOF Then
			SubGetPalletID = G_objService.SB_MyVal(RecTmp.Fields("PalletID").Value)
		Else
			SubGetPalletID = -1
		End If
	End Function
End Class
