' Holds one SvcOrderCustomer row in memory and moves it to and from the database through
' G_objService, which SetService assigns. A property setter that changes a value calls
' ChangeObjStatus, which turns an Ok object into Changed. SaveToDB uses that status to choose
' between an insert, an update or doing nothing. LoadFromDB fills the fields through
' LoadDataFromDB and marks the object Ok. CopyFromDB loads in the same way but then drops the ID
' and marks the object SNew, so the next save inserts a copy. Before each insert or update,
' CheckData fills contact details from master data, and failures add text to ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

''' <summary>
''' Each instance stands for at most one row, keyed by lOrderCustomerID. A value of -1 there means
''' the object is not tied to a stored row.
''' </summary>
Public Class SvcOrderCustomer
	Inherits CalvoBex.SysBaseCargo
	'*****************************************************************************************
	'*******************************以下是私有变量定义*******************************************
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' Failing methods append to this text, and nothing in the class resets it, so it can hold
	''' messages from several earlier failures. Only an empty key passed to Delete replaces it.
	''' </summary>
	Private strErrorMsg As String
	'*****************************************************************************************
	'*******************************以下是表结构对应属性***************************************
	Private lOrderCustomerID As Integer
	Private strCustomerNo As String
	Private strSubCustomerNo As String
	Private strContactor As String
	Private strTel As String
	Private strFax As String
	Private strAddress As String
	Private strCustomerCode As String
	Private strFixAgentNo As String
	Private strFixConsigneeNo As String
	Private lFixFlag As Integer
	Private lClassType As Integer
	Private strInvoHead As String
	Private cDebitCount As Decimal
	Private strFixVessleName As String
	Private strFixVoyage As String
	Private dtFixShippingDate As Date
	Private dtFixArriveDate As Date
	Private strFixCarrierNo As String
	Private strFixOrderNote As String
	Private lFixDocType As Integer
	Private lFixDocIndex As Integer
	Private strInvoHeadNo As String
	Private strTradeModeNo As String
	Private strPayWayNo As String
	Private lTranshipFlag As Integer
	Private strContactorNo As String
	'*****************************************************************************************
	'*******************************以下是方法定义部分*****************************************
	Public Sub New()
		'setdefaultnew函数初始化缺省值
		SetDefaultNew()
	End Sub
	''' <summary>
	''' Returns True and stores the server only when it reports an open connection. Otherwise it
	''' returns False and leaves G_objService as it was.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		'功能：设置对象联结
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		End If
	End Function
	''' <summary>
	''' The setter writes the status directly, without the checks ChangeObjStatus makes. Forcing Ok
	''' here therefore makes SaveToDB skip the row, and forcing Deleted makes SaveToDB fail.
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
	''' <summary>
	''' Read this after a method returns False. It may also contain text from earlier failures,
	''' because the messages accumulate.
	''' </summary>
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	''' <summary>
	''' Unlike the other setters, this one never marks the object Changed. If the ID changes on a
	''' Changed object, the next update targets the new key.
	''' </summary>
	Public Property OrderCustomerID() As Integer
		Get
			OrderCustomerID = lOrderCustomerID
		End Get
		Set(ByVal Value As Integer)
				lOrderCustomerID = Value
		End Set
	End Property
	''' <summary>
	''' The remaining properties follow this pattern: the field is written and the status raised
	''' only when the new value differs. Re-assigning the same value therefore leaves an Ok object
	''' Ok.
	''' </summary>
	Public Property CustomerNo() As String
		Get
			CustomerNo = strCustomerNo
		End Get
		Set(ByVal Value As String)
			' VB string comparison treats Nothing as equal to an empty string, so assigning
			' Nothing over "" counts as no change.
			If strCustomerNo <> Value Then
				strCustomerNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property SubCustomerNo() As String
		Get
			SubCustomerNo = strSubCustomerNo
		End Get
		Set(ByVal Value As String)
			If strSubCustomerNo <> Value Then
				strSubCustomerNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' When ContactorNo is set, CheckData overwrites this value on save. When only CustomerNo is
	''' set and this is empty, CheckData fills it from MTObject.
	''' </summary>
	Public Property Contactor() As String
		Get
			Contactor = strContactor
		End Get
		Set(ByVal Value As String)
			If strContactor <> Value Then
				strContactor = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property Tel() As String
		Get
			Tel = strTel
		End Get
		Set(ByVal Value As String)
			If strTel <> Value Then
				strTel = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property Fax() As String
		Get
			Fax = strFax
		End Get
		Set(ByVal Value As String)
			If strFax <> Value Then
				strFax = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property Address() As String
		Get
			Address = strAddress
		End Get
		Set(ByVal Value As String)
			If strAddress <> Value Then
				strAddress = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CustomerCode() As String
		Get
			CustomerCode = strCustomerCode
		End Get
		Set(ByVal Value As String)
			If strCustomerCode <> Value Then
				strCustomerCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property FixAgentNo() As String
		Get
			FixAgentNo = strFixAgentNo
		End Get
		Set(ByVal Value As String)
			If strFixAgentNo <> Value Then
				strFixAgentNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property FixConsigneeNo() As String
		Get
			FixConsigneeNo = strFixConsigneeNo
		End Get
		Set(ByVal Value As String)
			If strFixConsigneeNo <> Value Then
				strFixConsigneeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' Like the other Integer columns, this is written into the SQL text as a bare number.
	''' </summary>
	Public Property FixFlag() As Integer
		Get
			FixFlag = lFixFlag
		End Get
		Set(ByVal Value As Integer)
			If lFixFlag <> Value Then
				lFixFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ClassType() As Integer
		Get
			ClassType = lClassType
		End Get
		Set(ByVal Value As Integer)
			If lClassType <> Value Then
				lClassType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property InvoHead() As String
		Get
			InvoHead = strInvoHead
		End Get
		Set(ByVal Value As String)
			If strInvoHead <> Value Then
				strInvoHead = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' Written into the SQL without quotes, in the text form VB gives the Decimal.
	''' </summary>
	Public Property DebitCount() As Decimal
		Get
			DebitCount = cDebitCount
		End Get
		Set(ByVal Value As Decimal)
			If cDebitCount <> Value Then
				cDebitCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property FixVessleName() As String
		Get
			FixVessleName = strFixVessleName
		End Get
		Set(ByVal Value As String)
			If strFixVessleName <> Value Then
				strFixVessleName = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property FixVoyage() As String
		Get
			FixVoyage = strFixVoyage
		End Get
		Set(ByVal Value As String)
			If strFixVoyage <> Value Then
				strFixVoyage = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' ClearData sets this to its fixed default instead of Date's zero value. GetInsertSQL and
	''' GetUpdateSQL send it formatted as year-month-day hour:minute:second.
	''' </summary>
	Public Property FixShippingDate() As Date
		Get
			FixShippingDate = dtFixShippingDate
		End Get
		Set(ByVal Value As Date)
			If dtFixShippingDate <> Value Then
				dtFixShippingDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property FixArriveDate() As Date
		Get
			FixArriveDate = dtFixArriveDate
		End Get
		Set(ByVal Value As Date)
			If dtFixArriveDate <> Value Then
				dtFixArriveDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property FixCarrierNo() As String
		Get
			FixCarrierNo = strFixCarrierNo
		End Get
		Set(ByVal Value As String)
			If strFixCarrierNo <> Value Then
				strFixCarrierNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property FixOrderNote() As String
		Get
			FixOrderNote = strFixOrderNote
		End Get
		Set(ByVal Value As String)
			If strFixOrderNote <> Value Then
				strFixOrderNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property	
	Public Property FixDocType() As Integer
		Get
			FixDocType = lFixDocType
		End Get
		Set(ByVal Value As Integer)
			If lFixDocType <> Value Then
				lFixDocType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FixDocIndex() As Integer
		Get
			FixDocIndex = lFixDocIndex
		End Get
		Set(ByVal Value As Integer)
			If lFixDocIndex <> Value Then
				lFixDocIndex = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property InvoHeadNo() As String
		Get
			InvoHeadNo = strInvoHeadNo
		End Get
		Set(ByVal Value As String)
			If strInvoHeadNo <> Value Then
				strInvoHeadNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property		
	Public Property TradeModeNo() As String
		Get
			TradeModeNo = strTradeModeNo
		End Get
		Set(ByVal Value As String)
			If strTradeModeNo <> Value Then
				strTradeModeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property	
	Public Property PayWayNo() As String
		Get
			PayWayNo = strPayWayNo
		End Get
		Set(ByVal Value As String)
			If strPayWayNo <> Value Then
				strPayWayNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property TranshipFlag() As Integer
		Get
			TranshipFlag = lTranshipFlag
		End Get
		Set(ByVal Value As Integer)
			If lTranshipFlag <> Value Then
				lTranshipFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' A non-empty value here makes CheckData replace Contactor with the name found for this
	''' number, and it also stops the MTObject lookup.
	''' </summary>
	Public Property ContactorNo() As String
		Get
			ContactorNo = strContactorNo
		End Get
		Set(ByVal Value As String)
			If strContactorNo <> Value Then
				strContactorNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' With no argument, the current ID is used. For example, a fresh object holds -1, so it exits
	''' and returns False without touching the error text. Any load failure clears the whole object
	''' back to SNew.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'功能：从数据库中读入一条记录
		'参数：key  主键
		'返回：TRUE  成功   FALSE   失败
		On Error GoTo ErrorHandle
		Dim bResult As Boolean

		' A negative key stands for "reload my own row".
		If lKey < 0 Then
			lKey = lOrderCustomerID
		End If
		If lKey < 0 Then Exit Function
		bResult = False
		' This assumes G_objService is already set. If it is not, the runtime error goes to
		' ErrorHandle like the other failures.
		If G_objService.DB_IsConnect Then			

			' LoadDataFromDB fills only the data fields, so the key and the status are set here,
			' after it succeeds.
			If LoadDataFromDB(lKey) = True Then
				lOrderCustomerID = lKey
				bResult = True
			Else
				GoTo ErrorHandle
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandle
		End If
		' A fresh load is unchanged by definition. Any later setter call moves the status to
		' Changed.
		lObjStatus = SysObjStatusConstants.Ok

		LoadFromDB = bResult
		Exit Function
		
ErrorHandle:
		' A missing row or a failed query leaves the object empty, with status SNew and ID -1,
		' rather than half filled.
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function
	''' <summary>
	''' The status of an Ok object with the same key is reset without a database read. If that
	''' object is Changed instead, the code falls through to LoadFromDB, and the reload discards its
	''' unsaved edits.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'功能：从数据库中读入一条记录
		'参数：key  主键
		'返回：TRUE  成功   FALSE   失败
		If lKey < 0 Then
			lKey = lOrderCustomerID
		End If
		If lKey < 0 Then Exit Function
		' If the object already holds this row unchanged, it is not reloaded. It is only marked
		' SNew, and the old ID becomes -1 as below; the insert in SaveToDB sets the new one.
		If lKey = lOrderCustomerID And lObjStatus = SysObjStatusConstants.Ok Then
			lOrderCustomerID = -1
			lObjStatus = SysObjStatusConstants.SNew
			CopyFromDB = True
			Exit Function
		End If
		' For example, on an object holding row 15, CopyFromDB(20) loads row 20 and then leaves ID
		' -1 and status SNew. SaveToDB then inserts a new row with row 20's values.
		If LoadFromDB(lKey) Then
			'将任务ID清空
			lOrderCustomerID = -1
			lObjStatus = SysObjStatusConstants.SNew
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	''' <summary>
	''' The parameters are used only after an insert: a non-negative lFromType makes the new ID be
	''' written into the bill identified by lBillKey. Updates ignore both parameters.
	''' </summary>
	Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
		'功能：把对象保存到数据库中
		On Error GoTo ErrorHandle
		Dim strSQL As String
		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
				' CheckData runs first, so the contact fields it fills are included in the INSERT
				' text built next.
				Case SysObjStatusConstants.SNew
					'关键数据不能为空
					CheckData()

					strSQL = GetInsertSQL()
					' The database assigns the key, and a result of 0 or less is treated as a
					' failed insert.
					lOrderCustomerID = G_objService.DB_GetInsertID(strSQL, False)
					If lOrderCustomerID > 0 Then
						lObjStatus = SysObjStatusConstants.Ok

						SaveToDB = True
						' SaveToDB is already True and the status already Ok when this update
						' runs. If the link fails, the function returns False, but the row stays
						' inserted. A second SaveToDB call sees Ok and returns True without trying
						' the link again.
						If lFromType >= 0 Then
							' GetSetIDsString builds the UPDATE that stores this customer ID in
							' the SO_CUSTOMER slot of the bill given by lFromType and lBillKey.
							If Not G_objService.DB_ExecUpdateSQL(modOrderBill.GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.SO_CUSTOMER, lBillKey, lOrderCustomerID), False) Then
								strErrorMsg = "关联单据错误!"
								GoTo ErrorHandle
							End If
						End If
					Else
						strErrorMsg = "新增数据错误!"
						GoTo ErrorHandle
					End If
				' An update rewrites every column, not only the ones that changed. The row is
				' chosen by the current lOrderCustomerID.
				Case SysObjStatusConstants.Changed
					CheckData()

					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatusConstants.Ok
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo ErrorHandle
					End If
				' Nothing changed since the last load or save, so no SQL is run and the call
				' counts as success.
				Case SysObjStatusConstants.Ok
					SaveToDB = True
				' Deleted and any unknown status end here. Such an object can only be reused after
				' ClearData or a load.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo ErrorHandle
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandle
		End If

		Exit Function
ErrorHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function
	''' <summary>
	''' Deletes by the given key, or by the current ID when no key is given. In either case, a
	''' successful delete clears this object afterwards, even when another row's key was passed.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrorHandle
		Dim bResult As Boolean
		Dim strSQL As String
		If lKey < 0 Then
			lKey = lOrderCustomerID
		End If
		' For example, a fresh object called with no key has ID -1, so nothing is sent to the
		' database and the call returns False.
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		bResult = False
		If G_objService.DB_IsConnect Then
			' The key is an Integer, so it is appended as a plain number.
			strSQL = "Delete SvcOrderCustomer Where OrderCustomerID= " & lKey
			' A statement that runs without error but matches no row still takes this branch.
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = SysObjStatusConstants.SNew
				bResult = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo ErrorHandle
			End If
			bResult = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandle
		End If
		' ClearData resets every field, sets the ID to -1 and sets the status to SNew, so the
		' object can be filled and saved as a new row.
		ClearData()
		Delete = bResult
		Exit Function
		
ErrorHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	''' <summary>
	''' Fills only the data fields from the row with the given key and returns False when no row
	''' matches. The key and the status are left for LoadFromDB to set.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo ErrorHandle
		Dim rsTemp As ADODB.Recordset

		rsTemp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderCustomer Where OrderCustomerID = " & lKey, False)
		' A missing row is not a runtime error, so no text is added to strErrorMsg on this path.
		If rsTemp.EOF Then
			rsTemp.Close()
			LoadDataFromDB = False
			Exit Function
		End If
		LoadDataFromDB = True
		' String columns go through SB_MyTrim, numeric columns through SB_MyVal and dates through
		' DB_MyDate, so that database values are turned into the field types before assignment.
		strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value)
		strSubCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("SubCustomerNo").Value)
		strContactor = G_objService.SB_MyTrim(rsTemp.Fields("Contactor").Value)
		strTel = G_objService.SB_MyTrim(rsTemp.Fields("Tel").Value)
		strFax = G_objService.SB_MyTrim(rsTemp.Fields("Fax").Value)
		strAddress = G_objService.SB_MyTrim(rsTemp.Fields("Address").Value)
		strCustomerCode = G_objService.SB_MyTrim(rsTemp.Fields("CustomerCode").Value)
		strFixAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("FixAgentNo").Value)
		strFixConsigneeNo = G_objService.SB_MyTrim(rsTemp.Fields("FixConsigneeNo").Value)
		' SB_MyVal's result is stored in Integer fields here and in the Decimal for DebitCount,
		' and Option Strict Off allows that narrowing.
		lFixFlag = G_objService.SB_MyVal(rsTemp.Fields("FixFlag").Value)
		lClassType = G_objService.SB_MyVal(rsTemp.Fields("ClassType").Value)
		strInvoHead = G_objService.SB_MyTrim(rsTemp.Fields("InvoHead").Value)
		cDebitCount = G_objService.SB_MyVal(rsTemp.Fields("DebitCount").Value)
		strFixVessleName = G_objService.SB_MyTrim(rsTemp.Fields("FixVessleName").Value)
		strFixVoyage = G_objService.SB_MyTrim(rsTemp.Fields("FixVoyage").Value)
		' Both date columns go through DB_MyDate rather than being read directly.
		dtFixShippingDate = G_objService.DB_MyDate(rsTemp.Fields("FixShippingDate").Value)
		dtFixArriveDate = G_objService.DB_MyDate(rsTemp.Fields("FixArriveDate").Value)
		strFixCarrierNo = G_objService.SB_MyTrim(rsTemp.Fields("FixCarrierNo").Value)
		strFixOrderNote = G_objService.SB_MyTrim(rsTemp.Fields("FixOrderNote").Value)
		lFixDocType = G_objService.SB_MyVal(rsTemp.Fields("FixDocType").Value)
		lFixDocIndex = G_objService.SB_MyVal(rsTemp.Fields("FixDocIndex").Value)
		strInvoHeadNo = G_objService.SB_MyTrim(rsTemp.Fields("InvoHeadNo").Value)
		strTradeModeNo = G_objService.SB_MyTrim(rsTemp.Fields("TradeModeNo").Value)
		strPayWayNo = G_objService.SB_MyTrim(rsTemp.Fields("PayWayNo").Value)
		lTranshipFlag = G_objService.SB_MyVal(rsTemp.Fields("TranshipFlag").Value)
		strContactorNo = G_objService.SB_MyTrim(rsTemp.Fields("ContactorNo").Value)

		rsTemp.Close()
		
		Exit Function
ErrorHandle:
		' The recordset may be Nothing when the query itself failed, so it is checked before its
		' state is read, and it is closed only if it is still open.
		If Not rsTemp Is Nothing Then
			If rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
		End If
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
	End Function	
	''' <summary>
	''' Builds one UPDATE that sets every data column from the fields and targets the row with
	''' lOrderCustomerID. String values go through SB_FormatSQLString inside single quotes, and
	''' numbers are written in bare.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		strSQL = "Update SvcOrderCustomer Set "
		'CustomerNo
		strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		'SubCustomerNo
		strSQL = strSQL & "SubCustomerNo='" & G_objService.SB_FormatSQLString(strSubCustomerNo) & "',"
		'Contactor
		strSQL = strSQL & "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
		'Tel
		strSQL = strSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
		'Fax
		strSQL = strSQL & "Fax='" & G_objService.SB_FormatSQLString(strFax) & "',"
		'Address
		strSQL = strSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
		'CustomerCode
		strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
		'FixAgentNo
		strSQL = strSQL & "FixAgentNo='" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
		'FixConsigneeNo
		strSQL = strSQL & "FixConsigneeNo='" & G_objService.SB_FormatSQLString(strFixConsigneeNo) & "',"
		'FixFlag
		strSQL = strSQL & "FixFlag=" & lFixFlag & ","
		'ClassType
		strSQL = strSQL & "ClassType=" & lClassType & ","
		'InvoHead
		strSQL = strSQL & "InvoHead='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
		'DebitCount
		strSQL = strSQL & "DebitCount=" & cDebitCount & ","
		'FixVessleName
		strSQL = strSQL & "FixVessleName='" & G_objService.SB_FormatSQLString(strFixVessleName) & "',"
		'FixVoyage
		strSQL = strSQL & "FixVoyage='" & G_objService.SB_FormatSQLString(strFixVoyage) & "',"
		'FixShippingDate
		strSQL = strSQL & "FixShippingDate='" & Format(dtFixShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		'FixArriveDate
		strSQL = strSQL & "FixArriveDate='" & Format(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
		'FixCarrierNo
		strSQL = strSQL & "FixCarrierNo='" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
		'FixOrderNote
		strSQL = strSQL & "FixOrderNote='" & G_objService.SB_FormatSQLString(strFixOrderNote) & "',"
		'FixDocType
		strSQL = strSQL & "FixDocType=" & lFixDocType & ","
		'FixDocIndex
		strSQL = strSQL & "FixDocIndex=" & lFixDocIndex & ","
		'InvoHeadNo
		strSQL = strSQL & "InvoHeadNo='" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
		'TradeModeNo
		strSQL = strSQL & "TradeModeNo='" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
		'PayWayNo
		strSQL = strSQL & "PayWayNo='" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
		'TranshipFlag
		strSQL = strSQL & "TranshipFlag=" & lTranshipFlag & ","
		'ContactorNo
		strSQL = strSQL & "ContactorNo='" & G_objService.SB_FormatSQLString(strContactorNo) & "'"

		' Only the last SET item has no trailing comma, so any column added at the end must also
		' move that comma.
		strSQL = strSQL & " Where OrderCustomerID=" & lOrderCustomerID
		GetUpdateSQL = strSQL
	End Function
	''' <summary>
	''' Builds the INSERT for every data column except OrderCustomerID, which the database generates
	''' and DB_GetInsertID returns. Values are formatted in the same way as in GetUpdateSQL.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		strSQL = "Insert Into SvcOrderCustomer ("
		strSQL = strSQL & "CustomerNo,"
		strSQL = strSQL & "SubCustomerNo,"
		strSQL = strSQL & "Contactor,"
		strSQL = strSQL & "Tel,"
		strSQL = strSQL & "Fax,"
		strSQL = strSQL & "Address,"
		strSQL = strSQL & "CustomerCode,"
		strSQL = strSQL & "FixAgentNo,"
		strSQL = strSQL & "FixConsigneeNo,"
		strSQL = strSQL & "FixFlag,"
		strSQL = strSQL & "ClassType,"
		strSQL = strSQL & "InvoHead,"
		strSQL = strSQL & "DebitCount,"
		strSQL = strSQL & "FixVessleName,"
		strSQL = strSQL & "FixVoyage,"
		strSQL = strSQL & "FixShippingDate,"
		strSQL = strSQL & "FixArriveDate,"
		strSQL = strSQL & "FixCarrierNo,"
		strSQL = strSQL & "FixOrderNote,"
		strSQL = strSQL & "FixDocType,"
		strSQL = strSQL & "FixDocIndex,"
		strSQL = strSQL & "InvoHeadNo,"
		' PayWayNo comes before TradeModeNo here and in the value list below. Both lists must keep
		' the same order, or the values land in the wrong columns.
		strSQL = strSQL & "PayWayNo,"
		strSQL = strSQL & "TradeModeNo,"
		strSQL = strSQL & "TranshipFlag,"
		strSQL = strSQL & "ContactorNo"
		' From here, each value must match the column list above by position.
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixConsigneeNo) & "',"
		strSQL = strSQL & lFixFlag & ","
		strSQL = strSQL & lClassType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
		strSQL = strSQL & cDebitCount & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixVessleName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixVoyage) & "',"
		strSQL = strSQL & "'" & Format(dtFixShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixOrderNote) & "',"
		strSQL = strSQL & lFixDocType & ","
		strSQL = strSQL & lFixDocIndex & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
		strSQL = strSQL & lTranshipFlag & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactorNo) & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	''' <summary>
	''' With bCopy True, the data fields are kept, but the status still becomes SNew, CustomerCode
	''' is emptied and the ID becomes -1. A save after that therefore inserts the kept values as a
	''' new row, without CustomerCode.
	''' </summary>
	Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
		' The string fields are reset to "" rather than Nothing, so CheckData can read their
		' Length without a null check.
		If Not bCopy Then
			'CustomerNo
			strCustomerNo = ""
			'SubCustomerNo
			strSubCustomerNo = ""
			'Contactor
			strContactor = ""
			'Tel
			strTel = ""
			'Fax
			strFax = ""
			'Address
			strAddress = ""
			'FixAgentNo
			strFixAgentNo = ""
			'FixConsigneeNo
			strFixConsigneeNo = ""
			'FixFlag
			lFixFlag = 0
			'ClassType
			lClassType = 0
			'InvoHead
			strInvoHead = ""
			'DebitCount
			cDebitCount = 0
			'FixVessleName
			strFixVessleName = ""
			'FixVoyage
			strFixVoyage = ""
			'FixShippingDate
			dtFixShippingDate = "1900-01-01"
			'FixArriveDate
			dtFixArriveDate = "1900-01-01"
			'FixCarrierNo
			strFixCarrierNo = ""
			'FixOrderNote
			strFixOrderNote = ""
			'FixDocType
			lFixDocType = 0
			'FixDocIndex
			lFixDocIndex = 0
			'InvoHeadNo
			strInvoHeadNo = ""
			'TradeModeNo
			strTradeModeNo = ""
			'PayWayNo
			strPayWayNo = ""
			'TranshipFlag
			lTranshipFlag = 0
			'ContactorNo
			strContactorNo = ""
		End If

		' These three steps run whether or not bCopy is set, so any object returned from ClearData
		' is detached from its row.
		lObjStatus = SysObjStatusConstants.SNew
		'CustomerCode
		strCustomerCode = ""
		lOrderCustomerID = -1
	End Sub
	''' <summary>
	''' Called by the constructor, so a new object starts with status SNew, ID -1 and empty fields.
	''' </summary>
	Private Sub SetDefaultNew()
		'功能：给数据域赋缺省值
		Call ClearData()
	End Sub
	''' <summary>
	''' Called by each data setter after a real change. Only Ok moves, to Changed. The other states
	''' stay as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			' An unsaved object stays SNew, so its next save is still an insert rather than an
			' update of ID -1.
			Case SysObjStatusConstants.SNew
				
			Case SysObjStatusConstants.Ok
				lObjStatus = SysObjStatusConstants.Changed
			Case SysObjStatusConstants.Changed
			' A Deleted object is not revived by edits, and SaveToDB keeps rejecting it.
			Case SysObjStatusConstants.Deleted
		End Select
	End Sub

	''' <summary>
	''' Runs before each insert or update to fill contact data from master tables. It has no error
	''' handler of its own, so a failed lookup goes to SaveToDB's handler, and the save returns
	''' False before any SQL is built.
	''' </summary>
	Private Sub CheckData()
		Dim rsTemp As ADODB.Recordset

		' The lookup runs only for a known customer that has neither a contact name nor a contact
		' number. For example, CustomerNo set with both contact fields empty copies LinkMan1,
		' Tel1, Fax1 and ClassType from MTObject. If MTObject has no such object, nothing changes.
		If strCustomerNo.Length > 0 And strContactor.Length = 0 And strContactorNo.Length = 0 Then
			' These assignments write the fields directly, bypassing the setters, so the status is
			' not changed by the fill.
			rsTemp = G_objService.DB_ExecSelectSQL("Select LinkMan1,Tel1,Fax1,ClassType From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "'", False)
			If Not rsTemp.EOF Then
				strContactor = G_objService.SB_MyTrim(rsTemp.Fields("LinkMan1").Value)
				strTel = G_objService.SB_MyTrim(rsTemp.Fields("Tel1").Value)
				strFax = G_objService.SB_MyTrim(rsTemp.Fields("Fax1").Value)
				lClassType = G_objService.SB_MyVal(rsTemp.Fields("ClassType").Value)
			End If
			rsTemp.Close()
		End If
		' This runs even right after the MTObject fill above, so a contact number always decides
		' the stored Contactor name.
		If strContactorNo.Length > 0 Then		
			strContactor = G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_CONTACTORS, strContactorNo)
		End If
	End Sub	
End Class
