' Keeps one row of the ConYRepairDtl table in memory as typed fields, loads it by key and writes
' it back as an INSERT or an UPDATE, chosen by an object-status value. Property setters that see a
' new value call ChangeObjStatus, which moves a loaded object to the changed state so that
' SaveToDB knows to issue an UPDATE; a new object stays new and is inserted. LoadFromDB,
' CopyFromDB, SaveToDB and Delete all go through the shared G_objService, which SetService must
' set to a connected server before any of them is called. Errors inside the loading, saving and
' deleting methods are caught, and the methods report them with a False return plus text appended
' to ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

''' <summary>
''' A new instance starts cleared, with ID -1 and status new, so its first successful SaveToDB
''' inserts a row.
''' </summary>
Public Class ConYRepairDtl
	Inherits SysBaseCargo
	'定义相关常量
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Handlers append to this rather than replace it, and no method here clears it, so it can hold
	''' text from several failed calls.
	''' </summary>
	Private strErrorMsg As String
	
	'定义属性
	Private lConYRepairDtlID As Integer
	Private lConYRepairID As Integer
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private lDtlOverFlag As Integer
	Private dtDtlOverDate As Date
	Private strDtlOverPersonNo As String
	Private strRepairTypeNo As String
	Private strRepairTypeDesc As String
	Private cWorkerUnitPrice As Decimal
	Private dWorkerCount As Double
	''' <summary>
	''' Stored as given. Nothing here derives it from WorkerUnitPrice and WorkerCount, and
	''' MaterialTotal is handled the same way, so a caller that changes a price or count sets the
	''' total too if it should match.
	''' </summary>
	Private cWorkerTotal As Decimal
	Private cMaterialUnitPrice As Decimal
	Private lMaterialCount As Integer
	Private cMaterialTotal As Decimal
	Private strRetailDtlNote As String
	
	
	
	''' <summary>
	''' ClearData runs here, so a fresh object holds the same defaults as one that was just cleared.
	''' </summary>
	Public Sub New()
		
		SetDefaultNew()
		
	End Sub
	
	''' <summary>
	''' The server is stored only when it reports a connection. On False the previous G_objService
	''' is kept unchanged.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		
		'设置数据库对象
		
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
		
	End Function
	
	
	''' <summary>
	''' Assigning this directly bypasses ChangeObjStatus, so a caller can force the branch the next
	''' SaveToDB takes.
	''' </summary>
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			
			'设置对象状态
			'---输入参数---
			'New Value：状态值
			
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
	
	''' <summary>
	''' Unlike the other setters, this one does not call ChangeObjStatus, so assigning a key alone
	''' does not mark the object for saving; LoadFromDB reads the row for that key.
	''' </summary>
	Public Property ConYRepairDtlID() As Integer
		Get
			ConYRepairDtlID = lConYRepairDtlID
		End Get
		Set(ByVal Value As Integer)
			
			lConYRepairDtlID = Value
			
		End Set
	End Property
	
	Public Property ConYRepairID() As Integer
		Get
			ConYRepairID = lConYRepairID
		End Get
		Set(ByVal Value As Integer)
			' Only a real change calls ChangeObjStatus, so assigning an equal value to a loaded
			' object leaves it loaded and SaveToDB sends no UPDATE; every setter below follows
			' this pattern.
			If lConYRepairID <> Value Then
				lConYRepairID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As Date)
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MakingPersonNo() As String
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DtlOverFlag() As Integer
		Get
			DtlOverFlag = lDtlOverFlag
		End Get
		Set(ByVal Value As Integer)
			If lDtlOverFlag <> Value Then
				lDtlOverFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DtlOverDate() As Date
		Get
			DtlOverDate = dtDtlOverDate
		End Get
		Set(ByVal Value As Date)
			If dtDtlOverDate <> Value Then
				dtDtlOverDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DtlOverPersonNo() As String
		Get
			DtlOverPersonNo = strDtlOverPersonNo
		End Get
		Set(ByVal Value As String)
			If strDtlOverPersonNo <> Value Then
				strDtlOverPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property RepairTypeNo() As String
		Get
			RepairTypeNo = strRepairTypeNo
		End Get
		Set(ByVal Value As String)
			If strRepairTypeNo <> Value Then
				strRepairTypeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property RepairTypeDesc() As String
		Get
			RepairTypeDesc = strRepairTypeDesc
		End Get
		Set(ByVal Value As String)
			If strRepairTypeDesc <> Value Then
				strRepairTypeDesc = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property WorkerUnitPrice() As Decimal
		Get
			WorkerUnitPrice = cWorkerUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			If cWorkerUnitPrice <> Value Then
				cWorkerUnitPrice = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property WorkerCount() As Double
		Get
			WorkerCount = dWorkerCount
		End Get
		Set(ByVal Value As Double)
			If dWorkerCount <> Value Then
				' The Double is compared exactly, so any difference at all, however small, marks
				' the object changed.
				dWorkerCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property WorkerTotal() As Decimal
		Get
			WorkerTotal = cWorkerTotal
		End Get
		Set(ByVal Value As Decimal)
			If cWorkerTotal <> Value Then
				cWorkerTotal = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MaterialUnitPrice() As Decimal
		Get
			MaterialUnitPrice = cMaterialUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			If cMaterialUnitPrice <> Value Then
				cMaterialUnitPrice = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MaterialCount() As Integer
		Get
			MaterialCount = lMaterialCount
		End Get
		Set(ByVal Value As Integer)
			If lMaterialCount <> Value Then
				lMaterialCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MaterialTotal() As Decimal
		Get
			MaterialTotal = cMaterialTotal
		End Get
		Set(ByVal Value As Decimal)
			If cMaterialTotal <> Value Then
				cMaterialTotal = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	
	Public Property RetailDtlNote() As String
		Get
			RetailDtlNote = strRetailDtlNote
		End Get
		Set(ByVal Value As String)
			If strRetailDtlNote <> Value Then
				strRetailDtlNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	
	Public Function LoadFromDB(Optional ByVal lKey As Integer = - 1) As Boolean
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.Load
		'描述:     装载数据
		
		'返回值:   布尔型
		'         True - 成功;
		'         False - 失败.
		
		'-------------------------------------------------------------
		
		On Error GoTo ErrorHandler
		
		'检查是否已经有记录
		If lKey < 0 Then
			lKey = lConYRepairDtlID
		End If
		
		' When both the argument and the current ID are negative, for example on a cleared object
		' with ID -1, this exits with the default False and leaves ErrorMessage untouched.
		If lKey < 0 Then
			Exit Function
		End If
		
		LoadFromDB = False
		'装载数据
		If G_objService.DB_IsConnect() Then
			'读数据
			If LoadDataFromDB(lKey) = False Then GoTo ErrorHandler
			
			' The ID is set only after a row was read. On failure the handler resets it to -1
			' along with everything else.
			lConYRepairDtlID = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
		'----------------------------
		
		lObjStatus = SysConst.SysObjStatusConstants.SS_OBJ_LOADED
		
		Exit Function
		
ErrorHandler: 
		
		
		' Any failure, including a key that matches no row, wipes all fields and resets the status
		' to new, so a failed or partial read leaves no mixed data behind.
		ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString()
		
		
		Exit Function
	End Function
	
	''' <summary>
	''' Turns a stored row into the template for a new one. The fields are kept, but the ID becomes
	''' -1 and the status new, so the next SaveToDB inserts a second row with a new key.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = - 1) As Boolean
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.CopyFromDB
		'描述:     装载数据
		
		'返回值:   布尔型
		'         True - 成功;
		'         False - 失败.
		
		'-------------------------------------------------------------
		
		If lKey < 0 Then
			lKey = lConYRepairDtlID
		End If
		
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lConYRepairDtlID And lObjStatus = SysConst.SysObjStatusConstants.SS_OBJ_LOADED Then 
			lConYRepairDtlID = - 1
			lObjStatus = SysConst.SysObjStatusConstants.SS_OBJ_NEW
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) = True Then 
			lConYRepairDtlID = - 1
			lObjStatus = SysConst.SysObjStatusConstants.SS_OBJ_NEW
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
		
	End Function
	
	
	Public Function SaveToDB() As Boolean
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.Save
		'描述:     保存数据
		
		'返回值:   布尔型
		'         True - 成功;
		'         False - 失败.
		
		'-------------------------------------------------------------
		
		On Error GoTo ErrorHandler
		
		If G_objService.DB_IsConnect() Then
			'判断当前状态
			Dim strSQL As String
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.SS_OBJ_NEW
					'新增记录
					strSQL = GetInsertSQL()
					' DB_GetInsertID runs the insert and returns the new key. Only a positive
					' value counts as success, and the status then moves to loaded, so calling
					' SaveToDB again sends nothing.
					lConYRepairDtlID = G_objService.DB_GetInsertID(strSQL, False)
					If lConYRepairDtlID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.SS_OBJ_LOADED
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo ErrorHandler
					End If
				Case SysConst.SysObjStatusConstants.SS_OBJ_CHANGED
					'更新记录
					strSQL = GetUpdateSQL
					' After a successful update the status returns to loaded, so later edits must
					' go through the setters again before another UPDATE is sent.
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.SS_OBJ_LOADED
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo ErrorHandler
					End If
				' Nothing has changed since the last load or save, so no SQL is sent and the call
				' still reports success.
				Case SysConst.SysObjStatusConstants.SS_OBJ_LOADED
					SaveToDB = True
				' The deleted status, or any other value, lands here and fails with a status
				' error.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo ErrorHandler
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
		
		Exit Function
		
