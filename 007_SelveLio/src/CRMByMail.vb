''' <summary>
''' Holds one row of the CRMByMail table in private fields and moves it to and from the database
''' through G_objService, using SQL text built in this class. Each data property setter that
''' receives a different value calls ChangeObjStatus, which turns a READY object into TOUPDATE.
''' SaveToDB reads that status to choose INSERT for NEW, UPDATE for TOUPDATE, or nothing for READY.
''' LoadFromDB fills the fields through LoadDataFromDB and marks the object READY, while ClearData,
''' CopyFromDB and Delete put it back to NEW with lID at -1. Failures return False and leave text in
''' ErrorMessage; makeQuotedPriceCode builds the next order code.
''' </summary>
Public Class CRMByMail
	Inherits CalvoBex.SysBaseCargo

#Region "类成员变量"
	''' <summary>
	''' Drives SaveToDB: NEW inserts, TOUPDATE updates, READY does nothing, and any other value is
	''' reported as an error.
	''' </summary>
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  '对象的状态
	''' <summary>
	''' The error handlers append ErrorToString() to this text rather than replace it, so it can
	''' still hold text from earlier calls; only the literal messages assigned with "=" overwrite
	''' it.
	''' </summary>
	Private strErrorMsg As String					'信息
	''' <summary>
	''' -1 means no database row; LoadFromDB, CopyFromDB and Delete fall back to this value when
	''' called without a key, and refuse to act when it is still negative.
	''' </summary>
	Private lID As Int32					'ID
	Private strOrderBillCode As String					'订单号
	Private strDRCode As String					'快递单号
	Private dtMakingDate As DateTime					'制单时间
	Private strMakingPersonNo As String					'制单人员编号
	Private strFixCarrierNo As String					'承运商编号
	Private strLoadProvinceNo As String					'发货方所在省
	Private dtCtlCCapDate As DateTime					'发货时间
	Private strLoadCityNo As String					'发货方所在市
	Private strLoadAreaNo As String					'发货方所在区/县
	Private strShipperPersonNo As String					'发货客户联系人
	Private strShipperTel As String					'发货客户电话
	Private strShipper As String					'发货方单位
	Private strDestProvinceNo As String					'收货方所在省
	Private strDestCityNo As String					'收货方所在市
	Private strDestAreaNo As String					'收货方所在区/县
	Private dtFixArriveDate As DateTime					'派达时间
	Private strConsigneePerson As String					'收货客户联系人
	Private strConsigneeTel As String					'收货客户电话
	Private strConsignee As String					'收货方单位
	Private strOrderBillNote As String					'备注
	Private strCustomerNo As String					'源渠道
	Private strMailContent As String					'投诉内容
#End Region


