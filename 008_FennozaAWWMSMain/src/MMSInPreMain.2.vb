' Holds one row of the MMSInPreMain table as an in-memory object that can be loaded, copied,
' deleted or turned into insert and update SQL text, with all database work going through the
' service object in G_objService. SetService, or some other assignment of G_objService, must
' happen before any database call. Each property setter writes its backing field only when the
' value differs, and then calls ChangeObjStatus so that a loaded object is marked as changed.
' lObjStatus and lInPreMainID together tell whether the object stands for an existing row.
' Failures are caught by On Error handlers, which append text to strErrorMsg and return False
' instead of raising.
Option Strict Off
Option Explicit On
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysExtFun
Imports System.Data.SqlClient
Imports System.Math
Imports System.DateTime
Public Class MMSInPreMain
	Inherits SysBaseCargo

	''' <summary>
	''' Lifecycle state of the object. ClearData, CopyFromDB and a successful Delete set it to
	''' cObjNew, LoadFromDB sets it to cObjFromDB, and ChangeObjStatus moves cObjFromDB to
	''' cObjFromDBChanged.
	''' </summary>
	Private lObjStatus As SysObjStatusConstants
	''' <summary>
	''' Error text for callers. Every handler appends to it instead of replacing it, and nothing
	''' here resets it, so messages from earlier failures stay in front of later ones.
	''' </summary>
	Private strErrorMsg As String 

	''' <summary>
	''' Row key. A value of -1 means the object is not tied to any stored row, and ClearData and
	''' CopyFromDB both set it that way.
	''' </summary>
	Private lInPreMainID As Integer
	Private strInPreMainFlowNo As String
	Private strInPreMainCode As String
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private lInPreMainQty As Integer
	Private strInPreMainNote As String
	Private strDepartmentNo As String
	Private lHBillID As Integer
	Private lOrderBillID As Integer
	Private strWareHouseNo As String
	Private lInMainID As Integer
	Private lInPreMainPkgQty As Integer
	Private strPreVenderNo As String
	Private lPreCommitFlag As Integer
	Private dtPreCommitDate As Date
	Private strPreCommitPersonNo As String
	Private lPreConfirmFlag As Integer
	Private dtPreConfirmDate As Date
	Private strPreConfirmPersonNo As String
	Private strInPreCustomerNo As String
	Private strCustomerContactor As String
	Private strCustomerTel As String
	Private strCustomerFax As String
	Private strCustomerEmail As String
	Private strCustomerCode As String
	Private cInPreMainWT As Decimal
	Private cInPreMainVol As Decimal
	Private cInPreMainAmount As Decimal
	Private lOut1ID As Integer
	Private lOut2ID As Integer
	Private lOut3ID As Integer
	''' <summary>
	''' Starts every instance in the cleared state: ID -1, empty strings, zero amounts, 1900-01-01
	''' dates and -1 link IDs.
	''' </summary>
	public sub New
		SetDefaultNew
	end sub
	''' <summary>
	''' Stores the service only if its database connection is open. The explicit True path is the
	''' only one that returns a value, so a closed connection leaves G_objService as it was.
	''' </summary>
	public function SetService(objSvc as SysServer) as Boolean
		If objSvc.DB_IsConnect () = True Then
			G_objService = objSvc
			Return True
		end if
	end function
	''' <summary>
	''' The setter assigns the status directly and does not pass through ChangeObjStatus, so callers
	''' can force any state.
	''' </summary>
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set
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
	''' Unlike the other setters, changing the key does not call ChangeObjStatus, so re-pointing the
	''' object at another row leaves its status as it was.
	''' </summary>
	Public Property InPreMainID() As Integer
		Get
			Return lInPreMainID
		End Get
		Set
			lInPreMainID = Value
		End Set
	End Property
	''' <summary>
	''' This setter pattern repeats for every data property: the field is written only when the
	''' value differs, so setting the same value again leaves a loaded object in cObjFromDB.
	''' </summary>
	Public Property InPreMainFlowNo() As String
		Get
			Return strInPreMainFlowNo
		End Get
		Set
			If strInPreMainFlowNo <> Value Then
				strInPreMainFlowNo = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property InPreMainCode() As String
		Get
			Return strInPreMainCode
		End Get
		Set
			If strInPreMainCode <> Value Then
				strInPreMainCode = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property MakingDate() As Date
		Get
			Return dtMakingDate
		End Get
		Set
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property MakingPersonNo() As String
		Get
			Return strMakingPersonNo
		End Get
		Set
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property InPreMainQty() As Integer
		Get
			Return lInPreMainQty
		End Get
		Set
			If lInPreMainQty <> Value Then
				lInPreMainQty = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property InPreMainAmount() As Decimal
		Get
			Return cInPreMainAmount
		End Get
		Set
			If cInPreMainAmount <> Value Then
				cInPreMainAmount = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property InPreMainNote() As String
		Get
			Return strInPreMainNote
		End Get
		Set
			If strInPreMainNote <> Value Then
				strInPreMainNote = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property DepartmentNo() As String
		Get
			Return strDepartmentNo
		End Get
		Set
			If strDepartmentNo <> Value Then
				strDepartmentNo = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property HBillID() As Integer
		Get
			Return lHBillID
		End Get
		Set
			If lHBillID <> Value Then
				lHBillID = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property OrderBillID() As Integer
		Get
			Return lOrderBillID
		End Get
		Set
			If lOrderBillID <> Value Then
				lOrderBillID = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property WareHouseNo() As String
		Get
			Return strWareHouseNo
		End Get
		Set
			If strWareHouseNo <> Value Then
				strWareHouseNo = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property InMainID() As Integer
		Get
			Return lInMainID
		End Get
		Set
			If lInMainID <> Value Then
				lInMainID = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property InPreMainPkgQty() As Integer
		Get
			Return lInPreMainPkgQty
		End Get
		Set
			If lInPreMainPkgQty <> Value Then
				lInPreMainPkgQty = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property PreVenderNo() As String
		Get
			Return strPreVenderNo
		End Get
		Set
			If strPreVenderNo <> Value Then
				strPreVenderNo = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property PreCommitFlag() As Integer
		Get
			Return lPreCommitFlag
		End Get
		Set
			If lPreCommitFlag <> Value Then
				lPreCommitFlag = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property PreCommitDate() As Date
		Get
			Return dtPreCommitDate
		End Get
		Set
			If dtPreCommitDate <> Value Then
				dtPreCommitDate = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property PreCommitPersonNo() As String
		Get
			Return strPreCommitPersonNo
		End Get
		Set
			If strPreCommitPersonNo <> Value Then
				strPreCommitPersonNo = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property PreConfirmFlag() As Integer
		Get
			Return lPreConfirmFlag
		End Get
		Set
			If lPreConfirmFlag <> Value Then
				lPreConfirmFlag = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property PreConfirmDate() As Date
		Get
			Return dtPreConfirmDate
		End Get
		Set
			If dtPreConfirmDate <> Value Then
				dtPreConfirmDate = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property PreConfirmPersonNo() As String
		Get
			Return strPreConfirmPersonNo
		End Get
		Set
			If strPreConfirmPersonNo <> Value Then
				strPreConfirmPersonNo = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property InPreCustomerNo() As String
		Get
			Return strInPreCustomerNo
		End Get
		Set
			If strInPreCustomerNo <> Value Then
				strInPreCustomerNo = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property CustomerContactor() As String
		Get
			Return strCustomerContactor
		End Get
		Set
			If strCustomerContactor <> Value Then
				strCustomerContactor = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property CustomerTel() As String
		Get
			Return strCustomerTel
		End Get
		Set
			If strCustomerTel <> Value Then
				strCustomerTel = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property CustomerFax() As String
		Get
			Return strCustomerFax
		End Get
		Set
			If strCustomerFax <> Value Then
				strCustomerFax = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property CustomerEmail() As String
		Get
			Return strCustomerEmail
		End Get
		Set
			If strCustomerEmail <> Value Then
				strCustomerEmail = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property CustomerCode() As String
		Get
			Return strCustomerCode
		End Get
		Set
			If strCustomerCode <> Value Then
				strCustomerCode = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property InPreMainWT() As Decimal
		Get
			Return cInPreMainWT
		End Get
		Set
			If cInPreMainWT <> Value Then
				cInPreMainWT = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property InPreMainVol() As Decimal
		Get
			Return cInPreMainVol
		End Get
		Set
			If cInPreMainVol <> Value Then
				cInPreMainVol = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property Out1ID() As Integer
		Get
			Return lOut1ID
		End Get
		Set
			If lOut1ID <> Value Then
				lOut1ID = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property Out2ID() As Integer
		Get
			Return lOut2ID
		End Get
		Set
			If lOut2ID <> Value Then
				lOut2ID = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	Public Property Out3ID() As Integer
		Get
			Return lOut3ID
		End Get
		Set
			If lOut3ID <> Value Then
				lOut3ID = Value
				ChangeObjStatus
			End If
		End Set
	End Property
	''' <summary>
	''' Reads one row by key into the fields. A failed load of any kind clears the whole object, so
	''' the previous data is lost after an unsuccessful call.
	''' </summary>
	Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
		On Error GoTo Exception

		' With the default argument of -1 the current key is used. If the object has no row
		' either, for example just after ClearData, the function returns False without touching
		' the database.
		If lKey < 0 Then lKey = lInPreMainID
		If lKey < 0 Then Return False

		LoadFromDB = False
		' The connection is checked before querying. A closed connection records a message and
		' goes to the handler, which clears the data.
		If G_objService.DB_IsConnect() Then
			If LoadDataFromDB(lKey) Then
				' The key is set only after LoadDataFromDB has filled the other fields, so ID and
				' data always match on success.
				lInPreMainID = lKey
				LoadFromDB = True
			Else
				GoTo Exception
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo Exception
		End If
		' Reached only on success, so the status changes only when the fields really came from the
		' row.
		lObjStatus = SysObjStatusConstants.cObjFromDB

		Exit Function