ErrorHandler: 
		
		strErrorMsg = strErrorMsg & ErrorToString()
		
		Exit Function
	End Function
	
	Public Function Delete(Optional ByVal lKey As Integer = - 1) As Boolean
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.Delete
		'描述:     删除数据
		
		'返回值:   布尔型
		'         True - 成功;
		'         False - 失败.
		
		'-------------------------------------------------------------
		
		On Error GoTo ErrorHandler
		
		If lKey < 0 Then
			lKey = lConYRepairDtlID
		End If
		
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		If G_objService.DB_IsConnect() Then
			'判断当前状态
			Dim strSQL As String
			' The row is removed by key alone. Deleting another key leaves this object's own
			' fields as they are.
			strSQL = "Delete From ConYRepairDtl Where ConYRepairDtlID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' Example: an object with ID 7 calls Delete(7). The status becomes new here, and
				' then ClearData below resets every field, so the object ends empty with ID -1.
				If lKey = lConYRepairDtlID Then lObjStatus = SysConst.SysObjStatusConstants.SS_OBJ_NEW
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo ErrorHandler
			End If
			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
		
		' This clears this object only when its own row was deleted.
		If lKey = lConYRepairDtlID Then ClearData(False)
		
		Exit Function
		
ErrorHandler: 
		
		strErrorMsg = strErrorMsg & ErrorToString()
		
		Exit Function
	End Function
	
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.LoadDataFromDB
		'描述:     从数据库读取数据
		
		'传值参数: lKey：关键值
		
		'返回值:   布尔型
		'         True - 成功;
		'         False - 失败.
		
		'-------------------------------------------------------------
		
		On Error GoTo ErrorHandler
		Dim objRS As Recordset
		' The key is an Integer concatenated into the text, so the WHERE clause holds only a
		' number.
		objRS = G_objService.DB_ExecSelectSQL("Select * From ConYRepairDtl Where ConYRepairDtlID = " & lKey, False)
		' EOF straight after the select means no row has this key. The recordset is closed, the
		' fields stay as they were, and LoadFromDB then clears them.
		If objRS.EOF Then
			LoadDataFromDB = False
			objRS.Close()
			Exit Function
		Else
			LoadDataFromDB = True
		End If
		
		'将记录集中的数据赋值到对象成员中
		lConYRepairID = G_objService.SB_MyVal(objRS.Fields("ConYRepairID").Value)
		dtMakingDate = G_objService.DB_MyDate(objRS.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(objRS.Fields("MakingPersonNo").Value)
		lDtlOverFlag = G_objService.SB_MyVal(objRS.Fields("DtlOverFlag").Value)
		dtDtlOverDate = G_objService.DB_MyDate(objRS.Fields("DtlOverDate").Value)
		strDtlOverPersonNo = G_objService.SB_MyTrim(objRS.Fields("DtlOverPersonNo").Value)
		strRepairTypeNo = G_objService.SB_MyTrim(objRS.Fields("RepairTypeNo").Value)
		strRepairTypeDesc = G_objService.SB_MyTrim(objRS.Fields("RepairTypeDesc").Value)
		cWorkerUnitPrice = G_objService.SB_MyVal(objRS.Fields("WorkerUnitPrice").Value)
		dWorkerCount = G_objService.SB_MyVal(objRS.Fields("WorkerCount").Value)
		cWorkerTotal = G_objService.SB_MyVal(objRS.Fields("WorkerTotal").Value)
		cMaterialUnitPrice = G_objService.SB_MyVal(objRS.Fields("MaterialUnitPrice").Value)
		lMaterialCount = G_objService.SB_MyVal(objRS.Fields("MaterialCount").Value)
		cMaterialTotal = G_objService.SB_MyVal(objRS.Fields("MaterialTotal").Value)
		strRetailDtlNote = G_objService.SB_MyTrim(objRS.Fields("RetailDtlNote").Value)
		objRS.Close()
		
		Exit Function
		
ErrorHandler: 
		
		LoadDataFromDB = False
		strErrorMsg = strErrorMsg & ErrorToString()
		' Closes the recordset only when it was opened before the failure occurred.
		If Not objRS Is Nothing AndAlso objRS.State = ObjectStateEnum.adStateOpen Then objRS.Close()
		
		Exit Function
	End Function
	
	Private Function GetUpdateSQL() As String
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.GetUpdateSQL
		'描述:     用于更新数据
		
		'返回值: 字符串型
		
		'-------------------------------------------------------------
		
		'组成SQL语句
		Dim strSQL As String
		strSQL = "Update ConYRepairDtl Set "
		' Numbers go in unquoted, text goes through SB_FormatSQLString inside single quotes, and
		' dates are written as yyyy-MM-dd HH:mm:ss. GetInsertSQL uses the same three forms.
		strSQL = strSQL & "ConYRepairID=" & lConYRepairID & ","
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "DtlOverFlag=" & lDtlOverFlag & ","
		strSQL = strSQL & "DtlOverDate='" & Format(dtDtlOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "DtlOverPersonNo='" & G_objService.SB_FormatSQLString(strDtlOverPersonNo) & "',"
		strSQL = strSQL & "RepairTypeNo='" & G_objService.SB_FormatSQLString(strRepairTypeNo) & "',"
		strSQL = strSQL & "RepairTypeDesc='" & G_objService.SB_FormatSQLString(strRepairTypeDesc) & "',"
		strSQL = strSQL & "WorkerUnitPrice=" & cWorkerUnitPrice & ","
		strSQL = strSQL & "WorkerCount=" & dWorkerCount & ","
		strSQL = strSQL & "WorkerTotal=" & cWorkerTotal & ","
		strSQL = strSQL & "MaterialUnitPrice=" & cMaterialUnitPrice & ","
		strSQL = strSQL & "MaterialCount=" & lMaterialCount & ","
		strSQL = strSQL & "MaterialTotal=" & cMaterialTotal & ","
		strSQL = strSQL & "RetailDtlNote='" & G_objService.SB_FormatSQLString(strRetailDtlNote) & "'"
		
		' The key column is never in the Set list, so an update cannot change a row's ID; it only
		' selects the row.
		strSQL = strSQL & " Where ConYRepairDtlID=" & lConYRepairDtlID
		
		GetUpdateSQL = strSQL
		
		Exit Function
	End Function
	
	Private Function GetInsertSQL() As String
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.GetInsertSQL
		'描述:     用于增加数据
		
		'返回值: 字符串型
		
		'-------------------------------------------------------------
		
		'组成SQL语句
		Dim strSQL As String
		' The column list leaves out ConYRepairDtlID, so the key is assigned by the database and
		' returned through DB_GetInsertID. The values below must stay in the same order as these
		' columns.
		strSQL = "Insert Into ConYRepairDtl ("
		strSQL = strSQL & "ConYRepairID,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "DtlOverFlag,"
		strSQL = strSQL & "DtlOverDate,"
		strSQL = strSQL & "DtlOverPersonNo,"
		strSQL = strSQL & "RepairTypeNo,"
		strSQL = strSQL & "RepairTypeDesc,"
		strSQL = strSQL & "WorkerUnitPrice,"
		strSQL = strSQL & "WorkerCount,"
		strSQL = strSQL & "WorkerTotal,"
		strSQL = strSQL & "MaterialUnitPrice,"
		strSQL = strSQL & "MaterialCount,"
		strSQL = strSQL & "MaterialTotal,"
		strSQL = strSQL & "RetailDtlNote"
		strSQL = strSQL & ") Values("
		' The values follow the column list one for one. Adding a column means adding it in both
		' lists at the same position.
		strSQL = strSQL & lConYRepairID & ","
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & lDtlOverFlag & ","
		strSQL = strSQL & "'" & Format(dtDtlOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlOverPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairTypeNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairTypeDesc) & "',"
		strSQL = strSQL & cWorkerUnitPrice & ","
		strSQL = strSQL & dWorkerCount & ","
		strSQL = strSQL & cWorkerTotal & ","
		strSQL = strSQL & cMaterialUnitPrice & ","
		strSQL = strSQL & lMaterialCount & ","
		strSQL = strSQL & cMaterialTotal & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRetailDtlNote) & "'"
		strSQL = strSQL & ")"
		
		GetInsertSQL = strSQL
		
		Exit Function
	End Function
	
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.ClearData
		'描述:     清除数据
		'-------------------------------------------------------------
		
		lObjStatus = SysConst.SysObjStatusConstants.SS_OBJ_NEW
		
		'初始化属性
		lConYRepairDtlID = - 1
		' ConYRepairID starts at -1 and would be written as -1 if the object were saved without
		' setting it.
		lConYRepairID = - 1
		' Dates reset to 1900-01-01, and this is the value a save writes for a date that was never
		' set.
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		lDtlOverFlag = 0
		dtDtlOverDate = CDate("1900-01-01")
		strDtlOverPersonNo = ""
		strRepairTypeNo = ""
		strRepairTypeDesc = ""
		' Decimal and Double zeros are built from strings, so each field keeps its declared type.
		cWorkerUnitPrice = CDec("0")
		dWorkerCount = CDbl("0")
		cWorkerTotal = CDec("0")
		cMaterialUnitPrice = CDec("0")
		lMaterialCount = 0
		cMaterialTotal = CDec("0")
		strRetailDtlNote = ""
		
	End Sub
	
	Private Sub SetDefaultNew()
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.SetDefaultNew
		'描述:     初始化
		'-------------------------------------------------------------
		ClearData(False)
	End Sub
	
	''' <summary>
	''' Called only by setters after a real change. It decides whether the next SaveToDB inserts,
	''' updates or fails.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		'-------------------------------------------------------------
		'名称:     ConYRepairDtl.ChangeObjStatus
		'描述:     改变数据状态
		
		'---程序变更记录---
		'变更序号      变更日期      变更内容描述
		'1           05/10/2007    创建
		'-------------------------------------------------------------
		
		'修改数据信息时，改变数据状态
		Select Case lObjStatus
			' Only the loaded state changes, to changed. New stays new, so edits made before the
			' first save still end in an insert, and deleted stays deleted, so SaveToDB keeps
			' rejecting it.
			Case SysConst.SysObjStatusConstants.SS_OBJ_NEW
				'新建对象，不作改变
			Case SysConst.SysObjStatusConstants.SS_OBJ_CHANGED
				'已更改的数据，不作改变
			Case SysConst.SysObjStatusConstants.SS_OBJ_LOADED
				'已读入的数据，更改为已更改状态
				lObjStatus = SysConst.SysObjStatusConstants.SS_OBJ_CHANGED
			Case SysConst.SysObjStatusConstants.SS_OBJ_DELETED
				'已删除的数据，不作改变
		End Select
		
	End Sub
End Class