#Region "类属性处理"
	''' <summary>
	''' Goes through SetDefaultNew to ClearData, so a new object starts as NEW with lID -1, empty
	''' strings and dates of 1900-01-01.
	''' </summary>
	Public Sub New()
		SetDefaultNew()
	End Sub

	Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
		' A service is stored only while it reports a connection; on False the previously held
		' G_objService stays in place and is still used by every database method.
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function

	Public Property ObjStatus As CalvoBex.SysConst.SysObjStatusConstants    '对象的状态
		Get
			ObjStatus = lObjStatus
		End Get
		Set(value As CalvoBex.SysConst.SysObjStatusConstants)
			' Assigning ObjStatus directly skips ChangeObjStatus, so a caller can force, for
			' example, READY to make SaveToDB write nothing.
			If lObjStatus <> value Then
				lObjStatus = value
			End If
		End Set
	End Property

	Public Property ErrorMessage As String					'信息
		Get
			ErrorMessage = strErrorMsg
		End Get
		Set(value As String)
			strErrorMsg = value
		End Set
	End Property

	Public Property ID As Int32					'ID
		Get
			ID = lID
		End Get
		Set(value As Int32)
			' Changing ID does not touch the status, yet it changes the row that GetUpdateSQL
			' targets and the default key for LoadFromDB and Delete.
			lID = value
		End Set
	End Property

	Public Property OrderBillCode As String					'订单号
		Get
			OrderBillCode = strOrderBillCode
		End Get
		Set(value As String)
			' ChangeObjStatus runs only on a real change, so writing back the value just loaded
			' keeps a READY object READY; in VB a Nothing string compares equal to "", so that
			' swap is not a change either.
			If strOrderBillCode <> value Then
				strOrderBillCode = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DRCode As String					'快递单号
		Get
			DRCode = strDRCode
		End Get
		Set(value As String)
			If strDRCode <> value Then
				strDRCode = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingDate As DateTime					'制单时间
		Get
			MakingDate = dtMakingDate
		End Get
		Set(value As DateTime)
			' Same rule as the string setters: an equal DateTime leaves the status alone, a
			' different one moves READY to TOUPDATE.
			If dtMakingDate <> value Then
				dtMakingDate = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingPersonNo As String					'制单人员编号
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(value As String)
			If strMakingPersonNo <> value Then
				strMakingPersonNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FixCarrierNo As String					'承运商编号
		Get
			FixCarrierNo = strFixCarrierNo
		End Get
		Set(value As String)
			If strFixCarrierNo <> value Then
				strFixCarrierNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LoadProvinceNo As String					'发货方所在省
		Get
			LoadProvinceNo = strLoadProvinceNo
		End Get
		Set(value As String)
			If strLoadProvinceNo <> value Then
				strLoadProvinceNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CtlCCapDate As DateTime					'发货时间
		Get
			CtlCCapDate = dtCtlCCapDate
		End Get
		Set(value As DateTime)
			If dtCtlCCapDate <> value Then
				dtCtlCCapDate = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LoadCityNo As String					'发货方所在市
		Get
			LoadCityNo = strLoadCityNo
		End Get
		Set(value As String)
			If strLoadCityNo <> value Then
				strLoadCityNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LoadAreaNo As String					'发货方所在区/县
		Get
			LoadAreaNo = strLoadAreaNo
		End Get
		Set(value As String)
			If strLoadAreaNo <> value Then
				strLoadAreaNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ShipperPersonNo As String					'发货客户联系人
		Get
			ShipperPersonNo = strShipperPersonNo
		End Get
		Set(value As String)
			If strShipperPersonNo <> value Then
				strShipperPersonNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ShipperTel As String					'发货客户电话
		Get
			ShipperTel = strShipperTel
		End Get
		Set(value As String)
			If strShipperTel <> value Then
				strShipperTel = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Shipper As String					'发货方单位
		Get
			Shipper = strShipper
		End Get
		Set(value As String)
			If strShipper <> value Then
				strShipper = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DestProvinceNo As String					'收货方所在省
		Get
			DestProvinceNo = strDestProvinceNo
		End Get
		Set(value As String)
			If strDestProvinceNo <> value Then
				strDestProvinceNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DestCityNo As String					'收货方所在市
		Get
			DestCityNo = strDestCityNo
		End Get
		Set(value As String)
			If strDestCityNo <> value Then
				strDestCityNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DestAreaNo As String					'收货方所在区/县
		Get
			DestAreaNo = strDestAreaNo
		End Get
		Set(value As String)
			If strDestAreaNo <> value Then
				strDestAreaNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FixArriveDate As DateTime					'派达时间
		Get
			FixArriveDate = dtFixArriveDate
		End Get
		Set(value As DateTime)
			If dtFixArriveDate <> value Then
				dtFixArriveDate = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ConsigneePerson As String					'收货客户联系人
		Get
			ConsigneePerson = strConsigneePerson
		End Get
		Set(value As String)
			If strConsigneePerson <> value Then
				strConsigneePerson = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ConsigneeTel As String					'收货客户电话
		Get
			ConsigneeTel = strConsigneeTel
		End Get
		Set(value As String)
			If strConsigneeTel <> value Then
				strConsigneeTel = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Consignee As String					'收货方单位
		Get
			Consignee = strConsignee
		End Get
		Set(value As String)
			If strConsignee <> value Then
				strConsignee = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrderBillNote As String					'备注
		Get
			OrderBillNote = strOrderBillNote
		End Get
		Set(value As String)
			If strOrderBillNote <> value Then
				strOrderBillNote = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CustomerNo As String					'源渠道
		Get
			CustomerNo = strCustomerNo
		End Get
		Set(value As String)
			If strCustomerNo <> value Then
				strCustomerNo = value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MailContent As String					'投诉内容
		Get
			MailContent = strMailContent
		End Get
		Set(value As String)
			If strMailContent <> value Then
				strMailContent = value
				ChangeObjStatus()
			End If
		End Set
	End Property


