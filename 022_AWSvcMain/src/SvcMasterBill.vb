' Keeps one row of the SvcMasterBill table in memory and links it to three child records: a
' customer, a quantity and a vessel voyage, each with its own object. The connected service must
' be supplied through SetService before any load, save or delete, because every database call goes
' through G_objService. The property setters move the object from AW_JUSTLOADED to AW_UPDATED
' through ChangeObjStatus. SaveToDB reads that status to choose between an insert, an update or
' saving only the children. LoadFromDB and Delete read the row first to learn the child IDs, and
' ClearData resets everything to an unsaved state whose next save inserts.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex.SysConst
Public Class SvcMasterBill
	Inherits CalvoBex.SysBaseCargo
	
	'Object status
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' Messages are only ever appended to this field, so text from an earlier failure stays in
	''' front of later text.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' Fields mirror the SvcMasterBill columns one to one; LoadDataFromDB, GetUpdateSQL and
	''' GetInsertSQL must all be kept in step when a column is added.
	''' </summary>
	Private lMasterBillID As Integer
	Private strMasterFlowCode As String
	Private strMasterCode As String
	Private lMasterType As Integer
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	''' <summary>
	''' The three child IDs point at rows in SvcOrderCustomer, SvcOrderQuantity and
	''' SvcOrderVslvoyage; -1 after ClearData means no child row is known, and LoadFromDB only loads
	''' a child whose ID is above zero.
	''' </summary>
	Private lMstCustomerID As Integer
	Private lMasterQtyID As Integer
	Private lMasterVslvoyID As Integer
    Private lMasterStatus As Integer
	Private strDepartmentNo As String
	Private strSectionNo As String
	Private strMasterNote As String
	Private lMasterInnerType As Integer
	Private lMasterOperateType As Integer
	Private lMstCheckFlag As Integer
	Private dtMstCheckDate As Date
	Private strMstCheckPersonNo As String

	Private objCustomer As SvcOrderCustomer
	Private objQuantity As SvcOrderQuantity
	Private objVslvoyage As SvcOrderVslvoyage
	
	''' <summary>
	''' The child objects are created before SetDefaultNew, so they exist even before SetService
	''' supplies a database service; the master fields start in the cleared, unsaved state.
	''' </summary>
	Public Sub New()
		MyBase.New()
		objCustomer = New SvcOrderCustomer
		objQuantity = New SvcOrderQuantity
		objVslvoyage = New SvcOrderVslvoyage
		Call SetDefaultNew()
		
	End Sub

    ''' <summary>
    ''' The service is stored and handed to all three children only when it reports a live
    ''' connection; on False nothing is changed, and a later data call finds no usable service.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            objCustomer.SetService(G_objService)
            objQuantity.SetService(G_objService)
            Obj_Vslvoyage.SetService(G_objService)
            Return True
        Else
            Return False
        End If

    End Function

	''' <summary>
	''' The setter assigns the status directly without ChangeObjStatus, so callers can force a save
	''' path, for example setting AW_UPDATED to make SaveToDB issue an update.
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
	''' Unlike the other setters this one does not call ChangeObjStatus, so changing the ID alone
	''' never marks the object as updated.
	''' </summary>
	Public Property MasterBillID() As Integer
		Get
			MasterBillID = lMasterBillID
		End Get
		Set(ByVal Value As Integer)
			lMasterBillID = Value
		End Set
	End Property
	
	''' <summary>
	''' Like every setter below, this only calls ChangeObjStatus when the value really changes;
	''' assigning the same value leaves a just-loaded object unchanged, so SaveToDB skips the master
	''' update.
	''' </summary>
	Public Property MasterFlowCode() As String
		Get
			MasterFlowCode = strMasterFlowCode
		End Get
		Set(ByVal Value As String)
			If strMasterFlowCode <> Value Then
				strMasterFlowCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MasterCode() As String
		Get
			MasterCode = strMasterCode
		End Get
		Set(ByVal Value As String)
			If strMasterCode <> Value Then
				strMasterCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MasterType() As Integer
		Get
			MasterType = lMasterType
		End Get
		Set(ByVal Value As Integer)
			If lMasterType <> Value Then
				lMasterType = Value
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
	
	Public Property MstCustomerID() As Integer
		Get
			MstCustomerID = lMstCustomerID
		End Get
		Set(ByVal Value As Integer)
			If lMstCustomerID <> Value Then
				lMstCustomerID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MasterQtyID() As Integer
		Get
			MasterQtyID = lMasterQtyID
		End Get
		Set(ByVal Value As Integer)
			If lMasterQtyID <> Value Then
				lMasterQtyID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MasterVslvoyID() As Integer
		Get
			MasterVslvoyID = lMasterVslvoyID
		End Get
		Set(ByVal Value As Integer)
			If lMasterVslvoyID <> Value Then
				lMasterVslvoyID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MasterStatus() As Integer
		Get
			MasterStatus = lMasterStatus
		End Get
		Set(ByVal Value As Integer)
			If lMasterStatus <> Value Then
				lMasterStatus = Value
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
	
	Public Property MasterNote() As String
		Get
			MasterNote = strMasterNote
		End Get
		Set(ByVal Value As String)
			If strMasterNote <> Value Then
				strMasterNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MasterInnerType() As Integer
		Get
			MasterInnerType = lMasterInnerType
		End Get
		Set(ByVal Value As Integer)
			If lMasterInnerType <> Value Then
				lMasterInnerType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MasterOperateType() As Integer
		Get
			MasterOperateType = lMasterOperateType
		End Get
		Set(ByVal Value As Integer)
			If lMasterOperateType <> Value Then
				lMasterOperateType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MstCheckFlag() As Integer
		Get
			MstCheckFlag = lMstCheckFlag
		End Get
		Set(ByVal Value As Integer)
			If lMstCheckFlag <> Value Then
				lMstCheckFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MstCheckDate() As Date
		Get
			MstCheckDate = dtMstCheckDate
		End Get
		Set(ByVal Value As Date)
			If dtMstCheckDate <> Value Then
				dtMstCheckDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property MstCheckPersonNo() As String
		Get
			MstCheckPersonNo = strMstCheckPersonNo
		End Get
		Set(ByVal Value As String)
			If strMstCheckPersonNo <> Value Then
				strMstCheckPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	'3.Continer below
	Public ReadOnly Property Obj_Customer() As SvcOrderCustomer
		Get
			Obj_Customer = objCustomer
		End Get
	End Property
	
	Public ReadOnly Property Obj_Quantity() As SvcOrderQuantity
		Get
			Obj_Quantity = objQuantity
		End Get
	End Property
	
	Public ReadOnly Property Obj_Vslvoyage() As SvcOrderVslvoyage
		Get
			Obj_Vslvoyage = objVslvoyage
		End Get
	End Property
	
	'Data access function
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' Any runtime error, including a missing service object, jumps to L1, which clears the
		' data and returns False.
		On Error GoTo L1
		
		' A negative or omitted key falls back to the current ID; if that is still negative the
		' function returns its default False with no message.
		If lKey < 0 Then
			lKey = lMasterBillID
		End If
		If lKey < 0 Then
			Exit Function
		End If
		
		LoadFromDB = False
		If G_objService.DB_IsConnect Then
			' The child loads run only after the master row is found, and their results are not
			' checked, so a missing child row does not fail the master load.
			If LoadDataFromDB(lKey) = True Then
				If lMstCustomerID > 0 Then
					Call Obj_Customer.LoadFromDB(lMstCustomerID)
				End If
				If lMasterQtyID > 0 Then
					Call Obj_Quantity.LoadFromDB(lMasterQtyID)
				End If
				If lMasterVslvoyID > 0 Then
					Call Obj_Vslvoyage.LoadFromDB(lMasterVslvoyID)
				End If
				lMasterBillID = lKey
				LoadFromDB = True
			Else
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTLOADED
		Exit Function
		
