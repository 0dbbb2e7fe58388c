' Holds one MTMatType row as an in-memory object and moves it to and from the database through
' G_objService, which SetService must set before any load, save or delete. lObjStatus drives
' saving. LoadFromDB marks the object Saved (Status1). A property setter that really changes a
' value turns Saved into Changed (Status2). CopyFromDB and ClearData mark it New (Status0).
' SaveToDB then picks INSERT for New, UPDATE for Changed, or nothing for Saved. Failures append
' text to strErrorMsg, which the caller reads through ErrorMessage.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports CalvoBex
Imports CalvoBex.SysConst.SysObjStatusConstants
Public Class MTMatType
	Inherits CalvoBex.SysBaseCargo
	''' <summary>
	''' Life-cycle state that SaveToDB switches on; only LoadFromDB, CopyFromDB, SaveToDB, Delete,
	''' ClearData, ChangeObjStatus and the ObjStatus setter change it.
	''' </summary>
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	Private strErrorMsg As String
	Private strMatTypeNo As String 
	Private strMatTypeNameC As String 
	Private strMatTypeNameE As String 
	Private strRemberCode As String 
	Private lLargeClassFlag As Integer 
	Private lValidFlag As Integer 
	Private lDeleteFlag As Integer 
	Private strNote As String 
	Private strFatherNo As String 
	Private strMakingPersonNo As String 
	Private dtMakingDate As Date 
	Public Sub New()
		SetDefaultNew()
	End Sub
	''' <summary>
	''' A disconnected service is rejected and leaves the current G_objService in place, so the
	''' caller must check the returned Boolean.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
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
	Public Property MatTypeNo() As string 
		Get
			MatTypeNo = strMatTypeNo
		End Get
		Set(ByVal Value As string )
			' Unlike the other setters, this one does not call ChangeObjStatus, so changing only
			' the key leaves the status as it was.
			strMatTypeNo = Value
		End Set
	End Property
	Public Property MatTypeNameC() As string 
		Get
			MatTypeNameC = strMatTypeNameC
		End Get
		Set(ByVal Value As string )
			If strMatTypeNameC <> Value Then
				strMatTypeNameC = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property MatTypeNameE() As string 
		Get
			MatTypeNameE = strMatTypeNameE
		End Get
		Set(ByVal Value As string )
			If strMatTypeNameE <> Value Then
				strMatTypeNameE = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property RemberCode() As string 
		Get
			RemberCode = strRemberCode
		End Get
		Set(ByVal Value As string )
			If strRemberCode <> Value Then
				strRemberCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property LargeClassFlag() As Integer 
		Get
			LargeClassFlag = lLargeClassFlag
		End Get
		Set(ByVal Value As Integer )
			If lLargeClassFlag <> Value Then
				lLargeClassFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ValidFlag() As Integer 
		Get
			ValidFlag = lValidFlag
		End Get
		Set(ByVal Value As Integer )
			If lValidFlag <> Value Then
				lValidFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DeleteFlag() As Integer 
		Get
			DeleteFlag = lDeleteFlag
		End Get
		Set(ByVal Value As Integer )
			If lDeleteFlag <> Value Then
				lDeleteFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property Note() As string 
		Get
			Note = strNote
		End Get
		Set(ByVal Value As string )
			If strNote <> Value Then
				strNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property FatherNo() As string 
		Get
			FatherNo = strFatherNo
		End Get
		Set(ByVal Value As string )
			If strFatherNo <> Value Then
				strFatherNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property MakingPersonNo() As string 
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(ByVal Value As string )
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property MakingDate() As Date 
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As Date )
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' With no argument the current MatTypeNo is used; if both are empty it returns False at once,
	''' without touching the data or the error message.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
		On Error GoTo L1
		If strKey = "" Then strKey = strMatTypeNo
		If strKey = "" Then
			Exit Function
		End If
		LoadFromDB = False
		If G_objService.DB_IsConnect Then
			If Not LoadDataFromDB(strKey) Then
				GoTo L1
			End If
			' The key is stored only after LoadDataFromDB succeeds, so on success MatTypeNo
			' matches the row that was read.
			strMatTypeNo = strKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		lObjStatus = SysObjStatus_Status1 
		Exit Function
