' Keeps one row of the WMSOPOutSale table in memory and drives the warehouse documents that hang
' off it: a warehouse move, an ownership transfer between customers, or a processing order that
' turns raw materials into finished goods. LoadDataFromDB reads the fields, GetInsertSQL or
' GetUpdateSQL writes them all back, and lObjStatus (Empty, Get, Changed) decides whether SaveToDB
' inserts, updates or does nothing. Inserting a new row also makes an outbound order bill and,
' through SubMakeSubData, the outbound plan, plus an inbound plan for processing orders. The Make*
' operations reload the row by key and turn the plans into actual outbound and inbound orders
' through the WMSOutPreMain, WMSOutMain and WMSInPreMain objects, writing each new link ID
' straight back with small UPDATE statements, and the *Cancel methods undo those steps. SetService
' must succeed first, because every database call goes through the service it stores in
' G_objService.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports CalvoBex.SysApi
Imports AWSysPrevlige.Prevlige
Imports CalvoBex.SysCache

''' <summary>
''' Every database step in the class goes through G_objService, which SetService assigns and which
''' each method hands on to the helper objects it creates by calling their own SetService.
''' </summary>
Public Class WMSOPOutSale
Inherits SysBaseCargo

	''' <summary>
	''' Starts Empty so that a fresh object is inserted on its first SaveToDB; a successful
	''' LoadFromDB moves it to Get, the property setters move Get to Changed, and a successful
	''' Delete or ClearData moves it back to Empty.
	''' </summary>
	Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.ObjIsEmpty

	''' <summary>
	''' Plain assignments replace the message, while the error labels in LoadFromDB, SaveToDB,
	''' Delete and LoadDataFromDB append ErrorToString to whatever text is already there; nothing
	''' here resets it to an empty string.
	''' </summary>
	Private strErrorMsg As String = "" 	'错误消息

	''' <summary>
	''' Holds -1 until the row exists and is filled from DB_GetInsertID on insert; the operation
	''' methods reload the row by their key argument, which sets this field to that same key before
	''' their UPDATE statements run.
	''' </summary>
	Private lOutSaleID As Integer 	'编号
	''' <summary>
	''' The six linked IDs below use -1 for no record, and the code tests them with &gt; 0 or &lt;
	''' 1, so a 0 is also treated as not linked.
	''' </summary>
	Private lInOrderBillID As Integer 	'入单编号
	Private lInPreMainID As Integer 	'入库计划编号
	Private lInMainID As Integer 	'入库单编号
	Private lOutOrderBillID As Integer 	'出单编号
	Private lOutPreMainID As Integer 	'出库计划编号
	Private lOutMainID As Integer 	'出库单编号
	''' <summary>
	''' Compared with SysWMSInType.conWMSInTypeProcess to decide whether an inbound plan is made and
	''' kept in step with the header, and with the literals 3, 4 and 5 in SubCheckDelete and
	''' MakeProcessBom; ClearData defaults it to 5.
	''' </summary>
	Private lOPType As Integer 	'操作类型
	''' <summary>
	''' Dates are written as yyyy-MM-dd HH:mm:ss text, and 1900-01-01 stands for no date both in
	''' ClearData and in the cancel methods that reset CheckDate.
	''' </summary>
	Private dtMakingDate As Date 	'制单日期[日期作为key使用时，务必不要使用directory搜索]
	Private strMakingPersonNo As String 	'制单人编号
	Private strOutSaleCode As String 	'销售单号
	''' <summary>
	''' MakeProcessOver stores 1 and MakeProcessInMain stores 2 through direct UPDATEs; neither
	''' changes this field in memory.
	''' </summary>
	Private lOutSaleStatus As Integer 	'出库状态
	''' <summary>
	''' Set to 1 by the UPDATE that completes a move, an ownership transfer or the raw-material
	''' outbound of a processing order, and back to 0 by the matching cancel, together with
	''' CheckPersonNo and CheckDate.
	''' </summary>
	Private lCheckFlag As Integer 	'审核标志
	Private strCheckPersonNo As String 	'审核人
	Private dtCheckDate As Date 	'审核日期[日期作为key使用时，务必不要使用directory搜索]
	Private lOrderType As Integer 	'入库状态
	''' <summary>
	''' From is the source customer of the outbound side and To is the customer the goods are
	''' received for; SaveToDB copies From into To when To is blank at insert.
	''' </summary>
	Private strCustomerFromNo As String 	'委托客户
	Private strCustomerToNo As String 	'委托客户
	Private strFeeGrpFromNo As String 	'收费组
	Private strFeeGrpToNo As String 	'收费组
	''' <summary>
	''' MakeOutSale compares InPayType and OutPayType with SysFeeDbtCustomer.conFeeDbtCustomer when
	''' it works out the paying customer.
	''' </summary>
	Private lInPayType As Integer 	'出库方计费类型
	Private lOutPayType As Integer 	'入库方计费类型
	Private lStoragePayType As Integer 	'仓租计费类型
	Private lIsPayFlag As Integer 	'是否需要结算
	''' <summary>
	''' When 1, MakeMoveWareHouse copies FeeBeginDate from the original inbound items onto the new
	''' ones after the move.
	''' </summary>
	Private lIsInDateFlag As Integer 	'是否保存时间反馈
	Private dtOutSaleDate As Date 	'订单日期[日期作为key使用时，务必不要使用directory搜索]
	Private strCustomerFromCode As String 	'客户订单号
	Private strCustomerToCode As String 	'客户订单号
	Private strOutSaleNote As String 	'备注
	''' <summary>
	''' MakeMoveWareHouse needs From and To to differ, MakeOutSale keeps the goods in the From
	''' warehouse, and processing plans use From for both sides.
	''' </summary>
	Private strWareHouseFromNo As String 	'所属仓库
	Private strWareHouseToNo As String 	'所属仓库
	Private strDepartmentNo As String 	'所属部门
	Private strOutSaleCustomerCode As String 	''
	Private strOutSaleBarCode As String 	''
	Private lPrcInType As Integer 	''
	Private strOutSaleRef1No As String 	'关联单位(MTObject.ObjectNo)

	Public Sub New()
		' ClearData leaves every string as "" rather than Nothing, which the .Length checks in
		' SaveToDB and the Make* methods rely on, and sets the status to Empty so the first save
		' inserts.
		Call SetDefaultNew()
	End Sub

	'功能:获得编号
	'--------------------------------------------------------
	Public  Property OutSaleID() As Integer
		Get
			OutSaleID = lOutSaleID
		End Get
		Set(Value As Integer)
			' Setting the ID does not mark the object changed.
			lOutSaleID = Value
		End Set
	End Property

	'功能:获得入单编号
	'--------------------------------------------------------
	Public  Property InOrderBillID() As Integer
		Get
			InOrderBillID = lInOrderBillID
		End Get
		Set(Value As Integer)
			' Each setter compares before assigning, so writing back the current value neither
			' stores anything nor turns a loaded object into a Changed one.
			If (lInOrderBillID <> Value) Then
				lInOrderBillID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得出单编号
	'--------------------------------------------------------
	Public  Property OutOrderBillID() As Integer
		Get
			OutOrderBillID = lOutOrderBillID
		End Get
		Set(Value As Integer)
			' A value of 1 or more set before the first save stops SaveToDB from making a new
			' outbound order bill; CopyFromDB keeps this ID, so a copy reuses the source's bill.
			If (lOutOrderBillID <> Value) Then
				lOutOrderBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得入库计划编号
	'--------------------------------------------------------
	Public  Property InPreMainID() As Integer
		Get
			InPreMainID = lInPreMainID
		End Get
		Set(Value As Integer)
			If (lInPreMainID <> Value) Then
				lInPreMainID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得入库单编号
	'--------------------------------------------------------
	Public  Property InMainID() As Integer
		Get
			InMainID = lInMainID
		End Get
		Set(Value As Integer)
			If (lInMainID <> Value) Then
				lInMainID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得出库计划编号
	'--------------------------------------------------------
	Public  Property OutPreMainID() As Integer
		Get
			OutPreMainID = lOutPreMainID
		End Get
		Set(Value As Integer)
			' Setting this above 0 before the first save means the inserted row already carries a
			' plan, and SubMakeSubData then refuses at its first check, so neither an outbound nor
			' an inbound plan is created.
			If (lOutPreMainID <> Value) Then
				lOutPreMainID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得出库单编号
	'--------------------------------------------------------
	Public  Property OutMainID() As Integer
		Get
			OutMainID = lOutMainID
		End Get
		Set(Value As Integer)
			If (lOutMainID <> Value) Then
				lOutMainID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得操作类型
	'--------------------------------------------------------
	Public  Property OPType() As Integer
		Get
			OPType = lOPType
		End Get
		Set(Value As Integer)
			' SaveToDB reads it at insert time to label the order bill and to pick the plan types;
			' changing it later does not create or remove an inbound plan.
			If (lOPType <> Value) Then
				lOPType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得制单日期[日期作为key使用时，务必不要使用directory搜索]
	'--------------------------------------------------------
	Public  Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		Set(Value As Date)
			' Date comparison is exact to the tick, so a value that differs only in milliseconds
			' still counts as a change, even though only whole seconds are written.
			If (dtMakingDate <> Value) Then
				dtMakingDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得制单人编号
	'--------------------------------------------------------
	Public  Property MakingPersonNo() As String
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(Value As String)
			' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
			' empty field is not a change and leaves the field as "".
			If (strMakingPersonNo <> Value) Then
				strMakingPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得销售单号
	'--------------------------------------------------------
	Public  Property OutSaleCode() As String
		Get
			OutSaleCode = strOutSaleCode
		End Get
		Set(Value As String)
			' A blank code at insert is replaced by a generated flow number, and the order bill
			' description is built from it.
			If (strOutSaleCode <> Value) Then
				strOutSaleCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得出库状态
	'--------------------------------------------------------
	Public  Property OutSaleStatus() As Integer
		Get
			OutSaleStatus = lOutSaleStatus
		End Get
		Set(Value As Integer)
			If (lOutSaleStatus <> Value) Then
				lOutSaleStatus = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得审核标志
	'--------------------------------------------------------
	Public  Property CheckFlag() As Integer
		Get
			CheckFlag = lCheckFlag
		End Get
		Set(Value As Integer)
			If (lCheckFlag <> Value) Then
				lCheckFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得审核人
	'--------------------------------------------------------
	Public  Property CheckPersonNo() As String
		Get
			CheckPersonNo = strCheckPersonNo
		End Get
		Set(Value As String)
			If (strCheckPersonNo <> Value) Then
				strCheckPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得审核日期[日期作为key使用时，务必不要使用directory搜索]
	'--------------------------------------------------------
	Public  Property CheckDate() As Date
		Get
			CheckDate = dtCheckDate
		End Get
		Set(Value As Date)
			If (dtCheckDate <> Value) Then
				dtCheckDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得入库状态
	'--------------------------------------------------------
	Public  Property OrderType() As Integer
		Get
			OrderType = lOrderType
		End Get
		Set(Value As Integer)
			If (lOrderType <> Value) Then
				lOrderType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得委托客户
	'--------------------------------------------------------
	Public  Property CustomerFromNo() As String
		Get
			CustomerFromNo = strCustomerFromNo
		End Get
		Set(Value As String)
			' On an update save, this value, the source warehouse, department, fee group, customer
			' code and sale date are copied onto the existing outbound plan.
			If (strCustomerFromNo <> Value) Then
				strCustomerFromNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得委托客户
	'--------------------------------------------------------
	Public  Property CustomerToNo() As String
		Get
			CustomerToNo = strCustomerToNo
		End Get
		Set(Value As String)
			' Left blank at insert it is set to CustomerFromNo, and MakeOutSale then refuses the
			' row because source and target customers are equal.
			If (strCustomerToNo <> Value) Then
				strCustomerToNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得收费组
	'--------------------------------------------------------
	Public  Property FeeGrpFromNo() As String
		Get
			FeeGrpFromNo = strFeeGrpFromNo
		End Get
		Set(Value As String)
			If (strFeeGrpFromNo <> Value) Then
				strFeeGrpFromNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得收费组
	'--------------------------------------------------------
	Public  Property FeeGrpToNo() As String
		Get
			FeeGrpToNo = strFeeGrpToNo
		End Get
		Set(Value As String)
			If (strFeeGrpToNo <> Value) Then
				strFeeGrpToNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得出库方计费类型
	'--------------------------------------------------------
	Public  Property InPayType() As Integer
		Get
			InPayType = lInPayType
		End Get
		Set(Value As Integer)
			If (lInPayType <> Value) Then
				lInPayType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得入库方计费类型
	'--------------------------------------------------------
	Public  Property OutPayType() As Integer
		Get
			OutPayType = lOutPayType
		End Get
		Set(Value As Integer)
			If (lOutPayType <> Value) Then
				lOutPayType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得仓租计费类型
	'--------------------------------------------------------
	Public  Property StoragePayType() As Integer
		Get
			StoragePayType = lStoragePayType
		End Get
		Set(Value As Integer)
			If (lStoragePayType <> Value) Then
				lStoragePayType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得是否需要结算
	'--------------------------------------------------------
	Public  Property IsPayFlag() As Integer
		Get
			IsPayFlag = lIsPayFlag
		End Get
		Set(Value As Integer)
			If (lIsPayFlag <> Value) Then
				lIsPayFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得是否保存时间反馈
	'--------------------------------------------------------
	Public  Property IsInDateFlag() As Integer
		Get
			IsInDateFlag = lIsInDateFlag
		End Get
		Set(Value As Integer)
			If (lIsInDateFlag <> Value) Then
				lIsInDateFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得订单日期[日期作为key使用时，务必不要使用directory搜索]
	'--------------------------------------------------------
	Public  Property OutSaleDate() As Date
		Get
			OutSaleDate = dtOutSaleDate
		End Get
		Set(Value As Date)
			' Becomes the order date of the outbound and inbound plans, and of the pending inbound
			' plan in the move and transfer operations.
			If (dtOutSaleDate <> Value) Then
				dtOutSaleDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得客户订单号
	'--------------------------------------------------------
	Public  Property CustomerFromCode() As String
		Get
			CustomerFromCode = strCustomerFromCode
		End Get
		Set(Value As String)
			If (strCustomerFromCode <> Value) Then
				strCustomerFromCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得客户订单号
	'--------------------------------------------------------
	Public  Property CustomerToCode() As String
		Get
			CustomerToCode = strCustomerToCode
		End Get
		Set(Value As String)
			If (strCustomerToCode <> Value) Then
				strCustomerToCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得备注
	'--------------------------------------------------------
	Public  Property OutSaleNote() As String
		Get
			OutSaleNote = strOutSaleNote
		End Get
		Set(Value As String)
			If (strOutSaleNote <> Value) Then
				strOutSaleNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得所属仓库
	'--------------------------------------------------------
	Public  Property WareHouseFromNo() As String
		Get
			WareHouseFromNo = strWareHouseFromNo
		End Get
		Set(Value As String)
			If (strWareHouseFromNo <> Value) Then
				strWareHouseFromNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得所属仓库
	'--------------------------------------------------------
	Public  Property WareHouseToNo() As String
		Get
			WareHouseToNo = strWareHouseToNo
		End Get
		Set(Value As String)
			' Left blank at insert it becomes WareHouseFromNo, which makes MakeMoveWareHouse
			' refuse the row but satisfies the non-empty checks of the processing methods.
			If (strWareHouseToNo <> Value) Then
				strWareHouseToNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得所属部门
	'--------------------------------------------------------
	Public  Property DepartmentNo() As String
		Get
			DepartmentNo = strDepartmentNo
		End Get
		Set(Value As String)
			If (strDepartmentNo <> Value) Then
				strDepartmentNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得''
	'--------------------------------------------------------
	Public  Property OutSaleCustomerCode() As String
		Get
			OutSaleCustomerCode = strOutSaleCustomerCode
		End Get
		Set(Value As String)
			If (strOutSaleCustomerCode <> Value) Then
				strOutSaleCustomerCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得''
	'--------------------------------------------------------
	Public  Property OutSaleBarCode() As String
		Get
			OutSaleBarCode = strOutSaleBarCode
		End Get
		Set(Value As String)
			If (strOutSaleBarCode <> Value) Then
				strOutSaleBarCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得''
	'--------------------------------------------------------
	Public  Property PrcInType() As Integer
		Get
			PrcInType = lPrcInType
		End Get
		Set(Value As Integer)
			If (lPrcInType <> Value) Then
				lPrcInType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'功能:获得关联单位
	'--------------------------------------------------------
	Public  Property OutSaleRef1No() As String
		Get
			OutSaleRef1No = strOutSaleRef1No
		End Get
		Set(Value As String)
			If (strOutSaleRef1No <> Value) Then
				strOutSaleRef1No = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property



	''' <summary>
	''' A service without a live connection is rejected, and the current one is kept.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		'---------------------------------------------------------
		'功能:	设置交易所需要的连接和系统服务

		If (objSvc.DB_IsConnect()) Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function

	Public  Property ObjStatus() As SysObjStatusConstants
		'---------------------------------------------------------
		'功能:	获取内部对象使用的属性
		Get
			ObjStatus = lObjStatus
		End Get
		Set(Value As SysObjStatusConstants)
			' There is no status check or side effect: setting Changed forces the next SaveToDB to
			' run an UPDATE, and setting Empty makes it INSERT a new row even for a loaded object.
			If (lObjStatus <> Value) Then
				lObjStatus = Value
			End If
		End Set
	End Property

	Public  ReadOnly Property ErrorMessage() As String
		'---------------------------------------------------------
		'功能:	获取前次操作的错误提示
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property

	''' <summary>
	''' A negative key falls back to the current ID. On any failure the object is cleared, so a
	''' failed load never leaves a mix of old and new values.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'---------------------------------------------------------
		'功能:	按键值装入交易信息;不提供键值则按默认键值=lOutSaleID装入交易信息
		'参数:	无
		'返回:	True=成功,False=失败
		'
		On Error GoTo L1

		' The default -1 reuses lOutSaleID, which is -1 after ClearData as well, so a cleared
		' object called without a key returns False without touching its fields or message.
		If (lKey < 0) Then
			lKey = lOutSaleID
		End If

		If (lKey < 0) Then
			Return False
		End If

		LoadFromDB = False

		' Needs a live connection; without one the message is set and the object is cleared
		' through L1.
		If (G_objService.DB_IsConnect()) Then
			'缺省以主键装入
			If (LoadDataFromDB(lKey) = False) Then
				' LoadDataFromDB may already have overwritten some fields when it fails, so the
				' failure path clears everything.
				GoTo L1
			End If
			lOutSaleID = lKey

			LoadFromDB = True
		Else

			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		' The status is Get after any successful load, so edits made before the reload are dropped
		' and the next SaveToDB writes nothing until a setter changes a field.
		lObjStatus = SysObjStatusConstants.ObjIsGet

		Exit Function
