' Keeps one material record of the MTMaterial table in memory and moves it to and from the
' database through the inherited G_objService, with a WMSMTPackage object held alongside for its
' package data. SetService must run first, because every load, save and delete reaches the
' database through that service, and the package is handed the same service. Most property setters
' go through ChangeObjStatus, and the resulting lObjStatus decides what SaveToDB does: insert for
' New, update for Modified, nothing for Saved, and an error otherwise. LoadFromDB fills the fields
' and marks the object Saved, while ClearData resets every field to its starting defaults. Further
' public methods link a material to customers or to TsMatCustom rows and recompute average buy and
' sale prices straight in the table.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Strings
Imports System.Runtime.InteropServices
Imports ADODB
Imports CalvoBex
Imports System.Math

''' <summary>
''' 描述:物料
''' </summary>
Public Class MTMaterial
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Lifecycle state that SaveToDB branches on. ChangeObjStatus only moves it from Saved to
    ''' Modified, so an object that is None or New keeps that state while its properties change.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failing methods only append to this text or overwrite it, and ClearData does not clear it,
    ''' so text from an earlier failure can still sit in front of a later message.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Key used in the WHERE clause of every statement here. SaveToDB replaces it on insert, and
    ''' its property setter does not mark the object modified.
    ''' </summary>
    Private strMaterialNo As String '物料编号
    Private strMaterialNameC As String '名称（中文)
    Private strMaterialNameE As String '英文名称
    Private strRemberCode As String '助记符
    Private lUnitType As Integer '单位类型
    Private cUnitPrice As decimal '单位价格
    Private strStyleName As String '型号
    ''' <summary>
    ''' ClearData sets this to 1, and the batch runs of MakeCacuAvtPri pick only rows whose
    ''' ValidFlag is 1.
    ''' </summary>
    Private lValidFlag As Integer '标准包装数量
    Private lDeleteFlag As Integer 'Int32  '是否已经删除
    Private strNote As String '备注
    Private lSubLevel As Integer '子系数(默认1，如果1个包装单位装了多个单品等)
    Private strFatherNo As String '父节点编号
    Private strStandarCode As String ' EAN编号
    Private strBuyerCode As String ' 客户编号（Buyer编号)
    Private strVendorCode As String ' 工厂编号（供应商编号，Supplier，供货商，发票供销商：Vendor)
    Private strTraderCode As String ' 交易公司编号
    Private lAlertMax As Integer '报警上限
    Private lAlertMin As Integer '报警下限
    Private strMaterialBarCode As String '关联条码
    Private strLableName As String '标签名称
    ''' <summary>
    ''' ClearData starts this at -1.
    ''' </summary>
    Private lMaterialType As Integer '类别（-1不当库存货物，0普通货物，1打包后的包装货物，2箱+单品）
    Private lKeepDay As Integer
    Private lKeepTempliture As Integer
    Private lMixPackageType As Integer '是否混托
    Private strCargoDesc As String
    Private strCargoMark As String
    Private strCargoPackage As String
    Private lCurrencyType As Integer '币别
    Private cSellUnitPrice As Decimal '销售单价（单位为元）
    Private lSellCurrencyType As Integer
    Private strColorName As String '颜色名称
    Private strCustomerNo As String '客户编号
    ''' <summary>
    ''' ClearData starts this at 1, and SubCheckData lifts any value of 0 or below back to 1 before
    ''' every insert or update.
    ''' </summary>
    Private lPCSPerPallet As Integer '每托盘的件数
    ''' <summary>
    ''' ClearData sets -1. A negative value lets SubMakeWMSPackage create a package on insert. Only
    ''' a positive value makes LoadDataFromDB load oWMSPackage, and only a positive value matches
    ''' the first statement in Delete.
    ''' </summary>
    Private lWMSPackageID As Integer
    Private strCargoStyleNo As String
    Private strCargoCodeNo As String
    ''' <summary>
    ''' Besides the property, SubGetPriAvgCost writes this as a stock-weighted average without
    ''' touching lObjStatus.
    ''' </summary>
    Private cPriceBuy As Decimal
    ''' <summary>
    ''' Besides the property, SubGetPriAvgSale writes this as a quantity-weighted average and resets
    ''' it to 0 before each query.
    ''' </summary>
    Private cPriceSale As Decimal
    Private lOrderIndex As Integer
    Private lTolWtType As Integer
    Private lMixPkgFlag As Integer
    Private lCustomType As Integer
    Private lSeriBarCodeFlag As Integer
    Private strBUName As String '隶属BU
    Private strSBUName As String '隶属SBU
    Private cDensity As Decimal '密度
    Private strCASCode As String 'CAS编码
    Private lBizType As Integer '业务类型
    Private lRiskManagement As Integer '风险管理
    Private strTranceCondition As String '运输条件
    Private lDangerDocIndex As Integer '危害品品名（可超链到外置文件）
    Private strUNCode As String 'UN编码
    Private strDepartmentNo As String '部门编码
    Private strSectionNo As String '科室编码
    Private strMakingPersonNo As String
    ''' <summary>
    ''' ClearData sets 1900-01-01, which is earlier than the 1910-01-01 cut-off in SubCheckData, so
    ''' a fresh object gets the current time when it is saved.
    ''' </summary>
    Private dtMakingDate As Date

    Private strMTaLoadingProvinceNo As String '装货省
    Private strMTaLoadingCityNo As String '装货市
    Private strMTaLoadingAreaNo As String '装货区
    Private strMTaLoadingDestination As String '装货详细地址
    Private strMTaDeliveryProvinceNo As String '卸货省
    Private strMTaDeliveryCityNo As String '卸货市
    Private strMTaDeliveryAreaNo As String '卸货区
    Private strMTaDeliveryDestination As String '卸货详细地址
    Private strMatLinerNo As String '衬垫编号
    Private lCombineFlag As Integer '是否组合商品
    Private lVirtualFlag As Integer '虚拟商品标志
    Private lScanAddFlag As Integer '用扫描方式增加数量
    Private strMatLocationNo As String '发货客户地点编号

    Private strMatCountryNo As String '原产国编码
    Private strMatHSCode As String 'HS编码
    Private cAlertPickMax As Decimal '拣货数上限
    Private cAlertPickMin As Decimal '拣货数下限

    ''' <summary>
    ''' Created together with this object and reset by ClearData. SetService gives it the same
    ''' service. SaveToDB saves it after an update and, for a new material, may save it first to
    ''' obtain WMSPackageID.
    ''' </summary>
    Private oWMSPackage As New WMSMTPackage   '包装通知单

    ''' <summary>
    ''' Starts from the ClearData defaults, so a new instance has status None and needs ObjStatus
    ''' set to New before SaveToDB will insert it.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection and returns False otherwise,
    ''' leaving any earlier service in place. The package gets the same service, so both objects
    ''' work through one connection.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            Me.G_objService = objSvc
            oWMSPackage.SetService(Me.G_objService)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the state directly, bypassing ChangeObjStatus. Callers use this to mark a cleared or
    ''' copied object as New before saving.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If Me.lObjStatus = Value Then Return
            Me.lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Exposes oWMSPackage, whose MinCount SubCheckData adjusts and whose data SaveToDB and
    ''' SubMakeWMSPackage save.
    ''' </summary>
    Public ReadOnly Property Obj_Package() As WMSMTPackage
        Get
            Return Me.oWMSPackage
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one neither skips equal values nor calls ChangeObjStatus.
    ''' Changing only the key leaves a Saved object Saved, so SaveToDB then writes nothing.
    ''' </summary>
    Public Property MaterialNo() As String
        Get
            Return Me.strMaterialNo
        End Get
        Set(ByVal Value As String)
            Me.strMaterialNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Like each setter below, this returns early on an equal value, so reassigning the same text
    ''' never moves a Saved object to Modified. A real change goes through ChangeObjStatus.
    ''' </summary>
    Public Property MaterialNameC() As String
        Get
            Return Me.strMaterialNameC
        End Get
        Set(ByVal Value As String)
            If Me.strMaterialNameC = Value Then Return
            Me.strMaterialNameC = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MaterialNameE() As String
        Get
            Return Me.strMaterialNameE
        End Get
        Set(ByVal Value As String)
            If Me.strMaterialNameE = Value Then Return
            Me.strMaterialNameE = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            Return Me.strRemberCode
        End Get
        Set(ByVal Value As String)
            If Me.strRemberCode = Value Then Return
            Me.strRemberCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property UnitType() As Integer
        Get
            Return Me.lUnitType
        End Get
        Set(ByVal Value As Integer)
            If Me.lUnitType = Value Then Return
            Me.lUnitType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            Return Me.cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If Me.cUnitPrice = Value Then Return
            Me.cUnitPrice = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property StyleName() As String
        Get
            Return Me.strStyleName
        End Get
        Set(ByVal Value As String)
            If Me.strStyleName = Value Then Return
            Me.strStyleName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return Me.lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lValidFlag = Value Then Return
            Me.lValidFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DeleteFlag() As Integer 'Int32
        Get
            Return Me.lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lDeleteFlag = Value Then Return
            Me.lDeleteFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Note() As String
        Get
            Return Me.strNote
        End Get
        Set(ByVal Value As String)
            If Me.strNote = Value Then Return
            Me.strNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            Return Me.lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If Me.lSubLevel = Value Then Return
            Me.lSubLevel = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            Return Me.strFatherNo
        End Get
        Set(ByVal Value As String)
            If Me.strFatherNo = Value Then Return
            Me.strFatherNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            Return Me.strStandarCode
        End Get
        Set(ByVal Value As String)
            If Me.strStandarCode = Value Then Return
            Me.strStandarCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property BuyerCode() As String
        Get
            Return Me.strBuyerCode
        End Get
        Set(ByVal Value As String)
            If Me.strBuyerCode = Value Then Return
            Me.strBuyerCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VendorCode() As String
        Get
            Return Me.strVendorCode
        End Get
        Set(ByVal Value As String)
            If Me.strVendorCode = Value Then Return
            Me.strVendorCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TraderCode() As String
        Get
            Return Me.strTraderCode
        End Get
        Set(ByVal Value As String)
            If Me.strTraderCode = Value Then Return
            Me.strTraderCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AlertMax() As Integer
        Get
            Return Me.lAlertMax
        End Get
        Set(ByVal Value As Integer)
            If Me.lAlertMax = Value Then Return
            Me.lAlertMax = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AlertMin() As Integer
        Get
            Return Me.lAlertMin
        End Get
        Set(ByVal Value As Integer)
            If Me.lAlertMin = Value Then Return
            Me.lAlertMin = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MaterialBarCode() As String
        Get
            Return Me.strMaterialBarCode
        End Get
        Set(ByVal Value As String)
            If Me.strMaterialBarCode = Value Then Return
            Me.strMaterialBarCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LableName() As String
        Get
            Return Me.strLableName
        End Get
        Set(ByVal Value As String)
            If Me.strLableName = Value Then Return
            Me.strLableName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MaterialType() As Integer
        Get
            Return Me.lMaterialType
        End Get
        Set(ByVal Value As Integer)
            If Me.lMaterialType = Value Then Return
            Me.lMaterialType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property KeepDay() As Integer
        Get
            Return Me.lKeepDay
        End Get
        Set(ByVal Value As Integer)
            If Me.lKeepDay = Value Then Return
            Me.lKeepDay = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property KeepTempliture() As Integer
        Get
            Return Me.lKeepTempliture
        End Get
        Set(ByVal Value As Integer)
            If Me.lKeepTempliture = Value Then Return
            Me.lKeepTempliture = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MixPackageType() As Integer
        Get
            Return Me.lMixPackageType
        End Get
        Set(ByVal Value As Integer)
            If Me.lMixPackageType = Value Then Return
            Me.lMixPackageType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CargoDesc() As String
        Get
            Return Me.strCargoDesc
        End Get
        Set(ByVal Value As String)
            If Me.strCargoDesc = Value Then Return
            Me.strCargoDesc = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CargoMark() As String
        Get
            Return Me.strCargoMark
        End Get
        Set(ByVal Value As String)
            If Me.strCargoMark = Value Then Return
            Me.strCargoMark = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CargoPackage() As String
        Get
            Return Me.strCargoPackage
        End Get
        Set(ByVal Value As String)
            If Me.strCargoPackage = Value Then Return
            Me.strCargoPackage = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CurrencyType() As Integer
        Get
            Return Me.lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If Me.lCurrencyType = Value Then Return
            Me.lCurrencyType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SellUnitPrice() As Decimal
        Get
            Return Me.cSellUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If Me.cSellUnitPrice = Value Then Return
            Me.cSellUnitPrice = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SellCurrencyType() As Integer
        Get
            Return Me.lSellCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If Me.lSellCurrencyType = Value Then Return
            Me.lSellCurrencyType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ColorName() As String
        Get
            Return Me.strColorName
        End Get
        Set(ByVal Value As String)
            If Me.strColorName = Value Then Return
            Me.strColorName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            Return Me.strCustomerNo
        End Get
        Set(ByVal Value As String)
            If Me.strCustomerNo = Value Then Return
            Me.strCustomerNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PCSPerPallet() As Integer
        Get
            Return Me.lPCSPerPallet
        End Get
        Set(ByVal Value As Integer)
            If Me.lPCSPerPallet = Value Then Return
            Me.lPCSPerPallet = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Setting this neither loads nor replaces oWMSPackage. Only LoadDataFromDB and
    ''' SubMakeWMSPackage tie the ID to the held package.
    ''' </summary>
    Public Property WMSPackageID() As Integer
        Get
            Return Me.lWMSPackageID
        End Get
        Set(ByVal Value As Integer)
            If Me.lWMSPackageID = Value Then Return
            Me.lWMSPackageID = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CargoStyleNo() As String
        Get
            Return Me.strCargoStyleNo
        End Get
        Set(ByVal Value As String)
            If Me.strCargoStyleNo = Value Then Return
            Me.strCargoStyleNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CargoCodeNo() As String
        Get
            Return Me.strCargoCodeNo
        End Get
        Set(ByVal Value As String)
            If Me.strCargoCodeNo = Value Then Return
            Me.strCargoCodeNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PriceBuy() As Decimal
        Get
            Return Me.cPriceBuy
        End Get
        Set(ByVal Value As Decimal)
            If Me.cPriceBuy = Value Then Return
            Me.cPriceBuy = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PriceSale() As Decimal
        Get
            Return Me.cPriceSale
        End Get
        Set(ByVal Value As Decimal)
            If Me.cPriceSale = Value Then Return
            Me.cPriceSale = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OrderIndex() As Integer
        Get
            Return Me.lOrderIndex
        End Get
        Set(ByVal Value As Integer)
            If Me.lOrderIndex = Value Then Return
            Me.lOrderIndex = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TolWtType() As Integer
        Get
            Return Me.lTolWtType
        End Get
        Set(ByVal Value As Integer)
            If Me.lTolWtType = Value Then Return
            Me.lTolWtType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MixPkgFlag() As Integer
        Get
            Return Me.lMixPkgFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lMixPkgFlag = Value Then Return
            Me.lMixPkgFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CustomType() As Integer
        Get
            Return Me.lCustomType
        End Get
        Set(ByVal Value As Integer)
            If Me.lCustomType = Value Then Return
            Me.lCustomType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SeriBarCodeFlag() As Integer
        Get
            Return Me.lSeriBarCodeFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lSeriBarCodeFlag = Value Then Return
            Me.lSeriBarCodeFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property BUName() As String
        Get
            Return Me.strBUName
        End Get
        Set(ByVal Value As String)
            If Me.strBUName = Value Then Return
            Me.strBUName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SBUName() As String
        Get
            Return Me.strSBUName
        End Get
        Set(ByVal Value As String)
            If Me.strSBUName = Value Then Return
            Me.strSBUName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Density() As Decimal
        Get
            Return Me.cDensity
        End Get
        Set(ByVal Value As Decimal)
            If Me.cDensity = Value Then Return
            Me.cDensity = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CASCode() As String
        Get
            Return Me.strCASCode
        End Get
        Set(ByVal Value As String)
            If Me.strCASCode = Value Then Return
            Me.strCASCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property BizType() As Integer
        Get
            Return Me.lBizType
        End Get
        Set(ByVal Value As Integer)
            If Me.lBizType = Value Then Return
            Me.lBizType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property RiskManagement() As Integer
        Get
            Return Me.lRiskManagement
        End Get
        Set(ByVal Value As Integer)
            If Me.lRiskManagement = Value Then Return
            Me.lRiskManagement = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TranceCondition() As String
        Get
            Return Me.strTranceCondition
        End Get
        Set(ByVal Value As String)
            If Me.strTranceCondition = Value Then Return
            Me.strTranceCondition = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DangerDocIndex() As Integer
        Get
            Return Me.lDangerDocIndex
        End Get
        Set(ByVal Value As Integer)
            If Me.lDangerDocIndex = Value Then Return
            Me.lDangerDocIndex = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property UNCode() As String
        Get
            Return Me.strUNCode
        End Get
        Set(ByVal Value As String)
            If Me.strUNCode = Value Then Return
            Me.strUNCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            Return Me.strSectionNo
        End Get
        Set(ByVal Value As String)
            If Me.strSectionNo = Value Then Return
            Me.strSectionNo = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property MTaLoadingProvinceNo() As String
        Get
            Return Me.strMTaLoadingProvinceNo
        End Get
        Set(ByVal Value As String)
            If Me.strMTaLoadingProvinceNo = Value Then Return
            Me.strMTaLoadingProvinceNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MTaLoadingCityNo() As String
        Get
            Return Me.strMTaLoadingCityNo
        End Get
        Set(ByVal Value As String)
            If Me.strMTaLoadingCityNo = Value Then Return
            Me.strMTaLoadingCityNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MTaLoadingAreaNo() As String
        Get
            Return Me.strMTaLoadingAreaNo
        End Get
        Set(ByVal Value As String)
            If Me.strMTaLoadingAreaNo = Value Then Return
            Me.strMTaLoadingAreaNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MTaLoadingDestination() As String
        Get
            Return Me.strMTaLoadingDestination
        End Get
        Set(ByVal Value As String)
            If Me.strMTaLoadingDestination = Value Then Return
            Me.strMTaLoadingDestination = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MTaDeliveryProvinceNo() As String
        Get
            Return Me.strMTaDeliveryProvinceNo
        End Get
        Set(ByVal Value As String)
            If Me.strMTaDeliveryProvinceNo = Value Then Return
            Me.strMTaDeliveryProvinceNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MTaDeliveryCityNo() As String
        Get
            Return Me.strMTaDeliveryCityNo
        End Get
        Set(ByVal Value As String)
            If Me.strMTaDeliveryCityNo = Value Then Return
            Me.strMTaDeliveryCityNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MTaDeliveryAreaNo() As String
        Get
            Return Me.strMTaDeliveryAreaNo
        End Get
        Set(ByVal Value As String)
            If Me.strMTaDeliveryAreaNo = Value Then Return
            Me.strMTaDeliveryAreaNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MTaDeliveryDestination() As String
        Get
            Return Me.strMTaDeliveryDestination
        End Get
        Set(ByVal Value As String)
            If Me.strMTaDeliveryDestination = Value Then Return
            Me.strMTaDeliveryDestination = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MatLinerNo() As String
        Get
            Return Me.strMatLinerNo
        End Get
        Set(ByVal Value As String)
            If Me.strMatLinerNo = Value Then Return
            Me.strMatLinerNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CombineFlag() As Integer
        Get
            Return Me.lCombineFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lCombineFlag = Value Then Return
            Me.lCombineFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VirtualFlag() As Integer
        Get
            Return Me.lVirtualFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lVirtualFlag = Value Then Return
            Me.lVirtualFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ScanAddFlag() As Integer
        Get
            Return Me.lScanAddFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lScanAddFlag = Value Then Return
            Me.lScanAddFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property MatLocationNo() As String
        Get
            Return Me.strMatLocationNo
        End Get
        Set(ByVal Value As String)
            If Me.strMatLocationNo = Value Then Return
            Me.strMatLocationNo = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property DepartmentNo() As String
        Get
            Return Me.strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If Me.strDepartmentNo = Value Then Return
            Me.strDepartmentNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return Me.strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If Me.strMakingPersonNo = Value Then Return
            Me.strMakingPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return Me.dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If Me.dtMakingDate = Value Then Return
            Me.dtMakingDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MatCountryNo() As String
        Get
            Return Me.strMatCountryNo
        End Get
        Set(ByVal Value As String)
            If Me.strMatCountryNo = Value Then Return
            Me.strMatCountryNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MatHSCode() As String
        Get
            Return Me.strMatHSCode
        End Get
        Set(ByVal Value As String)
            If Me.strMatHSCode = Value Then Return
            Me.strMatHSCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AlertPickMax() As Decimal
        Get
            Return Me.cAlertPickMax
        End Get
        Set(ByVal Value As Decimal)
            If Me.cAlertPickMax = Value Then Return
            Me.cAlertPickMax = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AlertPickMin() As Decimal
        Get
            Return Me.cAlertPickMin
        End Get
        Set(ByVal Value As Decimal)
            If Me.cAlertPickMin = Value Then Return
            Me.cAlertPickMin = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for strKey, or for the current MaterialNo when strKey is empty, and marks the
    ''' object Saved. When both are empty it returns False without touching any field or message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        Dim blnFinished As Boolean
        If strKey = "" Then strKey = Me.strMaterialNo
        If strKey = "" Then Return False
        blnFinished = False
        ' Without a connection nothing is read. The code jumps straight to the cleanup at L1.
        If G_objService.DB_IsConnect Then
            If Me.LoadDataFromDB(strKey) Then
                Me.strMaterialNo = strKey
                blnFinished = True
            Else
                GoTo L1
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only the success path gets here, so Saved means the fields match the stored row until a
        ' setter flips the state to Modified.
        Me.lObjStatus = SysConst.SysObjStatusConstants.ObjStatusSaved
        Return blnFinished
' Every failure path lands here. ClearData wipes all fields, including MaterialNo, and sets status
' None, so a failed load leaves a blank object rather than the previous data.
L1:
        Call ClearData()
        ' ErrorToString() appends the current runtime error text after any message already set,
        ' such as the missing-connection text.
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads the record but leaves the object with status None, so later edits do not flag it as
    ''' Modified. If the caller then sets ObjStatus to New, SaveToDB draws a fresh MaterialNo and
    ''' inserts the values as another record.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = Me.strMaterialNo
        If strKey = "" Then Return False
        ' When the key already matches a Saved object, the values in memory are reused without a
        ' second read. Only the status drops to None.
        If strKey = Me.strMaterialNo And Me.lObjStatus = SysConst.SysObjStatusConstants.ObjStatusSaved Then
            Me.lObjStatus = SysConst.SysObjStatusConstants.ObjStatusNone
            Return True 'If already saved,
        End If

        If Me.LoadFromDB(strKey) Then
            Me.lObjStatus = SysConst.SysObjStatusConstants.ObjStatusNone
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chooses its work from lObjStatus. New inserts a row under a freshly drawn key, Modified
    ''' rewrites every column of the row for MaterialNo, and Saved succeeds with no SQL. None, or
    ''' any other state, fails with a status error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim Cmd As String
        Dim blnFinished As Boolean
        Dim blnReturn As Boolean
        ' The connection is checked before the state branch, so no field or status changes without
        ' a database.
        If G_objService.DB_IsConnect Then
            Select Case (Me.lObjStatus)
                Case SysConst.SysObjStatusConstants.ObjStatusNew
                    ' Any key set by the caller is discarded here. The value returned by
                    ' SB_GetNextIndex for MTMaterial.MaterialNo becomes the record number, and the
                    ' check below refuses to save if a row already has it.
                    Me.strMaterialNo = G_objService.SB_GetNextIndex("MTMaterial", "MaterialNo", "", "")
                    If CheckKeyExist(Me.strMaterialNo) = True Then
                        blnReturn = False
                        Me.strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return blnReturn
                    Else
                        ' SubCheckData must run before SubMakeWMSPackage and GetInsertSQL, so the
                        ' corrected PCSPerPallet, MinCount, MakingDate and MakingPersonNo are what
                        ' get stored. The package must exist before the INSERT is built, so its
                        ' WMSPackageID goes into the row.
                        Call SubCheckData()
                        Call SubMakeWMSPackage()
                        Cmd = Me.GetInsertSQL()
                        If G_objService.DB_ExecUpdateSQL(Cmd, False) = True Then
                            Me.lObjStatus = SysConst.SysObjStatusConstants.ObjStatusSaved
                            blnFinished = True
                        Else
                            ' The status stays New after a failed insert, so the next SaveToDB
                            ' call draws a key again.
                            Me.strErrorMsg = "新增数据错误!"
                            GoTo L1
                        End If
                    End If
                Case SysConst.SysObjStatusConstants.ObjStatusModified
                    ' GetUpdateSQL writes all columns, so each field is stored exactly as it is
                    ' held in memory, including ones never set since the load.
                    Call SubCheckData()
                    Cmd = Me.GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(Cmd, False) = True Then
                        ' The package is saved only after the material row has been updated, and
                        ' its result does not affect the value SaveToDB returns.
                        oWMSPackage.SaveToDB()
                        Me.lObjStatus = SysConst.SysObjStatusConstants.ObjStatusSaved
                        blnFinished = True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Saved means nothing changed since the last load or save, so no SQL runs and the
                ' call reports success.
                Case SysConst.SysObjStatusConstants.ObjStatusSaved
                    blnFinished = True
                ' This branch catches ObjStatusNone, the state after ClearData, Delete or
                ' CopyFromDB. Such objects need ObjStatus set before they can be saved.
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return blnFinished
L1:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Removes the material and its package rows in one batch, for strKey or, when strKey is empty,
    ''' for the current MaterialNo. It refuses while any inbound item in WMSInItem still names the
    ''' material.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        Dim Cmd As String
        Dim blnFinished As Boolean

        If strKey.Length <= 0 Then strKey = Me.strMaterialNo
        If strKey.Length <= 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If

        blnFinished = False
        If G_objService.DB_IsConnect Then
            ' SubCheckDelete has already set the refusal text. Returning here skips L1, so no
            ' runtime error text is appended to it.
            If SubCheckDelete(strKey) = False Then Return False

            ' The package linked through MTMaterial.WMSPackageID is deleted first, while the
            ' material row still exists for the join. The second statement removes package rows
            ' keyed by the material number, and the material row goes last. Quotes in the key are
            ' doubled in each statement.
            Cmd = "Delete WMSMTPackage From WMSMTPackage,MTMaterial Where WMSMTPackage.WMSPackageID=MTMaterial.WMSPackageID And WMSMTPackage.WMSPackageID>0 And MTMaterial.MaterialNo= '" & Replace(strKey, "'", "''") & "'" & vbCrLf
            Cmd = Cmd + "Delete WMSMTPackage Where MaterialNo= '" & Replace(strKey, "'", "''") & "'" & vbCrLf
            Cmd = Cmd + "Delete MTMaterial Where MaterialNo= '" & Replace(strKey, "'", "''") & "'"
            ' All three statements go to the server in one call, separated by line breaks.
            If G_objService.DB_ExecUpdateSQL(Cmd, False) = True Then
                Me.lObjStatus = SysConst.SysObjStatusConstants.ObjStatusNone
                blnFinished = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            blnFinished = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' ClearData runs only after a successful delete, so after a refusal or failure the object
        ' keeps its values and status.
        Call ClearData()
        Return blnFinished
L1:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Copies every column of the matching MTMaterial row into the fields, using SB_MyTrim for
    ''' text, SB_MyVal for numbers and DB_MyDate for MakingDate. It bypasses the setters, so
    ''' ChangeObjStatus is not involved, and LoadFromDB sets the status afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim rsTmp As Recordset
        Dim blnFinished As Boolean

        ' Quotes in the key are doubled before it is placed inside the literal.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From MTMaterial Where MaterialNo = '" & Replace(strKey, "'", "''") & "'", False)
        ' When no row exists, Exit Function returns the default False before any field has
        ' changed.
        If rsTmp.EOF Then
            blnFinished = False
            rsTmp.Close()
            Exit Function
        End If
        blnFinished = True
        Me.strMaterialNo = strKey
        ' Each Fields name must match an MTMaterial column. A missing column raises an error,
        ' which lands in L0 and makes the load fail.
        Me.strMaterialNameC = G_objService.SB_MyTrim(rsTmp.Fields("MaterialNameC").Value)
        Me.strMaterialNameE = G_objService.SB_MyTrim(rsTmp.Fields("MaterialNameE").Value)
        Me.strRemberCode = G_objService.SB_MyTrim(rsTmp.Fields("RemberCode").Value)
        Me.lUnitType = G_objService.SB_MyVal(rsTmp.Fields("UnitType").Value)
        Me.cUnitPrice = G_objService.SB_MyVal(rsTmp.Fields("UnitPrice").Value)
        Me.strStyleName = G_objService.SB_MyTrim(rsTmp.Fields("StyleName").Value)
        Me.lValidFlag = G_objService.SB_MyVal(rsTmp.Fields("ValidFlag").Value)
        Me.lDeleteFlag = G_objService.SB_MyVal(rsTmp.Fields("DeleteFlag").Value)
        Me.strNote = G_objService.SB_MyTrim(rsTmp.Fields("Note").Value)
        Me.lSubLevel = G_objService.SB_MyVal(rsTmp.Fields("SubLevel").Value)
        Me.strFatherNo = G_objService.SB_MyTrim(rsTmp.Fields("FatherNo").Value)
        Me.strStandarCode = G_objService.SB_MyTrim(rsTmp.Fields("StandarCode").Value)
        Me.strBuyerCode = G_objService.SB_MyTrim(rsTmp.Fields("BuyerCode").Value)
        Me.strVendorCode = G_objService.SB_MyTrim(rsTmp.Fields("VendorCode").Value)
        Me.strTraderCode = G_objService.SB_MyTrim(rsTmp.Fields("TraderCode").Value)
        Me.lAlertMax = G_objService.SB_MyVal(rsTmp.Fields("AlertMax").Value)
        Me.lAlertMin = G_objService.SB_MyVal(rsTmp.Fields("AlertMin").Value)
        Me.strMaterialBarCode = G_objService.SB_MyTrim(rsTmp.Fields("MaterialBarCode").Value)
        Me.strLableName = G_objService.SB_MyTrim(rsTmp.Fields("LableName").Value)
        Me.lMaterialType = G_objService.SB_MyVal(rsTmp.Fields("MaterialType").Value)
        Me.lKeepDay = G_objService.SB_MyVal(rsTmp.Fields("KeepDay").Value)
        Me.lKeepTempliture = G_objService.SB_MyVal(rsTmp.Fields("KeepTempliture").Value)
        Me.lMixPackageType = G_objService.SB_MyVal(rsTmp.Fields("MixPackageType").Value)
        Me.strCargoDesc = G_objService.SB_MyTrim(rsTmp.Fields("CargoDesc").Value)
        Me.strCargoMark = G_objService.SB_MyTrim(rsTmp.Fields("CargoMark").Value)
        Me.strCargoPackage = G_objService.SB_MyTrim(rsTmp.Fields("CargoPackage").Value)
        Me.lCurrencyType = G_objService.SB_MyVal(rsTmp.Fields("CurrencyType").Value)
        Me.cSellUnitPrice = G_objService.SB_MyVal(rsTmp.Fields("SellUnitPrice").Value)
        Me.lSellCurrencyType = G_objService.SB_MyVal(rsTmp.Fields("SellCurrencyType").Value)
        Me.strColorName = G_objService.SB_MyTrim(rsTmp.Fields("ColorName").Value)
        Me.strCustomerNo = G_objService.SB_MyTrim(rsTmp.Fields("CustomerNo").Value)
        Me.lPCSPerPallet = G_objService.SB_MyVal(rsTmp.Fields("PCSPerPallet").Value)
        Me.lWMSPackageID = G_objService.SB_MyVal(rsTmp.Fields("WMSPackageID").Value)
        ' The package is loaded only when the stored ID is positive. For 0 or -1, oWMSPackage
        ' keeps whatever it held before this call.
        If Me.lWMSPackageID > 0 Then
            Me.oWMSPackage.LoadFromDB(Me.lWMSPackageID)
        End If
        Me.strCargoStyleNo = G_objService.SB_MyTrim(rsTmp.Fields("CargoStyleNo").Value)
        Me.strCargoCodeNo = G_objService.SB_MyTrim(rsTmp.Fields("CargoCodeNo").Value)
        Me.cPriceBuy = G_objService.SB_MyVal(rsTmp.Fields("PriceBuy").Value)
        Me.cPriceSale = G_objService.SB_MyVal(rsTmp.Fields("PriceSale").Value)
        Me.lOrderIndex = G_objService.SB_MyVal(rsTmp.Fields("OrderIndex").Value)
        Me.lTolWtType = G_objService.SB_MyVal(rsTmp.Fields("TolWtType").Value)
        Me.lMixPkgFlag = G_objService.SB_MyVal(rsTmp.Fields("MixPkgFlag").Value)
        Me.lCustomType = G_objService.SB_MyVal(rsTmp.Fields("CustomType").Value)
        Me.lSeriBarCodeFlag = G_objService.SB_MyVal(rsTmp.Fields("SeriBarCodeFlag").Value)
        Me.strBUName = G_objService.SB_MyTrim(rsTmp.Fields("BUName").Value)
        Me.strSBUName = G_objService.SB_MyTrim(rsTmp.Fields("SBUName").Value)
        Me.cDensity = G_objService.SB_MyVal(rsTmp.Fields("Density").Value)
        Me.strCASCode = G_objService.SB_MyTrim(rsTmp.Fields("CASCode").Value)
        Me.lBizType = G_objService.SB_MyVal(rsTmp.Fields("BizType").Value)
        Me.lRiskManagement = G_objService.SB_MyVal(rsTmp.Fields("RiskManagement").Value)
        Me.strTranceCondition = G_objService.SB_MyTrim(rsTmp.Fields("TranceCondition").Value)
        Me.lDangerDocIndex = G_objService.SB_MyVal(rsTmp.Fields("DangerDocIndex").Value)
        Me.strUNCode = G_objService.SB_MyTrim(rsTmp.Fields("UNCode").Value)
        Me.strSectionNo = G_objService.SB_MyTrim(rsTmp.Fields("SectionNo").Value)

        Me.strMTaLoadingProvinceNo = G_objService.SB_MyTrim(rsTmp.Fields("MTaLoadingProvinceNo").Value)
        Me.strMTaLoadingCityNo = G_objService.SB_MyTrim(rsTmp.Fields("MTaLoadingCityNo").Value)
        Me.strMTaLoadingAreaNo = G_objService.SB_MyTrim(rsTmp.Fields("MTaLoadingAreaNo").Value)
        Me.strMTaLoadingDestination = G_objService.SB_MyTrim(rsTmp.Fields("MTaLoadingDestination").Value)
        Me.strMTaDeliveryProvinceNo = G_objService.SB_MyTrim(rsTmp.Fields("MTaDeliveryProvinceNo").Value)
        Me.strMTaDeliveryCityNo = G_objService.SB_MyTrim(rsTmp.Fields("MTaDeliveryCityNo").Value)
        Me.strMTaDeliveryAreaNo = G_objService.SB_MyTrim(rsTmp.Fields("MTaDeliveryAreaNo").Value)
        Me.strMTaDeliveryDestination = G_objService.SB_MyTrim(rsTmp.Fields("MTaDeliveryDestination").Value)
        Me.strMatLinerNo = G_objService.SB_MyTrim(rsTmp.Fields("MatLinerNo").Value)
        Me.lCombineFlag = G_objService.SB_MyVal(rsTmp.Fields("CombineFlag").Value)
        Me.lVirtualFlag = G_objService.SB_MyVal(rsTmp.Fields("VirtualFlag").Value)
        Me.lScanAddFlag = G_objService.SB_MyVal(rsTmp.Fields("ScanAddFlag").Value)

        Me.strMatLocationNo = G_objService.SB_MyTrim(rsTmp.Fields("MatLocationNo").Value)
        Me.strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
        Me.strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        ' MakingDate is the one column converted through DB_MyDate rather than SB_MyVal or
        ' SB_MyTrim.
        Me.dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)

        Me.strMatCountryNo = G_objService.SB_MyTrim(rsTmp.Fields("MatCountryNo").Value)
        Me.strMatHSCode = G_objService.SB_MyTrim(rsTmp.Fields("MatHSCode").Value)
        Me.cAlertPickMax = G_objService.SB_MyVal(rsTmp.Fields("AlertPickMax").Value)
        Me.cAlertPickMin = G_objService.SB_MyVal(rsTmp.Fields("AlertPickMin").Value)

        rsTmp.Close()
        Return blnFinished
L0:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is open, because the error may come from
        ' DB_ExecSelectSQL itself before rsTmp is assigned.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets every column except MaterialNo, which selects the row. Text goes
    ''' through SB_FormatSQLString inside single quotes, numbers are concatenated as they convert to
    ''' text, and MakingDate uses the pattern yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim Cmd As String
        
        Cmd = "Update MTMaterial Set "
        Cmd = Cmd & "MaterialNameC='" & G_objService.SB_FormatSQLString(Me.strMaterialNameC) & "',"
        Cmd = Cmd & "MaterialNameE='" & G_objService.SB_FormatSQLString(Me.strMaterialNameE) & "',"
        Cmd = Cmd & "RemberCode='" & G_objService.SB_FormatSQLString(Me.strRemberCode) & "',"
        Cmd = Cmd & "UnitType=" & Me.lUnitType & ","
        Cmd = Cmd & "UnitPrice=" & Me.cUnitPrice & ","
        Cmd = Cmd & "StyleName='" & G_objService.SB_FormatSQLString(Me.strStyleName) & "',"
        Cmd = Cmd & "ValidFlag=" & Me.lValidFlag & ","
        Cmd = Cmd & "DeleteFlag=" & Me.lDeleteFlag & ","
        Cmd = Cmd & "Note='" & G_objService.SB_FormatSQLString(Me.strNote) & "',"
        Cmd = Cmd & "SubLevel=" & Me.lSubLevel & ","
        Cmd = Cmd & "FatherNo='" & G_objService.SB_FormatSQLString(Me.strFatherNo) & "',"
        Cmd = Cmd & "StandarCode='" & G_objService.SB_FormatSQLString(Me.strStandarCode) & "',"
        Cmd = Cmd & "BuyerCode='" & G_objService.SB_FormatSQLString(Me.strBuyerCode) & "',"
        Cmd = Cmd & "VendorCode='" & G_objService.SB_FormatSQLString(Me.strVendorCode) & "',"
        Cmd = Cmd & "TraderCode='" & G_objService.SB_FormatSQLString(Me.strTraderCode) & "',"
        Cmd = Cmd & "AlertMax=" & Me.lAlertMax & ","
        Cmd = Cmd & "AlertMin=" & Me.lAlertMin & ","
        Cmd = Cmd & "MaterialBarCode='" & G_objService.SB_FormatSQLString(Me.strMaterialBarCode) & "',"
        Cmd = Cmd & "LableName='" & G_objService.SB_FormatSQLString(Me.strLableName) & "',"
        Cmd = Cmd & "MaterialType=" & Me.lMaterialType & ","
        Cmd = Cmd & "KeepDay=" & Me.lKeepDay & ","
        Cmd = Cmd & "KeepTempliture=" & Me.lKeepTempliture & ","
        Cmd = Cmd & "MixPackageType=" & Me.lMixPackageType & ","
        Cmd = Cmd & "CargoDesc='" & G_objService.SB_FormatSQLString(Me.strCargoDesc) & "',"
        Cmd = Cmd & "CargoMark='" & G_objService.SB_FormatSQLString(Me.strCargoMark) & "',"
        Cmd = Cmd & "CargoPackage='" & G_objService.SB_FormatSQLString(Me.strCargoPackage) & "',"
        Cmd = Cmd & "CurrencyType=" & Me.lCurrencyType & ","
        Cmd = Cmd & "SellUnitPrice=" & Me.cSellUnitPrice & ","
        Cmd = Cmd & "SellCurrencyType=" & Me.lSellCurrencyType & ","
        Cmd = Cmd & "ColorName='" & G_objService.SB_FormatSQLString(Me.strColorName) & "',"
        Cmd = Cmd & "CustomerNo='" & G_objService.SB_FormatSQLString(Me.strCustomerNo) & "',"
        Cmd = Cmd & "PCSPerPallet=" & Me.lPCSPerPallet & ","
        Cmd = Cmd & "WMSPackageID=" & Me.lWMSPackageID & ","
        Cmd = Cmd & "CargoStyleNo='" & G_objService.SB_FormatSQLString(Me.strCargoStyleNo) & "',"
        Cmd = Cmd & "CargoCodeNo='" & G_objService.SB_FormatSQLString(Me.strCargoCodeNo) & "',"
        Cmd = Cmd & "PriceBuy=" & Me.cPriceBuy & ","
        Cmd = Cmd & "PriceSale=" & Me.cPriceSale & ","
        Cmd = Cmd & "OrderIndex=" & Me.lOrderIndex & ","
        Cmd = Cmd & "TolWtType=" & Me.lTolWtType & ","
        Cmd = Cmd & "MixPkgFlag=" & Me.lMixPkgFlag & ","
        Cmd = Cmd & "CustomType=" & Me.lCustomType & ","
        Cmd = Cmd & "SeriBarCodeFlag=" & Me.lSeriBarCodeFlag & ","
        Cmd = Cmd & "BUName='" & G_objService.SB_FormatSQLString(Me.strBUName) & "',"
        Cmd = Cmd & "SBUName='" & G_objService.SB_FormatSQLString(Me.strSBUName) & "',"
        Cmd = Cmd & "Density=" & Me.cDensity & ","
        Cmd = Cmd & "CASCode='" & G_objService.SB_FormatSQLString(Me.strCASCode) & "',"
        Cmd = Cmd & "BizType=" & Me.lBizType & ","
        Cmd = Cmd & "RiskManagement=" & Me.lRiskManagement & ","
        Cmd = Cmd & "TranceCondition='" & G_objService.SB_FormatSQLString(Me.strTranceCondition) & "',"
        Cmd = Cmd & "DangerDocIndex=" & Me.lDangerDocIndex & ","
        Cmd = Cmd & "UNCode='" & G_objService.SB_FormatSQLString(Me.strUNCode) & "',"
        Cmd = Cmd & "DepartmentNo='" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        Cmd = Cmd & "SectionNo='" & G_objService.SB_FormatSQLString(Me.strSectionNo) & "',"
        Cmd = Cmd & "MakingPersonNo='" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        ' The date is written as a quoted literal in year-month-day order with a 24-hour time.
        Cmd = Cmd & "MakingDate='" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        Cmd = Cmd & "MTaLoadingProvinceNo='" & G_objService.SB_FormatSQLString(Me.strMTaLoadingProvinceNo) & "',"
        Cmd = Cmd & "MTaLoadingCityNo='" & G_objService.SB_FormatSQLString(Me.strMTaLoadingCityNo) & "',"
        Cmd = Cmd & "MTaLoadingAreaNo='" & G_objService.SB_FormatSQLString(Me.strMTaLoadingAreaNo) & "',"
        Cmd = Cmd & "MTaLoadingDestination='" & G_objService.SB_FormatSQLString(Me.strMTaLoadingDestination) & "',"
        Cmd = Cmd & "MTaDeliveryProvinceNo='" & G_objService.SB_FormatSQLString(Me.strMTaDeliveryProvinceNo) & "',"
        Cmd = Cmd & "MTaDeliveryCityNo='" & G_objService.SB_FormatSQLString(Me.strMTaDeliveryCityNo) & "',"
        Cmd = Cmd & "MTaDeliveryAreaNo='" & G_objService.SB_FormatSQLString(Me.strMTaDeliveryAreaNo) & "',"
        Cmd = Cmd & "MTaDeliveryDestination='" & G_objService.SB_FormatSQLString(Me.strMTaDeliveryDestination) & "',"
        Cmd = Cmd & "MatLinerNo='" & G_objService.SB_FormatSQLString(Me.strMatLinerNo) & "',"
        Cmd = Cmd & "CombineFlag=" & Me.lCombineFlag & ","
        Cmd = Cmd & "VirtualFlag=" & Me.lVirtualFlag & ","
        Cmd = Cmd & "ScanAddFlag=" & Me.lScanAddFlag & ","
        Cmd = Cmd & "MatLocationNo='" & G_objService.SB_FormatSQLString(Me.strMatLocationNo) & "',"
        Cmd = Cmd & "MatCountryNo='" & G_objService.SB_FormatSQLString(Me.strMatCountryNo) & "',"
        Cmd = Cmd & "MatHSCode='" & G_objService.SB_FormatSQLString(Me.strMatHSCode) & "',"
        Cmd = Cmd & "AlertPickMax=" & Me.cAlertPickMax & ","
        ' The last assignment has no trailing comma, so the WHERE clause can follow directly.
        Cmd = Cmd & "AlertPickMin=" & Me.cAlertPickMin & ""

        ' Matches on the current strMaterialNo with quotes doubled, so changing MaterialNo before
        ' saving points the update at that other number.
        Cmd = Cmd & " Where MaterialNo='" & Replace(Me.strMaterialNo, "'", "''") & "'"
        Return Cmd
    End Function

    ''' <summary>
    ''' Builds the INSERT. The column list and the Values list must stay in the same order, one
    ''' value per column, MaterialNo included. A new field has to be added at the matching position
    ''' in both lists, and also in GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim Cmd As String

        Cmd = "Insert Into MTMaterial ("
        Cmd = Cmd & "MaterialNo,"
        Cmd = Cmd & "MaterialNameC,"
        Cmd = Cmd & "MaterialNameE,"
        Cmd = Cmd & "RemberCode,"
        Cmd = Cmd & "UnitType,"
        Cmd = Cmd & "UnitPrice,"
        Cmd = Cmd & "StyleName,"
        Cmd = Cmd & "ValidFlag,"
        Cmd = Cmd & "DeleteFlag,"
        Cmd = Cmd & "Note,"
        Cmd = Cmd & "SubLevel,"
        Cmd = Cmd & "FatherNo,"
        Cmd = Cmd & "StandarCode,"
        Cmd = Cmd & "BuyerCode,"
        Cmd = Cmd & "VendorCode,"
        Cmd = Cmd & "TraderCode,"
        Cmd = Cmd & "AlertMax,"
        Cmd = Cmd & "AlertMin,"
        Cmd = Cmd & "MaterialBarCode,"
        Cmd = Cmd & "LableName,"
        Cmd = Cmd & "MaterialType,"
        Cmd = Cmd & "KeepDay,"
        Cmd = Cmd & "KeepTempliture,"
        Cmd = Cmd & "MixPackageType,"
        Cmd = Cmd & "CargoDesc,"
        Cmd = Cmd & "CargoMark,"
        Cmd = Cmd & "CargoPackage,"
        Cmd = Cmd & "CurrencyType,"
        Cmd = Cmd & "SellUnitPrice,"
        Cmd = Cmd & "SellCurrencyType,"
        Cmd = Cmd & "ColorName,"
        Cmd = Cmd & "CustomerNo,"
        Cmd = Cmd & "PCSPerPallet,"
        Cmd = Cmd & "WMSPackageID,"
        Cmd = Cmd & "CargoStyleNo,"
        Cmd = Cmd & "CargoCodeNo,"
        Cmd = Cmd & "PriceBuy,"
        Cmd = Cmd & "PriceSale,"
        Cmd = Cmd & "OrderIndex,"
        Cmd = Cmd & "TolWtType,"
        Cmd = Cmd & "MixPkgFlag,"
        Cmd = Cmd & "CustomType,"
        Cmd = Cmd & "SeriBarCodeFlag,"
        Cmd = Cmd & "BUName,"
        Cmd = Cmd & "SBUName,"
        Cmd = Cmd & "Density,"
        Cmd = Cmd & "CASCode,"
        Cmd = Cmd & "BizType,"
        Cmd = Cmd & "RiskManagement,"
        Cmd = Cmd & "TranceCondition,"
        Cmd = Cmd & "DangerDocIndex,"
        Cmd = Cmd & "UNCode,"
        Cmd = Cmd & "DepartmentNo,"
        Cmd = Cmd & "SectionNo,"
        Cmd = Cmd & "MakingPersonNo,"
        Cmd = Cmd & "MakingDate,"

        Cmd = Cmd & "MTaLoadingProvinceNo,"
        Cmd = Cmd & "MTaLoadingCityNo,"
        Cmd = Cmd & "MTaLoadingAreaNo,"
        Cmd = Cmd & "MTaLoadingDestination,"
        Cmd = Cmd & "MTaDeliveryProvinceNo,"
        Cmd = Cmd & "MTaDeliveryCityNo,"
        Cmd = Cmd & "MTaDeliveryAreaNo,"
        Cmd = Cmd & "MTaDeliveryDestination,"
        Cmd = Cmd & "MatLinerNo,"
        Cmd = Cmd & "CombineFlag,"
        Cmd = Cmd & "VirtualFlag,"
        Cmd = Cmd & "ScanAddFlag,"
        Cmd = Cmd & "MatLocationNo,"
        Cmd = Cmd & "MatCountryNo,"
        Cmd = Cmd & "MatHSCode,"
        Cmd = Cmd & "AlertPickMax,"
        Cmd = Cmd & "AlertPickMin"

        ' The values begin here and follow the column list above position by position, starting
        ' with the number drawn in SaveToDB.
        Cmd = Cmd & ") Values("
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMaterialNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMaterialNameC) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMaterialNameE) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strRemberCode) & "',"
        Cmd = Cmd & "" & Me.lUnitType & ","
        Cmd = Cmd & "" & Me.cUnitPrice & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strStyleName) & "',"
        Cmd = Cmd & "" & Me.lValidFlag & ","
        Cmd = Cmd & "" & Me.lDeleteFlag & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strNote) & "',"
        Cmd = Cmd & "" & Me.lSubLevel & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strFatherNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strStandarCode) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strBuyerCode) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strVendorCode) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strTraderCode) & "',"
        Cmd = Cmd & "" & Me.lAlertMax & ","
        Cmd = Cmd & "" & Me.lAlertMin & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMaterialBarCode) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strLableName) & "',"
        Cmd = Cmd & "" & Me.lMaterialType.ToString & ","
        Cmd = Cmd & "" & Me.lKeepDay & ","
        Cmd = Cmd & "" & Me.lKeepTempliture & ","
        Cmd = Cmd & "" & Me.lMixPackageType & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strCargoDesc) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strCargoMark) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strCargoPackage) & "',"
        Cmd = Cmd & "" & Me.lCurrencyType & ","
        Cmd = Cmd & "" & Me.cSellUnitPrice & ","
        Cmd = Cmd & "" & Me.lSellCurrencyType & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strColorName) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strCustomerNo) & "',"
        Cmd = Cmd & "" & Me.lPCSPerPallet & ","
        Cmd = Cmd & "" & Me.lWMSPackageID & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strCargoStyleNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strCargoCodeNo) & "',"
        Cmd = Cmd & "" & Me.cPriceBuy & ","
        Cmd = Cmd & "" & Me.cPriceSale & ","
        Cmd = Cmd & "" & Me.lOrderIndex & ","
        Cmd = Cmd & "" & Me.lTolWtType & ","
        Cmd = Cmd & "" & Me.lMixPkgFlag & ","
        Cmd = Cmd & "" & Me.lCustomType & ","
        Cmd = Cmd & "" & Me.lSeriBarCodeFlag & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strBUName) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strSBUName) & "',"
        Cmd = Cmd & "" & Me.cDensity & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strCASCode) & "',"
        Cmd = Cmd & "" & Me.lBizType & ","
        Cmd = Cmd & "" & Me.lRiskManagement & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strTranceCondition) & "',"
        Cmd = Cmd & "" & Me.lDangerDocIndex & ","
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strUNCode) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strSectionNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        ' Same date pattern as the update, so both paths store MakingDate in one form.
        Cmd = Cmd & "'" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMTaLoadingProvinceNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMTaLoadingCityNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMTaLoadingAreaNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMTaLoadingDestination) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMTaDeliveryProvinceNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMTaDeliveryCityNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMTaDeliveryAreaNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMTaDeliveryDestination) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMatLinerNo) & "',"
        Cmd = Cmd & "" & Me.lCombineFlag & ","
        Cmd = Cmd & "" & Me.lVirtualFlag & ","
        Cmd = Cmd & "" & Me.lScanAddFlag & ","

        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMatLocationNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMatCountryNo) & "',"
        Cmd = Cmd & "'" & G_objService.SB_FormatSQLString(Me.strMatHSCode) & "',"
        Cmd = Cmd & "" & Me.cAlertPickMax & ","
        Cmd = Cmd & "" & Me.cAlertPickMin & ""

        Cmd = Cmd & ")"
        Return Cmd
    End Function

    ''' <summary>
    ''' Resets every field to the defaults a new material starts from and sets status None. It is
    ''' called by the constructor, by failed loads and by successful deletes, and it also resets the
    ''' held package.
    ''' </summary>
    Public Sub ClearData()
        Me.lObjStatus = SysConst.SysObjStatusConstants.ObjStatusNone
        Me.strMaterialNo = ""
        Me.strMaterialNameC = ""
        Me.strMaterialNameE = ""
        Me.strRemberCode = ""
        Me.lUnitType = 0
        Me.cUnitPrice = 0
        Me.strStyleName = ""
        Me.lValidFlag = 1
        Me.lDeleteFlag = 0
        Me.strNote = ""
        Me.lSubLevel = 0
        Me.strFatherNo = ""
        Me.strStandarCode = ""
        Me.strBuyerCode = ""
        Me.strVendorCode = ""
        Me.strTraderCode = ""
        Me.lAlertMax = 0
        Me.lAlertMin = 0
        Me.strMaterialBarCode = ""
        Me.strLableName = ""
        Me.lMaterialType = -1
        Me.lKeepDay = 0
        Me.lKeepTempliture = 0
        Me.lMixPackageType = 0
        Me.strCargoDesc = ""
        Me.strCargoMark = ""
        Me.strCargoPackage = ""
        Me.lCurrencyType = 0
        Me.cSellUnitPrice = 0
        Me.lSellCurrencyType = 0
        Me.strColorName = ""
        Me.strCustomerNo = ""
        Me.lPCSPerPallet = 1
        ' -1 marks that there is no package yet, which SubMakeWMSPackage tests with a
        ' less-than-zero check.
        Me.lWMSPackageID = -1
        Me.strCargoStyleNo = ""
        Me.strCargoCodeNo = ""
        Me.cPriceBuy = 0
        Me.cPriceSale = 0
        Me.lOrderIndex = 0
        Me.lTolWtType = 0
        Me.lMixPkgFlag = 0
        Me.lCustomType = 0
        Me.lSeriBarCodeFlag = 0
        Me.strBUName = ""
        Me.strSBUName = ""
        Me.cDensity = 0
        Me.strCASCode = ""
        Me.lBizType = 0
        Me.lRiskManagement = 0
        Me.strTranceCondition = ""
        Me.lDangerDocIndex = 0
        Me.strUNCode = ""

        Me.strDepartmentNo = ""
        Me.strSectionNo = ""
        Me.strMakingPersonNo = ""
        ' The string converts to a Date. Because it is earlier than 1910-01-01, SubCheckData
        ' replaces it with Now on save.
        Me.dtMakingDate = "1900-01-01"

        Me.strMTaLoadingProvinceNo = ""
        Me.strMTaLoadingCityNo = ""
        Me.strMTaLoadingAreaNo = ""
        Me.strMTaLoadingDestination = ""
        Me.strMTaDeliveryProvinceNo = ""
        Me.strMTaDeliveryCityNo = ""
        Me.strMTaDeliveryAreaNo = ""
        Me.strMTaDeliveryDestination = ""
        Me.strMatLinerNo = ""
        Me.lCombineFlag = 0
        Me.lVirtualFlag = 0
        Me.lScanAddFlag = 0
        Me.strMatLocationNo = ""
        Me.strMatCountryNo = ""
        Me.strMatHSCode = ""
        Me.cAlertPickMax = 0
        Me.cAlertPickMin = 0
       
        Call Me.oWMSPackage.ClearData(False)
        Return
    End Sub

    Private Sub SetDefaultNew()
        Call Me.ClearData()
        Return
    End Sub

    ''' <summary>
    ''' Only a Saved object moves to Modified. New stays New so the insert path still runs, Modified
    ''' stays Modified, and None stays None, so setters do not flag cleared or copied objects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case SysConst.SysObjStatusConstants.ObjStatusNone
                Return
            Case SysConst.SysObjStatusConstants.ObjStatusModified
                Return
            Case SysConst.SysObjStatusConstants.ObjStatusSaved
                Me.lObjStatus = SysConst.SysObjStatusConstants.ObjStatusModified
            Case SysConst.SysObjStatusConstants.ObjStatusNone
                Return
            Case Else
                Return
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when any MTMaterial row already has strNo, and closes the recordset on both
    ''' paths.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsTemp As Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where MaterialNo='" & Replace(strNo, "'", "''") & "'", False)
        If rsTemp.EOF Then
            rsTemp.Close()
            Return False
        Else
            rsTemp.Close()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Creates a package row only when this material has none yet (ID below 0) and the system value
    ''' read with key 19500 converts to a positive number. A successful package save copies the new
    ''' ID into lWMSPackageID for the INSERT. A failed one leaves the ID at -1, and the material is
    ''' still inserted.
    ''' </summary>
    Private Sub SubMakeWMSPackage()
        If Me.lWMSPackageID < 0 And G_objService.SB_MyVal(G_objService.DB_GetSystemValue(19500)) > 0 Then
            If Me.oWMSPackage.SaveToDB Then
                Me.lWMSPackageID = Me.oWMSPackage.WMSPackageID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Links a material to a customer by saving a new TsMatCustomer row, after checking that no row
    ''' already pairs the same MaterialNo and CustomerNo. It uses only this object's service and
    ''' error message, not its material fields.
    ''' </summary>
    Public Function MakeAddCustomer(ByVal strMyMaterialNo As String, ByVal strMyObjectNo As String) As Boolean
        Dim rsTemp As Recordset
        Dim strSql As String
        Dim objTmp As New TsMatCustomer

        strSql = "Select TsMatCustomerID From TsMatCustomer Where MaterialNo='" & Replace(strMyMaterialNo, "'", "''") & "' And CustomerNo='" & Replace(strMyObjectNo, "'", "''") & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
        ' A duplicate pair returns False with a message before any row is created.
        If Not rsTemp.EOF Then
            strErrorMsg = "此商品已经对应过该客户，不可重复添加!"
            rsTemp.Close()
            Return False
        End If
        rsTemp.Close()

        objTmp.SetService(G_objService)
        objTmp.MaterialNo = strMyMaterialNo
        objTmp.CustomerNo = strMyObjectNo
        objTmp.ValidFlag = 1
        ' Stamped with the current time, and with the parameter read with key 101 as maker, the
        ' same source SubCheckData uses for materials.
        objTmp.MakingDate = Now
        objTmp.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' Returns the TsMatCustomer save result. Nothing here copies that object's error text into
        ' this object's ErrorMessage.
        Return objTmp.SaveToDB()
    End Function


    ''' <summary>
    ''' Same pattern as MakeAddCustomer, applied to TsMatCustom. The duplicate check filters on
    ''' CusMaterialNo and CustomNo, and the new row stores the number passed in as CusCustomerNo.
    ''' </summary>
    Public Function MakeAddCustom(ByVal strMyMaterialNo As String, ByVal strMyCustomNo As String) As Boolean
        Dim rsTemp As Recordset
        Dim strSql As String
        Dim objTmp As New TsMatCustom
        strSql = "Select TsMatCustomID From TsMatCustom Where CusMaterialNo='" & Replace(strMyMaterialNo, "'", "''") & "' And CustomNo='" & Replace(strMyCustomNo, "'", "''") & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not rsTemp.EOF Then
            strErrorMsg = "此商品已经对应过该口岸，不可重复添加!"
            rsTemp.Close()
            Return False
        End If
        rsTemp.Close()

        objTmp.SetService(G_objService)
        objTmp.CusMaterialNo = strMyMaterialNo
        objTmp.CusCustomerNo = strMyCustomNo
        objTmp.ValidFlag = 1
        objTmp.MakingDate = Now
        objTmp.MakingPersonNo = G_objService.LG_GetParaStr(101)
        Return objTmp.SaveToDB()
    End Function

    ''' <summary>
    ''' Below 10, lType works on strMyMaterialNo alone: 0 recomputes the average buy price, 1 the
    ''' average sale price, 2 both, and any other value below 10 does nothing. From 10 up it walks
    ''' every material with ValidFlag 1 and ignores strMyMaterialNo: 10 runs the buy average, 11 the
    ''' sale average and 12 both. A larger value runs the query but changes nothing.
    ''' </summary>
    Public Sub MakeCacuAvtPri(ByVal lType As Integer, ByVal strMyMaterialNo As String)
        Dim rsTemp As Recordset
        Dim strSql As String
        If lType < 10 Then
            If lType = 0 Then Call SubGetPriAvgCost(strMyMaterialNo)
            If lType = 1 Then Call SubGetPriAvgSale(strMyMaterialNo, True)
            If lType = 2 Then
                Call SubGetPriAvgCost(strMyMaterialNo)
                Call SubGetPriAvgSale(strMyMaterialNo, True)
            End If
            ' Returns before the list of materials is queried, so a single-material call never
            ' reads the whole table.
            Return
        End If

        strSql = "Select MaterialNo From MTMaterial Where ValidFlag=1"
        rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)

        If lType = 10 Then
            While Not rsTemp.EOF
                ' Each call also overwrites Me.cPriceBuy. After the loop it holds the average of
                ' the last listed material that had stock, whichever record this object was loaded
                ' with.
                Call SubGetPriAvgCost(G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value))
                rsTemp.MoveNext()
            End While
        End If
        If lType = 11 Then
            While Not rsTemp.EOF
                Call SubGetPriAvgSale(G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo")), True)
                rsTemp.MoveNext()
            End While
        End If
        If lType = 12 Then
            While Not rsTemp.EOF
                Call SubGetPriAvgCost(G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo")))
                ' The buy average runs before the sale average for each material, and both write
                ' to MTMaterial at once rather than through SaveToDB.
                Call SubGetPriAvgSale(G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo")), True)
                rsTemp.MoveNext()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Averages the buy price over stock still on hand. For each confirmed inbound line whose
    ''' remaining quantity (InItemQty minus InItemOutQty) is above zero, it sums that quantity and
    ''' that quantity times InItemPri, then divides. For example, 10 left at 2.00 and 5 left at 3.50
    ''' give 15 and 37.50, so PriceBuy becomes 2.50.
    ''' </summary>
    Private Sub SubGetPriAvgCost(ByVal strMyMaterialNo As String)
        Dim rsTemp As Recordset
        Dim strSql As String
        ' An empty number returns before any query runs.
        If strMyMaterialNo.Length = 0 Then Return
        strSql = "Select SUM(InItemQty-InItemOutQty) AS StkQty,SUM((InItemQty-InItemOutQty)*InItemPri) AS StkTotalFee,MIN(ProductionDate) AS LastDate,Max(InItemID) AS MaxInItemID from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.ConfirmFlag=1 And (InItemQty-InItemOutQty)>0 And InItemCargoNo='" & Replace(strMyMaterialNo, "'", "''") & "'"

        rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not rsTemp.EOF Then
            ' With no remaining stock the summed quantity is not positive, so the division is
            ' skipped and both Me.cPriceBuy and the stored PriceBuy keep their old values.
            If G_objService.SB_MyVal(rsTemp.Fields("StkQty").Value) > 0 Then
                ' Rounded to two places with halves away from zero, so 10 divided by 3 gives 3.33
                ' and 0.125 gives 0.13.
                Me.cPriceBuy = Round(G_objService.SB_MyVal(rsTemp.Fields("StkTotalFee").Value) / G_objService.SB_MyVal(rsTemp.Fields("StkQty").Value), 2, MidpointRounding.AwayFromZero)
                strSql = "Update MTMaterial Set PriceBuy=" & Me.cPriceBuy & " Where MaterialNo='" & Replace(strMyMaterialNo, "'", "''") & "'" & vbCrLf
                ' Writes straight to MTMaterial for that number, independent of lObjStatus. The
                ' returned flag is not checked.
                G_objService.DB_ExecUpdateSQL(strSql, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Averages the sale price over every outbound pre-item linked to a B2CExpress row for the
    ''' cargo number. Each line's price is weighted by its quantity and, when bExchRate is True,
    ''' also by FeeExchRate. For example, 4 units at 10 with rate 1 and 2 units at 20 with rate 0.5
    ''' give 40 plus 20 over 6 units, so PriceSale becomes 10.00.
    ''' </summary>
    Private Sub SubGetPriAvgSale(ByVal strCargoNo As String, ByVal bExchRate As Boolean)
        Dim rsTemp As Recordset
        Dim strSql As String
        Dim strSales As String = ""
        If bExchRate = True Then
            strSales = "SUM(OutPreItemQty*OutPreItemPri*FeeExchRate)"
        Else
            strSales = "SUM(OutPreItemQty*OutPreItemPri)"
        End If
        ' Reset before the query. When no quantity is found, the in-memory sale price reads 0
        ' while the stored PriceSale is left as it was.
        Me.cPriceSale = 0

        ' Unlike the buy average, this query has no confirmation or remaining-quantity filter;
        ' every linked line counts.
        strSql = "Select SUM(OutPreItemQty) AS StkQty," & strSales & " AS StkTotalFee,MIN(BookingDate) AS LastDate,Max(OutPreItemID) AS MaxInItemID from WMSOutPreItem,B2CExpress Where WMSOutPreItem.ExpressID=B2CExpress.ExpressID And OutPreItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not rsTemp.EOF Then
            If G_objService.SB_MyVal(rsTemp.Fields("StkQty").Value) > 0 Then
                ' Rounding matches the buy average: two places, halves away from zero.
                Me.cPriceSale = Round(G_objService.SB_MyVal(rsTemp.Fields("StkTotalFee").Value) / G_objService.SB_MyVal(rsTemp.Fields("StkQty").Value), 2, MidpointRounding.AwayFromZero)
                strSql = "Update MTMaterial Set PriceSale=" & Me.cPriceSale & " Where MaterialNo='" & Replace(strCargoNo, "'", "''") & "'" & vbCrLf
                G_objService.DB_ExecUpdateSQL(strSql, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Blocks deletion while any WMSInItem line names the material as InItemCargoNo, whatever its
    ''' quantity, and sets the refusal text that Delete returns with.
    ''' </summary>
    Private Function SubCheckDelete(ByVal strKey As String) As Boolean
        Dim rsTemp As Recordset
        Dim strSql As String
        strSql = "Select InItemID From WMSInItem Where InItemCargoNo='" & Replace(strKey, "'", "''") & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not rsTemp.EOF Then
            strErrorMsg = "此货物已经有入库记录，不可删除！"
            rsTemp.Close()
            Return False
        End If
        rsTemp.Close()
        Return True
    End Function

    ''' <summary>
    ''' Normalises values just before an insert or update. A PCSPerPallet or package MinCount of 0
    ''' or below becomes 1, a MakingDate earlier than 1910-01-01 becomes the current time, and an
    ''' empty maker number is filled from the parameter with key 101. For example, an object whose
    ''' PCSPerPallet was set to -3 and whose MakingDate is still the ClearData default is saved with
    ''' 1 and Now.
    ''' </summary>
    Private Sub SubCheckData()
        If Me.lPCSPerPallet <= 0 Then Me.lPCSPerPallet = 1
        If Me.oWMSPackage.MinCount <= 0 Then Me.oWMSPackage.MinCount = 1
        If Me.dtMakingDate < CDate("1910-01-01") Then Me.dtMakingDate = Now
        If Me.strMakingPersonNo.Length = 0 Then Me.strMakingPersonNo = G_objService.LG_GetParaStr(101)
    End Sub
End Class
