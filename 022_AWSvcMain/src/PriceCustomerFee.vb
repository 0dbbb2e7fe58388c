Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex

''' <summary>
''' Holds one row of the PriCustomerFee table in fields and moves it to and from the database
''' through the connected service stored by SetService, which must succeed before LoadFromDB,
''' CopyFromDB, SaveToDB or Delete can do any work. Its state runs through lObjStatus: ClearData
''' sets SysObjNewRecord, a successful load or save sets SysObjOK, and any property setter that
''' really changes a value turns SysObjOK into SysObjNeedSave. SaveToDB reads that state to choose
''' between an INSERT, an UPDATE or doing nothing. Failures return False and add their text to
''' strErrorMsg, which callers read through ErrorMessage.
''' </summary>
Public Class PriceCustomerFee
	Inherits CalvoBex.SysBaseCargo
	'----------------------------
	'Declare
	'----------------------------
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Messages are only ever appended, and nothing in this class empties it, so text from earlier
	''' failed calls stays in front of newer text.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' Stays -1 until a load or an insert succeeds; LoadFromDB, CopyFromDB and Delete treat any
	''' negative key as no row.
	''' </summary>
	Private lPriCustomerFeeID As Integer
	Private lPriCustomerID As Integer
	Private strFeeObjectNo As String
	Private strFeeTypeNo As String
	Private cUnit As Decimal
	Private cUnitPrice As Decimal
	Private cFeeAmount As Decimal
	Private lCreditDebitType As Integer
	Private lCurrencyType As Integer
	Private lAccountType As Integer
	Private strFeeNote As String
	Private lFeePayType As Integer
	Private cPrintAmount As Decimal
	''' <summary>
	''' Both dates start at 1900-01-01 from ClearData, so a never-set MakingDate is written to the
	''' database as that date.
	''' </summary>
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private dtLatestDate As Date
	Private strLatestPersonNo As String
	Private strClassNo As String
	Private strDepartmentNo As String
	Private lDistributeType As Integer
	''' <summary>
	''' ClearData starts this at 1000, not 0, so new entries carry that amount unless a caller sets
	''' it.
	''' </summary>
	Private cTaxAmount As Decimal
	Private lUnitType As Integer
	
	'----------------------------
	'初始化
	'----------------------------
	Private Sub Class_Initialize_Renamed()
		' Goes through ClearData, so a new object has ID -1 and status SysObjNewRecord.
		SetDefaultNew()
	End Sub

	Public Sub New()
		Class_Initialize_Renamed()
	End Sub
	
	'--------------------------------
	'功能：设置服务（数据库连接）
	'过程：SetService
	'入口：objSvc 数据库连接
	'--------------------------------
	Public Function SetService(ByRef objSvc As SysServer) As Boolean
		
		' On a disconnected server the earlier G_objService is kept and False is returned, so a
		' caller that ignores the result keeps using the old connection.
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
		
	End Function
	
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			' Setting the status here skips ChangeObjStatus, so a caller can force any state, for
			' example SysObjNeedSave to make SaveToDB run an UPDATE on unchanged data.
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
	''' Read-only because only LoadFromDB and the insert branch of SaveToDB may assign the key.
	''' </summary>
	Public ReadOnly Property PriCustomerFeeID() As Integer
		Get
			PriCustomerFeeID = lPriCustomerFeeID
		End Get
	End Property
	
	Public Property PriCustomerID() As Integer
		Get
			PriCustomerID = lPriCustomerID
		End Get
		Set(ByVal Value As Integer)
			' Every setter follows this pattern: the status only changes when the value really
			' differs, so setting PriCustomerID to 5 when it is already 5 leaves a SysObjOK object
			' clean.
			If lPriCustomerID <> Value Then
				lPriCustomerID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property FeeObjectNo() As String
		Get
			FeeObjectNo = strFeeObjectNo
		End Get
		Set(ByVal Value As String)
			' VB string comparison treats Nothing as equal to "", so assigning Nothing to an empty
			' field does not mark the object for saving.
			If strFeeObjectNo <> Value Then
				strFeeObjectNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property FeeTypeNo() As String
		Get
			FeeTypeNo = strFeeTypeNo
		End Get
		Set(ByVal Value As String)
			If strFeeTypeNo <> Value Then
				strFeeTypeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Unit() As Decimal
		Get
			Unit = cUnit
		End Get
		Set(ByVal Value As Decimal)
			If cUnit <> Value Then
				cUnit = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property UnitPrice() As Decimal
		Get
			UnitPrice = cUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			If cUnitPrice <> Value Then
				cUnitPrice = Value
				ChangeObjStatus()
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
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CreditDebitType() As Integer
		Get
			CreditDebitType = lCreditDebitType
		End Get
		Set(ByVal Value As Integer)
			If lCreditDebitType <> Value Then
				lCreditDebitType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CurrencyType() As Integer
		Get
			CurrencyType = lCurrencyType
		End Get
		Set(ByVal Value As Integer)
			If lCurrencyType <> Value Then
				lCurrencyType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property AccountType() As Integer
		Get
			AccountType = lAccountType
		End Get
		Set(ByVal Value As Integer)
			If lAccountType <> Value Then
				lAccountType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property FeeNote() As String
		Get
			FeeNote = strFeeNote
		End Get
		Set(ByVal Value As String)
			If strFeeNote <> Value Then
				strFeeNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property FeePayType() As Integer
		Get
			FeePayType = lFeePayType
		End Get
		Set(ByVal Value As Integer)
			If lFeePayType <> Value Then
				lFeePayType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PrintAmount() As Decimal
		Get
			PrintAmount = cPrintAmount
		End Get
		Set(ByVal Value As Decimal)
			If cPrintAmount <> Value Then
				cPrintAmount = Value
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
	
	Public Property LatestDate() As Date
		Get
			LatestDate = dtLatestDate
		End Get
		Set(ByVal Value As Date)
			' A changed LatestDate marks the object for saving, but both SQL builders write
			' SB_GetTimeNow for this column, so the value set here is replaced on the next load.
			If dtLatestDate <> Value Then
				dtLatestDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property LatestPersonNo() As String
		Get
			LatestPersonNo = strLatestPersonNo
		End Get
		Set(ByVal Value As String)
			' Likewise the SQL builders write G_objService.LG_GetParaStr(101) for this column
			' rather than this field.
			If strLatestPersonNo <> Value Then
				strLatestPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ClassNo() As String
		Get
			ClassNo = strClassNo
		End Get
		Set(ByVal Value As String)
			If strClassNo <> Value Then
				strClassNo = Value
				ChangeObjStatus()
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
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DistributeType() As Integer
		Get
			DistributeType = lDistributeType
		End Get
		Set(ByVal Value As Integer)
			If lDistributeType <> Value Then
				lDistributeType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property TaxAmount() As Decimal
		Get
			TaxAmount = cTaxAmount
		End Get
		Set(ByVal Value As Decimal)
			If cTaxAmount <> Value Then
				cTaxAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property UnitType() As Integer
		Get
			UnitType = lUnitType
		End Get
		Set(ByVal Value As Integer)
			If lUnitType <> Value Then
				lUnitType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	'----------------------------------
	'功能：从数据库中读数据
	'过程：LoadFromDB
	'入口：lKey 主关键值
	'----------------------------------
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		On Error GoTo ErrorHandler
		
		' With no argument the current key is used; a fresh object with key -1 then returns False
		' without touching its fields or the message.
		If lKey < 0 Then
			lKey = lPriCustomerFeeID
		End If
		If lKey < 0 Then
			LoadFromDB = False
			Exit Function
		End If
		
		LoadFromDB = False
		' Every failure below ends in ClearData, so a failed load leaves a blank SysObjNewRecord
		' object rather than half-read data.
		If G_objService.DB_IsConnect = True Then
			' LoadDataFromDB returns False for a missing row without adding a message, so a
			' not-found key gives only whatever ErrorToString adds.
			If LoadDataFromDB(lKey) Then
				' The key is stored only after the row was read, so the fields and the ID always
				' describe the same row.
				lPriCustomerFeeID = lKey
				LoadFromDB = True
			Else
				GoTo ErrorHandler
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
		
		' Loaded data counts as saved, so SaveToDB does nothing until a setter changes a value.
		lObjStatus = SysConst.SysObjStatusConstants.SysObjOK
		Exit Function
		
