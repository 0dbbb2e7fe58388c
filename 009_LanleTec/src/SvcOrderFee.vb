' Maps one row of the SvcOrderFee table onto an object that can be loaded, edited, inserted,
' updated, copied and deleted through the database service in G_objService. A status field ties
' the steps together. The constructor and ClearData start it at New, a successful load or save
' sets Original, and any setter that really changes a value moves Original to Modified. SaveToDB
' uses that status to choose between an INSERT, an UPDATE or no database call at all. Reads go
' from LoadFromDB to LoadDataFromDB, which copies columns straight into the fields; writes build
' whole-row SQL text in GetInsertSQL or GetUpdateSQL.
Option Explicit On


Imports CalvoBex

''' <summary>
''' Each instance holds at most one row at a time, identified by lOrderFeeID, which is -1 while the
''' object holds no stored row.
''' </summary>
Public Class SvcOrderFee
	Inherits CalvoBex.SysBaseCargo

	''' <summary>
	''' Drives SaveToDB's choice of statement. It is changed by the load, save, copy, delete and
	''' clear paths, by ChangeObjStatus, and by direct assignment through the ObjStatus property.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Only SaveToDB and Delete write a message here. No method clears it on success, so
	''' ErrorMessage can still show text from an earlier failed call. LoadFromDB failures never
	''' reach it.
	''' </summary>
	Private strErrorMsg As String

	''' <summary>
	''' -1 after ClearData. LoadFromDB and a successful insert in SaveToDB set it, and CopyFromDB
	''' resets it to -1. GetUpdateSQL uses it in the WHERE clause, and LoadFromDB, CopyFromDB and
	''' Delete fall back to it when no key is passed.
	''' </summary>
	Private lOrderFeeID As Int32 '主键ID

	''' <summary>
	''' ID-style reference fields like this one reset to -1 in ClearData, while type, flag and
	''' amount fields reset to 0. If a field is never set, its reset value is written to the
	''' database unchanged.
	''' </summary>
	Private lAccountID As Int32 '费用发生帐期
	Private lOrderBillID As Int32 '业务单ID
	Private lHBillID As Int32 '账单ID
	Private strFeeObjectNo As String '费用对象编号
	Private strFeeTypeNo As String '费用类型编号
	Private cUnit As Decimal '费用单位
	Private cUnitPrice As Decimal '费用单价
	Private cFeeAmount As Decimal '费用金额
	Private cNoTaxFeeAmount As Decimal '不含税金额
	''' <summary>
	''' The 0/1 meaning noted here is the reverse of the one on lCreditDebit below. The class only
	''' stores and persists both as plain integers and checks neither.
	''' </summary>
	Private lCreditDebitType As Int32 '贷项类型 0贷 1借
	Private lCurrencyType As Int32 '币别
	Private lAccountType As Int32 '帐务类型
	Private strFeeNote As String '费用说明
	Private lFeePayType As Int32 '结算方式
	Private cPrintAmount As Decimal '打印金额
	Private dtMakingDate As DateTime '制单日期
	Private strMakingPersonNo As String '制单人员编号
	Private dtLatestDate As DateTime '最后修改日期
	Private strLatestPersonNo As String '最后修改人员编号
	Private cExchangeRate As Decimal '汇率
	Private strClassNo As String '部类
	Private strDepartmentNo As String '用户部门
	Private lVoucherID As Int32 '凭单ID
	Private lDistributeType As Int32 '下账方式 0-自动 1-量仓 2-重量 3-手动输入
	Private lInvoiceID As Int32 '发票ID
	Private lOut1ID As Int32 '重量单ID
	Private lOut2ID As Int32 '内部请车出库ID
	Private lOut3ID As Int32 '送货单ID
	Private lOut4ID As Int32 '送货回执ID
	Private lOut5ID As Int32 '车辆结算ID
	Private lFinInterfaceID As Int32 '财务接口ID
	Private cTaxAmount As Decimal '税额
	Private strPrintFeeName As String '打印计费项名称
	Private cFeeOverAmount As Decimal '费用预计金额
	Private lFeeOverFlag As Int32 '费用预计状态 0-预计完成 1-预计执行中
	Private dtFeeOverDate As DateTime '费用预计状态变化日期
	Private strFeeOverPsnNo As String '预估调度员
	Private lFeeRcvFlag As Int32 '费用确认状态 0-已确认 1-未确认
	Private dtFeeRcvDate As DateTime '归集确认日期
	Private strFeeRcvPsnNo As String '归集调度员
	Private lFeeChkFlag As Int32 '费用审核状态 0-已审核 1-未审核
	Private dtFeeChkDate As DateTime '委托确认日期
	Private strFeeChkPsnNo As String '委托调度员
	Private strFeeOverCode As String '费用预评估凭单号
	Private strFeeInvoCode As String '费用归集凭单号
	Private lUnitType As Int32 '单位类型
	Private lInitCurrType As Int32 '原币币种
	Private cInitAmount As Decimal '原币金额
	Private lOrderProcessID As Int32 '受控计费ID
	Private lConBillID As Int32 '合同ID
	Private lTruckBillID As Int32 '车辆调度ID
	Private lInMainID As Int32 '进仓单ID
	Private lOutPreMainID As Int32 '预拣货单ID
	Private lOutMainID As Int32 '出库单ID
	Private lTrkCarBillID As Int32 '委托用车调度ID
	Private lTrkCarDetailID As Int32 '用车回单ID
	Private strOilCardNo As String '油卡编号
	Private strCarCode As String '车辆自编号
	Private lFeePayWay As Int32 '费用结算方法
	Private lPrintFlag As Int32 '打印状态 0-未打印 1-已打印
	Private lInvoiceFlag As Int32 '开票状态 0-未开票 1-已开票
	Private lOverMoneyFlag As Int32 '结算状态 0-未结算 1-已结算
	Private strFeeObject As String '费用对象
	Private dtFeeMakingDate As DateTime '调度制单日期
	Private strFeeMakingPersonNo As String '调度制单人员编号
	''' <summary>
	''' Same caution as on lCreditDebitType: the comment gives 0 and 1 the opposite meanings to that
	''' field. The class never reads either value.
	''' </summary>
	Private lCreditDebit As Int32 '借贷标识 0-借 1-贷
	Private lTaxRateType As Int32 '税率类型
	Private cTaxSum As Decimal '税率总和
	Private cFeferRate As Decimal '费用汇率
	Private strOrderFeeNote As String '计费说明
	Private cAmountMoney As Decimal '含税金额

	''' <summary>
	''' Starting from ClearData's values makes a fresh object New with key -1, so SaveToDB inserts
	''' it without any prior LoadFromDB.
	''' </summary>
	Public Sub New()

		SetDefaultNew()

	End Sub

	'设置数据服务接口
	Public Function SetService(ByRef objSvc As SysServer) As Boolean

		' The service is kept only when it reports an open connection. Otherwise G_objService is
		' left as it was and False is returned, so the result should be checked before any load,
		' save or delete.
		If (objSvc.DB_IsConnect) Then
			G_objService = objSvc
			Return True
		End If
		Return False

	End Function


	''' <summary>
	''' The setter assigns the status directly and bypasses ChangeObjStatus. Forcing New makes the
	''' next save insert; forcing Original makes the next save do nothing, whatever edits are
	''' pending.
	''' </summary>
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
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
	''' Unlike the other setters, this one neither compares values nor calls ChangeObjStatus, so
	''' changing the key alone leaves the status as it was. An Original object still saves nothing,
	''' while a Modified one sends its UPDATE to the new key.
	''' </summary>
	Public Property OrderFeeID() As Int32
		Get
			OrderFeeID = lOrderFeeID
		End Get
		Set(ByVal Value As Int32)
			lOrderFeeID = Value
		End Set
	End Property

	''' <summary>
	''' Every setter of this shape writes and marks the object only when the value differs. Setting
	''' AccountID to its current value leaves an Original object Original; setting 5 over 3 calls
	''' ChangeObjStatus, which makes it Modified.
	''' </summary>
	Public Property AccountID() As Int32
		Get
			AccountID = lAccountID
		End Get
		Set(ByVal Value As Int32)
			If lAccountID <> Value Then
				lAccountID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrderBillID() As Int32
		Get
			OrderBillID = lOrderBillID
		End Get
		Set(ByVal Value As Int32)
			If lOrderBillID <> Value Then
				lOrderBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property HBillID() As Int32
		Get
			HBillID = lHBillID
		End Get
		Set(ByVal Value As Int32)
			If lHBillID <> Value Then
				lHBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' String setters compare with VB's &lt;&gt;, under which Nothing and an empty string are
	''' equal. Assigning Nothing over "" therefore leaves both the field and the status untouched.
	''' </summary>
	Public Property FeeObjectNo() As String
		Get
			FeeObjectNo = strFeeObjectNo
		End Get
		Set(ByVal Value As String)
			If strFeeObjectNo <> Value Then
				strFeeObjectNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeTypeNo() As String
		Get
			FeeTypeNo = strFeeTypeNo
		End Get
		Set(ByVal Value As String)
			If strFeeTypeNo <> Value Then
				strFeeTypeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Unit() As Decimal
		Get
			Unit = cUnit
		End Get
		Set(ByVal Value As Decimal)
			If cUnit <> Value Then
				cUnit = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property UnitPrice() As Decimal
		Get
			UnitPrice = cUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			If cUnitPrice <> Value Then
				cUnitPrice = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' No code in the class derives FeeAmount from Unit and UnitPrice, or NoTaxFeeAmount,
	''' TaxAmount, AmountMoney or InitAmount from each other or from ExchangeRate. Each amount is
	''' stored and saved exactly as set.
	''' </summary>
	Public Property FeeAmount() As Decimal
		Get
			FeeAmount = cFeeAmount
		End Get
		Set(ByVal Value As Decimal)
			If cFeeAmount <> Value Then
				cFeeAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property NoTaxFeeAmount() As Decimal
		Get
			NoTaxFeeAmount = cNoTaxFeeAmount
		End Get
		Set(ByVal Value As Decimal)
			If cNoTaxFeeAmount <> Value Then
				cNoTaxFeeAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CreditDebitType() As Int32
		Get
			CreditDebitType = lCreditDebitType
		End Get
		Set(ByVal Value As Int32)
			If lCreditDebitType <> Value Then
				lCreditDebitType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CurrencyType() As Int32
		Get
			CurrencyType = lCurrencyType
		End Get
		Set(ByVal Value As Int32)
			If lCurrencyType <> Value Then
				lCurrencyType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property AccountType() As Int32
		Get
			AccountType = lAccountType
		End Get
		Set(ByVal Value As Int32)
			If lAccountType <> Value Then
				lAccountType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeNote() As String
		Get
			FeeNote = strFeeNote
		End Get
		Set(ByVal Value As String)
			If strFeeNote <> Value Then
				strFeeNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeePayType() As Int32
		Get
			FeePayType = lFeePayType
		End Get
		Set(ByVal Value As Int32)
			If lFeePayType <> Value Then
				lFeePayType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PrintAmount() As Decimal
		Get
			PrintAmount = cPrintAmount
		End Get
		Set(ByVal Value As Decimal)
			If cPrintAmount <> Value Then
				cPrintAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingDate() As DateTime
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As DateTime)
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				ChangeObjStatus()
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
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' SaveToDB does not stamp MakingDate, LatestDate or the person numbers. They are written as
	''' held, so they must be set before saving if they are to be current.
	''' </summary>
	Public Property LatestDate() As DateTime
		Get
			LatestDate = dtLatestDate
		End Get
		Set(ByVal Value As DateTime)
			If dtLatestDate <> Value Then
				dtLatestDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LatestPersonNo() As String
		Get
			LatestPersonNo = strLatestPersonNo
		End Get
		Set(ByVal Value As String)
			If strLatestPersonNo <> Value Then
				strLatestPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ExchangeRate() As Decimal
		Get
			ExchangeRate = cExchangeRate
		End Get
		Set(ByVal Value As Decimal)
			If cExchangeRate <> Value Then
				cExchangeRate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ClassNo() As String
		Get
			ClassNo = strClassNo
		End Get
		Set(ByVal Value As String)
			If strClassNo <> Value Then
				strClassNo = Value
				ChangeObjStatus()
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
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property VoucherID() As Int32
		Get
			VoucherID = lVoucherID
		End Get
		Set(ByVal Value As Int32)
			If lVoucherID <> Value Then
				lVoucherID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DistributeType() As Int32
		Get
			DistributeType = lDistributeType
		End Get
		Set(ByVal Value As Int32)
			If lDistributeType <> Value Then
				lDistributeType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InvoiceID() As Int32
		Get
			InvoiceID = lInvoiceID
		End Get
		Set(ByVal Value As Int32)
			If lInvoiceID <> Value Then
				lInvoiceID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out1ID() As Int32
		Get
			Out1ID = lOut1ID
		End Get
		Set(ByVal Value As Int32)
			If lOut1ID <> Value Then
				lOut1ID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out2ID() As Int32
		Get
			Out2ID = lOut2ID
		End Get
		Set(ByVal Value As Int32)
			If lOut2ID <> Value Then
				lOut2ID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out3ID() As Int32
		Get
			Out3ID = lOut3ID
		End Get
		Set(ByVal Value As Int32)
			If lOut3ID <> Value Then
				lOut3ID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out4ID() As Int32
		Get
			Out4ID = lOut4ID
		End Get
		Set(ByVal Value As Int32)
			If lOut4ID <> Value Then
				lOut4ID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out5ID() As Int32
		Get
			Out5ID = lOut5ID
		End Get
		Set(ByVal Value As Int32)
			If lOut5ID <> Value Then
				lOut5ID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FinInterfaceID() As Int32
		Get
			FinInterfaceID = lFinInterfaceID
		End Get
		Set(ByVal Value As Int32)
			If lFinInterfaceID <> Value Then
				lFinInterfaceID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TaxAmount() As Decimal
		Get
			TaxAmount = cTaxAmount
		End Get
		Set(ByVal Value As Decimal)
			If cTaxAmount <> Value Then
				cTaxAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PrintFeeName() As String
		Get
			PrintFeeName = strPrintFeeName
		End Get
		Set(ByVal Value As String)
			If strPrintFeeName <> Value Then
				strPrintFeeName = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeOverAmount() As Decimal
		Get
			FeeOverAmount = cFeeOverAmount
		End Get
		Set(ByVal Value As Decimal)
			If cFeeOverAmount <> Value Then
				cFeeOverAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' Setting FeeOverFlag does not touch FeeOverDate or FeeOverPsnNo. The same holds for the
	''' receive and check flags with their dates and person numbers: each field is set on its own.
	''' </summary>
	Public Property FeeOverFlag() As Int32
		Get
			FeeOverFlag = lFeeOverFlag
		End Get
		Set(ByVal Value As Int32)
			If lFeeOverFlag <> Value Then
				lFeeOverFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeOverDate() As DateTime
		Get
			FeeOverDate = dtFeeOverDate
		End Get
		Set(ByVal Value As DateTime)
			If dtFeeOverDate <> Value Then
				dtFeeOverDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeOverPsnNo() As String
		Get
			FeeOverPsnNo = strFeeOverPsnNo
		End Get
		Set(ByVal Value As String)
			If strFeeOverPsnNo <> Value Then
				strFeeOverPsnNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeRcvFlag() As Int32
		Get
			FeeRcvFlag = lFeeRcvFlag
		End Get
		Set(ByVal Value As Int32)
			If lFeeRcvFlag <> Value Then
				lFeeRcvFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeRcvDate() As DateTime
		Get
			FeeRcvDate = dtFeeRcvDate
		End Get
		Set(ByVal Value As DateTime)
			If dtFeeRcvDate <> Value Then
				dtFeeRcvDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeRcvPsnNo() As String
		Get
			FeeRcvPsnNo = strFeeRcvPsnNo
		End Get
		Set(ByVal Value As String)
			If strFeeRcvPsnNo <> Value Then
				strFeeRcvPsnNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeChkFlag() As Int32
		Get
			FeeChkFlag = lFeeChkFlag
		End Get
		Set(ByVal Value As Int32)
			If lFeeChkFlag <> Value Then
				lFeeChkFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeChkDate() As DateTime
		Get
			FeeChkDate = dtFeeChkDate
		End Get
		Set(ByVal Value As DateTime)
			If dtFeeChkDate <> Value Then
				dtFeeChkDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeChkPsnNo() As String
		Get
			FeeChkPsnNo = strFeeChkPsnNo
		End Get
		Set(ByVal Value As String)
			If strFeeChkPsnNo <> Value Then
				strFeeChkPsnNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeOverCode() As String
		Get
			FeeOverCode = strFeeOverCode
		End Get
		Set(ByVal Value As String)
			If strFeeOverCode <> Value Then
				strFeeOverCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeInvoCode() As String
		Get
			FeeInvoCode = strFeeInvoCode
		End Get
		Set(ByVal Value As String)
			If strFeeInvoCode <> Value Then
				strFeeInvoCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property UnitType() As Int32
		Get
			UnitType = lUnitType
		End Get
		Set(ByVal Value As Int32)
			If lUnitType <> Value Then
				lUnitType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InitCurrType() As Int32
		Get
			InitCurrType = lInitCurrType
		End Get
		Set(ByVal Value As Int32)
			If lInitCurrType <> Value Then
				lInitCurrType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InitAmount() As Decimal
		Get
			InitAmount = cInitAmount
		End Get
		Set(ByVal Value As Decimal)
			If cInitAmount <> Value Then
				cInitAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrderProcessID() As Int32
		Get
			OrderProcessID = lOrderProcessID
		End Get
		Set(ByVal Value As Int32)
			If lOrderProcessID <> Value Then
				lOrderProcessID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ConBillID() As Int32
		Get
			ConBillID = lConBillID
		End Get
		Set(ByVal Value As Int32)
			If lConBillID <> Value Then
				lConBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TruckBillID() As Int32
		Get
			TruckBillID = lTruckBillID
		End Get
		Set(ByVal Value As Int32)
			If lTruckBillID <> Value Then
				lTruckBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InMainID() As Int32
		Get
			InMainID = lInMainID
		End Get
		Set(ByVal Value As Int32)
			If lInMainID <> Value Then
				lInMainID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OutPreMainID() As Int32
		Get
			OutPreMainID = lOutPreMainID
		End Get
		Set(ByVal Value As Int32)
			If lOutPreMainID <> Value Then
				lOutPreMainID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OutMainID() As Int32
		Get
			OutMainID = lOutMainID
		End Get
		Set(ByVal Value As Int32)
			If lOutMainID <> Value Then
				lOutMainID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TrkCarBillID() As Int32
		Get
			TrkCarBillID = lTrkCarBillID
		End Get
		Set(ByVal Value As Int32)
			If lTrkCarBillID <> Value Then
				lTrkCarBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TrkCarDetailID() As Int32
		Get
			TrkCarDetailID = lTrkCarDetailID
		End Get
		Set(ByVal Value As Int32)
			If lTrkCarDetailID <> Value Then
				lTrkCarDetailID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OilCardNo() As String
		Get
			OilCardNo = strOilCardNo
		End Get
		Set(ByVal Value As String)
			If strOilCardNo <> Value Then
				strOilCardNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CarCode() As String
		Get
			CarCode = strCarCode
		End Get
		Set(ByVal Value As String)
			If strCarCode <> Value Then
				strCarCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeePayWay() As Int32
		Get
			FeePayWay = lFeePayWay
		End Get
		Set(ByVal Value As Int32)
			If lFeePayWay <> Value Then
				lFeePayWay = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' The print, invoice and settlement flags are plain integers here. Changing one affects no
	''' other field; it only marks the object Modified.
	''' </summary>
	Public Property PrintFlag() As Int32
		Get
			PrintFlag = lPrintFlag
		End Get
		Set(ByVal Value As Int32)
			If lPrintFlag <> Value Then
				lPrintFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InvoiceFlag() As Int32
		Get
			InvoiceFlag = lInvoiceFlag
		End Get
		Set(ByVal Value As Int32)
			If lInvoiceFlag <> Value Then
				lInvoiceFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OverMoneyFlag() As Int32
		Get
			OverMoneyFlag = lOverMoneyFlag
		End Get
		Set(ByVal Value As Int32)
			If lOverMoneyFlag <> Value Then
				lOverMoneyFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeObject() As String
		Get
			FeeObject = strFeeObject
		End Get
		Set(ByVal Value As String)
			If strFeeObject <> Value Then
				strFeeObject = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeMakingDate() As DateTime
		Get
			FeeMakingDate = dtFeeMakingDate
		End Get
		Set(ByVal Value As DateTime)
			If dtFeeMakingDate <> Value Then
				dtFeeMakingDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeMakingPersonNo() As String
		Get
			FeeMakingPersonNo = strFeeMakingPersonNo
		End Get
		Set(ByVal Value As String)
			If strFeeMakingPersonNo <> Value Then
				strFeeMakingPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CreditDebit() As Int32
		Get
			CreditDebit = lCreditDebit
		End Get
		Set(ByVal Value As Int32)
			If lCreditDebit <> Value Then
				lCreditDebit = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TaxRateType() As Int32
		Get
			TaxRateType = lTaxRateType
		End Get
		Set(ByVal Value As Int32)
			If lTaxRateType <> Value Then
				lTaxRateType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TaxSum() As Decimal
		Get
			TaxSum = cTaxSum
		End Get
		Set(ByVal Value As Decimal)
			If cTaxSum <> Value Then
				cTaxSum = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeferRate() As Decimal
		Get
			FeferRate = cFeferRate
		End Get
		Set(ByVal Value As Decimal)
			If cFeferRate <> Value Then
				cFeferRate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrderFeeNote() As String
		Get
			OrderFeeNote = strOrderFeeNote
		End Get
		Set(ByVal Value As String)
			If strOrderFeeNote <> Value Then
				strOrderFeeNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property AmountMoney() As Decimal
		Get
			AmountMoney = cAmountMoney
		End Get
		Set(ByVal Value As Decimal)
			If cAmountMoney <> Value Then
				cAmountMoney = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

		' With no argument the current key is reloaded. A new or cleared object has key -1, so
		' LoadFromDB() on it returns False without calling the database or touching any field.
		If lKey < 0 Then lKey = lOrderFeeID
		If lKey < 0 Then Return False

		' On success the status is set to Original, so the next SaveToDB issues no UPDATE until
		' a property is changed.
		If LoadDataFromDB(lKey) Then
			' LoadDataFromDB never sets the key, so it is stored here only after every column has
			' been read.
			lOrderFeeID = lKey
			lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Original
			Return True
		Else
			' Any failed load, whether no row was found or an error occurred, wipes every field
			' and the key and sets New, discarding unsaved edits. For example, LoadFromDB(99) with
			' no row 99 leaves OrderFeeID at -1.
			ClearData()
			Return False
		End If

	End Function

	Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

		' As in LoadFromDB, a missing argument means the current key, and -1 is refused.
		If lKey < 0 Then lKey = lOrderFeeID
		If lKey < 0 Then Return False

		' The object already holds an unchanged copy of this row, so no reload is done. The key
		' is cleared and the status flips to New, as on the load path.
		If (lKey = lOrderFeeID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Original) Then
			lOrderFeeID = -1
			lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New
			Return True
		ElseIf LoadFromDB(lKey) Then
			lOrderFeeID = -1
			lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New
			Return True
		Else
			Return False
		End If

	End Function

	Public Function SaveToDB() As Boolean

		Dim strSQL As String = String.Empty

		Try
			' Only New, Modified and Original are handled. Any other status, such as Null, which
			' ChangeObjStatus leaves unchanged, is reported as an error.
			Select Case (lObjStatus)
				Case SysConst.SysObjStatusConstants.SysObjStatus_New
					strSQL = GetInsertSQL()
					' The new key is taken from DB_GetInsertID's return. A value below 1 is
					' treated as a failed insert: the status stays New and that returned value
					' remains in lOrderFeeID.
					lOrderFeeID = G_objService.DB_GetInsertID(strSQL, False)
					If (lOrderFeeID < 1) Then
						strErrorMsg = "新增数据错误!"
						Return False
					End If
					lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Original
					Return True
				Case SysConst.SysObjStatusConstants.SysObjStatus_Modified
					' The UPDATE rewrites every column from the current fields, not only the
					' changed ones, and is keyed on lOrderFeeID.
					strSQL = GetUpdateSQL()
					If (G_objService.DB_ExecUpdateSQL(strSQL, False) = False) Then
						strErrorMsg = "更新数据错误!"
						Return False
					End If
					lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Original
					Return True
				Case SysConst.SysObjStatusConstants.SysObjStatus_Original
					' An unchanged object makes no database call and still reports success.
					Return True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					Return False
			End Select
		Catch objError As Exception
			' An exception while building or running the SQL leaves the status as it was, so the
			' next call attempts the same kind of statement again. Control then falls through to
			' the final Return False.
			strErrorMsg = objError.Message
		End Try

		Return False

	End Function

	Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean

		Dim strSQL As String = String.Empty

		If lKey < 0 Then lKey = lOrderFeeID
		' A negative key, which includes any new or cleared object called without an argument, is
		' refused before any database call.
		If lKey < 0 Then
			strErrorMsg = "请输入删除编号!"
			Return False
		End If

		' The row must exist before the delete runs. It is loaded into a second object, so this
		' object's data fields stay as they are.
		Dim objChk As New SvcOrderFee
		objChk.SetService(G_objService)
		' A missing row, or an error caught inside the checker's LoadDataFromDB, refuses the
		' delete with this same message. The checker's own ErrorMessage is not passed on.
		If objChk.LoadFromDB(lKey) = False Then
			strErrorMsg = "LoadDataFromDB错误!"
			Return False
		End If

		' The key is concatenated as an Int32, so key 42 gives exactly "Delete From SvcOrderFee
		' Where OrderFeeID= 42".
		strSQL = "Delete From SvcOrderFee Where OrderFeeID= " & lKey
		Try
			If (G_objService.DB_ExecUpdateSQL(strSQL, False) = False) Then
				strErrorMsg = "删除数据错误!"
				Return False
			End If
			' ClearData also sets New, so after deleting its own row the object behaves like a
			' freshly constructed one.
			If lKey = lOrderFeeID Then
				lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New
				Call ClearData()
			End If
			' Deleting a different key leaves this object's fields, key and status as they were.
			Return True
		Catch objError As Exception
			strErrorMsg = objError.Message
		End Try

		Return False

	End Function

	Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean

		Dim objTable As DataTable

		Try
			' Columns are read by name from a Select *, so their order in the table does not
			' matter. A column missing from the result throws and is caught below.
			objTable = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderFee Where OrderFeeID= " & lKey, False)
			If (objTable Is Nothing) Then Return False
			' A null table and an empty table both count as not found. No field has been touched
			' yet at this point.
			If (objTable.Rows.Count = 0) Then Return False
			' Only the first row is read. Fields are assigned directly rather than through the
			' properties, so ChangeObjStatus never runs during a load. Each field type uses one
			' converter on the service: SB_MyVal for integers and decimals, SB_MyTrim for strings
			' and DB_MyDate for dates. A new column should follow the converter used for its field
			' type.
			lAccountID = G_objService.SB_MyVal(objTable.Rows(0)("AccountID"))
			lOrderBillID = G_objService.SB_MyVal(objTable.Rows(0)("OrderBillID"))
			lHBillID = G_objService.SB_MyVal(objTable.Rows(0)("HBillID"))
			strFeeObjectNo = G_objService.SB_MyTrim(objTable.Rows(0)("FeeObjectNo"))
			strFeeTypeNo = G_objService.SB_MyTrim(objTable.Rows(0)("FeeTypeNo"))
			cUnit = G_objService.SB_MyVal(objTable.Rows(0)("Unit"))
			cUnitPrice = G_objService.SB_MyVal(objTable.Rows(0)("UnitPrice"))
			cFeeAmount = G_objService.SB_MyVal(objTable.Rows(0)("FeeAmount"))
			cNoTaxFeeAmount = G_objService.SB_MyVal(objTable.Rows(0)("NoTaxFeeAmount"))
			lCreditDebitType = G_objService.SB_MyVal(objTable.Rows(0)("CreditDebitType"))
			lCurrencyType = G_objService.SB_MyVal(objTable.Rows(0)("CurrencyType"))
			lAccountType = G_objService.SB_MyVal(objTable.Rows(0)("AccountType"))
			strFeeNote = G_objService.SB_MyTrim(objTable.Rows(0)("FeeNote"))
			lFeePayType = G_objService.SB_MyVal(objTable.Rows(0)("FeePayType"))
			cPrintAmount = G_objService.SB_MyVal(objTable.Rows(0)("PrintAmount"))
			dtMakingDate = G_objService.DB_MyDate(objTable.Rows(0)("MakingDate"))
			strMakingPersonNo = G_objService.SB_MyTrim(objTable.Rows(0)("MakingPersonNo"))
			dtLatestDate = G_objService.DB_MyDate(objTable.Rows(0)("LatestDate"))
			strLatestPersonNo = G_objService.SB_MyTrim(objTable.Rows(0)("LatestPersonNo"))
			cExchangeRate = G_objService.SB_MyVal(objTable.Rows(0)("ExchangeRate"))
			strClassNo = G_objService.SB_MyTrim(objTable.Rows(0)("ClassNo"))
			strDepartmentNo = G_objService.SB_MyTrim(objTable.Rows(0)("DepartmentNo"))
			lVoucherID = G_objService.SB_MyVal(objTable.Rows(0)("VoucherID"))
			lDistributeType = G_objService.SB_MyVal(objTable.Rows(0)("DistributeType"))
			lInvoiceID = G_objService.SB_MyVal(objTable.Rows(0)("InvoiceID"))
			lOut1ID = G_objService.SB_MyVal(objTable.Rows(0)("Out1ID"))
			lOut2ID = G_objService.SB_MyVal(objTable.Rows(0)("Out2ID"))
			lOut3ID = G_objService.SB_MyVal(objTable.Rows(0)("Out3ID"))
			lOut4ID = G_objService.SB_MyVal(objTable.Rows(0)("Out4ID"))
			lOut5ID = G_objService.SB_MyVal(objTable.Rows(0)("Out5ID"))
			lFinInterfaceID = G_objService.SB_MyVal(objTable.Rows(0)("FinInterfaceID"))
			cTaxAmount = G_objService.SB_MyVal(objTable.Rows(0)("TaxAmount"))
			strPrintFeeName = G_objService.SB_MyTrim(objTable.Rows(0)("PrintFeeName"))
			cFeeOverAmount = G_objService.SB_MyVal(objTable.Rows(0)("FeeOverAmount"))
			lFeeOverFlag = G_objService.SB_MyVal(objTable.Rows(0)("FeeOverFlag"))
			dtFeeOverDate = G_objService.DB_MyDate(objTable.Rows(0)("FeeOverDate"))
			strFeeOverPsnNo = G_objService.SB_MyTrim(objTable.Rows(0)("FeeOverPsnNo"))
			lFeeRcvFlag = G_objService.SB_MyVal(objTable.Rows(0)("FeeRcvFlag"))
			dtFeeRcvDate = G_objService.DB_MyDate(objTable.Rows(0)("FeeRcvDate"))
			strFeeRcvPsnNo = G_objService.SB_MyTrim(objTable.Rows(0)("FeeRcvPsnNo"))
			lFeeChkFlag = G_objService.SB_MyVal(objTable.Rows(0)("FeeChkFlag"))
			dtFeeChkDate = G_objService.DB_MyDate(objTable.Rows(0)("FeeChkDate"))
			strFeeChkPsnNo = G_objService.SB_MyTrim(objTable.Rows(0)("FeeChkPsnNo"))
			strFeeOverCode = G_objService.SB_MyTrim(objTable.Rows(0)("FeeOverCode"))
			strFeeInvoCode = G_objService.SB_MyTrim(objTable.Rows(0)("FeeInvoCode"))
			lUnitType = G_objService.SB_MyVal(objTable.Rows(0)("UnitType"))
			lInitCurrType = G_objService.SB_MyVal(objTable.Rows(0)("InitCurrType"))
			cInitAmount = G_objService.SB_MyVal(objTable.Rows(0)("InitAmount"))
			lOrderProcessID = G_objService.SB_MyVal(objTable.Rows(0)("OrderProcessID"))
			lConBillID = G_objService.SB_MyVal(objTable.Rows(0)("ConBillID"))
			lTruckBillID = G_objService.SB_MyVal(objTable.Rows(0)("TruckBillID"))
			lInMainID = G_objService.SB_MyVal(objTable.Rows(0)("InMainID"))
			lOutPreMainID = G_objService.SB_MyVal(objTable.Rows(0)("OutPreMainID"))
			lOutMainID = G_objService.SB_MyVal(objTable.Rows(0)("OutMainID"))
			lTrkCarBillID = G_objService.SB_MyVal(objTable.Rows(0)("TrkCarBillID"))
			lTrkCarDetailID = G_objService.SB_MyVal(objTable.Rows(0)("TrkCarDetailID"))
			strOilCardNo = G_objService.SB_MyTrim(objTable.Rows(0)("OilCardNo"))
			strCarCode = G_objService.SB_MyTrim(objTable.Rows(0)("CarCode"))
			lFeePayWay = G_objService.SB_MyVal(objTable.Rows(0)("FeePayWay"))
			lPrintFlag = G_objService.SB_MyVal(objTable.Rows(0)("PrintFlag"))
			lInvoiceFlag = G_objService.SB_MyVal(objTable.Rows(0)("InvoiceFlag"))
			lOverMoneyFlag = G_objService.SB_MyVal(objTable.Rows(0)("OverMoneyFlag"))
			strFeeObject = G_objService.SB_MyTrim(objTable.Rows(0)("FeeObject"))
			dtFeeMakingDate = G_objService.DB_MyDate(objTable.Rows(0)("FeeMakingDate"))
			strFeeMakingPersonNo = G_objService.SB_MyTrim(objTable.Rows(0)("FeeMakingPersonNo"))
			lCreditDebit = G_objService.SB_MyVal(objTable.Rows(0)("CreditDebit"))
			lTaxRateType = G_objService.SB_MyVal(objTable.Rows(0)("TaxRateType"))
			cTaxSum = G_objService.SB_MyVal(objTable.Rows(0)("TaxSum"))
			cFeferRate = G_objService.SB_MyVal(objTable.Rows(0)("FeferRate"))
			strOrderFeeNote = G_objService.SB_MyTrim(objTable.Rows(0)("OrderFeeNote"))
			cAmountMoney = G_objService.SB_MyVal(objTable.Rows(0)("AmountMoney"))
			Return True
		Catch objError As Exception
			' Errors go to the service's debug writer, not to strErrorMsg. If a failure happens
			' partway through, earlier fields already hold the new row's values until LoadFromDB
			' clears them.
			G_objService.Sys_WriteDebug("SvcOrderFee.LoadDataFromDB", objError.Message)
		End Try

		Return False

	End Function

	Public Function GetUpdateSQL() As String

		Dim strSQL As String

		' Every column except OrderFeeID is written, in the same order as GetInsertSQL. Numbers
		' are concatenated unquoted, strings pass through SB_FormatSQLString inside single quotes,
		' and dates are quoted in the yyyy-MM-dd HH:mm:ss pattern.
		strSQL = "Update SvcOrderFee Set "
		strSQL = strSQL & "AccountID =" & lAccountID & ","
		strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
		strSQL = strSQL & "HBillID =" & lHBillID & ","
		strSQL = strSQL & "FeeObjectNo ='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
		strSQL = strSQL & "FeeTypeNo ='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
		strSQL = strSQL & "Unit =" & cUnit & ","
		strSQL = strSQL & "UnitPrice =" & cUnitPrice & ","
		strSQL = strSQL & "FeeAmount =" & cFeeAmount & ","
		strSQL = strSQL & "NoTaxFeeAmount =" & cNoTaxFeeAmount & ","
		strSQL = strSQL & "CreditDebitType =" & lCreditDebitType & ","
		strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
		strSQL = strSQL & "AccountType =" & lAccountType & ","
		strSQL = strSQL & "FeeNote ='" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
		strSQL = strSQL & "FeePayType =" & lFeePayType & ","
		strSQL = strSQL & "PrintAmount =" & cPrintAmount & ","
		' HH is the 24-hour clock, so a time of 3:15:09 in the afternoon is written as 15:15:09,
		' and the seconds are kept.
		strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		strSQL = strSQL & "ExchangeRate =" & cExchangeRate & ","
		strSQL = strSQL & "ClassNo ='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
		strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "VoucherID =" & lVoucherID & ","
		strSQL = strSQL & "DistributeType =" & lDistributeType & ","
		strSQL = strSQL & "InvoiceID =" & lInvoiceID & ","
		strSQL = strSQL & "Out1ID =" & lOut1ID & ","
		strSQL = strSQL & "Out2ID =" & lOut2ID & ","
		strSQL = strSQL & "Out3ID =" & lOut3ID & ","
		strSQL = strSQL & "Out4ID =" & lOut4ID & ","
		strSQL = strSQL & "Out5ID =" & lOut5ID & ","
		strSQL = strSQL & "FinInterfaceID =" & lFinInterfaceID & ","
		strSQL = strSQL & "TaxAmount =" & cTaxAmount & ","
		strSQL = strSQL & "PrintFeeName ='" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
		strSQL = strSQL & "FeeOverAmount =" & cFeeOverAmount & ","
		strSQL = strSQL & "FeeOverFlag =" & lFeeOverFlag & ","
		strSQL = strSQL & "FeeOverDate ='" & Format(dtFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "FeeOverPsnNo ='" & G_objService.SB_FormatSQLString(strFeeOverPsnNo) & "',"
		strSQL = strSQL & "FeeRcvFlag =" & lFeeRcvFlag & ","
		strSQL = strSQL & "FeeRcvDate ='" & Format(dtFeeRcvDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "FeeRcvPsnNo ='" & G_objService.SB_FormatSQLString(strFeeRcvPsnNo) & "',"
		strSQL = strSQL & "FeeChkFlag =" & lFeeChkFlag & ","
		strSQL = strSQL & "FeeChkDate ='" & Format(dtFeeChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "FeeChkPsnNo ='" & G_objService.SB_FormatSQLString(strFeeChkPsnNo) & "',"
		strSQL = strSQL & "FeeOverCode ='" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"
		strSQL = strSQL & "FeeInvoCode ='" & G_objService.SB_FormatSQLString(strFeeInvoCode) & "',"
		strSQL = strSQL & "UnitType =" & lUnitType & ","
		strSQL = strSQL & "InitCurrType =" & lInitCurrType & ","
		strSQL = strSQL & "InitAmount =" & cInitAmount & ","
		strSQL = strSQL & "OrderProcessID =" & lOrderProcessID & ","
		strSQL = strSQL & "ConBillID =" & lConBillID & ","
		strSQL = strSQL & "TruckBillID =" & lTruckBillID & ","
		strSQL = strSQL & "InMainID =" & lInMainID & ","
		strSQL = strSQL & "OutPreMainID =" & lOutPreMainID & ","
		strSQL = strSQL & "OutMainID =" & lOutMainID & ","
		strSQL = strSQL & "TrkCarBillID =" & lTrkCarBillID & ","
		strSQL = strSQL & "TrkCarDetailID =" & lTrkCarDetailID & ","
		strSQL = strSQL & "OilCardNo ='" & G_objService.SB_FormatSQLString(strOilCardNo) & "',"
		strSQL = strSQL & "CarCode ='" & G_objService.SB_FormatSQLString(strCarCode) & "',"
		strSQL = strSQL & "FeePayWay =" & lFeePayWay & ","
		strSQL = strSQL & "PrintFlag =" & lPrintFlag & ","
		strSQL = strSQL & "InvoiceFlag =" & lInvoiceFlag & ","
		strSQL = strSQL & "OverMoneyFlag =" & lOverMoneyFlag & ","
		strSQL = strSQL & "FeeObject ='" & G_objService.SB_FormatSQLString(strFeeObject) & "',"
		strSQL = strSQL & "FeeMakingDate ='" & Format(dtFeeMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "FeeMakingPersonNo ='" & G_objService.SB_FormatSQLString(strFeeMakingPersonNo) & "',"
		strSQL = strSQL & "CreditDebit =" & lCreditDebit & ","
		strSQL = strSQL & "TaxRateType =" & lTaxRateType & ","
		strSQL = strSQL & "TaxSum =" & cTaxSum & ","
		strSQL = strSQL & "FeferRate =" & cFeferRate & ","
		strSQL = strSQL & "OrderFeeNote ='" & G_objService.SB_FormatSQLString(strOrderFeeNote) & "',"
		' The last assignment has no trailing comma, so the WHERE clause follows directly. With
		' AmountMoney 0 and key 57, the statement ends "AmountMoney =0 Where OrderFeeID =57".
		' Adding a column after it means moving the comma.
		strSQL = strSQL & "AmountMoney =" & cAmountMoney & ""
		' ChangeObjStatus reaches Modified only from Original, which a load or save sets together
		' with a real key. Forcing Modified through ObjStatus on a new object would aim this WHERE
		' clause at key -1.
		strSQL = strSQL & " Where OrderFeeID =" & lOrderFeeID

		Return strSQL

	End Function

	Public Function GetInsertSQL() As String

		Dim strSQL As String

		' OrderFeeID is left out, and SaveToDB takes the new key from DB_GetInsertID. The names
		' and Values lists are positional: the nth name pairs with the nth value. A new column
		' must go at the same position in both lists, and also into GetUpdateSQL, LoadDataFromDB
		' and ClearData.
		strSQL = "Insert Into SvcOrderFee ("
		strSQL = strSQL & "AccountID,"
		strSQL = strSQL & "OrderBillID,"
		strSQL = strSQL & "HBillID,"
		strSQL = strSQL & "FeeObjectNo,"
		strSQL = strSQL & "FeeTypeNo,"
		strSQL = strSQL & "Unit,"
		strSQL = strSQL & "UnitPrice,"
		strSQL = strSQL & "FeeAmount,"
		strSQL = strSQL & "NoTaxFeeAmount,"
		strSQL = strSQL & "CreditDebitType,"
		strSQL = strSQL & "CurrencyType,"
		strSQL = strSQL & "AccountType,"
		strSQL = strSQL & "FeeNote,"
		strSQL = strSQL & "FeePayType,"
		strSQL = strSQL & "PrintAmount,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "LatestDate,"
		strSQL = strSQL & "LatestPersonNo,"
		strSQL = strSQL & "ExchangeRate,"
		strSQL = strSQL & "ClassNo,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "VoucherID,"
		strSQL = strSQL & "DistributeType,"
		strSQL = strSQL & "InvoiceID,"
		strSQL = strSQL & "Out1ID,"
		strSQL = strSQL & "Out2ID,"
		strSQL = strSQL & "Out3ID,"
		strSQL = strSQL & "Out4ID,"
		strSQL = strSQL & "Out5ID,"
		strSQL = strSQL & "FinInterfaceID,"
		strSQL = strSQL & "TaxAmount,"
		strSQL = strSQL & "PrintFeeName,"
		strSQL = strSQL & "FeeOverAmount,"
		strSQL = strSQL & "FeeOverFlag,"
		strSQL = strSQL & "FeeOverDate,"
		strSQL = strSQL & "FeeOverPsnNo,"
		strSQL = strSQL & "FeeRcvFlag,"
		strSQL = strSQL & "FeeRcvDate,"
		strSQL = strSQL & "FeeRcvPsnNo,"
		strSQL = strSQL & "FeeChkFlag,"
		strSQL = strSQL & "FeeChkDate,"
		strSQL = strSQL & "FeeChkPsnNo,"
		strSQL = strSQL & "FeeOverCode,"
		strSQL = strSQL & "FeeInvoCode,"
		strSQL = strSQL & "UnitType,"
		strSQL = strSQL & "InitCurrType,"
		strSQL = strSQL & "InitAmount,"
		strSQL = strSQL & "OrderProcessID,"
		strSQL = strSQL & "ConBillID,"
		strSQL = strSQL & "TruckBillID,"
		strSQL = strSQL & "InMainID,"
		strSQL = strSQL & "OutPreMainID,"
		strSQL = strSQL & "OutMainID,"
		strSQL = strSQL & "TrkCarBillID,"
		strSQL = strSQL & "TrkCarDetailID,"
		strSQL = strSQL & "OilCardNo,"
		strSQL = strSQL & "CarCode,"
		strSQL = strSQL & "FeePayWay,"
		strSQL = strSQL & "PrintFlag,"
		strSQL = strSQL & "InvoiceFlag,"
		strSQL = strSQL & "OverMoneyFlag,"
		strSQL = strSQL & "FeeObject,"
		strSQL = strSQL & "FeeMakingDate,"
		strSQL = strSQL & "FeeMakingPersonNo,"
		strSQL = strSQL & "CreditDebit,"
		strSQL = strSQL & "TaxRateType,"
		strSQL = strSQL & "TaxSum,"
		strSQL = strSQL & "FeferRate,"
		strSQL = strSQL & "OrderFeeNote,"
		strSQL = strSQL & "AmountMoney"
		' Each value below follows the same quoting rules as GetUpdateSQL, one per name above and
		' in the same order.
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lAccountID & ","
		strSQL = strSQL & lOrderBillID & ","
		strSQL = strSQL & lHBillID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
		strSQL = strSQL & cUnit & ","
		strSQL = strSQL & cUnitPrice & ","
		strSQL = strSQL & cFeeAmount & ","
		strSQL = strSQL & cNoTaxFeeAmount & ","
		strSQL = strSQL & lCreditDebitType & ","
		strSQL = strSQL & lCurrencyType & ","
		strSQL = strSQL & lAccountType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
		strSQL = strSQL & lFeePayType & ","
		strSQL = strSQL & cPrintAmount & ","
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		strSQL = strSQL & cExchangeRate & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & lVoucherID & ","
		strSQL = strSQL & lDistributeType & ","
		strSQL = strSQL & lInvoiceID & ","
		strSQL = strSQL & lOut1ID & ","
		strSQL = strSQL & lOut2ID & ","
		strSQL = strSQL & lOut3ID & ","
		strSQL = strSQL & lOut4ID & ","
		strSQL = strSQL & lOut5ID & ","
		strSQL = strSQL & lFinInterfaceID & ","
		strSQL = strSQL & cTaxAmount & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
		strSQL = strSQL & cFeeOverAmount & ","
		strSQL = strSQL & lFeeOverFlag & ","
		strSQL = strSQL & "'" & Format(dtFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeOverPsnNo) & "',"
		strSQL = strSQL & lFeeRcvFlag & ","
		strSQL = strSQL & "'" & Format(dtFeeRcvDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeRcvPsnNo) & "',"
		strSQL = strSQL & lFeeChkFlag & ","
		strSQL = strSQL & "'" & Format(dtFeeChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeChkPsnNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeInvoCode) & "',"
		strSQL = strSQL & lUnitType & ","
		strSQL = strSQL & lInitCurrType & ","
		strSQL = strSQL & cInitAmount & ","
		strSQL = strSQL & lOrderProcessID & ","
		strSQL = strSQL & lConBillID & ","
		strSQL = strSQL & lTruckBillID & ","
		strSQL = strSQL & lInMainID & ","
		strSQL = strSQL & lOutPreMainID & ","
		strSQL = strSQL & lOutMainID & ","
		strSQL = strSQL & lTrkCarBillID & ","
		strSQL = strSQL & lTrkCarDetailID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOilCardNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarCode) & "',"
		strSQL = strSQL & lFeePayWay & ","
		strSQL = strSQL & lPrintFlag & ","
		strSQL = strSQL & lInvoiceFlag & ","
		strSQL = strSQL & lOverMoneyFlag & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeObject) & "',"
		strSQL = strSQL & "'" & Format(dtFeeMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeMakingPersonNo) & "',"
		strSQL = strSQL & lCreditDebit & ","
		strSQL = strSQL & lTaxRateType & ","
		strSQL = strSQL & cTaxSum & ","
		strSQL = strSQL & cFeferRate & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderFeeNote) & "',"
		' The last value has no trailing comma, so the closing parenthesis follows it directly.
		strSQL = strSQL & cAmountMoney & ""
		strSQL = strSQL & ")"

		Return strSQL

	End Function

	'清空数据成员，准备载入新数据
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

		' The status becomes New and the key -1, so the cleared object refers to no row and the
		' next SaveToDB inserts.
		lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New

		lOrderFeeID = -1

		' Reference IDs take -1, while codes, types, flags and amounts take 0, and strings become
		' empty. These are the values an insert writes for any field the caller never sets.
		lAccountID = -1
		lOrderBillID = -1
		lHBillID = -1
		strFeeObjectNo = ""
		strFeeTypeNo = ""
		cUnit = 0
		cUnitPrice = 0
		cFeeAmount = 0
		cNoTaxFeeAmount = 0
		lCreditDebitType = 0
		lCurrencyType = 0
		lAccountType = 0
		strFeeNote = ""
		lFeePayType = 0
		cPrintAmount = 0
		' Each date field is assigned from the same string literal, which VB converts to DateTime
		' implicitly. That fixed value is saved as-is unless the field is set.
		dtMakingDate = "1900-01-01"
		strMakingPersonNo = ""
		dtLatestDate = "1900-01-01"
		strLatestPersonNo = ""
		cExchangeRate = 0
		strClassNo = ""
		strDepartmentNo = ""
		lVoucherID = -1
		lDistributeType = 0
		lInvoiceID = -1
		lOut1ID = -1
		lOut2ID = -1
		lOut3ID = -1
		lOut4ID = -1
		lOut5ID = -1
		lFinInterfaceID = -1
		cTaxAmount = 0
		strPrintFeeName = ""
		cFeeOverAmount = 0
		lFeeOverFlag = 0
		dtFeeOverDate = "1900-01-01"
		strFeeOverPsnNo = ""
		lFeeRcvFlag = 0
		dtFeeRcvDate = "1900-01-01"
		strFeeRcvPsnNo = ""
		lFeeChkFlag = 0
		dtFeeChkDate = "1900-01-01"
		strFeeChkPsnNo = ""
		strFeeOverCode = ""
		strFeeInvoCode = ""
		lUnitType = 0
		lInitCurrType = 0
		cInitAmount = 0
		lOrderProcessID = -1
		lConBillID = -1
		lTruckBillID = -1
		lInMainID = -1
		lOutPreMainID = -1
		lOutMainID = -1
		lTrkCarBillID = -1
		lTrkCarDetailID = -1
		strOilCardNo = ""
		strCarCode = ""
		lFeePayWay = 0
		lPrintFlag = 0
		lInvoiceFlag = 0
		lOverMoneyFlag = 0
		strFeeObject = ""
		dtFeeMakingDate = "1900-01-01"
		strFeeMakingPersonNo = ""
		lCreditDebit = 0
		lTaxRateType = 0
		cTaxSum = 0
		cFeferRate = 0
		strOrderFeeNote = ""
		cAmountMoney = 0

	End Sub

	''' <summary>
	''' A new object gets exactly ClearData's values; nothing here differs from a plain clear.
	''' </summary>
	Private Sub SetDefaultNew()

		'新增时为数据成员提供一组缺省数值
		ClearData()

	End Sub

	Private Sub ChangeObjStatus()

		' New stays New, so edits before the first save still insert, and Modified stays Modified.
		' Only Original moves to Modified. Null is left as it is, so SaveToDB keeps refusing it.
		' For example, after LoadFromDB sets Original, giving FeeNote a new text makes the object
		' Modified, and SaveToDB then issues an UPDATE and sets Original again.
		Select Case (lObjStatus)
			Case SysConst.SysObjStatusConstants.SysObjStatus_New
			Case SysConst.SysObjStatusConstants.SysObjStatus_Modified
			Case SysConst.SysObjStatusConstants.SysObjStatus_Original
				lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Modified
			Case SysConst.SysObjStatusConstants.SysObjStatus_Null
		End Select

	End Sub

End Class
