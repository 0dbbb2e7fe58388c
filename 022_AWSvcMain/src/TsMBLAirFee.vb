' Keeps one row of the TsMBLAirFee table in memory and tracks whether it is new, in step with the
' database, or edited. Property setters move a Saved record to Modified when a value really
' changes. SaveToDB then inserts or updates according to that status, LoadFromDB fills the fields
' by key, CopyFromDB turns a record into an unsaved copy, and Delete removes a row. SetService
' must succeed first, because every database method goes through G_objService. The database
' methods return False and append error text to ErrorMessage instead of raising errors.
Option Strict Off
Option Explicit On
Public Class TsMBLAirFee
	Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Created means no row exists yet, so saving inserts one. Saved means the fields match the
    ''' row. Modified means an update is pending.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	Private strErrorMsg As String
	
	''' <summary>
	''' Row key, where -1 means no row. LoadFromDB, CopyFromDB and Delete fall back to it when no
	''' key is passed.
	''' </summary>
	Private lMBLAirFeeID As Integer
	Private strCarrierNo As String
	Private lAreaTypeIdx As Integer
	Private strIATAFeeGrpNo As String
	Private strAirFeeNote As String
	Private lValidFlag As Integer
	Private dtValidFromDate As Date
	Private dtValieToDate As Date

	
	Public Sub New()
		
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' On an unconnected server this returns False and leaves the existing G_objService unchanged.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		
		'给对像的Service赋值,供对像内部操作数据库用
		If objSvc.DB_IsConnect = True Then
			'赋初值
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
		Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
			
			' Setting the status directly skips ChangeObjStatus, so a caller can force an insert,
			' an update or no write on the next SaveToDB.
			If lObjStatus <> value Then
				
				lObjStatus = value
				
			Else
				
			End If
		End Set
	End Property
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	Public Property MBLAirFeeID() As Integer
		Get
			MBLAirFeeID = lMBLAirFeeID
		End Get
		Set(ByVal Value As Integer)
			
			' The status is not changed here, so changing the key on a Saved object and then
			' saving writes nothing. To read that row after setting the key, call LoadFromDB().
			lMBLAirFeeID = Value
			
		End Set
	End Property
	Public Property CarrierNo() As String
		Get
			CarrierNo = strCarrierNo
		End Get
		Set(ByVal Value As String)
			
			' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
			' empty field does not mark the record modified.
			If strCarrierNo <> Value Then
				
				strCarrierNo = Value
				
				' Only a Saved record becomes Modified; a Created record stays Created so that it
				' is still inserted.
				ChangeObjStatus()
			Else
				
			End If
		End Set
	End Property
	Public Property AreaTypeIdx() As Integer
		Get
			AreaTypeIdx = lAreaTypeIdx
		End Get
		Set(ByVal Value As Integer)
			
			If lAreaTypeIdx <> Value Then
				
				lAreaTypeIdx = Value
				
				ChangeObjStatus()
			Else
				
			End If
		End Set
	End Property
	Public Property IATAFeeGrpNo() As String
		Get
			IATAFeeGrpNo = strIATAFeeGrpNo
		End Get
		Set(ByVal Value As String)
			
			If strIATAFeeGrpNo <> Value Then
				
				strIATAFeeGrpNo = Value
				
				ChangeObjStatus()
			Else
				
			End If
		End Set
	End Property
	Public Property AirFeeNote() As String
		Get
			AirFeeNote = strAirFeeNote
		End Get
		Set(ByVal Value As String)
			
			If strAirFeeNote <> Value Then
				
				strAirFeeNote = Value
				
				ChangeObjStatus()
			Else
				
			End If
		End Set
	End Property
	Public Property ValidFlag() As Integer
		Get
			ValidFlag = lValidFlag
		End Get
		Set(ByVal Value As Integer)
			
			If lValidFlag <> Value Then
				
				lValidFlag = Value
				
				ChangeObjStatus()
			Else
				
			End If
		End Set
	End Property
	Public Property ValidFromDate() As Date
		Get
			ValidFromDate = dtValidFromDate
		End Get
		Set(ByVal Value As Date)
			
			If dtValidFromDate <> Value Then
				
				dtValidFromDate = Value
				
				ChangeObjStatus()
			Else
				
			End If
		End Set
	End Property
	Public Property ValieToDate() As Date
		Get
			ValieToDate = dtValieToDate
		End Get
		Set(ByVal Value As Date)
			
			If dtValieToDate <> Value Then
				
				dtValieToDate = Value
				
				ChangeObjStatus()
			Else
				
			End If
		End Set
	End Property
	
	
	''' <summary>
	''' Example: after ClearData the ID is -1, so LoadFromDB() with no key returns False without
	''' touching the fields or the error text.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo LoadFromDB_Err
		
		If lKey < 0 Then
			lKey = lMBLAirFeeID
		End If
		
		If lKey < 0 Then
            Exit Function
		End If
		
		LoadFromDB = False
		
		If G_objService.DB_IsConnect = True Then
			
			' The fields are filled directly rather than through the setters, so loading does not
			' move the status to Modified; the status is set to Saved further down.
			If LoadDataFromDB(lKey) = True Then
				
				lMBLAirFeeID = lKey
				
				LoadFromDB = True
			Else
				
				' A missing row goes to the handler, which clears every field, so the object ends
				' up blank with ID -1 and status Created.
				GoTo LoadFromDB_Err
			End If
			
		Else
			
			strErrorMsg = "没有数据库联结!"
			GoTo LoadFromDB_Err
		End If
		
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved
		
		Exit Function
		