ErrorHandler: 
		ClearData()
		' Appends the current runtime error text to any message set before the jump.
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
		
	End Function
	
	'----------------------------------
	'功能：复制
	'过程：CopyFromDB
	'入口：lKey 主关键值
	'----------------------------------
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		If lKey < 0 Then
			lKey = lPriCustomerFeeID
		End If
		
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lPriCustomerFeeID And lObjStatus = SysConst.SysObjStatusConstants.SysObjOK Then 
			lObjStatus = SysConst.SysObjStatusConstants.SysObjNewRecord
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) Then 
			lObjStatus = SysConst.SysObjStatusConstants.SysObjNewRecord
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
		
	End Function
	
	'----------------------------------
	'功能：保存数据到数据库
	'过程：SaveToDB
	'----------------------------------
	Public Function SaveToDB() As Boolean
		Dim strSQL As String
		
		On Error GoTo ErrorHandler
		
		SaveToDB = False
		If G_objService.DB_IsConnect = True Then
			' Any other status, such as SysObjDelete, falls to Case Else and fails with a status
			' error.
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.SysObjNewRecord
					'------------------------------------------
					'插入
					'------------------------------------------
					strSQL = GetInsertSQL()
					' DB_GetInsertID runs the INSERT and returns the new key; a value of 0 or less
					' counts as failure, and that value stays in lPriCustomerFeeID.
					lPriCustomerFeeID = G_objService.DB_GetInsertID(strSQL, False)
					If lPriCustomerFeeID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.SysObjOK
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo ErrorHandler
					End If
				Case SysConst.SysObjStatusConstants.SysObjNeedSave
					'------------------------------------------
					'更新
					'------------------------------------------
					strSQL = GetUpdateSQL()
					' The UPDATE targets lPriCustomerFeeID, so it only hits a row when the object
					' was loaded or inserted first.
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.SysObjOK
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo ErrorHandler
					End If
				' Nothing changed since the last load or save, so success is reported without
				' touching the database.
				Case SysConst.SysObjStatusConstants.SysObjOK
					SaveToDB = True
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
	
	
	'-------------------------------------
	'功能：删除数据
	'过程：Delete
	'入口：lKey 主关键值
	'-------------------------------------
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim strSQL As String
		
		On Error GoTo ErrorHandler
		
		' The key may name a different row from the one loaded; either way this object is cleared
		' after a successful delete.
		If lKey < 0 Then
			lKey = lPriCustomerFeeID
		End If
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		
		If G_objService.DB_IsConnect = True Then
			strSQL = "Delete PriCustomerFee Where PriCustomerFeeID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' Setting SysObjNewRecord here is repeated by ClearData below, so afterwards a
				' SaveToDB would insert rather than update.
				lObjStatus = SysConst.SysObjStatusConstants.SysObjNewRecord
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
		
		
		' Reached only after a successful delete; on failure the fields are kept so the caller can
		' retry or inspect them.
		ClearData()
		Exit Function
		
