' Keeps one row of the ConYOperate table in memory and moves it to and from the database through
' the service object that SetService installs. Property setters track edits: a change to a loaded
' record moves the status from browse to edit, and SaveToDB uses that status to choose between an
' insert, an update or no write. LoadFromDB and CopyFromDB fill the fields through LoadDataFromDB,
' while ClearData resets them to a blank new record. After a new row is inserted, CheckConTainer
' matches it by container code against the ConYInOut table and copies data between the two
' records.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.String
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.DbConst

Public Class ConYOperate
	Inherits SysBaseCargo

	'--成员变量区
	Private lObjStatus As SysObjStatusConstants
	''' <summary>
	''' Literal messages overwrite this text and ErrorToString() output is appended after them;
	''' ClearData does not reset it, so read it only after a method has returned False.
	''' </summary>
	Private strErrorMsg As String '类中发生的错误信息
	''' <summary>
	''' -1 means the object has no database row; ClearData sets it, and LoadFromDB, CopyFromDB and
	''' Delete treat a negative key as missing.
	''' </summary>
	Private lConYOperateID As Integer
	Private lConYOperateType As Integer
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private lOPOverFlag As Integer
	Private dtOPOverDate As Date
	Private strOPOverPersonNo As String
	''' <summary>
	''' Set to -1 by ClearData; after an insert, CheckConTainer writes the matching ConYInOut
	''' record's ID into the stored row.
	''' </summary>
	Private lConYInOutID As Integer
	Private strTruckCode As String
	Private strTruckDriver As String
	Private strLocationNo As String
	Private lOperateStatus As Integer
	Private lArrangeFlag As Integer
	Private dtArrangeDate As Date
	Private strArrangePersonNo As String
	Private strArrangeNote As String
	Private lConYFloor As Integer
	Private lConYCol As Integer
	Private lConYRow As Integer
	Private strConYRegion As String
	Private strConYContainerCode As String
	Private strConYCustomerNo As String
	Private strConYBarCode As String
	
	'--构造函数
	Sub New()
		' Every instance starts as a blank record in the new state, so a SaveToDB without a prior
		' load inserts.
		Call SetDefaultNew()
	End Sub
	
	'--成员操作方法
	Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		' A disconnected server is refused and the previous G_objService stays in place; every
		' database method below reads G_objService.
		If objSvc.DB_IsConnect = True Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	
	'--成员属性
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status directly skips ChangeObjStatus, so a caller can force STATUS_EDIT
            ' to make SaveToDB issue an update, or STATUS_NEW to insert the current fields as a
            ' new row.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
	'类中发生的错误信息
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	Public Property ConYContainerCode() As String
		Get
			ConYContainerCode = strConYContainerCode
		End Get
		Set(ByVal Value As String)
			' Like the setters below, this marks the record changed only when the value differs,
			' so assigning an equal value leaves a browsed record in browse and SaveToDB writes
			' nothing.
			If strConYContainerCode <> Value Then
				strConYContainerCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ConYCustomerNo() As String
		Get
			ConYCustomerNo = strConYCustomerNo
		End Get
		Set(ByVal Value As String)
			If strConYCustomerNo <> Value Then
				strConYCustomerNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ConYBarCode() As String
		Get
			ConYBarCode = strConYBarCode
		End Get
		Set(ByVal Value As String)
			If strConYBarCode <> Value Then
				strConYBarCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ConYOperateID() As Integer
		Get
			ConYOperateID = lConYOperateID
		End Get
		Set(ByVal Value As Integer)
			' Unlike the other setters this does not call ChangeObjStatus; set the key and call
			' LoadFromDB() with no argument to load that row.
			lConYOperateID = Value
		End Set
	End Property
	Public Property ConYOperateType() As Integer
		Get
			ConYOperateType = lConYOperateType
		End Get
		Set(ByVal Value As Integer)
			If lConYOperateType <> Value Then
				lConYOperateType = Value
				Call ChangeObjStatus()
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
				Call ChangeObjStatus()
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
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property OPOverFlag() As Integer
		Get
			OPOverFlag = lOPOverFlag
		End Get
		Set(ByVal Value As Integer)
			If lOPOverFlag <> Value Then
				lOPOverFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property OPOverDate() As Date
		Get
			OPOverDate = dtOPOverDate
		End Get
		Set(ByVal Value As Date)
			If dtOPOverDate <> Value Then
				dtOPOverDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property OPOverPersonNo() As String
		Get
			OPOverPersonNo = strOPOverPersonNo
		End Get
		Set(ByVal Value As String)
			If strOPOverPersonNo <> Value Then
				strOPOverPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ConYInOutID() As Integer
		Get
			ConYInOutID = lConYInOutID
		End Get
		Set(ByVal Value As Integer)
			If lConYInOutID <> Value Then
				lConYInOutID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property TruckCode() As String
		Get
			TruckCode = strTruckCode
		End Get
		Set(ByVal Value As String)
			If strTruckCode <> Value Then
				strTruckCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property TruckDriver() As String
		Get
			TruckDriver = strTruckDriver
		End Get
		Set(ByVal Value As String)
			If strTruckDriver <> Value Then
				strTruckDriver = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property LocationNo() As String
		Get
			LocationNo = strLocationNo
		End Get
		Set(ByVal Value As String)
			If strLocationNo <> Value Then
				strLocationNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property OperateStatus() As Integer
		Get
			OperateStatus = lOperateStatus
		End Get
		Set(ByVal Value As Integer)
			If lOperateStatus <> Value Then
				lOperateStatus = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ArrangeFlag() As Integer
		Get
			ArrangeFlag = lArrangeFlag
		End Get
		Set(ByVal Value As Integer)
			If lArrangeFlag <> Value Then
				lArrangeFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ArrangeDate() As Date
		Get
			ArrangeDate = dtArrangeDate
		End Get
		Set(ByVal Value As Date)
			If dtArrangeDate <> Value Then
				dtArrangeDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ArrangePersonNo() As String
		Get
			ArrangePersonNo = strArrangePersonNo
		End Get
		Set(ByVal Value As String)
			If strArrangePersonNo <> Value Then
				strArrangePersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ArrangeNote() As String
		Get
			ArrangeNote = strArrangeNote
		End Get
		Set(ByVal Value As String)
			If strArrangeNote <> Value Then
				strArrangeNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ConYFloor() As Integer
		Get
			ConYFloor = lConYFloor
		End Get
		Set(ByVal Value As Integer)
			If lConYFloor <> Value Then
				lConYFloor = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ConYCol() As Integer
		Get
			ConYCol = lConYCol
		End Get
		Set(ByVal Value As Integer)
			If lConYCol <> Value Then
				lConYCol = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ConYRow() As Integer
		Get
			ConYRow = lConYRow
		End Get
		Set(ByVal Value As Integer)
			If lConYRow <> Value Then
				lConYRow = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ConYRegion() As String
		Get
			ConYRegion = strConYRegion
		End Get
		Set(ByVal Value As String)
			If strConYRegion <> Value Then
				strConYRegion = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		' A negative or omitted key falls back to the current ID; if that is also negative, such
		' as -1 on a cleared object, the function returns False without touching the fields or the
		' error message.
		If lKey < 0 Then
			lKey = lConYOperateID
		End If
		If lKey < 0 Then
			Exit Function
		Else
			LoadFromDB = False
		End If
		If G_objService.DB_IsConnect = True Then
			' LoadDataFromDB fills every field except the ID, which is assigned here only after
			' the row was found.
			If LoadDataFromDB(lKey) = False Then
				GoTo L1
			End If
			lConYOperateID = lKey
			LoadFromDB = True
		Else
			'-没有数据库联结!
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' Reached only on success; from browse, later property changes switch the status to edit.
		lObjStatus = SysObjStatusConstants.STATUS_BROWSE
		Exit Function