' The error text is appended, not replaced, so messages from earlier failed calls build up in
' ErrorMessage.
LoadFromDB_Err: 
		
		ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString
		
	End Function
	
	''' <summary>
	''' If the object already holds this key and is Saved, the values in memory are reused without a
	''' query; otherwise the row is loaded. Either way the ID becomes -1 and the status Created.
	''' Example: loaded row 15, CopyFromDB(), SaveToDB inserts a second row with the same values
	''' under a new key.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		If lKey < 0 Then lKey = lMBLAirFeeID
		
		If lKey < 0 Then Exit Function
		
		' A Modified object takes the reload path, so its unsaved edits are replaced by the stored
		' values.
		If lKey = lMBLAirFeeID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved Then
			
			lMBLAirFeeID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Created
			
			' 复制成功
			CopyFromDB = True
		Else
			
			If LoadFromDB(lKey) = True Then
				
				lMBLAirFeeID = -1
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Created
				
				' 复制成功
				CopyFromDB = True
			Else
				
				' LoadFromDB has already cleared the fields and set the error text.
				Exit Function
			End If
			
		End If
	End Function
	
	Public Function SaveToDB() As Boolean
		On Error GoTo SaveToDB_Err
		
		Dim strSQL As String
		
		If G_objService.DB_IsConnect = True Then
			
			Select Case lObjStatus
				
				Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Created
					
					strSQL = GetInsertSQL
					
					' Any returned key of 0 or less counts as a failure; lMBLAirFeeID then keeps
					' that value and the status stays Created.
					lMBLAirFeeID = G_objService.DB_GetInsertID(strSQL, False)
					
					If lMBLAirFeeID > 0 Then
						' This has to run after the key is known, because the default group number
						' is built from it.
						CheckFeeGroupNo()
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo SaveToDB_Err
					End If
					
				Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Modified
					
					strSQL = GetUpdateSQL
					
					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo SaveToDB_Err
					End If
					
				' A Saved record needs no write and counts as success.
				Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved
					SaveToDB = True
					
				' UnSaved and any other status are refused without touching the database.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo SaveToDB_Err
			End Select
			
		Else
			
			strErrorMsg = "没有数据库联结!"
			GoTo SaveToDB_Err
		End If
		
		Exit Function
		
SaveToDB_Err: 
		
		strErrorMsg = strErrorMsg & ErrorToString
	End Function
	
	''' <summary>
	''' If a key is given, that row is deleted, but a successful delete still clears this object's
	''' own fields.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo Delete_Err
		Dim strSQL As String
		If lKey < 0 Then lKey = lMBLAirFeeID
		If lKey < 0 Then
			
			Delete = False
			
			strErrorMsg = "请输入编号!"
			
			Exit Function
		End If
		
		Delete = False
		
		If G_objService.DB_IsConnect = True Then
			
			' 删除
			strSQL = "Delete From TsMBLAirFee " & "Where MBLAirFeeID= " & lKey
			
			If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Created
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				
				GoTo Delete_Err
			End If
			
			Delete = True
		Else
			
			strErrorMsg = "没有数据库联结!"
			
			GoTo Delete_Err
		End If
		
		' Reached only after a successful delete, leaving the object as a blank Created record.
		ClearData(False)
		
		Exit Function
		