' ClearData runs before the message is appended. ErrorToString with no argument returns the
' current Err description, which may be empty when the jump came from a GoTo rather than a runtime
' error.
Exception:
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	''' <summary>
	''' Turns stored or loaded data into a new, unsaved object that keeps every field value except
	''' the key. For example, an object loaded with ID 42 becomes ID -1 and cObjNew after
	''' CopyFromDB() or CopyFromDB(42), while CopyFromDB(7) first loads row 7.
	''' </summary>
	Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean

		If lKey < 0 Then lKey = lInPreMainID
		If lKey < 0 Then
			Return False
		ElseIf lKey = lInPreMainID And lObjStatus = SysObjStatusConstants.cObjFromDB Then
			lInPreMainID = -1
			lObjStatus = SysObjStatusConstants.cObjNew
			Return True
		Else
			' On failure LoadFromDB has already cleared the object and recorded the error, so the
			' function only needs to return False.
			If LoadFromDB(lKey) Then
				lInPreMainID = -1
				lObjStatus = SysObjStatusConstants.cObjNew
				Return True
			Else
				Return False
			End If
		End If

	End Function

	''' <summary>
	''' Removes the row by key, using the current ID when no key is passed. A negative key returns
	''' False with a message and never reaches the database.
	''' </summary>
	Public Function Delete(Optional lKey As Integer = -1) As Boolean
		On Error GoTo Exception

		If lKey < 0 Then lKey = lInPreMainID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False
		If G_objService.DB_IsConnect() Then
			Dim strSql As String
			' The key is an Integer, so the concatenated WHERE clause contains only digits.
			strSql = "Delete From MMSInPreMain Where InPreMainID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSql, False) Then
				' After a successful delete the object no longer matches any row. ClearData then
				' resets every field, including the ID, back to -1.
				lObjStatus = SysObjStatusConstants.cObjNew
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo Exception
			End If
			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo Exception
		End If
		' Reached only on success. On failure the fields stay as they were, so the caller can
		' inspect or retry.
		ClearData(False)

		Exit Function
Exception:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	''' <summary>
	''' Fills every data field from the row with the given key and returns True, or returns False
	''' when no row matches. It does not set lInPreMainID or lObjStatus; LoadFromDB does that.
	''' </summary>
	Private Function LoadDataFromDB(lKey As Integer) As Boolean
		On Error GoTo Exception

		Dim rsDB As ADODB.Recordset
		' Runs SELECT * and reads columns by name, so the order of columns in the table does not
		' matter, but each name read below must exist.
		rsDB = G_objService.DB_ExecSelectSQL("Select * From MMSInPreMain Where InPreMainID = " & lKey, False)
		' Finding no row is reported as False without an error message. LoadFromDB then treats it
		' as a failure and clears the object.
		If rsDB.EOF Then
			LoadDataFromDB = False
			rsDB.Close()
			Exit Function
		End If

		LoadDataFromDB = True
		' Strings go through SB_MyTrim, numbers through SB_MyVal and dates through DB_MyDate, so
		' raw field values are never assigned directly to the typed fields.
		strInPreMainFlowNo = G_objService.SB_MyTrim(rsDB.Fields("InPreMainFlowNo").Value)
		strInPreMainCode = G_objService.SB_MyTrim(rsDB.Fields("InPreMainCode").Value)
		dtMakingDate = G_objService.DB_MyDate(rsDB.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsDB.Fields("MakingPersonNo").Value)
		lInPreMainQty = G_objService.SB_MyVal(rsDB.Fields("InPreMainQty").Value)
		cInPreMainAmount = G_objService.SB_MyVal(rsDB.Fields("InPreMainAmount").Value)
		strInPreMainNote = G_objService.SB_MyTrim(rsDB.Fields("InPreMainNote").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rsDB.Fields("DepartmentNo").Value)
		lHBillID = G_objService.SB_MyVal(rsDB.Fields("HBillID").Value)
		lOrderBillID = G_objService.SB_MyVal(rsDB.Fields("OrderBillID").Value)
		strWareHouseNo = G_objService.SB_MyTrim(rsDB.Fields("WareHouseNo").Value)
		lInMainID = G_objService.SB_MyVal(rsDB.Fields("InMainID").Value)
		lInPreMainPkgQty = G_objService.SB_MyVal(rsDB.Fields("InPreMainPkgQty").Value)
		strPreVenderNo = G_objService.SB_MyTrim(rsDB.Fields("PreVenderNo").Value)
		lPreCommitFlag = G_objService.SB_MyVal(rsDB.Fields("PreCommitFlag").Value)
		dtPreCommitDate = G_objService.DB_MyDate(rsDB.Fields("PreCommitDate").Value)
		strPreCommitPersonNo = G_objService.SB_MyTrim(rsDB.Fields("PreCommitPersonNo").Value)
		lPreConfirmFlag = G_objService.SB_MyVal(rsDB.Fields("PreConfirmFlag").Value)
		dtPreConfirmDate = G_objService.DB_MyDate(rsDB.Fields("PreConfirmDate").Value)
		strPreConfirmPersonNo = G_objService.SB_MyTrim(rsDB.Fields("PreConfirmPersonNo").Value)
		strInPreCustomerNo = G_objService.SB_MyTrim(rsDB.Fields("InPreCustomerNo").Value)
		strCustomerContactor = G_objService.SB_MyTrim(rsDB.Fields("CustomerContactor").Value)
		strCustomerTel = G_objService.SB_MyTrim(rsDB.Fields("CustomerTel").Value)
		strCustomerFax = G_objService.SB_MyTrim(rsDB.Fields("CustomerFax").Value)
		strCustomerEmail = G_objService.SB_MyTrim(rsDB.Fields("CustomerEmail").Value)
		strCustomerCode = G_objService.SB_MyTrim(rsDB.Fields("CustomerCode").Value)
		cInPreMainWT = G_objService.SB_MyVal(rsDB.Fields("InPreMainWT").Value)
		cInPreMainVol = G_objService.SB_MyVal(rsDB.Fields("InPreMainVol").Value)
		lOut1ID = G_objService.SB_MyVal(rsDB.Fields("Out1ID").Value)
		lOut2ID = G_objService.SB_MyVal(rsDB.Fields("Out2ID").Value)
		lOut3ID = G_objService.SB_MyVal(rsDB.Fields("Out3ID").Value)
		rsDB.Close()


		Exit Function
Exception:
		strErrorMsg = strErrorMsg & ErrorToString()
		' The recordset is closed here only if it was opened and is still open, so an error inside
		' DB_ExecSelectSQL, before rsDB is assigned, does not cause a second error in the handler.
		If Not rsDB Is Nothing AndAlso rsDB.State = ADODB.ObjectStateEnum.adStateOpen Then rsDB.Close()
		Return False
	End Function
	''' <summary>
	''' Builds an UPDATE that writes all 31 data columns for the row with the current lInPreMainID.
	''' Strings are quoted after SB_FormatSQLString, dates use the fixed "yyyy-MM-dd HH:mm:ss"
	''' pattern, and numbers are appended through VB's default string conversion.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strTemp As String
		strTemp = "Update MMSInPreMain Set "
		strTemp = strTemp & "InPreMainFlowNo='" & G_objService.SB_FormatSQLString(strInPreMainFlowNo) & "',"
		strTemp = strTemp & "InPreMainCode='" & G_objService.SB_FormatSQLString(strInPreMainCode) & "',"
		' The fixed pattern keeps date text independent of the month and day order of the current
		' culture. A cleared date is written as '1900-01-01 00:00:00'.
		strTemp = strTemp & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		' Numeric fields are appended without quotes. A link ID of -1 from ClearData is therefore
		' stored as the literal -1.
		strTemp = strTemp & "InPreMainQty=" & lInPreMainQty & ","
		strTemp = strTemp & "InPreMainAmount=" & cInPreMainAmount & ","
		strTemp = strTemp & "InPreMainNote='" & G_objService.SB_FormatSQLString(strInPreMainNote) & "',"
		strTemp = strTemp & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strTemp = strTemp & "HBillID=" & lHBillID & ","
		strTemp = strTemp & "OrderBillID=" & lOrderBillID & ","
		strTemp = strTemp & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
		strTemp = strTemp & "InMainID=" & lInMainID & ","
		strTemp = strTemp & "InPreMainPkgQty=" & lInPreMainPkgQty & ","
		strTemp = strTemp & "PreVenderNo='" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
		strTemp = strTemp & "PreCommitFlag=" & lPreCommitFlag & ","
		strTemp = strTemp & "PreCommitDate='" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
		strTemp = strTemp & "PreConfirmFlag=" & lPreConfirmFlag & ","
		strTemp = strTemp & "PreConfirmDate='" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "PreConfirmPersonNo='" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
		strTemp = strTemp & "InPreCustomerNo='" & G_objService.SB_FormatSQLString(strInPreCustomerNo) & "',"
		strTemp = strTemp & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
		strTemp = strTemp & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
		strTemp = strTemp & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
		strTemp = strTemp & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
		strTemp = strTemp & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
		strTemp = strTemp & "InPreMainWT=" & cInPreMainWT & ","
		strTemp = strTemp & "InPreMainVol=" & cInPreMainVol & ","
		strTemp = strTemp & "Out1ID=" & lOut1ID & ","
		strTemp = strTemp & "Out2ID=" & lOut2ID & ","
		strTemp = strTemp & "Out3ID=" & lOut3ID & ""
		' The key comes from the field rather than a parameter. When lInPreMainID is -1, the
		' statement matches no row.
		strTemp = strTemp & " Where InPreMainID=" & lInPreMainID
		GetUpdateSQL = strTemp
	End Function
	''' <summary>
	''' Builds an INSERT with the same 31 data columns and the same formatting as GetUpdateSQL.
	''' InPreMainID is not in the column list, so the key is not taken from this object.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strTemp As String
		strTemp = "Insert Into MMSInPreMain ("
		strTemp = strTemp & "InPreMainFlowNo,"
		strTemp = strTemp & "InPreMainCode,"
		strTemp = strTemp & "MakingDate,"
		strTemp = strTemp & "MakingPersonNo,"
		strTemp = strTemp & "InPreMainQty,"
		strTemp = strTemp & "InPreMainAmount,"
		strTemp = strTemp & "InPreMainNote,"
		strTemp = strTemp & "DepartmentNo,"
		strTemp = strTemp & "HBillID,"
		strTemp = strTemp & "OrderBillID,"
		strTemp = strTemp & "WareHouseNo,"
		strTemp = strTemp & "InMainID,"
		strTemp = strTemp & "InPreMainPkgQty,"
		strTemp = strTemp & "PreVenderNo,"
		strTemp = strTemp & "PreCommitFlag,"
		strTemp = strTemp & "PreCommitDate,"
		strTemp = strTemp & "PreCommitPersonNo,"
		strTemp = strTemp & "PreConfirmFlag,"
		strTemp = strTemp & "PreConfirmDate,"
		strTemp = strTemp & "PreConfirmPersonNo,"
		strTemp = strTemp & "InPreCustomerNo,"
		strTemp = strTemp & "CustomerContactor,"
		strTemp = strTemp & "CustomerTel,"
		strTemp = strTemp & "CustomerFax,"
		strTemp = strTemp & "CustomerEmail,"
		strTemp = strTemp & "CustomerCode,"
		strTemp = strTemp & "InPreMainWT,"
		strTemp = strTemp & "InPreMainVol,"
		strTemp = strTemp & "Out1ID,"
		strTemp = strTemp & "Out2ID,"
		strTemp = strTemp & "Out3ID"
		' The value list must follow the column list above in exactly the same order. Adding,
		' removing or moving a column means changing both lists, and GetUpdateSQL and
		' LoadDataFromDB as well.
		strTemp = strTemp & ") Values("
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInPreMainFlowNo) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInPreMainCode) & "',"
		strTemp = strTemp & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strTemp = strTemp & lInPreMainQty & ","
		strTemp = strTemp & cInPreMainAmount & ","
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInPreMainNote) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strTemp = strTemp & lHBillID & ","
		strTemp = strTemp & lOrderBillID & ","
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
		strTemp = strTemp & lInMainID & ","
		strTemp = strTemp & lInPreMainPkgQty & ","
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
		strTemp = strTemp & lPreCommitFlag & ","
		strTemp = strTemp & "'" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
		strTemp = strTemp & lPreConfirmFlag & ","
		strTemp = strTemp & "'" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInPreCustomerNo) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
		strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
		strTemp = strTemp & cInPreMainWT & ","
		strTemp = strTemp & cInPreMainVol & ","
		strTemp = strTemp & lOut1ID & ","
		strTemp = strTemp & lOut2ID & ","
		strTemp = strTemp & lOut3ID & ""
		strTemp = strTemp & ")"
		GetInsertSQL = strTemp
	End Function

	''' <summary>
	''' Resets the object to the unsaved default state used by the constructor, failed loads and
	''' successful deletes. bCopy is not read, so both calls behave the same.
	''' </summary>
	Public Sub ClearData(Optional bCopy As Boolean = False)
		lObjStatus = SysObjStatusConstants.cObjNew
		lInPreMainID = -1
		strInPreMainFlowNo = ""
		strInPreMainCode = ""
		' Under Option Strict Off the string is converted to a Date at run time. The same
		' 1900-01-01 value is used for all three dates.
		dtMakingDate = "1900-01-01"
		strMakingPersonNo = ""
		lInPreMainQty = 0
		cInPreMainAmount = 0
		strInPreMainNote = ""
		strDepartmentNo = ""
		' Linked bill and record IDs default to -1, while quantities, flags, weight, volume and
		' amount default to 0.
		lHBillID = -1
		lOrderBillID = -1
		strWareHouseNo = ""
		lInMainID = -1
		lInPreMainPkgQty = 0
		strPreVenderNo = ""
		lPreCommitFlag = 0
		dtPreCommitDate = "1900-01-01"
		strPreCommitPersonNo = ""
		lPreConfirmFlag = 0
		dtPreConfirmDate = "1900-01-01"
		strPreConfirmPersonNo = ""
		strInPreCustomerNo = ""
		strCustomerContactor = ""
		strCustomerTel = ""
		strCustomerFax = ""
		strCustomerEmail = ""
		strCustomerCode = ""
		cInPreMainWT = 0
		cInPreMainVol = 0
		lOut1ID = -1
		lOut2ID = -1
		lOut3ID = -1
	End Sub
	''' <summary>
	''' Called only from the constructor, so every new instance starts from the same defaults as
	''' ClearData.
	''' </summary>
	Private Sub SetDefaultNew()
		ClearData(False)
	End Sub
	''' <summary>
	''' Records that a loaded object has been edited. Only cObjFromDB changes, to cObjFromDBChanged;
	''' new, already-changed and cObjNewFromDB states stay as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			' These empty Case arms make the listed states deliberately leave the status
			' unchanged.
			Case SysObjStatusConstants.cObjNew:
			Case SysObjStatusConstants.cObjFromDBChanged:
			Case SysObjStatusConstants.cObjFromDB:
				lObjStatus = SysObjStatusConstants.cObjFromDBChanged
			Case SysObjStatusConstants.cObjNewFromDB:
		End Select
	End Sub
	''' <summary>
	''' Fills the flow number from the service generator only while it is still empty, so an
	''' existing or caller-set number is never replaced. An empty result from the generator leaves
	''' the field empty.
	''' </summary>
	Private Sub SetFlowNo()
		If strInPreMainFlowNo = "" Then
			Dim strTemp As String
			strTemp = G_objService.FL_GenerateFlowNo(1255, "")
			If strTemp <> "" Then
				strInPreMainFlowNo = strTemp
			End If
		End If
	End Sub
End Class