L1: 
		' Every failure, including a key with no row, blanks the object, so the previous data is
		' lost and the status becomes new with ID -1.
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False

	End Function
	
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' Turns a stored row into an unsaved duplicate: the fields stay, the ID becomes -1 and the
		' status new, so the next SaveToDB inserts a separate row.
		If lKey < 0 Then
			lKey = lConYOperateID
		End If
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lConYOperateID And lObjStatus = SysObjStatusConstants.STATUS_BROWSE Then
			lConYOperateID = -1
			lObjStatus = SysObjStatusConstants.STATUS_NEW
			CopyFromDB = True
		Else
			If LoadFromDB(lKey) = True Then
				lConYOperateID = -1
				lObjStatus = SysObjStatusConstants.STATUS_NEW
				CopyFromDB = True
			Else
				CopyFromDB = False
			End If
		End If
	End Function
	
	'保存到数据库
	Public Function SaveToDB() As Boolean
		On Error GoTo L2
		Dim strSQL As String
		If G_objService.DB_IsConnect = True Then
			Select Case lObjStatus
				Case SysObjStatusConstants.STATUS_NEW
					' The bar code has to be filled before the insert text is built, otherwise the
					' new row is stored without it.
					Call SetFlowNo()
					strSQL = GetInsertSQL
					' The database supplies the new ID; zero or less counts as a failed insert.
					lConYOperateID = G_objService.DB_GetInsertID(strSQL, False)
					If lConYOperateID > 0 Then
						' Runs after the insert because it reloads this row by its new ID. It
						' writes through separate objects, so what it changes reaches the database
						' but not this instance. An error raised inside it is handled at L2, so
						' SaveToDB returns False although the row exists, with the ID kept and the
						' status still new.
						Call CheckConTainer(lConYInOutID)
						lObjStatus = SysObjStatusConstants.STATUS_BROWSE
						SaveToDB = True
					Else
						'-新增数据错误!
						strErrorMsg = "新增数据错误!"
						GoTo L2
					End If
				Case SysObjStatusConstants.STATUS_EDIT
					strSQL = GetUpdateSQL
					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						lObjStatus = SysObjStatusConstants.STATUS_BROWSE
						SaveToDB = True
					Else
						'-更新数据错误!
						strErrorMsg = "更新数据错误!"
						GoTo L2
					End If
				' Nothing changed since the last load or save, so there is nothing to write.
				Case SysObjStatusConstants.STATUS_BROWSE
					SaveToDB = True
				' Reached for STATUS_DELETE or any other value, which SaveToDB refuses.
				Case Else
					'-当前对象状态错误!
					strErrorMsg = "当前对象状态错误!"
					GoTo L2
			End Select
		Else
			'-没有数据库联结!
			strErrorMsg = "没有数据库联结!"
			GoTo L2
		End If
		Exit Function