#End Region

#Region "Object Opertaion procedures"
	''' <summary>
	''' Reads row lKey into the fields and marks the object READY; on any failure all fields are
	''' cleared to the NEW defaults, so a failed load never leaves a half-filled object.
	''' </summary>
	Public Function LoadFromDB(Optional lKey As Int32 = -1) As Boolean
		On Error GoTo L1
		Dim bRet As Boolean
		' With the default -1 the current lID is used; if that is also negative the function
		' returns False without touching ErrorMessage or the fields.
		If lKey < 0 Then lKey = lID
		If lKey < 0 Then
			LoadFromDB = False
			Exit Function
		End If

		bRet = False
		If G_objService.DB_IsConnect() Then
			' LoadDataFromDB returns False both for a missing row and for a read error, and both
			' go to the handler below.
			If LoadDataFromDB(lKey) Then
				lID = lKey
				bRet = True
			Else
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		' Set only after a full read, so the next property change switches the object to TOUPDATE
		' and SaveToDB issues an UPDATE for this key.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_READY
		LoadFromDB = bRet
		Exit Function

L1:   '错误的处理
		' ClearData resets lID to -1 and the status to NEW, so after a failed load a SaveToDB call
		' would insert rather than update.
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function

	''' <summary>
	''' Produces an unsaved duplicate of row lKey: the fields come from that row, but the object is
	''' NEW, so the next SaveToDB inserts a fresh row.
	''' </summary>
	Public Function CopyFromDB(Optional lKey As Int32 = -1) As Boolean
		Dim bRet As Boolean
		bRet = lKey < 0
		If bRet Then lKey = lID
		bRet = lKey < 0
		If bRet Then
			CopyFromDB = False
		Else
			' The record is already loaded and unedited, so it is reused without a database read.
			' lID is reset to -1 as below, so the copy no longer points at the source row.
			bRet = (lKey = lID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_READY)
			If bRet Then
				lID = -1
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
				CopyFromDB = True
			Else
				' Any other key, or an edited or NEW object, forces a real read; on failure
				' LoadFromDB has already cleared the fields.
				bRet = LoadFromDB(lKey)
				If bRet Then
					lID = -1
					lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
					CopyFromDB = True
				Else
					CopyFromDB = False
				End If
			End If
		End If
	End Function

	''' <summary>
	''' Writes the object according to lObjStatus and leaves it READY on success; it is the only
	''' method here that turns a NEW or TOUPDATE object into READY.
	''' </summary>
	Public Function SaveToDB() As Boolean
		On Error GoTo L1
		Dim bRet As Boolean
		Dim strSQL As String
		If G_objService.DB_IsConnect() Then
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
					strSQL = GetInsertSQL()
					' The INSERT omits the ID column, so the key comes back from DB_GetInsertID
					' and becomes lID for later updates and deletes.
					lID = G_objService.DB_GetInsertID(strSQL, False)
					' A value of 0 or less counts as a failed insert; lID keeps that value and the
					' status stays NEW.
					If lID > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_READY
						bRet = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_TOUPDATE
					strSQL = GetUpdateSQL()
					' The UPDATE targets WHERE ID=lID, so lID must still name the loaded row at
					' this point.
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_READY
						bRet = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
				' Nothing changed since the last load or save, so no SQL is sent and the call
				' succeeds.
				Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_READY
					bRet = True
				' Reached by OBJ_STATUS_DISABLED or any unknown value; such an object cannot be
				' saved until its status is changed through ObjStatus.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		SaveToDB = bRet
		Exit Function