L1: 
		ClearData()
        ' ErrorToString with no argument gives the text of the current Err, so a runtime error
        ' trapped by On Error is added after any message set above.
        strErrorMsg  = strErrorMsg  & ErrorToString()
		Return False
	End Function

	''' <summary>
	''' All loaded values are kept, including the code. The ID, status and every linked plan and
	''' order ID are reset, so the next SaveToDB takes the insert path and makes its own plans.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'---------------------------------------------------------
		'功能:	按键值读取数据库到对象，返回后，可修改全部参数，并可用insert方式插入一个相同内容的新对象
		'参数:	同LoadFromDB
		'返回:	True=成功,False=失败
		'
		If (lKey < 0) Then
			' Unlike LoadFromDB, this function has no error handler, and a cleared object called
			' without a key returns False.
			lKey = lOutSaleID
		End If
		If (lKey < 0) Then
			Return False
		ElseIf (lKey = lOutSaleID And lObjStatus = SysObjStatusConstants.ObjIsGet) Then
			'对象与数据库完全一致
			lOutSaleID = -1
			' When the object already holds the requested row unchanged, no read is made and only
			' the identity, status and plan and order links are reset in memory.
			lObjStatus = SysObjStatusConstants.ObjIsEmpty
			lInPreMainID = -1
			lInMainID = -1
			lOutPreMainID = -1
			lOutMainID = -1
			Return True
		ElseIf (LoadFromDB(lKey)) Then
			'对象重新赋值
			lOutSaleID = -1
			' Reached when the object was Changed or held another key; LoadFromDB has just
			' replaced every field from the database, so unsaved edits are gone before the reset.
			lObjStatus = SysObjStatusConstants.ObjIsEmpty
			' InOrderBillID, OutOrderBillID, CheckFlag and the check fields are not reset, so the
			' copy keeps the source's order bills and check state.
			lInPreMainID = -1
			lInMainID = -1
			lOutPreMainID = -1
			lOutMainID = -1
			Return True
		Else
			' LoadFromDB has already cleared the object and set the message.
			Return False
		End If

	End Function

	Public Function SaveToDB() As Boolean
		'---------------------------------------------------------
		'功能:	保存交易信息
		'参数:	无
		'返回:	True=成功,False=失败
		'
		On Error GoTo L2

		' Every branch needs a live connection; without one nothing is generated or written.
		If (G_objService.DB_IsConnect()) Then
			' ObjIsMarkDelete and any other status reach Case Else and fail with a message.
			Select Case lObjStatus
				Case SysObjStatusConstants.ObjIsEmpty
					' A new record fills in missing codes and uses the source warehouse and
					' customer as the targets when they are blank. Both defaults must be in place
					' before GetInsertSQL reads the fields.
					If (strOutSaleCode.Length = 0) Then
						' The code is generated before the order bill because the bill description
						' includes it.
						strOutSaleCode = G_objService.FL_GenerateFlowNo(SysFLOWNOConstants.conFlowNO_WMSOutSale, "")
					End If
					If (strWareHouseToNo.Length = 0) Then
						strWareHouseToNo = strWareHouseFromNo
					End If
					If (strCustomerToNo.Length = 0) Then
						strCustomerToNo = strCustomerFromNo
					End If
					If (strOutSaleBarCode.Length = 0) Then
						strOutSaleBarCode = G_objService.FL_GenerateFlowNo(SysFLOWNOConstants.conFlowNO_OutSaleBarcode, "")
					End If

					' The outbound order bill is made before the insert so its ID is stored in the
					' same row.
					If (lOutOrderBillID < 1) Then
						Dim strTmp As String

						' The description is the text that CO_ConvertToString gives for lOPType
						' under Cons_OP_Type, followed by the sale code in brackets.
						strTmp = G_objService.CO_ConvertToString(AllConstants.Cons_OP_Type, lOPType) & "(" & strOutSaleCode & ")"
						' The bill is made for the source warehouse, the source customer and the
						' customer order code, and whatever ID SubMakeOrderBill returns is stored
						' and written by GetInsertSQL.
						lOutOrderBillID = SubMakeOrderBill(G_objService, lOPType, SysOBLInnerType.OrderBillWMSOut, strWareHouseFromNo, strCustomerFromNo, strTmp, strCustomerFromCode)
					End If

					'组织插入语句
					Dim strSQL As String = GetInsertSQL()
					'执行插入语句
					lOutSaleID = G_objService.DB_GetInsertID(strSQL, False)
					' DB_GetInsertID gives the new key; a value of 0 or less is treated as a
					' failed insert.
					If (lOutSaleID > 0) Then
						' The status becomes Get before the plans are made, and SubMakeSubData
						' reloads the row, so after it returns the fields hold the stored values
						' plus any new plan IDs.
						lObjStatus = SysObjStatusConstants.ObjIsGet

						' The result of plan creation is not checked. The save reports success
						' once the header row is inserted.
						Call SubMakeSubData(lOutSaleID, lOPType)

						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L2
					End If

				' Only a loaded object that a setter has changed reaches this branch, unless
				' ObjStatus was set directly.
				Case SysObjStatusConstants.ObjIsChanged

					'组织更新语句
					Dim strSQL As String = GetUpdateSQL()
					'执行更新语句
					If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
						' The status goes back to Get only after the UPDATE succeeds, so a failed
						' update keeps Changed and a later call tries again.
						lObjStatus = SysObjStatusConstants.ObjIsGet
						SaveToDB = True

						' Header edits are pushed down to the existing outbound plan. They reach
						' the inbound plan only for processing orders.
						If (lOutPreMainID > 0) Then
							' The plan is reloaded and given the header values; its own SaveToDB
							' decides whether anything is written, and its result does not affect
							' this function's True.
							Dim objOutPalletMain As New WMSOutPreMain
							objOutPalletMain.SetService(G_objService)
							If (objOutPalletMain.LoadFromDB(lOutPreMainID)) Then
								objOutPalletMain.PreOutCustomerNo = strCustomerFromNo
								objOutPalletMain.WareHouseNo = strWareHouseFromNo
								objOutPalletMain.DepartmentNo = strDepartmentNo
								objOutPalletMain.OutFeeGrpNo = strFeeGrpFromNo
								objOutPalletMain.CustomerCode = strCustomerFromCode
								objOutPalletMain.OrderOutDate = dtOutSaleDate
								objOutPalletMain.SaveToDB()
							End If
						End If

						' And evaluates both sides; the inbound plan is touched only for
						' processing orders that have one.
						If (lOPType = SysWMSInType.conWMSInTypeProcess And lInPreMainID > 0) Then
							Dim objInPalletMain As New WMSInPreMain
							objInPalletMain.SetService(G_objService)
							If (objInPalletMain.LoadFromDB(lInPreMainID)) Then
								objInPalletMain.InPreCustomerNo = strCustomerToNo
								' The processing inbound plan takes the source warehouse but the
								' target customer, fee group and customer code, which matches how
								' SubMakeSubData first built it.
								objInPalletMain.WareHouseNo = strWareHouseFromNo
								objInPalletMain.DepartmentNo = strDepartmentNo
								objInPalletMain.InFeeGrpNo = strFeeGrpToNo
								objInPalletMain.CustomerCode = strCustomerToCode
								objInPalletMain.InPreMainDate = dtOutSaleDate
								objInPalletMain.SaveToDB()
							End If
						End If

					Else
						strErrorMsg = "更新数据错误!"
						GoTo L2
					End If

				' An unchanged loaded object has nothing to write and still counts as a successful
				' save.
				Case SysObjStatusConstants.ObjIsGet
					SaveToDB = True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L2
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L2
		End If
		Exit Function

' Unlike LoadFromDB, a failed save does not clear the object, so the caller's values stay in place
' for another attempt.
L2: 
		strErrorMsg  = strErrorMsg  & ErrorToString()
		Return False
	End Function

	''' <summary>
	''' Checks through SubCheckDelete, then removes the outbound plan, the inbound plan and finally
	''' the header row. If a plan delete fails, the run stops, and any plan already removed stays
	''' removed.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		'---------------------------------------------------------
		'功能:	删除对象
		'参数:	无
		'返回:	True=成功,False=失败
		'
		On Error GoTo L1

		' A missing key falls back to the current ID, as in LoadFromDB.
		If (lKey < 0) Then
			lKey = lOutSaleID
		End If

		If (lKey < 0) Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False
		If (G_objService.DB_IsConnect()) Then
			' The earlier check lets 0 through. A zero ID is rejected here.
			If (lKey <= 0) Then
				strErrorMsg = "lOutSaleID错误!"
				Return False
			End If

			' Reloading replaces any unsaved edits and supplies the OPType and link IDs that
			' SubCheckDelete and the plan deletes below read; on failure LoadFromDB has already
			' cleared the object.
			If (LoadFromDB(lKey) = False) Then
				strErrorMsg = "lOutSaleID装载数据错误!"
				Return False
			End If

			' SubCheckDelete sets its own message when it refuses.
			If (SubCheckDelete(lKey) = False) Then
				Return False
			End If

			'删除出库计划
			If (lOutPreMainID > 0) Then
				' The plan's own Delete decides whether it may be removed, and its message
				' replaces this object's so the caller sees why.
				Dim objPreMain As New WMSOutPreMain
				objPreMain.SetService(G_objService)
				If (objPreMain.Delete(lOutPreMainID) = False) Then
					strErrorMsg = objPreMain.ErrorMessage
					Return False
				End If
			End If


			'删除入库计划
			If (lInPreMainID > 0) Then
				' For types 4 and 5 SubCheckDelete has already refused any row with this link, so
				' here it is mainly the processing inbound plan made at insert.
				Dim objPreMain As New WMSInPreMain
				objPreMain.SetService(G_objService)
				If (objPreMain.Delete(lInPreMainID) = False) Then
					strErrorMsg = objPreMain.ErrorMessage
					Return False
				End If
			End If

			'组织删除语句
			Dim strSQL As String = "Delete From WMSOPOutSale Where OutSaleID= " & lKey
			'执行删除语句
			If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
				lObjStatus = SysObjStatusConstants.ObjIsEmpty
				Delete = True

				' The log links the event to the outbound order bill read by the reload.
				Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutSale, "删除加工完成!", lOutOrderBillID, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If

			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		' After a successful delete every field goes back to its default, so this object can be
		' reused for a new record.
		ClearData()
		Exit Function

L1: 
		strErrorMsg  = strErrorMsg  & ErrorToString()
		Return False
	End Function

	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		'---------------------------------------------------------
		'功能:	按键值装入交易信息
		'参数:	无
		'返回:	True=成功,False=失败
		'
		On Error GoTo L0
		' The Integer key is concatenated into the SQL, and every column below is read by name.
		Dim rsReadData As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * From WMSOPOutSale Where OutSaleID = " & lKey, False)

		' A missing row returns False without setting an error message.
		If (rsReadData.EOF) Then
			rsReadData.Close()
			Return False
		End If

		' The return value is set before the fields are copied, so a conversion error partway
		' through still leaves the earlier fields overwritten and sends control to L0, which
		' returns False.
		LoadDataFromDB = True

		' SB_MyVal, SB_MyTrim and DB_MyDate convert each column to the type of the field it fills.
		lOutSaleID = G_objService.SB_MyVal(rsReadData.Fields("OutSaleID").Value)
		lInOrderBillID = G_objService.SB_MyVal(rsReadData.Fields("InOrderBillID").Value)
		lInPreMainID = G_objService.SB_MyVal(rsReadData.Fields("InPremainID").Value)
		lInMainID = G_objService.SB_MyVal(rsReadData.Fields("InMainID").Value)
		lOutOrderBillID = G_objService.SB_MyVal(rsReadData.Fields("OutOrderBillID").Value)
		lOutPreMainID = G_objService.SB_MyVal(rsReadData.Fields("OutPreMainID").Value)
		lOutMainID = G_objService.SB_MyVal(rsReadData.Fields("OutMainID").Value)
		lOPType = G_objService.SB_MyVal(rsReadData.Fields("OPType").Value)
		dtMakingDate = G_objService.DB_MyDate(rsReadData.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsReadData.Fields("MakingPersonNo").Value)
		strOutSaleCode = G_objService.SB_MyTrim(rsReadData.Fields("OutSaleCode").Value)
		lOutSaleStatus = G_objService.SB_MyVal(rsReadData.Fields("OutSaleStatus").Value)
		lCheckFlag = G_objService.SB_MyVal(rsReadData.Fields("CheckFlag").Value)
		strCheckPersonNo = G_objService.SB_MyTrim(rsReadData.Fields("CheckPersonNo").Value)
		dtCheckDate = G_objService.DB_MyDate(rsReadData.Fields("CheckDate").Value)
		lOrderType = G_objService.SB_MyVal(rsReadData.Fields("OrderType").Value)
		strCustomerFromNo = G_objService.SB_MyTrim(rsReadData.Fields("CustomerFromNo").Value)
		strCustomerToNo = G_objService.SB_MyTrim(rsReadData.Fields("CustomerToNo").Value)
		strFeeGrpFromNo = G_objService.SB_MyTrim(rsReadData.Fields("FeeGrpFromNo").Value)
		strFeeGrpToNo = G_objService.SB_MyTrim(rsReadData.Fields("FeeGrpToNo").Value)
		lInPayType = G_objService.SB_MyVal(rsReadData.Fields("InPayType").Value)
		lOutPayType = G_objService.SB_MyVal(rsReadData.Fields("OutPayType").Value)
		lStoragePayType = G_objService.SB_MyVal(rsReadData.Fields("StoragePayType").Value)
		lIsPayFlag = G_objService.SB_MyVal(rsReadData.Fields("IsPayFlag").Value)
		lIsInDateFlag = G_objService.SB_MyVal(rsReadData.Fields("IsInDateFlag").Value)
		dtOutSaleDate = G_objService.DB_MyDate(rsReadData.Fields("OutSaleDate").Value)
		strCustomerFromCode = G_objService.SB_MyTrim(rsReadData.Fields("CustomerFromCode").Value)
		strCustomerToCode = G_objService.SB_MyTrim(rsReadData.Fields("CustomerToCode").Value)
		strOutSaleNote = G_objService.SB_MyTrim(rsReadData.Fields("OutSaleNote").Value)
		strWareHouseFromNo = G_objService.SB_MyTrim(rsReadData.Fields("WareHouseFromNo").Value)
		strWareHouseToNo = G_objService.SB_MyTrim(rsReadData.Fields("WareHouseToNo").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rsReadData.Fields("DepartmentNo").Value)
		strOutSaleCustomerCode = G_objService.SB_MyTrim(rsReadData.Fields("OutSaleCustomerCode").Value)
		strOutSaleBarCode = G_objService.SB_MyTrim(rsReadData.Fields("OutSaleBarCode").Value)
		lPrcInType = G_objService.SB_MyVal(rsReadData.Fields("PrcInType").Value)
		strOutSaleRef1No = G_objService.SB_MyTrim(rsReadData.Fields("OutSaleRef1No").Value)
		rsReadData.Close()
		Exit Function
L0: 
		' The State check avoids closing a recordset that failed to open or was already closed
		' before the error.
		If Not rsReadData Is Nothing AndAlso rsReadData.State = ADODB.ObjectStateEnum.adStateOpen Then rsReadData.Close()
		strErrorMsg  = strErrorMsg  & ErrorToString()
		Return False
	End Function

	''' <summary>
	''' Every column is rewritten from this object, so changes stored by another instance since the
	''' load are overwritten.
	''' </summary>
	Private Function GetUpdateSQL() As String
		'---------------------------------------------------------
		'功能:	按交易信息组织update语句
		'参数:	无
		'返回:	组织好的SQL语句

		Dim strSQL As String

		'Update语句
		strSQL = "Update WMSOPOutSale Set "
		' Link IDs and CheckFlag are written from memory too, while the operation methods change
		' them in the database through direct UPDATEs, so only a fresh LoadFromDB ensures that a
		' following save keeps those values.
		strSQL = strSQL & "InOrderBillID=" & lInOrderBillID & ","
		strSQL = strSQL & "InPremainID=" & lInPreMainID & ","
		strSQL = strSQL & "InMainID=" & lInMainID & ","
		strSQL = strSQL & "OutOrderBillID=" & lOutOrderBillID & ","
		strSQL = strSQL & "OutPreMainID=" & lOutPreMainID & ","
		strSQL = strSQL & "OutMainID=" & lOutMainID & ","
		strSQL = strSQL & "OPType=" & lOPType & ","
		' Dates are formatted as text in the yyyy-MM-dd HH:mm:ss pattern, which drops fractions of
		' a second.
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		' Every string goes through SB_FormatSQLString before it is placed between quotes, while
		' numbers and dates are inserted as they are.
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "OutSaleCode='" & G_objService.SB_FormatSQLString(strOutSaleCode) & "',"
		strSQL = strSQL & "OutSaleStatus=" & lOutSaleStatus & ","
		strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
		strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
		strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "OrderType=" & lOrderType & ","
		strSQL = strSQL & "CustomerFromNo='" & G_objService.SB_FormatSQLString(strCustomerFromNo) & "',"
		strSQL = strSQL & "CustomerToNo='" & G_objService.SB_FormatSQLString(strCustomerToNo) & "',"
		strSQL = strSQL & "FeeGrpFromNo='" & G_objService.SB_FormatSQLString(strFeeGrpFromNo) & "',"
		strSQL = strSQL & "FeeGrpToNo='" & G_objService.SB_FormatSQLString(strFeeGrpToNo) & "',"
		strSQL = strSQL & "InPayType=" & lInPayType & ","
		strSQL = strSQL & "OutPayType=" & lOutPayType & ","
		strSQL = strSQL & "StoragePayType=" & lStoragePayType & ","
		strSQL = strSQL & "IsPayFlag=" & lIsPayFlag & ","
		strSQL = strSQL & "IsInDateFlag=" & lIsInDateFlag & ","
		strSQL = strSQL & "OutSaleDate='" & Format(dtOutSaleDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "CustomerFromCode='" & G_objService.SB_FormatSQLString(strCustomerFromCode) & "',"
		strSQL = strSQL & "CustomerToCode='" & G_objService.SB_FormatSQLString(strCustomerToCode) & "',"
		strSQL = strSQL & "OutSaleNote='" & G_objService.SB_FormatSQLString(strOutSaleNote) & "',"
		strSQL = strSQL & "WareHouseFromNo='" & G_objService.SB_FormatSQLString(strWareHouseFromNo) & "',"
		strSQL = strSQL & "WareHouseToNo='" & G_objService.SB_FormatSQLString(strWareHouseToNo) & "',"
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "OutSaleCustomerCode='" & G_objService.SB_FormatSQLString(strOutSaleCustomerCode) & "',"
		strSQL = strSQL & "OutSaleBarCode='" & G_objService.SB_FormatSQLString(strOutSaleBarCode) & "',"
		strSQL = strSQL & "PrcInType=" & lPrcInType & ","
		strSQL = strSQL & "OutSaleRef1No='" & G_objService.SB_FormatSQLString(strOutSaleRef1No) & "'"
		' WHrER子句
		strSQL = strSQL & " Where OutSaleID=" & lOutSaleID
		GetUpdateSQL = strSQL
	End Function

	''' <summary>
	''' The column list and the value list must stay in the same order. OutSaleID is left out
	''' because the database assigns it and DB_GetInsertID returns it.
	''' </summary>
	Private Function GetInsertSQL() As String
		'---------------------------------------------------------
		'功能:	按交易信息组织Insert语句
		'参数:	无
		'返回:	组织好的SQL语句

		Dim strSQL As String

		'Insert语句
		strSQL = "Insert Into WMSOPOutSale ("
		' VB names are not case sensitive, so StrSQL and strSQL are the same local variable.
		strSQL = StrSQL & "InOrderBillID,"
		strSQL = StrSQL & "InPremainID,"
		strSQL = StrSQL & "InMainID,"
		strSQL = StrSQL & "OutOrderBillID,"
		strSQL = StrSQL & "OutPreMainID,"
		strSQL = StrSQL & "OutMainID,"
		strSQL = StrSQL & "OPType,"
		strSQL = StrSQL & "MakingDate,"
		strSQL = StrSQL & "MakingPersonNo,"
		strSQL = StrSQL & "OutSaleCode,"
		strSQL = StrSQL & "OutSaleStatus,"
		strSQL = StrSQL & "CheckFlag,"
		strSQL = StrSQL & "CheckPersonNo,"
		strSQL = StrSQL & "CheckDate,"
		strSQL = StrSQL & "OrderType,"
		strSQL = StrSQL & "CustomerFromNo,"
		strSQL = StrSQL & "CustomerToNo,"
		strSQL = StrSQL & "FeeGrpFromNo,"
		strSQL = StrSQL & "FeeGrpToNo,"
		strSQL = StrSQL & "InPayType,"
		strSQL = StrSQL & "OutPayType,"
		strSQL = StrSQL & "StoragePayType,"
		strSQL = StrSQL & "IsPayFlag,"
		strSQL = StrSQL & "IsInDateFlag,"
		strSQL = StrSQL & "OutSaleDate,"
		strSQL = StrSQL & "CustomerFromCode,"
		strSQL = StrSQL & "CustomerToCode,"
		strSQL = StrSQL & "OutSaleNote,"
		strSQL = StrSQL & "WareHouseFromNo,"
		strSQL = StrSQL & "WareHouseToNo,"
		strSQL = StrSQL & "DepartmentNo,"
		strSQL = StrSQL & "OutSaleCustomerCode,"
		strSQL = StrSQL & "OutSaleBarCode,"
		strSQL = StrSQL & "PrcInType,"
		strSQL = StrSQL & "OutSaleRef1No"
		strSQL = StrSQL & ") Values("
		' The values start here, in the same order as the columns above; the last column and the
		' last value have no trailing comma.
		strSQL = strSQL & lInOrderBillID & ","
		strSQL = strSQL & lInPreMainID & ","
		strSQL = strSQL & lInMainID & ","
		strSQL = strSQL & lOutOrderBillID & ","
		strSQL = strSQL & lOutPreMainID & ","
		strSQL = strSQL & lOutMainID & ","
		strSQL = strSQL & lOPType & ","
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutSaleCode) & "',"
		strSQL = strSQL & lOutSaleStatus & ","
		strSQL = strSQL & lCheckFlag & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & lOrderType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFromNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerToNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGrpFromNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGrpToNo) & "',"
		strSQL = strSQL & lInPayType & ","
		strSQL = strSQL & lOutPayType & ","
		strSQL = strSQL & lStoragePayType & ","
		strSQL = strSQL & lIsPayFlag & ","
		strSQL = strSQL & lIsInDateFlag & ","
		strSQL = strSQL & "'" & Format(dtOutSaleDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFromCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerToCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutSaleNote) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseFromNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseToNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutSaleCustomerCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutSaleBarCode) & "',"
		strSQL = strSQL & lPrcInType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutSaleRef1No) & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' -1 marks a link with no record. 1900-01-01 is the empty date written to and read from the
	''' database. The default operation type is 5, which SubCheckDelete treats as ownership
	''' transfer.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		'---------------------------------------------------------
		'功能:	按交易信息设置空值

		lObjStatus = SysObjStatusConstants.ObjIsEmpty
		' All six link IDs start at -1, so SaveToDB makes a new outbound order bill and
		' SubMakeSubData makes new plans for a cleared object.
		lOutSaleID = -1
		lInOrderBillID = -1
		lInPreMainID = -1
		lInMainID = -1
		lOutOrderBillID = -1
		lOutPreMainID = -1
		lOutMainID = -1
		lOPType = 5
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		strOutSaleCode = ""
		lOutSaleStatus = 0
		lCheckFlag = 0
		strCheckPersonNo = ""
		dtCheckDate = CDate("1900-01-01")
		lOrderType = 0
		strCustomerFromNo = ""
		strCustomerToNo = ""
		strFeeGrpFromNo = ""
		strFeeGrpToNo = ""
		lInPayType = 0
		lOutPayType = 0
		lStoragePayType = 0
		lIsPayFlag = 0
		lIsInDateFlag = 0
		dtOutSaleDate = CDate("1900-01-01")
		strCustomerFromCode = ""
		strCustomerToCode = ""
		strOutSaleNote = ""
		strWareHouseFromNo = ""
		strWareHouseToNo = ""
		strDepartmentNo = ""
		strOutSaleCustomerCode = ""
		strOutSaleBarCode = ""
		lPrcInType = 0
		strOutSaleRef1No = ""
	End Sub

	Private Sub SetDefaultNew()
		'---------------------------------------------------------
		'功能:	设置对象初始化的状态
		Call ClearData()
	End Sub

	''' <summary>
	''' Only a loaded object becomes Changed. A new object stays Empty so that SaveToDB still
	''' inserts it. The setters call this only when the value really differs.
	''' </summary>
	Private Sub ChangeObjStatus()
		'---------------------------------------------------------
		'功能:	内部使用，值变已改变会自动调用
		Select Case lObjStatus
			' Empty stays Empty and Changed stays Changed.
			Case SysObjStatusConstants.ObjIsEmpty
			Case SysObjStatusConstants.ObjIsChanged
			Case SysObjStatusConstants.ObjIsGet
				lObjStatus = SysObjStatusConstants.ObjIsChanged
			' A status of MarkDelete is left as it is.
			Case SysObjStatusConstants.ObjIsMarkDelete
		End Select
	End Sub

	Public Sub CheckTotal(ByVal lKeyID As Integer)
	End Sub

	''' <summary>
	''' Creates the outbound plan for every order type, and an inbound plan only for processing
	''' orders. It refuses when an outbound plan already exists, so a repeated call cannot duplicate
	''' it.
	''' </summary>
	Private Function SubMakeSubData(ByVal lKeyID As Integer, ByVal lMyOPType As SysWMSInType) As Boolean
		'生成出库计划、入库计划
		If (LoadDataFromDB(lKeyID) = False) Then
			' Reloading replaces the fields with what the insert stored, and the plans below are
			' built from those values.
			strErrorMsg = "装载数据错误！"
			Return False
		End If

		If (lOutPreMainID > 0) Then
			strErrorMsg = "已经生成过出库计划，不可重复生成！"
			Return False
		End If


		'生成出库计划
		Dim objPreMain As New WMSOutPreMain
		objPreMain.SetService(G_objService)
		' The plan type is the operation type passed in by SaveToDB, and the plan is tied to the
		' outbound order bill made there.
		objPreMain.OutPreMainType = lMyOPType
		objPreMain.OrderBillID = lOutOrderBillID
		objPreMain.PreOutCustomerNo = strCustomerFromNo
		objPreMain.WareHouseNo = strWareHouseFromNo
		objPreMain.DepartmentNo = strDepartmentNo
		objPreMain.OutFeeGrpNo = strFeeGrpFromNo
		objPreMain.CustomerCode = strCustomerFromCode
		' MakingDate and OutPreMainDate take the local clock, and both the maker and the plan
		' person are the logged-in user from the parameter cache.
		objPreMain.MakingDate = Now
		objPreMain.MakingPersonNo = G_objService.LG_GetParaStr(SysParaCache.conPara_LoginPersonNo)
		objPreMain.WMSInnerType = SysWMSInnerType.WMSTypeWMS
		objPreMain.OutPrePersonNo = G_objService.LG_GetParaStr(SysParaCache.conPara_LoginPersonNo)
		objPreMain.OrderOutDate = dtOutSaleDate
		objPreMain.OutPreMainDate = Now

		If (objPreMain.SaveToDB) Then
			' When the plan fails to save, no message is set, lOutPreMainID stays as loaded, and
			' the processing inbound plan is still attempted.
			lOutPreMainID = objPreMain.OutPreMainID
			' The row is already inserted, so the new plan ID is written back directly rather than
			' through GetUpdateSQL.
			Call G_objService.DB_ExecUpdateSQL("Update WMSOPOutSale Set OutPreMainID=" & lOutPreMainID & " Where OutSaleID=" & lOutSaleID, False)
		End If

		' Only processing orders get an inbound plan at creation; moves and transfers get theirs
		' later from MakeToInPreMain.
		If (lMyOPType = SysWMSInType.conWMSInTypeProcess) Then

			'生成入库计划
			Dim objInPreMain As New WMSInPreMain
			objInPreMain.SetService(G_objService)
			objInPreMain.InPreMainType = lMyOPType
			' The inbound plan is tied to InOrderBillID, which SaveToDB does not create, so it is
			' -1 unless the caller set it.
			objInPreMain.OrderBillID = lInOrderBillID
			objInPreMain.InPreCustomerNo = strCustomerToNo
			objInPreMain.WareHouseNo = strWareHouseFromNo
			objInPreMain.DepartmentNo = strDepartmentNo
			objInPreMain.InFeeGrpNo = strFeeGrpToNo
			objInPreMain.CustomerCode = strCustomerToCode
			objInPreMain.MakingDate = Now
			objInPreMain.MakingPersonNo = G_objService.LG_GetParaStr(SysParaCache.conPara_LoginPersonNo)
			objInPreMain.WMSInnerType = SysWMSInnerType.WMSTypeWMS
			objInPreMain.OrderInDate = dtOutSaleDate
			objInPreMain.InPreMainDate = Now

			If (objInPreMain.SaveToDB) Then
				lInPreMainID = objInPreMain.InPreMainID
				' Both the success and the failure of this write-back end in True, as the final
				' Return also gives True.
				If (G_objService.DB_ExecUpdateSQL("Update WMSOPOutSale Set InPremainID=" & lInPreMainID & " Where OutSaleID=" & lOutSaleID, False)) Then
					Return True
				End If
			End If
		End If
		Return True
	End Function

	Public Function MakeMoveWareHouse(ByVal lKeyID As Integer) As Boolean

		'生成出库单、入库单、待入库库存
		If (LoadDataFromDB(lKeyID) = False) Then
			' Each operation works from the stored row, not from unsaved edits on this object.
			strErrorMsg = "装载数据错误！"
			Return False
		End If

		If (lOutPreMainID < 1) Then
			strErrorMsg = "未生成出库计划，不可操作！"
			Return False
		End If

		If (strCustomerFromNo.Length = 0 Or strWareHouseFromNo.Length = 0 Or strWareHouseToNo.Length = 0) Then
			strErrorMsg = "委托客户、来源仓库、目标仓库不能为空！"
			Return False
		End If

		' A move needs two different warehouses. Customer-only changes go through MakeOutSale.
		If (strWareHouseFromNo = strWareHouseToNo) Then
			strErrorMsg = "来源仓库、目标仓库不能相同！"
			Return False
		End If

		' A set OutMainID means the move already ran; MakeMoveWareHouseCancel resets it to -1 so
		' the move can run again.
		If (lOutMainID > 0) Then
			strErrorMsg = "已经实际出库，不可重复生成！"
			Return False
		End If

		Dim strSQL As String = ""
		Dim objPreMain As New WMSOutPreMain
		objPreMain.SetService(G_objService)

		' MakeToOutMain turns the outbound plan into an actual outbound order, whose ID the plan
		' object then exposes.
		If (objPreMain.MakeToOutMain(lOutPreMainID)) Then

			lOutMainID = objPreMain.OutMainID

			'更新订单主表
			strSQL = "Update WMSOPOutSale Set OutMainID=" & lOutMainID & " Where OutSaleID=" & lOutSaleID
			' The outcome of this and the later link writes is not checked, and the following
			' steps use the ID held in memory.
			G_objService.DB_ExecUpdateSQL(strSQL, False)

			'生成待入库库存
			Dim objOutMain As New WMSOutMain
			objOutMain.SetService(G_objService)
			' Pending inbound stock is built from the outbound order's lines. Each inbound item
			' points back to its outbound item through InPreItemOut1ID.
			lInPreMainID = objOutMain.MakeToInPreMain(lOutMainID, 1)

			' A result of 0 or less from MakeToInPreMain is handled as failure.
			If (lInPreMainID > 0) Then
				'更新订单主表
				strSQL = "Update WMSOPOutSale Set InPremainID=" & lInPreMainID & " Where OutSaleID=" & lOutSaleID
				G_objService.DB_ExecUpdateSQL(strSQL, False)

				' Despite its name this is the pending inbound plan; it is loaded, given the
				' target-side header values and saved before it is turned into an actual inbound
				' order.
				Dim objInMain As New WMSInPreMain
				objInMain.SetService(G_objService)

				If (objInMain.LoadFromDB(lInPreMainID)) Then
					' The inbound side uses its own order bill when one is set, and falls back to
					' the outbound bill otherwise.
					If (lInOrderBillID > 0) Then
						objInMain.OrderBillID = lInOrderBillID
					Else
						objInMain.OrderBillID = lOutOrderBillID
					End If
					objInMain.InPreCustomerNo = strCustomerFromNo
					' In a warehouse move the customer stays the same and only the warehouse
					' changes to the target.
					objInMain.WareHouseNo = strWareHouseToNo
					' The customer code comes from the To side while the customer itself stays the
					' From customer.
					objInMain.CustomerCode = strCustomerToCode
					objInMain.DepartmentNo = strDepartmentNo
					objInMain.InFeeGrpNo = strFeeGrpToNo
					objInMain.OrderInDate = dtOutSaleDate
					objInMain.InPreMainType = lOPType
					objInMain.SaveToDB()

				End If

				' MakeToInMain runs even when the plan could not be reloaded and updated above.
				If (objInMain.MakeToInMain(lInPreMainID)) Then

					' The check person, the check time from the local clock and the new inbound
					' order ID are stored in one statement.
					strSQL = "Update WMSOPOutSale Set CheckFlag=1,CheckPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(SysParaCache.conPara_LoginPersonNo)) & "',CheckDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',InMainID=" & objInMain.InMainID & " Where OutSaleID=" & lOutSaleID
					G_objService.DB_ExecUpdateSQL(strSQL, False)

					'增加日志
					G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "移库操作成功完成!", "", "", "", "", 0D, 0, "", ""), False)

					'复制用户所选入库时间
					If (lIsInDateFlag = 1) Then
						' Joins each new inbound item through its pending item's InPreItemOut1ID
						' to the outbound item and on to the original inbound item the stock came
						' from, then copies that item's FeeBeginDate so the new items keep the
						' original fee start date rather than the move date.
						strSQL = "Update WMSInItem Set FeeBeginDate=BefInItem.FeeBeginDate From WMSInItem,WMSInPreItem,WMSOutItem,WMSInItem as BefInItem Where WMSInItem.InItemID=WMSInPreItem.InItemID And WMSInPreItem.InPreItemOut1ID=WMSOutItem.OutItemID And WMSOutItem.InItemID=BefInItem.InItemID And WMSInItem.InMainID=" & objInMain.InMainID
						G_objService.DB_ExecUpdateSQL(strSQL, False)

					End If

					Return True
				Else
					' On this and the next failure path the outbound order already exists and its
					' ID is stored, so MakeMoveWareHouseCancel can remove it; strErrorMsg is not
					' updated on these paths.
					G_objService.Sys_WriteDebug("OutSale", "InPreMain->InMain错误！" & objInMain.ErrorMessage)
					G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "货权转移失败!InPreMain->InMain错误！" & objInMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
					Return False
				End If
			Else
				G_objService.Sys_WriteDebug("OutSale", "OutMain->InPreMain错误！" & objOutMain.ErrorMessage)
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "移库操作失败!OutMain->InPreMain错误！" & objOutMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
				Return False
			End If
		Else
			' Only this failure branch copies the helper's message into strErrorMsg; the other two
			' record theirs in the debug output and the account log.
			strErrorMsg = objPreMain.ErrorMessage
			G_objService.Sys_WriteDebug("OutSale", "OutPreMain.MakeOutConfirm错误！" & objPreMain.ErrorMessage)
			G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "移库操作失败!OutPreMain.MakeOutConfirm错误！" & objPreMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
			Return False
		End If

	End Function


	Public Function MakeMoveWareHouseCancel(ByVal lKeyID As Integer) As Boolean

		'删除入库单、待入库记录
		If (LoadDataFromDB(lKeyID) = False) Then
			strErrorMsg = "装载数据错误！"
			Return False
		End If

		If (lOutMainID < 1) Then
			strErrorMsg = "未实际出库，不可操作！"
			Return False
		End If

		Dim strSQL As String = ""
		' Same reverse order as the ownership-transfer cancel, but without fee records.
		If (lInMainID > 0) Then
			Dim objInMain As New WMSInMain
			objInMain.SetService(G_objService)
			' Put-away is reversed before the inbound order is deleted.
			Call objInMain.MakeInConfirmCancel(lInMainID)
			' On failure the earlier steps stay done and the link fields still point at what
			' remains, so the cancel can be run again.
			If (objInMain.Delete(lInMainID) = False) Then
				strErrorMsg = objInMain.ErrorMessage
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消移库操作失败!InMain.Delete错误！" & objInMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
				Return False
			Else
				' Each link is reset to -1 as soon as its record is gone, so a rerun after a later
				' failure skips the steps already undone.
				strSQL = "Update WMSOPOutSale Set InMainID=-1 Where OutSaleID=" & lKeyID
				G_objService.DB_ExecUpdateSQL(strSQL, False)
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消移库操作！删除InMain成功！", "", "", "", "", 0D, 0, "", ""), False)
			End If
		End If

		If (lInPreMainID > 0) Then
			Dim objInPreMain As New WMSInPreMain
			objInPreMain.SetService(G_objService)
			If (objInPreMain.Delete(lInPreMainID) = False) Then
				strErrorMsg = objInPreMain.ErrorMessage
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消货权转移失败!InPreMain.Delete错误！" & objInPreMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
				Return False
			Else
				strSQL = "Update WMSOPOutSale Set InPremainID=-1 Where OutSaleID=" & lKeyID
				G_objService.DB_ExecUpdateSQL(strSQL, False)
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消货权转移！删除InPreMain成功！", "", "", "", "", 0D, 0, "", ""), False)
			End If
		End If

		Dim objOutMain As New WMSOutMain
		objOutMain.SetService(G_objService)
		' The outbound order is deleted last, after everything built from it.
		If (objOutMain.Delete(lOutMainID, "") = False) Then
			strErrorMsg = objOutMain.ErrorMessage
			G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消移库操作失败!OutMain.Delete错误！" & objOutMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
			Return False
		End If

		' CheckFlag, CheckPersonNo, CheckDate and OutMainID are reset together while the outbound
		' plan is kept, which lets MakeMoveWareHouse run again on the same row.
		strSQL = "Update WMSOPOutSale Set CheckFlag=0,CheckPersonNo='',CheckDate='1900-01-01',OutMainID =-1 Where OutSaleID=" & lKeyID
		G_objService.DB_ExecUpdateSQL(strSQL, False)
		G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消移库操作！删除OutMain成功！", "", "", "", "", 0D, 0, "", ""), False)

		Return True
	End Function

	''' <summary>
	''' With bCopyPallet True the new inbound order gets pallets and put-away is confirmed
	''' automatically; with False the method stops once the inbound order exists and put-away is
	''' left to the user.
	''' </summary>
	Public Function MakeOutSale(ByVal lKeyID As Integer, Optional ByVal bCopyPallet As Boolean = True) As Boolean
		'生成出库单、处理计费、生成入库单、
		If (LoadDataFromDB(lKeyID) = False) Then
			strErrorMsg = "装载数据错误！"
			Return False
		End If

		If (lOutPreMainID < 1) Then
			strErrorMsg = "未生成出库计划，不可操作！"
			Return False
		End If

		If (strCustomerFromNo.Length = 0 Or strCustomerToNo.Length = 0 Or strWareHouseFromNo.Length = 0) Then
			strErrorMsg = "来源客户、目标客户、来源仓库不能为空！"
			Return False
		End If

		' An ownership transfer needs two different customers. Same-customer changes go through
		' MakeMoveWareHouse.
		If (strCustomerFromNo = strCustomerToNo) Then
			strErrorMsg = "来源客户、目标客户不能相同！"
			Return False
		End If

		' A set OutMainID means stock has already left, and running again would ship it twice.
		If (lOutMainID > 0) Then
			strErrorMsg = "已经实际出库，不可重复生成！"
			Return False
		End If

		Dim bNeedTransfer As Boolean
		Dim strInPayCustomerNo As String
		Dim strSQL As String = ""
		Dim objPreMain As New WMSOutPreMain
		objPreMain.SetService(G_objService)

		'确定付款方
		bNeedTransfer = True
		' The payer starts as the source customer; an OutPayType equal to
		' SysFeeDbtCustomer.conFeeDbtCustomer clears bNeedTransfer, and any other type keeps the
		' source customer.
		strInPayCustomerNo = strCustomerFromNo
		Select Case lOutPayType
			Case SysFeeDbtCustomer.conFeeDbtCustomer
				bNeedTransfer = False
			Case Else
				strInPayCustomerNo = strCustomerFromNo
		End Select

		' The same MakeToOutMain step as the move starts this path.
		If (objPreMain.MakeToOutMain(lOutPreMainID)) Then

			lOutMainID = objPreMain.OutMainID

			'更新订单主表
			strSQL = "Update WMSOPOutSale Set OutMainID=" & lOutMainID & " Where OutSaleID=" & lOutSaleID
			' OutMainID is saved as soon as the outbound order exists. If a later step fails, a
			' cancel can still find and remove it.
			G_objService.DB_ExecUpdateSQL(strSQL, False)

			'生成待入库库存
			Dim objOutMain As New WMSOutMain
			objOutMain.SetService(G_objService)
			lInPreMainID = objOutMain.MakeToInPreMain(lOutMainID, 1)

			If (lInPreMainID > 0) Then
				'更新订单主表
				strSQL = "Update WMSOPOutSale Set InPremainID=" & lInPreMainID & " Where OutSaleID=" & lOutSaleID
				G_objService.DB_ExecUpdateSQL(strSQL, False)

				Dim objInMain As New WMSInPreMain
				objInMain.SetService(G_objService)

				If (objInMain.LoadFromDB(lInPreMainID)) Then
					' The inbound side uses its own order bill when one is set and the outbound
					' bill otherwise, as in the move.
					If (lInOrderBillID > 0) Then
						objInMain.OrderBillID = lInOrderBillID
					Else
						objInMain.OrderBillID = lOutOrderBillID
					End If
					' In an ownership transfer the goods stay in the source warehouse and only the
					' customer changes to the target customer.
					objInMain.InPreCustomerNo = strCustomerToNo
					objInMain.WareHouseNo = strWareHouseFromNo
					objInMain.CustomerCode = strCustomerToCode
					objInMain.DepartmentNo = strDepartmentNo
					objInMain.InFeeGrpNo = strFeeGrpToNo
					objInMain.OrderInDate = dtOutSaleDate
					objInMain.InPreMainType = lOPType
					' The pending plan is marked with the receive-goods car type, which the move
					' path does not set.
					objInMain.InPreMainCarType = SysWMSInCarType.conWMSINCT_RecvGoods
					objInMain.SaveToDB()
				End If

				' As in the move, MakeToInMain runs even if the reload above failed.
				If (objInMain.MakeToInMain(lInPreMainID)) Then

					' A second UPDATE is appended to the same string after a space, so one
					' DB_ExecUpdateSQL call stores the check fields and InMainID and also sets
					' VenderNo on the new inbound order from CustomerToNo as stored in the row.
					strSQL = "Update WMSOPOutSale Set CheckFlag=1,CheckPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(SysParaCache.conPara_LoginPersonNo)) & "',CheckDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',InMainID=" & objInMain.InMainID & " Where OutSaleID=" & lOutSaleID

					'回写vender到入单
					strSQL = strSQL & " Update WMSInMain set VenderNo=(select CustomerToNo from WMSOPOutSale Where OutSaleID=" & lOutSaleID & ") Where InMainID=" & objInMain.InMainID

					G_objService.DB_ExecUpdateSQL(strSQL, False)

					'实际入库
					If (bCopyPallet) Then
						' SubMakePallet makes one pallet for each outbound line on the new inbound
						' order, at the source location and with the shipped quantities.
						If (SubMakePallet(objInMain.InMainID, lOutMainID) = True) Then
							Dim objInMainTemp As New WMSInMain
							objInMainTemp.SetService(G_objService)
							' The payer is worked out again from InPayType, this time falling back
							' to the target customer.
							bNeedTransfer = True
							Select Case lInPayType
								Case SysFeeDbtCustomer.conFeeDbtCustomer
									bNeedTransfer = False
								Case Else
									strInPayCustomerNo = strCustomerToNo
							End Select

							' MakeInConfirm confirms put-away of the pallets just built; if it
							' fails the orders stay in place with their IDs stored, so
							' MakeOutSaleCancel can undo them.
							If (objInMainTemp.MakeInConfirm(objInMain.InMainID) = False) Then
								strErrorMsg = objInMainTemp.ErrorMessage
								Return False
							End If

							'增加日志
							G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "货权转移成功完成!(自动上架)", "", "", "", "", 0D, 0, "", ""), False)

							Return True
						Else
							' SubMakePallet has already set strErrorMsg and written the account
							' log.
							Return False
						End If
					Else
						'增加日志
						G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "货权转移成功完成!(未上架)", "", "", "", "", 0D, 0, "", ""), False)
						Return True
					End If
				Else
					' The debug and log text carry the helper's message, and strErrorMsg is left
					' unchanged on this and the next failure path.
					G_objService.Sys_WriteDebug("OutSale", "InPreMain->InMain错误！" & objInMain.ErrorMessage)
					G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "货权转移失败!InPreMain->InMain错误！" & objInMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
					Return False
				End If
			Else
				G_objService.Sys_WriteDebug("OutSale", "OutMain->InPreMain错误！" & objOutMain.ErrorMessage)
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "货权转移失败!OutMain->InPreMain错误！" & objOutMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
				Return False
			End If
		Else
			strErrorMsg = objPreMain.ErrorMessage
			G_objService.Sys_WriteDebug("OutSale", "OutPreMain.MakeToOutMain错误！" & objPreMain.ErrorMessage)
			G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "货权转移失败!OutPreMain.MakeToOutMain错误！" & objPreMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
			Return False
		End If

	End Function

	Public Function MakeOutSaleCancel(ByVal lKeyID As Integer) As Boolean

		If (LoadDataFromDB(lKeyID) = False) Then
			strErrorMsg = "装载数据错误！"
			Return False
		End If

		If (lOutMainID < 1) Then
			strErrorMsg = "未实际出库，不可操作！"
			Return False
		End If

		Dim strSQL As String

		'删除账单
		Dim rsReadOrder As ADODB.Recordset
		' Fee rows are found through SvcOrderFee.Out3ID equal to this row's key and inner-joined
		' to their SvcAccount rows, so a fee without an account row is not seen here.
		strSQL = "Select OrderFeeID,SvcOrderFee.AccountID,CheckNoteID,PrintFlag,OverFlag,ReceiveFlag,CheckFlag From SvcOrderFee,SvcAccount Where SvcOrderFee.AccountID=SvcAccount.AccountID And SvcOrderFee.Out3ID=" & lKeyID
		rsReadOrder = New ADODB.Recordset
		' A static, read-only cursor is opened so the rows can be walked twice.
		Call G_objService.DB_GetRecordSet(rsReadOrder, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

		If (rsReadOrder.EOF = False) Then
			' Every fee row is checked before anything is deleted. A single printed, reconciled,
			' received, written-off or checked bill refuses the whole cancel and leaves all rows
			' untouched.
			Do While (rsReadOrder.EOF = False)
				If (G_objService.SB_MyVal(rsReadOrder.Fields("CheckNoteID").Value) > 0 Or G_objService.SB_MyVal(rsReadOrder.Fields("PrintFlag").Value) > 0 Or G_objService.SB_MyVal(rsReadOrder.Fields("CheckFlag").Value) > 0 Or G_objService.SB_MyVal(rsReadOrder.Fields("ReceiveFlag").Value) > 0 Or G_objService.SB_MyVal(rsReadOrder.Fields("OverFlag").Value) > 0) Then
					strErrorMsg = "已有账单已经打印、对账、签收或者销账，不可操作！"
					Return False
				End If

				rsReadOrder.MoveNext()
			Loop

			strSQL = ""

			' MoveFirst needs a scrollable cursor, which is why the recordset was opened static.
			rsReadOrder.MoveFirst()
			Do While (rsReadOrder.EOF = False)
				' An account row and its fee row are deleted separately, and each only when its ID
				' is above 0.
				If (G_objService.SB_MyVal(rsReadOrder.Fields("AccountID").Value) > 0) Then
					' All deletes are collected into one newline-separated batch and sent in a
					' single call.
					strSQL = strSQL & "Delete SvcAccount Where AccountID=" & G_objService.SB_MyVal(rsReadOrder.Fields("AccountID").Value) & System.Environment.NewLine
				End If

				If (G_objService.SB_MyVal(rsReadOrder.Fields("OrderFeeID").Value) > 0) Then
					strSQL = strSQL & "Delete SvcOrderFee Where OrderFeeID=" & G_objService.SB_MyVal(rsReadOrder.Fields("OrderFeeID").Value) & System.Environment.NewLine
				End If

				rsReadOrder.MoveNext()
			Loop

			' The batch is skipped when no row had a usable ID, and its result is not checked.
			If (strSQL.Length > 0) Then
				Call G_objService.DB_ExecUpdateSQL(strSQL, False)
			End If
		End If

		'删除实际入库单、待上架记录
		If (lInMainID > 0) Then
			Dim objInMain As New WMSInMain
			objInMain.SetService(G_objService)

			' Put-away is reversed before the inbound order is deleted.
			objInMain.MakeInConfirmCancel(lInMainID)

			' From this point the fee rows are already gone, even if a later delete fails.
			If (objInMain.Delete(lInMainID) = False) Then
				strErrorMsg = objInMain.ErrorMessage
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消货权转移失败!InMain.Delete错误！" & objInMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
				Return False
			Else
				' Links are reset step by step, as in MakeMoveWareHouseCancel, so a rerun resumes
				' where a failure stopped.
				strSQL = "Update WMSOPOutSale Set InMainID=-1 Where OutSaleID=" & lKeyID
				G_objService.DB_ExecUpdateSQL(strSQL, False)
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消货权转移！删除InMain成功！", "", "", "", "", 0D, 0, "", ""), False)
			End If
		End If

		If (lInPreMainID > 0) Then
			Dim objInPreMain As New WMSInPreMain
			objInPreMain.SetService(G_objService)
			If (objInPreMain.Delete(lInPreMainID) = False) Then
				strErrorMsg = objInPreMain.ErrorMessage
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消货权转移失败!InPreMain.Delete错误！" & objInPreMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
				Return False
			Else
				strSQL = "Update WMSOPOutSale Set InPremainID=-1 Where OutSaleID=" & lKeyID
				G_objService.DB_ExecUpdateSQL(strSQL, False)
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消货权转移！删除InPreMain成功！", "", "", "", "", 0D, 0, "", ""), False)
			End If
		End If

		Dim objOutMain As New WMSOutMain
		objOutMain.SetService(G_objService)
		If (objOutMain.Delete(lOutMainID, "") = False) Then
			strErrorMsg = objOutMain.ErrorMessage
			G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消货权转移失败!OutMain.Delete错误！" & objOutMain.ErrorMessage, "", "", "", "", 0D, 0, "", ""), False)
			Return False
		End If

		' Resetting CheckFlag and OutMainID together lets MakeOutSale run again from the kept
		' outbound plan.
		strSQL = "Update WMSOPOutSale Set CheckFlag=0,CheckPersonNo='',CheckDate='1900-01-01',OutMainID =-1 Where OutSaleID=" & lKeyID
		G_objService.DB_ExecUpdateSQL(strSQL, False)
		G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, SysAccLogType.conSvcLogWMSBase, "取消货权转移！删除OutMain成功！", "", "", "", "", 0D, 0, "", ""), False)

		Return True
	End Function
	''' <summary>
	''' Same pallet rebuild as SubMakePallet, but it works from the outbound plan details and their
	''' PreItemDtlQty instead of the actual outbound lines.
	''' </summary>
	Private Function SubMakeSubPallet(ByVal lInMainID As Integer) As Boolean
		' One pallet object and one detail object are reused for every row and cleared with
		' ClearData before each use.
		Dim objPallet As New WMSPallet
		Dim objPalletDtl As New WMSPalletDtl
		objPallet.SetService(G_objService)
		objPalletDtl.SetService(G_objService)

		'遍历入库明细库存
		Dim rs As ADODB.Recordset
		Dim strSQL As String

		' Joins the new inbound items through their pending items to the outbound plan items,
		' their detail lines and the pallet detail each plan detail reserved, which gives the
		' source location and planned quantity for each row.
		strSQL = "Select LocationNo,WMSInItem.InItemID,WMSOutPreItemDtl.PreItemDtlQty from WMSInItem,WMSInPreItem,WMSOutPreItem,WMSOutPreItemDtl,WMSPalletDtl,WMSPallet Where WMSInItem.InItemID=WMSInPreItem.InItemID And WMSInPreItem.InPreItemOut1ID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreItemID=WMSOutPreItemDtl.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID And WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSInItem.InMainID=" & lInMainID
		rs = G_objService.DB_ExecSelectSQL(strSQL, False)
		Do While rs.EOF = False
			'原入库单号库存作为销售库存
			objPallet.ClearData(False)
			objPallet.InMainID = lInMainID
			objPallet.LocationNo = G_objService.SB_MyTrim(rs.Fields("LocationNo").Value)
			objPallet.MakingDate = Now
			objPallet.MakingPersonNo = G_objService.LG_GetParaStr(SysParaCache.conPara_LoginPersonNo)
			' SaveToDB(-1) saves the cleared pallet as a new one and sets its PalletID, which the
			' detail line then uses.
			If (objPallet.SaveToDB(-1) = True) Then
				'更新上架明细库存

				objPalletDtl.ClearData(False)
				objPalletDtl.PalletID = objPallet.PalletID
				objPalletDtl.InItemID = G_objService.SB_MyVal(rs.Fields("InItemID").Value)
				objPalletDtl.PalletInCount = G_objService.SB_MyVal(rs.Fields("PreItemDtlQty").Value)

				If (objPalletDtl.SaveToDB(-1) = False) Then
					strErrorMsg = "生成入库时上架明细错误！请到实际入库里面进行人工上架！" & objPalletDtl.ErrorMessage
					' Failures here are written with G_MakeLogWMS against this sale's ID, unlike
					' SubMakePallet, which uses the account log.
					Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutSale, "(WMSOutSale)" & strErrorMsg, -1, -1, -1, -1, -1, -1, -1, -1, lOutSaleID, -1, -1, "", "", "")
					Return False
				End If
			Else
				strErrorMsg = "生成入库时上架错误！请到实际入库里面进行人工上架！" & objPallet.ErrorMessage
				Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutSale, "(WMSOutSale)" & strErrorMsg, -1, -1, -1, -1, -1, -1, -1, -1, lOutSaleID, -1, -1, "", "", "")
				Return False
			End If
			rs.MoveNext()
		Loop
		Return True

	End Function

	''' <summary>
	''' For each outbound item that became a pending inbound item, creates a new pallet at the same
	''' location in the new inbound order. Each gets one detail line carrying the outbound and
	''' package quantities, and the serial barcodes are then copied. Every row gets its own pallet,
	''' even rows that came off the same source pallet. On the first failure it stops, and pallets
	''' already made remain.
	''' </summary>
	Public Function SubMakePallet(ByVal lInMainID As Integer, ByVal lOutMainID As Integer) As Boolean
		Dim objPallet As New WMSPallet
		Dim objPalletDtl As New WMSPalletDtl
		objPallet.SetService(G_objService)
		objPalletDtl.SetService(G_objService)

		'遍历入库明细库存
		Dim rs As ADODB.Recordset
		Dim strSQL As String

		' Each outbound line of the order is joined to the pallet detail and pallet it was taken
		' from and to the pending inbound item that points back to it through InPreItemOut1ID, so
		' lines with no pending item are left out.
		strSQL = "Select WMSOutItem.OutItemID,WMSPallet.PalletID,WMSInPreItem.InItemID,LocationNo,OutItemQty,OutPackageQty,PalletDtlCode From WMSOutItem,WMSPalletDtl,WMSPallet,WMSInPreItem Where "
		strSQL = strSQL & " WMSOutItem.PalletDtlID = WMSPalletDtl.PalletDtlID And WMSPalletDtl.PalletID = WMSPallet.PalletID"
		strSQL = strSQL & " And WMSOutItem.OutItemID=WMSInPreItem.InPreItemOut1ID And WMSOutItem.OutMainID=" & lOutMainID
		rs = G_objService.DB_ExecSelectSQL(strSQL, False)
		Do While rs.EOF = False

			'原入库单号库存作为销售库存
			objPallet.ClearData(False)
			' The new pallet belongs to the new inbound order and takes the source pallet's
			' location, so the goods stay recorded at the same place.
			objPallet.InMainID = lInMainID
			objPallet.LocationNo = G_objService.SB_MyTrim(rs.Fields("LocationNo").Value)
			objPallet.MakingDate = Now
			objPallet.MakingPersonNo = G_objService.LG_GetParaStr(SysParaCache.conPara_LoginPersonNo)

			' The barcode depends on whether the source pallet still holds stock. See
			' SubOutSaleGetPalletBarCode.
			objPallet.PalletBarCode = SubOutSaleGetPalletBarCode(G_objService.SB_MyVal(rs.Fields("PalletID").Value))

			If (objPallet.SaveToDB(-1) = True) Then
				'更新上架明细库存
				objPalletDtl.ClearData(False)
				' The pallet is saved first because the detail line needs its new PalletID.
				objPalletDtl.PalletID = objPallet.PalletID
				objPalletDtl.InItemID = G_objService.SB_MyVal(rs.Fields("InItemID").Value)
				' The detail takes the shipped piece and package quantities of the outbound line
				' and the source detail's PalletDtlCode.
				objPalletDtl.PalletInCount = G_objService.SB_MyVal(rs.Fields("OutItemQty").Value)
				objPalletDtl.PackageQty = G_objService.SB_MyVal(rs.Fields("OutPackageQty").Value)
				objPalletDtl.PalletDtlCode = G_objService.SB_MyVal(rs.Fields("PalletDtlCode").Value)

				If (objPalletDtl.SaveToDB(-1) = True) Then
					' Serial barcodes are copied against the new pallet and detail IDs, and the
					' result of the copy is not checked.
					Call SubMakeInItemDtl(G_objService.SB_MyVal(rs.Fields("OutItemID").Value), lInMainID, G_objService.SB_MyVal(rs.Fields("InItemID").Value), objPallet.PalletID, objPalletDtl.PalletDtlID)
				Else
					strErrorMsg = "生成入库时上架明细错误！请到实际入库里面进行人工上架！" & objPalletDtl.ErrorMessage
					' The failure goes to the account log against lOutSaleID together with the
					' helper's message.
					G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lOutSaleID, SysAccLogType.conSvcLogWMSBase, strErrorMsg, "", "", "", "", 0D, 0, "", ""), False)
					Return False
				End If
			Else
				strErrorMsg = "生成入库时上架错误！请到实际入库里面进行人工上架！" & objPallet.ErrorMessage
				G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lOutSaleID, SysAccLogType.conSvcLogWMSBase, strErrorMsg, "", "", "", "", 0D, 0, "", ""), False)
				Return False
			End If
			rs.MoveNext()
		Loop
		Return True
	End Function

	''' <summary>
	''' Copies every detail barcode of the outbound item onto the new pallet as a single-unit row.
	''' An outbound item with no barcode rows adds nothing.
	''' </summary>
	Public Function SubMakeInItemDtl(ByVal lMyOutItemID As Integer, ByVal lMyInMainID As Integer, ByVal lMyInItemID As Integer, ByVal lMyPalletID As Integer, ByVal lMyPalletDtlID As Integer) As Boolean
		' One WMSInItemDtl object is cleared and refilled for each barcode row.
		Dim objInItemDtl As New WMSInItemDtl
		objInItemDtl.SetService(G_objService)

		Dim rsData As ADODB.Recordset
		' Barcodes are read from the WMSInItemDtl rows whose OutItemID is the given outbound line.
		rsData = G_objService.DB_ExecSelectSQL("Select DtlBarCode From WMSInItemDtl Where OutItemID=" & lMyOutItemID, False)

		Do While (rsData.EOF = False)

			objInItemDtl.ClearData(False)
			objInItemDtl.InMainID = lMyInMainID
			objInItemDtl.InItemID = lMyInItemID
			objInItemDtl.PalletID = lMyPalletID
			objInItemDtl.PalletDtlID = lMyPalletDtlID
			objInItemDtl.DtlBarCode = G_objService.SB_MyTrim(rsData.Fields("DtlBarCode").Value)
			objInItemDtl.DtlInDate = Now
			objInItemDtl.DtlInPersonNo = G_objService.LG_GetParaStr(SysParaCache.conPara_LoginPersonNo)
			objInItemDtl.DtlMKDate = Now
			' Each barcode becomes one unit, with the in date, making date and maker taken from
			' the local clock and the logged-in user.
			objInItemDtl.DtlQty = 1
			objInItemDtl.MakingDate = Now

			Call objInItemDtl.SaveToDB()

			rsData.MoveNext()
		Loop
	End Function

	''' <summary>
	''' Types 4 and 5 block deletion once any outbound order, inbound plan or inbound order exists.
	''' Type 3 blocks only on actual orders, because its inbound plan exists from creation and
	''' Delete removes it. Other types are never blocked.
	''' </summary>
	Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
		' The switch reads lOPType and the link IDs that Delete's LoadFromDB has just set, so it
		' has to run after that load.
		Select Case lOPType
			Case 4
				' For a move or a transfer, an outbound order or any inbound record means the
				' operation ran; its cancel resets these links so that the delete can go ahead.
				If (lOutMainID > 0 Or lInPreMainID > 0 Or lInMainID > 0) Then
					strErrorMsg = "移库操作已经完成,不能删除!请先取消移库操作!"
					Return False
				End If
			Case 5
				If (lOutMainID > 0 Or lInPreMainID > 0 Or lInMainID > 0) Then
					strErrorMsg = "货权转移已经完成,不能删除!请先取消货权转移操作!"
					Return False
				End If
			Case 3
				If (lOutMainID > 0 Or lInMainID > 0) Then
					strErrorMsg = "加工操作已经完成,不能删除!请先取消加工操作!"
					Return False
				End If
		End Select

		Return True
	End Function

	''' <summary>
	''' Validation runs on a freshly loaded copy, so the current object's fields are not changed by
	''' it. The BOM can only be rebuilt while neither raw materials nor finished goods have moved.
	''' </summary>
	Public Function MakeProcessBom(ByVal lMyOutSaleID As Integer) As Boolean
		' A separate instance is loaded, so a failure here does not clear this object, and it is
		' given this object's service.
		Dim objMain As New WMSOPOutSale
		objMain.SetService(G_objService)
		If (objMain.LoadFromDB(lMyOutSaleID) = False) Then
			strErrorMsg = objMain.ErrorMessage
			Return False
		End If

		If (objMain.CustomerFromNo.Length = 0 Or objMain.WareHouseFromNo.Length = 0) Then
			strErrorMsg = "客户、仓库不能为空！"
			Return False
		End If

		' Only type 3 rows can have a BOM rebuilt.
		If (objMain.OPType <> 3) Then
			strErrorMsg = "操作类型必须是加工!"
			Return False
		End If

		If (objMain.OutPreMainID < 1) Then
			strErrorMsg = "未找到对应的原材料出库计划!"
			Return False
		End If

		If (objMain.InPreMainID < 1) Then
			strErrorMsg = "未找到对应的加工计划!"
			Return False
		End If

		If (objMain.InMainID > 0) Then
			strErrorMsg = "此定单已实际入库，不可进行BOM处理!"
			Return False
		End If

		If (objMain.OutMainID > 0) Then
			strErrorMsg = "对应的原材料出库计划已实际出库，不可进行BOM处理!"
			Return False
		End If

		' SubMakePrcBom repeats the customer, warehouse and actual-order checks on the plans
		' themselves before rebuilding.
		Return SubMakePrcBom(lMyOutSaleID, objMain.InPreMainID, objMain.OutPreMainID)

	End Function


	''' <summary>
	''' Processing step two: raw materials leave stock and the status is set to 1. The finished
	''' goods go in later through MakeProcessInMain.
	''' </summary>
	Public Function MakeProcessOver(ByVal lMyOutSaleID As Integer) As Boolean
		If (LoadDataFromDB(lMyOutSaleID) = False) Then
			strErrorMsg = "装载数据错误！"
			Return False
		End If

		If (lOutPreMainID < 1) Then
			strErrorMsg = "未生成出库计划，不可操作！"
			Return False
		End If

		' WareHouseToNo is required here too, and insert fills it from the source warehouse when
		' blank, so a row saved by SaveToDB passes.
		If (strCustomerFromNo.Length = 0 Or strWareHouseFromNo.Length = 0 Or strWareHouseToNo.Length = 0) Then
			strErrorMsg = "委托客户、所属仓库不能为空！"
			Return False
		End If

		If (lOutMainID > 0) Then
			strErrorMsg = "已经实际出库，不可重复操作！"
			Return False
		End If

		Dim strSQL As String = ""
		Dim objPreMain As New WMSOutPreMain
		objPreMain.SetService(G_objService)

		' Turns the raw-material plan into an actual outbound order; on failure the plan's message
		' becomes this object's.
		If (objPreMain.MakeToOutMain(lOutPreMainID)) Then
			lOutMainID = objPreMain.OutMainID
			'记录日志
			Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutSale, "加工完成，原材料实际出库!", lOutOrderBillID, lInPreMainID, lInMainID, lOutPreMainID, lOutMainID, -1, -1, -1, lMyOutSaleID, -1, -1, "", "", "")

			' GetDate() stamps the check date with database server time.
			strSQL = "Update WMSOPOutSale Set CheckFlag=1,CheckDate=GetDate(),CheckPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(SysParaCache.conPara_LoginPersonNo)) & "',OutSaleStatus=1,OutMainID=" & lOutMainID & " Where OutSaleID=" & lOutSaleID
			' The log is written before the UPDATE, and the function returns the result of that
			' UPDATE.
			Return G_objService.DB_ExecUpdateSQL(strSQL, False)
		Else
			strErrorMsg = objPreMain.ErrorMessage
			Return False
		End If
	End Function

	''' <summary>
	''' Only the raw-material outbound is undone, so it is refused once finished goods have been
	''' received.
	''' </summary>
	Public Function MakeProcessCancel(ByVal lMyOutSaleID As Integer) As Boolean
		If (LoadDataFromDB(lMyOutSaleID) = False) Then
			strErrorMsg = "装载数据错误！"
			Return False
		End If

		' A received finished-goods order blocks the cancel before any other check runs.
		If (lInMainID > 0) Then
			strErrorMsg = "对应成品已经入库，不可操作！"
			Return False
		End If

		If (lOutPreMainID < 1) Then
			strErrorMsg = "未生成出库计划，不可操作！"
			Return False
		End If

		If (strCustomerFromNo.Length = 0 Or strWareHouseFromNo.Length = 0 Or strWareHouseToNo.Length = 0) Then
			strErrorMsg = "委托客户、所属仓库不能为空！"
			Return False
		End If

		If (lOutMainID < 1) Then
			strErrorMsg = "原材料未出库，不可操作！"
			Return False
		End If


		Dim strSQL As String = ""
		Dim objOutMain As New WMSOutMain
		objOutMain.SetService(G_objService)

		' Only the actual outbound order is deleted; the outbound plan and the inbound plan stay,
		' so MakeProcessOver can run again.
		If (objOutMain.Delete(lOutMainID, "加工取消对应的出库!")) Then
			'记录日志
			Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutSale, "取消加工完成，对应原材料实际出库删除!", lOutOrderBillID, lInPreMainID, lInMainID, lOutPreMainID, lOutMainID, -1, -1, -1, lMyOutSaleID, -1, -1, "", "", "")
			' lOutMainID is reset in memory only after the log has recorded the deleted order's
			' ID.
			lOutMainID = -1

			' OutSaleStatus is not part of this UPDATE, so it keeps the value MakeProcessOver
			' stored.
			strSQL = "Update WMSOPOutSale Set CheckFlag=0,CheckDate='1900-01-01',CheckPersonNo='',OutMainID=-1 Where OutSaleID=" & lOutSaleID
			Return G_objService.DB_ExecUpdateSQL(strSQL, False)
		Else
			strErrorMsg = objOutMain.ErrorMessage
			Return False
		End If
	End Function

	''' <summary>
	''' Processing step three: receives the finished goods and sets the status to 2.
	''' </summary>
	Public Function MakeProcessInMain(ByVal lMyOutSaleID As Integer) As Boolean
		If (LoadDataFromDB(lMyOutSaleID) = False) Then
			strErrorMsg = "装载数据错误！"
			Return False
		End If

		If (lInMainID > 0) Then
			strErrorMsg = "成品已实际入库，不可操作！"
			Return False
		End If

		If (lInPreMainID < 1) Then
			strErrorMsg = "无对应成品信息，不可操作！"
			Return False
		End If

		' Raw materials must have left first, which fixes the order as BOM rebuild, then
		' MakeProcessOver, then this step.
		If (lOutMainID < 1) Then
			strErrorMsg = "加工未完成，不可操作！"
			Return False
		End If

		If (strCustomerFromNo.Length = 0 Or strWareHouseFromNo.Length = 0 Or strWareHouseToNo.Length = 0) Then
			strErrorMsg = "委托客户、所属仓库不能为空！"
			Return False
		End If


		Dim strSQL As String = ""
		Dim objInMain As New WMSInPreMain
		objInMain.SetService(G_objService)

		' Turns the finished-goods plan into an actual inbound order, and put-away is left to the
		' user.
		If (objInMain.MakeToInMain(lInPreMainID)) Then
			lInMainID = objInMain.InMainID
			'记录日志
			Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutSale, "加工完成后，成品生成实际入库!", lInOrderBillID, lInPreMainID, lInMainID, lOutPreMainID, lOutMainID, -1, -1, -1, lMyOutSaleID, -1, -1, "", "", "")

			strSQL = "Update WMSOPOutSale Set OutSaleStatus=2,InMainID=" & lInMainID & " Where OutSaleID=" & lOutSaleID
			' On success this holds a prompt to put the goods away, not an error.
			strErrorMsg = "实际入库成功，请进行上架操作!"
			Return G_objService.DB_ExecUpdateSQL(strSQL, False)
		Else
			strErrorMsg = objInMain.ErrorMessage
			Return False
		End If
	End Function

	Private Function SubMakePrcBom(ByVal lMyOutSaleID As Integer, ByVal lMyInPreMainID As Integer, ByVal lMyOutPreMainID As Integer) As Boolean
		Dim objInPreMain As New WMSInPreMain
		Dim rsData As ADODB.Recordset
		Dim strSQL As String
		Dim lRow As Integer
		Dim fQty As Decimal
		Dim strInPreItemCode As String

		'检查客户、仓库等是否设置正确
		'检查是否已实际入库，已入库不可进行此动作
		objInPreMain.SetService(G_objService)
		' The finished-goods plan is reloaded here to check it directly and to pass its customer
		' and warehouse to the stock lookup.
		If (objInPreMain.LoadFromDB(lMyInPreMainID) = False) Then
			strErrorMsg = objInPreMain.ErrorMessage
			Return False
		End If

		If (objInPreMain.InPreCustomerNo.Length = 0 Or objInPreMain.WareHouseNo.Length = 0) Then
			strErrorMsg = "客户、仓库不能为空！"
			Return False
		End If

		If (objInPreMain.InMainID > 0) Then
			strErrorMsg = "此定单已实际入库，不可进行BOM处理!"
			Return False
		End If

		'检查所有成品是否都设置了BOM
		strSQL = "Select WMSMTProcess.WMSProcessID From WMSInPreItem,WMSMTProcess Where WMSInPreItem.BomID*=WMSMTProcess.WMSProcessID And WMSInPreItem.InPreMainID=" & lMyInPreMainID
		' The *= operator is the legacy SQL Server left outer join, so an item whose BomID has no
		' process row is still returned rather than dropped from the check.
		rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

		Do While rsData.EOF = False
			' A missing process ID on any item stops the rebuild before anything is deleted.
			If (G_objService.SB_MyVal(rsData.Fields("WMSProcessID").Value) < 1) Then
				strErrorMsg = "请检查成品是否都设置了BOM!"
				Return False
			End If
			rsData.MoveNext()
		Loop


		Dim objOutPreMain As New WMSOutPreMain
		objOutPreMain.SetService(G_objService)

		'检查出库计划是否存在，检查是否已经实际出库，已出库不可进行此动作
		If (objOutPreMain.LoadFromDB(lMyOutPreMainID) = False) Then
			strErrorMsg = objOutPreMain.ErrorMessage
			Return False
		End If

		If (objOutPreMain.OutMainID > 0) Then
			strErrorMsg = "对应的原材料出库计划已实际出库，不可进行BOM处理!"
			Return False
		End If

		'删除所有出库配货
		objOutPreMain.MakeAllocateCancel(lMyOutPreMainID)
		' Allocations are cancelled first and then every line of the raw-material plan is deleted,
		' so each run rebuilds the plan from nothing instead of adding to old lines; the line
		' deletes are not checked.
		Dim objOutPreItem As New WMSOutPreItem
		objOutPreItem.SetService(G_objService)
		rsData = G_objService.DB_ExecSelectSQL("Select OutPreItemID,ReadyItemQty from WMSOutPreItem Where (WMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & ")", False)

		Do While (rsData.EOF = False)
			Call objOutPreItem.Delete(rsData.Fields("OutPreItemID").Value)
			rsData.MoveNext()
		Loop

		'得出成品列表，遍历成品列表，检查数量
		lRow = 0
		' Each finished item is read with its quantity, code and BomID, and the BomID is what
		' selects the material list below.
		strSQL = "Select WMSInPreItem.InPreItemID,WMSInPreItem.InPreItemQty,WMSInPreItem.InPreItemCode,WMSInPreItem.BomID,WMSMTProcess.CargoNo,WMSMTProcess.CargoQty From WMSInPreItem,WMSMTProcess Where WMSInPreItem.MTProcessID*=WMSMTProcess.WMSProcessID And WMSInPreItem.InPreMainID=" & lMyInPreMainID
		rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

		Do While (rsData.EOF = False)

			' Items with zero or negative quantity get no BOM code and no material lines, and they
			' do not advance the counter.
			If (G_objService.SB_MyVal(rsData.Fields("InPreItemQty").Value) > 0) Then
				lRow = lRow + 1
				' Codes run BOM001, BOM002… and count only items with a positive quantity. The
				' same code is stamped on the item and on each material line made for it, which
				' ties the materials back to their finished item.
				strInPreItemCode = "BOM" & Format(lRow, "000")
				strSQL = "Update WMSInPreItem Set InPreItemCode='" & strInPreItemCode & "' Where InPreItemID=" & G_objService.SB_MyVal(rsData.Fields("InPreItemID").Value)
				Call G_objService.DB_ExecUpdateSQL(strSQL, False)

				'-- 查出库存数量
				fQty = SubMakeBomItemAdv(lMyOutPreMainID, objInPreMain, G_objService.SB_MyVal(rsData.Fields("InPreItemID").Value))

				' SubMakeBomItemAdv runs after the code update and reloads the item, so its stock
				' line carries the new BOM code, and the quantity it returns is what
				' SubMakeBomItem still has to build.
				Call SubMakeBomItem(lMyOutPreMainID, G_objService.SB_MyVal(rsData.Fields("BomID").Value), fQty, lMyInPreMainID, G_objService.SB_MyVal(rsData.Fields("InPreItemID").Value), strInPreItemCode)
			End If

			rsData.MoveNext()
		Loop

		'根据加工前数量生成成品BOM
		'根据生产BOM生成原材料出库计划
		'形成成品加工前库存
		'-- 增加日志(save log)
		Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutSale, "根据成品BOM生成对应原材料!", lInOrderBillID, lInPreMainID, lInMainID, lOutPreMainID, lOutMainID, -1, -1, -1, lMyOutSaleID, -1, -1, "", "", "")
		' The result depends only on the checks made before the rebuild, as nothing returned by
		' the line helpers is tested here.
		Return True
	End Function

	''' <summary>
	''' lQty is the finished quantity still to build after stock, and lMTProcessID receives the
	''' finished item's BomID.
	''' </summary>
	Private Sub SubMakeBomItem(ByVal lMyOutPreMainID As Integer, ByVal lMTProcessID As Integer, ByVal lQty As Decimal, ByVal lInMyPreMainID As Integer, ByVal lMyInPreItemID As Integer, ByVal strInPreItemCode As String)
		' Nothing is left to build once stock has covered the item, so no material lines are made.
		If (lQty <= 0) Then
			Return
		End If
		Dim objMTProcess As WMSMTProcess
		Dim objOutPreItem As New WMSOutPreItem
		Dim objInPreItem As New WMSInPreItem
		Dim objMaterial As New MTMaterial
		Dim fRatio As Decimal

		objMaterial.SetService(G_objService)
		objOutPreItem.SetService(G_objService)
		objInPreItem.SetService(G_objService)
		objMTProcess = New WMSMTProcess
		objMTProcess.SetService(G_objService)

		'读取MTProcess取比例
		If (objMTProcess.LoadFromDB(lMTProcessID) = False) Then
			' A BOM that cannot be loaded ends the call without adding lines or setting a message.
			Exit Sub
		End If

		' A zero yield would make the division fail, so it is treated as one unit per batch.
		If (objMTProcess.CargoQty = 0) Then
			objMTProcess.CargoQty = 1
		End If

		' Scales every material line of the BOM by how many BOM batches are needed. For example, a
		' BOM yielding CargoQty 4 with a line of SubCargoQty 2, needed for 70 units, gives ratio
		' 17.5 and plans 35 of that material.
		fRatio = lQty / objMTProcess.CargoQty

		'原材料列表,遍历原材料
		Dim rsData As ADODB.Recordset
		Dim strSQL As String
		' Every material line of the BOM is read, so a BOM with no lines adds nothing.
		strSQL = "Select * From WMSMTPrcDetail Where WMSMTPrcDetail.WMSProcessID=" & lMTProcessID

		rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
		Do While (rsData.EOF = False)

			'获得原材料No
			Call objMaterial.LoadFromDB(G_objService.SB_MyTrim(rsData.Fields("SubCargoNo").Value))
			'生成原材料出库计划单据
			'生成生产加工单据
			If (G_objService.SB_MyVal(rsData.Fields("PrcInnerType").Value) = 0) Then
				' Rows with PrcInnerType 0 are planned out of stock on the raw-material plan, and
				' any other value adds a line to the finished-goods inbound plan instead.
				objOutPreItem.ClearData(False)
				objOutPreItem.OutPreMainID = lMyOutPreMainID
				objOutPreItem.OutPreItemCode = strInPreItemCode
				objOutPreItem.OutPreItemCargoNo = G_objService.SB_MyTrim(rsData.Fields("SubCargoNo").Value)
				objOutPreItem.OutPreItemCodeNo = objMaterial.CargoCodeNo
				objOutPreItem.OutPreItemStyleNo = objMaterial.CargoStyleNo
				objOutPreItem.OutPreItemQty = G_objService.SB_MyVal(rsData.Fields("SubCargoQty").Value) * fRatio
				' BomID on the raw-material line holds the finished item's ID rather than a
				' process ID, so the material can be traced to the item it is for.
				objOutPreItem.BomID = lMyInPreItemID
				objOutPreItem.SaveToDB()
			Else
				objInPreItem.ClearData(False)
				objInPreItem.InPreMainID = lInMyPreMainID
				objInPreItem.InPreItemCode = strInPreItemCode
				objInPreItem.InPreItemCargoNo = G_objService.SB_MyTrim(rsData.Fields("SubCargoNo").Value)
				objInPreItem.InPreItemCodeNo = objMaterial.CargoCodeNo
				objInPreItem.InPreItemStyleNo = objMaterial.CargoStyleNo
				objInPreItem.InPreItemQty = G_objService.SB_MyVal(rsData.Fields("SubCargoQty").Value) * fRatio
				' Lines added to the finished-goods plan carry the same BOM code but no BomID.
				objInPreItem.SaveToDB()
			End If

			rsData.MoveNext()
		Loop
	End Sub

	''' <summary>
	''' Splits a finished item's planned quantity between stock already on hand and what must still
	''' be built. Matching stock is planned straight out under the item's own code, and only the
	''' remainder is returned for the BOM. For example, planned 100 with 30 in stock plans 30 out
	''' and returns 70; with 150 in stock it plans 100 out and returns 0; with no stock it returns
	''' 100.
	''' </summary>
	Private Function SubMakeBomItemAdv(ByVal lMyOutPreMainID As Integer, ByVal oInPreMain As WMSInPreMain, ByVal lMyInPreItemID As Integer) As Decimal
		Dim objInPreItem As New WMSInPreItem
		objInPreItem.SetService(G_objService)

		' If the item cannot be loaded, the function ends without a Return and gives Decimal's
		' default 0, so SubMakeBomItem adds no materials for it.
		If (objInPreItem.LoadFromDB(lMyInPreItemID)) Then
			Dim fQty, fBigQty, fSmallQty As Decimal

			fBigQty = 0
			fSmallQty = 0
			fQty = 0

			'---CHECK INVENTORY--
			fQty = modWMSQty.SubWMSGetQtyStock(G_objService, SysWMSQtyType.conWMSQtyInTypeOuting_X, oInPreMain.InPreCustomerNo, oInPreMain.WareHouseNo, objInPreItem.InPreItemCargoNo, objInPreItem.InPreItemStyleNo, objInPreItem.InPreItemCodeNo, objInPreItem.InPreItemMatch1No, objInPreItem.InPreItemMatch2No, objInPreItem.InPreItemMatch3No, objInPreItem.InPreItemMatch4No, objInPreItem.InPreItemMatch5No, objInPreItem.InPreItemMatch6No, objInPreItem.InPreItemMatch7No, objInPreItem.InPreItemMatch1Type, objInPreItem.InPreItemMatch2Type, "")

			' Positive stock from the lookup above splits the item, while zero or negative stock
			' leaves the whole quantity for the BOM.
			If (fQty > 0) Then
				If (objInPreItem.InPreItemQty >= fQty) Then
					fBigQty = fQty
					fSmallQty = objInPreItem.InPreItemQty - fQty
				Else
					fBigQty = objInPreItem.InPreItemQty
					fSmallQty = 0
				End If

				If (fBigQty > 0) Then
					Dim objOutPreItemTmp As New WMSOutPreItem
					objOutPreItemTmp.SetService(G_objService)
					objOutPreItemTmp.ClearData(False)
					objOutPreItemTmp.OutPreMainID = lMyOutPreMainID
					' The stock line takes the item's code, which SubMakePrcBom has just set to
					' its BOM code, and the item's own cargo, code and style numbers.
					objOutPreItemTmp.OutPreItemCode = objInPreItem.InPreItemCode
					objOutPreItemTmp.OutPreItemCargoNo = objInPreItem.InPreItemCargoNo
					objOutPreItemTmp.OutPreItemCodeNo = objInPreItem.InPreItemCodeNo
					objOutPreItemTmp.OutPreItemStyleNo = objInPreItem.InPreItemStyleNo
					objOutPreItemTmp.OutPreItemQty = fBigQty
					' BomID again holds the finished item's ID.
					objOutPreItemTmp.BomID = lMyInPreItemID
					objOutPreItemTmp.SaveToDB()
				End If

				' Zero here means stock covers the whole item, so SubMakeBomItem adds no materials
				' for it.
				Return fSmallQty
			Else
				Return objInPreItem.InPreItemQty
			End If
		End If
	End Function

	''' <summary>
	''' Takes the order bill and cost group from the first original inbound order found for the
	''' outbound order. Later matches are ignored.
	''' </summary>
	Private Sub SubGetOutSaleOtherInfo(ByVal WMSInPreMain As WMSInPreMain, ByVal lMyOutMainID As Integer)
		Dim rsData As ADODB.Recordset
		Dim strSQL As String

		' Joins the outbound lines to the inbound items they came from and to those items' inbound
		' orders.
		strSQL = "Select WMSInMain.OrderBillID,InCostGrpNo from WMSOutItem,WMSInItem,WMSInMain Where WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And WMSOutItem.OutMainID=" & lMyOutMainID

		rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

		If (rsData.EOF = False) Then
			' The plan object is a reference, so the values set here are seen through the caller's
			' object; nothing is saved here.
			WMSInPreMain.OrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
			WMSInPreMain.InCostGrpNo = G_objService.SB_MyTrim(rsData.Fields("InCostGrpNo").Value)
		End If
	End Sub

	''' <summary>
	''' A fully emptied source pallet passes its barcode unchanged to the new pallet. A pallet that
	''' still holds stock, for example in 100 and out 40, is given a barcode according to the system
	''' setting: 1 appends "-1", 2 reuses the same code, and any other value gives an empty string.
	''' A pallet ID with no detail rows also gives an empty string.
	''' </summary>
	Private Function SubOutSaleGetPalletBarCode(ByVal lMyPalletID As Integer) As String
		Dim rsData As ADODB.Recordset
		Dim strSQL As String

		' RestQty sums PalletInCount minus OutPcsQty over the pallet's detail lines and groups by
		' the pallet barcode, so one pallet gives one row.
		strSQL = "Select PalletBarCode,Sum(PalletInCount-WMSPalletDtl.OutPcsQty) AS RestQty From WMSPalletDtl,WMSPallet Where WMSPalletDtl.PalletID=WMSPallet.PalletID And WMSPallet.PalletID=" & lMyPalletID & " Group By PalletBarCode"
		rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

		If (rsData.EOF = False) Then
			If (G_objService.SB_MyVal(rsData.Fields("RestQty").Value) > 0) Then
				' The generation type is read again for every pallet from the system value
				' Cons_SVC_JXCBarCodeGenType.
				Select Case CInt(G_objService.SB_MyVal(G_objService.DB_GetSystemValue(SysSVCParaCache.Cons_SVC_JXCBarCodeGenType)))
					Case 1
						Return G_objService.SB_MyTrim(rsData.Fields("PalletBarCode").Value) & "-1"
					Case 2
						Return G_objService.SB_MyTrim(rsData.Fields("PalletBarCode").Value)
					Case Else
						Return ""
				End Select
			Else
				' A RestQty of 0 or less counts as emptied, so the new pallet keeps the barcode.
				Return G_objService.SB_MyTrim(rsData.Fields("PalletBarCode").Value)
			End If
		Else
			Return ""
		End If
	End Function

End Class
