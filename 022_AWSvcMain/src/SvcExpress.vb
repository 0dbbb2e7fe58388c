Option Strict Off
Option Explicit On 
Imports CalvoBex
''' <summary>
''' Holds one SvcExpress table row in private fields and tracks its state in lObjStatus. Reads go
''' through LoadFromDB or CopyFromDB and writes through SaveToDB or Delete. Property setters only
''' move a loaded record to the modified state; they never write to the database.
''' </summary>
Public Class SvcExpress
	Inherits SysBaseCargo
	
	''' <summary>
	''' Drives SaveToDB: sOS_COPY inserts a new row, sOS_MODIFY updates, sOS_LOAD does nothing, and
	''' any other value (including sOS_NEW) is rejected. ClearData, LoadFromDB, CopyFromDB,
	''' SaveToDB, Delete and ChangeObjStatus all move it.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Nothing in this class ever clears it. The failure paths append to it, so text from earlier
	''' failed calls stays in front of newer messages.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' Identity key used in the WHERE clauses of the load, update and delete statements. The value
	''' -1, set by ClearData, marks that no row is bound, and the key-defaulting logic treats any
	''' negative value as missing.
	''' </summary>
	Private lExpressID As Integer
	Private lExpressType As Integer
	Private lStatusExpress As Integer
	Private strExpressCode As String
	Private strExpressCorpNo As String
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private lPayType As Integer
	Private cFeeAmount As Decimal
	Private strCustomerNo As String
	Private strCustomerName As String
	Private strContactor As String
	Private strTel As String
	Private strFax As String
	Private strAddress As String
	Private strCity As String
	Private strDescription As String
	Private strExpressNote As String
	Private lOverFlag As Integer
	Private strOverPersonNo As String
	Private dtOverDate As Date
	Private strDepartmentNo As String
	Private strSectionNo As String
	Private strExpressNo As String
	
	''' <summary>
	''' Starts as an empty, unbound object: status sOS_NEW, ExpressID -1, and the numeric, text and
	''' date fields at their ClearData defaults.
	''' </summary>
	Sub New()
		MyBase.New()
		
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' Stores the server in G_objService only when it reports a live connection, so a failed call
	''' leaves any earlier service in place. Every database method below still checks DB_IsConnect
	''' again before it runs SQL.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	
	''' <summary>
	''' The setter assigns any state directly and does not pass through ChangeObjStatus. A caller
	''' can use it, for example, to set sOS_COPY so that SaveToDB inserts the current field values.
	''' </summary>
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	' ********************************
	' Properties of service object.
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	Public Property ExpressID() As Integer
		Get
			ExpressID = lExpressID
		End Get
		Set(ByVal Value As Integer)
			lExpressID = Value
		End Set
	End Property
	
	Public Property ExpressType() As Integer
		Get
			ExpressType = lExpressType
		End Get
		Set(ByVal Value As Integer)
			' Assigning an equal value does not touch the state, so re-saving unchanged input
			' keeps a loaded record at sOS_LOAD. The same pattern repeats in every setter below.
			If lExpressType <> Value Then
				lExpressType = Value
				' Only a record in sOS_LOAD becomes sOS_MODIFY here. On a brand-new object
				' (sOS_NEW) the edits are kept, but SaveToDB will refuse them.
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StatusExpress() As Integer
		Get
			StatusExpress = lStatusExpress
		End Get
		Set(ByVal Value As Integer)
			If lStatusExpress <> Value Then
				lStatusExpress = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ExpressCode() As String
		Get
			ExpressCode = strExpressCode
		End Get
		Set(ByVal Value As String)
			If strExpressCode <> Value Then
				strExpressCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ExpressCorpNo() As String
		Get
			ExpressCorpNo = strExpressCorpNo
		End Get
		Set(ByVal Value As String)
			If strExpressCorpNo <> Value Then
				strExpressCorpNo = Value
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
	
	Public Property PayType() As Integer
		Get
			PayType = lPayType
		End Get
		Set(ByVal Value As Integer)
			If lPayType <> Value Then
				lPayType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property FeeAmount() As Decimal
		Get
			FeeAmount = cFeeAmount
		End Get
		Set(ByVal Value As Decimal)
			If cFeeAmount <> Value Then
				cFeeAmount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CustomerNo() As String
		Get
			CustomerNo = strCustomerNo
		End Get
		Set(ByVal Value As String)
			If strCustomerNo <> Value Then
				strCustomerNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CustomerName() As String
		Get
			CustomerName = strCustomerName
		End Get
		Set(ByVal Value As String)
			If strCustomerName <> Value Then
				strCustomerName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Contactor() As String
		Get
			Contactor = strContactor
		End Get
		Set(ByVal Value As String)
			If strContactor <> Value Then
				strContactor = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Tel() As String
		Get
			Tel = strTel
		End Get
		Set(ByVal Value As String)
			If strTel <> Value Then
				strTel = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Fax() As String
		Get
			Fax = strFax
		End Get
		Set(ByVal Value As String)
			If strFax <> Value Then
				strFax = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Address() As String
		Get
			Address = strAddress
		End Get
		Set(ByVal Value As String)
			If strAddress <> Value Then
				strAddress = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property City() As String
		Get
			City = strCity
		End Get
		Set(ByVal Value As String)
			If strCity <> Value Then
				strCity = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Description() As String
		Get
			Description = strDescription
		End Get
		Set(ByVal Value As String)
			If strDescription <> Value Then
				strDescription = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ExpressNote() As String
		Get
			ExpressNote = strExpressNote
		End Get
		Set(ByVal Value As String)
			If strExpressNote <> Value Then
				strExpressNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property OverFlag() As Integer
		Get
			OverFlag = lOverFlag
		End Get
		Set(ByVal Value As Integer)
			If lOverFlag <> Value Then
				lOverFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property OverPersonNo() As String
		Get
			OverPersonNo = strOverPersonNo
		End Get
		Set(ByVal Value As String)
			If strOverPersonNo <> Value Then
				strOverPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property OverDate() As Date
		Get
			OverDate = dtOverDate
		End Get
		Set(ByVal Value As Date)
			If dtOverDate <> Value Then
				dtOverDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DepartmentNo() As String
		Get
			DepartmentNo = strDepartmentNo
		End Get
		Set(ByVal Value As String)
			If strDepartmentNo <> Value Then
				strDepartmentNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SectionNo() As String
		Get
			SectionNo = strSectionNo
		End Get
		Set(ByVal Value As String)
			If strSectionNo <> Value Then
				strSectionNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ExpressNo() As String
		Get
			ExpressNo = strExpressNo
		End Get
		Set(ByVal Value As String)
			If strExpressNo <> Value Then
				strExpressNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	' Load singal data from DB table to object.
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' All runtime errors below, and every explicit failure, jump to L1. L1 wipes the object,
		' so a failed load never leaves a half-filled record.
		On Error GoTo L1
		' With no argument the object reloads its own key. For example, after ClearData both
		' values are -1 and the method returns its default False without touching the database.
		If lKey < 0 Then lKey = lExpressID
		
		If lKey < 0 Then Exit Function
		
		LoadFromDB = False
		If G_objService.DB_IsConnect Then
			' Load data from table to cargo.
			If LoadDataFromDB(lKey) Then
				' The key is stored only after the row was found. A load by key 25 therefore binds
				' the object to 25 even if it held another record before.
				lExpressID = lKey
				LoadFromDB = True
			Else
				' LoadDataFromDB returns False when no row matches, so a missing key ends in
				' ClearData as well.
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		' The state is set last because LoadDataFromDB writes the fields directly, not through the
		' setters. No setter has marked the record as modified, so sOS_LOAD reflects a clean copy
		' of the row.
		lObjStatus = SysConst.SysObjStatusConstants.sOS_LOAD
		Exit Function
		
L1: 
		Call ClearData()
		' Appends ErrorToString() to whatever message was already set on the way here.
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	
	'Copy data from DB table to object.
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then lKey = lExpressID
		
		' A negative key is rejected here before any database call, and the object is left
		' unchanged.
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lExpressID And lObjStatus = SysConst.SysObjStatusConstants.sOS_LOAD Then 
			lExpressID = -1
			lObjStatus = SysConst.SysObjStatusConstants.sOS_COPY
			CopyFromDB = True
		Else
			If LoadFromDB(lKey) Then
				' Clearing the key after a fresh load means the object no longer points at the
				' source row. The next SaveToDB runs the insert branch and creates a separate
				' record.
				lExpressID = -1
				lObjStatus = SysConst.SysObjStatusConstants.sOS_COPY
				CopyFromDB = True
			Else
				CopyFromDB = False
			End If
		End If
	End Function
	
	'Save object to DB table.
	Public Function SaveToDB() As Boolean
		' Every failure path reaches L1, which keeps the object's fields as they are and only
		' records the error.
		On Error GoTo L1
		Dim strSQL As String
		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.sOS_COPY
					' Must run before GetInsertSQL so that a generated ExpressCode ends up in the
					' inserted values.
					Call SetFlowNo()
					strSQL = GetInsertSQL
					' The insert returns the new identity. A result of 0 or less is treated as
					' failure, and lExpressID then keeps that value rather than -1.
					lExpressID = G_objService.DB_GetInsertID(strSQL, False)
					If lExpressID > 0 Then
						' After an insert the object is bound to the new row as if it had just
						' been loaded. A second SaveToDB without edits therefore does nothing.
						lObjStatus = SysConst.SysObjStatusConstants.sOS_LOAD
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
					
				Case SysConst.SysObjStatusConstants.sOS_MODIFY
					strSQL = GetUpdateSQL
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.sOS_LOAD
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
					
				' Nothing changed since the load, so success is reported without running any SQL.
				Case SysConst.SysObjStatusConstants.sOS_LOAD
					SaveToDB = True
				' Covers sOS_NEW and any other state. A newly built object must first be put into
				' sOS_COPY, by CopyFromDB or by the ObjStatus setter, before it can be saved.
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
	
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		' Uses the same key defaulting as LoadFromDB. The key passed in may differ from the loaded
		' one, yet on success this object is still cleared.
		If lKey < 0 Then lKey = lExpressID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		If G_objService.DB_IsConnect Then
			Dim strSQL As String
			strSQL = "Delete From SvcExpress Where ExpressID= " & CStr(lKey)
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' ClearData below also resets the state to sOS_NEW and the key to -1. The object
				' can then be filled and saved as a new record only after it is moved to sOS_COPY.
				lObjStatus = SysConst.SysObjStatusConstants.sOS_NEW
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
		
		Call ClearData()
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	' Load singal data from DB table to object.
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim rs As ADODB.Recordset
		On Error GoTo L0
		' The key is concatenated as an integer, so the query always matches at most the row with
		' that ExpressID.
		rs = G_objService.DB_ExecSelectSQL("Select * From SvcExpress Where ExpressID = " & CStr(lKey), False)
		
		' An empty recordset means no row has this key. The caller turns the False result into a
		' cleared object.
		If rs.EOF Then
			LoadDataFromDB = False
			rs.Close()
			Exit Function
		End If
		LoadDataFromDB = True
		' Numbers pass through SB_MyVal before conversion, text through SB_MyTrim, and dates
		' through DB_MyDate. Each column is read by name, so a renamed column raises an error that
		' lands in L0.
		lExpressType = CInt(G_objService.SB_MyVal(rs.Fields("ExpressType").Value))
		lStatusExpress = CInt(G_objService.SB_MyVal(rs.Fields("StatusExpress").Value))
		strExpressCode = G_objService.SB_MyTrim(rs.Fields("ExpressCode").Value)
		strExpressCorpNo = G_objService.SB_MyTrim(rs.Fields("ExpressCorpNo").Value)
		dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
		lPayType = CInt(G_objService.SB_MyVal(rs.Fields("PayType").Value))
		cFeeAmount = CDec(G_objService.SB_MyVal(rs.Fields("FeeAmount").Value))
		strCustomerNo = G_objService.SB_MyTrim(rs.Fields("CustomerNo").Value)
		strCustomerName = G_objService.SB_MyTrim(rs.Fields("CustomerName").Value)
		strContactor = G_objService.SB_MyTrim(rs.Fields("Contactor").Value)
		strTel = G_objService.SB_MyTrim(rs.Fields("Tel").Value)
		strFax = G_objService.SB_MyTrim(rs.Fields("Fax").Value)
		strAddress = G_objService.SB_MyTrim(rs.Fields("Address").Value)
		strCity = G_objService.SB_MyTrim(rs.Fields("City").Value)
		strDescription = G_objService.SB_MyTrim(rs.Fields("Description").Value)
		strExpressNote = G_objService.SB_MyTrim(rs.Fields("ExpressNote").Value)
		lOverFlag = CInt(G_objService.SB_MyVal(rs.Fields("OverFlag").Value))
		strOverPersonNo = G_objService.SB_MyTrim(rs.Fields("OverPersonNo").Value)
		dtOverDate = G_objService.DB_MyDate(rs.Fields("OverDate").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rs.Fields("DepartmentNo").Value)
		strSectionNo = G_objService.SB_MyTrim(rs.Fields("SectionNo").Value)
		strExpressNo = G_objService.SB_MyTrim(rs.Fields("ExpressNo").Value)
		
		rs.Close()
		Exit Function
L0: 
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
		If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
	End Function
	
	' Get update SQL string.
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		' Writes all 23 data columns from the current fields, not only the changed ones, so a
		' concurrent edit to any column of the same row is overwritten. Text values are passed
		' through SB_FormatSQLString before they are quoted.
		strSQL = "Update SvcExpress Set "
		strSQL = strSQL & "ExpressType=" & CStr(lExpressType) & ","
		strSQL = strSQL & "StatusExpress=" & CStr(lStatusExpress) & ","
		strSQL = strSQL & "ExpressCode='" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
		strSQL = strSQL & "ExpressCorpNo='" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
		' Dates are written as quoted text with a four-digit year and a 24-hour clock. The cleared
		' default therefore goes out as '1900-01-01 00:00:00'.
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "PayType=" & CStr(lPayType) & ","
		' The decimal is inserted unquoted, in the form CStr produces. For example, a fee of 12.50
		' is written as FeeAmount=12.50.
		strSQL = strSQL & "FeeAmount=" & CStr(cFeeAmount) & ","
		strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL = strSQL & "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
		strSQL = strSQL & "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
		strSQL = strSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
		strSQL = strSQL & "Fax='" & G_objService.SB_FormatSQLString(strFax) & "',"
		strSQL = strSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
		strSQL = strSQL & "City='" & G_objService.SB_FormatSQLString(strCity) & "',"
		strSQL = strSQL & "Description='" & G_objService.SB_FormatSQLString(strDescription) & "',"
		strSQL = strSQL & "ExpressNote='" & G_objService.SB_FormatSQLString(strExpressNote) & "',"
		strSQL = strSQL & "OverFlag=" & CStr(lOverFlag) & ","
		strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
		strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strSQL = strSQL & "ExpressNo='" & G_objService.SB_FormatSQLString(strExpressNo) & "'"
		' Scoped by lExpressID, which SaveToDB only uses in the sOS_MODIFY state, after a load has
		' set a real key.
		strSQL = strSQL & " Where ExpressID=" & CStr(lExpressID)
		GetUpdateSQL = strSQL
	End Function
	
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		' ExpressID is left out, so the database assigns it and DB_GetInsertID reports it back.
		' The column list must stay in the same order as the values that follow.
		strSQL = "Insert Into SvcExpress ("
		strSQL = strSQL & "ExpressType,"
		strSQL = strSQL & "StatusExpress,"
		strSQL = strSQL & "ExpressCode,"
		strSQL = strSQL & "ExpressCorpNo,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "PayType,"
		strSQL = strSQL & "FeeAmount,"
		strSQL = strSQL & "CustomerNo,"
		strSQL = strSQL & "CustomerName,"
		strSQL = strSQL & "Contactor,"
		strSQL = strSQL & "Tel,"
		strSQL = strSQL & "Fax,"
		strSQL = strSQL & "Address,"
		strSQL = strSQL & "City,"
		strSQL = strSQL & "Description,"
		strSQL = strSQL & "ExpressNote,"
		strSQL = strSQL & "OverFlag,"
		strSQL = strSQL & "OverPersonNo,"
		strSQL = strSQL & "OverDate,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "SectionNo,"
		strSQL = strSQL & "ExpressNo"
		strSQL = strSQL & ") Values("
		' The values follow the column list one for one: integers and the fee unquoted, text and
		' dates in single quotes. Adding a column means editing both halves and GetUpdateSQL.
		strSQL = strSQL & CStr(lExpressType) & ","
		strSQL = strSQL & CStr(lStatusExpress) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & CStr(lPayType) & ","
		strSQL = strSQL & CStr(cFeeAmount) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCity) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDescription) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressNote) & "',"
		strSQL = strSQL & CStr(lOverFlag) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressNo) & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	
	''' <summary>
	''' Resets every field to its empty value and unbinds the object from any row. It is used by the
	''' constructor, by a failed load and after a delete. The bCopy argument does not change what it
	''' does.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysConst.SysObjStatusConstants.sOS_NEW
		
		lExpressID = -1
		lExpressType = 0
		lStatusExpress = 0
		strExpressCode = ""
		strExpressCorpNo = ""
		' The fixed 1900-01-01 value stands in for a blank date, so unset dates are still written
		' as real dates by the SQL builders.
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		lPayType = 0
		cFeeAmount = CDec(0)
		strCustomerNo = ""
		strCustomerName = ""
		strContactor = ""
		strTel = ""
		strFax = ""
		strAddress = ""
		strCity = ""
		strDescription = ""
		strExpressNote = ""
		lOverFlag = 0
		strOverPersonNo = ""
		dtOverDate = CDate("1900-01-01")
		strDepartmentNo = ""
		strSectionNo = ""
		strExpressNo = ""
	End Sub
	
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub
	
	' Change object status
	Private Sub ChangeObjStatus()
		' Only the transition from sOS_LOAD to sOS_MODIFY exists here. New, already-modified and
		' deleted states stay as they are, which keeps a pending insert (sOS_COPY) unaffected as
		' well.
		Select Case lObjStatus
			Case SysConst.SysObjStatusConstants.sOS_NEW
			Case SysConst.SysObjStatusConstants.sOS_MODIFY
			Case SysConst.SysObjStatusConstants.sOS_LOAD
				lObjStatus = SysConst.SysObjStatusConstants.sOS_MODIFY
			Case SysConst.SysObjStatusConstants.sOS_DELETE
		End Select
	End Sub
	
	' Set the code of the object.
	Private Sub SetFlowNo()
		' A code the caller already set is kept. A new number is drawn only when the field is
		' empty, so re-saving a copy with its own code does not consume a sequence value.
		If strExpressCode = "" Then
			Dim strFlowNo As String
			strFlowNo = G_objService.FL_GenerateFlowNo(3000, "")
			' If the generator returns an empty string the code stays empty and the insert still
			' runs with a blank ExpressCode.
			If Not strFlowNo = "" Then
				strExpressCode = strFlowNo
			End If
		End If
	End Sub
	
End Class