L1:   '错误的处理
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function

	'物理删除，只根据ID
	Public Function Delete(Optional lKey As Int32 = -1) As Boolean
		' Removes row lKey from the table and, on success, clears this object to NEW even when
		' lKey was not its own ID.
		On Error GoTo L1
		Dim bRet As Boolean
		Dim strSQL As String
		' Same key fallback as LoadFromDB, but a missing key does leave a message in ErrorMessage.
		If lKey < 0 Then lKey = lID
		If lKey < 0 Then
			strErrorMsg = "请输入编号!"
			Delete = False
			Exit Function
		End If

		bRet = False
		If G_objService.DB_IsConnect() Then

			' lKey is an Int32, so the number is concatenated as digits, e.g. key 12 gives "Delete
			' From CRMByMail Where ID= 12".
			strSQL = "Delete From CRMByMail Where ID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
				bRet = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			bRet = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' Runs only after a successful delete and resets lID to -1, so a later SaveToDB inserts
		' the data as a new row instead of updating the deleted one.
		ClearData()
		Delete = bRet
		Exit Function

L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function

	''' <summary>
	''' Copies every column of row lKey into the fields without changing lObjStatus; the caller
	''' decides the status afterwards.
	''' </summary>
	Private Function LoadDataFromDB(lKey As Int32) As Boolean
		On Error GoTo L0

		Dim objRecord As ADODB.Recordset
		Dim bRet As Boolean
		objRecord = G_objService.DB_ExecSelectSQL("Select * From CRMByMail Where ID = " & lKey, False)
		' No row: the function exits without assigning its result, so it returns the Boolean
		' default False.
		If objRecord.EOF Then
			bRet = False
			objRecord.Close()
			Exit Function
		Else
			bRet = True
		End If

		' lID is taken from the record itself, not from lKey.
		lID = CInt(G_objService.SB_MyVal(objRecord.Fields("ID").Value))
		strOrderBillCode = G_objService.SB_MyTrim(objRecord.Fields("OrderBillCode").Value)
		strDRCode = G_objService.SB_MyTrim(objRecord.Fields("DRCode").Value)
		dtMakingDate = G_objService.DB_MyDate(objRecord.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(objRecord.Fields("MakingPersonNo").Value)
		strFixCarrierNo = G_objService.SB_MyTrim(objRecord.Fields("FixCarrierNo").Value)
		strLoadProvinceNo = G_objService.SB_MyTrim(objRecord.Fields("LoadProvinceNo").Value)
		dtCtlCCapDate = G_objService.DB_MyDate(objRecord.Fields("CtlCCapDate").Value)
		strLoadCityNo = G_objService.SB_MyTrim(objRecord.Fields("LoadCityNo").Value)
		strLoadAreaNo = G_objService.SB_MyTrim(objRecord.Fields("LoadAreaNo").Value)
		strShipperPersonNo = G_objService.SB_MyTrim(objRecord.Fields("ShipperPersonNo").Value)
		strShipperTel = G_objService.SB_MyTrim(objRecord.Fields("ShipperTel").Value)
		strShipper = G_objService.SB_MyTrim(objRecord.Fields("Shipper").Value)
		strDestProvinceNo = G_objService.SB_MyTrim(objRecord.Fields("DestProvinceNo").Value)
		strDestCityNo = G_objService.SB_MyTrim(objRecord.Fields("DestCityNo").Value)
		strDestAreaNo = G_objService.SB_MyTrim(objRecord.Fields("DestAreaNo").Value)
		dtFixArriveDate = G_objService.DB_MyDate(objRecord.Fields("FixArriveDate").Value)
		strConsigneePerson = G_objService.SB_MyTrim(objRecord.Fields("ConsigneePerson").Value)
		strConsigneeTel = G_objService.SB_MyTrim(objRecord.Fields("ConsigneeTel").Value)
		strConsignee = G_objService.SB_MyTrim(objRecord.Fields("Consignee").Value)
		strOrderBillNote = G_objService.SB_MyTrim(objRecord.Fields("OrderBillNote").Value)
		strCustomerNo = G_objService.SB_MyTrim(objRecord.Fields("CustomerNo").Value)
		strMailContent = G_objService.SB_MyTrim(objRecord.Fields("MailContent").Value)
		objRecord.Close()

		LoadDataFromDB = bRet
		Exit Function

L0:   '错误的处理
		' The recordset is closed only if it exists and is still open, so a failure before or
		' after opening does not raise a second error here.
		If Not objRecord Is Nothing AndAlso objRecord.State = ADODB.ObjectStateEnum.adStateOpen Then objRecord.Close()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
	End Function


	''' <summary>
	''' Sets all 22 data columns from the fields, whatever has changed; strings pass through
	''' SB_FormatSQLString and dates use "yyyy-MM-dd HH:mm:ss", e.g. the default date becomes
	''' '1900-01-01 00:00:00'.
	''' </summary>
	Friend Function GetUpdateSQL() As String
		GetUpdateSQL = "Update CRMByMail Set "
		GetUpdateSQL = GetUpdateSQL & "OrderBillCode='" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
		GetUpdateSQL = GetUpdateSQL & "DRCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
		GetUpdateSQL = GetUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "FixCarrierNo='" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "LoadProvinceNo='" & G_objService.SB_FormatSQLString(strLoadProvinceNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "CtlCCapDate='" & Format(dtCtlCCapDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "LoadCityNo='" & G_objService.SB_FormatSQLString(strLoadCityNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "LoadAreaNo='" & G_objService.SB_FormatSQLString(strLoadAreaNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "ShipperPersonNo='" & G_objService.SB_FormatSQLString(strShipperPersonNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "ShipperTel='" & G_objService.SB_FormatSQLString(strShipperTel) & "',"
		GetUpdateSQL = GetUpdateSQL & "Shipper='" & G_objService.SB_FormatSQLString(strShipper) & "',"
		GetUpdateSQL = GetUpdateSQL & "DestProvinceNo='" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "DestCityNo='" & G_objService.SB_FormatSQLString(strDestCityNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "DestAreaNo='" & G_objService.SB_FormatSQLString(strDestAreaNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "FixArriveDate='" & Format(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetUpdateSQL = GetUpdateSQL & "ConsigneePerson='" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
		GetUpdateSQL = GetUpdateSQL & "ConsigneeTel='" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
		GetUpdateSQL = GetUpdateSQL & "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
		GetUpdateSQL = GetUpdateSQL & "OrderBillNote='" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
		GetUpdateSQL = GetUpdateSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "MailContent='" & G_objService.SB_FormatSQLString(strMailContent) & "'"
		' lID decides which row is updated; with -1 the statement matches no row with a negative
		' ID.
		GetUpdateSQL = GetUpdateSQL & " Where ID=" & lID
	End Function

	''' <summary>
	''' Builds the INSERT with the same 22 columns as GetUpdateSQL but without ID; the column list
	''' and the value list must stay in the same order, or values land in the wrong columns.
	''' </summary>
	Friend Function GetInsertSQL() As String
		GetInsertSQL = "Insert Into CRMByMail ("
		GetInsertSQL = GetInsertSQL & "OrderBillCode,"
		GetInsertSQL = GetInsertSQL & "DRCode,"
		GetInsertSQL = GetInsertSQL & "MakingDate,"
		GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
		GetInsertSQL = GetInsertSQL & "FixCarrierNo,"
		GetInsertSQL = GetInsertSQL & "LoadProvinceNo,"
		GetInsertSQL = GetInsertSQL & "CtlCCapDate,"
		GetInsertSQL = GetInsertSQL & "LoadCityNo,"
		GetInsertSQL = GetInsertSQL & "LoadAreaNo,"
		GetInsertSQL = GetInsertSQL & "ShipperPersonNo,"
		GetInsertSQL = GetInsertSQL & "ShipperTel,"
		GetInsertSQL = GetInsertSQL & "Shipper,"
		GetInsertSQL = GetInsertSQL & "DestProvinceNo,"
		GetInsertSQL = GetInsertSQL & "DestCityNo,"
		GetInsertSQL = GetInsertSQL & "DestAreaNo,"
		GetInsertSQL = GetInsertSQL & "FixArriveDate,"
		GetInsertSQL = GetInsertSQL & "ConsigneePerson,"
		GetInsertSQL = GetInsertSQL & "ConsigneeTel,"
		GetInsertSQL = GetInsertSQL & "Consignee,"
		GetInsertSQL = GetInsertSQL & "OrderBillNote,"
		GetInsertSQL = GetInsertSQL & "CustomerNo,"
		GetInsertSQL = GetInsertSQL & "MailContent"
		GetInsertSQL = GetInsertSQL & ") Values("
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
		GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLoadProvinceNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & Format(dtCtlCCapDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLoadCityNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLoadAreaNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strShipperPersonNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strShipperTel) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDestCityNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDestAreaNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & Format(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMailContent) & "'"
		GetInsertSQL = GetInsertSQL & ")"
	End Function


	''' <summary>
	''' Resets every field to the NEW defaults: lID -1, empty strings and 1900-01-01 for the three
	''' dates, matching the date format written by the SQL builders.
	''' </summary>
	Public Sub ClearData(Optional bCopy As Boolean = False)
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
		lID = -1
		strOrderBillCode = ""
		strDRCode = ""
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		strFixCarrierNo = ""
		strLoadProvinceNo = ""
		dtCtlCCapDate = CDate("1900-01-01")
		strLoadCityNo = ""
		strLoadAreaNo = ""
		strShipperPersonNo = ""
		strShipperTel = ""
		strShipper = ""
		strDestProvinceNo = ""
		strDestCityNo = ""
		strDestAreaNo = ""
		dtFixArriveDate = CDate("1900-01-01")
		strConsigneePerson = ""
		strConsigneeTel = ""
		strConsignee = ""
		strOrderBillNote = ""
		strCustomerNo = ""
		strMailContent = ""
	End Sub

	Private Sub SetDefaultNew()
		ClearData()
	End Sub

	''' <summary>
	''' Only READY moves to TOUPDATE; NEW stays NEW so a new object still inserts, and TOUPDATE and
	''' DISABLED are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_TOUPDATE
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_READY
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_TOUPDATE
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_DISABLED
		 End Select
	End Sub

	''' <summary>
	''' Returns the next OrderBillCode of the form "KD" + two-digit year + two-digit month +
	''' four-digit sequence.
	''' </summary>
	Function makeQuotedPriceCode() As String
		Dim lPrefixLen As Integer
		Dim tb_code As System.Data.DataTable = Nothing
		Dim strTmp As String
		Dim strCenterCode As String
		makeQuotedPriceCode = ""
		strTmp = ""
		strCenterCode = G_objService.LG_GetParaStr(100)

		' Format(Now, "yyMM") gives four digits, so the prefix is always six characters long.
		makeQuotedPriceCode = "KD" & Format(Now, "yyMM")
		lPrefixLen = Len(makeQuotedPriceCode)

		' With a six-character prefix, lPrefixLen + 4 is added numerically before the "&" joins
		' it, giving len(OrderBillCode)=10, so only ten-character codes of the current month are
		' searched; "0001" is the value passed for when none exist.
		strTmp = G_objService.SB_GetNextIndex("CRMByMail", "OrderBillCode", "substring(OrderBillCode,1," & lPrefixLen & ")='" & makeQuotedPriceCode & "'" & "and len(OrderBillCode)=" & lPrefixLen + 4, "0001")
		' A result longer than four characters is used as the whole code; otherwise it is a
		' four-character sequence such as "0001" and is appended to the prefix, giving e.g. a
		' ten-character "KD" + yyMM + "0001".
		If strTmp.Length > 4 Then
			makeQuotedPriceCode = strTmp
		Else
			makeQuotedPriceCode = makeQuotedPriceCode & strTmp
		End If
	End Function
#End Region
End Class
