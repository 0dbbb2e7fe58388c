' Maps one row of the WMSInventoryPalletDtl table, keyed by InventoryPalletDtlID, onto an object
' whose ObjStatus records whether the row must be inserted, updated or left alone. Property
' setters move a loaded object from UpToDate to ModifyTobeSaved through ChangeObjStatus.
' LoadFromDB fills the fields and marks them UpToDate, and SaveToDB picks GetInsertSQL or
' GetUpdateSQL from that status. Every database step goes through G_objService, which SetService
' assigns only when the given service is connected. Failures return False and append text to
' ErrorMessage rather than raising, and a failed load or a successful delete resets every field
' through ClearData.
Imports Fennoza.CalvoBex
Imports Fennoza.CalvoBex.SysConst

Public Class WMSInventoryPalletDtl
	Inherits SysBaseCargo
	''' <summary>
	''' Starts at 0, but the constructor's ClearData sets it to enSLS_NEW before any caller can read
	''' it.
	''' </summary>
	Private lObjStatus As SysObjStatusConstants = 0
	''' <summary>
	''' Only ever appended to by the error handlers and never reset, so messages from earlier failed
	''' calls stay at the front of later ones.
	''' </summary>
	Private strErrorMsg As String = ""
	''' <summary>
	''' Key of the row. The -1 left by ClearData means no row is bound, and the load, copy and
	''' delete methods return False when both the argument and this field are negative.
	''' </summary>
	Private lInventoryPalletDtlID As Integer
	Private lInventoryID As Integer
	Private lInventoryPalletID As Integer
	Private lPalletDtlID As Integer
	Private lPalletDtlRestQty As Decimal
	Private strPalletDtlBarCode As String
	Private strPltDtlRealLoctionNo As String
	Private cPltDtlRealQty As Decimal
	Private lCheckFlag As Integer
	Private strCheckPerSonNo As String
	Private dtCheckDate As Date
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private lPltDtlFromType As Integer
	Private strPltDtlError As String
	Private strCustomerNo As String
	Private lPltDtlErrorType As Integer
	Private strPltDtlStyleNo As String
	Private strPltDtlMacthNo As String
	Private strPltDtlCargoNo As String
	Private strWareHouseNo As String
	Private strPackgeNo As String
	Private lInQtyPerPackge As Decimal
	Public Sub New()
		SetDefaultNew()
	End Sub
	''' <summary>
	''' Stores the service only when it reports an open connection; otherwise the service held
	''' before is kept and False is returned. The load, save and delete methods all go through the
	''' stored G_objService.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			Return True
		End If
		Return False
	End Function
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			' Assigning the status directly skips ChangeObjStatus, so a caller can force an insert
			' (enSLS_NEW) or an update regardless of which fields changed.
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
	''' Unlike the other setters, this one leaves ObjStatus untouched. GetUpdateSQL puts this value
	''' in its Where clause, so changing it on a loaded object aims the next update at a different
	''' row.
	''' </summary>
	Public Property InventoryPalletDtlID() As Integer
		Get
			Return lInventoryPalletDtlID
		End Get
		Set(ByVal Value As Integer)
			lInventoryPalletDtlID = Value
		End Set
	End Property
	Public Property InventoryID() As Integer
		Get
			Return lInventoryID
		End Get
		Set(ByVal Value As Integer)
			' Each data setter marks the object dirty only when the value actually differs, so
			' reassigning the same value keeps an UpToDate object from being written again by
			' SaveToDB.
			If lInventoryID <> Value Then
				lInventoryID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property InventoryPalletID() As Integer
		Get
			Return lInventoryPalletID
		End Get
		Set(ByVal Value As Integer)
			If lInventoryPalletID <> Value Then
				lInventoryPalletID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PalletDtlID() As Integer
		Get
			Return lPalletDtlID
		End Get
		Set(ByVal Value As Integer)
			If lPalletDtlID <> Value Then
				lPalletDtlID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PalletDtlRestQty() As Decimal
		Get
			Return lPalletDtlRestQty
		End Get
		Set(ByVal Value As Decimal)
			If lPalletDtlRestQty <> Value Then
				lPalletDtlRestQty = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PalletDtlBarCode() As String
		Get
			Return strPalletDtlBarCode
		End Get
		Set(ByVal Value As String)
			' VB string comparison treats Nothing and "" as equal, so switching between them does
			' not count as a change.
			If strPalletDtlBarCode <> Value Then
				strPalletDtlBarCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PltDtlRealLoctionNo() As String
		Get
			Return strPltDtlRealLoctionNo
		End Get
		Set(ByVal Value As String)
			If strPltDtlRealLoctionNo <> Value Then
				strPltDtlRealLoctionNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PltDtlRealQty() As Decimal
		Get
			Return cPltDtlRealQty
		End Get
		Set(ByVal Value As Decimal)
			If cPltDtlRealQty <> Value Then
				cPltDtlRealQty = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CheckFlag() As Integer
		Get
			Return lCheckFlag
		End Get
		Set(ByVal Value As Integer)
			If lCheckFlag <> Value Then
				lCheckFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CheckPerSonNo() As String
		Get
			Return strCheckPerSonNo
		End Get
		Set(ByVal Value As String)
			If strCheckPerSonNo <> Value Then
				strCheckPerSonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CheckDate() As Date
		Get
			Return dtCheckDate
		End Get
		Set(ByVal Value As Date)
			If dtCheckDate <> Value Then
				dtCheckDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property MakingDate() As Date
		Get
			Return dtMakingDate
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
			Return strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PltDtlFromType() As Integer
		Get
			Return lPltDtlFromType
		End Get
		Set(ByVal Value As Integer)
			If lPltDtlFromType <> Value Then
				lPltDtlFromType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PltDtlError() As String
		Get
			Return strPltDtlError
		End Get
		Set(ByVal Value As String)
			If strPltDtlError <> Value Then
				strPltDtlError = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PltDtlErrorType() As Integer
		Get
			Return lPltDtlErrorType
		End Get
		Set(ByVal Value As Integer)
			If lPltDtlErrorType <> Value Then
				lPltDtlErrorType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CustomerNo() As String
		Get
			Return strCustomerNo
		End Get
		Set(ByVal Value As String)
			If strCustomerNo <> Value Then
				strCustomerNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PltDtlStyleNo() As String
		Get
			Return strPltDtlStyleNo
		End Get
		Set(ByVal Value As String)
			If strPltDtlStyleNo <> Value Then
				strPltDtlStyleNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PltDtlMacthNo() As String
		Get
			Return strPltDtlMacthNo
		End Get
		Set(ByVal Value As String)
			If strPltDtlMacthNo <> Value Then
				strPltDtlMacthNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PltDtlCargoNo() As String
		Get
			Return strPltDtlCargoNo
		End Get
		Set(ByVal Value As String)
			If strPltDtlCargoNo <> Value Then
				strPltDtlCargoNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property WareHouseNo() As String
		Get
			Return strWareHouseNo
		End Get
		Set(ByVal Value As String)
			If strWareHouseNo <> Value Then
				strWareHouseNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property PackgeNo() As String
		Get
			Return strPackgeNo
		End Get
		Set(ByVal Value As String)
			If strPackgeNo <> Value Then
				strPackgeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property InQtyPerPackge() As Decimal
		Get
			Return lInQtyPerPackge
		End Get
		Set(ByVal Value As Decimal)
			If lInQtyPerPackge <> Value Then
				lInQtyPerPackge = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' A negative or omitted key falls back to the current ID. If that is also negative, the call
	''' returns False and sets no message.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		Dim b As Boolean
		If lKey < 0 Then lKey = lInventoryPalletDtlID
		If lKey < 0 Then Return False
		b = False
		' LoadDataFromDB writes the fields directly, bypassing the setters, so the status is set
		' to UpToDate only afterwards, below.
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(lKey) Then
				lInventoryPalletDtlID = lKey
				b = True
			Else
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		lObjStatus = SysObjStatusConstants.enSLS_UpToDate
		Return b
' Reached by GoTo or by any runtime error. ClearData discards whatever the object held, including
' unsaved edits, and leaves it NEW with ID -1. ErrorToString then adds the text of the current
' runtime error, if any, after any message set above.
L1:
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	''' <summary>
	''' Turns the object into a template for a new row. After success the fields match the source
	''' row, the ID is -1 and the status is NEW, so the next SaveToDB inserts a copy with a fresh
	''' key.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		Dim b As Boolean
		If lKey < 0 Then lKey = lInventoryPalletDtlID
		If lKey < 0 Then Return False
		' The object already holds this row unchanged, so nothing is reread: the ID is dropped
		' to -1 and it is marked NEW. SaveToDB then takes the ID the insert returns.
		If lKey = lInventoryPalletDtlID And lObjStatus = SysObjStatusConstants.enSLS_UpToDate Then
			lInventoryPalletDtlID = -1
			lObjStatus = SysObjStatusConstants.enSLS_NEW
			Return True
		End If
		' Reached when the key differs from the one held or the object has pending edits, so the
		' row is read afresh. A failed read has already cleared the object inside LoadFromDB.
		b = LoadFromDB(lKey)
		If b = True Then
			lInventoryPalletDtlID = -1
			lObjStatus = SysObjStatusConstants.enSLS_NEW
			Return True
		End If
		Return False
	End Function
	Public Function SaveToDB() As Boolean
		On Error GoTo L1
		Dim b As Boolean
		Dim strSQL As String
		If G_objService.DB_IsConnect Then
			' The status decides the SQL. NEW inserts, ModifyTobeSaved updates, UpToDate succeeds
			' without touching the database, and enSLS_Deleted or any other value is reported as
			' an error.
			Select Case lObjStatus
				Case SysObjStatusConstants.enSLS_NEW
					strSQL = GetInsertSQL()
					' The new key comes back from DB_GetInsertID, and a value of 0 or less is
					' treated as a failed insert.
					lInventoryPalletDtlID = G_objService.DB_GetInsertID(strSQL, False)
					If lInventoryPalletDtlID > 0 Then
						lObjStatus = SysObjStatusConstants.enSLS_UpToDate
						b = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
				Case SysObjStatusConstants.enSLS_ModifyTobeSaved
					strSQL = GetUpdateSQL()
					' The status returns to UpToDate only on success, so a failed update leaves
					' the object ModifyTobeSaved and a later SaveToDB tries the update again.
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatusConstants.enSLS_UpToDate
						b = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
				Case SysObjStatusConstants.enSLS_UpToDate
					b = True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		Return b
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	''' <summary>
	''' Deletes by the given key or, when that is omitted, by the object's own ID. Either way, a
	''' successful delete ends in ClearData, so this object is emptied even when lKey named some
	''' other row.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		Dim b As Boolean
		Dim strSQL As String
		If lKey < 0 Then lKey = lInventoryPalletDtlID
		If lKey < 0 Then
			strErrorMsg = "请输入编号!"
			Return False
		End If
		b = False
		If G_objService.DB_IsConnect Then
			strSQL = "Delete From WMSInventoryPalletDtl Where InventoryPalletDtlID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' The object ends as NEW with cleared fields, ready to be filled and saved as a
				' new row.
				lObjStatus = SysObjStatusConstants.enSLS_NEW
				b = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			b = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		ClearData()
		Return b
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	''' <summary>
	''' Reads the row with Select *. An empty result closes the recordset and returns False without
	''' setting a message, so LoadFromDB then reports only what ErrorToString gives.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0
		Dim b As Boolean
		Dim objRecordset As ADODB.Recordset
		objRecordset = G_objService.DB_ExecSelectSQL("Select * From WMSInventoryPalletDtl Where InventoryPalletDtlID = " & lKey, False)
		If objRecordset.EOF Then
			objRecordset.Close()
			LoadDataFromDB = False
			Exit Function
		End If
		b = True
		' Each column value passes through a service helper chosen by column type before it is
		' stored: SB_MyVal for numbers, SB_MyTrim for text and DB_MyDate for dates.
		lInventoryPalletDtlID = G_objService.SB_MyVal(objRecordset.Fields("InventoryPalletDtlID").Value)
		lInventoryID = G_objService.SB_MyVal(objRecordset.Fields("InventoryID").Value)
		lInventoryPalletID = G_objService.SB_MyVal(objRecordset.Fields("InventoryPalletID").Value)
		lPalletDtlID = G_objService.SB_MyVal(objRecordset.Fields("PalletDtlID").Value)
		lPalletDtlRestQty = G_objService.SB_MyVal(objRecordset.Fields("PalletDtlRestQty").Value)
		strPalletDtlBarCode = G_objService.SB_MyTrim(objRecordset.Fields("PalletDtlBarCode").Value)
		strPltDtlRealLoctionNo = G_objService.SB_MyTrim(objRecordset.Fields("PltDtlRealLoctionNo").Value)
		cPltDtlRealQty = G_objService.SB_MyVal(objRecordset.Fields("PltDtlRealQty").Value)
		lCheckFlag = G_objService.SB_MyVal(objRecordset.Fields("CheckFlag").Value)
		strCheckPerSonNo = G_objService.SB_MyTrim(objRecordset.Fields("CheckPerSonNo").Value)
		dtCheckDate = G_objService.DB_MyDate(objRecordset.Fields("CheckDate").Value)
		dtMakingDate = G_objService.DB_MyDate(objRecordset.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(objRecordset.Fields("MakingPersonNo").Value)
		lPltDtlFromType = G_objService.SB_MyVal(objRecordset.Fields("PltDtlFromType").Value)
		strPltDtlError = G_objService.SB_MyTrim(objRecordset.Fields("PltDtlError").Value)
		strCustomerNo = G_objService.SB_MyTrim(objRecordset.Fields("CustomerNo").Value)
		lPltDtlErrorType = G_objService.SB_MyVal(objRecordset.Fields("PltDtlErrorType").Value)
		strPltDtlStyleNo = G_objService.SB_MyTrim(objRecordset.Fields("PltDtlStyleNo").Value)
		strPltDtlMacthNo = G_objService.SB_MyTrim(objRecordset.Fields("PltDtlMacthNo").Value)
		strPltDtlCargoNo = G_objService.SB_MyTrim(objRecordset.Fields("PltDtlCargoNo").Value)
		strWareHouseNo = G_objService.SB_MyTrim(objRecordset.Fields("WareHouseNo").Value)
		strPackgeNo = G_objService.SB_MyTrim(objRecordset.Fields("PackgeNo").Value)
		lInQtyPerPackge = G_objService.SB_MyVal(objRecordset.Fields("InQtyPerPackge").Value)
		objRecordset.Close()
		Return b
' objRecordset is still Nothing if the select itself failed, hence the check before closing. An
' open recordset is closed so it does not keep holding the result.
L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		If Not objRecordset Is Nothing Then
			If objRecordset.State <> ADODB.ObjectStateEnum.adStateClosed Then objRecordset.Close()
		End If
		Return False
	End Function
	''' <summary>
	''' Writes every column except the key, using the values currently in the fields. Text goes
	''' through SB_FormatSQLString inside single quotes, and numbers are inlined without quotes.
	''' </summary>
	Friend Function GetUpdateSQL() As String
		Dim strSQL As String
		strSQL = "Update WMSInventoryPalletDtl Set "
		strSQL = strSQL & "InventoryID=" & lInventoryID & ","
		strSQL = strSQL & "InventoryPalletID=" & lInventoryPalletID & ","
		strSQL = strSQL & "PalletDtlID=" & lPalletDtlID & ","
		strSQL = strSQL & "PalletDtlRestQty=" & lPalletDtlRestQty & ","
		strSQL = strSQL & "PalletDtlBarCode='" & G_objService.SB_FormatSQLString(strPalletDtlBarCode) & "',"
		strSQL = strSQL & "PltDtlRealLoctionNo='" & G_objService.SB_FormatSQLString(strPltDtlRealLoctionNo) & "',"
		strSQL = strSQL & "PltDtlRealQty=" & cPltDtlRealQty & ","
		strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
		strSQL = strSQL & "CheckPerSonNo='" & G_objService.SB_FormatSQLString(strCheckPerSonNo) & "',"
		' Dates are written as text in yyyy-MM-dd HH:mm:ss form, so a cleared date becomes
		' '1900-01-01 00:00:00'.
		strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "PltDtlFromType=" & lPltDtlFromType & ","
		strSQL = strSQL & "PltDtlError='" & G_objService.SB_FormatSQLString(strPltDtlError) & "',"
		strSQL = strSQL & "PltDtlErrorType=" & lPltDtlErrorType & ","
		strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL = strSQL & "PltDtlStyleNo='" & G_objService.SB_FormatSQLString(strPltDtlStyleNo) & "',"
		strSQL = strSQL & "PltDtlMacthNo='" & G_objService.SB_FormatSQLString(strPltDtlMacthNo) & "',"
		strSQL = strSQL & "PltDtlCargoNo='" & G_objService.SB_FormatSQLString(strPltDtlCargoNo) & "',"
		strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
		strSQL = strSQL & "PackgeNo='" & G_objService.SB_FormatSQLString(strPackgeNo) & "',"
		strSQL = strSQL & "InQtyPerPackge=" & lInQtyPerPackge
		strSQL = strSQL & " Where InventoryPalletDtlID=" & lInventoryPalletDtlID
		Return strSQL
	End Function
	''' <summary>
	''' The key column is left out because SaveToDB takes the key from DB_GetInsertID. The column
	''' list and the Values list hold 22 entries each and must stay in the same order. A new column
	''' has to be added in both lists, in GetUpdateSQL and in LoadDataFromDB.
	''' </summary>
	Friend Function GetInsertSQL() As String
		Dim strSQL As String
		strSQL = "Insert Into WMSInventoryPalletDtl ("
		strSQL = strSQL & "InventoryID,"
		strSQL = strSQL & "InventoryPalletID,"
		strSQL = strSQL & "PalletDtlID,"
		strSQL = strSQL & "PalletDtlRestQty,"
		strSQL = strSQL & "PalletDtlBarCode,"
		strSQL = strSQL & "PltDtlRealLoctionNo,"
		strSQL = strSQL & "PltDtlRealQty,"
		strSQL = strSQL & "CheckFlag,"
		strSQL = strSQL & "CheckPerSonNo,"
		strSQL = strSQL & "CheckDate,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "PltDtlFromType,"
		strSQL = strSQL & "PltDtlError,"
		strSQL = strSQL & "PltDtlErrorType,"
		strSQL = strSQL & "CustomerNo,"
		strSQL = strSQL & "PltDtlStyleNo,"
		strSQL = strSQL & "PltDtlMacthNo,"
		strSQL = strSQL & "PltDtlCargoNo,"
		strSQL = strSQL & "WareHouseNo,"
		strSQL = strSQL & "PackgeNo,"
		strSQL = strSQL & "InQtyPerPackge"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lInventoryID & ","
		strSQL = strSQL & lInventoryPalletID & ","
		strSQL = strSQL & lPalletDtlID & ","
		strSQL = strSQL & lPalletDtlRestQty & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletDtlBarCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltDtlRealLoctionNo) & "',"
		strSQL = strSQL & cPltDtlRealQty & ","
		strSQL = strSQL & lCheckFlag & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPerSonNo) & "',"
		strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & lPltDtlFromType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltDtlError) & "',"
		strSQL = strSQL & lPltDtlErrorType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltDtlStyleNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltDtlMacthNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPltDtlCargoNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackgeNo) & "',"
		strSQL = strSQL & lInQtyPerPackge
		strSQL = strSQL & ")"
		Return strSQL
	End Function
	''' <summary>
	''' Resets every field and sets the status to NEW. IDs go to -1, numbers to 0, text to "" and
	''' dates to 1900-01-01, which are the values GetInsertSQL would write for an untouched object.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysObjStatusConstants.enSLS_NEW
		lInventoryPalletDtlID = -1
		lInventoryID = -1
		lInventoryPalletID = -1
		lPalletDtlID = -1
		lPalletDtlRestQty = 0
		strPalletDtlBarCode = ""
		strPltDtlRealLoctionNo = ""
		cPltDtlRealQty = 0
		lCheckFlag = 0
		strCheckPerSonNo = ""
		' The string is converted to a Date on assignment, giving midnight of that day.
		dtCheckDate = "1900-01-01"
		dtMakingDate = "1900-01-01"
		strMakingPersonNo = ""
		lPltDtlFromType = 0
		strPltDtlError = ""
		lPltDtlErrorType = 0
		strCustomerNo = ""
		strPltDtlStyleNo = ""
		strPltDtlMacthNo = ""
		strPltDtlCargoNo = ""
		strWareHouseNo = ""
		strPackgeNo = ""
		lInQtyPerPackge = 0
	End Sub
	Private Sub SetDefaultNew()
		ClearData()
	End Sub
	''' <summary>
	''' Only an UpToDate object becomes ModifyTobeSaved. A NEW object stays NEW, so its edits are
	''' still saved by an insert, and the ModifyTobeSaved and Deleted states are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysObjStatusConstants.enSLS_NEW
			Case SysObjStatusConstants.enSLS_ModifyTobeSaved
			Case SysObjStatusConstants.enSLS_UpToDate
				lObjStatus = SysObjStatusConstants.enSLS_ModifyTobeSaved
			Case SysObjStatusConstants.enSLS_Deleted
		End Select
	End Sub
End Class
