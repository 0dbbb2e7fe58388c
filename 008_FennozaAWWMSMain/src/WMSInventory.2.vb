' Keeps one inventory-count header row of the WMSInventory table in memory and builds the count
' rows that sit beneath it. A status field drives saving: ClearData sets New, LoadFromDB sets
' Load, a real change through most setters moves Load to Change, and SaveToDB picks INSERT or
' UPDATE from that status and then returns it to Load. SetService must succeed first, because
' every database call goes through G_objService, which it assigns. The MakeInvent* methods find or
' create the count-pallet, count-pallet-line and count-item-line rows for a count.
' MakeInventCheck, MakeInventOver and MakeInventOverCancel classify differences and close or
' reopen a count by its ID.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports CalvoBex.SysDBAction


''' <summary>
''' The constructor runs ClearData, so a fresh instance starts with status New and InventoryID -1
''' rather than the zero defaults of its fields.
''' </summary>
Public Class WMSInventory
	Inherits CalvoBex.SysBaseCargo
	
	''' <summary>
	''' ClearData replaces this 0 with SysObjStatusNew during construction, so this starting value
	''' is never observed from outside.
	''' </summary>
	Dim lObjStatus As SysObjStatusConstants = 0
	''' <summary>
	''' Failure paths assign a message and then append ErrorToString(). ClearData does not reset
	''' this field, so a message can still be in ErrorMessage after later calls succeed.
	''' </summary>
	Dim strErrorMsg As String = ""
	
	''' <summary>
	''' -1 marks an unsaved record. LoadFromDB, CopyFromDB and Delete treat a negative key argument
	''' as "use this value".
	''' </summary>
	Private lInventoryID As Integer
	Private strInventoryPersonNo As String
	Private dtInventoryDate As Date
	Private strCustomerNo As String
	Private strDepartmentNo As String
	Private strNote As String
	Private strWareHouseNo As String
	Private strInventoryCode As String
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	''' <summary>
	''' A value above 0 marks the count as finished. SubCheckDelete and MakeInventOver refuse to act
	''' on such a count, and MakeInventOverCancel requires it.
	''' </summary>
	Private lOverFlag As Integer
       Private dtOverDate As Date
	Private strOverPersonNo As String
	''' <summary>
	''' ClearData sets this and the next two link IDs to -1, not 0, when no related record is
	''' attached.
	''' </summary>
	Private lInMainID As Integer
	Private lOutMainID As Integer
	Private lOutPreMainID As Integer
	Private lInventoryType As Integer
	Private strInventoryBarCode As String
       ''' <summary>
       ''' Backing field for the default property below. It is not loaded, saved or cleared with the
       ''' record fields.
       ''' </summary>
       Private _scanInventByPallet As Boolean

       Public Sub New()
           Call SetDefaultNew()
       End Sub

       ''' <summary>
       ''' Both accessors read and write the one Boolean whatever index arguments are passed.
       ''' Setting it does not call ChangeObjStatus.
       ''' </summary>
       Default Public Property ScanInventByPallet(ByVal lInventoryID As Integer, ByVal strBarCode1 As String, ByVal strBarCode2 As String, ByVal strBarCode3 As String) As Boolean
           Get
               ScanInventByPallet = _scanInventByPallet
           End Get
           Set(ByVal value As Boolean)
               _scanInventByPallet = value
           End Set
       End Property

       ''' <summary>
       ''' The service is stored only when it reports a live connection. On False, any earlier
       ''' G_objService stays in place.
       ''' </summary>
       Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
           If objSvc.DB_IsConnect Then
               G_objService = objSvc
               SetService = True
           Else
               SetService = False
           End If
       End Function
       ''服务器对象生命周期
       Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
           Get
               ObjStatus = lObjStatus
           End Get
           Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
               ' This setter writes the status directly and skips ChangeObjStatus. A caller can
               ' force Change, for example, so that the next SaveToDB issues an UPDATE.
               If lObjStatus <> Value Then
                   lObjStatus = Value
               End If
           End Set
       End Property

       ''错误信息
       Public ReadOnly Property ErrorMessage() As String
           Get
               ErrorMessage = strErrorMsg
           End Get
       End Property

       ''信息
       Public Property InventoryID() As Integer
           Get
               InventoryID = lInventoryID
           End Get
           Set(ByVal value As Integer)
               ' Unlike the other setters, this one does not mark the object changed. If the
               ' status is already Change, the next UPDATE targets whatever ID was set here.
               lInventoryID = value
           End Set
       End Property

       Public Property InventoryPersonNo() As String
           Get
               InventoryPersonNo = strInventoryPersonNo
           End Get
           Set(ByVal Value As String)
               ' Each setter compares before assigning, so writing back the current value keeps a
               ' loaded object in Load and SaveToDB then skips the database.
               If strInventoryPersonNo <> Value Then
                   strInventoryPersonNo = Value
                   Call ChangeObjStatus()
               End If
           End Set
       End Property

       Public Property InventoryDate() As Date
           Get
               InventoryDate = dtInventoryDate
           End Get
           Set(ByVal Value As Date)
               ' The date setters follow the same rule. Only a different value turns Load into
               ' Change.
               If dtInventoryDate <> Value Then
                   dtInventoryDate = Value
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

       Public Property Note() As String
           Get
               Note = strNote
           End Get
           Set(ByVal Value As String)
               If strNote <> Value Then
                   strNote = Value
                   Call ChangeObjStatus()
               End If
           End Set
       End Property

       Public Property WareHouseNo() As String
           Get
               WareHouseNo = strWareHouseNo
           End Get
           Set(ByVal Value As String)
               If strWareHouseNo <> Value Then
                   strWareHouseNo = Value
                   Call ChangeObjStatus()
               End If
           End Set
       End Property

       Public Property InventoryCode() As String
           Get
               InventoryCode = strInventoryCode
           End Get
           Set(ByVal Value As String)
               If strInventoryCode <> Value Then
                   strInventoryCode = Value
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

       Public Property InMainID() As Integer
           Get
               InMainID = lInMainID
           End Get
           Set(ByVal Value As Integer)
               If lInMainID <> Value Then
                   lInMainID = Value
                   Call ChangeObjStatus()
               End If
           End Set
       End Property

       Public Property OutMainID() As Integer
           Get
               OutMainID = lOutMainID
           End Get
           Set(ByVal Value As Integer)
               If lOutMainID <> Value Then
                   lOutMainID = Value
                   Call ChangeObjStatus()
               End If
           End Set
       End Property

       Public Property OutPreMainID() As Integer
           Get
               OutPreMainID = lOutPreMainID
           End Get
           Set(ByVal Value As Integer)
               If lOutPreMainID <> Value Then
                   lOutPreMainID = Value
                   Call ChangeObjStatus()
               End If
           End Set
       End Property

       Public Property InventoryType() As Integer
           Get
               InventoryType = lInventoryType
           End Get
           Set(ByVal Value As Integer)
               If lInventoryType <> Value Then
                   lInventoryType = Value
                   Call ChangeObjStatus()
               End If
           End Set
       End Property

       Public Property InventoryBarCode() As String
           Get
               InventoryBarCode = strInventoryBarCode
           End Get
           Set(ByVal Value As String)
               If strInventoryBarCode <> Value Then
                   strInventoryBarCode = Value
                   Call ChangeObjStatus()
               End If
           End Set
       End Property

       ''公开动作
	Public Function LoadFromDB(Optional ByVal lKey As Integer = - 1) As Boolean
		
		' Any runtime error in the body also lands in L1. L1 clears every field, so a failed load
		' drops unsaved edits as well as the old ID.
		On Error GoTo L1
		Dim bSuccess As Boolean
		
		
		' With the default -1 the current ID is reloaded. If the object is still unsaved (ID -1),
		' the second check exits with False, writes no message and leaves the fields untouched.
		If lKey < 0 Then lKey = lInventoryID
		If lKey < 0 Then Exit Function
		
		bSuccess = False
		
		If G_objService.DB_IsConnect Then
			
			' LoadDataFromDB fills the fields straight from the row. It returns False when no row
			' has that key, and that case goes through the same clearing path as an exception.
			bSuccess = LoadDataFromDB(lKey)
			If bSuccess = False Then GoTo L1
			' The key is stored only after the row was read, so a failed load never leaves a
			' half-set ID; ClearData sets it back to -1 instead.
			lInventoryID = lKey
			
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		' Setting Load here drops any pending Change, because the fields now mirror the database
		' row.
		lObjStatus = SysObjStatusLoad
		
		LoadFromDB = bSuccess
		
		Exit Function

