' Keeps one row of the SvcOrderSea table in private fields and tracks whether it must be inserted,
' updated or left alone. SetService has to succeed first, because every database method goes
' through G_objService. LoadFromDB fills the fields and marks the object ObjLoaded. A setter that
' changes a value moves ObjLoaded to ObjModifyed through ChangeObjStatus. SaveToDB then chooses
' insert, update or no action from that status, and after an insert it links the new ID to an
' order bill. Failures return False and append text to ErrorMessage, which nothing here resets.
Option Strict Off
Option Explicit On 
Public Class SvcOrderSea
	Inherits CalvoBex.SysBaseCargo
	
	
	''' <summary>
	''' Drives SaveToDB: ObjOK inserts, ObjModifyed updates, ObjLoaded writes nothing, and any other
	''' value is an error.
	''' </summary>
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	Private strErrorMsg As String
	
	Public Sub New()
		' Starts with ID -1 and status ObjOK, so a fresh object is saved as an insert.
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' Stores the server only if its connection is open; on False, G_objService keeps whatever it
	''' held before.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
		
	End Function
	''' <summary>
	''' Callers can force a status here, for example ObjModifyed to make SaveToDB run an update;
	''' this setter does not go through ChangeObjStatus.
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
	
	''' <summary>
	''' -1 means no database row; a positive value comes from a load or an insert and is the target
	''' of updates and deletes.
	''' </summary>
	Private lOrderSeaID As Integer
	Private lContainerCount As Integer
	Private strAllContainerChar As String
	Private strAllSealCode As String
	Private strAllContainerCode As String
	Private strSeaConNote As String
	Private dtArgFromDate As Date
	Private dtArgToDate As Date
	Private lStatusContainerType As Integer
	Private strArgLocation As String
	Private strArgNote As String
	
	''' <summary>
	''' Unlike the other setters, changing the key does not mark the object modified, yet it
	''' redirects the Where clause of a later update.
	''' </summary>
	Public Property OrderSeaID() As Integer
		Get
			OrderSeaID = lOrderSeaID
		End Get
		Set(ByVal Value As Integer)
			
			lOrderSeaID = Value
			
		End Set
	End Property
	
	Public Property ContainerCount() As Integer
		Get
			ContainerCount = lContainerCount
		End Get
		Set(ByVal Value As Integer)
			' Assigning an equal value leaves the status alone, so rebinding unchanged data does
			' not cause an update.
			If lContainerCount <> Value Then
				lContainerCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property AllContainerChar() As String
		Get
			AllContainerChar = strAllContainerChar
		End Get
		Set(ByVal Value As String)
			If strAllContainerChar <> Value Then
				strAllContainerChar = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property AllSealCode() As String
		Get
			AllSealCode = strAllSealCode
		End Get
		Set(ByVal Value As String)
			If strAllSealCode <> Value Then
				strAllSealCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property AllContainerCode() As String
		Get
			AllContainerCode = strAllContainerCode
		End Get
		Set(ByVal Value As String)
			If strAllContainerCode <> Value Then
				strAllContainerCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SeaConNote() As String
		Get
			SeaConNote = strSeaConNote
		End Get
		Set(ByVal Value As String)
			If strSeaConNote <> Value Then
				strSeaConNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ArgFromDate() As Date
		Get
			ArgFromDate = dtArgFromDate
		End Get
		Set(ByVal Value As Date)
			If dtArgFromDate <> Value Then
				dtArgFromDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ArgToDate() As Date
		Get
			ArgToDate = dtArgToDate
		End Get
		Set(ByVal Value As Date)
			If dtArgToDate <> Value Then
				dtArgToDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StatusContainerType() As Integer
		Get
			StatusContainerType = lStatusContainerType
		End Get
		Set(ByVal Value As Integer)
			If lStatusContainerType <> Value Then
				lStatusContainerType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ArgLocation() As String
		Get
			ArgLocation = strArgLocation
		End Get
		Set(ByVal Value As String)
			If strArgLocation <> Value Then
				strArgLocation = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ArgNote() As String
		Get
			ArgNote = strArgNote
		End Get
		Set(ByVal Value As String)
			If strArgNote <> Value Then
				strArgNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' A negative key falls back to the current ID; if that is also negative, the function returns
	''' False at once and leaves the state untouched.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		
		If (lKey < 0) Then lKey = lOrderSeaID
		If lKey < 0 Then Exit Function
		
		LoadFromDB = False
		
		If G_objService.DB_IsConnect() Then
			
			If LoadDataFromDB(lKey) Then
				lOrderSeaID = lKey
				LoadFromDB = True
			Else
				GoTo L1
			End If
			
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		' The status is set only on success, so a freshly loaded object writes nothing until a
		' setter changes a value.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
		
		Exit Function
L1: 
		' A failed load wipes the fields and resets the ID to -1 with status ObjOK, so a later
		' SaveToDB would insert a blank row.
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
		
	End Function
	
	''' <summary>
	''' Prepares a copy that SaveToDB will insert as a new row. If this key is already loaded, it
	''' is not read again; otherwise the row is loaded. Either way the ID is reset to -1 and the
	''' status changes to ObjOK, so no update can reach the source row.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		If lKey < 0 Then lKey = lOrderSeaID
		
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lOrderSeaID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded Then 
			lOrderSeaID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjOK
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) Then 
			lOrderSeaID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjOK
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
		
	End Function
	
	''' <summary>
	''' lFromType and lBillKey are used only on the insert path, to link the new row; updates ignore
	''' them.
	''' </summary>
	Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
		On Error GoTo L1
		
		SaveToDB = False
		
		If G_objService.DB_IsConnect() Then
			
			Dim strSQL As String
			
			Select Case lObjStatus
				
				Case CalvoBex.SysConst.SysObjStatusConstants.ObjOK
					
					strSQL = GetInsertSQL()
					
					' The returned value is stored even when it is not positive, and the check
					' below treats zero or less as a failed insert.
					lOrderSeaID = G_objService.DB_GetInsertID(strSQL)
					
					If lOrderSeaID > 0 Then
						
						' Status and result are set before the link step. If the link fails, the
						' function returns False, but the row exists and the object stays
						' ObjLoaded with its new ID, so a retry writes nothing.
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
						
						SaveToDB = True
						
						' This links the new row to its order bill. It runs only after the insert
						' returned a positive ID.
						If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, CalvoBex.SysConst.SvcIDOrderBillConstants.SvcOrderbillIDSeaOrder, lBillKey, lOrderSeaID)) Then
							strErrorMsg = "关联单据错误!"
							GoTo L1
						End If
						
					Else
						
						strErrorMsg = "新增数据错误!"
						GoTo L1
						
					End If
					
				Case CalvoBex.SysConst.SysObjStatusConstants.ObjModifyed
					
					strSQL = GetUpdateSQL()
					
					If G_objService.DB_ExecUpdateSQL(strSQL) Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
					
				' Nothing has changed since the load, so the save succeeds without a database
				' call.
				Case CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
					
					SaveToDB = True
					
				' Covers ObjDeleted and any unknown status.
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
	
	''' <summary>
	''' Uses the same key fallback as LoadFromDB, but records a message when no key is available.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		
		If (lKey < 0) Then lKey = lOrderSeaID
		
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		
		If G_objService.DB_IsConnect Then
			
			Dim strSQL As String
			
			' The key is an Integer, so only digits go into the statement, for example "Delete
			' SvcOrderSea Where OrderSeaID=42".
			strSQL = "Delete SvcOrderSea" & " Where " & "OrderSeaID" & "=" & "" & lKey & ""
			
			If G_objService.DB_ExecUpdateSQL(strSQL) Then
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjOK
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
		
		' Reached only after a successful delete; it resets the fields and sets the ID to -1, so
		' the object can be reused as a new record.
		Call ClearData()
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
		
	End Function
	
	''' <summary>
	''' Writes the private fields directly instead of using the setters, so reading does not change
	''' the status; LoadFromDB sets ObjLoaded afterwards.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0
		
		LoadDataFromDB = False
		
		Dim objRs As ADODB.Recordset
		objRs = G_objService.DB_ExecSelectSQL("Select * From SvcOrderSea" & " Where OrderSeaID" & "=" & "" & lKey & "")
		' No matching row returns False, and LoadFromDB then clears the object.
		If objRs.EOF Then
			LoadDataFromDB = False
			objRs.Close()
			Exit Function
		End If
		
		LoadDataFromDB = True
		
		lContainerCount = G_objService.SB_MyVal(objRs.Fields("ContainerCount").Value)
		strAllContainerChar = G_objService.SB_MyTrim(objRs.Fields("AllContainerChar").Value)
		strAllSealCode = G_objService.SB_MyTrim(objRs.Fields("AllSealCode").Value)
		strAllContainerCode = G_objService.SB_MyTrim(objRs.Fields("AllContainerCode").Value)
		strSeaConNote = G_objService.SB_MyTrim(objRs.Fields("SeaConNote").Value)
		dtArgFromDate = G_objService.DB_MyDate(objRs.Fields("ArgFromDate").Value)
		dtArgToDate = G_objService.DB_MyDate(objRs.Fields("ArgToDate").Value)
		lStatusContainerType = G_objService.SB_MyVal(objRs.Fields("StatusContainerType").Value)
		strArgLocation = G_objService.SB_MyTrim(objRs.Fields("ArgLocation").Value)
		strArgNote = G_objService.SB_MyTrim(objRs.Fields("ArgNote").Value)
		
		objRs.Close()
		
		Exit Function
