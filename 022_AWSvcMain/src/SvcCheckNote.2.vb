' Keeps one row of the SvcCheckNote table in memory and moves it to and from the database through
' the shared G_objService connection, which SetService must supply before any database call.
' Property setters mark a loaded object as changed, and lObjStatus decides what SaveToDB does:
' INIT inserts, CHANGED updates, LOADED writes nothing. LoadFromDB and CopyFromDB fill the fields
' from a stored row, Delete removes one, and ClearData resets every field to an empty value with
' id -1. Failures return False and append text to ErrorMessage. MakeAddAccount attaches SvcAccount
' rows that have no note to a stored note.
Option Strict Off
Option Explicit On
Imports System.xml
Imports System.xml.XPath
Imports ADODB

Public Class SvcCheckNote
	Inherits CalvoBex.SysBaseCargo
	
	''' <summary>
	''' Life-cycle state that drives SaveToDB: INIT means no stored row yet, LOADED means the fields
	''' match the row, CHANGED means a setter altered a loaded row.
	''' </summary>
	Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	
	''' <summary>
	''' Messages are appended, never reset here, so after several failures ErrorMessage holds every
	''' message since the object was created.
	''' </summary>
	Dim strErrorMsg As String
	
	''' <summary>
	''' Key of the stored row; ClearData and CopyFromDB set it to -1, and LoadFromDB and Delete
	''' treat any negative value as having no row.
	''' </summary>
	Dim lCheckNoteID As Integer
	Dim strCheckNoteFlowCode As String
	Dim strCheckNoteCode As String
	Dim lCheckNoteType As Integer
	Dim strDepartmentNo As String
	Dim strSectionNo As String
	Dim dtMakingDate As Date
	Dim strMakingPersonNo As String
	Dim strCheckObjectNo As String
	Dim strCheckContactNo As String
	Dim strCheckContactTel As String
	Dim strCheckContactEmail As String
	Dim lCheckStatus As Integer
	Dim strCheckNote As String
	Dim lCheckOverFlag As Integer
	Dim dtCheckOverDate As Date
	Dim strCheckOverPersonNo As String
	Dim lChkCurrType As Integer
	Dim cChkExchRate As Decimal
	Dim lChkCdtDbtType As Integer
	Dim cChkTotalAmount As Decimal
	Dim cChkTotalDebitRMB As Decimal
	Dim cChkTotalCreditRMB As Decimal
	Dim lAirSeaType As Integer
	Dim lImExType As Integer
	
	''' <summary>
	''' The constructor runs ClearData, so a new object starts in INIT with id -1 and has no
	''' database connection until SetService is called.
	''' </summary>
	Public Sub New()
		MyBase.New()
		
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' Stores the service only when it reports a live connection; on False any service set earlier
	''' stays in place.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
		
	End Function
	
	''' <summary>
	''' A caller can force any state here, for example LOADED to make SaveToDB skip writing, because
	''' unlike the other setters this one never calls ChangeObjStatus.
	''' </summary>
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			
			ObjStatus = lObjStatus
			
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			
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
	
	Public Property CheckNoteID() As Integer
		Get
			
			CheckNoteID = lCheckNoteID
			
		End Get
		Set(ByVal Value As Integer)
			
			' Unlike the other setters this one never calls ChangeObjStatus, so setting the id and
			' then calling LoadFromDB() with no argument loads that row.
			lCheckNoteID = Value
			
		End Set
	End Property
	
	Public Property CheckNoteFlowCode() As String
		Get
			
			CheckNoteFlowCode = strCheckNoteFlowCode
			
		End Get
		Set(ByVal Value As String)
			
			' Each setter below calls ChangeObjStatus only when the value really differs, so
			' writing back the same value leaves a LOADED object LOADED and SaveToDB sends no
			' update.
			If strCheckNoteFlowCode <> Value Then
				
				strCheckNoteFlowCode = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckNoteCode() As String
		Get
			
			CheckNoteCode = strCheckNoteCode
			
		End Get
		Set(ByVal Value As String)
			
			If strCheckNoteCode <> Value Then
				
				strCheckNoteCode = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckNoteType() As Integer
		Get
			
			CheckNoteType = lCheckNoteType
			
		End Get
		Set(ByVal Value As Integer)
			
			If lCheckNoteType <> Value Then
				
				lCheckNoteType = Value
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
	
	Public Property SectionNo() As String
		Get
			
			SectionNo = strSectionNo
			
		End Get
		Set(ByVal Value As String)
			
			If strSectionNo <> Value Then
				
				strSectionNo = Value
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
	
	Public Property CheckObjectNo() As String
		Get
			
			CheckObjectNo = strCheckObjectNo
			
		End Get
		Set(ByVal Value As String)
			
			If strCheckObjectNo <> Value Then
				
				strCheckObjectNo = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckContactNo() As String
		Get
			
			CheckContactNo = strCheckContactNo
			
		End Get
		Set(ByVal Value As String)
			
			If strCheckContactNo <> Value Then
				
				strCheckContactNo = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckContactTel() As String
		Get
			
			CheckContactTel = strCheckContactTel
			
		End Get
		Set(ByVal Value As String)
			
			If strCheckContactTel <> Value Then
				
				strCheckContactTel = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckContactEmail() As String
		Get
			
			CheckContactEmail = strCheckContactEmail
			
		End Get
		Set(ByVal Value As String)
			
			If strCheckContactEmail <> Value Then
				
				strCheckContactEmail = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckStatus() As Integer
		Get
			
			CheckStatus = lCheckStatus
			
		End Get
		Set(ByVal Value As Integer)
			
			If lCheckStatus <> Value Then
				
				lCheckStatus = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckNote() As String
		Get
			
			CheckNote = strCheckNote
			
		End Get
		Set(ByVal Value As String)
			
			If strCheckNote <> Value Then
				
				strCheckNote = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckOverFlag() As Integer
		Get
			
			CheckOverFlag = lCheckOverFlag
			
		End Get
		Set(ByVal Value As Integer)
			
			If lCheckOverFlag <> Value Then
				
				lCheckOverFlag = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckOverDate() As Date
		Get
			
			CheckOverDate = dtCheckOverDate
			
		End Get
		Set(ByVal Value As Date)
			
			If dtCheckOverDate <> Value Then
				
				dtCheckOverDate = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property CheckOverPersonNo() As String
		Get
			
			CheckOverPersonNo = strCheckOverPersonNo
			
		End Get
		Set(ByVal Value As String)
			
			If strCheckOverPersonNo <> Value Then
				
				strCheckOverPersonNo = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property ChkCurrType() As Integer
		Get
			
			ChkCurrType = lChkCurrType
			
		End Get
		Set(ByVal Value As Integer)
			
			If lChkCurrType <> Value Then
				
				lChkCurrType = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property ChkExchRate() As Decimal
		Get
			
			ChkExchRate = cChkExchRate
			
		End Get
		Set(ByVal Value As Decimal)
			
			If cChkExchRate <> Value Then
				
				cChkExchRate = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property ChkCdtDbtType() As Integer
		Get
			
			ChkCdtDbtType = lChkCdtDbtType
			
		End Get
		Set(ByVal Value As Integer)
			
			If lChkCdtDbtType <> Value Then
				
				lChkCdtDbtType = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property ChkTotalAmount() As Decimal
		Get
			
			ChkTotalAmount = cChkTotalAmount
			
		End Get
		Set(ByVal Value As Decimal)
			
			If cChkTotalAmount <> Value Then
				
				cChkTotalAmount = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property ChkTotalDebitRMB() As Decimal
		Get
			
			ChkTotalDebitRMB = cChkTotalDebitRMB
			
		End Get
		Set(ByVal Value As Decimal)
			
			If cChkTotalDebitRMB <> Value Then
				
				cChkTotalDebitRMB = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property ChkTotalCreditRMB() As Decimal
		Get
			
			ChkTotalCreditRMB = cChkTotalCreditRMB
			
		End Get
		Set(ByVal Value As Decimal)
			
			If cChkTotalCreditRMB <> Value Then
				
				cChkTotalCreditRMB = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property AirSeaType() As Integer
		Get
			
			AirSeaType = lAirSeaType
			
		End Get
		Set(ByVal Value As Integer)
			
			If lAirSeaType <> Value Then
				
				lAirSeaType = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	Public Property ImExType() As Integer
		Get
			
			ImExType = lImExType
			
		End Get
		Set(ByVal Value As Integer)
			
			If lImExType <> Value Then
				
				lImExType = Value
				ChangeObjStatus()
			End If
			
		End Set
	End Property
	
	
	''' <summary>
	''' Loads the row whose key is lKey, or the current lCheckNoteID when lKey is omitted or
	''' negative. When both are negative it exits before touching anything and returns the default
	''' False with no message. Any failure clears all fields through ClearData, so a failed load
	''' leaves an INIT object with id -1.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		On Error GoTo L1
		
		If lKey < 0 Then
			lKey = lCheckNoteID
		End If
		
		
		If lKey < 0 Then
			Exit Function
		End If
		
		' Set here rather than at the top so that the early exit above leaves the object's fields
		' untouched.
		LoadFromDB = False
		
		If G_objService.DB_IsConnect Then
			
			' LoadDataFromDB assigns the fields directly, not through the properties, so
			' ChangeObjStatus is not triggered and the state can be set to LOADED below.
			If LoadDataFromDB(lKey) = True Then
				
				lCheckNoteID = lKey
				LoadFromDB = True
			Else
				
				GoTo L1
			End If
		Else
			
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
		
		Exit Function
		