L1: 
           Call ClearData()
           strErrorMsg = strErrorMsg & ErrorToString()
		
		LoadFromDB = False
	End Function
	
	''' <summary>
	''' Turns the record into an unsaved copy. If it is already loaded with the same key, it is
	''' not reread: the ID is dropped to -1 and the state changes, until the insert in SaveToDB.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = - 1) As Boolean
		
		' When the key differs or the object is not in Load, LoadFromDB rereads the record. If
		' that read fails, LoadFromDB has already cleared this object before False is returned.
		If lKey < 0 Then lKey = lInventoryID
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lInventoryID And lObjStatus = SysObjStatusLoad Then 
			lInventoryID = - 1
			lObjStatus = SysObjStatusNew
			CopyFromDB = True
		Else
			If LoadFromDB(lKey) Then
				lInventoryID = - 1
				lObjStatus = SysObjStatusNew
				CopyFromDB = True
			Else
				CopyFromDB = False
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Saving follows the status. New inserts a row and takes its new key, Change updates the row
	''' with the current ID, and Load returns True without touching the database. For example, a
	''' fresh object saved once gets its codes generated, the insert returns a key such as 57,
	''' InventoryID becomes 57, and a second SaveToDB with no edits does nothing.
	''' </summary>
	Public Function SaveToDB() As Boolean
		
		On Error GoTo L2
		
		Dim strSQL As String
		
		If G_objService.DB_IsConnect Then
			
			Select Case lObjStatus
				Case SysObjStatusNew
                       ' Flow numbers are generated only for empty codes, so a code set by the
                       ' caller before the first save is kept.
                       Call SubSetFlowNo()
                       strSQL = GetInsertSQL()
                       ' The insert text has no InventoryID column. The key comes back from
                       ' DB_GetInsertID, and any value of 0 or below counts as a failed insert and
                       ' stays in InventoryID.
                       lInventoryID = G_objService.DB_GetInsertID(strSQL, False)
                       If lInventoryID > 0 Then
                           lObjStatus = SysObjStatusLoad
                           SaveToDB = True
                           Exit Function
                       Else
                           strErrorMsg = "新增数据错误!"
                           GoTo L2
                       End If
				Case SysObjStatusChange
                       strSQL = GetUpdateSQL()
                       ' After a successful update the status goes back to Load, so repeated saves
                       ' without edits do not reissue the UPDATE.
                       If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                           lObjStatus = SysObjStatusLoad
                           SaveToDB = True
                           Exit Function
                       Else
                           strErrorMsg = "更新数据错误!"
                           GoTo L2
                       End If
				Case SysObjStatusLoad
					SaveToDB = True
					Exit Function
				' Any other status, such as Delete, cannot be saved and is reported as a status
				' error.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L2
			End Select
			
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L2
		End If
		
' L2 is reached both by the explicit jumps and by runtime errors. Unlike LoadFromDB's handler, it
' keeps the in-memory fields, so the caller can retry the save.
L2: 
           strErrorMsg = strErrorMsg & ErrorToString()
           SaveToDB = False
		
	End Function
	
	''' <summary>
	''' Deletion runs in this order: resolve the key, check that the count exists and is not
	''' finished, remove the child rows, then remove the detail and header rows. On success the
	''' object is cleared back to New with ID -1.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = - 1) As Boolean
		
		On Error GoTo L1
		Dim strSQL As String
		
		' As with LoadFromDB, a negative key means "this object's ID". An unsaved object therefore
		' gets the "enter a number" message.
		If lKey < 0 Then lKey = lInventoryID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		
		If G_objService.DB_IsConnect Then
			
               ' SubCheckDelete may call LoadFromDB for a different key, which replaces this
               ' object's fields with that record. It also rejects key 0, which the check above
               ' lets through.
               If SubCheckDelete(lKey) = False Then
                   Return False
               End If

			
			' The count rows (item lines, pallet lines, pallets) go first.
			If Not SubParaExec(G_objService, "Delete From WMSInventoryItemDtl Where InventoryID=?" & vbCrLf & "Delete From WMSInventoryPalletDtl Where InventoryID=?" & vbCrLf & "Delete From WMSInventoryPallet Where InventoryID=?", lKey, lKey, lKey) Then
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			' The detail rows and then the header go in one batch, after the pallet and item rows.
			' The header row is removed last.
			strSQL = "Delete From WMSInventoryDtl Where InventoryID= " & lKey & vbCrLf
			strSQL = strSQL & "Delete From WMSInventory Where InventoryID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' Status New here and the ClearData call after the If leave the object as a blank
				' new record. The ClearData call runs only on the success path.
				lObjStatus = SysObjStatusNew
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
		
           ClearData()
		Exit Function
		
L1: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	''私有动作
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		
		' A failure while running the query or reading fields jumps to L0, which closes an open
		' recordset before returning False.
		On Error GoTo L0
		
		Dim strSQL As String
		Dim rs As ADODB.Recordset
		
		' The key is an Integer, so building the WHERE clause by concatenation gives a plain
		' number.
		strSQL = "Select * From WMSInventory Where InventoryID = " & lKey
		rs = G_objService.DB_ExecSelectSQL(strSQL, False)
		
		' No row is a normal False result here, not an error. LoadFromDB then sends it through its
		' clearing path.
		If rs.EOF Then
			LoadDataFromDB = False
			rs.Close()
			Exit Function
		End If
		
		LoadDataFromDB = True
		
		' Every column is read through the service's conversion helpers, SB_MyTrim for text,
		' DB_MyDate for dates and SB_MyVal for numbers, rather than by assigning Value directly.
		strInventoryCode = G_objService.SB_MyTrim(rs.Fields("InventoryCode").Value)
           dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
           strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
           strInventoryPersonNo = G_objService.SB_MyTrim(rs.Fields("InventoryPersonNo").Value)
           dtInventoryDate = G_objService.DB_MyDate(rs.Fields("InventoryDate").Value)
           strWareHouseNo = G_objService.SB_MyTrim(rs.Fields("WareHouseNo").Value)
           strCustomerNo = G_objService.SB_MyTrim(rs.Fields("CustomerNo").Value)
           strDepartmentNo = G_objService.SB_MyTrim(rs.Fields("DepartmentNo").Value)
           strNote = G_objService.SB_MyTrim(rs.Fields("Note").Value)
           lOverFlag = G_objService.SB_MyVal(rs.Fields("OverFlag").Value)
           dtOverDate = G_objService.DB_MyDate(rs.Fields("OverDate").Value)
           strOverPersonNo = G_objService.SB_MyTrim(rs.Fields("OverPersonNo").Value)
           lInMainID = G_objService.SB_MyVal(rs.Fields("InMainID").Value)
           lOutMainID = G_objService.SB_MyVal(rs.Fields("OutMainID").Value)
           lOutPreMainID = G_objService.SB_MyVal(rs.Fields("OutPreMainID").Value)
           lInventoryType = G_objService.SB_MyVal(rs.Fields("InventoryType").Value)
           strInventoryBarCode = G_objService.SB_MyTrim(rs.Fields("InventoryBarCode").Value)
		rs.Close()
		
		Exit Function
		
L0: 
		' rs can still be Nothing if the select itself failed, so it is checked before the state
		' test.
		If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
           strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Builds one UPDATE that writes every column, not just the changed ones. Text passes through
	''' SB_FormatSQLString, dates are written as 'yyyy-MM-dd HH:mm:ss', and integers are placed in
	''' the text unquoted. For example, an OverDate left by ClearData becomes OverDate='1900-01-01
	''' 00:00:00'.
	''' </summary>
	Private Function GetUpdateSQL() As String
		
		Dim strSQL As String
           strSQL = "Update WMSInventory Set "
           strSQL = strSQL & "InventoryCode='" & G_objService.SB_FormatSQLString(strInventoryCode) & "',"
           strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
           strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
           strSQL = strSQL & "InventoryPersonNo='" & G_objService.SB_FormatSQLString(strInventoryPersonNo) & "',"
           strSQL = strSQL & "InventoryDate='" & Format(dtInventoryDate, "yyyy-MM-dd HH:mm:ss") & "',"
           strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
           strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
           strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
           strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
           strSQL = strSQL & "OverFlag=" & lOverFlag & ","
           strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
           strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
           strSQL = strSQL & "InMainID=" & lInMainID & ","
           strSQL = strSQL & "OutMainID=" & lOutMainID & ","
           strSQL = strSQL & "OutPreMainID=" & lOutPreMainID & ","
           strSQL = strSQL & "InventoryType=" & lInventoryType & ","
           strSQL = strSQL & "InventoryBarCode='" & G_objService.SB_FormatSQLString(strInventoryBarCode) & "'"
           ' The WHERE clause uses the in-memory ID, so the InventoryID setter decides which row
           ' is updated.
           strSQL = strSQL & " Where InventoryID=" & lInventoryID
		
		GetUpdateSQL = strSQL
		
	End Function
	
	''' <summary>
	''' The column list and the value list must stay in the same order. Adding a column means
	''' editing both halves, and InventoryID stays out because the database assigns it.
	''' </summary>
	Private Function GetInsertSQL() As String
		
		Dim strSQL As String
		
           strSQL = "Insert Into WMSInventory ("
           strSQL = strSQL & "InventoryCode,"
           strSQL = strSQL & "MakingDate,"
           strSQL = strSQL & "MakingPersonNo,"
           strSQL = strSQL & "InventoryPersonNo,"
           strSQL = strSQL & "InventoryDate,"
           strSQL = strSQL & "WareHouseNo,"
           strSQL = strSQL & "CustomerNo,"
           strSQL = strSQL & "DepartmentNo,"
           strSQL = strSQL & "Note,"
           strSQL = strSQL & "OverFlag,"
           strSQL = strSQL & "OverDate,"
           strSQL = strSQL & "OverPersonNo,"
           strSQL = strSQL & "InMainID,"
           strSQL = strSQL & "OutMainID,"
           strSQL = strSQL & "OutPreMainID,"
           strSQL = strSQL & "InventoryType,"
           strSQL = strSQL & "InventoryBarCode"
           strSQL = strSQL & ") Values("
           strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInventoryCode) & "',"
           strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
           strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
           strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInventoryPersonNo) & "',"
           strSQL = strSQL & "'" & Format(dtInventoryDate, "yyyy-MM-dd HH:mm:ss") & "',"
           strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
           strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
           strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
           strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
           strSQL = strSQL & lOverFlag & ","
           strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
           strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
           strSQL = strSQL & lInMainID & ","
           strSQL = strSQL & lOutMainID & ","
           strSQL = strSQL & lOutPreMainID & ","
           strSQL = strSQL & lInventoryType & ","
           strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInventoryBarCode) & "'"
		strSQL = strSQL & ")"
		
		GetInsertSQL = strSQL
		
	End Function
	
	''' <summary>
	''' Resets the object to a blank New record. Text becomes empty, flags and type become 0, IDs
	''' and link IDs become -1, and dates become 1900-01-01, the same empty date that
	''' MakeInventOverCancel writes for OverDate.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		lObjStatus = SysObjStatusNew
		
		lInventoryID = - 1
		strInventoryCode = ""
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		strInventoryPersonNo = ""
		dtInventoryDate = CDate("1900-01-01")
		strCustomerNo = ""
		strDepartmentNo = ""
		strNote = ""
		strWareHouseNo = ""
		lOverFlag = 0
		dtOverDate = CDate("1900-01-01")
		strOverPersonNo = ""
		lInMainID = - 1
		lOutMainID = - 1
		lOutPreMainID = - 1
		lInventoryType = 0
		strInventoryBarCode = ""
		
	End Sub
	
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub
	
	''' <summary>
	''' Only Load moves to Change. A New object stays New so that it is still inserted, and Change
	''' and Delete are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysObjStatusNew
			Case SysObjStatusChange
			Case SysObjStatusLoad
				lObjStatus = SysObjStatusChange
			Case SysObjStatusDelete
		End Select
	End Sub

       ''' <summary>
       ''' Reports whether the count may be deleted. The key must be positive and loadable, and the
       ''' stored OverFlag must not be above 0.
       ''' </summary>
       Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean

           If lKey <= 0 Then
               strErrorMsg = "lInventoryID错误!"
               Return False
           End If
           
           ' The already loaded record is reused when the key matches. Otherwise LoadFromDB
           ' replaces this object's contents, or clears them if the load fails.
           If lObjStatus = SysObjStatusLoad And lKey = lInventoryID Then

           Else
               If LoadFromDB(lKey) = False Then
                   strErrorMsg = "lInventoryID装载数据错误!"
                   Return False
               End If
           End If

           Dim rs As ADODB.Recordset
           ' OverFlag is read again from the table rather than from memory, so an unsaved
           ' in-memory change to OverFlag does not affect the check.
           rs = G_objService.DB_ExecSelectSQL("Select OverFlag from WMSInventory Where InventoryID=" & lKey, False)

           If rs.EOF = False And rs.Fields("OverFlag").Value > 0 Then
               rs.Close()
               strErrorMsg = "此盘点已完成,不可删除!!"
               Return False
           End If

           rs.Close()
           Return True

       End Function


       ''' <summary>
       ''' Called just before an insert. It fills each empty code from FL_GenerateFlowNo, the
       ''' inventory code with argument 1004 and the bar code with 1009, and leaves codes that are
       ''' already set.
       ''' </summary>
       Private Sub SubSetFlowNo()
           If strInventoryCode.Length = 0 Then
               strInventoryCode = G_objService.FL_GenerateFlowNo(1004, "")
           End If
           If strInventoryBarCode.Length = 0 Then
               strInventoryBarCode = G_objService.FL_GenerateFlowNo(1009, "")
           End If
       End Sub

       Public Sub CheckTotal()

       End Sub

       ''' <summary>
       ''' Makes sure a count-pallet row exists for the pallet. If asked, it then handles each line
       ''' of that pallet in WMSPalletDtl through MakeInventPalletDtl, which may also add item
       ''' lines. Returns the count-pallet ID, or -1 when the row could not be found or created.
       ''' </summary>
       Public Function MakeInventPallet(ByVal lFromType As Integer, ByVal lInventID As Integer, ByVal lPalletID As Integer, ByVal bMakePltDtl As Boolean, ByVal bMakeItemDtl As Boolean, ByVal strRealLocationNo As String) As Integer
           Dim lResult As Integer
           Dim lPalletDtlID As Integer
           Dim rs As ADODB.Recordset
           Dim strSQL As String

           ' A real quantity of 0 is passed, but SubMakeInvePallet uses it only when it creates a
           ' new row.
           lResult = SubMakeInvePallet(lFromType, lInventID, lPalletID, strRealLocationNo, 0)
           If lResult > 0 Then
               If bMakePltDtl = True Then
                   strSQL = "Select PalletDtlID From WMSPalletDtl Where PalletID=" & lPalletID

                   rs = G_objService.DB_ExecSelectSQL(strSQL, False)

                   While rs.EOF = False
                       lPalletDtlID = G_objService.SB_MyVal(rs.Fields("PalletDtlID").Value)

                       ' Each call looks up the count pallet again by count ID and pallet ID. That
                       ' lookup finds the row made above, so no duplicate pallet row is created.
                       ' The per-line results are not checked.
                       MakeInventPalletDtl(lFromType, lInventID, lPalletDtlID, bMakeItemDtl, strRealLocationNo)
                       rs.MoveNext()

                   End While
               End If

           End If

           MakeInventPallet = lResult

       End Function

       ''' <summary>
       ''' Finds the pallet that owns the given pallet line, makes sure the count pallet and the
       ''' count pallet line exist, and optionally adds count rows for the line's item records.
       ''' Returns the count-pallet-line ID, or -1.
       ''' </summary>
       Public Function MakeInventPalletDtl(ByVal lFromType As Integer, ByVal lInventID As Integer, ByVal lPalletDtlID As Integer, ByVal bMakeItemDtl As Boolean, ByVal strRealLocationNo As String) As Integer
           Dim lPalletMakeId As Integer
           Dim rs As ADODB.Recordset

           Dim strSQL As String
           strSQL = "Select PalletID from WMSPalletDtl Where PalletDtlID=" & lPalletDtlID

           rs = G_objService.DB_ExecSelectSQL(strSQL, False)


           ' The owning pallet is read from the first row of the select. An existing count pallet
           ' is reused, and a non-empty location also updates its real location.
           lPalletMakeId = SubMakeInvePallet(lFromType, lInventID, G_objService.SB_MyVal(rs.Fields("PalletID").Value), strRealLocationNo, 0)

           If lPalletMakeId > 0 Then
               Dim lResult2 As Integer
               ' With no location given, the line takes the real location already recorded on the
               ' count pallet.
               If strRealLocationNo.Length = 0 Then
                   Dim objMlpt As New WMSInventoryPallet
                   objMlpt.SetService(G_objService)
                   If objMlpt.LoadFromDB(lPalletMakeId) Then
                       strRealLocationNo = objMlpt.PltRealLoctionNo
                   End If
               End If

               lResult2 = SubMakeInvePalletDtl(lFromType, lInventID, lPalletMakeId, lPalletDtlID, strRealLocationNo)
               If lResult2 > 0 Then
                   If bMakeItemDtl = True Then
                       ' The item lines are found through WMSInItemDtl for this pallet line. Both
                       ' count IDs are passed on, so MakeInventInItemDtl skips its own lookups.
                       strSQL = "Select ItemDtlID From WMSInItemDtl Where PalletDtlID=" & lPalletDtlID
                       rs = G_objService.DB_ExecSelectSQL(strSQL, False)

                       While rs.EOF = False
                           MakeInventInItemDtl(lFromType, lInventID, lPalletMakeId, lResult2, G_objService.SB_MyVal(rs.Fields("ItemDtlID").Value))

                           rs.MoveNext()

                       End While

                   End If

               End If
               MakeInventPalletDtl = lResult2
           Else
               strErrorMsg = "产生盘点托盘信息错误!"
               ' An explicit Return sets the result to -1 and records why no count pallet was
               ' produced.
               Return -1
           End If


       End Function
       ''' <summary>
       ''' Undoes a handheld scan on one count pallet line. Only a line with CheckFlag 1 is reset:
       ''' the check date, person, error text and type, real location and real quantity go back to
       ''' their empty values before it is saved. Returns SaveToDB's result, or False with a
       ''' message.
       ''' </summary>
       Public Function MakeInventPalletDtlCancel(ByVal lInvenPalletDtlID As Integer) As Boolean
           Dim objInvenDtl As New WMSInventoryPalletDtl
           objInvenDtl.SetService(G_objService)

           If objInvenDtl.LoadFromDB(lInvenPalletDtlID) Then
               If objInvenDtl.CheckFlag = 1 Then
                   objInvenDtl.CheckFlag = 0
                   objInvenDtl.CheckDate = CDate("1900-01-01")
                   objInvenDtl.CheckPerSonNo = ""
                   objInvenDtl.PltDtlError = ""
                   objInvenDtl.PltDtlErrorType = 0
                   objInvenDtl.PltDtlRealLoctionNo = ""
                   objInvenDtl.PltDtlRealQty = 0
                   Return objInvenDtl.SaveToDB
               Else
                   strErrorMsg = "未手持机扫描，不可操作!"
                   Return False
               End If
           Else
               strErrorMsg = "装载盘点数据错误!"
               Return False
           End If


       End Function
       ''' <summary>
       ''' Ensures one count item row. When no count pallet ID (below 1) is given, the pallet and
       ''' pallet line are derived from the item line and created as needed. When a pallet ID is
       ''' given, the line ID is passed on unchanged, even if it is below 1.
       ''' </summary>
       Public Function MakeInventInItemDtl(ByVal lFromType As Integer, ByVal lInventID As Integer, _
       ByVal lInventPalletID As Integer, ByVal lInventPalletDtlID As Integer, _
       ByVal lInItemDtlID As Integer) As Integer
           Dim strSQL As String
           Dim rs As ADODB.Recordset


           If lInventPalletID < 1 Then
               strSQL = "Select PalletID,PalletDtlID from WMSInItemDtl Where ItemDtlID=" & lInItemDtlID
               rs = G_objService.DB_ExecSelectSQL(strSQL, False)
               ' An empty location is passed, so an existing count pallet keeps its recorded real
               ' location.
               lInventPalletID = SubMakeInvePallet(lFromType, lInventID, G_objService.SB_MyVal(rs.Fields("PalletID").Value), "", 0)

               If lInventPalletDtlID < 1 Then
                   lInventPalletDtlID = SubMakeInvePalletDtl(lFromType, lInventID, lInventPalletID, G_objService.SB_MyVal(rs.Fields("PalletDtlID").Value), "")
               End If
           End If
           ' The result is the count-item-line ID, or -1 from SubMakeInveItemDtl.
           MakeInventInItemDtl = SubMakeInveItemDtl(lFromType, lInventID, lInventPalletID, lInventPalletDtlID, lInItemDtlID)

       End Function
       ''' <summary>
       ''' Find-or-create keyed on count ID and pallet ID. For example, a second call for pallet 12
       ''' in count 5 returns the row made by the first call instead of inserting again.
       ''' </summary>
       Private Function SubMakeInvePallet(ByVal lFromType As Integer, ByVal lInvenID As Integer, ByVal lPalletID As Integer, _
       ByVal strRealLocationNo As String, ByVal dRealQty As Decimal) As Integer
           Dim objMlpt As New WMSInventoryPallet
           Dim rs As ADODB.Recordset
           Dim strSQL As String
           objMlpt.SetService(G_objService)
           strSQL = "Select InventoryPalletID from WMSInventoryPallet Where InventoryID=" & lInvenID & _
           " And PalletID=" & lPalletID

           rs = G_objService.DB_ExecSelectSQL(strSQL, False)

           If rs.EOF = True Then
               Dim objPallet As New WMSPallet
               objPallet.SetService(G_objService)
               ' A new row copies location and bar code from the WMSPallet record. Remaining
               ' quantity is PalletPcsQty minus OutPcsQty, so 100 received and 30 shipped gives
               ' 70. Returns -1 if the pallet cannot be loaded or the save fails.
               If objPallet.LoadFromDB(lPalletID) = True Then
                   objMlpt.InventoryID = lInvenID
                   objMlpt.MakingDate = Now
                   ' The person number comes from the service's parameter string 101, the same
                   ' source MakeInventOver uses for OverPersonNo.
                   objMlpt.MakingPersonNo = G_objService.LG_GetParaStr(101)
                   objMlpt.LocationNo = objPallet.LocationNo
                   objMlpt.PalletBarCode = objPallet.PalletBarCode
                   objMlpt.PalletID = objPallet.PalletID
                   objMlpt.PalletRestQty = objPallet.PalletPcsQty - objPallet.OutPcsQty
                   objMlpt.PltRealLoctionNo = strRealLocationNo
                   objMlpt.PltRealQty = dRealQty
                   objMlpt.PltFromType = lFromType

                   If objMlpt.SaveToDB Then
                       SubMakeInvePallet = objMlpt.InventoryPalletID
                   Else
                       SubMakeInvePallet = -1
                   End If

               Else
                   SubMakeInvePallet = -1
               End If

           Else
               ' For an existing row only a non-empty location is written back, and dRealQty is
               ' ignored. The existing ID is returned whether or not that save succeeds.
               If strRealLocationNo.Length > 0 Then
                   objMlpt.LoadFromDB(G_objService.SB_MyVal(rs.Fields("InventoryPalletID").Value))
                   objMlpt.PltRealLoctionNo = strRealLocationNo
                   objMlpt.SaveToDB()
               End If

               SubMakeInvePallet = G_objService.SB_MyVal(rs.Fields("InventoryPalletID").Value)

           End If
       End Function
       ''' <summary>
       ''' Find-or-create keyed on count ID and pallet line ID. A new row records the remaining
       ''' quantity and a real location, which falls back to the count pallet's real location when
       ''' none is passed.
       ''' </summary>
       Private Function SubMakeInvePalletDtl(ByVal lFromType As Integer, ByVal lInvenID As Integer, ByVal lInvenPalletID As Integer, _
           ByVal lPalletDtlID As Integer, ByVal strRealLocationNo As String) As Integer
           Dim rs As ADODB.Recordset
           Dim strSQL As String
           strSQL = "Select InventoryPalletDtlID from WMSInventoryPalletDtl Where InventoryID=" & lInvenID & _
           " And PalletDtlID=" & lPalletDtlID
           rs = G_objService.DB_ExecSelectSQL(strSQL, False)

           If rs.EOF = True Then
               Dim objDtl As New WMSPalletDtl
               Dim objMlptDtl As New WMSInventoryPalletDtl
               objDtl.SetService(G_objService)
               objMlptDtl.SetService(G_objService)

               If strRealLocationNo.Length = 0 Then
                   Dim objInvenPtl As New WMSInventoryPallet
                   objInvenPtl.SetService(G_objService)
                   If objInvenPtl.LoadFromDB(lInvenPalletID) = True Then
                       strRealLocationNo = objInvenPtl.PltRealLoctionNo
                   End If

               End If
               If objDtl.LoadFromDB(lPalletDtlID) Then
                   objMlptDtl.InventoryID = lInvenID
                   objMlptDtl.InventoryPalletID = lInvenPalletID
                   objMlptDtl.PalletDtlID = lPalletDtlID
                   objMlptDtl.MakingDate = Now
                   objMlptDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)
                   ' Remaining quantity is PalletInCount minus OutPcsQty of the source pallet
                   ' line.
                   objMlptDtl.PalletDtlRestQty = objDtl.PalletInCount - objDtl.OutPcsQty
                   objMlptDtl.PltDtlRealLoctionNo = strRealLocationNo

                   ' When system value 22010 is positive, the real quantity is pre-filled with the
                   ' remaining quantity. Such a line counts as matching in MakeInventCheck until a
                   ' scan changes it.
                   If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(22010)) > 0 Then
                       objMlptDtl.PltDtlRealQty = objMlptDtl.PalletDtlRestQty
                   End If


                   objMlptDtl.PltDtlFromType = lFromType

                   If objMlptDtl.SaveToDB Then
                       SubMakeInvePalletDtl = objMlptDtl.InventoryPalletDtlID
                   Else
                       SubMakeInvePalletDtl = -1
                   End If

               Else
                   SubMakeInvePalletDtl = -1
               End If
           Else
               ' An existing row is returned as it is, and its location and quantities are not
               ' updated.
               SubMakeInvePalletDtl = G_objService.SB_MyVal(rs.Fields("InventoryPalletDtlID").Value)

           End If
       End Function
       ''' <summary>
       ''' Find-or-create keyed on count ID and item line ID. A new row only links the count,
       ''' pallet, pallet line and item line and records who made it; no quantities are set here.
       ''' </summary>
       Private Function SubMakeInveItemDtl(ByVal lFromType As Integer, ByVal lInvenID As Integer, ByVal lInvenPalletID As Integer, _
           ByVal lInvenPalletDtlID As Integer, ByVal lInItemDtlID As Integer) As Integer

           Dim rs As ADODB.Recordset
           Dim strSQL As String

           strSQL = "Select InventoryItemDtlID from WMSInventoryItemDtl Where InventoryID=" & lInvenID & _
           " And InItemDtlID=" & lInItemDtlID
           rs = G_objService.DB_ExecSelectSQL(strSQL, False)

           If rs.EOF = True Then
               Dim objDtl As New WMSInItemDtl
               Dim objMlptDtl As New WMSInventoryItemDtl
               objDtl.SetService(G_objService)
               objMlptDtl.SetService(G_objService)


               ' The source item line must load, otherwise -1 is returned and nothing is saved.
               If objDtl.LoadFromDB(lInItemDtlID) Then
                   objMlptDtl.InventoryID = lInvenID
                   objMlptDtl.InventoryPalletID = lInvenPalletID
                   objMlptDtl.InventoryPalletDtlID = lInvenPalletDtlID
                   objMlptDtl.InItemDtlID = lInItemDtlID
                   objMlptDtl.MakingDate = Now
                   objMlptDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)
                   objMlptDtl.InItemDtlFromType = lFromType

                   If objMlptDtl.SaveToDB Then
                       SubMakeInveItemDtl = objMlptDtl.InventoryItemDtlID
                   Else
                       SubMakeInveItemDtl = -1
                   End If

               Else
                   SubMakeInveItemDtl = -1
               End If
           Else
               SubMakeInveItemDtl = G_objService.SB_MyVal(rs.Fields("InventoryItemDtlID").Value)

           End If
       End Function

       Public Function MakeInventCheck(ByVal lMyInventID As Integer, ByVal lOpType As Integer) As Boolean
           Dim strSQL As String
           ' First every line of the count is reset to type 0, so types left from an earlier check
           ' do not survive.
           strSQL = "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=0 Where InventoryID=" & lMyInventID
           G_objService.DB_ExecUpdateSQL(strSQL, False)
           ' The next batch runs in order. Type 10 marks equal quantity with the real location
           ' equal to the pallet's LocationNo. Type 1 marks real above remaining. Type 2 marks
           ' remaining above real. Type 3 marks a different location, but only where the type is
           ' still 0.
           strSQL = "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=10 From WMSInventoryPalletDtl,WMSInventoryPallet " & _
           "Where WMSInventoryPalletDtl.InventoryPalletID=WMSInventoryPallet.InventoryPalletID " & _
           "And PltDtlRealQty=PalletDtlRestQty " & _
           "And PltDtlRealLoctionNo=WMSInventoryPallet.LocationNo " & _
           "And WMSInventoryPalletDtl.InventoryID=" & lMyInventID & ";"

           strSQL = strSQL & "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=1 " & _
           "Where PltDtlRealQty>PalletDtlRestQty " & _
           "And InventoryID=" & lMyInventID & ";"

           strSQL = strSQL & "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=2 " & _
           "Where PalletDtlRestQty>PltDtlRealQty " & _
           "And InventoryID=" & lMyInventID & ";"

           ' Because type 3 applies only to rows still at 0, a line with a wrong quantity and a
           ' wrong location ends as 1 or 2. For example, remaining 5 and real 5 at the wrong
           ' location gives 3, while real 7 anywhere gives 1.
           strSQL = strSQL & "Update WMSInventoryPalletDtl Set PltDtlError='',PltDtlErrorType=3 From WMSInventoryPalletDtl,WMSInventoryPallet " & _
           "Where WMSInventoryPalletDtl.InventoryPalletID=WMSInventoryPallet.InventoryPalletID " & _
           "And PltDtlErrorType=0 " & _
           "And PltDtlRealLoctionNo!=WMSInventoryPallet.LocationNo " & _
           "And WMSInventoryPalletDtl.InventoryID=" & lMyInventID & ";"

           G_objService.DB_ExecUpdateSQL(strSQL, False)
           Return True


       End Function

       ''' <summary>
       ''' Loads a separate WMSInventory instance by ID, so this object's own fields are not read or
       ''' refreshed. Error messages are still written to this object.
       ''' </summary>
       Public Function MakeInventOver(ByVal lMyInventID As Integer) As Boolean
           Dim objHead As New WMSInventory
           objHead.SetService(G_objService)
           If objHead.LoadFromDB(lMyInventID) Then
               If objHead.OverFlag > 0 Then
                   strErrorMsg = "盘点已完成，不可操作!"
                   Return False
               Else

                   ' The classification runs before the count is closed, so the stored error types
                   ' reflect the final state.
                   MakeInventCheck(lMyInventID, 0)
                   ' The log entry is written before the header update, so it exists even if that
                   ' update then fails.
                   G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, "盘点完成", -1, _
                   -1, -1, -1, -1, -1, lMyInventID, -1, -1, -1, -1, "", "", "")

                   Dim strSql As String
                   ' OverDate comes from the database's GetDate() rather than the client clock.
                   ' After this, SubCheckDelete refuses to delete the count.
                   strSql = "Update WMSInventory Set OverFlag=1,OverDate=GetDate(),OverPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where InventoryID=" & lMyInventID
                   Return G_objService.DB_ExecUpdateSQL(strSql, False)
               End If
           Else
               strErrorMsg = "装载数据错误!"
               Return False
           End If

       End Function

       ''' <summary>
       ''' Reopens a finished count. It writes a log entry and then resets OverFlag, OverDate and
       ''' OverPersonNo to their empty values. The error types set by MakeInventCheck are left on
       ''' the lines.
       ''' </summary>
       Public Function MakeInventOverCancel(ByVal lMyInventID As Integer) As Boolean
           Dim objHead As New WMSInventory
           objHead.SetService(G_objService)
           If objHead.LoadFromDB(lMyInventID) Then
               If objHead.OverFlag <= 0 Then
                   strErrorMsg = "盘点未完成，不可取消!"
                   Return False
               Else

                   G_MakeLogWMS(G_objService, SysLogType.Log_WMS_MovePallet, "盘点取消", -1, _
                   -1, -1, -1, -1, -1, lMyInventID, -1, -1, -1, -1, "", "", "")

                   Dim strSql As String
                   ' '1900-01-01' matches the empty date that ClearData uses, so a reopened count
                   ' reads back like one that was never closed.
                   strSql = "Update WMSInventory Set OverFlag=0,OverDate='1900-01-01',OverPersonNo='' Where InventoryID=" & lMyInventID
                   Return G_objService.DB_ExecUpdateSQL(strSql, False)

               End If
           Else
               strErrorMsg = "装载数据错误!"
               Return False
           End If

       End Function
End Class