L0: 
		strErrorMsg = strErrorMsg & ErrorToString()
		' objRs is Nothing if the select itself raised, so it is checked before closing.
		If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Strings pass through SB_FormatSQLString inside quotes, dates use the pattern yyyy-MM-dd
	''' HH:mm:ss, and numbers go in bare; a ContainerCount of 3 gives "ContainerCount=3,". Only the
	''' row with the current lOrderSeaID is updated.
	''' </summary>
	Private Function GetUpdateSQL() As String
		
		CheckData()
		
		Dim strSQL As String
		
		strSQL = "Update SvcOrderSea" & " Set "
		
		strSQL = strSQL & "ContainerCount" & "=" & lContainerCount & ","
		strSQL = strSQL & "AllContainerChar" & "=" & "'" & G_objService.SB_FormatSQLString(strAllContainerChar) & "'" & ","
		strSQL = strSQL & "AllSealCode" & "=" & "'" & G_objService.SB_FormatSQLString(strAllSealCode) & "'" & ","
		strSQL = strSQL & "AllContainerCode" & "=" & "'" & G_objService.SB_FormatSQLString(strAllContainerCode) & "'" & ","
		strSQL = strSQL & "SeaConNote" & "=" & "'" & G_objService.SB_FormatSQLString(strSeaConNote) & "'" & ","
		strSQL = strSQL & "ArgFromDate" & "=" & "'" & Format(dtArgFromDate, "yyyy-MM-dd HH:mm:ss") & "'" & ","
		strSQL = strSQL & "ArgToDate" & "=" & "'" & Format(dtArgToDate, "yyyy-MM-dd HH:mm:ss") & "'" & ","
		strSQL = strSQL & "StatusContainerType" & "=" & lStatusContainerType & ","
		strSQL = strSQL & "ArgLocation" & "=" & "'" & G_objService.SB_FormatSQLString(strArgLocation) & "'" & ","
		strSQL = strSQL & "ArgNote" & "=" & "'" & G_objService.SB_FormatSQLString(strArgNote) & "'"
		
		strSQL = strSQL & " Where OrderSeaID=" & lOrderSeaID & ""
		
		GetUpdateSQL = strSQL
		
	End Function
	
	''' <summary>
	''' The column list and the Values list must stay in the same order. OrderSeaID is omitted
	''' because the new ID is read back by DB_GetInsertID.
	''' </summary>
	Private Function GetInsertSQL() As String
		
		CheckData()
		
		Dim strSQL As String
		
		strSQL = "Insert Into SvcOrderSea ("
		
		strSQL = strSQL & "ContainerCount" & ","
		strSQL = strSQL & "AllContainerChar" & ","
		strSQL = strSQL & "AllSealCode" & ","
		strSQL = strSQL & "AllContainerCode" & ","
		strSQL = strSQL & "SeaConNote" & ","
		strSQL = strSQL & "ArgFromDate" & ","
		strSQL = strSQL & "ArgToDate" & ","
		strSQL = strSQL & "StatusContainerType" & ","
		strSQL = strSQL & "ArgLocation" & ","
		strSQL = strSQL & "ArgNote"
		
		strSQL = strSQL & ") Values("
		
		strSQL = strSQL & lContainerCount & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllContainerChar) & "'" & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllSealCode) & "'" & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllContainerCode) & "'" & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSeaConNote) & "'" & ","
		strSQL = strSQL & "'" & Format(dtArgFromDate, "yyyy-MM-dd HH:mm:ss") & "'" & ","
		strSQL = strSQL & "'" & Format(dtArgToDate, "yyyy-MM-dd HH:mm:ss") & "'" & ","
		strSQL = strSQL & lStatusContainerType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArgLocation) & "'" & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArgNote) & "'"
		
		strSQL = strSQL & ")"
		
		GetInsertSQL = strSQL
		
	End Function
	
	''' <summary>
	''' Resets the status to ObjOK and the ID to -1, and sets both dates to one fixed default;
	''' ErrorMessage is not cleared.
	''' </summary>
	Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
		
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjOK
		
		lOrderSeaID = -1
		lContainerCount = 0
		strAllContainerChar = ""
		strAllSealCode = ""
		strAllContainerCode = ""
		strSeaConNote = ""
		dtArgFromDate = "1900-01-01"
		dtArgToDate = "1900-01-01"
		lStatusContainerType = 0
		strArgLocation = ""
		strArgNote = ""
		
	End Sub
	
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub
	
	''' <summary>
	''' Only ObjLoaded moves to ObjModifyed. ObjOK stays, so an edited new object is still inserted,
	''' and ObjModifyed and ObjDeleted are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.ObjOK
			Case CalvoBex.SysConst.SysObjStatusConstants.ObjModifyed
			Case CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjModifyed
			Case CalvoBex.SysConst.SysObjStatusConstants.ObjDeleted
		End Select
		
	End Sub
	
	
	
	Private Sub CheckData()
		
		
	End Sub
	
	
End Class
