' Holds one row of the MTMaterial table in memory, together with the WMSMTPackage record it links
' to, and reads, writes and deletes that row through the shared service object G_objService. A
' caller first sets a connected service with SetService. It then fills the object with LoadFromDB
' or CopyFromDB, or starts from the cleared defaults, edits it through the properties, and calls
' SaveToDB, which inserts or updates according to lObjStatus. Property setters move a saved object
' to the changed state, and that state decides what SaveToDB writes. Further methods link the
' material to TsMatCustomer and TsMatCustom rows and recompute stored average purchase and sale
' prices from stock tables.
Imports System.Math
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Each instance describes one material row. Its database work goes through G_objService, which
''' SetService assigns, and its save behaviour is driven entirely by lObjStatus.
''' </summary>
Public Class MTMaterial
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NEW inserts under a freshly generated number, CHANGED updates, NEWSAVED
    ''' writes nothing, and any other value makes the save fail. ClearData sets NEW, a successful
    ''' load or save sets NEWSAVED, and ChangeObjStatus turns NEWSAVED into CHANGED.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' Holds the text of failures. Failure paths append to it with +, and nothing in this class
    ''' resets it, so messages from several failures on the same instance run together.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. SaveToDB overwrites it with a generated number when inserting, and
    ''' the load, copy and delete methods fall back to it when no key is passed.
    ''' </summary>
    Private strMaterialNo As String '商品编号
    Private strMaterialNameC As String '商品品名
    Private strMaterialNameE As String '商品英文名
    Private strRemberCode As String '助记符
    Private lUnitType As Integer '计量单位
    Private cUnitPrice As Decimal '售价
    Private strStyleName As String '款式
    ''' <summary>
    ''' ClearData starts it at 1, and the batch price run in MakeCacuAvtPri walks only rows whose
    ''' ValidFlag is 1.
    ''' </summary>
    Private lValidFlag As Integer '是否有效
    Private lDeleteFlag As Integer '是否已删除
    Private strNote As String '备注
    Private lSubLevel As Integer '层次
    Private strFatherNo As String '父级编号
    Private strStandarCode As String '秩序册规定编号
    Private strBuyerCode As String '客户方编号
    Private strVendorCode As String '供货商编号
    Private strTraderCode As String '被委托人编号
    Private lAlertMax As Integer '最大库存警报
    Private lAlertMin As Integer '最小库存警报
    Private strMaterialBarCode As String '产品编码
    Private strLableName As String '包装显示品名
    ''' <summary>
    ''' ClearData starts it at -1 rather than 0, so a new record that never sets a type is stored
    ''' with -1.
    ''' </summary>
    Private lMaterialType As Integer '物品类型
    Private lKeepDay As Integer '存放天数
    Private lKeepTempliture As Integer '存放温度
    Private lMixPackageType As Integer '混装方式
    Private strCargoDesc As String '货品描述
    Private strCargoMark As String '唛头
    Private strCargoPackage As String '外包装编号
    Private lCurrencyType As Integer '币别
    Private cSellUnitPrice As Decimal '销售单价
    Private lSellCurrencyType As Integer '销售币别
    Private strColorName As String '颜色
    Private strCustomerNo As String '所属客户编号
    ''' <summary>
    ''' ClearData starts it at 1, and SubCheckData raises any value of zero or less back to 1 before
    ''' every insert or update.
    ''' </summary>
    Private lPCSPerPallet As Integer '每托件数
    ''' <summary>
    ''' Link to the WMSMTPackage row held in oWMSPackage. After ClearData it is -1, meaning no
    ''' package, which lets SubMakeWMSPackage create one on insert. LoadDataFromDB loads the package
    ''' only when this value is above zero.
    ''' </summary>
    Private lWMSPackageID As Integer '仓库装卸编号
    Private strCargoStyleNo As String '货品型号
    Private strCargoCodeNo As String '货品编码
    ''' <summary>
    ''' Besides its setter, SubGetPriAvgCost writes this field directly when it recomputes the
    ''' average cost.
    ''' </summary>
    Private cPriceBuy As Decimal '采购单价
    ''' <summary>
    ''' Besides its setter, SubGetPriAvgSale resets this field to 0 and then may set it directly to
    ''' the recomputed average.
    ''' </summary>
    Private cPriceSale As Decimal '零售单价
    Private lOrderIndex As Integer '弹性排序项
    Private lTolWtType As Integer '总重量计算方法
    Private lMixPkgFlag As Integer '是否混合包装
    Private lCustomType As Integer '商品细分类型
    Private lSeriBarCodeFlag As Integer '专用序列号管理
    Private strBUName As String '商务处
    Private strSBUName As String '分商务处
    Private cDensity As Decimal '密度
    Private strCASCode As String 'CAS编号
    Private lBizType As Integer '商务类型
    Private lRiskManagement As Integer '风险管理
    Private strTranceCondition As String '流向条件
    Private lDangerDocIndex As Integer '危险品资料
    Private strUNCode As String 'UN编号
    Private strDepartmentNo As String '部门编号
    Private strSectionNo As String '课别编号
    Private strMakingPersonNo As String '制表人编号
    ''' <summary>
    ''' ClearData sets it to 1900-01-01, and SubCheckData replaces any date before 1910-01-01 with
    ''' the current time on save. An untouched new record is therefore stored with its save time.
    ''' </summary>
    Private dtMakingDate As Date '制表时间
    Private strMTaLoadingProvinceNo As String '默认发货省编号
    Private strMTaLoadingCityNo As String '默认发货市编号
    Private strMTaLoadingAreaNo As String '默认发货区编号
    Private strMTaLoadingDestination As String '默认发货目的地
    Private strMTaDeliveryProvinceNo As String '默认收货省编号
    Private strMTaDeliveryCityNo As String '默认收货市编号
    Private strMTaDeliveryAreaNo As String '默认收货区编号
    Private strMTaDeliveryDestination As String '默认收货目的地
    Private strMatLinerNo As String '品名编号
    Private lCombineFlag As Integer '合箱标志
    Private lVirtualFlag As Integer '批次属性标志
    Private lScanAddFlag As Integer '扫描添加标志
    Private strMatLocationNo As String '库位编号
    Private strMatCountryNo As String '货品产地编号
    Private strMatHSCode As String '海关商品编号
    Private cAlertPickMax As Decimal '最大出库报警值
    Private cAlertPickMin As Decimal '最小出库报警值

    ''' <summary>
    ''' Package record owned by this material. It is created with the object and gets the same
    ''' service in SetService. It is loaded with the material and cleared with it in ClearData.
    ''' SaveToDB saves it after an update, and SubMakeWMSPackage saves it before an insert.
    ''' </summary>
    Private oWMSPackage As New WMSMTPackage

    ''' <summary>
    ''' A new instance starts in the cleared state: status NEW, default field values and an emptied
    ''' package. SaveToDB on it therefore inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only when it reports a live connection. Otherwise nothing is stored,
    ''' False is returned, and the previously set service stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            ' The package object gets the same service object, so its own loads and saves go
            ' through it too.
            oWMSPackage.SetService(G_objService)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Exposes the edit state that SaveToDB dispatches on. Assigning it directly skips
    ''' ChangeObjStatus. Setting NEWSAVED makes the next SaveToDB write nothing, and setting NEW
    ''' makes it insert a fresh record under a new number.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the accumulated text kept in strErrorMsg; it carries meaning after a method has
    ''' returned False.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Returns the package object held in oWMSPackage; SaveToDB and SubMakeWMSPackage write that
    ''' object's state.
    ''' </summary>
    Public ReadOnly Property Obj_Package() As WMSMTPackage
        Get
            Return oWMSPackage
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one neither compares values nor calls ChangeObjStatus, so
    ''' changing the number alone leaves the state as it was. GetUpdateSQL uses this number in its
    ''' Where clause. On a loaded record, a new number therefore makes the update target the row
    ''' with that number, not the one loaded.
    ''' </summary>
    Public Property MaterialNo() As String
        Get
            Return strMaterialNo
        End Get
        Set(ByVal Value As String)
            strMaterialNo = Value
        End Set
    End Property
    ''' <summary>
    ''' The setters from here on share one pattern: return early when the value is unchanged,
    ''' otherwise store it and call ChangeObjStatus. Example: after a load, assigning the same name
    ''' again leaves the state NEWSAVED, and SaveToDB writes nothing. Assigning a different name
    ''' makes the state CHANGED, and SaveToDB updates the row.
    ''' </summary>
    Public Property MaterialNameC() As String
        Get
            Return strMaterialNameC
        End Get
        Set(ByVal Value As String)
            ' VB string equality treats Nothing and an empty string as equal, so replacing "" with
            ' Nothing counts as no change and the state stays as it is.
            If strMaterialNameC = Value Then Exit Property
            strMaterialNameC = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MaterialNameE() As String
        Get
            Return strMaterialNameE
        End Get
        Set(ByVal Value As String)
            If strMaterialNameE = Value Then Exit Property
            strMaterialNameE = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode = Value Then Exit Property
            strRemberCode = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Numeric setters follow the same rule with exact comparison; for the Decimal ones 0 and 0.00
    ''' count as the same value.
    ''' </summary>
    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType = Value Then Exit Property
            lUnitType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice = Value Then Exit Property
            cUnitPrice = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StyleName() As String
        Get
            Return strStyleName
        End Get
        Set(ByVal Value As String)
            If strStyleName = Value Then Exit Property
            strStyleName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag = Value Then Exit Property
            lDeleteFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If strNote = Value Then Exit Property
            strNote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel = Value Then Exit Property
            lSubLevel = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo = Value Then Exit Property
            strFatherNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode = Value Then Exit Property
            strStandarCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property BuyerCode() As String
        Get
            Return strBuyerCode
        End Get
        Set(ByVal Value As String)
            If strBuyerCode = Value Then Exit Property
            strBuyerCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property VendorCode() As String
        Get
            Return strVendorCode
        End Get
        Set(ByVal Value As String)
            If strVendorCode = Value Then Exit Property
            strVendorCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property TraderCode() As String
        Get
            Return strTraderCode
        End Get
        Set(ByVal Value As String)
            If strTraderCode = Value Then Exit Property
            strTraderCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property AlertMax() As Integer
        Get
            Return lAlertMax
        End Get
        Set(ByVal Value As Integer)
            If lAlertMax = Value Then Exit Property
            lAlertMax = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property AlertMin() As Integer
        Get
            Return lAlertMin
        End Get
        Set(ByVal Value As Integer)
            If lAlertMin = Value Then Exit Property
            lAlertMin = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MaterialBarCode() As String
        Get
            Return strMaterialBarCode
        End Get
        Set(ByVal Value As String)
            If strMaterialBarCode = Value Then Exit Property
            strMaterialBarCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property LableName() As String
        Get
            Return strLableName
        End Get
        Set(ByVal Value As String)
            If strLableName = Value Then Exit Property
            strLableName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MaterialType() As Integer
        Get
            Return lMaterialType
        End Get
        Set(ByVal Value As Integer)
            If lMaterialType = Value Then Exit Property
            lMaterialType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property KeepDay() As Integer
        Get
            Return lKeepDay
        End Get
        Set(ByVal Value As Integer)
            If lKeepDay = Value Then Exit Property
            lKeepDay = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property KeepTempliture() As Integer
        Get
            Return lKeepTempliture
        End Get
        Set(ByVal Value As Integer)
            If lKeepTempliture = Value Then Exit Property
            lKeepTempliture = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MixPackageType() As Integer
        Get
            Return lMixPackageType
        End Get
        Set(ByVal Value As Integer)
            If lMixPackageType = Value Then Exit Property
            lMixPackageType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CargoDesc() As String
        Get
            Return strCargoDesc
        End Get
        Set(ByVal Value As String)
            If strCargoDesc = Value Then Exit Property
            strCargoDesc = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CargoMark() As String
        Get
            Return strCargoMark
        End Get
        Set(ByVal Value As String)
            If strCargoMark = Value Then Exit Property
            strCargoMark = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CargoPackage() As String
        Get
            Return strCargoPackage
        End Get
        Set(ByVal Value As String)
            If strCargoPackage = Value Then Exit Property
            strCargoPackage = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType = Value Then Exit Property
            lCurrencyType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SellUnitPrice() As Decimal
        Get
            Return cSellUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cSellUnitPrice = Value Then Exit Property
            cSellUnitPrice = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SellCurrencyType() As Integer
        Get
            Return lSellCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lSellCurrencyType = Value Then Exit Property
            lSellCurrencyType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ColorName() As String
        Get
            Return strColorName
        End Get
        Set(ByVal Value As String)
            If strColorName = Value Then Exit Property
            strColorName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo = Value Then Exit Property
            strCustomerNo = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' A value of zero or below is accepted here, but SubCheckData turns it into 1 at save time.
    ''' </summary>
    Public Property PCSPerPallet() As Integer
        Get
            Return lPCSPerPallet
        End Get
        Set(ByVal Value As Integer)
            If lPCSPerPallet = Value Then Exit Property
            lPCSPerPallet = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Changing the link here only marks the material changed; oWMSPackage is not reloaded. A
    ''' CHANGED save writes oWMSPackage as it stands.
    ''' </summary>
    Public Property WMSPackageID() As Integer
        Get
            Return lWMSPackageID
        End Get
        Set(ByVal Value As Integer)
            If lWMSPackageID = Value Then Exit Property
            lWMSPackageID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CargoStyleNo() As String
        Get
            Return strCargoStyleNo
        End Get
        Set(ByVal Value As String)
            If strCargoStyleNo = Value Then Exit Property
            strCargoStyleNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CargoCodeNo() As String
        Get
            Return strCargoCodeNo
        End Get
        Set(ByVal Value As String)
            If strCargoCodeNo = Value Then Exit Property
            strCargoCodeNo = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' MakeCacuAvtPri writes the computed average straight into the field and the table, bypassing
    ''' this setter, so that path never changes the object state.
    ''' </summary>
    Public Property PriceBuy() As Decimal
        Get
            Return cPriceBuy
        End Get
        Set(ByVal Value As Decimal)
            If cPriceBuy = Value Then Exit Property
            cPriceBuy = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Like PriceBuy, this is also written directly by the price recalculation, without passing
    ''' through this setter.
    ''' </summary>
    Public Property PriceSale() As Decimal
        Get
            Return cPriceSale
        End Get
        Set(ByVal Value As Decimal)
            If cPriceSale = Value Then Exit Property
            cPriceSale = Value
            ChangeObjStatus()
        End Set
    End Property
    Public property OrderIndex() As Integer
        Get
            Return lOrderIndex
        End Get
        Set(ByVal Value As Integer)
            If lOrderIndex = Value Then Exit Property
            lOrderIndex = Value
            ChangeObjStatus()
        End Set
    End Property
    Public property TolWtType() As Integer
        Get
            Return lTolWtType
        End Get
        Set(ByVal Value As Integer)
            If lTolWtType = Value Then Exit Property
            lTolWtType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public property MixPkgFlag() As Integer
        Get
            Return lMixPkgFlag
        End Get
        Set(ByVal Value As Integer)
            If lMixPkgFlag = Value Then Exit Property
            lMixPkgFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public property CustomType() As Integer
        Get
            Return lCustomType
        End Get
        Set(ByVal Value As Integer)
            If lCustomType = Value Then Exit Property
            lCustomType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public property SeriBarCodeFlag() As Integer
        Get
            Return lSeriBarCodeFlag
        End Get
        Set(ByVal Value As Integer)
            If lSeriBarCodeFlag = Value Then Exit Property
            lSeriBarCodeFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property BUName() As String
        Get
            Return strBUName
        End Get
        Set(ByVal Value As String)
            If strBUName = Value Then Exit Property
            strBUName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SBUName() As String
        Get
            Return strSBUName
        End Get
        Set(ByVal Value As String)
            If strSBUName = Value Then Exit Property
            strSBUName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Density() As Decimal
        Get
            Return cDensity
        End Get
        Set(ByVal Value As Decimal)
            If cDensity = Value Then Exit Property
            cDensity = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CASCode() As String
        Get
            Return strCASCode
        End Get
        Set(ByVal Value As String)
            If strCASCode = Value Then Exit Property
            strCASCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property BizType() As Integer
        Get
            Return lBizType
        End Get
        Set(ByVal Value As Integer)
            If lBizType = Value Then Exit Property
            lBizType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property RiskManagement() As Integer
        Get
            Return lRiskManagement
        End Get
        Set(ByVal Value As Integer)
            If lRiskManagement = Value Then Exit Property
            lRiskManagement = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property TranceCondition() As String
        Get
            Return strTranceCondition
        End Get
        Set(ByVal Value As String)
            If strTranceCondition = Value Then Exit Property
            strTranceCondition = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property DangerDocIndex() As Integer
        Get
            Return lDangerDocIndex
        End Get
        Set(ByVal Value As Integer)
            If lDangerDocIndex = Value Then Exit Property
            lDangerDocIndex = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property UNCode() As String
        Get
            Return strUNCode
        End Get
        Set(ByVal Value As String)
            If strUNCode = Value Then Exit Property
            strUNCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo = Value Then Exit Property
            strSectionNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MTaLoadingProvinceNo() As String
        Get
            Return strMTaLoadingProvinceNo
        End Get
        Set(ByVal Value As String)
            If strMTaLoadingProvinceNo = Value Then Exit Property
            strMTaLoadingProvinceNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MTaLoadingCityNo() As String
        Get
            Return strMTaLoadingCityNo
        End Get
        Set(ByVal Value As String)
            If strMTaLoadingCityNo = Value Then Exit Property
            strMTaLoadingCityNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MTaLoadingAreaNo() As String
        Get
            Return strMTaLoadingAreaNo
        End Get
        Set(ByVal Value As String)
            If strMTaLoadingAreaNo = Value Then Exit Property
            strMTaLoadingAreaNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MTaLoadingDestination() As String
        Get
            Return strMTaLoadingDestination
        End Get
        Set(ByVal Value As String)
            If strMTaLoadingDestination = Value Then Exit Property
            strMTaLoadingDestination = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MTaDeliveryProvinceNo() As String
        Get
            Return strMTaDeliveryProvinceNo
        End Get
        Set(ByVal Value As String)
            If strMTaDeliveryProvinceNo = Value Then Exit Property
            strMTaDeliveryProvinceNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MTaDeliveryCityNo() As String
        Get
            Return strMTaDeliveryCityNo
        End Get
        Set(ByVal Value As String)
            If strMTaDeliveryCityNo = Value Then Exit Property
            strMTaDeliveryCityNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MTaDeliveryAreaNo() As String
        Get
            Return strMTaDeliveryAreaNo
        End Get
        Set(ByVal Value As String)
            If strMTaDeliveryAreaNo = Value Then Exit Property
            strMTaDeliveryAreaNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MTaDeliveryDestination() As String
        Get
            Return strMTaDeliveryDestination
        End Get
        Set(ByVal Value As String)
            If strMTaDeliveryDestination = Value Then Exit Property
            strMTaDeliveryDestination = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MatLinerNo() As String
        Get
            Return strMatLinerNo
        End Get
        Set(ByVal Value As String)
            If strMatLinerNo = Value Then Exit Property
            strMatLinerNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CombineFlag() As Integer
        Get
            Return lCombineFlag
        End Get
        Set(ByVal Value As Integer)
            If lCombineFlag = Value Then Exit Property
            lCombineFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property VirtualFlag() As Integer
        Get
            Return lVirtualFlag
        End Get
        Set(ByVal Value As Integer)
            If lVirtualFlag = Value Then Exit Property
            lVirtualFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ScanAddFlag() As Integer
        Get
            Return lScanAddFlag
        End Get
        Set(ByVal Value As Integer)
            If lScanAddFlag = Value Then Exit Property
            lScanAddFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MatLocationNo() As String
        Get
            Return strMatLocationNo
        End Get
        Set(ByVal Value As String)
            If strMatLocationNo = Value Then Exit Property
            strMatLocationNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Exit Property
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' A date before 1910-01-01 is accepted here, but SubCheckData replaces it with the current
    ''' time on the next save.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MatCountryNo() As String
        Get
            Return strMatCountryNo
        End Get
        Set(ByVal Value As String)
            If strMatCountryNo = Value Then Exit Property
            strMatCountryNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MatHSCode() As String
        Get
            Return strMatHSCode
        End Get
        Set(ByVal Value As String)
            If strMatHSCode = Value Then Exit Property
            strMatHSCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property AlertPickMax() As Decimal
        Get
            Return cAlertPickMax
        End Get
        Set(ByVal Value As Decimal)
            If cAlertPickMax = Value Then Exit Property
            cAlertPickMax = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property AlertPickMin() As Decimal
        Get
            Return cAlertPickMin
        End Get
        Set(ByVal Value As Decimal)
            If cAlertPickMin = Value Then Exit Property
            cAlertPickMin = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Loads the row for strKey, or for the current MaterialNo when no key is passed. On success
    ''' the object is left NEWSAVED, so only later edits are written back. Any failure, including a
    ''' missing row or no connection, clears the whole object to defaults and returns False. A
    ''' failed load therefore also discards unsaved edits.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        Dim bFunctionValue As Boolean
        Dim bOK As Boolean

        If strKey = "" Then strKey = strMaterialNo
        ' With neither an argument nor a current number there is nothing to load. False is
        ' returned before the object is cleared or the message changed.
        If strKey = "" Then Return False
        bFunctionValue = False

        ' Without a live connection the load is not attempted, and the error path still clears the
        ' object.
        If G_objService.DB_IsConnect Then
            bOK = LoadDataFromDB(strKey)
            If bOK Then
                strMaterialNo = strKey
                bFunctionValue = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Set after LoadDataFromDB wrote the fields directly, bypassing the setters, so the state
        ' ends as NEWSAVED whatever it was before.
        lObjStatus = SysObjStatusConstants.lOB_NEWSAVED

        LoadFromDB = bFunctionValue
        Exit Function

' Shared failure path for explicit jumps and for runtime errors caught by On Error. ClearData
' resets every field and the package, leaving the state NEW, and then the runtime error text is
' appended to the message.
L1:
        Me.ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Prepares the object to be saved as a new record that starts from an existing one. It ends in
    ''' state NEW holding the source's data, so the next SaveToDB inserts under a freshly generated
    ''' number. Example: with A001 loaded and unchanged, CopyFromDB() skips the database and only
    ''' switches to NEW. CopyFromDB("B002") loads B002 first.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strMaterialNo
        If strKey = "" Then
            CopyFromDB = False
        ElseIf strKey = strMaterialNo And lObjStatus = SysObjStatusConstants.lOB_NEWSAVED Then
            lObjStatus = SysObjStatusConstants.lOB_NEW
            CopyFromDB = True
        ElseIf Me.LoadFromDB(strKey) Then
            lObjStatus = SysObjStatusConstants.lOB_NEW
            CopyFromDB = True
        Else
            ' A failed load has already cleared the object through LoadFromDB's error path.
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True on success, including the
    ''' nothing-to-do NEWSAVED case. On failure it returns False, extends strErrorMsg, and does not
    ''' advance the state.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim bOK As Boolean
        Dim strSQL As String

        ' Without a connection nothing is written and the state is left unchanged.
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.lOB_NEW
                    ' Every insert takes a new number from the service and replaces any MaterialNo
                    ' the caller set, so a number chosen by the caller is not used for the
                    ' inserted row.
                    strMaterialNo = G_objService.SB_GetNextIndex("MTMaterial", "MaterialNo", "", "")

                    ' A generated number that already exists stops the save before anything is
                    ' written. MaterialNo keeps the generated value, and the state stays NEW.
                    If CheckKeyExist(strMaterialNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If

                    ' Runs before SubMakeWMSPackage, so the package's MinCount is at least 1
                    ' before that package is saved.
                    Call SubCheckData()

                    ' Must precede GetInsertSQL: when a package is created here, its new ID is
                    ' stored in lWMSPackageID and only then written into the insert statement.
                    Call SubMakeWMSPackage()

                    strSQL = GetInsertSQL()

                    ' If this insert fails after a package was created, that package row remains
                    ' saved and lWMSPackageID keeps its ID.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.lOB_NEWSAVED
                        bOK = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                ' Updates every column from memory, not only the edited ones, and leaves
                ' MaterialNo itself unchanged.
                Case SysObjStatusConstants.lOB_CHANGED
                    Call SubCheckData()

                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' The package is saved only after the material update succeeds. Its return
                        ' value is not used, so the material save counts as successful either way.
                        Call oWMSPackage.SaveToDB()

                        lObjStatus = SysObjStatusConstants.lOB_NEWSAVED
                        bOK = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                ' Nothing is pending, so nothing is written and the call succeeds.
                Case SysObjStatusConstants.lOB_NEWSAVED
                    bOK = True
                ' Reached for lOB_BROWSE, which ChangeObjStatus never leaves, and for any other
                ' value assigned through ObjStatus.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        SaveToDB = bOK
        Exit Function

L2:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Deletes the material row for strKey, or for the current MaterialNo, together with its
    ''' package rows, unless stock-in items still refer to it. After a successful delete ClearData
    ''' resets the object, so it can be filled and inserted as a new record.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        Dim bOK As Boolean
        Dim sSql As String
        ' With no key at all, Delete fails with a message before any query runs.
        If strKey = "" Then strKey = strMaterialNo
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bOK = False

        If G_objService.DB_IsConnect Then
            ' SubCheckDelete has already written its message when it refuses, so this returns
            ' without going through the error path.
            If Not SubCheckDelete(strKey) Then
                Return False
            End If

            ' Runs first because it finds the package through the MTMaterial row's WMSPackageID;
            ' once the third statement removes that row, this join would match nothing. Keys are
            ' quoted by doubling single quotes, so AB'C is sent as 'AB''C'.
            sSql = "Delete WMSMTPackage From WMSMTPackage,MTMaterial Where WMSMTPackage.WMSPackageID=MTMaterial.WMSPackageID And WMSMTPackage.WMSPackageID>0 And MTMaterial.MaterialNo= '" & Replace(strKey, "'", "''") & "'" & vbCrLf
            ' Also removes package rows linked through their own MaterialNo column, whether or not
            ' MTMaterial.WMSPackageID points to them.
            sSql = sSql & "Delete WMSMTPackage Where MaterialNo= '" & Replace(strKey, "'", "''") & "'" & vbCrLf
            ' The material row goes last, after both package deletes that depend on it or on its
            ' number.
            sSql = sSql & "Delete MTMaterial Where MaterialNo= '" & Replace(strKey, "'", "''") & "'"
            ' The three statements, separated by line breaks, go to the service as one text in a
            ' single DB_ExecUpdateSQL call.
            If G_objService.DB_ExecUpdateSQL(sSql, False) Then
                lObjStatus = SysObjStatusConstants.lOB_NEW
                bOK = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bOK = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful delete; clearing leaves empty fields and status NEW.
        ClearData()
        Delete = bOK
        Exit Function

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Fills every field from the single MTMaterial row whose MaterialNo equals strKey. The fields
    ''' are written directly, so no setter runs and the state is untouched; LoadFromDB sets the
    ''' state afterwards. When no row matches, it returns False without changing any field.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0

        Dim bFound As Boolean
        Dim rs As Recordset
        ' Select * means every column read below must exist in the table. A missing column raises
        ' an error that lands at L0, after some fields may already have been overwritten.
        rs = G_objService.DB_ExecSelectSQL("Select * From MTMaterial Where MaterialNo = '" & Replace(strKey, "'", "''") & "'", False)
        ' No matching row: the recordset is closed and False is returned before any field changes,
        ' and LoadFromDB turns that into a cleared object.
        If rs.EOF Then
            rs.Close()
            Return False
        Else
            bFound = True
        End If

        strMaterialNo = strKey
        ' Text columns pass through SB_MyTrim and numeric columns through SB_MyVal, the same
        ' helpers used for recordset values throughout this class.
        strMaterialNameC = G_objService.SB_MyTrim(rs("MaterialNameC").Value)
        strMaterialNameE = G_objService.SB_MyTrim(rs("MaterialNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rs("RemberCode").Value)
        lUnitType = G_objService.SB_MyVal(rs("UnitType").Value)
        cUnitPrice = G_objService.SB_MyVal(rs("UnitPrice").Value)
        strStyleName = G_objService.SB_MyTrim(rs("StyleName").Value)
        lValidFlag = G_objService.SB_MyVal(rs("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rs("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rs("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rs("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rs("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rs("StandarCode").Value)
        strBuyerCode = G_objService.SB_MyTrim(rs("BuyerCode").Value)
        strVendorCode = G_objService.SB_MyTrim(rs("VendorCode").Value)
        strTraderCode = G_objService.SB_MyTrim(rs("TraderCode").Value)
        lAlertMax = G_objService.SB_MyVal(rs("AlertMax").Value)
        lAlertMin = G_objService.SB_MyVal(rs("AlertMin").Value)
        strMaterialBarCode = G_objService.SB_MyTrim(rs("MaterialBarCode").Value)
        strLableName = G_objService.SB_MyTrim(rs("LableName").Value)
        lMaterialType = G_objService.SB_MyVal(rs("MaterialType").Value)
        lKeepDay = G_objService.SB_MyVal(rs("KeepDay").Value)
        lKeepTempliture = G_objService.SB_MyVal(rs("KeepTempliture").Value)
        lMixPackageType = G_objService.SB_MyVal(rs("MixPackageType").Value)
        strCargoDesc = G_objService.SB_MyTrim(rs("CargoDesc").Value)
        strCargoMark = G_objService.SB_MyTrim(rs("CargoMark").Value)
        strCargoPackage = G_objService.SB_MyTrim(rs("CargoPackage").Value)
        lCurrencyType = G_objService.SB_MyVal(rs("CurrencyType").Value)
        cSellUnitPrice = G_objService.SB_MyVal(rs("SellUnitPrice").Value)
        lSellCurrencyType = G_objService.SB_MyVal(rs("SellCurrencyType").Value)
        strColorName = G_objService.SB_MyTrim(rs("ColorName").Value)
        strCustomerNo = G_objService.SB_MyTrim(rs("CustomerNo").Value)
        lPCSPerPallet = G_objService.SB_MyVal(rs("PCSPerPallet").Value)
        lWMSPackageID = G_objService.SB_MyVal(rs("WMSPackageID").Value)
        ' The package is loaded only for a positive link. For 0 or -1, oWMSPackage keeps whatever
        ' it held before this load, since nothing on this path clears it.
        If lWMSPackageID>0 Then
            oWMSPackage.LoadFromDB(lWMSPackageID)
        End If
        strCargoStyleNo = G_objService.SB_MyTrim(rs("CargoStyleNo").Value)
        strCargoCodeNo = G_objService.SB_MyTrim(rs("CargoCodeNo").Value)
        cPriceBuy = G_objService.SB_MyVal(rs("PriceBuy").Value)
        cPriceSale = G_objService.SB_MyVal(rs("PriceSale").Value)
        lOrderIndex = G_objService.SB_MyVal(rs("OrderIndex").Value)
        lTolWtType = G_objService.SB_MyVal(rs("TolWtType").Value)
        lMixPkgFlag = G_objService.SB_MyVal(rs("MixPkgFlag").Value)
        lCustomType = G_objService.SB_MyVal(rs("CustomType").Value)
        lSeriBarCodeFlag = G_objService.SB_MyVal(rs("SeriBarCodeFlag").Value)
        strBUName = G_objService.SB_MyTrim(rs("BUName").Value)
        strSBUName = G_objService.SB_MyTrim(rs("SBUName").Value)
        cDensity = G_objService.SB_MyVal(rs("Density").Value)
        strCASCode = G_objService.SB_MyTrim(rs("CASCode").Value)
        lBizType = G_objService.SB_MyVal(rs("BizType").Value)
        lRiskManagement = G_objService.SB_MyVal(rs("RiskManagement").Value)
        strTranceCondition = G_objService.SB_MyTrim(rs("TranceCondition").Value)
        lDangerDocIndex = G_objService.SB_MyVal(rs("DangerDocIndex").Value)
        strUNCode = G_objService.SB_MyTrim(rs("UNCode").Value)
        strSectionNo = G_objService.SB_MyTrim(rs("SectionNo").Value)
        strMTaLoadingProvinceNo = G_objService.SB_MyTrim(rs("MTaLoadingProvinceNo").Value)
        strMTaLoadingCityNo = G_objService.SB_MyTrim(rs("MTaLoadingCityNo").Value)
        strMTaLoadingAreaNo = G_objService.SB_MyTrim(rs("MTaLoadingAreaNo").Value)
        strMTaLoadingDestination = G_objService.SB_MyTrim(rs("MTaLoadingDestination").Value)
        strMTaDeliveryProvinceNo = G_objService.SB_MyTrim(rs("MTaDeliveryProvinceNo").Value)
        strMTaDeliveryCityNo = G_objService.SB_MyTrim(rs("MTaDeliveryCityNo").Value)
        strMTaDeliveryAreaNo = G_objService.SB_MyTrim(rs("MTaDeliveryAreaNo").Value)
        strMTaDeliveryDestination = G_objService.SB_MyTrim(rs("MTaDeliveryDestination").Value)
        strMatLinerNo = G_objService.SB_MyTrim(rs("MatLinerNo").Value)
        lCombineFlag = G_objService.SB_MyVal(rs("CombineFlag").Value)
        lVirtualFlag = G_objService.SB_MyVal(rs("VirtualFlag").Value)
        lScanAddFlag = G_objService.SB_MyVal(rs("ScanAddFlag").Value)
        strMatLocationNo = G_objService.SB_MyTrim(rs("MatLocationNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rs("DepartmentNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs("MakingPersonNo").Value)
        ' The date column goes through DB_MyDate rather than the numeric or text helpers.
        dtMakingDate = G_objService.DB_MyDate(rs("MakingDate").Value)
        strMatCountryNo = G_objService.SB_MyTrim(rs("MatCountryNo").Value)
        strMatHSCode = G_objService.SB_MyTrim(rs("MatHSCode").Value)
        cAlertPickMax = G_objService.SB_MyVal(rs("AlertPickMax").Value)
        cAlertPickMin = G_objService.SB_MyVal(rs("AlertPickMin").Value)
        ' The recordset is closed here on success and at L0 on failure.
        rs.Close()
        Return bFound

L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' rs may still be Nothing if the select itself failed, so it is closed only when it exists
        ' and is open.
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        Return False

    End Function

    ''' <summary>
    ''' Builds one UPDATE covering every column except MaterialNo, the same column set as
    ''' GetInsertSQL. A new column has to be added here, in GetInsertSQL, in LoadDataFromDB and in
    ''' ClearData.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTMaterial Set "
        strSQL = strSQL & "MaterialNameC='" & G_objService.SB_FormatSQLString(strMaterialNameC) & "',"
        strSQL = strSQL & "MaterialNameE='" & G_objService.SB_FormatSQLString(strMaterialNameE) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        ' Numeric values are concatenated without quotes, while text values are quoted after
        ' passing through SB_FormatSQLString.
        strSQL = strSQL & "UnitType=" & lUnitType & ","
        strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
        strSQL = strSQL & "StyleName='" & G_objService.SB_FormatSQLString(strStyleName) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "BuyerCode='" & G_objService.SB_FormatSQLString(strBuyerCode) & "',"
        strSQL = strSQL & "VendorCode='" & G_objService.SB_FormatSQLString(strVendorCode) & "',"
        strSQL = strSQL & "TraderCode='" & G_objService.SB_FormatSQLString(strTraderCode) & "',"
        strSQL = strSQL & "AlertMax=" & lAlertMax & ","
        strSQL = strSQL & "AlertMin=" & lAlertMin & ","
        strSQL = strSQL & "MaterialBarCode='" & G_objService.SB_FormatSQLString(strMaterialBarCode) & "',"
        strSQL = strSQL & "LableName='" & G_objService.SB_FormatSQLString(strLableName) & "',"
        strSQL = strSQL & "MaterialType=" & lMaterialType & ","
        strSQL = strSQL & "KeepDay=" & lKeepDay & ","
        strSQL = strSQL & "KeepTempliture=" & lKeepTempliture & ","
        strSQL = strSQL & "MixPackageType=" & lMixPackageType & ","
        strSQL = strSQL & "CargoDesc='" & G_objService.SB_FormatSQLString(strCargoDesc) & "',"
        strSQL = strSQL & "CargoMark='" & G_objService.SB_FormatSQLString(strCargoMark) & "',"
        strSQL = strSQL & "CargoPackage='" & G_objService.SB_FormatSQLString(strCargoPackage) & "',"
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
        strSQL = strSQL & "SellUnitPrice=" & cSellUnitPrice & ","
        strSQL = strSQL & "SellCurrencyType=" & lSellCurrencyType & ","
        strSQL = strSQL & "ColorName='" & G_objService.SB_FormatSQLString(strColorName) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "PCSPerPallet=" & lPCSPerPallet & ","
        strSQL = strSQL & "WMSPackageID=" & lWMSPackageID & ","
        strSQL = strSQL & "CargoStyleNo='" & G_objService.SB_FormatSQLString(strCargoStyleNo) & "',"
        strSQL = strSQL & "CargoCodeNo='" & G_objService.SB_FormatSQLString(strCargoCodeNo) & "',"
        strSQL = strSQL & "PriceBuy=" & cPriceBuy & ","
        strSQL = strSQL & "PriceSale=" & cPriceSale & ","
        strSQL = strSQL & "OrderIndex=" & lOrderIndex & ","
        strSQL = strSQL & "TolWtType=" & lTolWtType & ","
        strSQL = strSQL & "MixPkgFlag=" & lMixPkgFlag & ","
        strSQL = strSQL & "CustomType=" & lCustomType & ","
        strSQL = strSQL & "SeriBarCodeFlag=" & lSeriBarCodeFlag & ","
        strSQL = strSQL & "BUName='" & G_objService.SB_FormatSQLString(strBUName) & "',"
        strSQL = strSQL & "SBUName='" & G_objService.SB_FormatSQLString(strSBUName) & "',"
        strSQL = strSQL & "Density=" & cDensity & ","
        strSQL = strSQL & "CASCode='" & G_objService.SB_FormatSQLString(strCASCode) & "',"
        strSQL = strSQL & "BizType=" & lBizType & ","
        strSQL = strSQL & "RiskManagement=" & lRiskManagement & ","
        strSQL = strSQL & "TranceCondition='" & G_objService.SB_FormatSQLString(strTranceCondition) & "',"
        strSQL = strSQL & "DangerDocIndex=" & lDangerDocIndex & ","
        strSQL = strSQL & "UNCode='" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The date is written as text in yyyy-MM-dd HH:mm:ss form. SubCheckData runs before this
        ' on every save, so the 1900-01-01 default never reaches the statement through SaveToDB.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MTaLoadingProvinceNo='" & G_objService.SB_FormatSQLString(strMTaLoadingProvinceNo) & "',"
        strSQL = strSQL & "MTaLoadingCityNo='" & G_objService.SB_FormatSQLString(strMTaLoadingCityNo) & "',"
        strSQL = strSQL & "MTaLoadingAreaNo='" & G_objService.SB_FormatSQLString(strMTaLoadingAreaNo) & "',"
        strSQL = strSQL & "MTaLoadingDestination='" & G_objService.SB_FormatSQLString(strMTaLoadingDestination) & "',"
        strSQL = strSQL & "MTaDeliveryProvinceNo='" & G_objService.SB_FormatSQLString(strMTaDeliveryProvinceNo) & "',"
        strSQL = strSQL & "MTaDeliveryCityNo='" & G_objService.SB_FormatSQLString(strMTaDeliveryCityNo) & "',"
        strSQL = strSQL & "MTaDeliveryAreaNo='" & G_objService.SB_FormatSQLString(strMTaDeliveryAreaNo) & "',"
        strSQL = strSQL & "MTaDeliveryDestination='" & G_objService.SB_FormatSQLString(strMTaDeliveryDestination) & "',"
        strSQL = strSQL & "MatLinerNo='" & G_objService.SB_FormatSQLString(strMatLinerNo) & "',"
        strSQL = strSQL & "CombineFlag=" & lCombineFlag & ","
        strSQL = strSQL & "VirtualFlag=" & lVirtualFlag & ","
        strSQL = strSQL & "ScanAddFlag=" & lScanAddFlag & ","
        strSQL = strSQL & "MatLocationNo='" & G_objService.SB_FormatSQLString(strMatLocationNo) & "',"
        strSQL = strSQL & "MatCountryNo='" & G_objService.SB_FormatSQLString(strMatCountryNo) & "',"
        strSQL = strSQL & "MatHSCode='" & G_objService.SB_FormatSQLString(strMatHSCode) & "',"
        strSQL = strSQL & "AlertPickMax=" & cAlertPickMax & ","
        ' The last assignment has no trailing comma, so the Where clause can follow directly.
        strSQL = strSQL & "AlertPickMin=" & cAlertPickMin & ""

        ' Only the quote-doubled key selects the row, so the update affects whichever row has the
        ' current MaterialNo.
        strSQL = strSQL & " Where MaterialNo='" & Replace(strMaterialNo, "'", "''") & "'"

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds the INSERT with the column list first and the values list after it. The two lists are
    ''' matched by position, so any column added, removed or moved must change both at the same
    ''' place.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTMaterial ("
        strSQL = strSQL & "MaterialNo,"
        strSQL = strSQL & "MaterialNameC,"
        strSQL = strSQL & "MaterialNameE,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "StyleName,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "BuyerCode,"
        strSQL = strSQL & "VendorCode,"
        strSQL = strSQL & "TraderCode,"
        strSQL = strSQL & "AlertMax,"
        strSQL = strSQL & "AlertMin,"
        strSQL = strSQL & "MaterialBarCode,"
        strSQL = strSQL & "LableName,"
        strSQL = strSQL & "MaterialType,"
        strSQL = strSQL & "KeepDay,"
        strSQL = strSQL & "KeepTempliture,"
        strSQL = strSQL & "MixPackageType,"
        strSQL = strSQL & "CargoDesc,"
        strSQL = strSQL & "CargoMark,"
        strSQL = strSQL & "CargoPackage,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "SellUnitPrice,"
        strSQL = strSQL & "SellCurrencyType,"
        strSQL = strSQL & "ColorName,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "PCSPerPallet,"
        strSQL = strSQL & "WMSPackageID,"
        strSQL = strSQL & "CargoStyleNo,"
        strSQL = strSQL & "CargoCodeNo,"
        strSQL = strSQL & "PriceBuy,"
        strSQL = strSQL & "PriceSale,"
        strSQL = strSQL & "OrderIndex,"
        strSQL = strSQL & "TolWtType,"
        strSQL = strSQL & "MixPkgFlag,"
        strSQL = strSQL & "CustomType,"
        strSQL = strSQL & "SeriBarCodeFlag,"
        strSQL = strSQL & "BUName,"
        strSQL = strSQL & "SBUName,"
        strSQL = strSQL & "Density,"
        strSQL = strSQL & "CASCode,"
        strSQL = strSQL & "BizType,"
        strSQL = strSQL & "RiskManagement,"
        strSQL = strSQL & "TranceCondition,"
        strSQL = strSQL & "DangerDocIndex,"
        strSQL = strSQL & "UNCode,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MTaLoadingProvinceNo,"
        strSQL = strSQL & "MTaLoadingCityNo,"
        strSQL = strSQL & "MTaLoadingAreaNo,"
        strSQL = strSQL & "MTaLoadingDestination,"
        strSQL = strSQL & "MTaDeliveryProvinceNo,"
        strSQL = strSQL & "MTaDeliveryCityNo,"
        strSQL = strSQL & "MTaDeliveryAreaNo,"
        strSQL = strSQL & "MTaDeliveryDestination,"
        strSQL = strSQL & "MatLinerNo,"
        strSQL = strSQL & "CombineFlag,"
        strSQL = strSQL & "VirtualFlag,"
        strSQL = strSQL & "ScanAddFlag,"
        strSQL = strSQL & "MatLocationNo,"
        strSQL = strSQL & "MatCountryNo,"
        strSQL = strSQL & "MatHSCode,"
        strSQL = strSQL & "AlertPickMax,"
        strSQL = strSQL & "AlertPickMin"
        ' Values from here follow the column order above exactly, one per column.
        strSQL = strSQL & ") Values("

        ' MaterialNo here is the number SaveToDB has just generated.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "" & lUnitType & ","
        strSQL = strSQL & "" & cUnitPrice & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStyleName) & "',"
        strSQL = strSQL & "" & lValidFlag & ","
        strSQL = strSQL & "" & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "" & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVendorCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTraderCode) & "',"
        strSQL = strSQL & "" & lAlertMax & ","
        strSQL = strSQL & "" & lAlertMin & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLableName) & "',"
        ' lMaterialType, -1 by default, is written as its integer text like the other numbers.
        strSQL = strSQL & "" & lMaterialType.ToString & ","
        strSQL = strSQL & "" & lKeepDay & ","
        strSQL = strSQL & "" & lKeepTempliture & ","
        strSQL = strSQL & "" & lMixPackageType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoDesc) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoMark) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoPackage) & "',"
        strSQL = strSQL & "" & lCurrencyType & ","
        strSQL = strSQL & "" & cSellUnitPrice & ","
        strSQL = strSQL & "" & lSellCurrencyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strColorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "" & lPCSPerPallet & ","
        ' Holds the ID SubMakeWMSPackage set, or -1 when no package was made.
        strSQL = strSQL & "" & lWMSPackageID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoStyleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoCodeNo) & "',"
        strSQL = strSQL & "" & cPriceBuy & ","
        strSQL = strSQL & "" & cPriceSale & ","
        strSQL = strSQL & "" & lOrderIndex & ","
        strSQL = strSQL & "" & lTolWtType & ","
        strSQL = strSQL & "" & lMixPkgFlag & ","
        strSQL = strSQL & "" & lCustomType & ","
        strSQL = strSQL & "" & lSeriBarCodeFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBUName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSBUName) & "',"
        strSQL = strSQL & "" & cDensity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCASCode) & "',"
        strSQL = strSQL & "" & lBizType & ","
        strSQL = strSQL & "" & lRiskManagement & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTranceCondition) & "',"
        strSQL = strSQL & "" & lDangerDocIndex & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Same date format as in GetUpdateSQL.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTaLoadingProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTaLoadingCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTaLoadingAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTaLoadingDestination) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTaDeliveryProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTaDeliveryCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTaDeliveryAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTaDeliveryDestination) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMatLinerNo) & "',"
        strSQL = strSQL & "" & lCombineFlag & ","
        strSQL = strSQL & "" & lVirtualFlag & ","
        strSQL = strSQL & "" & lScanAddFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMatLocationNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMatCountryNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMatHSCode) & "',"
        strSQL = strSQL & "" & cAlertPickMax & ","
        strSQL = strSQL & "" & cAlertPickMin & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Puts the object back to the defaults of a new, unsaved record and clears the package too. It
    ''' is called by the constructor, by LoadFromDB on failure and by Delete on success. It does not
    ''' reset strErrorMsg and does not touch G_objService.
    ''' </summary>
    Public Sub ClearData()
        ' Reset to NEW so the next SaveToDB inserts rather than updates.
        lObjStatus = SysObjStatusConstants.lOB_NEW
        strMaterialNo = ""
        strMaterialNameC = ""
        strMaterialNameE = ""
        strRemberCode = ""
        lUnitType = 0
        cUnitPrice = 0
        strStyleName = ""
        ' Most fields become empty or 0. The exceptions are ValidFlag 1, MaterialType -1,
        ' PCSPerPallet 1, WMSPackageID -1 and MakingDate 1900-01-01.
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strBuyerCode = ""
        strVendorCode = ""
        strTraderCode = ""
        lAlertMax = 0
        lAlertMin = 0
        strMaterialBarCode = ""
        strLableName = ""
        lMaterialType = -1
        lKeepDay = 0
        lKeepTempliture = 0
        lMixPackageType = 0
        strCargoDesc = ""
        strCargoMark = ""
        strCargoPackage = ""
        lCurrencyType = 0
        cSellUnitPrice = 0
        lSellCurrencyType = 0
        strColorName = ""
        strCustomerNo = ""
        lPCSPerPallet = 1
        ' -1 marks no linked package; SubMakeWMSPackage relies on a negative value to decide
        ' whether to create one.
        lWMSPackageID = -1
        strCargoStyleNo = ""
        strCargoCodeNo = ""
        cPriceBuy = 0
        cPriceSale = 0
        lOrderIndex = 0
        lTolWtType = 0
        lMixPkgFlag = 0
        lCustomType = 0
        lSeriBarCodeFlag = 0
        strBUName = ""
        strSBUName = ""
        cDensity = 0
        strCASCode = ""
        lBizType = 0
        lRiskManagement = 0
        strTranceCondition = ""
        lDangerDocIndex = 0
        strUNCode = ""
        strDepartmentNo = ""
        strSectionNo = ""
        strMakingPersonNo = ""
        ' A string literal converted to Date; SubCheckData treats anything before 1910-01-01 as
        ' unset.
        dtMakingDate = "1900-01-01"
        strMTaLoadingProvinceNo = ""
        strMTaLoadingCityNo = ""
        strMTaLoadingAreaNo = ""
        strMTaLoadingDestination = ""
        strMTaDeliveryProvinceNo = ""
        strMTaDeliveryCityNo = ""
        strMTaDeliveryAreaNo = ""
        strMTaDeliveryDestination = ""
        strMatLinerNo = ""
        lCombineFlag = 0
        lVirtualFlag = 0
        lScanAddFlag = 0
        strMatLocationNo = ""
        strMatCountryNo = ""
        strMatHSCode = ""
        cAlertPickMax = 0
        cAlertPickMin = 0

        ' The package is cleared with the material, so a following insert does not reuse package
        ' data from an earlier record.
        oWMSPackage.ClearData(False)
    End Sub

    ''' <summary>
    ''' Constructor helper; a new object's defaults are exactly those set by ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Marks the object as edited. Only NEWSAVED moves, to CHANGED. NEW stays NEW, so an unsaved
    ''' record is still inserted, and CHANGED stays CHANGED. BROWSE stays BROWSE, so edits alone
    ''' never make a browse-state object savable.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.lOB_NEW
            Case SysObjStatusConstants.lOB_CHANGED
            Case SysObjStatusConstants.lOB_NEWSAVED
                lObjStatus = SysObjStatusConstants.lOB_CHANGED
            Case SysObjStatusConstants.lOB_BROWSE
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when any MTMaterial row already has this number; SaveToDB uses it to refuse
    ''' inserting a generated number that is taken.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rs As Recordset
        rs = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where MaterialNo='" & Replace(strNo, "'", "''") & "'", False)
        If rs.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Creates and saves a package row for a new material only when it has none yet (negative ID)
    ''' and system value 19500 converts to a number above zero. When the package save fails,
    ''' lWMSPackageID stays negative and the material is inserted without a link.
    ''' </summary>
    Private Sub SubMakeWMSPackage()
        If lWMSPackageID < 0 And G_objService.SB_MyVal(G_objService.DB_GetSystemValue(19500)) > 0 Then
            ' The package's own SaveToDB supplies the ID that is then copied into the material.
            If oWMSPackage.SaveToDB() Then
                lWMSPackageID = oWMSPackage.WMSPackageID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one TsMatCustomer row linking a material number to a customer number. It returns False
    ''' with a message if that pair already exists, otherwise the result of the new row's own
    ''' SaveToDB. It works only on its arguments and neither reads nor changes this material's
    ''' fields.
    ''' </summary>
    Public Function MakeAddCustomer(ByVal strMyMaterialNo As String, ByVal strMyObjectNo As String) As Boolean
        Dim rs As Recordset
        Dim sSql As String
        Dim oMatCustomer As TsMatCustomer
        sSql = "Select TsMatCustomerID From TsMatCustomer Where MaterialNo='" & Replace(strMyMaterialNo, "'", "''") & "' And CustomerNo='" & Replace(strMyObjectNo, "'", "''") & "'"
        rs = G_objService.DB_ExecSelectSQL(sSql, False)
        ' Any matching row is a duplicate; the recordset is closed on both paths.
        If rs.EOF = False Then
            strErrorMsg = "此商品已经对应过该客户，不可重复添加!"
            rs.Close()
            Return False
        End If
        rs.Close()
        ' The link row starts valid and is stamped with the current time. Its maker is the string
        ' the service returns for parameter 101, the same source SubCheckData uses.
        oMatCustomer = New TsMatCustomer
        oMatCustomer.SetService(G_objService)
        oMatCustomer.MaterialNo = strMyMaterialNo
        oMatCustomer.CustomerNo = strMyObjectNo
        oMatCustomer.ValidFlag = 1
        oMatCustomer.MakingDate = Now
        oMatCustomer.MakingPersonNo = G_objService.LG_GetParaStr(101)
        Return oMatCustomer.SaveToDB()
    End Function
    ''' <summary>
    ''' Same pattern as MakeAddCustomer, for TsMatCustom. The duplicate check looks at the
    ''' CusMaterialNo and CustomNo columns. The new row gets the material number in CusMaterialNo
    ''' and the second argument in CusCustomerNo.
    ''' </summary>
    Public Function MakeAddCustom(ByVal strMyMaterialNo As String, ByVal strMyCustomNo As String) As Boolean
        Dim rs As Recordset
        Dim sSql As String
        Dim oMatCustom As TsMatCustom
        sSql = "Select TsMatCustomID From TsMatCustom Where CusMaterialNo='" & Replace(strMyMaterialNo, "'", "''") & "' And CustomNo='" & Replace(strMyCustomNo, "'", "''") & "'"
        rs = G_objService.DB_ExecSelectSQL(sSql, False)
        If rs.EOF = False Then
            strErrorMsg = "此商品已经对应过该口岸，不可重复添加!"
            rs.Close()
            Return False
        End If
        rs.Close()
        oMatCustom = New TsMatCustom
        oMatCustom.SetService(G_objService)
        oMatCustom.CusMaterialNo = strMyMaterialNo
        oMatCustom.CusCustomerNo = strMyCustomNo
        oMatCustom.ValidFlag = 1
        oMatCustom.MakingDate = Now
        oMatCustom.MakingPersonNo = G_objService.LG_GetParaStr(101)
        Return oMatCustom.SaveToDB()
    End Function
    ''' <summary>
    ''' Recomputes stored average prices. Values below 10 work on strMyMaterialNo alone: 0 for
    ''' purchase price, 1 for sale price, 2 for both. Values of 10 and up ignore strMyMaterialNo and
    ''' walk every MTMaterial row with ValidFlag 1: 10 for purchase, 11 for sale, 12 for both. Other
    ''' values do nothing beyond the batch query. Sale prices here always include the exchange rate.
    ''' </summary>
    Public Sub MakeCacuAvtPri(ByVal lType As Integer, ByVal strMyMaterialNo As String)
        If lType < 10 Then
            ' Example: lType 0 updates only PriceBuy for this one number; lType 2 runs the cost
            ' step and then the sale step, each writing its own column.
            If lType = 0 Then SubGetPriAvgCost(strMyMaterialNo)
            If lType = 1 Then SubGetPriAvgSale(strMyMaterialNo, True)
            If lType = 2 Then
                SubGetPriAvgCost(strMyMaterialNo)
                SubGetPriAvgSale(strMyMaterialNo, True)
            End If
        Else 'batch operation
            Dim sSql As String
            Dim rs As Recordset
            ' Each call below also overwrites cPriceBuy or cPriceSale on this object. After a
            ' batch run, those fields hold values from the last material that set them, not from
            ' this object's own record.
            sSql = "Select MaterialNo From MTMaterial Where ValidFlag=1"
            rs = G_objService.DB_ExecSelectSQL(sSql, False)
            ' Each loop reads the key of the current row and moves forward until EOF; at most one
            ' of the three loops runs, because lType has a single value.
            If lType = 10 Then
                While rs.EOF = False
                    SubGetPriAvgCost(G_objService.SB_MyTrim(rs("MaterialNo").Value))
                    rs.MoveNext()
                End While
            End If
            If lType = 11 Then
                While rs.EOF = False
                    SubGetPriAvgSale(G_objService.SB_MyTrim(rs("MaterialNo")), True)
                    rs.MoveNext()
                End While
            End If
            If lType = 12 Then
                While rs.EOF = False
                    SubGetPriAvgCost(G_objService.SB_MyTrim(rs("MaterialNo")))
                    SubGetPriAvgSale(G_objService.SB_MyTrim(rs("MaterialNo")), True)
                    rs.MoveNext()
                End While
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the stored purchase price to the quantity-weighted average unit price of stock still on
    ''' hand from confirmed stock-in items of this material. Example: remaining lots of 10 at 2.00
    ''' and 30 at 3.00 give 20 + 90 = 110 over 40, so 2.75. With nothing on hand no update is made,
    ''' and cPriceBuy keeps its previous value.
    ''' </summary>
    Private Sub SubGetPriAvgCost(ByVal strMyMaterialNo As String)
        Dim sSql As String
        Dim rs As Recordset
        ' An empty number returns at once, without a query.
        If strMyMaterialNo.Length = 0 Then Return
        ' Only items of confirmed stock-in orders (ConfirmFlag 1) whose remaining quantity,
        ' InItemQty minus InItemOutQty, is positive are summed, each weighted by that remaining
        ' quantity.
        sSql = "Select SUM(InItemQty-InItemOutQty) AS StkQty,SUM((InItemQty-InItemOutQty)*InItemPri) AS StkTotalFee,MIN(ProductionDate) AS LastDate,Max(InItemID) AS MaxInItemID from WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.ConfirmFlag=1 And (InItemQty-InItemOutQty)>0 And InItemCargoNo='" & Replace(strMyMaterialNo, "'", "''") & "'"
        rs = G_objService.DB_ExecSelectSQL(sSql, False)
        If rs.EOF = False Then
            ' Requiring a quantity above zero keeps the division below from running with a zero
            ' divisor.
            If G_objService.SB_MyVal(rs("StkQty").Value) > 0 Then
                ' Rounded to two decimals with Math.Round, whose default rounds exact halves to
                ' the even neighbour.
                cPriceBuy = Round(G_objService.SB_MyVal(rs("StkTotalFee").Value) / G_objService.SB_MyVal(rs("StkQty").Value), 2)
                ' Written straight to the table with its own statement; the object state is not
                ' changed and SaveToDB is not involved.
                sSql = "Update MTMaterial Set PriceBuy=" & cPriceBuy & " Where MaterialNo='" & Replace(strMyMaterialNo, "'", "''") & "'" & vbCrLf
                G_objService.DB_ExecUpdateSQL(sSql, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the stored sale price to the quantity-weighted average of outbound pre-item prices for
    ''' this material, over rows joined to B2CExpress. Each price is first multiplied by FeeExchRate
    ''' when bExchRate is True.
    ''' </summary>
    Private Sub SubGetPriAvgSale(ByVal strCargoNo As String, ByVal bExchRate As Boolean)
        Dim rs As Recordset
        Dim sSql As String
        Dim strTmpFeeExch As String = ""
        ' Example with bExchRate True: 5 units at 10 with rate 1 and 5 units at 12 with rate 0.5
        ' give (50 + 30) / 10 = 8. With False the rates are ignored and the result is (50 + 60) /
        ' 10 = 11.
        If bExchRate Then
            strTmpFeeExch = "SUM(OutPreItemQty*OutPreItemPri*FeeExchRate)"
        Else
            strTmpFeeExch = "SUM(OutPreItemQty*OutPreItemPri)"
        End If

        ' Reset before querying, so when no quantity is found the field is left at 0, while the
        ' table keeps its previous PriceSale.
        cPriceSale = 0

        ' Unlike the cost query, there is no confirmation or remaining-quantity filter: every
        ' outbound pre-item row of the material that joins to an express record counts.
        sSql = "Select SUM(OutPreItemQty) AS StkQty," & strTmpFeeExch & " AS StkTotalFee,MIN(BookingDate) AS LastDate,Max(OutPreItemID) AS MaxInItemID from WMSOutPreItem,B2CExpress Where " & _
            "WMSOutPreItem.ExpressID=B2CExpress.ExpressID And OutPreItemCargoNo='" & Replace(strCargoNo, "'", "''") & "'"

        rs = G_objService.DB_ExecSelectSQL(sSql, False)

        If rs.EOF = False Then
            ' Same zero-quantity guard and two-decimal rounding as the cost calculation.
            If G_objService.SB_MyVal(rs("StkQty").Value) > 0 Then
                cPriceSale = Round(G_objService.SB_MyVal(rs("StkTotalFee").Value) / G_objService.SB_MyVal(rs("StkQty").Value), 2)

                ' Stored directly in the table, outside SaveToDB, like the purchase price.
                sSql = "Update MTMaterial Set PriceSale=" & cPriceSale & " Where MaterialNo='" & Replace(strCargoNo, "'", "''") & "'" & vbCrLf

                G_objService.DB_ExecUpdateSQL(sSql, False)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns False, with a message, when any stock-in item still names this material as its cargo
    ''' number; Delete then stops before removing anything. Returns True when none exists.
    ''' </summary>
    Private Function SubCheckDelete(ByVal strKey As String) As Boolean
        Dim sSql As String
        Dim rs As Recordset
        sSql = "Select InItemID From WMSInItem Where InItemCargoNo='" & Replace(strKey, "'", "''") & "'"
        rs = G_objService.DB_ExecSelectSQL(sSql, False)
        If rs.EOF = False Then
            strErrorMsg = "此货物已经有入库记录，不可删除！"
            rs.Close()
            Return False
        End If
        rs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Normalises fields right before every insert or update. The pallet count and the package
    ''' minimum are raised to at least 1, an unset making date becomes the current time, and an
    ''' empty maker is filled from service parameter 101. Example: lPCSPerPallet -3 is saved as 1.
    ''' </summary>
    Private Sub SubCheckData()
        If lPCSPerPallet <= 0 Then
            lPCSPerPallet = 1
        End If
        ' MinCount belongs to the package. Setting it here reaches the insert path before
        ' SubMakeWMSPackage saves the package, and the update path before oWMSPackage.SaveToDB.
        If oWMSPackage.MinCount <= 0 Then
            oWMSPackage.MinCount = 1
        End If
        ' The 1910 cutoff lies above the 1900-01-01 default that ClearData sets, so that default
        ' counts as unset.
        If dtMakingDate < CDate("1910-01-01") Then
            dtMakingDate = Now
        End If
        ' Only an empty maker is filled; one already set, for example by a load, is kept.
        If strMakingPersonNo.Length = 0 Then
            strMakingPersonNo = G_objService.LG_GetParaStr(101)
        End If
    End Sub
End Class
