' Holds one row of the MTVehicle table as typed fields and moves it to and from the database
' through the shared service object G_objService, which SetService stores only when that service
' reports a live connection. The field lObjStatus drives persistence: ClearData sets GeneralOK, a
' successful LoadFromDB sets LoadFromDBOK, and a property setter that changes a value moves
' LoadFromDBOK to ModifyOK through ChangeObjStatus. SaveToDB reads that status to pick an INSERT
' from GetInsertSQL, an UPDATE from GetUpdateSQL, or no write, then sets LoadFromDBOK after a
' successful write. CopyFromDB loads a row but leaves the status at GeneralOK so the next save
' inserts, and Delete removes a row by key and then clears the object. Most failures surface as a
' False return plus text in ErrorMessage.
Option Strict Off
Option Explicit On 

''' <summary>
''' Each instance maps to one MTVehicle row keyed by VehicleNo. LoadDataFromDB, GetUpdateSQL,
''' GetInsertSQL and ClearData each list the columns by hand, so adding a column means editing all
''' four, plus a new field and property, and keeping the names identical to the table's.
''' </summary>
Public Class MTVehicle
	Inherits CalvoBex.SysBaseCargo

	' ==============================================
	' 类名：MTVehicle
	' 功能：设备信息 设备信息单头类
	' ==============================================

       Public Sub New()
           MyBase.New()
           ' Fills every field with an empty string, zero or the 1900-01-01 sentinel and sets
           ' GeneralOK. Without this the string fields would start as Nothing, and calls such as
           ' strVehicleNo.Length in SaveToDB or strClassNo.Length before an insert would raise.
           Call SetDefaultNew()
       End Sub

	''' <summary>
	''' Stores the service only when it reports a connection. On False nothing is replaced, so any
	''' service stored earlier stays in use by every database method of the class. The parameter is
	''' ByRef but the method never reassigns it.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function 

	''' <summary>
	''' Persistence state read by SaveToDB: GeneralOK leads to an insert, ModifyOK to an update,
	''' LoadFromDBOK to no write, and any other value makes SaveToDB fail with a status error.
	''' </summary>
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '状态标记

	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' Assigning through this property skips ChangeObjStatus, so a caller can force a state
			' directly. For example, setting ModifyOK makes the next SaveToDB issue an UPDATE even
			' though no field changed.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property

	''' <summary>
	''' Failure text shown through ErrorMessage. Some paths assign a new message and others append
	''' to it with +=, so text left by an earlier failure can still be present after a later
	''' appending call.
	''' </summary>
	Private strErrorMsg As String '错误信息

	Public ReadOnly Property ErrorMessage() As String
		Get
			Return strErrorMsg
		End Get
	End Property

	' 编号
	Private strVehicleNo As String

	Public Property VehicleNo() As String
		Get
			Return strVehicleNo
		End Get
		Set(ByVal Value As String)
			' Unlike the other setters, this one does not call ChangeObjStatus. The key is what
			' GetUpdateSQL puts in its WHERE clause and what CheckKeyExist tests, so changing it
			' on a loaded object retargets the next update rather than renaming the row.
			strVehicleNo = Value
		End Set
	End Property

	' 中文名称
	Private strVehicleNameC As String

	Public Property VehicleNameC() As String
		Get
			Return strVehicleNameC
		End Get
		Set(ByVal Value As String)
			' Every setter below follows this pattern: compare, store, then ChangeObjStatus, so
			' writing an equal value leaves the status alone. Example: after a load, setting
			' VehicleNameC to the same text keeps LoadFromDBOK and SaveToDB returns True without
			' running SQL. Under VB string comparison Nothing and "" count as equal here.
			If strVehicleNameC <> Value Then
				strVehicleNameC = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 英文名称
	Private strVehicleNameE As String

	Public Property VehicleNameE() As String
		Get
			Return strVehicleNameE
		End Get
		Set(ByVal Value As String)
			If strVehicleNameE <> Value Then
				strVehicleNameE = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 记忆码
	Private strRemberCode As String

	Public Property RemberCode() As String
		Get
			Return strRemberCode
		End Get
		Set(ByVal Value As String)
			If strRemberCode <> Value Then
				strRemberCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 生效标记
	Private lValidFlag As Integer

	''' <summary>
	''' Integer code fields such as this one are written unquoted into both SQL builders. A value of
	''' 1 becomes ValidFlag=1 in the UPDATE and a bare 1 in the INSERT value list.
	''' </summary>
	Public Property ValidFlag() As Integer
		Get
			Return lValidFlag
		End Get
		Set(ByVal Value As Integer)
			If lValidFlag <> Value Then
				lValidFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 废除标记
	Private lDeleteFlag As Integer

	Public Property DeleteFlag() As Integer
		Get
			Return lDeleteFlag
		End Get
		Set(ByVal Value As Integer)
			If lDeleteFlag <> Value Then
				lDeleteFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 备注
	Private strNote As String

	Public Property Note() As String
		Get
			Return strNote
		End Get
		Set(ByVal Value As String)
			If strNote <> Value Then
				strNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'层次
	Private lSubLevel As Integer

	''' <summary>
	''' Stored and saved as a plain integer. No relation to FatherNo is enforced by this class; both
	''' are only copied to and from their columns.
	''' </summary>
	Public Property SubLevel() As Integer
		Get
			Return lSubLevel
		End Get
		Set(ByVal Value As Integer)
			If lSubLevel <> Value Then
				lSubLevel = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 隶属机构
	Private strFatherNo As String

	Public Property FatherNo() As String
		Get
			Return strFatherNo
		End Get
		Set(ByVal Value As String)
			If strFatherNo <> Value Then
				strFatherNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 标准编码
	Private strStandarCode As String

	Public Property StandarCode() As String
		Get
			Return strStandarCode
		End Get
		Set(ByVal Value As String)
			If strStandarCode <> Value Then
				strStandarCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 所属车间
	Private strDepartmentNo As String

	Public Property DepartmentNo() As String
		Get
			Return strDepartmentNo
		End Get
		Set(ByVal Value As String)
			If strDepartmentNo <> Value Then
				strDepartmentNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 牌照编码
	Private strLicenseCode As String

	Public Property LicenseCode() As String
		Get
			Return strLicenseCode
		End Get
		Set(ByVal Value As String)
			If strLicenseCode <> Value Then
				strLicenseCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 购入时间
	Private dtBuyDate As Date

	''' <summary>
	''' Date fields hold 1900-01-01 after ClearData. The SQL builders write that value as
	''' '1900-01-01 00:00:00', so an unset date reaches the table as that sentinel rather than as
	''' NULL.
	''' </summary>
	Public Property BuyDate() As Date
		Get
			Return dtBuyDate
		End Get
		Set(ByVal Value As Date)
			If dtBuyDate <> Value Then
				dtBuyDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 状态
	Private lStatusVehicle As Integer

	Public Property StatusVehicle() As Integer
		Get
			Return lStatusVehicle
		End Get
		Set(ByVal Value As Integer)
			If lStatusVehicle <> Value Then
				lStatusVehicle = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 生产厂家
	Private strMakeCompany As String

	Public Property MakeCompany() As String
		Get
			Return strMakeCompany
		End Get
		Set(ByVal Value As String)
			If strMakeCompany <> Value Then
				strMakeCompany = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 型号名称
	Private strModelName As String

	Public Property ModelName() As String
		Get
			Return strModelName
		End Get
		Set(ByVal Value As String)
			If strModelName <> Value Then
				strModelName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 车辆类型
	Private lVehicleType As Integer

	Public Property VehicleType() As Integer
		Get
			Return lVehicleType
		End Get
		Set(ByVal Value As Integer)
			If lVehicleType <> Value Then
				lVehicleType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 底盘编号
	Private strUnderCode As String

	Public Property UnderCode() As String
		Get
			Return strUnderCode
		End Get
		Set(ByVal Value As String)
			If strUnderCode <> Value Then
				strUnderCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 发动机编号
	Private strEngineCode As String

	Public Property EngineCode() As String
		Get
			Return strEngineCode
		End Get
		Set(ByVal Value As String)
			If strEngineCode <> Value Then
				strEngineCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 驱动方式
	Private strDriveName As String

	Public Property DriveName() As String
		Get
			Return strDriveName
		End Get
		Set(ByVal Value As String)
			If strDriveName <> Value Then
				strDriveName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 燃料
	Private lFuelType As Integer

	Public Property FuelType() As Integer
		Get
			Return lFuelType
		End Get
		Set(ByVal Value As Integer)
			If lFuelType <> Value Then
				lFuelType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 方向盘置
	Private strRedirectorPos As String

	Public Property RedirectorPos() As String
		Get
			Return strRedirectorPos
		End Get
		Set(ByVal Value As String)
			If strRedirectorPos <> Value Then
				strRedirectorPos = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 总价
	Private cTotalPrice As Decimal

	''' <summary>
	''' Decimal fields are concatenated bare into the SQL text. LoadDataFromDB fills them from
	''' SB_MyVal through an implicit conversion that Option Strict Off permits.
	''' </summary>
	Public Property TotalPrice() As Decimal
		Get
			Return cTotalPrice
		End Get
		Set(ByVal Value As Decimal)
			If cTotalPrice <> Value Then
				cTotalPrice = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 颜色
	Private lColorType As Integer

	Public Property ColorType() As Integer
		Get
			Return lColorType
		End Get
		Set(ByVal Value As Integer)
			If lColorType <> Value Then
				lColorType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 总重
	Private cTotalKgs As Decimal

	Public Property TotalKgs() As Decimal
		Get
			Return cTotalKgs
		End Get
		Set(ByVal Value As Decimal)
			If cTotalKgs <> Value Then
				cTotalKgs = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 最大载重量
	Private cMaxLoadWt As Decimal

	Public Property MaxLoadWt() As Decimal
		Get
			Return cMaxLoadWt
		End Get
		Set(ByVal Value As Decimal)
			If cMaxLoadWt <> Value Then
				cMaxLoadWt = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 空车重量
	Private cEmptyWt As Decimal

	Public Property EmptyWt() As Decimal
		Get
			Return cEmptyWt
		End Get
		Set(ByVal Value As Decimal)
			If cEmptyWt <> Value Then
				cEmptyWt = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 车体长
	Private cVehiLength As Decimal

	Public Property VehiLength() As Decimal
		Get
			Return cVehiLength
		End Get
		Set(ByVal Value As Decimal)
			If cVehiLength <> Value Then
				cVehiLength = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 车体宽
	Private cVehiWidth As Decimal

	Public Property VehiWidth() As Decimal
		Get
			Return cVehiWidth
		End Get
		Set(ByVal Value As Decimal)
			If cVehiWidth <> Value Then
				cVehiWidth = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 车体高
	Private cVehiHeight As Decimal

	Public Property VehiHeight() As Decimal
		Get
			Return cVehiHeight
		End Get
		Set(ByVal Value As Decimal)
			If cVehiHeight <> Value Then
				cVehiHeight = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 前轮个数
	Private lFrontTyreCount As Integer

	Public Property FrontTyreCount() As Integer
		Get
			Return lFrontTyreCount
		End Get
		Set(ByVal Value As Integer)
			If lFrontTyreCount <> Value Then
				lFrontTyreCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 前轮规格
	Private strFrontTyreSpec As String

	Public Property FrontTyreSpec() As String
		Get
			Return strFrontTyreSpec
		End Get
		Set(ByVal Value As String)
			If strFrontTyreSpec <> Value Then
				strFrontTyreSpec = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 中轮个数
	Private lMiddleTyreCount As Integer

	Public Property MiddleTyreCount() As Integer
		Get
			Return lMiddleTyreCount
		End Get
		Set(ByVal Value As Integer)
			If lMiddleTyreCount <> Value Then
				lMiddleTyreCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 中轮规格
	Private strMiddleTyreSpec As String

	Public Property MiddleTyreSpec() As String
		Get
			Return strMiddleTyreSpec
		End Get
		Set(ByVal Value As String)
			If strMiddleTyreSpec <> Value Then
				strMiddleTyreSpec = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 后轮个数
	Private lBackTyreCount As Integer

	Public Property BackTyreCount() As Integer
		Get
			Return lBackTyreCount
		End Get
		Set(ByVal Value As Integer)
			If lBackTyreCount <> Value Then
				lBackTyreCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 后轮规格
	Private strBackTyreSpec As String

	Public Property BackTyreSpec() As String
		Get
			Return strBackTyreSpec
		End Get
		Set(ByVal Value As String)
			If strBackTyreSpec <> Value Then
				strBackTyreSpec = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 每公里耗油量
	Private cOilPerKM As Decimal

	Public Property OilPerKM() As Decimal
		Get
			Return cOilPerKM
		End Get
		Set(ByVal Value As Decimal)
			If cOilPerKM <> Value Then
				cOilPerKM = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 二级保养日期
	Private dtSecMTDate As Date

	Public Property SecMTDate() As Date
		Get
			Return dtSecMTDate
		End Get
		Set(ByVal Value As Date)
			If dtSecMTDate <> Value Then
				dtSecMTDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 二级保养到期日
	Private dtSecMTOverDate As Date

	Public Property SecMTOverDate() As Date
		Get
			Return dtSecMTOverDate
		End Get
		Set(ByVal Value As Date)
			If dtSecMTOverDate <> Value Then
				dtSecMTOverDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 保险公司
	Private strInSureCorpNo As String

	Public Property InSureCorpNo() As String
		Get
			Return strInSureCorpNo
		End Get
		Set(ByVal Value As String)
			If strInSureCorpNo <> Value Then
				strInSureCorpNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 保险编号
	Private lInSureCode As Integer

	Public Property InSureCode() As Integer
		Get
			Return lInSureCode
		End Get
		Set(ByVal Value As Integer)
			If lInSureCode <> Value Then
				lInSureCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 保险有效期
	Private dtInSureDate As Date

	Public Property InSureDate() As Date
		Get
			Return dtInSureDate
		End Get
		Set(ByVal Value As Date)
			If dtInSureDate <> Value Then
				dtInSureDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 所属分类
	Private strClassNo As String

	''' <summary>
	''' When this is empty at insert time, SaveToDB fills it from the service's string parameter 106
	''' before building the INSERT. The filled value stays in the object even if the insert then
	''' fails.
	''' </summary>
	Public Property ClassNo() As String
		Get
			Return strClassNo
		End Get
		Set(ByVal Value As String)
			If strClassNo <> Value Then
				strClassNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 归属科室
	Private strSectionNo As String

	Public Property SectionNo() As String
		Get
			Return strSectionNo
		End Get
		Set(ByVal Value As String)
			If strSectionNo <> Value Then
				strSectionNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 登记人
	Private strMakingPersonNo As String

	Public Property MakingPersonNo() As String
		Get
			Return strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 作成日期
	Private dtMakingDate As Date

	Public Property MakingDate() As Date
		Get
			Return dtMakingDate
		End Get
		Set(ByVal Value As Date)
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 车辆条码
	Private strVehicleBarCode As String

	Public Property VehicleBarCode() As String
		Get
			Return strVehicleBarCode
		End Get
		Set(ByVal Value As String)
			If strVehicleBarCode <> Value Then
				strVehicleBarCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 座位数
	Private lVehicleSubType As Integer

	Public Property VehicleSubType() As Integer
		Get
			Return lVehicleSubType
		End Get
		Set(ByVal Value As Integer)
			If lVehicleSubType <> Value Then
				lVehicleSubType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 品牌
	Private strVehicleBrand As String

	Public Property VehicleBrand() As String
		Get
			Return strVehicleBrand
		End Get
		Set(ByVal Value As String)
			If strVehicleBrand <> Value Then
				strVehicleBrand = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 商品号
	Private strVehicleCode As String

	Public Property VehicleCode() As String
		Get
			Return strVehicleCode
		End Get
		Set(ByVal Value As String)
			If strVehicleCode <> Value Then
				strVehicleCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 引擎型号
	Private strEngineType As String

	Public Property EngineType() As String
		Get
			Return strEngineType
		End Get
		Set(ByVal Value As String)
			If strEngineType <> Value Then
				strEngineType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 发动机功率
	Private cEnginePower As Decimal

	Public Property EnginePower() As Decimal
		Get
			Return cEnginePower
		End Get
		Set(ByVal Value As Decimal)
			If cEnginePower <> Value Then
				cEnginePower = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 牵引重量
	Private cTractionWt As Decimal

	Public Property TractionWt() As Decimal
		Get
			Return cTractionWt
		End Get
		Set(ByVal Value As Decimal)
			If cTractionWt <> Value Then
				cTractionWt = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 方向盘置
	Private lRedirectorType As Integer

	Public Property RedirectorType() As Integer
		Get
			Return lRedirectorType
		End Get
		Set(ByVal Value As Integer)
			If lRedirectorType <> Value Then
				lRedirectorType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 油漆材质
	Private strQualification As String

	Public Property Qualification() As String
		Get
			Return strQualification
		End Get
		Set(ByVal Value As String)
			If strQualification <> Value Then
				strQualification = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 前轮距
	Private cFrontGauge As Decimal

	Public Property FrontGauge() As Decimal
		Get
			Return cFrontGauge
		End Get
		Set(ByVal Value As Decimal)
			If cFrontGauge <> Value Then
				cFrontGauge = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 后轮距
	Private cRearTrck As Decimal

	Public Property RearTrck() As Decimal
		Get
			Return cRearTrck
		End Get
		Set(ByVal Value As Decimal)
			If cRearTrck <> Value Then
				cRearTrck = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 轴距等
	Private cWheelBase As Decimal

	Public Property WheelBase() As Decimal
		Get
			Return cWheelBase
		End Get
		Set(ByVal Value As Decimal)
			If cWheelBase <> Value Then
				cWheelBase = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 车辆轴数
	Private lAxlesCount As Integer

	Public Property AxlesCount() As Integer
		Get
			Return lAxlesCount
		End Get
		Set(ByVal Value As Integer)
			If lAxlesCount <> Value Then
				lAxlesCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 转弯半径
	Private cTurnRadius As Decimal

	Public Property TurnRadius() As Decimal
		Get
			Return cTurnRadius
		End Get
		Set(ByVal Value As Decimal)
			If cTurnRadius <> Value Then
				cTurnRadius = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 起重高度
	Private cLiftHeight As Decimal

	Public Property LiftHeight() As Decimal
		Get
			Return cLiftHeight
		End Get
		Set(ByVal Value As Decimal)
			If cLiftHeight <> Value Then
				cLiftHeight = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 起重吨位
	Private cLiftWeight As Decimal

	Public Property LiftWeight() As Decimal
		Get
			Return cLiftWeight
		End Get
		Set(ByVal Value As Decimal)
			If cLiftWeight <> Value Then
				cLiftWeight = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 检验日期
	Private dtExaminedDate As Date

	Public Property ExaminedDate() As Date
		Get
			Return dtExaminedDate
		End Get
		Set(ByVal Value As Date)
			If dtExaminedDate <> Value Then
				dtExaminedDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 到期检验日期
	Private dtExaminedNextDate As Date

	Public Property ExaminedNextDate() As Date
		Get
			Return dtExaminedNextDate
		End Get
		Set(ByVal Value As Date)
			If dtExaminedNextDate <> Value Then
				dtExaminedNextDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 制造日期
	Private dtProductDate As Date

	Public Property ProductDate() As Date
		Get
			Return dtProductDate
		End Get
		Set(ByVal Value As Date)
			If dtProductDate <> Value Then
				dtProductDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 出厂日期
	Private dtIssueDate As Date

	Public Property IssueDate() As Date
		Get
			Return dtIssueDate
		End Get
		Set(ByVal Value As Date)
			If dtIssueDate <> Value Then
				dtIssueDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 使用科室
	Private strUseSectionNo As String

	Public Property UseSectionNo() As String
		Get
			Return strUseSectionNo
		End Get
		Set(ByVal Value As String)
			If strUseSectionNo <> Value Then
				strUseSectionNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 所有权属
	Private lOwnerType As Integer

	Public Property OwnerType() As Integer
		Get
			Return lOwnerType
		End Get
		Set(ByVal Value As Integer)
			If lOwnerType <> Value Then
				lOwnerType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 驾驶者
	Private strDriverNo As String

	Public Property DriverNo() As String
		Get
			Return strDriverNo
		End Get
		Set(ByVal Value As String)
			If strDriverNo <> Value Then
				strDriverNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' Reads the row for strKey, or for the current VehicleNo when no key is passed, into the
	''' fields. An empty key returns False at once without touching the fields or ErrorMessage. On
	''' success the object takes strKey as its key with status LoadFromDBOK. On any later failure
	''' ClearData wipes every field, including the key.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean

		On Error GoTo LoadFromDB_Error

		' Example: after LoadFromDB("V1"), a plain LoadFromDB() reloads V1 and discards any
		' unsaved edits.
		If strKey = "" Then strKey = strVehicleNo
		If strKey = "" Then Return False

		' Assigned here because the error label ends without setting a return value, so every jump
		' to it yields this False.
		LoadFromDB = False
		If G_objService.DB_IsConnect() Then

			' LoadDataFromDB returns False both when no row matches and when reading fails. The
			' GoTo sends both cases to the clearing path.
			If LoadDataFromDB(strKey) Then
				strVehicleNo = strKey
				LoadFromDB = True
			Else
				GoTo LoadFromDB_Error
			End If

		Else
			strErrorMsg = "没有数据库联结!"
			GoTo LoadFromDB_Error
		End If

		' Reached only after a successful read. A later setter that changes a value turns this
		' into ModifyOK, which SaveToDB answers with an UPDATE.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.LoadFromDBOK
		Exit Function

LoadFromDB_Error:

		' Clearing also undoes a partial read, where LoadDataFromDB may have filled some fields
		' before one column failed. It resets the status to GeneralOK as well.
		Call ClearData()

		' Adds the current runtime error text, if any. When the jump came from a GoTo rather than
		' a raised error, the message set before the jump is what remains.
		strErrorMsg += ErrorToString()

	End Function

	''' <summary>
	''' Loads a row as a template for a new record. The status ends as GeneralOK, so the next
	''' SaveToDB inserts instead of updating. Example: CopyFromDB("V1"), then VehicleNo = "V2", then
	''' SaveToDB inserts V2 with V1's other values. Saving without changing the key fails, because
	''' CheckKeyExist finds V1.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

		If strKey = "" Then strKey = strVehicleNo
		If strKey = "" Then Return False

		' Skips the reload when the object already holds this key unchanged from the database. If
		' fields were edited, the status is ModifyOK instead, so the row is read again and those
		' edits are lost.
		If strKey = strVehicleNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.LoadFromDBOK Then
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GeneralOK
			Return True
		End If

		' On failure LoadFromDB has already cleared the fields and set the message. The False is
		' passed straight on.
		If Me.LoadFromDB(strKey) Then
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GeneralOK
			Return True
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Writes the object according to lObjStatus. It returns True after a successful write or when
	''' nothing needs writing. After a write the status is LoadFromDBOK, so a second SaveToDB
	''' without edits runs no SQL.
	''' </summary>
	Public Function SaveToDB() As Boolean

		On Error GoTo SaveToDB_Error

		If G_objService.DB_IsConnect() Then

			Dim strSQL As String

			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.GeneralOK

					' The insert path refuses a key already present in the table. CheckKeyExist
					' has no handler of its own, so a query error there jumps to SaveToDB_Error
					' through this method's On Error.
					If CheckKeyExist(strVehicleNo) Then
						SaveToDB = False
						strErrorMsg = "保存失败: 当前编号的记录已经存在!"
						Exit Function
					End If

					' A new row needs a key. This message replaces any earlier text, and the
					' method returns without passing through the error label.
					If strVehicleNo.Length = 0 Then
						strErrorMsg = "编号不能为空!!"
						Return False
					End If


					' 追加对于设备类型的关联处理

					If strClassNo.Length = 0 Then
						' The default class comes from the service parameter and is assigned
						' before the SQL is built, so the INSERT includes it.
						strClassNo = G_objService.LG_GetParaStr(106)
					End If

					strSQL = GetInsertSQL()

					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						' The freshly inserted row now counts as loaded. Later edits therefore
						' produce an UPDATE of this same row instead of a second insert.
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.LoadFromDBOK
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo SaveToDB_Error
					End If

				Case CalvoBex.SysConst.SysObjStatusConstants.ModifyOK

					' The UPDATE rewrites every non-key column with the current field values, not
					' only the ones whose setters fired.
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.LoadFromDBOK
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo SaveToDB_Error
					End If

				Case CalvoBex.SysConst.SysObjStatusConstants.LoadFromDBOK
					' The object matches what was loaded or last saved, so success is reported
					' without touching the database.
					SaveToDB = True
				Case Else
					' Reached for LoadOK or any status value not listed above. ChangeObjStatus
					' never moves an object out of those states.
					strErrorMsg = "当前对象状态错误!"
					GoTo SaveToDB_Error
			End Select

		Else
			strErrorMsg = "没有数据库联结!"
			GoTo SaveToDB_Error
		End If

		Exit Function

SaveToDB_Error:

		' Appends the runtime error text, if any, after the specific message set before the jump.
		strErrorMsg += ErrorToString()

		Return False

	End Function

	''' <summary>
	''' Removes the row whose key is strKey, or the current VehicleNo when none is given. On success
	''' it clears the object, so the instance is left as a fresh GeneralOK record.
	''' </summary>
	Public Function Delete(Optional ByVal strKey As String = "") As Boolean

		Dim strSQL As String = ""

		On Error GoTo Delete_Error

		' strKey defaults to "", so Length is safe for the normal call. An explicit Nothing raises
		' here and goes to Delete_Error, returning False.
		If strKey.Length = 0 Then strKey = strVehicleNo

		If strKey.Length = 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False

		If G_objService.DB_IsConnect Then

			' The key is escaped by SB_FormatSQLString and quoted, the same way LoadDataFromDB and
			' CheckKeyExist build their WHERE clauses.
			strSQL = strSQL & "Delete MTVehicle Where VehicleNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' ClearData below sets the same status again. On this path both leave the object
				' ready to be filled and inserted as a new record.
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GeneralOK
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo Delete_Error
			End If

			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo Delete_Error
		End If

		' Reached only after a successful delete. It empties every field and the key, so a later
		' SaveToDB would try to insert an empty record and be refused for the missing key.
		Call ClearData()

		Exit Function

Delete_Error:

		strErrorMsg += ErrorToString()

		' Also the result when there is no connection. The fields are left as they were, because
		' ClearData is skipped on this path.
		Return False

	End Function

	''' <summary>
	''' Runs the SELECT for one key and copies each named column into its field with a type-specific
	''' helper: SB_MyTrim for text, SB_MyVal for numbers and DB_MyDate for dates. Columns are read
	''' by name, so their order in the table does not matter, but each one must exist or the error
	''' path returns False.
	''' </summary>
	Private Function LoadDataFromDB(ByVal strKey As String) As Boolean

		Dim rs As ADODB.Recordset

		On Error GoTo LoadData_Error

		' The key is matched as exact quoted text after escaping. SELECT * means extra columns in
		' the table are fetched and simply ignored.
		rs = G_objService.DB_ExecSelectSQL("Select * From MTVehicle Where VehicleNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)

		' No matching row. It returns False without touching any field, and LoadFromDB then clears
		' them.
		If rs.EOF Then
			LoadDataFromDB = False
			rs.Close()
			Exit Function
		End If

		' Set before the copies. If any copy raises, the error label replaces this with False.
		LoadDataFromDB = True

		' The key is taken from the argument rather than from the recordset, so the stored key is
		' the exact text that was searched for.
		strVehicleNo = strKey
		strVehicleNameC = G_objService.SB_MyTrim(rs.Fields("VehicleNameC").Value)
		strVehicleNameE = G_objService.SB_MyTrim(rs.Fields("VehicleNameE").Value)
		strRemberCode = G_objService.SB_MyTrim(rs.Fields("RemberCode").Value)
		lValidFlag = G_objService.SB_MyVal(rs.Fields("ValidFlag").Value)
		lDeleteFlag = G_objService.SB_MyVal(rs.Fields("DeleteFlag").Value)
		strNote = G_objService.SB_MyTrim(rs.Fields("Note").Value)
		lSubLevel = G_objService.SB_MyVal(rs.Fields("SubLevel").Value)
		strFatherNo = G_objService.SB_MyTrim(rs.Fields("FatherNo").Value)
		strStandarCode = G_objService.SB_MyTrim(rs.Fields("StandarCode").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rs.Fields("DepartmentNo").Value)
		strLicenseCode = G_objService.SB_MyTrim(rs.Fields("LicenseCode").Value)
		dtBuyDate = G_objService.DB_MyDate(rs.Fields("BuyDate").Value)
		lStatusVehicle = G_objService.SB_MyVal(rs.Fields("StatusVehicle").Value)
		strMakeCompany = G_objService.SB_MyTrim(rs.Fields("MakeCompany").Value)
		strModelName = G_objService.SB_MyTrim(rs.Fields("ModelName").Value)
		lVehicleType = G_objService.SB_MyVal(rs.Fields("VehicleType").Value)
		strUnderCode = G_objService.SB_MyTrim(rs.Fields("UnderCode").Value)
		strEngineCode = G_objService.SB_MyTrim(rs.Fields("EngineCode").Value)
		strDriveName = G_objService.SB_MyTrim(rs.Fields("DriveName").Value)
		lFuelType = G_objService.SB_MyVal(rs.Fields("FuelType").Value)
		strRedirectorPos = G_objService.SB_MyTrim(rs.Fields("RedirectorPos").Value)
		' TotalPrice and the other Decimal fields receive SB_MyVal's result through implicit
		' conversion, so they follow the same numeric path as the Integer codes.
		cTotalPrice = G_objService.SB_MyVal(rs.Fields("TotalPrice").Value)
		lColorType = G_objService.SB_MyVal(rs.Fields("ColorType").Value)
		cTotalKgs = G_objService.SB_MyVal(rs.Fields("TotalKgs").Value)
		cMaxLoadWt = G_objService.SB_MyVal(rs.Fields("MaxLoadWt").Value)
		cEmptyWt = G_objService.SB_MyVal(rs.Fields("EmptyWt").Value)
		cVehiLength = G_objService.SB_MyVal(rs.Fields("VehiLength").Value)
		cVehiWidth = G_objService.SB_MyVal(rs.Fields("VehiWidth").Value)
		cVehiHeight = G_objService.SB_MyVal(rs.Fields("VehiHeight").Value)
		lFrontTyreCount = G_objService.SB_MyVal(rs.Fields("FrontTyreCount").Value)
		strFrontTyreSpec = G_objService.SB_MyTrim(rs.Fields("FrontTyreSpec").Value)
		lMiddleTyreCount = G_objService.SB_MyVal(rs.Fields("MiddleTyreCount").Value)
		strMiddleTyreSpec = G_objService.SB_MyTrim(rs.Fields("MiddleTyreSpec").Value)
		lBackTyreCount = G_objService.SB_MyVal(rs.Fields("BackTyreCount").Value)
		strBackTyreSpec = G_objService.SB_MyTrim(rs.Fields("BackTyreSpec").Value)
		cOilPerKM = G_objService.SB_MyVal(rs.Fields("OilPerKM").Value)
		dtSecMTDate = G_objService.DB_MyDate(rs.Fields("SecMTDate").Value)
		dtSecMTOverDate = G_objService.DB_MyDate(rs.Fields("SecMTOverDate").Value)
		strInSureCorpNo = G_objService.SB_MyTrim(rs.Fields("InSureCorpNo").Value)
		lInSureCode = G_objService.SB_MyVal(rs.Fields("InSureCode").Value)
		dtInSureDate = G_objService.DB_MyDate(rs.Fields("InSureDate").Value)
		strClassNo = G_objService.SB_MyTrim(rs.Fields("ClassNo").Value)
		strSectionNo = G_objService.SB_MyTrim(rs.Fields("SectionNo").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
		dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
		strVehicleBarCode = G_objService.SB_MyTrim(rs.Fields("VehicleBarCode").Value)
		lVehicleSubType = G_objService.SB_MyVal(rs.Fields("VehicleSubType").Value)
		strVehicleBrand = G_objService.SB_MyTrim(rs.Fields("VehicleBrand").Value)
		strVehicleCode = G_objService.SB_MyTrim(rs.Fields("VehicleCode").Value)
		strEngineType = G_objService.SB_MyTrim(rs.Fields("EngineType").Value)
		cEnginePower = G_objService.SB_MyVal(rs.Fields("EnginePower").Value)
		cTractionWt = G_objService.SB_MyVal(rs.Fields("TractionWt").Value)
		lRedirectorType = G_objService.SB_MyVal(rs.Fields("RedirectorType").Value)
		strQualification = G_objService.SB_MyTrim(rs.Fields("Qualification").Value)
		cFrontGauge = G_objService.SB_MyVal(rs.Fields("FrontGauge").Value)
		cRearTrck = G_objService.SB_MyVal(rs.Fields("RearTrck").Value)
		cWheelBase = G_objService.SB_MyVal(rs.Fields("WheelBase").Value)
		lAxlesCount = G_objService.SB_MyVal(rs.Fields("AxlesCount").Value)
		cTurnRadius = G_objService.SB_MyVal(rs.Fields("TurnRadius").Value)
		cLiftHeight = G_objService.SB_MyVal(rs.Fields("LiftHeight").Value)
		cLiftWeight = G_objService.SB_MyVal(rs.Fields("LiftWeight").Value)
		dtExaminedDate = G_objService.DB_MyDate(rs.Fields("ExaminedDate").Value)
		dtExaminedNextDate = G_objService.DB_MyDate(rs.Fields("ExaminedNextDate").Value)
		dtProductDate = G_objService.DB_MyDate(rs.Fields("ProductDate").Value)
		dtIssueDate = G_objService.DB_MyDate(rs.Fields("IssueDate").Value)
		strUseSectionNo = G_objService.SB_MyTrim(rs.Fields("UseSectionNo").Value)
		lOwnerType = G_objService.SB_MyVal(rs.Fields("OwnerType").Value)
		strDriverNo = G_objService.SB_MyTrim(rs.Fields("DriverNo").Value)
		' Closed before returning on the success path. The error label closes it on failure.
		rs.Close()

		Exit Function


LoadData_Error:

		strErrorMsg += ErrorToString()
		' Closes only a recordset that exists and is open, since the failure may come from the
		' query itself and leave rs unset.
		If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
		Return False

	End Function

	''' <summary>
	''' Builds one UPDATE that sets every column except VehicleNo, which appears only in the WHERE
	''' clause. Text passes through SB_FormatSQLString and is quoted, numbers are appended as their
	''' string form, and dates are quoted in yyyy-MM-dd HH:mm:ss. Example: VehicleNameC "Truck" with
	''' ValidFlag 1 gives VehicleNameC='Truck', and ValidFlag=1, in the SET list.
	''' </summary>
	Private Function GetUpdateSQL() As String

		Dim strSQL As String

		strSQL = "Update MTVehicle Set "

		strSQL = strSQL & "VehicleNameC='" & G_objService.SB_FormatSQLString(strVehicleNameC) & "',"
		strSQL = strSQL & "VehicleNameE='" & G_objService.SB_FormatSQLString(strVehicleNameE) & "',"
		strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
		strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
		strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
		strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSQL = strSQL & "SubLevel=" & lSubLevel & ","
		strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
		strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "LicenseCode='" & G_objService.SB_FormatSQLString(strLicenseCode) & "',"
		' Example: a cleared BuyDate of 1900-01-01 becomes BuyDate='1900-01-01 00:00:00'.
		strSQL = strSQL & "BuyDate='" & Format(dtBuyDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "StatusVehicle=" & lStatusVehicle & ","
		strSQL = strSQL & "MakeCompany='" & G_objService.SB_FormatSQLString(strMakeCompany) & "',"
		strSQL = strSQL & "ModelName='" & G_objService.SB_FormatSQLString(strModelName) & "',"
		strSQL = strSQL & "VehicleType=" & lVehicleType & ","
		strSQL = strSQL & "UnderCode='" & G_objService.SB_FormatSQLString(strUnderCode) & "',"
		strSQL = strSQL & "EngineCode='" & G_objService.SB_FormatSQLString(strEngineCode) & "',"
		strSQL = strSQL & "DriveName='" & G_objService.SB_FormatSQLString(strDriveName) & "',"
		strSQL = strSQL & "FuelType=" & lFuelType & ","
		strSQL = strSQL & "RedirectorPos='" & G_objService.SB_FormatSQLString(strRedirectorPos) & "',"
		strSQL = strSQL & "TotalPrice=" & cTotalPrice & ","
		strSQL = strSQL & "ColorType=" & lColorType & ","
		strSQL = strSQL & "TotalKgs=" & cTotalKgs & ","
		strSQL = strSQL & "MaxLoadWt=" & cMaxLoadWt & ","
		strSQL = strSQL & "EmptyWt=" & cEmptyWt & ","
		strSQL = strSQL & "VehiLength=" & cVehiLength & ","
		strSQL = strSQL & "VehiWidth=" & cVehiWidth & ","
		strSQL = strSQL & "VehiHeight=" & cVehiHeight & ","
		strSQL = strSQL & "FrontTyreCount=" & lFrontTyreCount & ","
		strSQL = strSQL & "FrontTyreSpec='" & G_objService.SB_FormatSQLString(strFrontTyreSpec) & "',"
		strSQL = strSQL & "MiddleTyreCount=" & lMiddleTyreCount & ","
		strSQL = strSQL & "MiddleTyreSpec='" & G_objService.SB_FormatSQLString(strMiddleTyreSpec) & "',"
		strSQL = strSQL & "BackTyreCount=" & lBackTyreCount & ","
		strSQL = strSQL & "BackTyreSpec='" & G_objService.SB_FormatSQLString(strBackTyreSpec) & "',"
		strSQL = strSQL & "OilPerKM=" & cOilPerKM & ","
		strSQL = strSQL & "SecMTDate='" & Format(dtSecMTDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "SecMTOverDate='" & Format(dtSecMTOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "InSureCorpNo='" & G_objService.SB_FormatSQLString(strInSureCorpNo) & "',"
		strSQL = strSQL & "InSureCode=" & lInSureCode & ","
		strSQL = strSQL & "InSureDate='" & Format(dtInSureDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
		strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "VehicleBarCode='" & G_objService.SB_FormatSQLString(strVehicleBarCode) & "',"
		strSQL = strSQL & "VehicleSubType=" & lVehicleSubType & ","
		strSQL = strSQL & "VehicleBrand='" & G_objService.SB_FormatSQLString(strVehicleBrand) & "',"
		strSQL = strSQL & "VehicleCode='" & G_objService.SB_FormatSQLString(strVehicleCode) & "',"
		strSQL = strSQL & "EngineType='" & G_objService.SB_FormatSQLString(strEngineType) & "',"
		strSQL = strSQL & "EnginePower=" & cEnginePower & ","
		strSQL = strSQL & "TractionWt=" & cTractionWt & ","
		strSQL = strSQL & "RedirectorType=" & lRedirectorType & ","
		strSQL = strSQL & "Qualification='" & G_objService.SB_FormatSQLString(strQualification) & "',"
		strSQL = strSQL & "FrontGauge=" & cFrontGauge & ","
		strSQL = strSQL & "RearTrck=" & cRearTrck & ","
		strSQL = strSQL & "WheelBase=" & cWheelBase & ","
		strSQL = strSQL & "AxlesCount=" & lAxlesCount & ","
		strSQL = strSQL & "TurnRadius=" & cTurnRadius & ","
		strSQL = strSQL & "LiftHeight=" & cLiftHeight & ","
		strSQL = strSQL & "LiftWeight=" & cLiftWeight & ","
		strSQL = strSQL & "ExaminedDate='" & Format(dtExaminedDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ExaminedNextDate='" & Format(dtExaminedNextDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ProductDate='" & Format(dtProductDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "IssueDate='" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "UseSectionNo='" & G_objService.SB_FormatSQLString(strUseSectionNo) & "',"
		strSQL = strSQL & "OwnerType=" & lOwnerType & ","
		' The last assignment carries no trailing comma, so a column added after it needs a comma
		' here.
		strSQL = strSQL & "DriverNo='" & G_objService.SB_FormatSQLString(strDriverNo) & "'"
		' The leading space separates WHERE from the closing quote of the DriverNo value.
		strSQL = strSQL & " Where VehicleNo='" & G_objService.SB_FormatSQLString(strVehicleNo) & "'"

		Return strSQL

	End Function

	''' <summary>
	''' Builds one INSERT whose column list and value list run in the same order. The two halves
	''' must stay aligned position by position. A column added to one half and not the other makes
	''' the counts differ, and a swap puts values into the wrong columns.
	''' </summary>
	Private Function GetInsertSQL() As String

		Dim strSQL As String

		strSQL = "Insert Into MTVehicle ("
		strSQL = strSQL & "VehicleNo,"
		strSQL = strSQL & "VehicleNameC,"
		strSQL = strSQL & "VehicleNameE,"
		strSQL = strSQL & "RemberCode,"
		strSQL = strSQL & "ValidFlag,"
		strSQL = strSQL & "DeleteFlag,"
		strSQL = strSQL & "Note,"
		strSQL = strSQL & "SubLevel,"
		strSQL = strSQL & "FatherNo,"
		strSQL = strSQL & "StandarCode,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "LicenseCode,"
		strSQL = strSQL & "BuyDate,"
		strSQL = strSQL & "StatusVehicle,"
		strSQL = strSQL & "MakeCompany,"
		strSQL = strSQL & "ModelName,"
		strSQL = strSQL & "VehicleType,"
		strSQL = strSQL & "UnderCode,"
		strSQL = strSQL & "EngineCode,"
		strSQL = strSQL & "DriveName,"
		strSQL = strSQL & "FuelType,"
		strSQL = strSQL & "RedirectorPos,"
		strSQL = strSQL & "TotalPrice,"
		strSQL = strSQL & "ColorType,"
		strSQL = strSQL & "TotalKgs,"
		strSQL = strSQL & "MaxLoadWt,"
		strSQL = strSQL & "EmptyWt,"
		strSQL = strSQL & "VehiLength,"
		strSQL = strSQL & "VehiWidth,"
		strSQL = strSQL & "VehiHeight,"
		strSQL = strSQL & "FrontTyreCount,"
		strSQL = strSQL & "FrontTyreSpec,"
		strSQL = strSQL & "MiddleTyreCount,"
		strSQL = strSQL & "MiddleTyreSpec,"
		strSQL = strSQL & "BackTyreCount,"
		strSQL = strSQL & "BackTyreSpec,"
		strSQL = strSQL & "OilPerKM,"
		strSQL = strSQL & "SecMTDate,"
		strSQL = strSQL & "SecMTOverDate,"
		strSQL = strSQL & "InSureCorpNo,"
		strSQL = strSQL & "InSureCode,"
		strSQL = strSQL & "InSureDate,"
		strSQL = strSQL & "ClassNo,"
		strSQL = strSQL & "SectionNo,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "VehicleBarCode,"
		strSQL = strSQL & "VehicleSubType,"
		strSQL = strSQL & "VehicleBrand,"
		strSQL = strSQL & "VehicleCode,"
		strSQL = strSQL & "EngineType,"
		strSQL = strSQL & "EnginePower,"
		strSQL = strSQL & "TractionWt,"
		strSQL = strSQL & "RedirectorType,"
		strSQL = strSQL & "Qualification,"
		strSQL = strSQL & "FrontGauge,"
		strSQL = strSQL & "RearTrck,"
		strSQL = strSQL & "WheelBase,"
		strSQL = strSQL & "AxlesCount,"
		strSQL = strSQL & "TurnRadius,"
		strSQL = strSQL & "LiftHeight,"
		strSQL = strSQL & "LiftWeight,"
		strSQL = strSQL & "ExaminedDate,"
		strSQL = strSQL & "ExaminedNextDate,"
		strSQL = strSQL & "ProductDate,"
		strSQL = strSQL & "IssueDate,"
		strSQL = strSQL & "UseSectionNo,"
		strSQL = strSQL & "OwnerType,"
		strSQL = strSQL & "DriverNo"
		' The column list ends here and the value list begins, in the same order starting with
		' VehicleNo.
		strSQL = strSQL & ") Values("
		' The key is first, matching the first name in the column list. Text values are quoted
		' after escaping.
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVehicleNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVehicleNameC) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVehicleNameE) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
		' Numeric values get an empty-string prefix and no quotes. For example, ValidFlag 0 is
		' written as 0,.
		strSQL = strSQL & "" & lValidFlag & ","
		strSQL = strSQL & "" & lDeleteFlag & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSQL = strSQL & "" & lSubLevel & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLicenseCode) & "',"
		' Dates use the same quoted yyyy-MM-dd HH:mm:ss form as the UPDATE, so both builders store
		' a field identically.
		strSQL = strSQL & "'" & Format(dtBuyDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "" & lStatusVehicle & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeCompany) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strModelName) & "',"
		strSQL = strSQL & "" & lVehicleType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnderCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEngineCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriveName) & "',"
		strSQL = strSQL & "" & lFuelType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRedirectorPos) & "',"
		strSQL = strSQL & "" & cTotalPrice & ","
		strSQL = strSQL & "" & lColorType & ","
		strSQL = strSQL & "" & cTotalKgs & ","
		strSQL = strSQL & "" & cMaxLoadWt & ","
		strSQL = strSQL & "" & cEmptyWt & ","
		strSQL = strSQL & "" & cVehiLength & ","
		strSQL = strSQL & "" & cVehiWidth & ","
		strSQL = strSQL & "" & cVehiHeight & ","
		strSQL = strSQL & "" & lFrontTyreCount & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFrontTyreSpec) & "',"
		strSQL = strSQL & "" & lMiddleTyreCount & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMiddleTyreSpec) & "',"
		strSQL = strSQL & "" & lBackTyreCount & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBackTyreSpec) & "',"
		strSQL = strSQL & "" & cOilPerKM & ","
		strSQL = strSQL & "'" & Format(dtSecMTDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtSecMTOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInSureCorpNo) & "',"
		strSQL = strSQL & "" & lInSureCode & ","
		strSQL = strSQL & "'" & Format(dtInSureDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVehicleBarCode) & "',"
		strSQL = strSQL & "" & lVehicleSubType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVehicleBrand) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVehicleCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEngineType) & "',"
		strSQL = strSQL & "" & cEnginePower & ","
		strSQL = strSQL & "" & cTractionWt & ","
		strSQL = strSQL & "" & lRedirectorType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strQualification) & "',"
		strSQL = strSQL & "" & cFrontGauge & ","
		strSQL = strSQL & "" & cRearTrck & ","
		strSQL = strSQL & "" & cWheelBase & ","
		strSQL = strSQL & "" & lAxlesCount & ","
		strSQL = strSQL & "" & cTurnRadius & ","
		strSQL = strSQL & "" & cLiftHeight & ","
		strSQL = strSQL & "" & cLiftWeight & ","
		strSQL = strSQL & "'" & Format(dtExaminedDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtExaminedNextDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtProductDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUseSectionNo) & "',"
		strSQL = strSQL & "" & lOwnerType & ","
		' The last value has no trailing comma, mirroring the DriverNo column name that closes the
		' column list.
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriverNo) & "'"
		strSQL = strSQL & ")"

		Return strSQL

	End Function

	''' <summary>
	''' Resets every field to its empty value and the status to GeneralOK. It is called by the
	''' constructor, by LoadFromDB on failure and by Delete on success, and it is public so a caller
	''' can reuse an instance for a new record.
	''' </summary>
	Public Sub ClearData()

		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GeneralOK

		strVehicleNo = ""
		strVehicleNameC = ""
		strVehicleNameE = ""
		strRemberCode = ""
		lValidFlag = 0
		lDeleteFlag = 0
		strNote = ""
		lSubLevel = 0
		strFatherNo = ""
		strStandarCode = ""
		strDepartmentNo = ""
		strLicenseCode = ""
		' Option Strict Off lets the string literal convert to Date. This sentinel is what a new
		' or cleared object saves in every date column.
		dtBuyDate = "1900-01-01"
		lStatusVehicle = 0
		strMakeCompany = ""
		strModelName = ""
		lVehicleType = 0
		strUnderCode = ""
		strEngineCode = ""
		strDriveName = ""
		lFuelType = 0
		strRedirectorPos = ""
		cTotalPrice = 0
		lColorType = 0
		cTotalKgs = 0
		cMaxLoadWt = 0
		cEmptyWt = 0
		cVehiLength = 0
		cVehiWidth = 0
		cVehiHeight = 0
		lFrontTyreCount = 0
		strFrontTyreSpec = ""
		lMiddleTyreCount = 0
		strMiddleTyreSpec = ""
		lBackTyreCount = 0
		strBackTyreSpec = ""
		cOilPerKM = 0
		dtSecMTDate = "1900-01-01"
		dtSecMTOverDate = "1900-01-01"
		strInSureCorpNo = ""
		lInSureCode = 0
		dtInSureDate = "1900-01-01"
		strClassNo = ""
		strSectionNo = ""
		strMakingPersonNo = ""
		dtMakingDate = "1900-01-01"
		strVehicleBarCode = ""
		lVehicleSubType = 0
		strVehicleBrand = ""
		strVehicleCode = ""
		strEngineType = ""
		cEnginePower = 0
		cTractionWt = 0
		lRedirectorType = 0
		strQualification = ""
		cFrontGauge = 0
		cRearTrck = 0
		cWheelBase = 0
		lAxlesCount = 0
		cTurnRadius = 0
		cLiftHeight = 0
		cLiftWeight = 0
		dtExaminedDate = "1900-01-01"
		dtExaminedNextDate = "1900-01-01"
		dtProductDate = "1900-01-01"
		dtIssueDate = "1900-01-01"
		strUseSectionNo = ""
		lOwnerType = 0
		strDriverNo = ""

	End Sub

	''' <summary>
	''' Gives a new instance the same starting state that ClearData restores later.
	''' </summary>
	Private Sub SetDefaultNew()

		Call ClearData()

	End Sub

	''' <summary>
	''' Only LoadFromDBOK moves, to ModifyOK. GeneralOK stays so that a new record filled through
	''' setters is still inserted, and ModifyOK stays. LoadOK and any unlisted value are left as
	''' they are, so SaveToDB keeps refusing such objects.
	''' </summary>
	Private Sub ChangeObjStatus()

		Select Case lObjStatus
			' The empty branches keep the status unchanged; only the LoadFromDBOK branch assigns.
			Case CalvoBex.SysConst.SysObjStatusConstants.GeneralOK

			Case CalvoBex.SysConst.SysObjStatusConstants.ModifyOK

			Case CalvoBex.SysConst.SysObjStatusConstants.LoadFromDBOK
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ModifyOK

			Case CalvoBex.SysConst.SysObjStatusConstants.LoadOK

		End Select

	End Sub

	''' <summary>
	''' Returns True when a row with exactly this key text exists, and closes the recordset on both
	''' branches. Errors are not handled here and pass to the caller's On Error handler.
	''' </summary>
	Private Function CheckKeyExist(ByVal strNo As String) As Boolean

		Dim rs As ADODB.Recordset

		rs = G_objService.DB_ExecSelectSQL("Select VehicleNo From MTVehicle Where VehicleNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)

		If rs.EOF Then
			rs.Close()
			Return False
		Else
			rs.Close()
			Return True
		End If

	End Function

End Class