' Any failure, including a missing row, wipes every field through ClearData, which also resets the
' status to New.
L1:
		ClearData
		strErrorMsg = strErrorMsg & VB.ErrorToString()
		LoadFromDB = False
	End Function
	''' <summary>
	''' Turns an existing row into a template for a new record. For example, with "A01" loaded and
	''' Saved, CopyFromDB("A01") skips the reload and only flips the status to New; the caller can
	''' then set MatTypeNo to "A02", which keeps it New, and SaveToDB inserts a copy.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
		If strKey = "" Then
			strKey = strMatTypeNo
		End If
		If strKey = "" Then
			CopyFromDB = False
		ElseIf strKey = strMatTypeNo And lObjStatus = SysObjStatus_Status1 Then
			lObjStatus = SysObjStatus_Status0 
			CopyFromDB = True
		ElseIf LoadFromDB(strKey) Then
			lObjStatus = SysObjStatus_Status0 
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	Public Function SaveToDB() As Boolean
		Dim strSQL As String
		On Error GoTo L2
		If G_objService.DB_IsConnect() Then
			Select Case lObjStatus
				' New object: the key is checked first so a duplicate number fails with a message,
				' not through a database error.
				Case SysObjStatus_Status0 
					If CheckKeyExist(strMatTypeNo) Then
						SaveToDB = False
						strErrorMsg = "保存失败: 当前编号的记录已经存在!"
						Exit Function
					End If
					strSQL = GetInsertSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatus_Status1 
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L2
					End If
				' Changed object: the UPDATE targets the current MatTypeNo, so changing the key
				' after loading updates the row with the new number rather than the one that was
				' read.
				Case SysObjStatus_Status2 
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatus_Status1 
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L2
					End If
				' Nothing was edited since load or save, so success is reported without any SQL.
				Case SysObjStatus_Status1 
					SaveToDB = True
				' Any other status, such as Status3, is treated as an error.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L2
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L2
		End If
		Exit Function
