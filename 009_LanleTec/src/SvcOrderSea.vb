' Holds one SvcOrderSea row in memory as private fields behind properties and moves it to and from
' the database through G_objService, which SetService must set to a connected service before any
' load, save or delete. A setter that really changes a value calls ChangeObjStatus, and SaveToDB
' uses the resulting status to choose between INSERT, UPDATE or no work. LoadFromDB reads a row
' through LoadDataFromDB and marks it SO_LOADED. CopyFromDB and Delete are built on LoadFromDB.
' Failures return False and leave their text in ErrorMessage.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcOrderSea
Inherits SysBaseCargo
	
	'订单海运服务(货柜号)表
	'需要初始化引用的服务名
	
	Private lObjStatus As SysObjStatusConstants
	''' <summary>
	''' Each failure path appends to this text and nothing in this class resets it, so messages from
	''' earlier calls stay in front of newer ones.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' Value -1 means no row. It is the default key for LoadFromDB, CopyFromDB and Delete, and the
	''' WHERE key of the UPDATE. After an INSERT it takes the value returned by DB_GetInsertID.
	''' </summary>
	Private lOrderSeaID As Integer
	Private lContainerCount As Integer
	Private strAllContainerChar As String
	Private strAllSealCode As String
	Private strAllContainerCode As String
	Private strSeaConNote As String
	Private dtArgFromDate As Date
	Private dtArgToDate As Date
	Private strArgLocation As String
	Private strArgNote As String
	Private cCon20GPCount As Decimal
	Private cCon40GPCount As Decimal
	Private cCon40HCCount As Decimal
	Private cConWTCount As Decimal
	Private lStatusContainerType As Integer
	
	
	Public Sub New()
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' G_objService is replaced only when the given service reports a connection. On False the
	''' previous service, if any, stays in use.
	''' </summary>
	Public Function SetService(ByRef objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect() = True Then
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function
	
	''' <summary>
	''' The setter writes the status without going through ChangeObjStatus, so a caller can force a
	''' state directly, for example SO_NEW to make SaveToDB insert.
	''' </summary>
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set( Value As SysObjStatusConstants)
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
	''' Unlike the other setters, this one does not call ChangeObjStatus. Setting only the key on a
	''' loaded object leaves it SO_LOADED, so SaveToDB writes nothing.
	''' </summary>
	Public Property OrderSeaID() As Integer
		Get
			Return lOrderSeaID
		End Get
		Set( Value As Integer)
			lOrderSeaID = Value
		End Set
	End Property
	''' <summary>
	''' Every data setter below follows this pattern: assigning the value already held leaves the
	''' status untouched, and only a real change can move SO_LOADED to SO_CHANGED.
	''' </summary>
	Public Property ContainerCount() As Integer
		Get
			Return lContainerCount
		End Get
		Set( Value As Integer)
			If lContainerCount <> Value Then
				lContainerCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property AllContainerChar() As String
		Get
			Return strAllContainerChar
		End Get
		Set( Value As String)
			If strAllContainerChar <> Value Then
				strAllContainerChar = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property AllSealCode() As String
		Get
			Return strAllSealCode
		End Get
		Set( Value As String)
			If strAllSealCode <> Value Then
				strAllSealCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property AllContainerCode() As String
		Get
			Return strAllContainerCode
		End Get
		Set( Value As String)
			If strAllContainerCode <> Value Then
				strAllContainerCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property SeaConNote() As String
		Get
			Return strSeaConNote
		End Get
		Set( Value As String)
			If strSeaConNote <> Value Then
				strSeaConNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ArgFromDate() As Date
		Get
			Return dtArgFromDate
		End Get
		Set( Value As Date)
			If dtArgFromDate <> Value Then
				dtArgFromDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ArgToDate() As Date
		Get
			Return dtArgToDate
		End Get
		Set( Value As Date)
			If dtArgToDate <> Value Then
				dtArgToDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ArgLocation() As String
		Get
			Return strArgLocation
		End Get
		Set( Value As String)
			If strArgLocation <> Value Then
				strArgLocation = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ArgNote() As String
		Get
			Return strArgNote
		End Get
		Set( Value As String)
			If strArgNote <> Value Then
				strArgNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property Con20GPCount() As Decimal
		Get
			Return cCon20GPCount
		End Get
		Set( Value As Decimal)
			If cCon20GPCount <> Value Then
				cCon20GPCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property Con40GPCount() As Decimal
		Get
			Return cCon40GPCount
		End Get
		Set( Value As Decimal)
			If cCon40GPCount <> Value Then
				cCon40GPCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property Con40HCCount() As Decimal
		Get
			Return cCon40HCCount
		End Get
		Set( Value As Decimal)
			If cCon40HCCount <> Value Then
				cCon40HCCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ConWTCount() As Decimal
		Get
			Return cConWTCount
		End Get
		Set( Value As Decimal)
			If cConWTCount <> Value Then
				cConWTCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property StatusContainerType() As Integer
		Get
			Return lStatusContainerType
		End Get
		Set( Value As Integer)
			If lStatusContainerType <> Value Then
				lStatusContainerType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	
	
	
	''' <summary>
	''' With no argument the current OrderSeaID is used. If both are negative, it returns False
	''' without touching fields or ErrorMessage, as on a fresh object where OrderSeaID is -1.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		
		
		Dim bFind As Boolean
		
		On Error GoTo ErrorHandler
		
		If lKey < 0 Then
			lKey = lOrderSeaID
		End If
		
		If lKey < 0 Then
			Return False
		End If
		
		'装入数据
		bFind = False
		If G_objService.DB_IsConnect() = True Then
			' LoadDataFromDB writes fields one by one, so a missing row or a failed column read
			' jumps to ErrorHandler. There ClearData wipes any half-loaded values.
			If LoadDataFromDB(lKey) = True Then
				lOrderSeaID = lKey
				bFind = True
			Else
				GoTo ErrorHandler
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
		' The status is set directly, not through ChangeObjStatus, so the freshly read values
		' count as unchanged.
		lObjStatus = SysObjStatusConstants.SO_LOADED
		Return bFind
		
ErrorHandler: 
		' This reset also sets OrderSeaID to -1 and status to 0, so after a failed load the object
		' no longer refers to any row.
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	
	''' <summary>
	''' Loads a row and then detaches it: OrderSeaID becomes -1 and the status becomes 0, the same
	''' values ClearData uses, so the fields can serve as the start of another record. If the load
	''' fails, LoadFromDB has already cleared the fields.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		Dim bOK As Boolean
		If lKey < 0 Then
			lKey = lOrderSeaID
		End If
		If lKey < 0 Then
			Return False
		End If
		' When this key is already loaded, the fields in memory are reused without reading the
		' database again. Like the load path below, this path drops OrderSeaID.
		If lKey = lOrderSeaID And lObjStatus = SysObjStatusConstants.SO_LOADED Then
			lOrderSeaID = - 1
			lObjStatus = 0
			Return True
		End If
		
		bOK = LoadFromDB(lKey)
		If bOK = True Then
			lOrderSeaID = - 1
			lObjStatus = 0
			Return True
		Else
			Return False
		End If
		
	End Function
	
	''' <summary>
	''' Status SO_NEW runs an INSERT, SO_CHANGED an UPDATE keyed on OrderSeaID, and SO_LOADED
	''' succeeds without touching the database. Any other status, such as SO_EDITING, fails with a
	''' message.
	''' </summary>
	Public Function SaveToDB() As Boolean
		Dim sSql As String
		
		On Error GoTo ErrorHandler
		
		If G_objService.DB_IsConnect() = True Then
			Select Case lObjStatus
				Case SysObjStatusConstants.SO_NEW
					
					sSql = GetInsertSQL()
					' The key is assigned before it is checked. On a result of zero or less, the
					' object keeps that value and stays SO_NEW.
					lOrderSeaID = G_objService.DB_GetInsertID(sSql, False)
					
					If lOrderSeaID > 0 Then
						lObjStatus = SysObjStatusConstants.SO_LOADED
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo ErrorHandler
					End If
					
				Case SysObjStatusConstants.SO_CHANGED
					
					sSql = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(sSql, False) = True Then
						lObjStatus = SysObjStatusConstants.SO_LOADED
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo ErrorHandler
					End If
					
				Case SysObjStatusConstants.SO_LOADED
					
					SaveToDB = True
					
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo ErrorHandler
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
		
		' Leaves before the handler label so a successful save does not append an error text and
		' return False.
		Exit Function
		