ErrorHandler: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
		
		
	End Function
	
	'----------------------------------
	'功能：从数据库中读数据
	'过程：LoadDataFromDB
	'入口：lKey 主关键值
	'----------------------------------
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim rsTmp As ADODB.Recordset
		
		On Error GoTo ErrorHandler
		
		' The key is an Integer, so it is concatenated as digits only.
		rsTmp = G_objService.DB_ExecSelectSQL("Select * From PriCustomerFee Where PriCustomerFeeID = " & lKey, False)
		
		' No matching row: returns False with no message and leaves every field as it was.
		If rsTmp.EOF Then
			LoadDataFromDB = False
			rsTmp.Close()
			Exit Function
		End If
		
		' True is set before the reads; if any field read raises an error, the handler turns the
		' result back to False, and LoadFromDB then clears the partly filled fields.
		LoadDataFromDB = True
		' Numbers pass through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate, all
		' service helpers; a column added to the table needs a line here as well as in both SQL
		' builders and ClearData.
		lPriCustomerID = G_objService.SB_MyVal(rsTmp.Fields("PriCustomerID").Value)
		strFeeObjectNo = G_objService.SB_MyTrim(rsTmp.Fields("FeeObjectNo").Value)
		strFeeTypeNo = G_objService.SB_MyTrim(rsTmp.Fields("FeeTypeNo").Value)
		cUnit = G_objService.SB_MyVal(rsTmp.Fields("Unit").Value)
		cUnitPrice = G_objService.SB_MyVal(rsTmp.Fields("UnitPrice").Value)
		cFeeAmount = G_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value)
		lCreditDebitType = G_objService.SB_MyVal(rsTmp.Fields("CreditDebitType").Value)
		lCurrencyType = G_objService.SB_MyVal(rsTmp.Fields("CurrencyType").Value)
		lAccountType = G_objService.SB_MyVal(rsTmp.Fields("AccountType").Value)
		strFeeNote = G_objService.SB_MyTrim(rsTmp.Fields("FeeNote").Value)
		lFeePayType = G_objService.SB_MyVal(rsTmp.Fields("FeePayType").Value)
		cPrintAmount = G_objService.SB_MyVal(rsTmp.Fields("PrintAmount").Value)
		dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
		dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)
		strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)
		strClassNo = G_objService.SB_MyTrim(rsTmp.Fields("ClassNo").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
		lDistributeType = G_objService.SB_MyVal(rsTmp.Fields("DistributeType").Value)
		cTaxAmount = G_objService.SB_MyVal(rsTmp.Fields("TaxAmount").Value)
		lUnitType = G_objService.SB_MyVal(rsTmp.Fields("UnitType").Value)
		rsTmp.Close()
		
		Exit Function
		
ErrorHandler: 
		strErrorMsg = strErrorMsg & ErrorToString()
		If Not rsTmp Is Nothing Then
			If rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
		End If
		LoadDataFromDB = False
		
	End Function
	
	'----------------------------------
	'功能：生成更新用的SQL串
	'过程：GetUpdateSQL
	'返回：更新的SQL串
	'----------------------------------
	Private Function GetUpdateSQL() As String
		Dim strUpdate As String
		
		
		' Text values go through SB_FormatSQLString and are quoted, numbers are concatenated as
		' they stand, and the stored making date is formatted as yyyy-MM-dd HH:mm:ss.
		strUpdate = "Update PriCustomerFee Set "
		strUpdate = strUpdate & "PriCustomerID=" & lPriCustomerID & ","
		strUpdate = strUpdate & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
		strUpdate = strUpdate & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
		strUpdate = strUpdate & "Unit=" & cUnit & ","
		strUpdate = strUpdate & "UnitPrice=" & cUnitPrice & ","
		strUpdate = strUpdate & "FeeAmount=" & cFeeAmount & ","
		strUpdate = strUpdate & "CreditDebitType=" & lCreditDebitType & ","
		strUpdate = strUpdate & "CurrencyType=" & lCurrencyType & ","
		strUpdate = strUpdate & "AccountType=" & lAccountType & ","
		strUpdate = strUpdate & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
		strUpdate = strUpdate & "FeePayType=" & lFeePayType & ","
		strUpdate = strUpdate & "PrintAmount=" & cPrintAmount & ","
		strUpdate = strUpdate & "MakingDate='" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strUpdate = strUpdate & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		' The change time and person come from the service, not from dtLatestDate or
		' strLatestPersonNo, so every save stamps the current values.
		strUpdate = strUpdate & "LatestDate='" & G_objService.SB_GetTimeNow & "',"
		strUpdate = strUpdate & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"
		strUpdate = strUpdate & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
		strUpdate = strUpdate & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strUpdate = strUpdate & "DistributeType=" & lDistributeType & ","
		strUpdate = strUpdate & "TaxAmount=" & cTaxAmount & ","
		strUpdate = strUpdate & "UnitType=" & lUnitType & ""
		' The key itself is never in the SET list, so an update cannot move the row to another ID.
		strUpdate = strUpdate & " Where PriCustomerFeeID=" & lPriCustomerFeeID
		GetUpdateSQL = strUpdate
		
	End Function
	
	'----------------------------------
	'功能：生成插入用的SQL串
	'过程：GetInsertSQL
	'返回：插入的SQL串
	'----------------------------------
	Private Function GetInsertSQL() As String
		Dim strInsert As String
		
		' PriCustomerFeeID is left out because the database assigns it and DB_GetInsertID reads it
		' back; the 21 column names must stay in the same order as the 21 values below.
		strInsert = "Insert Into PriCustomerFee ("
		strInsert = strInsert & "PriCustomerID,"
		strInsert = strInsert & "FeeObjectNo,"
		strInsert = strInsert & "FeeTypeNo,"
		strInsert = strInsert & "Unit,"
		strInsert = strInsert & "UnitPrice,"
		strInsert = strInsert & "FeeAmount,"
		strInsert = strInsert & "CreditDebitType,"
		strInsert = strInsert & "CurrencyType,"
		strInsert = strInsert & "AccountType,"
		strInsert = strInsert & "FeeNote,"
		strInsert = strInsert & "FeePayType,"
		strInsert = strInsert & "PrintAmount,"
		strInsert = strInsert & "MakingDate,"
		strInsert = strInsert & "MakingPersonNo,"
		strInsert = strInsert & "LatestDate,"
		strInsert = strInsert & "LatestPersonNo,"
		strInsert = strInsert & "ClassNo,"
		strInsert = strInsert & "DepartmentNo,"
		strInsert = strInsert & "DistributeType,"
		strInsert = strInsert & "TaxAmount,"
		strInsert = strInsert & "UnitType"
		strInsert = strInsert & ") " & "Values("
		strInsert = strInsert & lPriCustomerID & ","
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
		strInsert = strInsert & cUnit & ","
		strInsert = strInsert & cUnitPrice & ","
		strInsert = strInsert & cFeeAmount & ","
		strInsert = strInsert & lCreditDebitType & ","
		strInsert = strInsert & lCurrencyType & ","
		strInsert = strInsert & lAccountType & ","
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
		strInsert = strInsert & lFeePayType & ","
		strInsert = strInsert & cPrintAmount & ","
		' MakingDate is written from the field, so a copy made by CopyFromDB keeps the source
		' row's making date while LatestDate gets the current time.
		strInsert = strInsert & "'" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strInsert = strInsert & "'" & G_objService.SB_GetTimeNow & "',"
		strInsert = strInsert & "'" & G_objService.LG_GetParaStr(101) & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strInsert = strInsert & lDistributeType & ","
		strInsert = strInsert & cTaxAmount & ","
		strInsert = strInsert & lUnitType & ""
		strInsert = strInsert & ")"
		
		GetInsertSQL = strInsert
		
	End Function
	
	
	'--------------------------------
	'功能：数据清零
	'过程：ClearData
	'--------------------------------
	Public Sub ClearData()
		
		' Public so a caller can reset the object for a new entry; strErrorMsg and G_objService
		' are left as they are.
		lObjStatus = SysConst.SysObjStatusConstants.SysObjNewRecord
		
		
		' -1 in both keys is the no-row marker tested by LoadFromDB, CopyFromDB and Delete.
		lPriCustomerFeeID = -1
		lPriCustomerID = -1
		strFeeObjectNo = ""
		strFeeTypeNo = ""
		cUnit = 0
		cUnitPrice = 0
		cFeeAmount = 0
		lCreditDebitType = 0
		lCurrencyType = 0
		lAccountType = 0
		strFeeNote = ""
		lFeePayType = 0
		cPrintAmount = 0
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		dtLatestDate = CDate("1900-01-01")
		strLatestPersonNo = ""
		strClassNo = ""
		strDepartmentNo = ""
		' DistributeType starts at 1 and TaxAmount at 1000; all other numbers start at 0 and text
		' at "".
		lDistributeType = 1
		cTaxAmount = 1000
		lUnitType = 0
		
		
	End Sub
	
	'--------------------------------
	'功能：设置初始值
	'过程：SetDefaultNew
	'--------------------------------
	Private Sub SetDefaultNew()
		
		' New objects get exactly the same state as a cleared one.
		ClearData() 
		
	End Sub
	
	'---------------------------------------
	' 功能:改变对象的状态
	' 过程:ChangeObjStatus
	'---------------------------------------
	Private Sub ChangeObjStatus()
		
		' Only SysObjOK moves to SysObjNeedSave; a SysObjNewRecord object stays new so edits
		' before its first save still lead to an INSERT, and the other states are left unchanged.
		Select Case lObjStatus
			Case SysConst.SysObjStatusConstants.SysObjNewRecord
				
			Case SysConst.SysObjStatusConstants.SysObjNeedSave
				
			Case SysConst.SysObjStatusConstants.SysObjOK
				lObjStatus = SysConst.SysObjStatusConstants.SysObjNeedSave
				
			Case SysConst.SysObjStatusConstants.SysObjDelete
				
		End Select
		
	End Sub
End Class
