' Holds one outbound-stock row of the SvcOrderStock table in memory and moves it to and from the
' database through the G_objService server reference set by SetService. SetService must succeed
' before any load, save or delete, because each database step goes through that reference.
' Property setters move a saved record to the changed state through ChangeObjStatus, and SaveToDB
' uses that state to choose between insert, update or doing nothing. LoadFromDB fills the fields
' through LoadDataFromDB, while SaveToDB writes them through SQL text built by GetInsertSQL or
' GetUpdateSQL. Failures append text to ErrorMessage and return False.
Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst
Public Class SvcOrderStock
	Inherits CalvoBex.SysBaseCargo
	
	''' <summary>
	''' Drives SaveToDB: NewOrEmpty inserts, LoadOrIDFull updates, Saved does nothing, and any other
	''' value is reported as an error.
	''' </summary>
	Private lObjStatus As SysObjStatusConstants
	''' <summary>
	''' The error handlers append to this text rather than reset it, so messages from earlier failed
	''' calls stay in front of later ones.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' -1 means no database row yet; ClearData and CopyFromDB set it, and SaveToDB fills it from
	''' the new insert ID.
	''' </summary>
	Private lOrderStockID As Integer
	Private lOrderBillID As Integer
	Private lHBillID As Integer
	'出库单号
	Private strStockCode As String
	'出库委托单位
	Private strStockCompanyNo As String
	'出库时间
	Private dtStockDate As Date
	'出库类型
	Private lStatusStockType As Integer
	'出库备注
	Private strStockNote As String
	'坏发货单证明
	Private strBadNote As String
	'出库完成时间
	Private dtStockOutDate As Date
	'截单时间
	Private dtStockCutDate As Date
	'取货方式选择
	Private lStkGetType As Integer
	'取货时间
	Private strStkGetTime As String
	'取货单位负责人
	Private strStkGetContactor As String
	'仓库地址
	Private strStkGetAddress As String
	'仓库地址电话
	Private strStkGetTel As String
	
	''' <summary>
	''' Starts through ClearData, so IDs are -1, dates are 1900-01-01 and the status is NewOrEmpty.
	''' </summary>
	Public Sub New()
		Call SetDefaultNew()
	End Sub
	
	''' <summary>
	''' When the server is not connected it returns False and leaves the current reference
	''' unchanged; only a connected server is stored, and only then does SetDefault run.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			SetService = True
			
			Call SetDefault()
		Else
			SetService = False
		End If
	End Function
	
	'对象状态
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			' Unlike the data setters, this does not call ChangeObjStatus, so a caller can force
			' any state, for example LoadOrIDFull to make the next SaveToDB run an update.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	'错误消息
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	'ID标识
	Public Property OrderStockID() As Integer
		Get
			OrderStockID = lOrderStockID
		End Get
		Set(ByVal Value As Integer)
			' Setting the ID does not touch the status, so changing it alone never makes SaveToDB
			' update or insert.
			lOrderStockID = Value
		End Set
	End Property
	
	Public Property OrderBillID() As Integer
		Get
			OrderBillID = lOrderBillID
		End Get
		Set(ByVal Value As Integer)
			' Each data setter compares, stores and then calls ChangeObjStatus; assigning the
			' value it already holds leaves the status alone, so a Saved record stays Saved.
			If lOrderBillID <> Value Then
				lOrderBillID = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property HBillID() As Integer
		Get
			HBillID = lHBillID
		End Get
		Set(ByVal Value As Integer)
			If lHBillID <> Value Then
				lHBillID = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property	
	'出库单号
	Public Property StockCode() As String
		Get
			StockCode = strStockCode
		End Get
		Set(ByVal Value As String)
			If strStockCode <> Value Then
				strStockCode = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'出库委托单位
	Public Property StockCompanyNo() As String
		Get
			StockCompanyNo = strStockCompanyNo
		End Get
		Set(ByVal Value As String)
			If strStockCompanyNo <> Value Then
				strStockCompanyNo = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property	
	'出库时间
	Public Property StockDate() As Date
		Get
			StockDate = dtStockDate
		End Get
		Set(ByVal Value As Date)
			If dtStockDate <> Value Then
				dtStockDate = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'出库类型
	Public Property StatusStockType() As Integer
		Get
			StatusStockType = lStatusStockType
		End Get
		Set(ByVal Value As Integer)
			If lStatusStockType <> Value Then
				lStatusStockType = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'出库备注
	Public Property StockNote() As String
		Get
			StockNote = strStockNote
		End Get
		Set(ByVal Value As String)
			If strStockNote <> Value Then
				strStockNote = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property	
	'坏发货单证明
	Public Property BadNote() As String
		Get
			BadNote = strBadNote
		End Get
		Set(ByVal Value As String)
			If strBadNote <> Value Then
				strBadNote = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property	
	'截单时间
	Public Property StockCutDate() As Date
		Get
			StockCutDate = dtStockCutDate
		End Get
		Set(ByVal Value As Date)
			If dtStockCutDate <> Value Then
				dtStockCutDate = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	'取货方式选择
	Public Property StkGetType() As Integer
		Get
			StkGetType = lStkGetType
		End Get
		Set(ByVal Value As Integer)
			If lStkGetType <> Value Then
				lStkGetType = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	'取货时间
	Public Property StkGetTime() As String
		Get
			StkGetTime = strStkGetTime
		End Get
		Set(ByVal Value As String)
			If strStkGetTime <> Value Then
				strStkGetTime = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	'取货单位负责人
	Public Property StkGetContactor() As String
		Get
			StkGetContactor = strStkGetContactor
		End Get
		Set(ByVal Value As String)
			If strStkGetContactor <> Value Then
				strStkGetContactor = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	'仓库地址
	Public Property StkGetAddress() As String
		Get
			StkGetAddress = strStkGetAddress
		End Get
		Set(ByVal Value As String)
			If strStkGetAddress <> Value Then
				strStkGetAddress = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	'仓库地址电话
	Public Property StkGetTel() As String
		Get
			StkGetTel = strStkGetTel
		End Get
		Set(ByVal Value As String)
			If strStkGetTel <> Value Then
				strStkGetTel = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	'出库完成时间
	Public Property StockOutDate() As Date
		Get
			StockOutDate = dtStockOutDate
		End Get
		Set(ByVal Value As Date)
			If dtStockOutDate <> Value Then
				dtStockOutDate = Value
				
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'从数据库中装载
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrorHandler
		
		' The default -1 means use the current OrderStockID; if that is also negative, as after
		' ClearData, it returns False without touching the data or the error text.
		If lKey < 0 Then
			lKey = lOrderStockID
		End If
		If lKey < 0 Then Exit Function
		
		LoadFromDB = False
		If G_objService.DB_IsConnect Then
			' A missing row or a read error goes to the handler, which clears every field, so a
			' failed load leaves the object empty rather than half filled.
			If LoadDataFromDB(lKey) Then
				lOrderStockID = lKey
				LoadFromDB = True
			Else
				GoTo ErrorHandler
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
		
		' Marked Saved after loading, so an immediate SaveToDB writes nothing until a setter
		' changes a field.
		lObjStatus = SysObjStatusConstants.sysObjStatusSaved
		
		Exit Function
ErrorHandler: 
		Call ClearData()
		
		strErrorMsg = strErrorMsg & ErrorToString()
		
		LoadFromDB = False
	End Function

	'从复本Copy数据,能删除新生成的ID
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then
			lKey = lOrderStockID
		End If
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If
		
		' When the key is the record already loaded and unchanged, the fields in memory are reused
		' with no query. Either way the ID becomes -1 and the status NewOrEmpty, so the next
		' SaveToDB inserts a new row. Example: record 42 is loaded, CopyFromDB(42) leaves the
		' values but sets ID -1, and saving inserts a copy. StockCode is kept, so SetFlowNo does
		' not number the copy anew.
		If lKey = lOrderStockID And lObjStatus = SysObjStatusConstants.sysObjStatusSaved Then
			lOrderStockID = -1
			lObjStatus = SysObjStatusConstants.sysObjStatusNewOrEmpty
			CopyFromDB = True
		Else
			CopyFromDB = LoadFromDB(lKey)
			If CopyFromDB Then
				lOrderStockID = -1
				lObjStatus = SysObjStatusConstants.sysObjStatusNewOrEmpty
			End If
		End If
	End Function
	
	'存盘
	Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
		On Error GoTo ErrorHandler
		Dim strSQL As String
		
		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
				Case SysObjStatusConstants.sysObjStatusNewOrEmpty
					'新增
					If lHBillID < 0 And lOrderBillID > 0 Then
						lHBillID = G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.svcTabAllMatch, lOrderBillID, SvcIDOrderBillConstants.svcHBillStockID)
					End If
					
					' Must run before GetInsertSQL so that a generated StockCode is part of the
					' inserted row.
					Call SetFlowNo()
					
					strSQL = GetInsertSQL()
					' A positive returned key means the insert succeeded; it becomes this record's
					' ID.
					lOrderStockID = G_objService.DB_GetInsertID(strSQL, False)
					
					If lOrderStockID > 0 Then
						' Status and result are set before the link step. If linking then fails,
						' the handler returns False, but the row stays inserted and the object
						' stays Saved, so a second SaveToDB does not insert again.
						lObjStatus = SysObjStatusConstants.sysObjStatusSaved
						
						SaveToDB = True
						
						'子ID
						If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.svcOrderDRStockID, lBillKey, lOrderStockID), False) Then
							strErrorMsg = "关联单据错误!"
							GoTo ErrorHandler
						End If
					Else
						strErrorMsg = "新增数据错误!"
						GoTo ErrorHandler
					End If
				Case SysObjStatusConstants.sysObjStatusLoadOrIDFull
					'修改
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatusConstants.sysObjStatusSaved
						
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo ErrorHandler
					End If
				' Nothing has changed since the last load or save, so it reports success without
				' touching the database.
				Case SysObjStatusConstants.sysObjStatusSaved
					'未处理
					SaveToDB = True
				' Any other status, such as SysObjStatusDelete, stops the save with an error.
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
		SaveToDB = False
	End Function
	
	'删除
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrorHandler
		Dim strSQL As String
		
		' Same key rule as LoadFromDB, but a missing key also sets an error message.
		If lKey < 0 Then
			lKey = lOrderStockID
		End If
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		
		If G_objService.DB_IsConnect Then
			' The key is an Integer turned into text, so the WHERE clause holds only digits.
			strSQL = "Delete SvcOrderStock Where OrderStockID= " & CStr(lKey)
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = SysObjStatusConstants.sysObjStatusNewOrEmpty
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
		
		' Runs only after a successful delete and resets every field, including StockCompanyNo; a
		' failed delete keeps the data in memory.
		Call ClearData()
		Exit Function
		
ErrorHandler: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	'来自数据库的装载
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo ErrorHandler
		Dim rsTmp As ADODB.Recordset
		
		' EOF means no row has this ID; it returns False without adding any error text.
		rsTmp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderStock Where OrderStockID = " & CStr(lKey), False)
		If rsTmp.EOF Then
			rsTmp.Close()
			LoadDataFromDB = False
			Exit Function
		End If
		LoadDataFromDB = True
		
		' Every column passes through a service helper before it is stored, and the status is not
		' changed here; LoadFromDB sets it.
		lOrderBillID = CInt(G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value))
		lHBillID = CInt(G_objService.SB_MyVal(rsTmp.Fields("HBillID").Value))
		strStockCode = G_objService.SB_MyTrim(rsTmp.Fields("StockCode").Value) '出库单号
		strStockCompanyNo = G_objService.SB_MyTrim(rsTmp.Fields("StockCompanyNo").Value) '出库委托单位
		dtStockDate = G_objService.DB_MyDate(rsTmp.Fields("StockDate").Value) '出库时间
		lStatusStockType = CInt(G_objService.SB_MyVal(rsTmp.Fields("StatusStockType").Value)) '出库类型
		strStockNote = G_objService.SB_MyTrim(rsTmp.Fields("StockNote").Value) '出库备注
		strBadNote = G_objService.SB_MyTrim(rsTmp.Fields("BadNote").Value) '坏发货单证明
		dtStockOutDate = G_objService.DB_MyDate(rsTmp.Fields("StockOutDate").Value) '出库完成时间
		dtStockCutDate = G_objService.DB_MyDate(rsTmp.Fields("StockCutDate").Value) '截单时间
		lStkGetType = CInt(G_objService.SB_MyVal(rsTmp.Fields("StkGetType").Value)) '取货方式选择
		strStkGetTime = G_objService.SB_MyTrim(rsTmp.Fields("StkGetTime").Value) '取货时间
		strStkGetContactor = G_objService.SB_MyTrim(rsTmp.Fields("StkGetContactor").Value) '取货单位负责人
		strStkGetAddress = G_objService.SB_MyTrim(rsTmp.Fields("StkGetAddress").Value) '仓库地址
		strStkGetTel = G_objService.SB_MyTrim(rsTmp.Fields("StkGetTel").Value) '仓库地址电话
		
		rsTmp.Close()
		
		Exit Function
ErrorHandler: 
		strErrorMsg = strErrorMsg & ErrorToString()
		' The handler closes the recordset only if it exists and is still open, since the error
		' may come before or after the query.
		If Not rsTmp Is Nothing Then
			If rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
		End If
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Builds a full-row update that writes every column for lOrderStockID. Strings go through
	''' SB_FormatSQLString inside single quotes; dates use yyyy-MM-dd HH:mm:ss, so the empty date
	''' becomes '1900-01-01 00:00:00'.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strTmp As String
		
		strTmp = "Update SvcOrderStock Set "
		
		strTmp = strTmp & "OrderBillID=" & CStr(lOrderBillID) & ","
		strTmp = strTmp & "HBillID=" & CStr(lHBillID) & ","
		strTmp = strTmp & "StockCode='" & G_objService.SB_FormatSQLString(strStockCode) & "',"
		strTmp = strTmp & "StockCompanyNo='" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
		strTmp = strTmp & "StockDate='" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTmp = strTmp & "StatusStockType=" & CStr(lStatusStockType) & ","
		strTmp = strTmp & "StockNote='" & G_objService.SB_FormatSQLString(strStockNote) & "',"
		strTmp = strTmp & "BadNote='" & G_objService.SB_FormatSQLString(strBadNote) & "',"
		strTmp = strTmp & "StockOutDate='" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTmp = strTmp & "StockCutDate='" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTmp = strTmp & "StkGetType=" & CStr(lStkGetType) & ","
		strTmp = strTmp & "StkGetTime='" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
		strTmp = strTmp & "StkGetContactor='" & G_objService.SB_FormatSQLString(strStkGetContactor) & "',"
		strTmp = strTmp & "StkGetAddress='" & G_objService.SB_FormatSQLString(strStkGetAddress) & "',"
		strTmp = strTmp & "StkGetTel='" & G_objService.SB_FormatSQLString(strStkGetTel) & "'"
		
		strTmp = strTmp & " Where OrderStockID=" & CStr(lOrderStockID)
		
		GetUpdateSQL = strTmp
	End Function
	
	''' <summary>
	''' The column list and the value list must stay in the same order; a new column needs an entry
	''' in both and in GetUpdateSQL.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strTmp As String
		
		strTmp = "Insert Into SvcOrderStock ("
		
		strTmp = strTmp & "OrderBillID,"
		strTmp = strTmp & "HBillID,"
		strTmp = strTmp & "StockCode,"
		strTmp = strTmp & "StockCompanyNo,"
		strTmp = strTmp & "StockDate,"
		strTmp = strTmp & "StatusStockType,"
		strTmp = strTmp & "StockNote,"
		strTmp = strTmp & "BadNote,"
		strTmp = strTmp & "StockOutDate,"
		strTmp = strTmp & "StockCutDate,"
		strTmp = strTmp & "StkGetType,"
		strTmp = strTmp & "StkGetTime,"
		strTmp = strTmp & "StkGetContactor,"
		strTmp = strTmp & "StkGetAddress,"
		strTmp = strTmp & "StkGetTel"
		strTmp = strTmp & ") Values("
		
		strTmp = strTmp & CStr(lOrderBillID) & ","
		strTmp = strTmp & CStr(lHBillID) & ","
		strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strStockCode) & "',"
		strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
		strTmp = strTmp & "'" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTmp = strTmp & CStr(lStatusStockType) & ","
		strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strStockNote) & "',"
		strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strBadNote) & "',"
		strTmp = strTmp & "'" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTmp = strTmp & "'" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTmp = strTmp & CStr(lStkGetType) & ","
		strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
		strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strStkGetContactor) & "',"
		strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strStkGetAddress) & "',"
		strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strStkGetTel) & "'"
		
		strTmp = strTmp & ")"
		
		GetInsertSQL = strTmp
	End Function
	
	'数据清空
	Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
		' bCopy True keeps StockCompanyNo and clears everything else; the default clears all
		' fields.
		If Not bCopy Then
			'复本copy时保留出库委托单位
			strStockCompanyNo = ""
		End If
		
		lObjStatus = SysObjStatusConstants.sysObjStatusNewOrEmpty
		lOrderStockID = -1
		lOrderBillID = -1
		lHBillID = -1
		'出库单号
		strStockCode = ""
		'出库时间
		dtStockDate = CDate("1900-01-01")
		'出库类型
		lStatusStockType = 0
		'出库备注
		strStockNote = ""
		'坏发货单证明
		strBadNote = ""
		'出库完成时间
		dtStockOutDate = CDate("1900-01-01")
		'截单时间
		dtStockCutDate = CDate("1900-01-01")
		'取货方式选择
		lStkGetType = 0
		'取货时间
		strStkGetTime = ""
		'取货单位负责人
		strStkGetContactor = ""
		'仓库地址
		strStkGetAddress = ""
		'仓库地址电话
		strStkGetTel = ""
	End Sub
	
	'init
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub
	
	'改变object 状态
	Private Sub ChangeObjStatus()
		' Only Saved changes, to LoadOrIDFull; NewOrEmpty stays, so an unsaved record is still
		' inserted, and LoadOrIDFull is already marked for update.
		Select Case lObjStatus
			Case SysObjStatusConstants.sysObjStatusNewOrEmpty
			Case SysObjStatusConstants.sysObjStatusLoadOrIDFull
			Case SysObjStatusConstants.sysObjStatusSaved
				lObjStatus = SysObjStatusConstants.sysObjStatusLoadOrIDFull
			Case SysObjStatusConstants.SysObjStatusDelete
		End Select
	End Sub
	
	'生成新编号
	Private Sub SetFlowNo()
		Dim strTmp As String
		
		' A code is generated only when none is set; if the service returns an empty string, the
		' code stays empty and the insert still goes ahead.
		If strStockCode = "" Then
			strTmp = G_objService.FL_GenerateFlowNo(9, "")
			If strTmp <> "" Then
				strStockCode = strTmp
			End If
		End If
	End Sub
	
	'默认值设定
	Private Sub SetDefault()
	End Sub
End Class