' ClearData here also sets the status to AW_JUSTCOPIED and the ID to -1, so after a failed load a
' save would insert a new row rather than update.
L1: 
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString
		LoadFromDB = False
		
	End Function
	
	''' <summary>
	''' A copy keeps every loaded field and child object but drops the master ID, so the data can be
	''' saved again as a new master bill.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then
			lKey = lMasterBillID
		End If
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If
		' If this key is already loaded, nothing is reread; the ID becomes -1 as below. The next
		' save inserts, because the insert path assigns a new MasterBillID.
		If lKey = lMasterBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTLOADED Then
			lMasterBillID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTCOPIED
			CopyFromDB = True
		Else
			' A different key, or a key whose object has pending changes, is read fresh from the
			' database before the ID is dropped.
			If LoadFromDB(lKey) = True Then
				lMasterBillID = -1
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTCOPIED
				CopyFromDB = True
			Else
				CopyFromDB = False
			End If
		End If
	End Function
	
	Public Function SaveToDB() As Boolean
		Dim strSQL As String
		On Error GoTo L1
		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
				' Copied or cleared objects are inserted. An empty flow code is filled from the
				' service's flow-number generator first, and each child ID is taken only when its
				' SaveToDB reports success; otherwise the earlier ID is kept.
				Case CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTCOPIED
					If strMasterFlowCode.Length = 0 Then
						strMasterFlowCode = G_objService.FL_GenerateFlowNo(131, "")
					End If
					If Obj_Customer.SaveToDB(-1, 100) Then
						lMstCustomerID = objCustomer.OrderCustomerID
					End If
					If Obj_Quantity.SaveToDB(-1, 100, 0) Then
						lMasterQtyID = objQuantity.OrderQuantityID
					End If
					If Obj_Vslvoyage.SaveToDB(-1, 100) Then
						lMasterVslvoyID = objVslvoyage.OrderVslvoyageID
					End If
					' The insert SQL is built after the children are saved, so it carries their
					' new IDs; DB_GetInsertID returns the new MasterBillID, and anything not above
					' zero counts as failure.
					strSQL = GetInsertSQL
					lMasterBillID = G_objService.DB_GetInsertID(strSQL, False)
					If lMasterBillID > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTLOADED
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
				' Child save results are ignored on this path; only the master UPDATE decides
				' success, and a successful save returns the object to AW_JUSTLOADED.
				Case CalvoBex.SysConst.SysObjStatusConstants.AW_UPDATED
					Call Obj_Customer.SaveToDB(-1, 100)
					Call Obj_Quantity.SaveToDB(-1, 100, 0)
					Call Obj_Vslvoyage.SaveToDB(-1, 100)
					strSQL = GetUpdateSQL
					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTLOADED
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
				' Nothing on the master row changed, so only the children are saved and the master
				' table is not touched.
				Case CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTLOADED
					Call Obj_Customer.SaveToDB(-1, 100)
					Call Obj_Quantity.SaveToDB(-1, 100, 0)
					Call Obj_Vslvoyage.SaveToDB(-1, 100)
					SaveToDB = True
				' Any other status, such as AW_NEW, is refused with an error message.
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
		SaveToDB = False
	End Function
	
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim strSQL As String
		On Error GoTo L1
		If lKey < 0 Then
			lKey = lMasterBillID
		End If
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Delete = False
		If G_objService.DB_IsConnect Then
			' The row is reread to get the child IDs, which also overwrites any unsaved changes
			' held in memory; if the row is missing, Delete stays False with no message and
			' ClearData still runs.
			If LoadDataFromDB(lKey) = True Then
				' All four deletes go in one batch separated by line breaks, children first; for
				' key 7 with customer 3 the first line reads "Delete From SvcOrderCustomer Where
				' OrderCustomerID= 3".
				strSQL = "Delete From SvcOrderCustomer Where OrderCustomerID= " & CStr(lMstCustomerID) & vbCrLf
				strSQL = strSQL & "Delete From SvcOrderQuantity Where OrderQuantityID= " & CStr(lMasterQtyID) & vbCrLf
				strSQL = strSQL & "Delete From SvcOrderVslvoyage Where OrderVslvoyageID= " & CStr(lMasterVslvoyID) & vbCrLf
				strSQL = strSQL & "Delete From SvcMasterBill Where MasterBillID= " & CStr(lKey)
				If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
					lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTCOPIED
				Else
					strErrorMsg = "删除数据错误!"
					GoTo L1
				End If
				Delete = True
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' After a successful delete the in-memory data is reset, so the object no longer refers to
		' the removed row.
		Call ClearData()
		
		Exit Function
		
L1: 
		strErrorMsg = strErrorMsg & ErrorToString
		Delete = False
		
	End Function
	
	''' <summary>
	''' Fills the master fields from the row with the given ID without touching the child objects or
	''' the status; the callers set the status afterwards.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim rsData As Recordset
		On Error GoTo L0
		rsData = G_objService.DB_ExecSelectSQL("Select * From SvcMasterBill Where MasterBillID = " & CStr(lKey), False)
		' No matching row returns False and closes the recordset, without adding an error message.
		If rsData.EOF = True Then
			LoadDataFromDB = False
			rsData.Close()
			Exit Function
		End If
		LoadDataFromDB = True
		' Each column passes through the service's conversion helpers: SB_MyVal for numbers,
		' SB_MyTrim for text and DB_MyDate for dates.
		lMasterBillID = G_objService.SB_MyVal(rsData.Fields("MasterBillID").Value)
		strMasterFlowCode = G_objService.SB_MyTrim(rsData.Fields("MasterFlowCode").Value)
		strMasterCode = G_objService.SB_MyTrim(rsData.Fields("MasterCode").Value)
		lMasterType = G_objService.SB_MyVal(rsData.Fields("MasterType").Value)
		dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
		lMstCustomerID = G_objService.SB_MyVal(rsData.Fields("MstCustomerID").Value)
		lMasterQtyID = G_objService.SB_MyVal(rsData.Fields("MasterQtyID").Value)
		lMasterVslvoyID = G_objService.SB_MyVal(rsData.Fields("MasterVslvoyID").Value)
		lMasterStatus = G_objService.SB_MyVal(rsData.Fields("MasterStatus").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
		strSectionNo = G_objService.SB_MyTrim(rsData.Fields("SectionNo").Value)
		strMasterNote = G_objService.SB_MyTrim(rsData.Fields("MasterNote").Value)
		lMasterInnerType = G_objService.SB_MyVal(rsData.Fields("MasterInnerType").Value)
		lMasterOperateType = G_objService.SB_MyVal(rsData.Fields("MasterOperateType").Value)
		lMstCheckFlag = G_objService.SB_MyVal(rsData.Fields("MstCheckFlag").Value)
		dtMstCheckDate = G_objService.DB_MyDate(rsData.Fields("MstCheckDate").Value)
		strMstCheckPersonNo = G_objService.SB_MyTrim(rsData.Fields("MstCheckPersonNo").Value)
		rsData.Close()
		Exit Function
L0: 
		strErrorMsg = strErrorMsg & ErrorToString
		' The recordset is closed only if it was created and is still open, since the error may
		' occur before or after it is opened or closed.
		If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
		LoadDataFromDB = False
	End Function
	
	''' <summary>
	''' Builds one UPDATE for all columns from the current fields. Text goes through
	''' SB_FormatSQLString inside quotes, numbers through CStr, and dates as quoted "yyyy-MM-dd
	''' HH:mm:ss", so MasterType 2 gives "MasterType=2,".
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		strSQL = "Update SvcMasterBill Set "
		strSQL = strSQL & "MasterFlowCode='" & G_objService.SB_FormatSQLString(strMasterFlowCode) & "',"
		strSQL = strSQL & "MasterCode='" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
		strSQL = strSQL & "MasterType=" & CStr(lMasterType) & ","
		strSQL = strSQL & "MakingDate='" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "MstCustomerID=" & CStr(lMstCustomerID) & ","
		strSQL = strSQL & "MasterQtyID=" & CStr(lMasterQtyID) & ","
		strSQL = strSQL & "MasterVslvoyID=" & CStr(lMasterVslvoyID) & ","
		strSQL = strSQL & "MasterStatus=" & CStr(lMasterStatus) & ","
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strSQL = strSQL & "MasterNote='" & G_objService.SB_FormatSQLString(strMasterNote) & "',"
		strSQL = strSQL & "MasterInnerType=" & CStr(lMasterInnerType) & ","
		strSQL = strSQL & "MasterOperateType=" & CStr(lMasterOperateType) & ","
		strSQL = strSQL & "MstCheckFlag=" & CStr(lMstCheckFlag) & ","
		strSQL = strSQL & "MstCheckDate='" & VB.Format(dtMstCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MstCheckPersonNo='" & G_objService.SB_FormatSQLString(strMstCheckPersonNo) & "'"
		' The WHERE uses the in-memory ID, so this is only correct for an object that still holds
		' its loaded MasterBillID, not one that was copied or cleared.
		strSQL = strSQL & " Where MasterBillID=" & CStr(lMasterBillID)
		GetUpdateSQL = strSQL
	End Function
	
	''' <summary>
	''' MasterBillID is left out of the column list because the insert path reads the new ID back
	''' from DB_GetInsertID; the column names and the values below must stay in the same order.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		strSQL = "Insert Into SvcMasterBill ("
		strSQL = strSQL & "MasterFlowCode,"
		strSQL = strSQL & "MasterCode,"
		strSQL = strSQL & "MasterType,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "MstCustomerID,"
		strSQL = strSQL & "MasterQtyID,"
		strSQL = strSQL & "MasterVslvoyID,"
		strSQL = strSQL & "MasterStatus,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "SectionNo,"
		strSQL = strSQL & "MasterNote,"
		strSQL = strSQL & "MasterInnerType,"
		strSQL = strSQL & "MasterOperateType,"
		strSQL = strSQL & "MstCheckFlag,"
		strSQL = strSQL & "MstCheckDate,"
		strSQL = strSQL & "MstCheckPersonNo"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterFlowCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
		strSQL = strSQL & CStr(lMasterType) & ","
		strSQL = strSQL & "'" & VB.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & CStr(lMstCustomerID) & ","
		strSQL = strSQL & CStr(lMasterQtyID) & ","
		strSQL = strSQL & CStr(lMasterVslvoyID) & ","
		strSQL = strSQL & CStr(lMasterStatus) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterNote) & "',"
		strSQL = strSQL & CStr(lMasterInnerType) & ","
		strSQL = strSQL & CStr(lMasterOperateType) & ","
		strSQL = strSQL & CStr(lMstCheckFlag) & ","
		strSQL = strSQL & "'" & VB.Format(dtMstCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstCheckPersonNo) & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	
	''' <summary>
	''' Resets every master field but not the three child objects, which keep whatever they last
	''' held.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' Setting AW_JUSTCOPIED together with ID -1 makes the next SaveToDB take the insert path.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTCOPIED
		lMasterBillID = -1
		strMasterFlowCode = ""
		strMasterCode = ""
		lMasterType = 0
		' Both dates are set to 1900-01-01 rather than left empty, so the date format in the
		' generated SQL always has a real date to write.
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		lMstCustomerID = -1
		lMasterQtyID = -1
		lMasterVslvoyID = -1
		lMasterStatus = 0
		strDepartmentNo = ""
		strSectionNo = ""
		strMasterNote = ""
		lMasterInnerType = 0
		lMasterOperateType = 0
		lMstCheckFlag = 0
		dtMstCheckDate = CDate("1900-01-01")
		strMstCheckPersonNo = ""
	End Sub
	
	Private Sub SetDefaultNew()
		ClearData(False)
	End Sub
	
	''' <summary>
	''' Only AW_JUSTLOADED moves to AW_UPDATED; copied, already updated and new objects keep their
	''' status, so an unsaved copy still inserts rather than updates.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTCOPIED
			Case CalvoBex.SysConst.SysObjStatusConstants.AW_UPDATED
			Case CalvoBex.SysConst.SysObjStatusConstants.AW_JUSTLOADED
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AW_UPDATED
			Case CalvoBex.SysConst.SysObjStatusConstants.AW_NEW
		End Select
	End Sub
End Class