L2:
		strErrorMsg = strErrorMsg + VB.ErrorToString()
		SaveToDB = False
	End Function
	''' <summary>
	''' Only tests for existence of the number; the recordset is closed before returning.
	''' </summary>
	Private Function CheckKeyExist(ByVal strNo As String) As Boolean
		Dim objRs As ADODB.Recordset
		objRs = G_objService.DB_ExecSelectSQL("Select MatTypeNo From MTMatType Where MatTypeNo='" + G_objService.SB_FormatSQLString(strNo) + "'", False)
		If objRs.EOF() Then
			CheckKeyExist = False
		Else
			CheckKeyExist = True
		End If
		objRs.Close()
	End Function
	''' <summary>
	''' The key must be passed explicitly; the current MatTypeNo is not used as a fallback, so
	''' calling Delete() with no argument returns False.
	''' </summary>
	Public Function Delete(Optional ByVal strKey As String = "") As Boolean
		Dim strSQL As String
		On Error GoTo L1
		If strKey.Length = 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		Delete = False
		If G_objService.DB_IsConnect() Then
			strSQL = "Delete MTMatType Where MatTypeNo= '" & G_objService.SB_FormatSQLString(CStr(strKey)) & "'"
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = SysObjStatus_Status0 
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
		' Clears every field after a successful delete, leaving the object New, like a freshly
		' constructed one.
		ClearData
		Exit Function
L1:
		strErrorMsg = strErrorMsg & VB.ErrorToString()
		Delete = False
	End Function
	''' <summary>
	''' Fills every field except MatTypeNo from the first matching row. It returns False, and leaves
	''' the fields untouched, when no row matches.
	''' </summary>
	Private Function LoadDataFromDB(ByVal strkey As String) As Boolean
		Dim objRs As ADODB.Recordset
		On Error GoTo L0
		objRs = G_objService.DB_ExecSelectSQL("Select * From MTMatType Where MatTypeNo = '" & G_objService.SB_FormatSQLString(CStr(strkey)) & "'", False)
		If objRs.EOF() Then
			LoadDataFromDB = False
			objRs.Close()
			Exit Function
		Else
			LoadDataFromDB = True
		End If
		' Text, integer and date columns go through G_objService's SB_MyTrim, SB_MyVal and
		' DB_MyDate helpers rather than being read directly.
		strMatTypeNameC =  G_objService.SB_MyTrim(objRs.Fields("MatTypeNameC").Value)  
		strMatTypeNameE =  G_objService.SB_MyTrim(objRs.Fields("MatTypeNameE").Value)  
		strRemberCode =  G_objService.SB_MyTrim(objRs.Fields("RemberCode").Value)  
		lLargeClassFlag =  G_objService.SB_MyVal(objRs.Fields("LargeClassFlag").Value)   
		lValidFlag =  G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value)   
		lDeleteFlag =  G_objService.SB_MyVal(objRs.Fields("DeleteFlag").Value)   
		strNote =  G_objService.SB_MyTrim(objRs.Fields("Note").Value)  
		strFatherNo =  G_objService.SB_MyTrim(objRs.Fields("FatherNo").Value)  
		strMakingPersonNo =  G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)  
		dtMakingDate =  G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)  
		objRs.Close()
		Exit Function
L0:
		strErrorMsg = strErrorMsg & VB.ErrorToString()
		LoadDataFromDB = False
		' On an error the recordset is closed only if it was created and is still open.
		If Not objRs Is Nothing Then
			If objRs.State <> ADODB.ObjectStateEnum.adStateClosed Then objRs.Close()
		End If
	End Function
	''' <summary>
	''' Text values are passed through SB_FormatSQLString and quoted, while the three flags are
	''' written unquoted as numbers.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		strSQL = "Update MTMatType Set "
		strSQL = strSQL & "MatTypeNameC='" & G_objService.SB_FormatSQLString(strMatTypeNameC)  & "',"
		strSQL = strSQL & "MatTypeNameE='" & G_objService.SB_FormatSQLString(strMatTypeNameE)  & "',"
		strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode)  & "',"
		strSQL = strSQL & "LargeClassFlag=" & CStr(lLargeClassFlag)  & ","
		strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag)  & ","
		strSQL = strSQL & "DeleteFlag=" & CStr(lDeleteFlag)  & ","
		strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote)  & "',"
		strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo)  & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo)  & "',"
		' Dates are written as quoted text; for example, the 1900-01-01 default set by ClearData
		' becomes '1900-01-01 00:00:00'.
		strSQL = strSQL & "MakingDate='" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss")  & "'"
		strSQL = strSQL & " Where MatTypeNo= " & " '" & G_objService.SB_FormatSQLString(strMatTypeNo) & "'"
		GetUpdateSQL = strSQL
	End Function
	''' <summary>
	''' Column order in the list must match the order of the values below; both list MatTypeNo first
	''' and MakingDate last.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		strSQL = "Insert Into MTMatType ("
		strSQL = strSQL & "MatTypeNo,"
		strSQL = strSQL & "MatTypeNameC,"
		strSQL = strSQL & "MatTypeNameE,"
		strSQL = strSQL & "RemberCode,"
		strSQL = strSQL & "LargeClassFlag,"
		strSQL = strSQL & "ValidFlag,"
		strSQL = strSQL & "DeleteFlag,"
		strSQL = strSQL & "Note,"
		strSQL = strSQL & "FatherNo,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "MakingDate"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMatTypeNo)  & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMatTypeNameC)  & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMatTypeNameE)  & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode)  & "',"
		strSQL = strSQL & CStr(lLargeClassFlag)  & ","
		strSQL = strSQL & CStr(lValidFlag)  & ","
		strSQL = strSQL & CStr(lDeleteFlag)  & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote)  & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo)  & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo)  & "',"
		strSQL = strSQL & "'" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss")  & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	''' <summary>
	''' Resets the status to New and blanks all fields. The MakingDate default of 1900-01-01 is what
	''' an unset date is saved as.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysObjStatus_Status0 
		strMatTypeNo = "" 
		strMatTypeNameC = "" 
		strMatTypeNameE = "" 
		strRemberCode = "" 
		lLargeClassFlag = 0 
		lValidFlag = 0 
		lDeleteFlag = 0 
		strNote = "" 
		strFatherNo = "" 
		strMakingPersonNo = "" 
		dtMakingDate = CDate("1900-01-01") 
	End Sub
	Private Sub SetDefaultNew()
		ClearData(False)
	End Sub
	''' <summary>
	''' Only a Saved object becomes Changed. A New object stays New, so it is still inserted rather
	''' than updated, and Changed or Status3 are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysObjStatus_Status0  'New
			Case SysObjStatus_Status2  'Changed
			Case SysObjStatus_Status1  'Saved
				lObjStatus = SysObjStatus_Status2 
			Case SysObjStatus_Status3 
		End Select
	End Sub
End Class