ErrorHandler: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim sSql As String
		
		On Error GoTo ErrorHandler
		
		If lKey < 0 Then
			lKey = lOrderSeaID
		End If
		
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		' The row is read into a second object first, so the fields in memory stay. A missing row
		' returns False before anything is deleted.
		Dim objChk As New SvcOrderSea
		' The check object must share this object's service, because a new instance starts without
		' one.
		objChk.SetService(G_objService)
		If objChk.LoadFromDB(lKey) = False Then
			strErrorMsg = "LoadDataFromDB错误!"
			Return False
		End If
		
		If G_objService.DB_IsConnect() = True Then
			
			' The key is an Integer turned into text by CStr, so only digits and a sign can reach
			' this SQL.
			sSql = "Delete From SvcOrderSea Where OrderSeaID= " & CStr(lKey)
			If G_objService.DB_ExecUpdateSQL(sSql, False) = True Then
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
		
		' After deleting its own row the fields go back to defaults, including OrderSeaID = -1.
		If lKey = lOrderSeaID Then ClearData()
		Exit Function
		
' Unlike LoadFromDB, this handler does not clear the fields, so a failed delete keeps the values
' in memory.
ErrorHandler: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	
	''' <summary>
	''' Fills every data field except OrderSeaID, which LoadFromDB sets once this returns True. An
	''' empty result returns False with no message added.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim rsTmp As ADODB.Recordset
		
		On Error GoTo ErrorHandler
		
		rsTmp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderSea Where OrderSeaID= " & CStr(lKey), False)
		
		With rsTmp
			If .EOF Then
				LoadDataFromDB = False
				.Close()
				Exit Function
			End If
			' The result is set to True before the fields are read. The handler's Return False
			' overrides it if any column read raises an error.
			LoadDataFromDB = True
			
			' Each column passes through a service helper matching its type: SB_MyVal for numbers,
			' SB_MyTrim for text and DB_MyDate for dates.
			lContainerCount = G_objService.SB_MyVal(.Fields("ContainerCount").Value)
			strAllContainerChar = G_objService.SB_MyTrim(.Fields("AllContainerChar").Value)
			strAllSealCode = G_objService.SB_MyTrim(.Fields("AllSealCode").Value)
			strAllContainerCode = G_objService.SB_MyTrim(.Fields("AllContainerCode").Value)
			strSeaConNote = G_objService.SB_MyTrim(.Fields("SeaConNote").Value)
			dtArgFromDate = G_objService.DB_MyDate(.Fields("ArgFromDate").Value)
			dtArgToDate = G_objService.DB_MyDate(.Fields("ArgToDate").Value)
			strArgLocation = G_objService.SB_MyTrim(.Fields("ArgLocation").Value)
			strArgNote = G_objService.SB_MyTrim(.Fields("ArgNote").Value)
			cCon20GPCount = G_objService.SB_MyVal(.Fields("Con20GPCount").Value)
			cCon40GPCount = G_objService.SB_MyVal(.Fields("Con40GPCount").Value)
			cCon40HCCount = G_objService.SB_MyVal(.Fields("Con40HCCount").Value)
			cConWTCount = G_objService.SB_MyVal(.Fields("ConWTCount").Value)
			lStatusContainerType = G_objService.SB_MyVal(.Fields("StatusContainerType").Value)
			
			
		End With
		
		rsTmp.Close()
		Exit Function
		
ErrorHandler: 
		strErrorMsg = strErrorMsg & ErrorToString()
		' rsTmp may still be Nothing here if DB_ExecSelectSQL itself raised the error, so it is
		' checked before its state is read.
		If Not rsTmp Is Nothing Then
			If rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
		End If
		Return False
	End Function
	
	''' <summary>
	''' Strings are quoted after SB_FormatSQLString, numbers are written bare through CStr, and
	''' dates use a fixed pattern. For example, the default ArgFromDate becomes ArgFromDate
	''' ='1900-01-01 00:00:00'.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim sUpdateSQL As String
		
		
		sUpdateSQL = "Update SvcOrderSea Set "
		sUpdateSQL = sUpdateSQL & "ContainerCount =" & CStr(lContainerCount) & ","
		sUpdateSQL = sUpdateSQL & "AllContainerChar ='" & G_objService.SB_FormatSQLString(strAllContainerChar) & "',"
		sUpdateSQL = sUpdateSQL & "AllSealCode ='" & G_objService.SB_FormatSQLString(strAllSealCode) & "',"
		sUpdateSQL = sUpdateSQL & "AllContainerCode ='" & G_objService.SB_FormatSQLString(strAllContainerCode) & "',"
		sUpdateSQL = sUpdateSQL & "SeaConNote ='" & G_objService.SB_FormatSQLString(strSeaConNote) & "',"
		sUpdateSQL = sUpdateSQL & "ArgFromDate ='" & Format(dtArgFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
		sUpdateSQL = sUpdateSQL & "ArgToDate ='" & Format(dtArgToDate, "yyyy-MM-dd HH:mm:ss") & "',"
		sUpdateSQL = sUpdateSQL & "ArgLocation ='" & G_objService.SB_FormatSQLString(strArgLocation) & "',"
		sUpdateSQL = sUpdateSQL & "ArgNote ='" & G_objService.SB_FormatSQLString(strArgNote) & "',"
		sUpdateSQL = sUpdateSQL & "Con20GPCount =" & CStr(cCon20GPCount) & ","
		sUpdateSQL = sUpdateSQL & "Con40GPCount =" & CStr(cCon40GPCount) & ","
		sUpdateSQL = sUpdateSQL & "Con40HCCount =" & CStr(cCon40HCCount) & ","
		sUpdateSQL = sUpdateSQL & "ConWTCount =" & CStr(cConWTCount) & ","
		' The last column has no trailing comma, so the text runs straight into the WHERE clause.
		sUpdateSQL = sUpdateSQL & "StatusContainerType =" & CStr(lStatusContainerType) & ""
		sUpdateSQL = sUpdateSQL & " Where OrderSeaID =" & CStr(lOrderSeaID)
		Return sUpdateSQL
		
	End Function
	
	''' <summary>
	''' The column list and the value list must keep the same order and count, 14 each. OrderSeaID
	''' is left out, and the new key comes back through DB_GetInsertID in SaveToDB.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim sUpdateSQL As String
		
		
		sUpdateSQL = "Insert Into SvcOrderSea ("
		sUpdateSQL = sUpdateSQL & "ContainerCount,"
		sUpdateSQL = sUpdateSQL & "AllContainerChar,"
		sUpdateSQL = sUpdateSQL & "AllSealCode,"
		sUpdateSQL = sUpdateSQL & "AllContainerCode,"
		sUpdateSQL = sUpdateSQL & "SeaConNote,"
		sUpdateSQL = sUpdateSQL & "ArgFromDate,"
		sUpdateSQL = sUpdateSQL & "ArgToDate,"
		sUpdateSQL = sUpdateSQL & "ArgLocation,"
		sUpdateSQL = sUpdateSQL & "ArgNote,"
		sUpdateSQL = sUpdateSQL & "Con20GPCount,"
		sUpdateSQL = sUpdateSQL & "Con40GPCount,"
		sUpdateSQL = sUpdateSQL & "Con40HCCount,"
		sUpdateSQL = sUpdateSQL & "ConWTCount,"
		sUpdateSQL = sUpdateSQL & "StatusContainerType"
		sUpdateSQL = sUpdateSQL & ") Values("
		sUpdateSQL = sUpdateSQL & CStr(lContainerCount) & ","
		sUpdateSQL = sUpdateSQL & "'" & G_objService.SB_FormatSQLString(strAllContainerChar) & "',"
		sUpdateSQL = sUpdateSQL & "'" & G_objService.SB_FormatSQLString(strAllSealCode) & "',"
		sUpdateSQL = sUpdateSQL & "'" & G_objService.SB_FormatSQLString(strAllContainerCode) & "',"
		sUpdateSQL = sUpdateSQL & "'" & G_objService.SB_FormatSQLString(strSeaConNote) & "',"
		sUpdateSQL = sUpdateSQL & "'" & Format(dtArgFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
		sUpdateSQL = sUpdateSQL & "'" & Format(dtArgToDate, "yyyy-MM-dd HH:mm:ss") & "',"
		sUpdateSQL = sUpdateSQL & "'" & G_objService.SB_FormatSQLString(strArgLocation) & "',"
		sUpdateSQL = sUpdateSQL & "'" & G_objService.SB_FormatSQLString(strArgNote) & "',"
		sUpdateSQL = sUpdateSQL & CStr(cCon20GPCount) & ","
		sUpdateSQL = sUpdateSQL & CStr(cCon40GPCount) & ","
		sUpdateSQL = sUpdateSQL & CStr(cCon40HCCount) & ","
		sUpdateSQL = sUpdateSQL & CStr(cConWTCount) & ","
		sUpdateSQL = sUpdateSQL & CStr(lStatusContainerType) & ""
		sUpdateSQL = sUpdateSQL & ")"
		Return sUpdateSQL
		
	End Function
	
	''' <summary>
	''' Numeric defaults are -1 for ContainerCount and StatusContainerType and 0 for the four
	''' container counts. Dates default to 1900-01-01 and strings to empty. An INSERT of an
	''' untouched object writes these values.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		lObjStatus = 0
		lOrderSeaID = -1
		lContainerCount = -1
		strAllContainerChar = ""
		strAllSealCode = ""
		strAllContainerCode = ""
		strSeaConNote = ""
		dtArgFromDate = CDate("1900-01-01")
		dtArgToDate = CDate("1900-01-01")
		strArgLocation = ""
		strArgNote = ""
		cCon20GPCount = 0
		cCon40GPCount = 0
		cCon40HCCount = 0
		cConWTCount = 0
		lStatusContainerType = -1
		
	End Sub
	
	Private Sub SetDefaultNew()
		ClearData()
	End Sub
	
	''' <summary>
	''' Only SO_LOADED moves to SO_CHANGED. A new object stays SO_NEW so SaveToDB still inserts it.
	''' For example, loading a row, setting ArgNote to a new text and saving runs one UPDATE and
	''' returns the status to SO_LOADED.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysObjStatusConstants.SO_NEW
				
			Case SysObjStatusConstants.SO_CHANGED
				
			Case SysObjStatusConstants.SO_LOADED
				lObjStatus = SysObjStatusConstants.SO_CHANGED
				
			Case SysObjStatusConstants.SO_EDITING
				
		End Select
	End Sub
End Class