L1: 
		' Also resets lObjStatus to INIT and lCheckNoteID to -1, so a later SaveToDB would insert
		' rather than update.
		ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString
		
	End Function
	
	''' <summary>
	''' Duplicates a stored row in memory: the fields stay, the id becomes -1 and the state INIT, so
	''' the next SaveToDB inserts a copy under a new key. A failed load returns False and leaves the
	''' object cleared by LoadFromDB.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		If lKey < 0 Then lKey = lCheckNoteID
		If lKey < 0 Then Return False
		
		' The data already in memory is this row, so only the id and the status are reset. INIT makes the next
		' SaveToDB insert a new row, and the insert replaces lCheckNoteID with the new id.
		If (lKey = lCheckNoteID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED) Then
			lCheckNoteID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_INIT
			Return True
		End If
		
		' When a different key is asked for, or the object is not in LOADED, the row is read first
		' and then marked the same way as above.
		If LoadFromDB(lKey) Then
			lCheckNoteID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_INIT
			Return True
		Else
			Return False
		End If
		
	End Function
	
	''' <summary>
	''' Writes according to lObjStatus and returns True on success, leaving the object LOADED. Any
	''' other state, including LOCKED, is refused with an error message, and so is a missing
	''' connection.
	''' </summary>
	Public Function SaveToDB() As Boolean
		
		On Error GoTo L1
		Dim strSQL As String
		
		If G_objService.DB_IsConnect Then
			
			Select Case lObjStatus
				
				Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_INIT
					strSQL = GetInsertSQL
					' The returned id replaces lCheckNoteID; a value of 0 or below counts as a
					' failed insert, and lCheckNoteID then holds that value.
					lCheckNoteID = G_objService.DB_GetInsertID(strSQL, False)
					If lCheckNoteID > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
						
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
					
				Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_CHANGED
					
					' The UPDATE is keyed on lCheckNoteID, so the object must have come from a
					' load or an insert for the right row to change.
					strSQL = GetUpdateSQL
					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
					
				' Nothing was altered since the load or the last save, so there is nothing to
				' write and the call still succeeds.
				Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
					SaveToDB = True
					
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
		strErrorMsg = strErrorMsg & ErrorToString
		
	End Function
	
	
	''' <summary>
	''' Deletes the row with key lKey, or the current lCheckNoteID when lKey is omitted or negative.
	''' On success ClearData empties this object even when lKey named some other row.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		
		On Error GoTo L1
		Dim strSQL As String
		
		If lKey < 0 Then lKey = lCheckNoteID
		
		If lKey < 0 Then
			
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		
		If G_objService.DB_IsConnect Then
			
			strSQL = "Delete From SvcCheckNote Where CheckNoteID= " & CStr(lKey)
			
			If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
				
				' Set to INIT so that the in-memory data, if saved again, would be inserted as a
				' new row; ClearData below then resets the fields too.
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_INIT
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
		
		ClearData(False)
		
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString
		
	End Function
	
	''' <summary>
	''' Reads one row by key and copies each column into its field, trimming text with SB_MyTrim,
	''' turning numbers with SB_MyVal and dates with DB_MyDate. Returns False when no row matches or
	''' a runtime error occurs, closing the recordset in both cases.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		
		On Error GoTo L0
		
		Dim rsResult As ADODB.Recordset
		
		LoadDataFromDB = False
		
		rsResult = G_objService.DB_ExecSelectSQL("Select * From SvcCheckNote Where CheckNoteID = " & lKey.ToString, False)
		
		' An empty result means the key does not exist; this is not a runtime error, so no text is
		' added to the error message here.
		If rsResult.EOF Then
			LoadDataFromDB = False
			rsResult.Close()
			Exit Function
		End If
		
		LoadDataFromDB = True
		
		
		' Fields are assigned straight to the backing variables so no setter runs and lObjStatus
		' is left for LoadFromDB to set.
		strCheckNoteFlowCode = G_objService.SB_MyTrim(rsResult.Fields("CheckNoteFlowCode").Value)
		
		
		strCheckNoteCode = G_objService.SB_MyTrim(rsResult.Fields("CheckNoteCode").Value)
		
		
		lCheckNoteType = G_objService.SB_MyVal(rsResult.Fields("CheckNoteType").Value)
		
		
		strDepartmentNo = G_objService.SB_MyTrim(rsResult.Fields("DepartmentNo").Value)
		
		
		strSectionNo = G_objService.SB_MyTrim(rsResult.Fields("SectionNo").Value)
		
		
		dtMakingDate = G_objService.DB_MyDate(rsResult.Fields("MakingDate").Value)
		
		
		strMakingPersonNo = G_objService.SB_MyTrim(rsResult.Fields("MakingPersonNo").Value)
		
		
		strCheckObjectNo = G_objService.SB_MyTrim(rsResult.Fields("CheckObjectNo").Value)
		
		
		strCheckContactNo = G_objService.SB_MyTrim(rsResult.Fields("CheckContactNo").Value)
		
		
		strCheckContactTel = G_objService.SB_MyTrim(rsResult.Fields("CheckContactTel").Value)
		
		
		strCheckContactEmail = G_objService.SB_MyTrim(rsResult.Fields("CheckContactEmail").Value)
		
		
		lCheckStatus = G_objService.SB_MyVal(rsResult.Fields("CheckStatus").Value)
		
		
		strCheckNote = G_objService.SB_MyTrim(rsResult.Fields("CheckNote").Value)
		
		
		lCheckOverFlag = G_objService.SB_MyVal(rsResult.Fields("CheckOverFlag").Value)
		
		
		dtCheckOverDate = G_objService.DB_MyDate(rsResult.Fields("CheckOverDate").Value)
		
		
		strCheckOverPersonNo = G_objService.SB_MyTrim(rsResult.Fields("CheckOverPersonNo").Value)
		
		
		lChkCurrType = G_objService.SB_MyVal(rsResult.Fields("ChkCurrType").Value)
		
		
		' SB_MyVal is used for the money and rate columns as well as the integer ones; the result
		' is stored in a Decimal field.
		cChkExchRate = G_objService.SB_MyVal(rsResult.Fields("ChkExchRate").Value)
		
		
		lChkCdtDbtType = G_objService.SB_MyVal(rsResult.Fields("ChkCdtDbtType").Value)
		
		
		cChkTotalAmount = G_objService.SB_MyVal(rsResult.Fields("ChkTotalAmount").Value)
		
		
		cChkTotalDebitRMB = G_objService.SB_MyVal(rsResult.Fields("ChkTotalDebitRMB").Value)
		
		
		cChkTotalCreditRMB = G_objService.SB_MyVal(rsResult.Fields("ChkTotalCreditRMB").Value)
		
		
		lAirSeaType = G_objService.SB_MyVal(rsResult.Fields("AirSeaType").Value)
		
		
		lImExType = G_objService.SB_MyVal(rsResult.Fields("ImExType").Value)
		
		rsResult.Close()
		
		
		Exit Function
		