Delete_Err: 
		
		strErrorMsg = strErrorMsg & ErrorToString
		
	End Function
	
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim objRs As ADODB.Recordset
		
		On Error GoTo LoadDataFromDB_Err
		
		' The key is an Integer, so the concatenated condition holds only digits and an optional
		' minus sign.
		objRs = G_objService.DB_ExecSelectSQL("Select * From TsMBLAirFee Where MBLAirFeeID = " & lKey, False)
		
		' With no matching row the fields are left as they were and the caller decides what to do.
		If objRs.EOF = True Then
			objRs.Close()
			LoadDataFromDB = False
			Exit Function
			
		Else
			LoadDataFromDB = True
		End If
		
		strCarrierNo = G_objService.SB_MyTrim(objRs.Fields("CarrierNo").Value)
		lAreaTypeIdx = G_objService.SB_MyVal(objRs.Fields("AreaTypeIdx").Value)
		strIATAFeeGrpNo = G_objService.SB_MyTrim(objRs.Fields("IATAFeeGrpNo").Value)
		strAirFeeNote = G_objService.SB_MyTrim(objRs.Fields("AirFeeNote").Value)
		lValidFlag = G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value)
		dtValidFromDate = G_objService.DB_MyDate(objRs.Fields("ValidFromDate").Value)
		dtValieToDate = G_objService.DB_MyDate(objRs.Fields("ValieToDate").Value)
		objRs.Close()
		
		Exit Function
		
LoadDataFromDB_Err: 
		
		strErrorMsg = strErrorMsg & ErrorToString()
		' The recordset is closed only if it was created and is still open, because the error may
		' come before or after it is opened.
		If Not objRs Is Nothing AndAlso objRs.State <> ADODB.ObjectStateEnum.adStateClosed Then objRs.Close()
	End Function
	
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		
		strSQL = "Update TsMBLAirFee Set "
		strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
		strSQL = strSQL & "AreaTypeIdx=" & lAreaTypeIdx & ","
		strSQL = strSQL & "IATAFeeGrpNo='" & G_objService.SB_FormatSQLString(strIATAFeeGrpNo) & "',"
		strSQL = strSQL & "AirFeeNote='" & G_objService.SB_FormatSQLString(strAirFeeNote) & "',"
		strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
		' Dates are written as text in "yyyy-MM-dd HH:mm:ss" form; the default 1900-01-01 becomes
		' '1900-01-01 00:00:00'.
		strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ValieToDate='" & Format(dtValieToDate, "yyyy-MM-dd HH:mm:ss") & "'"
		strSQL = strSQL & " Where MBLAirFeeID=" & lMBLAirFeeID
		
		GetUpdateSQL = strSQL
	End Function
	
	''' <summary>
	''' The column list and the value list must stay in the same order. MBLAirFeeID is left out
	''' because the database assigns it and SaveToDB reads it back through DB_GetInsertID.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		
		strSQL = "Insert Into TsMBLAirFee ("
		strSQL = strSQL & "CarrierNo,"
		strSQL = strSQL & "AreaTypeIdx,"
		strSQL = strSQL & "IATAFeeGrpNo,"
		strSQL = strSQL & "AirFeeNote,"
		strSQL = strSQL & "ValidFlag,"
		strSQL = strSQL & "ValidFromDate,"
		strSQL = strSQL & "ValieToDate"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
		strSQL = strSQL & lAreaTypeIdx & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIATAFeeGrpNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAirFeeNote) & "',"
		strSQL = strSQL & lValidFlag & ","
		strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtValieToDate, "yyyy-MM-dd HH:mm:ss") & "'"
		strSQL = strSQL & ")"
		
		GetInsertSQL = strSQL
	End Function
	
	''' <summary>
	''' Resets every field to the blank-record defaults: ID -1, empty strings, zero numbers,
	''' 1900-01-01 dates and status Created.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Created
		
		lMBLAirFeeID = -1
		strCarrierNo = ""
		lAreaTypeIdx = 0
		strIATAFeeGrpNo = ""
		strAirFeeNote = ""
		lValidFlag = 0
		dtValidFromDate = CDate("1900-01-01")
		dtValieToDate = CDate("1900-01-01")
		
	End Sub
	
	
	Private Sub SetDefaultNew()
		
		ClearData(False)
	End Sub
	
	''' <summary>
	''' Only Saved changes, to Modified; Created, Modified and UnSaved stay as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		Select Case lObjStatus
			
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Created
				
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Modified
				
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Saved
				
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Modified
				
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_UnSaved
				
				
		End Select
	End Sub
	''' <summary>
	''' An empty group number becomes "IATA" plus the key, for example key 42 gives "IATA42". It is
	''' set in memory first and then written with a separate update.
	''' </summary>
	Private Sub CheckFeeGroupNo()
		Dim strSQL As String
		If Len(strIATAFeeGrpNo) = 0 Then
			strIATAFeeGrpNo = "IATA" & lMBLAirFeeID
			strSQL = "Update TsMBLAirFee Set IATAFeeGrpNo='" & strIATAFeeGrpNo & "'" & " Where MBLAirFeeID=" & lMBLAirFeeID
			G_objService.DB_ExecUpdateSQL(strSQL, False)
		End If
	End Sub
End Class