L2: 
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function
	
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		Dim strSQL As String
		' The key resolves as in LoadFromDB; a negative result stops before the database is
		' touched.
		If lKey < 0 Then
			lKey = lConYOperateID
		End If
		If lKey < 0 Then
			Delete = False
			'-请输入编号!
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		Delete = False
		If G_objService.DB_IsConnect = True Then
			' Deletes by key only; deleting a different key leaves this object's fields and status
			' as they were.
			strSQL = "Delete From ConYOperate Where ConYOperateID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
				If lKey = lConYOperateID Then lObjStatus = SysObjStatusConstants.STATUS_NEW
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			Delete = True
		Else
			'-没有数据库联结!
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' Only a delete of this object's own row empties it and leaves it as new.
		If lKey = lConYOperateID Then Call ClearData()
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	'数据库操作区
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0
		Dim strSQL As String
		Dim objRs As ADODB.Recordset
		' Reads one row by key; an empty result returns False without changing any field, and
		' LoadFromDB then clears the object.
		strSQL = "Select * From ConYOperate Where ConYOperateID = " & lKey
		objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
		If objRs.EOF = True Then
			LoadDataFromDB = False
			objRs.Close()
			Exit Function
		Else
			LoadDataFromDB = True
		End If
		' Each column passes through a service converter, SB_MyVal for integers, DB_MyDate for
		' dates and SB_MyTrim for text; column names here must match those in GetInsertSQL and
		' GetUpdateSQL.
		lConYOperateType = G_objService.SB_MyVal(objRs.Fields("ConYOperateType").value)
		dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").value)
		strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").value)
		lOPOverFlag = G_objService.SB_MyVal(objRs.Fields("OPOverFlag").value)
		dtOPOverDate = G_objService.DB_MyDate(objRs.Fields("OPOverDate").value)
		strOPOverPersonNo = G_objService.SB_MyTrim(objRs.Fields("OPOverPersonNo").value)
		lConYInOutID = G_objService.SB_MyVal(objRs.Fields("ConYInOutID").value)
		strTruckCode = G_objService.SB_MyTrim(objRs.Fields("TruckCode").value)
		strTruckDriver = G_objService.SB_MyTrim(objRs.Fields("TruckDriver").value)
		strLocationNo = G_objService.SB_MyTrim(objRs.Fields("LocationNo").value)
		lOperateStatus = G_objService.SB_MyVal(objRs.Fields("OperateStatus").value)
		lArrangeFlag = G_objService.SB_MyVal(objRs.Fields("ArrangeFlag").value)
		dtArrangeDate = G_objService.DB_MyDate(objRs.Fields("ArrangeDate").value)
		strArrangePersonNo = G_objService.SB_MyTrim(objRs.Fields("ArrangePersonNo").value)
		strArrangeNote = G_objService.SB_MyTrim(objRs.Fields("ArrangeNote").value)
		lConYFloor = G_objService.SB_MyVal(objRs.Fields("ConYFloor").value)
		lConYCol = G_objService.SB_MyVal(objRs.Fields("ConYCol").value)
		lConYRow = G_objService.SB_MyVal(objRs.Fields("ConYRow").value)
		strConYRegion = G_objService.SB_MyTrim(objRs.Fields("ConYRegion").value)
		strConYContainerCode = G_objService.SB_MyTrim(objRs.Fields("ConYContainerCode").value)
		strConYCustomerNo = G_objService.SB_MyTrim(objRs.Fields("ConYCustomerNo").value)
		strConYBarCode = G_objService.SB_MyTrim(objRs.Fields("ConYBarCode").value)
		objRs.Close()
		Exit Function