L0: 
		LoadDataFromDB = False
		' The recordset may be Nothing if the SELECT itself raised the error, so it is checked
		' before being closed.
		If Not rsResult Is Nothing AndAlso rsResult.State = ADODB.ObjectStateEnum.adStateOpen Then rsResult.Close()
		strErrorMsg = strErrorMsg & ErrorToString
		
	End Function
	
	
	''' <summary>
	''' Builds an UPDATE that rewrites all 24 data columns from the fields. Text values go through
	''' SB_FormatSQLString and are quoted, dates are quoted in yyyy-MM-dd HH:mm:ss form, and numbers
	''' are appended unquoted.
	''' </summary>
	Private Function GetUpdateSQL() As String
		
		Dim strUpdate As String
		strUpdate = "Update SvcCheckNote Set "
		
		strUpdate = strUpdate & "CheckNoteFlowCode='" & G_objService.SB_FormatSQLString(strCheckNoteFlowCode) & "',"
		strUpdate = strUpdate & "CheckNoteCode='" & G_objService.SB_FormatSQLString(strCheckNoteCode) & "',"
		strUpdate = strUpdate & "CheckNoteType=" & lCheckNoteType & ","
		strUpdate = strUpdate & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strUpdate = strUpdate & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strUpdate = strUpdate & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strUpdate = strUpdate & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strUpdate = strUpdate & "CheckObjectNo='" & G_objService.SB_FormatSQLString(strCheckObjectNo) & "',"
		strUpdate = strUpdate & "CheckContactNo='" & G_objService.SB_FormatSQLString(strCheckContactNo) & "',"
		strUpdate = strUpdate & "CheckContactTel='" & G_objService.SB_FormatSQLString(strCheckContactTel) & "',"
		strUpdate = strUpdate & "CheckContactEmail='" & G_objService.SB_FormatSQLString(strCheckContactEmail) & "',"
		strUpdate = strUpdate & "CheckStatus=" & lCheckStatus & ","
		strUpdate = strUpdate & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
		strUpdate = strUpdate & "CheckOverFlag=" & lCheckOverFlag & ","
		strUpdate = strUpdate & "CheckOverDate='" & Format(dtCheckOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strUpdate = strUpdate & "CheckOverPersonNo='" & G_objService.SB_FormatSQLString(strCheckOverPersonNo) & "',"
		strUpdate = strUpdate & "ChkCurrType=" & lChkCurrType & ","
		strUpdate = strUpdate & "ChkExchRate=" & cChkExchRate & ","
		strUpdate = strUpdate & "ChkCdtDbtType=" & lChkCdtDbtType & ","
		strUpdate = strUpdate & "ChkTotalAmount=" & cChkTotalAmount & ","
		strUpdate = strUpdate & "ChkTotalDebitRMB=" & cChkTotalDebitRMB & ","
		strUpdate = strUpdate & "ChkTotalCreditRMB=" & cChkTotalCreditRMB & ","
		strUpdate = strUpdate & "AirSeaType=" & lAirSeaType & ","
		' The last column has no trailing comma, so adding a column means putting a comma after
		' this one.
		strUpdate = strUpdate & "ImExType=" & lImExType & ""
		
		strUpdate = strUpdate & " Where CheckNoteID=" & lCheckNoteID
		
		GetUpdateSQL = strUpdate
		
	End Function
	
	''' <summary>
	''' Builds an INSERT with the same 24 columns as GetUpdateSQL, leaving out CheckNoteID, whose
	''' value SaveToDB gets back from DB_GetInsertID. The column list and the value list must stay
	''' in the same order, since values are matched by position.
	''' </summary>
	Private Function GetInsertSQL() As String
		
		Dim strInsert As String
		
		strInsert = "Insert Into SvcCheckNote ("
		
		strInsert = strInsert & "CheckNoteFlowCode,"
		strInsert = strInsert & "CheckNoteCode,"
		strInsert = strInsert & "CheckNoteType,"
		strInsert = strInsert & "DepartmentNo,"
		strInsert = strInsert & "SectionNo,"
		strInsert = strInsert & "MakingDate,"
		strInsert = strInsert & "MakingPersonNo,"
		strInsert = strInsert & "CheckObjectNo,"
		strInsert = strInsert & "CheckContactNo,"
		strInsert = strInsert & "CheckContactTel,"
		strInsert = strInsert & "CheckContactEmail,"
		strInsert = strInsert & "CheckStatus,"
		strInsert = strInsert & "CheckNote,"
		strInsert = strInsert & "CheckOverFlag,"
		strInsert = strInsert & "CheckOverDate,"
		strInsert = strInsert & "CheckOverPersonNo,"
		strInsert = strInsert & "ChkCurrType,"
		strInsert = strInsert & "ChkExchRate,"
		strInsert = strInsert & "ChkCdtDbtType,"
		strInsert = strInsert & "ChkTotalAmount,"
		strInsert = strInsert & "ChkTotalDebitRMB,"
		strInsert = strInsert & "ChkTotalCreditRMB,"
		strInsert = strInsert & "AirSeaType,"
		strInsert = strInsert & "ImExType"
		strInsert = strInsert & ") Values("
		
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCheckNoteFlowCode) & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCheckNoteCode) & "',"
		strInsert = strInsert & "" & lCheckNoteType & ","
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strInsert = strInsert & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCheckObjectNo) & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCheckContactNo) & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCheckContactTel) & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCheckContactEmail) & "',"
		strInsert = strInsert & "" & lCheckStatus & ","
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
		strInsert = strInsert & "" & lCheckOverFlag & ","
		strInsert = strInsert & "'" & Format(dtCheckOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCheckOverPersonNo) & "',"
		strInsert = strInsert & "" & lChkCurrType & ","
		strInsert = strInsert & "" & cChkExchRate & ","
		strInsert = strInsert & "" & lChkCdtDbtType & ","
		strInsert = strInsert & "" & cChkTotalAmount & ","
		strInsert = strInsert & "" & cChkTotalDebitRMB & ","
		strInsert = strInsert & "" & cChkTotalCreditRMB & ","
		strInsert = strInsert & "" & lAirSeaType & ","
		strInsert = strInsert & "" & lImExType & ""
		strInsert = strInsert & ")"
		
		GetInsertSQL = strInsert
		
	End Function
	
	''' <summary>
	''' Resets every field to its empty value: text to "", numbers to 0, dates to 1900-01-01, the id
	''' to -1 and the state to INIT. The bCopy argument is not read, so both forms of the call
	''' behave the same.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_INIT
		
		lCheckNoteID = -1
		strCheckNoteFlowCode = ""
		strCheckNoteCode = ""
		lCheckNoteType = 0
		strDepartmentNo = ""
		strSectionNo = ""
		' 1900-01-01 is the value the object uses for an unset date, and SaveToDB writes it out as
		' 1900-01-01 00:00:00.
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		strCheckObjectNo = ""
		strCheckContactNo = ""
		strCheckContactTel = ""
		strCheckContactEmail = ""
		lCheckStatus = 0
		strCheckNote = ""
		lCheckOverFlag = 0
		dtCheckOverDate = CDate("1900-01-01")
		strCheckOverPersonNo = ""
		lChkCurrType = 0
		cChkExchRate = 0
		lChkCdtDbtType = 0
		cChkTotalAmount = 0
		cChkTotalDebitRMB = 0
		cChkTotalCreditRMB = 0
		lAirSeaType = 0
		lImExType = 0
	End Sub
	
	Private Sub SetDefaultNew()
		
		ClearData()
	End Sub
	
	''' <summary>
	''' Only LOADED moves to CHANGED; INIT stays INIT so an unsaved object is still inserted, and
	''' CHANGED and LOCKED keep their state.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		Select Case lObjStatus
			
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_INIT
				
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_CHANGED
				
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_CHANGED
				
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOCKED
				
		End Select
		
	End Sub
	
	
	Private Sub SubCheckTotal(ByVal lMyCheckNoteID As Integer)
		
	End Sub
	
	''' <summary>
	''' Links SvcAccount rows to the note lMyCheckNoteID. The note is first loaded into a separate
	''' SvcCheckNote object only to prove it exists, so this object's own fields are not touched.
	''' strAccIDs is a comma-separated list of account ids. Returns True when at least one matching
	''' account with no note was found and the update ran.
	''' </summary>
	Public Function MakeAddAccount(ByVal lMyCheckNoteID As Integer, ByVal bAdd As Boolean, ByVal strAccIDs As String) As Boolean
		
		Dim objCheckNote As New SvcCheckNote
		
		objCheckNote.SetService(G_objService)
		
		If objCheckNote.LoadFromDB(lMyCheckNoteID) = False Then
			Exit Function
		End If
		
		
		
		Dim rsService As ADODB.Recordset
		Dim strSearchSQL, strUpdateSQL, strCondition As String
		Dim lAccountID, i As Integer
		
		strCondition = ""
		' Ids of 0 or below are skipped. For "5,7" the loop builds " Or SvcAccount.AccountID=5 Or
		' SvcAccount.AccountID=7".
		For i = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
			lAccountID = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
			If lAccountID > 0 Then
				strCondition = strCondition & " Or SvcAccount.AccountID=" & lAccountID
			End If
		Next i
		
		If strCondition.Length > 0 Then
			' Right with length minus 3 drops the leading " Or", giving " And (
			' SvcAccount.AccountID=5 Or SvcAccount.AccountID=7)".
			strCondition = " And (" & Right(strCondition, strCondition.Length - 3) & ")"
		End If
		
		' Reached when the list is empty or holds no id above 0, so no update can run without at
		' least one account id.
		If strCondition.Length = 0 Then
			strErrorMsg = "不可没有AccountID值!"
			Exit Function
		End If
		
		strUpdateSQL = ""
		
		' CheckNoteID<1 limits the search to accounts not yet attached to any note; accounts that
		' already have a note are neither found nor changed.
		strSearchSQL = "Select AccountObjectNo,CreditDebitType,AccountType,CurrencyType,TotalFeeAmount,CheckNoteID From SvcAccount Where CheckNoteID<1 " & strCondition
		
		rsService = New ADODB.Recordset
		
		G_objService.DB_GetRecordSet(rsService, strSearchSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
		
		If Not rsService.EOF Then rsService.MoveFirst()
		' The recordset only shows that at least one account qualifies; it is closed before the
		' update, which uses the same condition.
		If Not rsService.EOF Then
			rsService.Close()
			
			' One UPDATE sets the note id on every listed account that still has none, so some of
			' the listed ids may be left unchanged while the call still returns True.
			strUpdateSQL = strUpdateSQL & "Update SvcAccount Set CheckNoteID=" & lMyCheckNoteID & " Where CheckNoteID<1 " & strCondition
			If G_objService.DB_ExecUpdateSQL(strUpdateSQL, False) = False Then
				strErrorMsg = "更新数据错误!"
				Exit Function
			End If
			
			' SubCheckTotal runs only after the update succeeds, and always with the note id that
			' was passed in.
			SubCheckTotal(lMyCheckNoteID)
			
			Return True
			
		Else
			rsService.Close()
			strErrorMsg = "未找到符合条件的账单!"
			Exit Function
		End If
		
	End Function
	
	Public Function MakeAddOrderFee() As Boolean
		
	End Function
End Class