L0: 
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
		' objRs can still be Nothing if the query call itself failed, hence the check before
		' closing.
		If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
		
	End Function
	
	'--得到更新SQL语句
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		' Writes every column from the in-memory fields, not only changed ones, keyed by
		' lConYOperateID. Text goes through SB_FormatSQLString inside quotes, dates are quoted in
		' yyyy-MM-dd HH:mm:ss form and integers are concatenated as they are; floor 2 and a
		' cleared MakingDate give ConYFloor=2 and MakingDate='1900-01-01 00:00:00'.
		strSQL = "Update ConYOperate Set "
		strSQL = strSQL & "ConYOperateType=" & lConYOperateType & ","
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "OPOverFlag=" & lOPOverFlag & ","
		strSQL = strSQL & "OPOverDate='" & Format(dtOPOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "OPOverPersonNo='" & G_objService.SB_FormatSQLString(strOPOverPersonNo) & "',"
		strSQL = strSQL & "ConYInOutID=" & lConYInOutID & ","
		strSQL = strSQL & "TruckCode='" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
		strSQL = strSQL & "TruckDriver='" & G_objService.SB_FormatSQLString(strTruckDriver) & "',"
		strSQL = strSQL & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
		strSQL = strSQL & "OperateStatus=" & lOperateStatus & ","
		strSQL = strSQL & "ArrangeFlag=" & lArrangeFlag & ","
		strSQL = strSQL & "ArrangeDate='" & Format(dtArrangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ArrangePersonNo='" & G_objService.SB_FormatSQLString(strArrangePersonNo) & "',"
		strSQL = strSQL & "ArrangeNote='" & G_objService.SB_FormatSQLString(strArrangeNote) & "',"
		strSQL = strSQL & "ConYFloor=" & lConYFloor & ","
		strSQL = strSQL & "ConYCol=" & lConYCol & ","
		strSQL = strSQL & "ConYRow=" & lConYRow & ","
		strSQL = strSQL & "ConYRegion='" & G_objService.SB_FormatSQLString(strConYRegion) & "',"
		strSQL = strSQL & "ConYContainerCode='" & G_objService.SB_FormatSQLString(strConYContainerCode) & "',"
		strSQL = strSQL & "ConYCustomerNo='" & G_objService.SB_FormatSQLString(strConYCustomerNo) & "',"
		strSQL = strSQL & "ConYBarCode='" & G_objService.SB_FormatSQLString(strConYBarCode) & "'"
		strSQL = strSQL & " Where ConYOperateID=" & lConYOperateID
		GetUpdateSQL = strSQL
	End Function
	
	'--得到插入SQL语句
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		' The column list and value list must stay in the same order, one value per column;
		' ConYOperateID is left out because the database supplies it. A new column has to be added
		' here, in GetUpdateSQL, in LoadDataFromDB and in ClearData.
		strSQL = "Insert Into ConYOperate ("
		strSQL = strSQL & "ConYOperateType,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "OPOverFlag,"
		strSQL = strSQL & "OPOverDate,"
		strSQL = strSQL & "OPOverPersonNo,"
		strSQL = strSQL & "ConYInOutID,"
		strSQL = strSQL & "TruckCode,"
		strSQL = strSQL & "TruckDriver,"
		strSQL = strSQL & "LocationNo,"
		strSQL = strSQL & "OperateStatus,"
		strSQL = strSQL & "ArrangeFlag,"
		strSQL = strSQL & "ArrangeDate,"
		strSQL = strSQL & "ArrangePersonNo,"
		strSQL = strSQL & "ArrangeNote,"
		strSQL = strSQL & "ConYFloor,"
		strSQL = strSQL & "ConYCol,"
		strSQL = strSQL & "ConYRow,"
		strSQL = strSQL & "ConYRegion,"
		strSQL = strSQL & "ConYContainerCode,"
		strSQL = strSQL & "ConYCustomerNo,"
		strSQL = strSQL & "ConYBarCode"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lConYOperateType & ","
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & lOPOverFlag & ","
		strSQL = strSQL & "'" & Format(dtOPOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPOverPersonNo) & "',"
		strSQL = strSQL & lConYInOutID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckDriver) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
		strSQL = strSQL & lOperateStatus & ","
		strSQL = strSQL & lArrangeFlag & ","
		strSQL = strSQL & "'" & Format(dtArrangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArrangePersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArrangeNote) & "',"
		strSQL = strSQL & lConYFloor & ","
		strSQL = strSQL & lConYCol & ","
		strSQL = strSQL & lConYRow & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConYRegion) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConYContainerCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConYCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConYBarCode) & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' Resets to a blank new record: both IDs to -1, other numbers to 0, text to empty and
		' dates to 1900-01-01, which the insert and update text write as '1900-01-01 00:00:00'.
		' The error message is kept.
		lObjStatus = SysObjStatusConstants.STATUS_NEW
		lConYOperateID = -1
		lConYOperateType = 0
		dtMakingDate = "1900-01-01"
		strMakingPersonNo = ""
		lOPOverFlag = 0
		dtOPOverDate = "1900-01-01"
		strOPOverPersonNo = ""
		lConYInOutID = -1
		strTruckCode = ""
		strTruckDriver = ""
		strLocationNo = ""
		lOperateStatus = 0
		lArrangeFlag = 0
		dtArrangeDate = "1900-01-01"
		strArrangePersonNo = ""
		strArrangeNote = ""
		lConYFloor = 0
		lConYCol = 0
		lConYRow = 0
		strConYRegion = ""
		strConYContainerCode = ""
		strConYCustomerNo = ""
		strConYBarCode = ""
	End Sub
	
	'--成员对象初始化
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub
	
	Private Sub ChangeObjStatus()
		' Only a browsed record becomes edited; a new record stays new so its first save is still
		' an insert, and edit or delete stay unchanged.
		Select Case lObjStatus
			Case SysObjStatusConstants.STATUS_NEW
			Case SysObjStatusConstants.STATUS_EDIT
			Case SysObjStatusConstants.STATUS_BROWSE
				lObjStatus = SysObjStatusConstants.STATUS_EDIT
			Case SysObjStatusConstants.STATUS_DELETE
		End Select
	End Sub
	
	Private Sub SetFlowNo()
		Dim strFlowNo As String
		' A bar code supplied by the caller is kept; otherwise a flow number is requested from the
		' service, and an empty reply leaves the bar code empty.
		If strConYBarCode = "" Then
            strFlowNo = G_objService.FL_GenerateFlowNo(1030, "")
			If strFlowNo <> "" Then
				strConYBarCode = strFlowNo
			End If
		End If
	End Sub
	
	Private Sub CheckConTainer(ByVal lConYID As Integer)
		Dim conYInOut As ConYInOut
		Dim conYHis As ConYOperate
		Dim objRs As ADODB.Recordset
		Dim strSql As String
		
        ' Works on a fresh copy of this row loaded by lConYOperateID rather than on this instance,
        ' so its updates reach the database but not this object's fields.
        conYHis = New ConYOperate()
        conYHis.SetService(G_objService)
        conYHis.LoadFromDB(lConYOperateID)
		
        conYInOut = New ConYInOut()
        conYInOut.SetService(G_objService)

		' Only the first ConYInOut row with the same container code is examined; the query has no
		' ordering, so with several matches the database decides which row that is.
		strSql = "Select ConYInOut.ConYInOutID, ConYInOut.OutOrderBillID "
        strSql = strSql & "from ConYInOut where ConYInOut.ContainerCode='" & G_objService.SB_FormatSQLString(conYHis.ConYContainerCode) & "'"
		objRs = G_objService.DB_ExecSelectSQL(strSql, False)
        If objRs.EOF = False Then
            ' For a positive OutOrderBillID only the message is set and nothing is saved, and
            ' SaveToDB still returns True.
            If G_objService.SB_MyVal(objRs.Fields("OutOrderBillID").Value) > 0 Then
                strErrorMsg = "场中无此箱！" & conYHis.ErrorMessage
            ElseIf conYInOut.LoadFromDB(G_objService.SB_MyVal(objRs.Fields("ConYInOutID").Value)) Then
                '通过箱号更新堆场箱内存
                conYHis.ConYCustomerNo = conYInOut.CustomerNo
                conYHis.ConYInOutID = conYInOut.ConYInOutID
                conYHis.TruckDriver = conYInOut.TruckDriver
                conYHis.TruckCode = conYInOut.TruckCode
                ' The setters above move the copy from browse to edit only when a value differs,
                ' so this save issues an update only in that case.
                conYHis.SaveToDB()

                '倒箱作业进行位置调整
                If conYHis.ConYOperateType = 1 Then
                    ' Here data flows the other way: the ConYInOut record takes its floor, column,
                    ' region and row from this operation.
                    conYInOut.ConYFloor = conYHis.ConYFloor
                    conYInOut.ConYCol = conYHis.ConYCol
                    conYInOut.ConYRegion = conYHis.ConYRegion
                    conYInOut.ConYRow = conYHis.ConYRow
                    conYInOut.SaveToDB()
                End If
            End If

        End If

		' Runs on every path and appends whatever ErrorToString() reports for the current error
		' state; the caller's return value does not depend on it.
		strErrorMsg = strErrorMsg & ErrorToString()
	End Sub
	
End Class
