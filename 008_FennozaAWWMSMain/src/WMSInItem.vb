' Maps one row of the WMSInItem inbound-item table onto an object that tracks its own changes, and
' adds the business operations that act on such rows. Fields are filled either by LoadDataFromDB
' or by the property setters. Each setter that sees a new value calls ChangeObjStatus. SaveToDB
' then reads that status to choose between an INSERT built by GetInsertSQL, an UPDATE built by
' GetUpdateSQL, or no write at all. Inserts, updates and deletes each end by asking WMSInMain to
' recompute the parent's totals, and updates and deletes also write a log entry. The split,
' barcode, bonded-status and date-edit operations load a fresh WMSInItem for the target key and
' save through it, so the instance they are called on supplies only its service and its error
' message. SetService must have stored a connected service before any database method runs.
Imports ADODB

''' <summary>
''' Each instance holds one row in memory. Fields that refer to other rows use -1 for "none", and
''' dates use the sentinel text that ClearData assigns. Callers read and write the row through the
''' properties. Status changes and logging depend on whether a value arrives through a setter or is
''' assigned directly to its field.
''' </summary>
Public Class WMSInItem
    Inherits CalvoBex.SysBaseCargo
    '定义对象状态变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
    ''' <summary>
    ''' Failure paths append ErrorToString() to the text already held here instead of replacing it.
    ''' A message set just before a GoTo is therefore kept, and the runtime error text follows it.
    ''' </summary>
    Private strErrorMsg As String = ""

    'Private Member
    '表字段对象私有变量
    Private lInItemID As Integer            ' 数据字典: WMS InItem 出入库明细号 端点数值 6  主关键字
    Private lInMainID As Integer            ' 数据字典: WMS InMain 入库单号 端点数值 6 
    Private lOrderBillID As Integer         ' 数据字典: WMS OrderBill 上级业务发起单据  整数 6 
    ''' <summary>
    ''' For a new row, SaveToDB turns any value below 1 into -1 before the insert, so a new row
    ''' never stores 0 here. lOrderBillID gets the same treatment.
    ''' </summary>
    Private lHBillID As Integer             ' 数据字典: WMS HomeBill 上级原始单据编号  整数 6 
    Private lInItemOut1ID As Integer        ' 数据字典: WMS OutItem 第一次出库关联出库明细  整数 6 
    Private lInItemOut2ID As Integer        ' 数据字典: WMS OutItem 第二次出库关联出库明细  整数 6 
    Private lInItemOut3ID As Integer        ' 数据字典: WMS OutItem 第三次（及以后）次出库关联出库明细  整数 6 
    Private lInItemType As Integer          ' 数据字典: WMS InItemType 货物状态  整数 6 
    ''' <summary>
    ''' The base for the derived totals. Amount is unit price times this value, total weight is unit
    ''' gross weight times it, and total volume is unit volume times it, as MakeInItemSeperate and
    ''' MakeDefFromMaterial compute them.
    ''' </summary>
    Private cInItemQty As Decimal          ' 数据字典: WMS InItemQty 入库件数  定点数 14 
    Private cInItemPri As Decimal          ' 数据字典: WMS InItemPri 入库单价  定点数 14 
    Private cInItemAmount As Decimal       ' 数据字典: WMS InItemAmount 入库金额  定点数 14 
    ''' <summary>
    ''' CheckTotal rebuilds this from WMSOutItem rows. SubCheckUpdate refuses a save that would
    ''' leave the in quantity below it. SubCheckDelete reads the stored column and refuses deletion
    ''' when it is above zero.
    ''' </summary>
    Private cInItemOutQty As Decimal       ' 数据字典: WMS InItemOutQty 累计出库PCS数  定点数 14 
    Private cInFromItemQty As Decimal      ' 数据字典: WMS InItemFromQty 入库时件数  定点数 14 
    Private strInItemCargoNo As String      ' 数据字典: WMS InItemCargoNo 货物编号  字符 20 
    Private strInItemCargoName As String    ' 数据字典: WMS InItemCargoName 货物名称  字符 60 
    Private strInItemCargoModel As String   ' 数据字典: WMS InItemCargoModel 货物规格型号  字符 60 
    Private strInItemDesc As String        ' 数据字典: WMS InItemDesc 货物描述  字符 120 
    Private strInItemNote As String        ' 数据字典: WMS InItemNote 货物备注  字符 120 
    Private lInItemStatus As Integer         ' 数据字典: WMS InItemStatus 入库明细状态  整数 6 
    Private cInItemLength As Decimal       ' 数据字典: WMS InItemLength 长  定点数 14 
    Private cInItemWidth As Decimal        ' 数据字典: WMS InItemWidth 宽  定点数 14 
    Private cInItemHeight As Decimal       ' 数据字典: WMS InItemHeight 高  定点数 14 
    ''' <summary>
    ''' Unit volume; multiplying it by the PCS quantity gives cInItemTolVol.
    ''' </summary>
    Private cInItemVolumn As Decimal       ' 数据字典: WMS InItemVolumn 体积  定点数 14 
    Private cInItemNetWt As Decimal        ' 数据字典: WMS InItemNetWt 净重  定点数 14 
    ''' <summary>
    ''' Per-PCS gross weight; the split and the material defaults set cInItemTolWt to this times
    ''' cInItemQty. For example, 0.5 times 30 PCS gives 15.
    ''' </summary>
    Private cInItemWeight As Decimal       ' 数据字典: WMS InItemWeight 毛重  定点数 14 
    Private cInItemTolWt As Decimal        ' 数据字典: WMS InItemTolWt 总重  定点数 14 
    Private cInItemTolVol As Decimal       ' 数据字典: WMS InItemTolVol 总体积  定点数 14 
    Private strInItemLocation As String     ' 数据字典: WMS InItemLocation 货位编号  字符 20 
    Private strHBillCode As String         ' 数据字典: WMS HomeBillCode 客户单号  字符 20 
    Private lInPackageID As Integer         ' 整数 6 
    Private cInPackageQty As Decimal       ' 数据字典: WMS InPackageQty 入库件数(包装)  定点数 14 
    Private dtMakingDate As Date            ' 数据字典: WMS InItemMakeDate 制单日期  日期 8 
    Private strMakingPersonNo As String     ' 数据字典: WMS InItemMakePersonNo 客户制单人编号  字符 20 
    Private strInVenderNo As String         ' 数据字典: WMS InItemVenderNo 供应商编号  字符 20 
    Private cInPrePackageQty As Decimal    ' 数据字典: WMS InPrePackageQty 预报件数(包装)  定点数 14 
    ''' <summary>
    ''' Converts PCS to packages. When a new row is saved with zero or a negative value here,
    ''' SaveToDB sets it to 1. MakeInItemCustom takes the ceiling of InItemQty over this column in
    ''' SQL to recompute InPackageQty, so a value of 1 makes the package count equal the PCS count.
    ''' </summary>
    Private cInQtyPerPackage As Decimal    ' 数据字典: WMS InQtyPerPackage 每件包装数  定点数 14 
    Private strInItemColor As String       ' 数据字典: WMS InItemColor 货物颜色  字符 60 
    Private strInItemCode As String         ' 数据字典: WMS InItemCode 货物批号  字符 60 
    Private strInItemHSCode As String       ' 数据字典: WMS InItemHSCode 海关编码  字符 20 
    Private lOutPreItemID As Integer        ' 关联明细号 整数 6 
    Private cInItemOutPkgQty As Decimal    ' 数据字典: WMS InItemOutPkgQty 累计出库件数  定点数 14 
    ''' <summary>
    ''' MakeInItemSeperate sets this on a split-off row to the ID of the row it came from. It is -1
    ''' after ClearData.
    ''' </summary>
    Private lFromInItemID As Integer        ' 数据字典: WMS InItem 源入库明细号  端点数值 6 
    Private strLocationNote As String       ' 数据字典: WMS LocationNote 货位描述  字符 40 
    ''' <summary>
    ''' When the system value under key 21050 is positive, SaveToDB fills an empty value here with
    ''' the parent WMSInMain's InMainFlowNo before building its SQL.
    ''' </summary>
    Private strInItemStyleNo As String      ' 数据字典: WMS InItemStyleNo 入库单货物型号  字符 30 
    Private strInItemCodeNo As String       ' 数据字典: WMS InItemCodeNo 入库单货物批号  字符 30 
    Private strInItemMatch1No As String     ' 数据字典: WMS InItemMatch1No 入库时箱唛1 字符 30 
    Private strInItemMatch2No As String     ' 数据字典: WMS InItemMatch2No 入库时箱唛2 字符 30 
    Private strInItemMatch3No As String     ' 数据字典: WMS InItemMatch3No 入库时箱唛3 字符 30 
    Private strInItemMatch4No As String     ' 数据字典: WMS InItemMatch4No 入库时箱唛4 字符 30 
    Private strInItemMatch5No As String     ' 数据字典: WMS InItemMatch5No 入库时箱唛5 字符 40 
    Private strInItemMatch6No As String     ' 数据字典: WMS InItemMatch6No 入库时箱唛6 字符 30 
    Private strInItemMatch7No As String     ' 数据字典: WMS InItemMatch7No 入库时箱唛7 字符 30 
    ''' <summary>
    ''' MakeInItemCustom refuses to act on value 0, and only allows status 11 when this is currently
    ''' 1. It writes the new status straight into this column with its own UPDATE.
    ''' </summary>
    Private lInItemMatch1Type As Integer     ' 数据字典: WMS InItemMatch1Type 保税状态 整数 2 
    Private lInItemMatch2Type As Integer     ' 数据字典: WMS InItemMatch2Type 箱唛2第二保税状态 整数 6 
    ''' <summary>
    ''' A new row saved with zero or a negative value here takes cInItemQty instead. For example, 40
    ''' PCS and 0 gives 40.
    ''' </summary>
    Private cInItemQtyVirtual1 As Decimal  ' 数据字典: WMS InItemQtyVirtual1 虚拟重量 数值 14 
    Private cInItemQtyVirtual2 As Decimal  ' 数据字典: WMS InItemQtyVirtual2
    Private cInItemLossQty As Decimal      ' 数据字典: WMS InItemLossQty 损耗件数  定点数 14 
    Private cInItemLossWt As Decimal       ' 数据字典: WMS InItemLossWt 损耗重量  定点数 14 
    Private cInItemBrokenQty As Decimal    ' 数据字典: WMS InItemBrokenQty 破损件数 定点数 14
    Private cInItemActualLossQty As Decimal    ' 数据字典: WMS InItemActualLossQty 实收损耗件数 定点数 14
    Private cInItemActualLossWt As Decimal   ' 数据字典: WMS InItemActualLossWt 实收损耗重量 定点数 14
    Private cInCompensationWt As Decimal   ' 数据字典: WMS InCompensationWt 赔偿重量 定点数 14
    Private cInCompensationAmount As Decimal ' 数据字典: WMS InCompensationAmount 赔偿金额 定点数 14
    Private lItemLock As Integer            ' 数据字典: WMS ItemLock 锁标志  整数 6 
    Private cOutPreItemQty As Decimal      ' 数据字典: WMS OutPreItemQty 关联配货件数  定点数 14 
    Private dtProductionDate As Date        ' 数据字典: WMS ProductionDate 生产日期  日期 8 
    Private dtOverDate As Date              ' 数据字典: WMS OverDate 入库结算时间  日期 8 
    Private strOverPersonNo As String       ' 数据字典: WMS OverPersonNo 入库结算人员  字符 20 
    Private strPackageNo As String          ' 数据字典: WMS PackageNo 包装编号  字符 20 
    Private strPackageName As String        ' 数据字典: WMS PackageName 包装名称  字符 30 
    ''' <summary>
    ''' When zero or negative, this is set to 1 on insert. MakeDefFromMaterial copies it from the
    ''' material record.
    ''' </summary>
    Private cInItemPCSPerPallet As Decimal    ' 数据字典: WMS InItemPCSPerPallet 每托件数  定点数 14 
    Private cInItemFreezePCS As Decimal   ' 数据字典: WMS InItemFreezePCS 预留件数  定点数 14 
    Private cInItemFreezePkgPCS As Decimal  ' 数据字典: WMS InItemFreezePkgPCS 预留包装数  定点数 14 
    Private cInItemQtyCus1 As Decimal   ' 数据字典: WMS InItemQtyCus1 自定义件数1  定点数 14 
    Private cInItemQtyCus2 As Decimal   ' 数据字典: WMS InItemQtyCus2 自定义件数2  定点数 14 
    Private cInItemQtyCus3 As Decimal   ' 数据字典: WMS InItemQtyCus3 自定义件数(内部)  定点数 14 
    Private lCustomType As Integer        ' 数据字典: WMS CustomType 报关方式  整数 6 
    Private lConfirmFlag As Integer       ' 数据字典: WMS ConfirmFlag 入库完成标识  整数 6 
    Private dtConfirmDate As Date       ' 数据字典: WMS ConfirmDate 入库确认时间  日期 8 
    Private strConfirmPersonNo As String    ' 数据字典: WMS ConfirmPersonNo 入库确认人员  字符 20 
    Private dtFeeBeginDate As Date      ' 数据字典: WMS FeeBeginDate 计费起始日  日期 8 
    Private dtFeeStkInDate As Date      ' 数据字典: WMS FeeStkInDate 记录库存日期  日期 8 
    Private dtFeeDbtCutDate As Date     ' 数据字典: WMS FeeDbtCutDate 当期末计费终止日  日期 8 
    Private dtFeeCdtCutDate As Date     ' 数据字典: WMS FeeCdtCutDate 当期末计费截止日  日期 8 
    Private dtFeeCutDate As Date        ' 数据字典: WMS FeeCutDate 出库分界日期  日期 8 
    Private dtExpiryDate As Date        ' 数据字典: WMS ExpiryDate 失效日期  日期 8 
    Private cInItemOutDateQty As Decimal        ' 数据字典: WMS InItemOutDateQty 指定日期之前已出库数量  定点数 14 
    ''' <summary>
    ''' CheckTotal rebuilds this from type-0 WMSOutPreItemDtl rows. MakeInItemCustom requires it to
    ''' equal cInItemOutQty, meaning nothing is allocated that has not yet shipped.
    ''' </summary>
    Private cInItemAllocateQty As Decimal        ' 数据字典: WMS InItemAllocateQty 已配货件数  定点数 14 
    ''' <summary>
    ''' This is the sum of DtlQty over this row's WMSInItemDtl rows as CheckTotal rebuilds it.
    ''' MakeItemDtl creates barcode rows only up to cInItemQty minus this value, and a split-off row
    ''' starts at 0.
    ''' </summary>
    Private cInItemBarCodeQty As Decimal        ' 数据字典: WMS InItemBarCodeQty 已生成条码件数  定点数 14 

    Private cInItemMoisture As Decimal        '数据字典: WMS InItemMoisture 水份  定点数 14 
    Private cInItemImPurities As Decimal        '数据字典: WMS InItemImPurities 杂质  定点数 14 
    Private cInItemRough As Decimal        '数据字典: WMS InItemRough 糙率  定点数 14 
    Private cInItemRefiningMeterRate As Decimal        '数据字典: WMS InItemRefiningMeterRate 精米加工率  定点数 14 
    Private cInItemYellowMeterRate As Decimal        '数据字典: WMS InItemYellowMeterRate 黄米率  定点数 14 
    Private cInItemChaosRate As Decimal        '数据字典: WMS InItemChaosRate 混米率  定点数 14 
    Private cInItemPureRate As Decimal        '数据字典: WMS InItemPureRate 整米率  定点数 14 
    Private strInItemColorSmell As String        '数据字典: WMS InItemColorSmell 色泽气味  字符 180 
    Private cInItemOutMeterRate As Decimal        '数据字典: WMS InItemOutMeterRate 出仓整米率  定点数 14 
    Private cInItemUnitprice As Decimal        ' 数据字典: WMS InItemUnitprice 拆借费 || 计算金额 定点数 14     lInItemStatus = 2 ：已保存    
    Private strInItemMessyDT As String        '数据字典: WMS InItemMessyDT 本批检验结果-不符合规定粮食、油料、杂质、不完善粒含量 字符  1000 
    Private strInItemWaterDT As String        '数据字典: WMS InItemWaterDT 本批检验结果-水分 字符  1000 
    Private strInItemAssayMonad As String        '数据字典: WMS InItemAssayMonad 检验员 字符  1000 

    ''' <summary>
    ''' Raised by the setters for quantity, cargo number, cargo name, style number, batch number,
    ''' production date and colour/smell. While it is False, SubMakeLogUpdate writes nothing. Values
    ''' read from the database or assigned straight to fields do not raise it, and ClearData does
    ''' not reset it.
    ''' </summary>
    Private bContentChange As Boolean = False

    '==========================================
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection. Without a connection, False is
    ''' returned and any service stored earlier stays in place. Every database method in this class
    ''' goes through G_objService, so this call must succeed first.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lets callers force a state. MakeInItemSeperate sets NEW right after loading a row, so that
    ''' SaveToDB inserts a copy instead of updating the source.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the accumulated text from every failed step since the object was created. Callers
    ''' that reuse an instance see older messages in front of newer ones.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one leaves the status and the change flag alone. Assigning a
    ''' key therefore does not by itself schedule an update; MakeInItemSeperate relies on this to
    ''' carry an ID without touching the row.
    ''' </summary>
    Public Property InItemID() As Integer    ' 入库明细号 端点数值 6 
        Get
            Return lInItemID
        End Get
        Set(ByVal value As Integer)
            lInItemID = value
        End Set
    End Property
    ''' <summary>
    ''' Setter pattern used by all the properties that follow. Writing an equal value does nothing,
    ''' while a different value calls ChangeObjStatus, so a saved object becomes due for update.
    ''' </summary>
    Public Property InMainID() As Integer    ' 入库单号 端点数值 6 
        Get
            Return lInMainID
        End Get
        Set(ByVal value As Integer)
            If lInMainID <> value Then
                lInMainID = CInt(value)
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemOut1ID() As Integer    ' 第一次出库关联出库明细 整数 6 
        Get
            Return lInItemOut1ID
        End Get
        Set(ByVal value As Integer)
            If lInItemOut1ID <> value Then
                lInItemOut1ID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemOut2ID() As Integer    ' 第二次出库关联出库明细 整数 6 
        Get
            Return lInItemOut2ID
        End Get
        Set(ByVal value As Integer)
            If lInItemOut2ID <> value Then
                lInItemOut2ID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemOut3ID() As Integer    ' 第三次（及以后）次出库关联出库明细 整数 6 
        Get
            Return lInItemOut3ID
        End Get
        Set(ByVal value As Integer)
            If lInItemOut3ID <> value Then
                lInItemOut3ID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemType() As Integer    ' 货物状态 整数 6 
        Get
            Return lInItemType
        End Get
        Set(ByVal value As Integer)
            If lInItemType <> value Then
                lInItemType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemQty() As Decimal    ' 入库件数 定点数 14 
        Get
            Return cInItemQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemQty <> value Then
                cInItemQty = value
                Call ChangeObjStatus()
                ' Quantity changes count as loggable content. SubMakeLogUpdate compares the stored
                ' PCS quantity with this one and records both.
                bContentChange = True
            End If
        End Set
    End Property
    Public Property InItemPri() As Decimal    ' 入库单价 定点数 14 
        Get
            Return cInItemPri
        End Get
        Set(ByVal value As Decimal)
            If cInItemPri <> value Then
                cInItemPri = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemAmount() As Decimal    ' 入库金额 定点数 14 
        Get
            Return cInItemAmount
        End Get
        Set(ByVal value As Decimal)
            If cInItemAmount <> value Then
                cInItemAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemOutQty() As Decimal    ' 累计出库PCS数 定点数 14 
        Get
            Return cInItemOutQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemOutQty <> value Then
                cInItemOutQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InFromItemQty() As Decimal    ' 入库时件数 定点数 14 
        Get
            Return cInFromItemQty
        End Get
        Set(ByVal value As Decimal)
            If cInFromItemQty <> value Then
                cInFromItemQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemCargoNo() As String    ' 货物编号 字符 20 
        Get
            Return strInItemCargoNo
        End Get
        Set(ByVal value As String)
            If strInItemCargoNo <> value Then
                strInItemCargoNo = value
                Call ChangeObjStatus()
                ' Cargo-number changes count as loggable content. MakeDefFromMaterial can also
                ' fill the field directly from a barcode or name lookup, and that path does not
                ' raise the flag.
                bContentChange = True
            End If
        End Set
    End Property
    Public Property InItemCargoName() As String    ' 货物名称 字符 60 
        Get
            Return strInItemCargoName
        End Get
        Set(ByVal value As String)
            If strInItemCargoName <> value Then
                strInItemCargoName = value
                Call ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property InItemCargoModel() As String    ' 货物规格型号 字符 60 
        Get
            Return strInItemCargoModel
        End Get
        Set(ByVal value As String)
            If strInItemCargoModel <> value Then
                strInItemCargoModel = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemDesc() As String    ' 货物描述 字符 120 
        Get
            Return strInItemDesc
        End Get
        Set(ByVal value As String)
            If strInItemDesc <> value Then
                strInItemDesc = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemNote() As String    ' 货物备注 字符 120 
        Get
            Return strInItemNote
        End Get
        Set(ByVal value As String)
            If strInItemNote <> value Then
                strInItemNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' MakeInItemSeperate writes lNewStatus here only when it is zero or more. The update log
    ''' compares this value with the stored one.
    ''' </summary>
    Public Property InItemStatus() As Integer    ' 入库明细状态 整数 6 
        Get
            Return lInItemStatus
        End Get
        Set(ByVal value As Integer)
            If lInItemStatus <> value Then
                lInItemStatus = CInt(value)
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer    ' 上级原始单据编号 整数 6 
        Get
            Return lHBillID
        End Get
        Set(ByVal value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID() As Integer    ' 上级业务发起单据 整数 6 
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemLength() As Decimal    ' 长 定点数 14 
        Get
            Return cInItemLength
        End Get
        Set(ByVal value As Decimal)
            If cInItemLength <> value Then
                cInItemLength = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemWidth() As Decimal    ' 宽 定点数 14 
        Get
            Return cInItemWidth
        End Get
        Set(ByVal value As Decimal)
            If cInItemWidth <> value Then
                cInItemWidth = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemHeight() As Decimal    ' 高 定点数 14 
        Get
            Return cInItemHeight
        End Get
        Set(ByVal value As Decimal)
            If cInItemHeight <> value Then
                cInItemHeight = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemVolumn() As Decimal    ' 体积 定点数 14 
        Get
            Return cInItemVolumn
        End Get
        Set(ByVal value As Decimal)
            If cInItemVolumn <> value Then
                cInItemVolumn = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemNetWt() As Decimal    ' 净重 定点数 14 
        Get
            Return cInItemNetWt
        End Get
        Set(ByVal value As Decimal)
            If cInItemNetWt <> value Then
                cInItemNetWt = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemWeight() As Decimal    ' 毛重 定点数 14 
        Get
            Return cInItemWeight
        End Get
        Set(ByVal value As Decimal)
            If cInItemWeight <> value Then
                cInItemWeight = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemTolWt() As Decimal    ' 总重 定点数 14 
        Get
            Return cInItemTolWt
        End Get
        Set(ByVal value As Decimal)
            If cInItemTolWt <> value Then
                cInItemTolWt = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemTolVol() As Decimal    ' 总体积 定点数 14 
        Get
            Return cInItemTolVol
        End Get
        Set(ByVal value As Decimal)
            If cInItemTolVol <> value Then
                cInItemTolVol = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemLocation() As String    ' 货位编号 字符 20 
        Get
            Return strInItemLocation
        End Get
        Set(ByVal value As String)
            If strInItemLocation <> value Then
                strInItemLocation = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillCode() As String    ' 客户单号 字符 20 
        Get
            Return strHBillCode
        End Get
        Set(ByVal value As String)
            If strHBillCode <> value Then
                strHBillCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPackageID() As Integer    ' 整数 6 
        Get
            Return lInPackageID
        End Get
        Set(ByVal value As Integer)
            If lInPackageID <> value Then
                lInPackageID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' After a split, MakeInItemSeperate recomputes this through SubCvtPcsToPkg from the PCS
    ''' quantity and the per-package count.
    ''' </summary>
    Public Property InPackageQty() As Decimal    ' 入库件数(包装) 定点数 14 
        Get
            Return cInPackageQty
        End Get
        Set(ByVal value As Decimal)
            If cInPackageQty <> value Then
                cInPackageQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date    ' 制单日期 日期 8 
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String    ' 客户制单人编号 字符 20 
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InVenderNo() As String    ' 供应商编号 字符 20 
        Get
            Return strInVenderNo
        End Get
        Set(ByVal value As String)
            If strInVenderNo <> value Then
                strInVenderNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPrePackageQty() As Decimal    ' 预报件数(包装) 定点数 14 
        Get
            Return cInPrePackageQty
        End Get
        Set(ByVal value As Decimal)
            If cInPrePackageQty <> value Then
                cInPrePackageQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InQtyPerPackage() As Decimal    ' 每件包装数 定点数 14 
        Get
            Return cInQtyPerPackage
        End Get
        Set(ByVal value As Decimal)
            If cInQtyPerPackage <> value Then
                cInQtyPerPackage = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemColor() As String    ' 货物颜色 字符 60 
        Get
            Return strInItemColor
        End Get
        Set(ByVal value As String)
            If strInItemColor <> value Then
                strInItemColor = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemCode() As String    ' 货物批号 字符 60 
        Get
            Return strInItemCode
        End Get
        Set(ByVal value As String)
            If strInItemCode <> value Then
                strInItemCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemHSCode() As String    ' 海关编码 字符 20 
        Get
            Return strInItemHSCode
        End Get
        Set(ByVal value As String)
            If strInItemHSCode <> value Then
                strInItemHSCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemID() As Integer    ' 关联明细号 整数 6 
        Get
            Return lOutPreItemID
        End Get
        Set(ByVal value As Integer)
            If lOutPreItemID <> value Then
                lOutPreItemID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemOutPkgQty() As Decimal    ' 累计出库件数 定点数 14 
        Get
            Return cInItemOutPkgQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemOutPkgQty <> value Then
                cInItemOutPkgQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FromInItemID() As Integer    ' 源入库明细号 端点数值 6 
        Get
            Return lFromInItemID
        End Get
        Set(ByVal value As Integer)
            If lFromInItemID <> value Then
                lFromInItemID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocationNote() As String    ' 货位描述 字符 40 
        Get
            Return strLocationNote
        End Get
        Set(ByVal value As String)
            If strLocationNote <> value Then
                strLocationNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemStyleNo() As String    ' 入库单货物型号 字符 30 
        Get
            Return strInItemStyleNo
        End Get
        Set(ByVal value As String)
            If strInItemStyleNo <> value Then
                strInItemStyleNo = value
                Call ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property InItemCodeNo() As String    ' 入库单货物批号 字符 30 
        Get
            Return strInItemCodeNo
        End Get
        Set(ByVal value As String)
            If strInItemCodeNo <> value Then
                strInItemCodeNo = value
                Call ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property ItemLock() As Integer    ' 锁标志 整数 6 
        Get
            Return lItemLock
        End Get
        Set(ByVal value As Integer)
            If lItemLock <> value Then
                lItemLock = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemQty() As Decimal    ' 关联配货件数 定点数 14 
        Get
            Return cOutPreItemQty
        End Get
        Set(ByVal value As Decimal)
            If cOutPreItemQty <> value Then
                cOutPreItemQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Raises bContentChange. A changed production date on a loaded row, whether from
    ''' MakeInItemChange or from an in-place split, therefore also appears in the update log.
    ''' </summary>
    Public Property ProductionDate() As Date    ' 生产日期 日期 8 
        Get
            Return dtProductionDate
        End Get
        Set(ByVal value As Date)
            If dtProductionDate <> value Then
                dtProductionDate = value
                Call ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property OverDate() As Date    ' 入库结算时间 日期 8 
        Get
            Return dtOverDate
        End Get
        Set(ByVal value As Date)
            If dtOverDate <> value Then
                dtOverDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverPersonNo() As String    ' 入库结算人员 字符 20 
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal value As String)
            If strOverPersonNo <> value Then
                strOverPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackageNo() As String    ' 包装编号 字符 20 
        Get
            Return strPackageNo
        End Get
        Set(ByVal value As String)
            If strPackageNo <> value Then
                strPackageNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackageName() As String    ' 包装名称 字符 30 
        Get
            Return strPackageName
        End Get
        Set(ByVal value As String)
            If strPackageName <> value Then
                strPackageName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemPCSPerPallet() As Decimal    ' 每托件数 定点数 14 
        Get
            Return cInItemPCSPerPallet
        End Get
        Set(ByVal value As Decimal)
            If cInItemPCSPerPallet <> value Then
                cInItemPCSPerPallet = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemFreezePCS() As Decimal    ' 预留件数 定点数 14 
        Get
            Return cInItemFreezePCS
        End Get
        Set(ByVal value As Decimal)
            If cInItemFreezePCS <> value Then
                cInItemFreezePCS = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemFreezePkgPCS() As Decimal    ' 预留包装数 定点数 14 
        Get
            Return cInItemFreezePkgPCS
        End Get
        Set(ByVal value As Decimal)
            If cInItemFreezePkgPCS <> value Then
                cInItemFreezePkgPCS = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemQtyCus1() As Decimal    ' 自定义件数1 定点数 14 
        Get
            Return cInItemQtyCus1
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyCus1 <> value Then
                cInItemQtyCus1 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemQtyCus2() As Decimal    ' 自定义件数2 定点数 14 
        Get
            Return cInItemQtyCus2
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyCus2 <> value Then
                cInItemQtyCus2 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemQtyCus3() As Decimal    ' 自定义件数(内部) 定点数 14 
        Get
            Return cInItemQtyCus3
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyCus3 <> value Then
                cInItemQtyCus3 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomType() As Integer    ' 报关方式 整数 6 
        Get
            Return lCustomType
        End Get
        Set(ByVal value As Integer)
            If lCustomType <> value Then
                lCustomType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmFlag() As Integer    ' 入库完成标识 整数 6 
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal value As Integer)
            If lConfirmFlag <> value Then
                lConfirmFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmDate() As Date    ' 入库确认时间 日期 8 
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal value As Date)
            If dtConfirmDate <> value Then
                dtConfirmDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmPersonNo() As String    ' 入库确认人员 字符 20 
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal value As String)
            If strConfirmPersonNo <> value Then
                strConfirmPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The fee dates are stored, reloaded and cleared, but no method in this class computes with
    ''' them.
    ''' </summary>
    Public Property FeeBeginDate() As Date    ' 计费起始日 日期 8 
        Get
            Return dtFeeBeginDate
        End Get
        Set(ByVal value As Date)
            If dtFeeBeginDate <> value Then
                dtFeeBeginDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeStkInDate() As Date    ' 记录库存日期 日期 8 
        Get
            Return dtFeeStkInDate
        End Get
        Set(ByVal value As Date)
            If dtFeeStkInDate <> value Then
                dtFeeStkInDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeDbtCutDate() As Date    ' 当期末计费终止日 日期 8 
        Get
            Return dtFeeDbtCutDate
        End Get
        Set(ByVal value As Date)
            If dtFeeDbtCutDate <> value Then
                dtFeeDbtCutDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeCdtCutDate() As Date    ' 当期末计费截止日 日期 8 
        Get
            Return dtFeeCdtCutDate
        End Get
        Set(ByVal value As Date)
            If dtFeeCdtCutDate <> value Then
                dtFeeCdtCutDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' When the material's KeepDay is positive, MakeInItemSeperate sets this to the new production
    ''' date plus that many days.
    ''' </summary>
    Public Property ExpiryDate() As Date    ' 失效日期 日期 8 
        Get
            Return dtExpiryDate
        End Get
        Set(ByVal value As Date)
            If dtExpiryDate <> value Then
                dtExpiryDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemOutDateQty() As Decimal    ' 指定日期之前已出库数量 定点数 14 
        Get
            Return cInItemOutDateQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemOutDateQty <> value Then
                cInItemOutDateQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemAllocateQty() As Decimal    ' 已配货件数 定点数 14 
        Get
            Return cInItemAllocateQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemAllocateQty <> value Then
                cInItemAllocateQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemBarCodeQty() As Decimal    ' 已生成条码件数 定点数 14 
        Get
            Return cInItemBarCodeQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemBarCodeQty <> value Then
                cInItemBarCodeQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' MakeInItemSeperate can overwrite marks 1 and 5, and SubMakeLogUpdate compares all seven
    ''' marks with their stored values.
    ''' </summary>
    Public Property InItemMatch1No() As String    ' 入库时箱唛1 字符 30 
        Get
            Return strInItemMatch1No
        End Get
        Set(ByVal value As String)
            If strInItemMatch1No <> value Then
                strInItemMatch1No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch2No() As String    ' 入库时箱唛2 字符 30 
        Get
            Return strInItemMatch2No
        End Get
        Set(ByVal value As String)
            If strInItemMatch2No <> value Then
                strInItemMatch2No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch3No() As String    ' 入库时箱唛3 字符 30 
        Get
            Return strInItemMatch3No
        End Get
        Set(ByVal value As String)
            If strInItemMatch3No <> value Then
                strInItemMatch3No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch4No() As String    ' 入库时箱唛4 字符 30 
        Get
            Return strInItemMatch4No
        End Get
        Set(ByVal value As String)
            If strInItemMatch4No <> value Then
                strInItemMatch4No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch5No() As String    ' 入库时箱唛5 字符 40 
        Get
            Return strInItemMatch5No
        End Get
        Set(ByVal value As String)
            If strInItemMatch5No <> value Then
                strInItemMatch5No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch6No() As String    ' 入库时箱唛6 字符 30 
        Get
            Return strInItemMatch6No
        End Get
        Set(ByVal value As String)
            If strInItemMatch6No <> value Then
                strInItemMatch6No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch7No() As String    ' 入库时箱唛7 字符 30 
        Get
            Return strInItemMatch7No
        End Get
        Set(ByVal value As String)
            If strInItemMatch7No <> value Then
                strInItemMatch7No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch1Type() As Integer    ' 保税状态 整数 2 
        Get
            Return lInItemMatch1Type
        End Get
        Set(ByVal value As Integer)
            If lInItemMatch1Type <> value Then
                lInItemMatch1Type = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch2Type() As Integer    ' 箱唛2第二保税状态 整数 6 
        Get
            Return lInItemMatch2Type
        End Get
        Set(ByVal value As Integer)
            If lInItemMatch2Type <> value Then
                lInItemMatch2Type = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemQtyVirtual1() As Decimal    ' 数据字典: WMS InItemQtyVirtual1 虚拟重量 数值 14 
        Get
            Return cInItemQtyVirtual1
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyVirtual1 <> value Then
                cInItemQtyVirtual1 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemQtyVirtual2() As Decimal    ' 数据字典: WMS InItemQtyVirtual2
        Get
            Return cInItemQtyVirtual2
        End Get
        Set(ByVal value As Decimal)
            If cInItemQtyVirtual2 <> value Then
                cInItemQtyVirtual2 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemLossQty() As Decimal    ' 损耗件数 定点数 14 
        Get
            Return cInItemLossQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemLossQty <> value Then
                cInItemLossQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemLossWt() As Decimal    ' 损耗重量 定点数 14 
        Get
            Return cInItemLossWt
        End Get
        Set(ByVal value As Decimal)
            If cInItemLossWt <> value Then
                cInItemLossWt = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemBrokenQty() As Decimal    ' 破损件数 定点数 14 
        Get
            Return cInItemBrokenQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemBrokenQty <> value Then
                cInItemBrokenQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemActualLossQty() As Decimal    ' 实收损耗件数 定点数 14 
        Get
            Return cInItemActualLossQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemActualLossQty <> value Then
                cInItemActualLossQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemActualLossWt() As Decimal    ' 实收损耗重量 定点数 14 
        Get
            Return cInItemActualLossWt
        End Get
        Set(ByVal value As Decimal)
            If cInItemActualLossWt <> value Then
                cInItemActualLossWt = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InCompensationWt() As Decimal    ' 赔偿重量 定点数 14 
        Get
            Return cInCompensationWt
        End Get
        Set(ByVal value As Decimal)
            If cInCompensationWt <> value Then
                cInCompensationWt = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InCompensationAmount() As Decimal    ' 赔偿金额 定点数 14 
        Get
            Return cInCompensationAmount
        End Get
        Set(ByVal value As Decimal)
            If cInCompensationAmount <> value Then
                cInCompensationAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeCutDate() As Date    ' 出库分界日期 日期 8 
        Get
            Return dtFeeCutDate
        End Get
        Set(ByVal value As Date)
            If dtFeeCutDate <> value Then
                dtFeeCutDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The grain-inspection values from here to InItemOutMeterRate are stored and reloaded as
    ''' given; no method in this class computes with them.
    ''' </summary>
    Public Property InItemMoisture() As Decimal    ' 入库水份 定点数 14 
        Get
            Return cInItemMoisture
        End Get
        Set(ByVal value As Decimal)
            If cInItemMoisture <> value Then
                cInItemMoisture = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemImPurities() As Decimal    ' 杂质 定点数 14 
        Get
            Return cInItemImPurities
        End Get
        Set(ByVal value As Decimal)
            If cInItemImPurities <> value Then
                cInItemImPurities = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemRough() As Decimal    ' 糙率 定点数 14 
        Get
            Return cInItemRough
        End Get
        Set(ByVal value As Decimal)
            If cInItemRough <> value Then
                cInItemRough = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemRefiningMeterRate() As Decimal    ' 精米加工率 定点数 14 
        Get
            Return cInItemRefiningMeterRate
        End Get
        Set(ByVal value As Decimal)
            If cInItemRefiningMeterRate <> value Then
                cInItemRefiningMeterRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemYellowMeterRate() As Decimal    ' 黄米率 定点数 14 
        Get
            Return cInItemYellowMeterRate
        End Get
        Set(ByVal value As Decimal)
            If cInItemYellowMeterRate <> value Then
                cInItemYellowMeterRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemChaosRate() As Decimal    ' 混米率 定点数 14 
        Get
            Return cInItemChaosRate
        End Get
        Set(ByVal value As Decimal)
            If cInItemChaosRate <> value Then
                cInItemChaosRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemPureRate() As Decimal    ' 整米率 定点数 14 
        Get
            Return cInItemPureRate
        End Get
        Set(ByVal value As Decimal)
            If cInItemPureRate <> value Then
                cInItemPureRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This raises bContentChange, but SubMakeLogUpdate does not compare colour/smell. A change
    ''' here alone therefore yields a log entry that holds only its header.
    ''' </summary>
    Public Property InItemColorSmell() As String    ' 色泽气味 字符 180 
        Get
            Return strInItemColorSmell
        End Get
        Set(ByVal value As String)
            If strInItemColorSmell <> value Then
                strInItemColorSmell = value
                Call ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InItemOutMeterRate() As Decimal    ' 出仓整米率 定点数 14 
        Get
            Return cInItemOutMeterRate
        End Get
        Set(ByVal value As Decimal)
            If cInItemOutMeterRate <> value Then
                cInItemOutMeterRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemUnitprice() As Decimal    ' 计算金额 定点数 14 
        Get
            Return cInItemUnitprice
        End Get
        Set(ByVal value As Decimal)
            If cInItemUnitprice <> value Then
                cInItemUnitprice = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMessyDT() As String    ' 本批检验结果-不符合规定粮食、油料、杂质、不完善粒含量 字符 1000 
        Get
            Return strInItemMessyDT
        End Get
        Set(ByVal value As String)
            If strInItemMessyDT <> value Then
                strInItemMessyDT = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemWaterDT() As String    ' 本批检验结果-水分 字符 1000 
        Get
            Return strInItemWaterDT
        End Get
        Set(ByVal value As String)
            If strInItemWaterDT <> value Then
                strInItemWaterDT = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemAssayMonad() As String    ' 检验员 字符 1000 
        Get
            Return strInItemAssayMonad
        End Get
        Set(ByVal value As String)
            If strInItemAssayMonad <> value Then
                strInItemAssayMonad = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '从数据库中装载数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, or a failed read, jumps to L1, which clears all fields. A failed load
        ' therefore leaves the object empty with status NEW rather than half-filled.
        On Error GoTo L1
        Dim bRetValue As Boolean

        ' A missing or negative key falls back to the object's own ID. If that is also negative,
        ' False is returned without touching the fields or the message.
        If lKey < 0 Then
            lKey = lInItemID
        End If
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        bRetValue = False

        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills the fields directly, bypassing the setters, so loading neither
            ' marks the object as changed nor raises bContentChange.
            If LoadDataFromDB(lKey) = True Then
                lInItemID = lKey
                bRetValue = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '设置对象状态
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED
        LoadFromDB = bRetValue
        Exit Function
' ClearData also resets lInItemID to -1, so after a failure the object no longer refers to the key
' it was asked to load.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate: the fields come from the stored row, then the ID becomes -1
    ''' and the status NEW, so the next SaveToDB inserts a new row. For example, copying key 57
    ''' loads row 57 and clears the ID; saving then yields a new key with the same column values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lInItemID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' If this object already holds that row unchanged (status SAVED), the reload is skipped
        ' and only the ID and status are reset. An object in LOADED state is read again, which
        ' discards its unsaved edits.
        If lKey = lInItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED Then
            lInItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
            Exit Function
        End If
        If LoadFromDB(lKey) = True Then
            lInItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    '将对象数据保存到数据库
    Public Function SaveToDB() As Boolean
        ' With status SAVED, True is returned without any SQL; only NEW and LOADED reach the
        ' database. Every failure sets strErrorMsg and returns False through L1, except a failed
        ' SubCheckUpdate, which returns False directly with its own message.
        On Error GoTo L1
        Dim bRetValue As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW  '新增
                    ' These defaults apply to new rows only. Missing parent IDs become -1,
                    ' per-package and per-pallet counts of zero or less become 1, and an unset
                    ' virtual quantity copies the PCS quantity. Updates write these fields exactly
                    ' as they stand.
                    If lHBillID < 1 Then lHBillID = -1
                    If lOrderBillID < 1 Then lOrderBillID = -1
                    If cInQtyPerPackage <= 0 Then cInQtyPerPackage = 1
                    If cInItemPCSPerPallet <= 0 Then cInItemPCSPerPallet = 1
                    If cInItemQtyVirtual1 <= 0 Then cInItemQtyVirtual1 = cInItemQty
                    ' A positive system value under key 21050 fills an empty style number from the
                    ' parent's flow number. This happens before GetInsertSQL runs, so the filled
                    ' value is part of the inserted row.
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21050)) > 0 Then
                        Call SubSetInPreItemStyleNo()
                    End If
                    strSQL = GetInsertSQL()
                    ' The returned key replaces lInItemID, and a key of 0 or less counts as a
                    ' failed insert. The parent refresh below runs only after the status is SAVED,
                    ' so WMSInMain.CheckTotal sees the new row.
                    lInItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInItemID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED
                        bRetValue = True
                        Call SubCheckTotal(lInMainID)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED  '修改
                    ' The checks against outbound and palletised quantities run before anything is
                    ' written, so a refused update leaves the database untouched.
                    If Not (SubCheckUpdate()) Then
                        Return False
                    End If
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21050)) > 0 Then
                        Call SubSetInPreItemStyleNo()
                    End If
                    strSQL = GetUpdateSQL()
                    ' The log is built before the UPDATE runs because SubMakeLogUpdate reloads the
                    ' stored row to compare old values. After the UPDATE, stored and in-memory
                    ' values would match and the differences could not be found.
                    SubMakeLogUpdate()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Call SubCheckTotal(lInMainID)
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED
                        bRetValue = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so there is nothing to write,
                ' and the call still counts as success.
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED '已保存 
                    bRetValue = True
                ' OBJ_VIRTUAL, and any status not listed, is refused with an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bRetValue
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '从数据库中删除指定KEY的信息
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' The key is resolved as in LoadFromDB: a negative argument falls back to the object's own
        ' ID. With no usable ID, a message is set and False is returned before any query.
        On Error GoTo L1
        Dim bRetValue As Boolean
        Dim strSQL As String

        If lKey < 0 Then
            lKey = lInItemID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        bRetValue = False
        If G_objService.DB_IsConnect() Then
            ' A separate instance loads the row, both to confirm it exists and to keep its values
            ' for the parent refresh and the delete log after the row is gone. If it cannot be
            ' loaded, no SQL runs, this object is still cleared and False is returned.
            Dim objInItem As New WMSInItem
            objInItem.SetService(G_objService)
            If objInItem.LoadFromDB(lKey) Then
                ' SubCheckDelete vetoes deletion when the row has outbound quantity, barcodes, a
                ' confirmed parent, allocations, customs records or pallet records. Its message
                ' stays in strErrorMsg.
                If Not (SubCheckDelete(lKey)) Then
                    Return False
                End If
                ' Both statements go in one batch: the row is deleted, and any WMSInPreItem rows
                ' that point to it are unlinked by setting their InItemID to -1.
                strSQL = "Delete From WMSInItem Where InItemID= " & lKey & vbCrLf
                strSQL = strSQL & "Update WMSInPreItem Set InItemID=-1 Where InItemID= " & lKey

                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                    bRetValue = True
                    ' The parent ID comes from the separate instance, because this object's own
                    ' fields need not describe the deleted row when a key was passed in.
                    Call SubCheckTotal(objInItem.InMainID)
                    Call SubMakeLogDelete(objInItem)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
                bRetValue = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '清除数据
        Call ClearData()
        Delete = bRetValue
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Reads every column of one WMSInItem row by key. Numeric columns pass through SB_MyVal, text
    ''' columns through SB_MyTrim and dates through DB_MyDate, and each result is assigned straight
    ''' to its field. An empty result returns False and leaves the fields unchanged.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim objRs As ADODB.Recordset
        Dim strSQL As String
        strSQL = "Select * From WMSInItem Where InItemID = " & lKey
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' There is no row for this key, so the recordset is closed and False goes back to
        ' LoadFromDB, which then clears the object.
        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        End If
        ' The result is set to True before the field reads; if any read raises an error, L0 sets
        ' it back to False.
        LoadDataFromDB = True
        '字段成员赋值
        '从下面的语句中增加或删除字段
        lInMainID = CInt(G_objService.SB_MyVal(objRs.Fields("InMainID").Value))      ' 入库单号 端点数值 6 
        lInItemOut1ID = CInt(G_objService.SB_MyVal(objRs.Fields("InItemOut1ID").Value))      ' 第一次出库关联出库明细 整数 6 
        lInItemOut2ID = CInt(G_objService.SB_MyVal(objRs.Fields("InItemOut2ID").Value))      ' 第二次出库关联出库明细 整数 6 
        lInItemOut3ID = CInt(G_objService.SB_MyVal(objRs.Fields("InItemOut3ID").Value))      ' 第三次（及以后）次出库关联出库明细 整数 6 
        lInItemType = CInt(G_objService.SB_MyVal(objRs.Fields("InItemType").Value))      ' 货物状态 整数 6 
        cInItemQty = G_objService.SB_MyVal(objRs.Fields("InItemQty").Value)      ' 入库件数 定点数 14 
        cInItemPri = G_objService.SB_MyVal(objRs.Fields("InItemPri").Value)      ' 入库单价 定点数 14 
        cInItemAmount = G_objService.SB_MyVal(objRs.Fields("InItemAmount").Value)      ' 入库金额 定点数 14 
        cInItemOutQty = G_objService.SB_MyVal(objRs.Fields("InItemOutQty").Value)      ' 累计出库PCS数 定点数 14 
        cInFromItemQty = G_objService.SB_MyVal(objRs.Fields("InFromItemQty").Value)      ' 入库时件数 定点数 14 
        strInItemCargoNo = G_objService.SB_MyTrim(objRs.Fields("InItemCargoNo").Value)      ' 货物编号 字符 20 
        strInItemCargoName = G_objService.SB_MyTrim(objRs.Fields("InItemCargoName").Value)      ' 货物名称 字符 60 
        strInItemCargoModel = G_objService.SB_MyTrim(objRs.Fields("InItemCargoModel").Value)      ' 货物规格型号 字符 60 
        strInItemDesc = G_objService.SB_MyTrim(objRs.Fields("InItemDesc").Value)      ' 货物描述 字符 120 
        strInItemNote = G_objService.SB_MyTrim(objRs.Fields("InItemNote").Value)      ' 货物备注 字符 120 
        lInItemStatus = G_objService.SB_MyVal(objRs.Fields("InItemStatus").Value)      ' 入库明细状态 整数 6 
        lHBillID = CInt(G_objService.SB_MyVal(objRs.Fields("HBillID").Value))      ' 上级原始单据编号 整数 6 
        lOrderBillID = CInt(G_objService.SB_MyVal(objRs.Fields("OrderBillID").Value))      ' 上级业务发起单据 整数 6 
        cInItemLength = G_objService.SB_MyVal(objRs.Fields("InItemLength").Value)      ' 长 定点数 14 
        cInItemWidth = G_objService.SB_MyVal(objRs.Fields("InItemWidth").Value)      ' 宽 定点数 14 
        cInItemHeight = G_objService.SB_MyVal(objRs.Fields("InItemHeight").Value)      ' 高 定点数 14 
        cInItemVolumn = G_objService.SB_MyVal(objRs.Fields("InItemVolumn").Value)      ' 体积 定点数 14 
        cInItemNetWt = G_objService.SB_MyVal(objRs.Fields("InItemNetWt").Value)      ' 净重 定点数 14 
        cInItemWeight = G_objService.SB_MyVal(objRs.Fields("InItemWeight").Value)      ' 毛重 定点数 14 
        cInItemTolWt = G_objService.SB_MyVal(objRs.Fields("InItemTolWt").Value)      ' 总重 定点数 14 
        cInItemTolVol = G_objService.SB_MyVal(objRs.Fields("InItemTolVol").Value)      ' 总体积 定点数 14 
        strInItemLocation = G_objService.SB_MyTrim(objRs.Fields("InItemLocation").Value)      ' 货位编号 字符 20 
        strHBillCode = G_objService.SB_MyTrim(objRs.Fields("HBillCode").Value)      ' 客户单号 字符 20 
        lInPackageID = G_objService.SB_MyVal(objRs.Fields("InPackageID").Value)
        cInPackageQty = G_objService.SB_MyVal(objRs.Fields("InPackageQty").Value)      ' 入库件数(包装) 定点数 14 
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)          ' 制单日期 日期 8 
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)      ' 客户制单人编号 字符 20 
        strInVenderNo = G_objService.SB_MyTrim(objRs.Fields("InVenderNo").Value)      ' 供应商编号 字符 20 
        cInPrePackageQty = G_objService.SB_MyVal(objRs.Fields("InPrePackageQty").Value)      ' 预报件数(包装) 定点数 14 
        cInQtyPerPackage = G_objService.SB_MyVal(objRs.Fields("InQtyPerPackage").Value)      ' 每件包装数 定点数 14 
        strInItemColor = G_objService.SB_MyTrim(objRs.Fields("InItemColor").Value)      ' 货物颜色 字符 60 
        strInItemCode = G_objService.SB_MyTrim(objRs.Fields("InItemCode").Value)      ' 货物批号 字符 60 
        strInItemHSCode = G_objService.SB_MyTrim(objRs.Fields("InItemHSCode").Value)      ' 海关编码 字符 20 
        lOutPreItemID = G_objService.SB_MyVal(objRs.Fields("OutPreItemID").Value)      ' 关联明细号 整数 6 
        cInItemOutPkgQty = G_objService.SB_MyVal(objRs.Fields("InItemOutPkgQty").Value)      ' 累计出库件数 定点数 14 
        lFromInItemID = G_objService.SB_MyVal(objRs.Fields("FromInItemID").Value)      ' 源入库明细号 端点数值 6 
        strLocationNote = G_objService.SB_MyTrim(objRs.Fields("LocationNote").Value)      ' 货位描述 字符 40 
        strInItemStyleNo = G_objService.SB_MyTrim(objRs.Fields("InItemStyleNo").Value)      ' 入库单货物型号 字符 30 
        strInItemCodeNo = G_objService.SB_MyTrim(objRs.Fields("InItemCodeNo").Value)      ' 入库单货物批号 字符 30 
        strInItemMatch1No = G_objService.SB_MyTrim(objRs.Fields("InItemMatch1No").Value)      ' 入库时箱唛1 字符 30 
        strInItemMatch2No = G_objService.SB_MyTrim(objRs.Fields("InItemMatch2No").Value)      ' 入库时箱唛2 字符 30 
        strInItemMatch3No = G_objService.SB_MyTrim(objRs.Fields("InItemMatch3No").Value)      ' 入库时箱唛3 字符 30 
        strInItemMatch4No = G_objService.SB_MyTrim(objRs.Fields("InItemMatch4No").Value)      ' 入库时箱唛4 字符 30 
        strInItemMatch5No = G_objService.SB_MyTrim(objRs.Fields("InItemMatch5No").Value)      ' 入库时箱唛5 字符 40 
        strInItemMatch6No = G_objService.SB_MyTrim(objRs.Fields("InItemMatch6No").Value)      ' 入库时箱唛6 字符 30 
        strInItemMatch7No = G_objService.SB_MyTrim(objRs.Fields("InItemMatch7No").Value)      ' 入库时箱唛7 字符 30 
        lItemLock = G_objService.SB_MyVal(objRs.Fields("ItemLock").Value)      ' 锁标志 整数 6 


        cOutPreItemQty = G_objService.SB_MyVal(objRs.Fields("OutPreItemQty").Value)      ' 关联配货件数 定点数 14 
        dtProductionDate = G_objService.DB_MyDate(objRs.Fields("ProductionDate").Value)          ' 生产日期 日期 8 
        dtOverDate = G_objService.DB_MyDate(objRs.Fields("OverDate").Value)          ' 入库结算时间 日期 8 
        strOverPersonNo = G_objService.SB_MyTrim(objRs.Fields("OverPersonNo").Value)      ' 入库结算人员 字符 20 
        strPackageNo = G_objService.SB_MyTrim(objRs.Fields("PackageNo").Value)      ' 包装编号 字符 20 
        strPackageName = G_objService.SB_MyTrim(objRs.Fields("PackageName").Value)      ' 包装名称 字符 30 
        cInItemPCSPerPallet = G_objService.SB_MyVal(objRs.Fields("InItemPCSPerPallet").Value)      ' 每托件数 定点数 14 
        cInItemFreezePCS = G_objService.SB_MyVal(objRs.Fields("InItemFreezePCS").Value)      ' 预留件数 定点数 14 
        cInItemFreezePkgPCS = G_objService.SB_MyVal(objRs.Fields("InItemFreezePkgPCS").Value)      ' 预留包装数 定点数 14 
        cInItemQtyCus1 = G_objService.SB_MyVal(objRs.Fields("InItemQtyCus1").Value)      ' 自定义件数1 定点数 14 
        cInItemQtyCus2 = G_objService.SB_MyVal(objRs.Fields("InItemQtyCus2").Value)      ' 自定义件数2 定点数 14 
        cInItemQtyCus3 = G_objService.SB_MyVal(objRs.Fields("InItemQtyCus3").Value)      ' 自定义件数(内部) 定点数 14 
        lInItemMatch1Type = G_objService.SB_MyVal(objRs.Fields("InItemMatch1Type").Value)      ' 保税状态 整数 2 
        lInItemMatch2Type = G_objService.SB_MyVal(objRs.Fields("InItemMatch2Type").Value)      ' 箱唛2第二保税状态 整数 6 
        cInItemQtyVirtual1 = G_objService.SB_MyVal(objRs.Fields("InItemQtyVirtual1").Value)      ' 虚拟重量 数值 14 
        cInItemQtyVirtual2 = G_objService.SB_MyVal(objRs.Fields("InItemQtyVirtual2").Value)
        cInItemLossQty = G_objService.SB_MyVal(objRs.Fields("InItemLossQty").Value)      ' 损耗件数 定点数 14 
        cInItemLossWt = G_objService.SB_MyVal(objRs.Fields("InItemLossWt").Value)      ' 损耗重量 定点数 14 
        cInItemBrokenQty = G_objService.SB_MyVal(objRs.Fields("InItemBrokenQty").Value)      ' 破损件数 定点数 14 

        cInItemActualLossQty = G_objService.SB_MyVal(objRs.Fields("InItemActualLossQty").Value)      ' 实收损耗件数 定点数 14 
        cInItemActualLossWt = G_objService.SB_MyVal(objRs.Fields("InItemActualLossWt").Value)      ' 实收损耗重量 定点数 14 
        cInCompensationWt = G_objService.SB_MyVal(objRs.Fields("InCompensationWt").Value)      ' 赔偿重量 定点数 14 
        cInCompensationAmount = G_objService.SB_MyVal(objRs.Fields("InCompensationAmount").Value)      ' 赔偿金额 定点数 14 

        lCustomType = G_objService.SB_MyVal(objRs.Fields("CustomType").Value)      ' 报关方式 整数 6 
        lConfirmFlag = G_objService.SB_MyVal(objRs.Fields("ConfirmFlag").Value)      ' 入库完成标识 整数 6 
        dtConfirmDate = G_objService.DB_MyDate(objRs.Fields("ConfirmDate").Value)          ' 入库确认时间 日期 8 
        strConfirmPersonNo = G_objService.SB_MyTrim(objRs.Fields("ConfirmPersonNo").Value)      ' 入库确认人员 字符 20 
        dtFeeBeginDate = G_objService.DB_MyDate(objRs.Fields("FeeBeginDate").Value)          ' 计费起始日 日期 8 
        dtFeeStkInDate = G_objService.DB_MyDate(objRs.Fields("FeeStkInDate").Value)          ' 记录库存日期 日期 8 
        dtFeeDbtCutDate = G_objService.DB_MyDate(objRs.Fields("FeeDbtCutDate").Value)          ' 当期末计费终止日 日期 8 
        dtFeeCdtCutDate = G_objService.DB_MyDate(objRs.Fields("FeeCdtCutDate").Value)          ' 当期末计费截止日 日期 8 
        cInItemOutDateQty = G_objService.SB_MyVal(objRs.Fields("InItemOutDateQty").Value)      ' 指定日期之前已出库数量 定点数 14 
        dtExpiryDate = G_objService.DB_MyDate(objRs.Fields("ExpiryDate").Value)           ' 失效日期 日期 8 
        cInItemAllocateQty = G_objService.SB_MyVal(objRs.Fields("InItemAllocateQty").Value)      ' 已配货件数 定点数 14 
        cInItemBarCodeQty = G_objService.SB_MyVal(objRs.Fields("InItemBarCodeQty").Value)      ' 已生成条码件数 定点数 14 
        dtFeeCutDate = G_objService.DB_MyDate(objRs.Fields("FeeCutDate").Value)            ' 出库分界日期 日期 8 

        cInItemMoisture = G_objService.SB_MyVal(objRs.Fields("InItemMoisture").Value)      '入库水份 定点数 14 
        cInItemImPurities = G_objService.SB_MyVal(objRs.Fields("InItemImPurities").Value)      '杂质 定点数 14 
        cInItemRough = G_objService.SB_MyVal(objRs.Fields("InItemRough").Value)      '糙率 定点数 14 
        cInItemRefiningMeterRate = G_objService.SB_MyVal(objRs.Fields("InItemRefiningMeterRate").Value)      '精米加工率 定点数 14 
        cInItemYellowMeterRate = G_objService.SB_MyVal(objRs.Fields("InItemYellowMeterRate").Value)      '黄米率 定点数 14 
        cInItemChaosRate = G_objService.SB_MyVal(objRs.Fields("InItemChaosRate").Value)      '混米率 定点数 14 
        cInItemPureRate = G_objService.SB_MyVal(objRs.Fields("InItemPureRate").Value)      '整米率 定点数 14 
        strInItemColorSmell = G_objService.SB_MyTrim(objRs.Fields("InItemColorSmell").Value)      '色泽气味 字符 180 
        cInItemOutMeterRate = G_objService.SB_MyVal(objRs.Fields("InItemOutMeterRate").Value)      '出仓整米率 定点数 14 
        cInItemUnitprice = G_objService.SB_MyVal(objRs.Fields("InItemUnitprice").Value)      '拆借费 || 计算金额 定点数 14     lInItemStatus = 2 ：已保存    
        strInItemMessyDT = G_objService.SB_MyTrim(objRs.Fields("InItemMessyDT").Value)      '本批检验结果-不符合规定粮食、油料、杂质、不完善粒含量 字符  1000 
        strInItemWaterDT = G_objService.SB_MyTrim(objRs.Fields("InItemWaterDT").Value)      '本批检验结果-水分 字符  1000 
        strInItemAssayMonad = G_objService.SB_MyTrim(objRs.Fields("InItemAssayMonad").Value)      '检验员 字符  1000 


        objRs.Close()
        Exit Function
L0:
        ' The recordset is closed only if it was opened, because the error can come from the query
        ' itself before objRs holds an open recordset.
        If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds one UPDATE that writes every column except the key, keyed on lInItemID, so each save
    ''' rewrites the whole row from memory. Text is quoted after SB_FormatSQLString, dates are
    ''' quoted as year-month-day hour:minute:second text, and numbers are concatenated as they are.
    ''' A new column must be added here, in GetInsertSQL, in LoadDataFromDB and in ClearData.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSInItem Set "
        strSQL = strSQL & "InMainID=" & lInMainID & ","            ' 入库单号 端点数值 6 
        strSQL = strSQL & "InItemOut1ID=" & lInItemOut1ID & ","            ' 第一次出库关联出库明细 整数 6 
        strSQL = strSQL & "InItemOut2ID=" & lInItemOut2ID & ","            ' 第二次出库关联出库明细 整数 6 
        strSQL = strSQL & "InItemOut3ID=" & lInItemOut3ID & ","            ' 第三次（及以后）次出库关联出库明细 整数 6 
        strSQL = strSQL & "InItemType=" & lInItemType & ","            ' 货物状态 整数 6 
        strSQL = strSQL & "InItemQty=" & cInItemQty & ","            ' 入库件数 定点数 14 
        strSQL = strSQL & "InItemPri=" & cInItemPri & ","            ' 入库单价 定点数 14 
        strSQL = strSQL & "InItemAmount=" & cInItemAmount & ","            ' 入库金额 定点数 14 
        strSQL = strSQL & "InItemOutQty=" & cInItemOutQty & ","            ' 累计出库PCS数 定点数 14 
        strSQL = strSQL & "InFromItemQty=" & cInFromItemQty & ","          '入库时件数 定点数 14 
        strSQL = strSQL & "InItemCargoNo='" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"           ' 货物编号 字符 20 
        strSQL = strSQL & "InItemCargoName='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"           ' 货物名称 字符 60 
        strSQL = strSQL & "InItemCargoModel='" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"          ' 货物规格型号 字符 60 
        strSQL = strSQL & "InItemDesc='" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"          ' 货物描述 字符 120 
        strSQL = strSQL & "InItemNote='" & G_objService.SB_FormatSQLString(strInItemNote) & "',"          ' 货物备注 字符 120 
        strSQL = strSQL & "InItemStatus=" & lInItemStatus & ","            ' 入库明细状态 整数 6 
        strSQL = strSQL & "HBillID=" & lHBillID & ","            ' 上级原始单据编号 整数 6 
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","            ' 上级业务发起单据 整数 6 
        strSQL = strSQL & "InItemLength=" & cInItemLength & ","            ' 长 定点数 14 
        strSQL = strSQL & "InItemWidth=" & cInItemWidth & ","            ' 宽 定点数 14 
        strSQL = strSQL & "InItemHeight=" & cInItemHeight & ","            ' 高 定点数 14 
        strSQL = strSQL & "InItemVolumn=" & cInItemVolumn & ","            ' 体积 定点数 14 
        strSQL = strSQL & "InItemNetWt=" & cInItemNetWt & ","            ' 净重 定点数 14 
        strSQL = strSQL & "InItemWeight=" & cInItemWeight & ","            ' 毛重 定点数 14 
        strSQL = strSQL & "InItemTolWt=" & cInItemTolWt & ","          '定点数 14 
        strSQL = strSQL & "InItemTolVol=" & cInItemTolVol & ","            ' 总体积 定点数 14 
        strSQL = strSQL & "InItemLocation='" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"           ' 货位编号 字符 20 
        strSQL = strSQL & "HBillCode='" & G_objService.SB_FormatSQLString(strHBillCode) & "',"          ' 客户单号 字符 20 
        strSQL = strSQL & "InPackageID=" & lInPackageID & ","
        strSQL = strSQL & "InPackageQty=" & cInPackageQty & ","            ' 入库件数(包装) 定点数 14 
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 制单日期 日期 8 
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"           ' 客户制单人编号 字符 20 
        strSQL = strSQL & "InVenderNo='" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"           ' 供应商编号 字符 20 
        strSQL = strSQL & "InPrePackageQty=" & cInPrePackageQty & ","            ' 预报件数(包装) 定点数 14 
        strSQL = strSQL & "InQtyPerPackage=" & cInQtyPerPackage & ","            ' 每件包装数 定点数 14 
        strSQL = strSQL & "InItemColor='" & G_objService.SB_FormatSQLString(strInItemColor) & "',"           ' 货物颜色 字符 60 
        strSQL = strSQL & "InItemCode='" & G_objService.SB_FormatSQLString(strInItemCode) & "',"           ' 货物批号 字符 60 
        strSQL = strSQL & "InItemHSCode='" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"           ' 海关编码 字符 20 
        strSQL = strSQL & "OutPreItemID=" & lOutPreItemID & ","            ' 关联明细号 整数 6 
        strSQL = strSQL & "InItemOutPkgQty=" & cInItemOutPkgQty & ","            ' 累计出库件数 定点数 14 
        strSQL = strSQL & "FromInItemID=" & lFromInItemID & ","           ' 源入库明细号 端点数值 6 
        strSQL = strSQL & "LocationNote='" & G_objService.SB_FormatSQLString(strLocationNote) & "',"           ' 货位描述 字符 40 
        strSQL = strSQL & "InItemStyleNo='" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"           ' 入库单货物型号 字符 30 
        strSQL = strSQL & "InItemCodeNo='" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"           ' 入库单货物批号 字符 30 
        strSQL = strSQL & "InItemMatch1No='" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"           ' 入库时箱唛1 字符 30 
        strSQL = strSQL & "InItemMatch2No='" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"           ' 入库时箱唛2 字符 30 
        strSQL = strSQL & "InItemMatch3No='" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"           ' 入库时箱唛3 字符 30 
        strSQL = strSQL & "InItemMatch4No='" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"           ' 入库时箱唛4 字符 30 
        strSQL = strSQL & "InItemMatch5No='" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"           ' 入库时箱唛5 字符 40 
        strSQL = strSQL & "InItemMatch6No='" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"           ' 入库时箱唛6 字符 30 
        strSQL = strSQL & "InItemMatch7No='" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"           ' 入库时箱唛7 字符 30 
        strSQL = strSQL & "InItemMatch1Type=" & lInItemMatch1Type & ","           ' 保税状态 整数 2 
        strSQL = strSQL & "InItemMatch2Type=" & lInItemMatch2Type & ","           ' 箱唛2第二保税状态 整数 6 
        strSQL = strSQL & "InItemQtyVirtual1=" & cInItemQtyVirtual1 & ","            ' 虚拟重量 数值 14 
        strSQL = strSQL & "InItemQtyVirtual2=" & cInItemQtyVirtual2 & ","

        strSQL = strSQL & "InItemLossQty=" & cInItemLossQty & ","            ' 损耗件数 定点数 14 
        strSQL = strSQL & "InItemLossWt=" & cInItemLossWt & ","            ' 损耗重量 定点数 14 
        strSQL = strSQL & "InItemBrokenQty=" & cInItemBrokenQty & ","            ' 破损件数 定点数 14 

        strSQL = strSQL & "InItemActualLossQty=" & cInItemActualLossQty & ","            ' 实收损耗件数 定点数 14 
        strSQL = strSQL & "InItemActualLossWt=" & cInItemActualLossWt & ","            ' 实收损耗重量 定点数 14 

        strSQL = strSQL & "InCompensationWt=" & cInCompensationWt & ","            ' 赔偿重量 定点数 14 
        strSQL = strSQL & "InCompensationAmount=" & cInCompensationAmount & ","            ' 赔偿金额 定点数 14 

        strSQL = strSQL & "ItemLock=" & lItemLock & ","           ' 锁标志 整数 6 

        strSQL = strSQL & "OutPreItemQty=" & cOutPreItemQty & ","            ' 关联配货件数 定点数 14 
        strSQL = strSQL & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 生产日期 日期 8 
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 入库结算时间 日期 8 
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"           ' 入库结算人员 字符 20 
        strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"           ' 包装编号 字符 20 
        strSQL = strSQL & "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"           ' 包装名称 字符 30 
        strSQL = strSQL & "InItemPCSPerPallet=" & cInItemPCSPerPallet & ","            ' 每托件数 定点数 14 
        strSQL = strSQL & "InItemFreezePCS=" & cInItemFreezePCS & ","            ' 预留件数 定点数 14 
        strSQL = strSQL & "InItemFreezePkgPCS=" & cInItemFreezePkgPCS & ","           ' 预留包装数 定点数 14 
        strSQL = strSQL & "InItemQtyCus1=" & cInItemQtyCus1 & ","            ' 自定义件数1 定点数 14 
        strSQL = strSQL & "InItemQtyCus2=" & cInItemQtyCus2 & ","            ' 自定义件数2 定点数 14 
        strSQL = strSQL & "InItemQtyCus3=" & cInItemQtyCus3 & ","            ' 自定义件数(内部) 定点数 14 
        strSQL = strSQL & "CustomType=" & lCustomType & ","            ' 报关方式 整数 6 
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","            ' 入库完成标识 整数 6 
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 入库确认时间 日期 8 
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"           ' 入库确认人员 字符 20 
        strSQL = strSQL & "FeeBeginDate='" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 计费起始日 日期 8 
        strSQL = strSQL & "FeeStkInDate='" & Format(dtFeeStkInDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 记录库存日期 日期 8 
        strSQL = strSQL & "FeeDbtCutDate='" & Format(dtFeeDbtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 当期末计费终止日 日期 8 
        strSQL = strSQL & "FeeCdtCutDate='" & Format(dtFeeCdtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 当期末计费截止日 日期 8 
        strSQL = strSQL & "ExpiryDate='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 失效日期 日期 8 
        strSQL = strSQL & "FeeCutDate='" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"           ' 出库分界日期 日期 8 
        strSQL = strSQL & "InItemOutDateQty=" & cInItemOutDateQty & ","            ' 指定日期之前已出库数量 定点数 14 
        strSQL = strSQL & "InItemAllocateQty=" & cInItemAllocateQty & ","            ' 已配货件数 定点数 14 
        strSQL = strSQL & "InItemBarCodeQty=" & cInItemBarCodeQty & ","            ' 已生成条码件数 定点数 14 
        strSQL = strSQL & "InItemMoisture=" & cInItemMoisture & ","            'InItemMoisture 入库水份 定点数 14 
        strSQL = strSQL & "InItemImPurities=" & cInItemImPurities & ","            'InItemImPurities 杂质 定点数 14 
        strSQL = strSQL & "InItemRough=" & cInItemRough & ","            'InItemRough 糙率 定点数 14 
        strSQL = strSQL & "InItemRefiningMeterRate=" & cInItemRefiningMeterRate & ","            'InItemRefiningMeterRate 精米加工率 定点数 14 
        strSQL = strSQL & "InItemYellowMeterRate=" & cInItemYellowMeterRate & ","            'InItemYellowMeterRate 黄米率 定点数 14 
        strSQL = strSQL & "InItemChaosRate=" & cInItemChaosRate & ","            'InItemChaosRate 混米率 定点数 14 
        strSQL = strSQL & "InItemPureRate=" & cInItemPureRate & ","            'InItemPureRate 整米率 定点数 14 
        strSQL = strSQL & "InItemColorSmell='" & G_objService.SB_FormatSQLString(strInItemColorSmell) & "',"            'InItemColorSmell 色泽气味 字符 180 
        strSQL = strSQL & "InItemOutMeterRate=" & cInItemOutMeterRate & ","            'InItemOutMeterRate 出仓整米率 定点数 14 
        strSQL = strSQL & "InItemUnitprice=" & cInItemUnitprice & ","            ' InItemUnitprice 拆借费 || 计算金额 定点数 14     lInItemStatus = 2 ：已保存    
        strSQL = strSQL & "InItemMessyDT='" & G_objService.SB_FormatSQLString(strInItemMessyDT) & "',"           'InItemMessyDT 本批检验结果-不符合规定粮食、油料、杂质、不完善粒含量 字符  1000 
        strSQL = strSQL & "InItemWaterDT='" & G_objService.SB_FormatSQLString(strInItemWaterDT) & "',"           'InItemWaterDT 本批检验结果-水分 字符  1000 
        ' The last assignment has no trailing comma because the WHERE clause follows directly.
        strSQL = strSQL & "InItemAssayMonad='" & G_objService.SB_FormatSQLString(strInItemAssayMonad) & "'"           'InItemAssayMonad 检验员 字符  1000 

        ' lInItemID must already be the stored key; SaveToDB calls this only for LOADED objects.
        strSQL = strSQL & " Where InItemID=" & lInItemID
        Return strSQL
    End Function
    ''' <summary>
    ''' Builds one INSERT with a column list and a matching VALUES list. The key column is left out
    ''' so the database assigns it, and SaveToDB reads it back through DB_GetInsertID. The two lists
    ''' are paired only by position, so any column added or moved in one list must be added or moved
    ''' at the same place in the other.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into WMSInItem ("
        strSQL = strSQL & "InMainID,"          ' 入库单号 端点数值 6 
        strSQL = strSQL & "InItemOut1ID,"          ' 第一次出库关联出库明细 整数 6 
        strSQL = strSQL & "InItemOut2ID,"          ' 第二次出库关联出库明细 整数 6 
        strSQL = strSQL & "InItemOut3ID,"          ' 第三次（及以后）次出库关联出库明细 整数 6 
        strSQL = strSQL & "InItemType,"          ' 货物状态 整数 6 
        strSQL = strSQL & "InItemQty,"          ' 入库件数 定点数 14 
        strSQL = strSQL & "InItemPri,"          ' 入库单价 定点数 14 
        strSQL = strSQL & "InItemAmount,"          ' 入库金额 定点数 14 
        strSQL = strSQL & "InItemOutQty,"          ' 累计出库PCS数 定点数 14 
        strSQL = strSQL & "InFromItemQty,"        '入库时件数 定点数 14 
        strSQL = strSQL & "InItemCargoNo,"          ' 货物编号 字符 20 
        strSQL = strSQL & "InItemCargoName,"          ' 货物名称 字符 60 
        strSQL = strSQL & "InItemCargoModel,"          ' 货物规格型号 字符 60 
        strSQL = strSQL & "InItemDesc,"          ' 货物描述 字符 120 
        strSQL = strSQL & "InItemNote,"          ' 货物备注 字符 120 
        strSQL = strSQL & "InItemStatus,"          ' 入库明细状态 整数 6 
        strSQL = strSQL & "HBillID,"          ' 上级原始单据编号 整数 6 
        strSQL = strSQL & "OrderBillID,"          ' 上级业务发起单据 整数 6 
        strSQL = strSQL & "InItemLength,"          ' 长 定点数 14 
        strSQL = strSQL & "InItemWidth,"          ' 宽 定点数 14 
        strSQL = strSQL & "InItemHeight,"          ' 高 定点数 14 
        strSQL = strSQL & "InItemVolumn,"          ' 体积 定点数 14 
        strSQL = strSQL & "InItemNetWt,"          ' 净重 定点数 14 
        strSQL = strSQL & "InItemWeight,"          ' 毛重 定点数 14 
        strSQL = strSQL & "InItemTolWt,"        '定点数 14 
        strSQL = strSQL & "InItemTolVol,"          ' 总体积 定点数 14 
        strSQL = strSQL & "InItemLocation,"          ' 货位编号 字符 20 
        strSQL = strSQL & "HBillCode,"          ' 客户单号 字符 20 
        strSQL = strSQL & "InPackageID,"
        strSQL = strSQL & "InPackageQty,"          ' 入库件数(包装) 定点数 14 
        strSQL = strSQL & "MakingDate,"          ' 制单日期 日期 8 
        strSQL = strSQL & "MakingPersonNo,"          ' 客户制单人编号 字符 20 
        strSQL = strSQL & "InVenderNo,"          ' 供应商编号 字符 20 
        strSQL = strSQL & "InPrePackageQty,"          ' 预报件数(包装) 定点数 14 
        strSQL = strSQL & "InQtyPerPackage,"          ' 每件包装数 定点数 14 
        strSQL = strSQL & "InItemColor,"          ' 货物颜色 字符 60 
        strSQL = strSQL & "InItemCode,"          ' 货物批号 字符 60 
        strSQL = strSQL & "InItemHSCode,"          ' 海关编码 字符 20 
        strSQL = strSQL & "OutPreItemID,"          ' 关联明细号 整数 6 
        strSQL = strSQL & "InItemOutPkgQty,"          ' 累计出库件数 定点数 14 
        strSQL = strSQL & "FromInItemID,"        ' 源入库明细号 端点数值 6 
        strSQL = strSQL & "LocationNote,"          ' 货位描述 字符 40 
        strSQL = strSQL & "InItemStyleNo,"          ' 入库单货物型号 字符 30 
        strSQL = strSQL & "InItemCodeNo,"          ' 入库单货物批号 字符 30 
        strSQL = strSQL & "InItemMatch1No,"          ' 入库时箱唛1 字符 30 
        strSQL = strSQL & "InItemMatch2No,"          ' 入库时箱唛2 字符 30 
        strSQL = strSQL & "InItemMatch3No,"          ' 入库时箱唛3 字符 30 
        strSQL = strSQL & "InItemMatch4No,"          ' 入库时箱唛4 字符 30 
        strSQL = strSQL & "InItemMatch5No,"          ' 入库时箱唛5 字符 40 
        strSQL = strSQL & "InItemMatch6No,"          ' 入库时箱唛6 字符 30 
        strSQL = strSQL & "InItemMatch7No,"          ' 入库时箱唛7 字符 30 
        strSQL = strSQL & "InItemMatch1Type,"          ' 保税状态 整数 2 
        strSQL = strSQL & "InItemMatch2Type,"          ' 箱唛2第二保税状态 整数 6 
        strSQL = strSQL & "InItemQtyVirtual1,"          ' 虚拟重量 数值 14 
        strSQL = strSQL & "InItemQtyVirtual2,"

        strSQL = strSQL & "InItemLossQty,"          ' 损耗件数 定点数 14 
        strSQL = strSQL & "InItemLossWt,"          ' 损耗重量 定点数 14 
        strSQL = strSQL & "InItemBrokenQty,"


        strSQL = strSQL & "InItemActualLossQty,"          ' 实收损耗件数 定点数 14 
        strSQL = strSQL & "InItemActualLossWt,"          ' 实收损耗重量 定点数 14 
        strSQL = strSQL & "InCompensationWt,"          ' 赔偿重量 定点数 14 
        strSQL = strSQL & "InCompensationAmount,"          ' 赔偿金额 定点数 14 

        strSQL = strSQL & "ItemLock,"          ' 锁标志 整数 6 

        strSQL = strSQL & "OutPreItemQty,"          ' 关联配货件数 定点数 14 
        strSQL = strSQL & "ProductionDate,"          ' 生产日期 日期 8 
        strSQL = strSQL & "OverDate,"          ' 入库结算时间 日期 8 
        strSQL = strSQL & "OverPersonNo,"          ' 入库结算人员 字符 20 
        strSQL = strSQL & "PackageNo,"          ' 包装编号 字符 20 
        strSQL = strSQL & "PackageName,"          ' 包装名称 字符 30 
        strSQL = strSQL & "InItemPCSPerPallet,"          ' 每托件数 定点数 14 
        strSQL = strSQL & "InItemFreezePCS,"          ' 预留件数 定点数 14 
        strSQL = strSQL & "InItemFreezePkgPCS,"          ' 预留包装数 定点数 14 
        strSQL = strSQL & "InItemQtyCus1,"          ' 自定义件数1 定点数 14 
        strSQL = strSQL & "InItemQtyCus2,"          ' 自定义件数2 定点数 14 
        strSQL = strSQL & "InItemQtyCus3,"          ' 自定义件数(内部) 定点数 14 
        strSQL = strSQL & "CustomType,"          ' 报关方式 整数 6 
        strSQL = strSQL & "ConfirmFlag,"          ' 入库完成标识 整数 6 
        strSQL = strSQL & "ConfirmDate,"          ' 入库确认时间 日期 8 
        strSQL = strSQL & "ConfirmPersonNo,"          ' 入库确认人员 字符 20 
        strSQL = strSQL & "FeeBeginDate,"          ' 计费起始日 日期 8 
        strSQL = strSQL & "FeeStkInDate,"          ' 记录库存日期 日期 8 
        strSQL = strSQL & "FeeDbtCutDate,"          ' 当期末计费终止日 日期 8 
        strSQL = strSQL & "FeeCdtCutDate,"          ' 当期末计费截止日 日期 8 
        ' FeeCutDate comes before ExpiryDate in this list, and the VALUES list keeps the same
        ' order.
        strSQL = strSQL & "FeeCutDate,"          ' 出库分界日期 日期 8 
        strSQL = strSQL & "ExpiryDate,"          ' 失效日期 日期 8 
        strSQL = strSQL & "InItemOutDateQty,"          ' 指定日期之前已出库数量 定点数 14 
        strSQL = strSQL & "InItemAllocateQty,"          ' 已配货件数 定点数 14 
        strSQL = strSQL & "InItemBarCodeQty,"          ' 已生成条码件数 定点数 14 
        strSQL = strSQL & "InItemMoisture,"          '入库水份 定点数 14 
        strSQL = strSQL & "InItemImPurities,"          '杂质 定点数 14 
        strSQL = strSQL & "InItemRough,"          '糙率 定点数 14 
        strSQL = strSQL & "InItemRefiningMeterRate,"          '精米加工率 定点数 14 
        strSQL = strSQL & "InItemYellowMeterRate,"          '黄米率 定点数 14 
        strSQL = strSQL & "InItemChaosRate,"          '混米率 定点数 14 
        strSQL = strSQL & "InItemPureRate,"          '整米率 定点数 14 
        strSQL = strSQL & "InItemColorSmell,"          '色泽气味 字符 180 
        strSQL = strSQL & "InItemOutMeterRate,"          '出仓整米率 定点数 14 
        strSQL = strSQL & "InItemUnitprice,"          '拆借费 || 计算金额 定点数 14     lInItemStatus = 2 ：已保存    
        strSQL = strSQL & "InItemMessyDT,"          '本批检验结果-不符合规定粮食、油料、杂质、不完善粒含量 字符  1000 
        strSQL = strSQL & "InItemWaterDT,"          '本批检验结果-水分 字符  1000 
        ' The final column carries no comma because the list closes next.
        strSQL = strSQL & "InItemAssayMonad"          '检验员 字符  1000 
        strSQL = strSQL & ") Values("
        ' The values start here, in the same order as the columns above; each text value is quoted
        ' after SB_FormatSQLString.
        strSQL = strSQL & lInMainID & ","          ' 入库单号 端点数值 6 
        strSQL = strSQL & lInItemOut1ID & ","          ' 第一次出库关联出库明细 整数 6 
        strSQL = strSQL & lInItemOut2ID & ","          ' 第二次出库关联出库明细 整数 6 
        strSQL = strSQL & lInItemOut3ID & ","          ' 第三次（及以后）次出库关联出库明细 整数 6 
        strSQL = strSQL & lInItemType & ","          ' 货物状态 整数 6 
        strSQL = strSQL & cInItemQty & ","          ' 入库件数 定点数 14 
        strSQL = strSQL & cInItemPri & ","          ' 入库单价 定点数 14 
        strSQL = strSQL & cInItemAmount & ","          ' 入库金额 定点数 14 
        strSQL = strSQL & cInItemOutQty & ","          ' 累计出库PCS数 定点数 14 
        strSQL = strSQL & cInFromItemQty & ","        '入库时件数 定点数 14 

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"          ' 货物编号 字符 20 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"          ' 货物名称 字符 60 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"          ' 货物规格型号 字符 60 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"          ' 货物描述 字符 120 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemNote) & "',"          ' 货物备注 字符 120 
        strSQL = strSQL & lInItemStatus & ","          ' 入库明细状态 整数 6 
        strSQL = strSQL & lHBillID & ","          ' 上级原始单据编号 整数 6 
        strSQL = strSQL & lOrderBillID & ","          ' 上级业务发起单据 整数 6 
        strSQL = strSQL & cInItemLength & ","          ' 长 定点数 14 
        strSQL = strSQL & cInItemWidth & ","          ' 宽 定点数 14 
        strSQL = strSQL & cInItemHeight & ","          ' 高 定点数 14 
        strSQL = strSQL & cInItemVolumn & ","          ' 体积 定点数 14 
        strSQL = strSQL & cInItemNetWt & ","          ' 净重 定点数 14 
        strSQL = strSQL & cInItemWeight & ","          ' 毛重 定点数 14 
        strSQL = strSQL & cInItemTolWt & ","        '定点数 14 
        strSQL = strSQL & cInItemTolVol & ","          ' 总体积 定点数 14 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"          ' 货位编号 字符 20 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBillCode) & "',"          ' 客户单号 字符 20 
        strSQL = strSQL & lInPackageID & ","
        strSQL = strSQL & cInPackageQty & ","          ' 入库件数(包装) 定点数 14 
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 制单日期 日期 8 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"          ' 客户制单人编号 字符 20 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"          ' 供应商编号 字符 20 
        strSQL = strSQL & cInPrePackageQty & ","          ' 预报件数(包装) 定点数 14 
        strSQL = strSQL & cInQtyPerPackage & ","          ' 每件包装数 定点数 14 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemColor) & "',"          ' 货物颜色 字符 60 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCode) & "',"          ' 货物批号 字符 60 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"          ' 海关编码 字符 20 
        strSQL = strSQL & lOutPreItemID & ","          ' 关联明细号 整数 6 
        strSQL = strSQL & cInItemOutPkgQty & ","          ' 累计出库件数 定点数 14 
        strSQL = strSQL & lFromInItemID & ","        ' 源入库明细号 端点数值 6 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNote) & "',"          ' 货位描述 字符 40 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"          ' 入库单货物型号 字符 30 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"          ' 入库单货物批号 字符 30 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"          ' 入库时箱唛1 字符 30 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"          ' 入库时箱唛2 字符 30 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"          ' 入库时箱唛3 字符 30 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"          ' 入库时箱唛4 字符 30 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"          ' 入库时箱唛5 字符 40 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"          ' 入库时箱唛6 字符 30 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"          ' 入库时箱唛7 字符 30 
        strSQL = strSQL & lInItemMatch1Type & ","          ' 保税状态 整数 2 
        strSQL = strSQL & lInItemMatch2Type & ","          ' 箱唛2第二保税状态 整数 6 
        strSQL = strSQL & cInItemQtyVirtual1 & ","          ' 虚拟重量 数值 14 
        strSQL = strSQL & cInItemQtyVirtual2 & ","

        strSQL = strSQL & cInItemLossQty & ","          ' 损耗件数 定点数 14 
        strSQL = strSQL & cInItemLossWt & ","          ' 损耗重量 定点数 14 
        strSQL = strSQL & cInItemBrokenQty & ","          ' 破损件数 定点数 14 

        strSQL = strSQL & cInItemActualLossQty & ","          ' 实收损耗件数 定点数 14 
        strSQL = strSQL & cInItemActualLossWt & ","          ' 实收损耗重量 定点数 14 
        strSQL = strSQL & cInCompensationWt & ","          ' 赔偿重量 定点数 14 
        strSQL = strSQL & cInCompensationAmount & ","          ' 赔偿金额 定点数 14 

        strSQL = strSQL & lItemLock & ","          ' 锁标志 整数 6 

        strSQL = strSQL & cOutPreItemQty & ","          ' 关联配货件数 定点数 14 
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 生产日期 日期 8 
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 入库结算时间 日期 8 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"          ' 入库结算人员 字符 20 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"          ' 包装编号 字符 20 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"          ' 包装名称 字符 30 
        strSQL = strSQL & cInItemPCSPerPallet & ","          ' 每托件数 定点数 14 
        strSQL = strSQL & cInItemFreezePCS & ","          ' 预留件数 定点数 14 
        strSQL = strSQL & cInItemFreezePkgPCS & ","          ' 预留包装数 定点数 14 
        strSQL = strSQL & cInItemQtyCus1 & ","          ' 自定义件数1 定点数 14 
        strSQL = strSQL & cInItemQtyCus2 & ","          ' 自定义件数2 定点数 14 
        strSQL = strSQL & cInItemQtyCus3 & ","          ' 自定义件数(内部) 定点数 14 
        strSQL = strSQL & lCustomType & ","          ' 报关方式 整数 6 
        strSQL = strSQL & lConfirmFlag & ","          ' 入库完成标识 整数 6 
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 入库确认时间 日期 8 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"          ' 入库确认人员 字符 20 
        strSQL = strSQL & "'" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 计费起始日 日期 8 
        strSQL = strSQL & "'" & Format(dtFeeStkInDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 记录库存日期 日期 8 
        strSQL = strSQL & "'" & Format(dtFeeDbtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 当期末计费终止日 日期 8 
        strSQL = strSQL & "'" & Format(dtFeeCdtCutDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 当期末计费截止日 日期 8 
        strSQL = strSQL & "'" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 出库分界日期 日期 8 
        strSQL = strSQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"          ' 失效日期 日期 8 
        strSQL = strSQL & cInItemOutDateQty & ","          ' 指定日期之前已出库数量 定点数 14 
        strSQL = strSQL & cInItemAllocateQty & ","          ' 已配货件数 定点数 14 
        strSQL = strSQL & cInItemBarCodeQty & ","          ' 已生成条码件数 定点数 14       
        strSQL = strSQL & cInItemMoisture & ","          '入库水份 定点数 14 
        strSQL = strSQL & cInItemImPurities & ","          '杂质 定点数 14 
        strSQL = strSQL & cInItemRough & ","          '糙率 定点数 14 
        strSQL = strSQL & cInItemRefiningMeterRate & ","          '精米加工率 定点数 14 
        strSQL = strSQL & cInItemYellowMeterRate & ","          '黄米率 定点数 14 
        strSQL = strSQL & cInItemChaosRate & ","          '混米率 定点数 14 
        strSQL = strSQL & cInItemPureRate & ","          '整米率 定点数 14 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemColorSmell) & "',"          '色泽气味 字符 180 
        strSQL = strSQL & cInItemOutMeterRate & ","          '出仓整米率 定点数 14 
        strSQL = strSQL & cInItemUnitprice & ","          '拆借费 || 计算金额 定点数 14     lInItemStatus = 2 ：已保存    
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMessyDT) & "',"          '本批检验结果-不符合规定粮食、油料、杂质、不完善粒含量 字符  1000 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemWaterDT) & "',"          '本批检验结果-水分 字符  1000 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemAssayMonad) & "'"          '检验员 字符  1000 
        strSQL = strSQL & ")"
        Return strSQL
    End Function
    '清除所有数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status goes back to NEW first, so the ItemLock property assignment below cannot move
        ' it to LOADED.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW

        ' Fields that refer to other rows use -1 for "none"; SaveToDB and SubCheckTotal test for
        ' values above 0.
        lInItemID = -1          '' 出入库明细号 端点数值 6  主关键字
        lInMainID = -1          '' 入库单号 端点数值 6 
        lInItemOut1ID = -1         '' 第一次出库关联出库明细 整数 6 
        lInItemOut2ID = -1         '' 第二次出库关联出库明细 整数 6 
        lInItemOut3ID = -1         '' 第三次（及以后）次出库关联出库明细 整数 6 
        lInItemType = 0          '' 货物状态 整数 6 
        cInItemQty = 0          '' 入库件数 定点数 14 
        cInItemPri = 0          '' 入库单价 定点数 14 
        cInItemAmount = 0         '' 入库金额 定点数 14 
        cInItemOutQty = 0       '' 累计出库PCS数 定点数 14 
        cInFromItemQty = 0        '入库时件数 定点数 14 
        strInItemCargoNo = ""        '' 货物编号 字符 20 
        strInItemCargoName = ""        '' 货物名称 字符 60 
        strInItemCargoModel = ""        '' 货物规格型号 字符 60 
        strInItemDesc = ""        '' 货物描述 字符 120 
        strInItemNote = ""        '' 货物备注 字符 120 
        lInItemStatus = 0          '' 入库明细状态 整数 6 
        lHBillID = -1         ' 上级原始单据编号 整数 6 
        lOrderBillID = -1         '' 上级业务发起单据 整数 6 
        cInItemLength = 0          '' 长 定点数 14 
        cInItemWidth = 0          '' 宽 定点数 14 
        cInItemHeight = 0          '' 高 定点数 14 
        cInItemVolumn = 0        '' 体积 定点数 14 
        cInItemNetWt = 0          '' 净重 定点数 14 
        cInItemWeight = 0          '' 毛重 定点数 14 
        cInItemTolWt = 0       '定点数 14 
        cInItemTolVol = 0          '' 总体积 定点数 14 
        strInItemLocation = ""        '' 货位编号 字符 20 
        strHBillCode = ""        '' 客户单号 字符 20 
        lInPackageID = -1
        cInPackageQty = 0          '' 入库件数(包装) 定点数 14 
        ' Date fields get the sentinel text, which is converted implicitly to a Date.
        ' MakeInItemSeperate uses the same text for its production-date argument to mean "keep the
        ' current date".
        dtMakingDate = "1900-01-01"          '' 制单日期 日期 8 
        strMakingPersonNo = ""        '' 客户制单人编号 字符 20 
        strInVenderNo = ""        '' 供应商编号 字符 20 
        cInPrePackageQty = 0          '' 预报件数(包装) 定点数 14 
        cInQtyPerPackage = 0         '' 每件包装数 定点数 14 
        strInItemColor = ""        '' 货物颜色 字符 60 
        strInItemCode = ""        '' 货物批号 字符 60 
        strInItemHSCode = ""         '' 海关编码 字符 20 
        lOutPreItemID = -1          '' 关联明细号 整数 6 
        cInItemOutPkgQty = 0         '' 累计出库件数 定点数 14 
        lFromInItemID = -1        ' 源入库明细号 端点数值 6 
        strLocationNote = ""        '' 货位描述 字符 40 
        strInItemStyleNo = ""        '' 入库单货物型号 字符 30 
        strInItemCodeNo = ""        '' 入库单货物批号 字符 30 
        strInItemMatch1No = ""          '' 入库时箱唛1 字符 30 
        strInItemMatch2No = ""          '' 入库时箱唛2 字符 30 
        strInItemMatch3No = ""          '' 入库时箱唛3 字符 30 
        strInItemMatch4No = ""          '' 入库时箱唛4 字符 30 
        strInItemMatch5No = ""          '' 入库时箱唛5 字符 40 
        strInItemMatch6No = ""          '' 入库时箱唛6 字符 30 
        strInItemMatch7No = ""          '' 入库时箱唛7 字符 30 
        lInItemMatch1Type = 0          '' 保税状态 整数 2 
        lInItemMatch2Type = 0          '' 箱唛2第二保税状态 整数 6 
        cInItemQtyVirtual1 = 0
        cInItemQtyVirtual2 = 0

        cInItemLossQty = 0          '' 损耗件数 定点数 14 
        cInItemLossWt = 0          '' 损耗重量 定点数 14 
        cInItemBrokenQty = 0
        cInItemActualLossQty = 0
        cInItemActualLossWt = 0
        cInCompensationWt = 0
        cInCompensationAmount = 0
        ' This is assigned through the property, not the field. Because the status is already NEW,
        ' the ChangeObjStatus call it makes leaves the status unchanged.
        ItemLock = 0           ' 锁标志 整数 6 
        cOutPreItemQty = 0          '' 关联配货件数 定点数 14 
        ' Only the production date defaults to the current time instead of the sentinel.
        dtProductionDate = Now                '' 生产日期 日期 8 
        dtOverDate = "1900-01-01"          '' 入库结算时间 日期 8 
        strOverPersonNo = ""        '' 入库结算人员 字符 20 
        strPackageNo = ""        '' 包装编号 字符 20 
        strPackageName = ""        '' 包装名称 字符 30 
        cInItemPCSPerPallet = 0          '' 每托件数 定点数 14 
        cInItemFreezePCS = 0             '' 预留件数 定点数 14 
        cInItemFreezePkgPCS = 0         '' 预留包装数 定点数 14 
        cInItemQtyCus1 = 0           '' 自定义件数1 定点数 14 
        cInItemQtyCus2 = 0          '' 自定义件数2 定点数 14 
        cInItemQtyCus3 = 0          '' 自定义件数(内部) 定点数 14 
        lCustomType = 0         '' 报关方式 整数 6 
        lConfirmFlag = 0          '' 入库完成标识 整数 6 
        dtConfirmDate = "1900-01-01"         '' 入库确认时间 日期 8 
        strConfirmPersonNo = ""        '' 入库确认人员 字符 20 
        dtFeeBeginDate = "1900-01-01"         '' 计费起始日 日期 8 
        dtFeeStkInDate = "1900-01-01"         '' 记录库存日期 日期 8 
        dtFeeDbtCutDate = "1900-01-01"         '' 当期末计费终止日 日期 8 
        dtFeeCdtCutDate = "1900-01-01"         '' 当期末计费截止日 日期 8 
        dtFeeCutDate = "1900-01-01"         '' 出库分界日期 日期 8 
        dtExpiryDate = "1900-01-01"          '' 失效日期 日期 8 
        cInItemOutDateQty = 0
        cInItemAllocateQty = 0        '' 已配货件数 定点数 14 
        cInItemBarCodeQty = 0
        cInItemMoisture = 0
        cInItemImPurities = 0
        cInItemRough = 0
        cInItemRefiningMeterRate = 0
        cInItemYellowMeterRate = 0
        cInItemChaosRate = 0
        cInItemPureRate = 0
        strInItemColorSmell = ""
        cInItemOutMeterRate = 0
        cInItemUnitprice = 0         '拆借费 || 计算金额 定点数 14     lInItemStatus = 2 ：已保存    
        strInItemMessyDT = ""
        strInItemWaterDT = ""
        strInItemAssayMonad = ""
    End Sub
    '设置缺省数据
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    '改变对象状态
    Private Sub ChangeObjStatus()
        ' Only SAVED changes, and it becomes LOADED. NEW stays NEW so an object not yet inserted
        ' still inserts, LOADED stays LOADED, and VIRTUAL is left alone so SaveToDB still refuses
        ' it.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW                   '新增
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED                    '已读取
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_SAVED                    '已保存 
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_VIRTUAL                    '无效状态
        End Select
    End Sub

    ''' <summary>
    ''' Guard run before an update, with two rules. Example: with 80 PCS in and 90 already out, 80 −
    ''' 90 is negative and the save is refused. Next, the palletised sum is read from WMSPalletDtl:
    ''' with 80 in and 100 on pallets the save is also refused, while 100 in and 100 on pallets
    ''' passes.
    ''' </summary>
    Private Function SubCheckUpdate() As Boolean
        If cInItemQty - cInItemOutQty < 0 Then
            strErrorMsg = "进库的件数(" & cInItemQty.ToString & ")不能小于已出库的件数(" & cInItemOutQty.ToString & ")!"
            Return False
        End If

        Dim strSQL As String
        Dim objRs As ADODB.Recordset
        Dim dPalletQty As Decimal

        ' The sum covers every pallet detail row that points to this item, and its value goes
        ' through SB_MyVal before the comparison.
        strSQL = "Select SUM(PalletInCount) As PalletQty From WMSPalletDtl Where InItemID=" & lInItemID
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRs.EOF Then
            dPalletQty = G_objService.SB_MyVal(objRs.Fields("PalletQty").Value)
            If cInItemQty - dPalletQty < 0 Then
                strErrorMsg = "进库的件数(" & cInItemQty.ToString & ")不能小于已装托件数(" & dPalletQty.ToString & ")!"
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs six checks in order and stops at the first one that applies, leaving its message in
    ''' strErrorMsg. The outbound quantity is read from the stored row rather than from memory, so
    ''' it reflects the database even when this object holds other values.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        Dim objRs As ADODB.Recordset

        Dim cStoredOutQty As Decimal = 0
        ' SubParaSQL passes the key as the value for the ? placeholder; the later checks build
        ' their SQL by concatenating the integer key.
        objRs = SubParaSQL(G_objService, "Select InItemOutQty From WMSInItem Where InItemID=?", lKey)
        If Not objRs.EOF Then
            cStoredOutQty = G_objService.SB_MyVal(objRs.Fields("InItemOutQty").Value)
        End If
        objRs.Close()
        If cStoredOutQty > 0 Then
            strErrorMsg = "此入库信息已有" & cStoredOutQty.ToString & "PCS出库,不能删除!"
            Return False
        End If

        '检查是否已经生成了条码
        objRs = G_objService.DB_ExecSelectSQL("Select ItemDtlID from WMSInItemDtl Where InItemID=" & lKey.ToString, False)
        If Not objRs.EOF Then
            strErrorMsg = "此入库信息已有条形码,请先将条形码删除!"
            objRs.Close()
            Return False
        End If
        objRs.Close()

        '检查是否已确认入库
        objRs = G_objService.DB_ExecSelectSQL("Select InItemID From WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.ConfirmFlag=1 And WMSInItem.InItemID=" & lKey.ToString, False)
        If Not objRs.EOF Then
            strErrorMsg = "已经入库完成,不能删除!"
            objRs.Close()
            Return False
        End If
        objRs.Close()

        '检查是否已经生成了出货时的配货明细
        objRs = G_objService.DB_ExecSelectSQL("Select InItemID from WMSOutPreItemDtl Where InItemID=" & lKey.ToString, False)
        If Not objRs.EOF Then
            strErrorMsg = "此入库信息已有对应出库配货,不能删除!"
            objRs.Close()
            Return False
        End If
        objRs.Close()

        '检查是否已经存在报关信息
        objRs = G_objService.DB_ExecSelectSQL("Select InItemID from WMSInItemCustom Where InItemID=" & lKey.ToString, False)
        If Not objRs.EOF Then
            strErrorMsg = "此入库信息已有报关信息,请先将报关信息删除!"
            objRs.Close()
            Return False
        End If
        objRs.Close()

        '检查是否已经生成了装托上架记录
        objRs = G_objService.DB_ExecSelectSQL("Select PalletDtlID From WMSPalletDtl Where InItemID=" & lKey.ToString, False)
        If Not objRs.EOF Then
            strErrorMsg = "此入库信息已有对应装托上架,不能删除!"
            objRs.Close()
            Return False
        End If
        objRs.Close()

        Return True
    End Function


    ''' <summary>
    ''' Builds the delete log from the instance loaded before the DELETE, since the row no longer
    ''' exists when this runs. Trim is also applied to numbers and dates, which turns them into
    ''' text. The entry is filed under the row's OrderBillID and InMainID.
    ''' </summary>
    Private Sub SubMakeLogDelete(ByVal oInItem As WMSInItem)
        Dim strNote As String
        strNote = "删除货物明细记录 (InItemID=" & Trim(oInItem.InItemID) & ") "
        strNote = strNote & " 货物名称=" & Trim(oInItem.InItemCargoNo) & "," & Trim(oInItem.InItemCargoName) & "|"
        strNote = strNote & " 制单日期=" & oInItem.MakingDate & "," & Trim(oInItem.MakingPersonNo) & "|"
        strNote = strNote & " 入库PCS=" & oInItem.InItemQty & ",已出PCS=" & oInItem.InItemOutQty & ",货物型号=" & oInItem.InItemStyleNo & ",货物批号=" & oInItem.InItemCodeNo & "|"
        strNote = strNote & " 生产日期=" & Trim(oInItem.ProductionDate) & ",结算日期=" & Trim(oInItem.OverDate) & "|"

        Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strNote, oInItem.OrderBillID, -1, oInItem.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
    End Sub

    ''' <summary>
    ''' Runs only for items attached to a parent (InMainID above 0), and only after a logging setter
    ''' has raised bContentChange. It loads the stored row into a second instance and appends an
    ''' "old—&gt;new" fragment for each compared field that differs. Example: a quantity change from
    ''' 100 to 80 appends the 入库PCS label with 100—&gt;80.
    ''' </summary>
    Private Sub SubMakeLogUpdate()
        If lInMainID > 0 And bContentChange = True Then
            Dim objOldInItem As New WMSInItem
            objOldInItem.SetService(G_objService)
            ' Reading the stored row here works only because SaveToDB calls this method before it
            ' runs the UPDATE.
            objOldInItem.LoadFromDB(lInItemID)

            Dim strNote = "货物明细修改记录: (InItemID=" & lInItemID & ")"
            If objOldInItem.InItemCargoNo <> strInItemCargoNo Then
                strNote = strNote & " 货物名称:" & objOldInItem.InItemCargoNo & "—>" & strInItemCargoNo
            End If
            If objOldInItem.InItemCargoName <> strInItemCargoName Then
                strNote = strNote & " ," & objOldInItem.InItemCargoName & "—>" & strInItemCargoName
            End If

            If objOldInItem.InItemStyleNo <> strInItemStyleNo Then
                strNote = strNote & " 货物型号:" & objOldInItem.InItemStyleNo & "—>" & strInItemStyleNo
            End If
            If objOldInItem.InItemCodeNo <> strInItemCodeNo Then
                strNote = strNote & " 货物批号:" & objOldInItem.InItemCodeNo & "—>" & strInItemCodeNo
            End If

            If objOldInItem.InItemMatch1No <> strInItemMatch1No Then
                strNote = strNote & " InItemMatch1No:" & objOldInItem.InItemMatch1No & "—>" & strInItemMatch1No
            End If
            If objOldInItem.InItemMatch2No <> strInItemMatch2No Then
                strNote = strNote & " InItemMatch2No:" & objOldInItem.InItemMatch2No & "—>" & strInItemMatch2No
            End If
            If objOldInItem.InItemMatch3No <> strInItemMatch3No Then
                strNote = strNote & " InItemMatch3No:" & objOldInItem.InItemMatch3No & "—>" & strInItemMatch3No
            End If
            If objOldInItem.InItemMatch4No <> strInItemMatch4No Then
                strNote = strNote & " InItemMatch4No:" & objOldInItem.InItemMatch4No & "—>" & strInItemMatch4No
            End If
            If objOldInItem.InItemMatch5No <> strInItemMatch5No Then
                strNote = strNote & " InItemMatch5No:" & objOldInItem.InItemMatch5No & "—>" & strInItemMatch5No
            End If
            If objOldInItem.InItemMatch6No <> strInItemMatch6No Then
                strNote = strNote & " InItemMatch6No:" & objOldInItem.InItemMatch6No & "—>" & strInItemMatch6No
            End If
            If objOldInItem.InItemMatch7No <> strInItemMatch7No Then
                strNote = strNote & " InItemMatch7No:" & objOldInItem.InItemMatch7No & "—>" & strInItemMatch7No
            End If

            If objOldInItem.InItemQty <> cInItemQty Then
                strNote = strNote & " 入库PCS:" & objOldInItem.InItemQty & "—>" & cInItemQty
            End If
            If objOldInItem.InItemStatus <> lInItemStatus Then
                strNote = strNote & " 货物状态:" & objOldInItem.InItemStatus & "—>" & lInItemStatus
            End If
            If objOldInItem.ProductionDate <> dtProductionDate Then
                strNote = strNote & " 生产日期:" & objOldInItem.ProductionDate & "—>" & dtProductionDate
            End If

            ' The entry is filed under the current OrderBillID but under the InMainID that was
            ' stored before the update.
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strNote, lOrderBillID, -1, objOldInItem.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

        End If
    End Sub

    '根据输入的数量拆分入出库数量
    Public Function MakeInItemSeperate(ByVal lOpType As Integer, ByVal lMyInItemID As Integer, ByVal lSepQty As Decimal, ByVal strNewCargoNo As String, ByVal strNewCodeNo As String, ByVal strNewStyleNo As String, ByVal lNewStatus As Integer, Optional ByVal strNewProductionDate As String = "1900-01-01", Optional ByVal strNewMathch1No As String = "", Optional ByVal strNewHSCode As String = "", Optional ByVal lNewMathch1Type As Integer = 0) As Integer
        ' Splits lSepQty PCS off stored row lMyInItemID and returns the ID of the row that now
        ' holds them, or -1 if the source row cannot be loaded or, when a part is split off, its
        ' reduced quantity cannot be saved. When lSepQty equals the full
        ' quantity, no new row is made: the changes are applied in place and the source ID is
        ' returned. Otherwise the source keeps the remainder, and a new row whose FromInItemID
        ' points back to it receives lSepQty. An empty string, the date "1900-01-01" or a negative
        ' number means "keep the current value". The optional lNewMathch1Type defaults to 0, not
        ' to a negative value, so leaving it out sets the bonded status to 0.
        Dim objOldInItem As WMSInItem
        Dim objNewInItem As WMSInItem
        Dim cOldInQty As Decimal
        Dim strNote As String
        Dim objRsTmp, objRs As ADODB.Recordset
        Dim lKeepDay As Integer

        ' Two independent instances are used. objOldInItem is the source row. objNewInItem becomes
        ' the split-off row, or, when the whole quantity moves, only carries the source ID to the
        ' return value.
        objOldInItem = New WMSInItem
        objNewInItem = New WMSInItem
        objOldInItem.SetService(G_objService)
        objNewInItem.SetService(G_objService)

        If objOldInItem.LoadFromDB(lMyInItemID) Then
            ' The original quantity is kept here because objOldInItem.InItemQty changes in the
            ' split branch, and the customs step below compares against the value from before the
            ' split.
            cOldInQty = objOldInItem.InItemQty

            ' When the quantities are equal, the whole row moves: it is edited in place and no row
            ' is inserted. Any other value takes the split branch.
            If objOldInItem.InItemQty = lSepQty Then
                If strNewCargoNo.Length > 0 Then
                    objOldInItem.InItemCargoNo = strNewCargoNo
                Else
                    ' Assigning a property its own value changes nothing, because every setter
                    ' compares first, so the cargo number and name stay as loaded.
                    objOldInItem.InItemCargoNo = objOldInItem.InItemCargoNo
                    objOldInItem.InItemCargoName = objOldInItem.InItemCargoName
                End If
                If strNewCodeNo.Length > 0 Then
                    objOldInItem.InItemCodeNo = strNewCodeNo
                End If
                If strNewStyleNo.Length > 0 Then
                    objOldInItem.InItemStyleNo = strNewStyleNo
                End If

                If strNewMathch1No.Length > 0 Then
                    objOldInItem.InItemMatch1No = strNewMathch1No
                End If

                If strNewHSCode.Length > 0 Then
                    ' The HS-code argument is written to InItemMatch5No, not to InItemHSCode.
                    objOldInItem.InItemMatch5No = strNewHSCode
                End If

                ' The shelf life KeepDay is read from MTMaterial for the row's cargo number. In
                ' this branch that is the number just assigned, if one was passed in.
                If Not (strNewProductionDate = "1900-01-01") Then
                    lKeepDay = 0
                    objRsTmp = G_objService.DB_ExecSelectSQL("select KeepDay from MTMaterial where MaterialNo='" & G_objService.SB_FormatSQLString(objOldInItem.InItemCargoNo) & "'", False)
                    If Not (objRsTmp.EOF) Then
                        lKeepDay = G_objService.SB_MyVal(objRsTmp.Fields("KeepDay").Value)
                    End If

                    objOldInItem.ProductionDate = G_objService.DB_MyDate(strNewProductionDate)
                    If lKeepDay > 0 Then
                        ' Example: with KeepDay 180, the expiry becomes 180 days after the new
                        ' production date. With KeepDay 0, or with no material row, the expiry
                        ' date stays as it was.
                        objOldInItem.ExpiryDate = G_objService.DB_MyDate(DateAdd(DateInterval.DayOfYear, lKeepDay, G_objService.DB_MyDate(strNewProductionDate)))
                    End If

                End If

                If lNewMathch1Type >= 0 Then objOldInItem.InItemMatch1Type = lNewMathch1Type
                If lNewStatus >= 0 Then objOldInItem.InItemStatus = lNewStatus

                objOldInItem.SaveToDB()
                ' objNewInItem is never loaded in this branch. Copying the ID is what lets the
                ' shared code below log the change and return the source row.
                objNewInItem.InItemID = objOldInItem.InItemID

            Else
                '拆分生成新的进仓明细
                '处理原入仓明细
                objOldInItem.InItemQty = objOldInItem.InItemQty - lSepQty
                ' The package count is recomputed only while PCS remain; at zero, the old package
                ' count stays.
                If objOldInItem.InItemQty > 0 Then
                    ' The private per-package field is read directly from the other instance,
                    ' which VB allows within the same class.
                    objOldInItem.InPackageQty = SubCvtPcsToPkg(G_objService, objOldInItem.InItemQty, objOldInItem.cInQtyPerPackage, objOldInItem.InItemID)
                End If
                objOldInItem.InItemAmount = objOldInItem.cInItemPri * objOldInItem.InItemQty
                objOldInItem.InItemTolWt = objOldInItem.InItemWeight * objOldInItem.InItemQty
                objOldInItem.InItemTolVol = objOldInItem.InItemVolumn * objOldInItem.InItemQty
                If Not objOldInItem.SaveToDB() Then
                    strErrorMsg = objOldInItem.ErrorMessage
                    Return -1
                End If

                '处理新的入仓明细
                objNewInItem.LoadFromDB(lMyInItemID)
                ' The new row starts as a fresh read of the source, which now holds the reduced
                ' quantity, so it inherits every other column. Its status is then forced to NEW,
                ' so SaveToDB inserts it and assigns a new key.
                objNewInItem.InMainID = objOldInItem.InMainID
                objNewInItem.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                ' Example continued: the new row gets 30 PCS, amount 2 × 30 = 60 and total weight
                ' 0.5 × 30 = 15. These use the source's unit price, weight and volume.
                objNewInItem.InItemQty = lSepQty
                ' Barcodes stay with the source row, so the split-off row starts with none.
                objNewInItem.InItemBarCodeQty = 0
                If objNewInItem.InItemQty > 0 Then
                    objNewInItem.InPackageQty = SubCvtPcsToPkg(G_objService, lSepQty, objOldInItem.cInQtyPerPackage, objOldInItem.InItemID)
                End If

                objNewInItem.InItemAmount = objOldInItem.cInItemPri * objNewInItem.InItemQty
                objNewInItem.InItemTolWt = objOldInItem.InItemWeight * objNewInItem.InItemQty
                objNewInItem.InItemTolVol = objOldInItem.InItemVolumn * objNewInItem.InItemQty
                If strNewCargoNo.Length > 0 Then
                    objNewInItem.InItemCargoNo = strNewCargoNo
                Else
                    objNewInItem.InItemCargoNo = objOldInItem.InItemCargoNo
                    objNewInItem.InItemCargoName = objOldInItem.InItemCargoName
                End If
                If strNewCodeNo.Length > 0 Then
                    objNewInItem.InItemCodeNo = strNewCodeNo
                End If
                If strNewStyleNo.Length > 0 Then
                    objNewInItem.InItemStyleNo = strNewStyleNo
                End If

                If strNewMathch1No.Length > 0 Then
                    objNewInItem.InItemMatch1No = strNewMathch1No
                End If

                If strNewHSCode.Length > 0 Then
                    objNewInItem.InItemMatch5No = strNewHSCode
                End If

                If Not (strNewProductionDate = "1900-01-01") Then
                    lKeepDay = 0
                    ' Unlike the whole-row branch, this KeepDay lookup uses the source's cargo
                    ' number even when strNewCargoNo was given.
                    objRsTmp = G_objService.DB_ExecSelectSQL("select KeepDay from MTMaterial where MaterialNo='" & G_objService.SB_FormatSQLString(objOldInItem.InItemCargoNo) & "'", False)
                    If Not (objRsTmp.EOF) Then
                        lKeepDay = G_objService.SB_MyVal(objRsTmp.Fields("KeepDay").Value)
                    End If

                    objNewInItem.ProductionDate = G_objService.DB_MyDate(strNewProductionDate)
                    If lKeepDay > 0 Then
                        objNewInItem.ExpiryDate = G_objService.DB_MyDate(DateAdd(DateInterval.DayOfYear, lKeepDay, G_objService.DB_MyDate(strNewProductionDate)))
                    End If
                End If

                If lNewMathch1Type >= 0 Then objNewInItem.InItemMatch1Type = lNewMathch1Type
                If lNewStatus >= 0 Then objNewInItem.InItemStatus = lNewStatus
                ' The outbound, dated-out and allocation counters start at zero, so the new row
                ' holds stock that no outbound or allocation step has touched yet.
                objNewInItem.InItemOutQty = 0
                objNewInItem.InItemOutPkgQty = 0
                objNewInItem.InItemOutDateQty = 0
                objNewInItem.InItemAllocateQty = 0
                ' Confirmation carries over from the source. A confirmed split gets the current
                ' time and the operator code from LG_GetParaStr(101) as its own confirmation
                ' stamp.
                objNewInItem.ConfirmFlag = objOldInItem.ConfirmFlag
                If objNewInItem.ConfirmFlag > 0 Then
                    objNewInItem.ConfirmDate = Now
                    objNewInItem.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
                End If
                ' FromInItemID links the new row back to its source; SaveToDB then inserts it and
                ' stores the new key in objNewInItem.InItemID.
                objNewInItem.FromInItemID = objOldInItem.InItemID
                objNewInItem.SaveToDB()
            End If

            ' This applies only when the whole row moved. One customs record whose CustomQty
            ' equals the moved quantity is pointed at objNewInItem.InItemID, which in that case
            ' holds the source ID.
            If cOldInQty = lSepQty Then
                objRs = G_objService.DB_ExecSelectSQL("select InItemCustomID,CusOut1ID from WMSInItemCustom where CustomQty=" & lSepQty & " and InItemID=" & lMyInItemID, False)
                If Not (objRs.EOF) Then
                    G_objService.DB_ExecUpdateSQL("update WMSInItemCustom set InItemID=" & objNewInItem.InItemID & " where InItemCustomID=" & G_objService.SB_MyVal(objRs.Fields("InItemCustomID").Value), False)
                End If
            End If

            ' Logged in both branches, with the requested split quantity and the quantity from
            ' before the split.
            strNote = "商品拆分，拆分数量：" & lSepQty & "　　入库数量：" & cOldInQty & "  商品：" & objNewInItem.InItemCargoNo
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strNote, objNewInItem.OrderBillID, -1, objNewInItem.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")

            MakeInItemSeperate = objNewInItem.InItemID
        Else
            MakeInItemSeperate = -1
        End If
    End Function

    '核对表头的出库件数、实收件数和入库件数合计是否一致
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        ' Recomputes this row's derived counters from the detail tables in one UPDATE, then
        ' refreshes the parent's totals. ISNULL(SUM(...),0) makes a row with no detail rows read 0
        ' rather than NULL. Nothing happens if the row cannot be loaded.
        Dim strSQL As String
        Dim objInItem As New WMSInItem
        objInItem.SetService(G_objService)

        If objInItem.LoadFromDB(lKeyID) Then
            ' Barcode PCS come from WMSInItemDtl. Outbound PCS and packages come from WMSOutItem
            ' rows joined to an existing WMSOutMain. Allocated PCS come from type-0
            ' WMSOutPreItemDtl rows reached through WMSOutPreItem and WMSOutPreMain. Example:
            ' outbound lines of 20 and 15 PCS give InItemOutQty 35.
            strSQL = "Update WMSInItem Set InItemBarCodeQty=(Select ISNULL(SUM(DtlQty),0) AS BarCodeQty From WMSInItemDtl Where WMSInItemDtl.InItemID=WMSInItem.InItemID),"
            strSQL = strSQL & "InItemOutQty=(Select ISNULL(SUM(OutItemQty),0) AS RealOutQty From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID),"
            strSQL = strSQL & "InItemOutPkgQty=(Select ISNULL(SUM(OutPackageQty),0) AS RealOutPkgQty From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID),"
            strSQL = strSQL & "InItemAllocateQty=(Select ISNULL(SUM(PreItemDtlQty),0) AS AllocateQty From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain Where WMSOutPreItemDtl.PreItemType=0 And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And (WMSOutPreItemDtl.InItemID=WMSInItem.InItemID))"
            strSQL = strSQL & " Where InItemID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' The parent ID comes from the loaded row, not from this instance's fields.
            Call SubCheckTotal(objInItem.InMainID)
        End If
    End Sub

    '设置货物型号
    Private Sub SubSetInPreItemStyleNo()
        ' Writes the field directly, so it neither changes the status nor raises bContentChange.
        ' SaveToDB calls it before building the SQL, which is why the filled value still gets
        ' saved. An existing style number is kept, though the parent is queried either way.
        Dim objRs As ADODB.Recordset
        Dim strFlowNo As String = ""
        Dim strSQL As String = "Select InMainFlowNo From WMSInMain Where WMSInMain.InMainID=" & lInMainID

        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRs.EOF Then
            strFlowNo = G_objService.SB_MyTrim(objRs.Fields("InMainFlowNo").Value)
        End If

        If strInItemStyleNo.Length = 0 Then
            strInItemStyleNo = strFlowNo
        End If
    End Sub

    '根据材料表中的定义，生成缺省的入库信息
    Public Function MakeDefFromMaterial() As Boolean
        ' Fills this unsaved item from its material master record. The cargo number is found first
        ' by matching InItemCode against a valid material's barcode, then, if still empty, by
        ' matching the cargo name against the material's Chinese name. A cargo number that is
        ' already set skips both lookups. The result is True only when a material record loads.
        Dim objRs As ADODB.Recordset
        Dim objMaterial As MTMaterial

        If strInItemCargoNo.Length = 0 Then
            If strInItemCode.Length > 0 Then
                objRs = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialBarCode='" & G_objService.SB_FormatSQLString(strInItemCode) & "'", False)
                If Not objRs.EOF Then
                    strInItemCargoNo = G_objService.SB_MyTrim(objRs.Fields("MaterialNo").Value)
                End If
            End If
        End If

        If strInItemCargoNo.Length = 0 Then
            If strInItemCargoName.Length > 0 Then
                objRs = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialNameC='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "'", False)
                If Not objRs.EOF Then
                    strInItemCargoNo = G_objService.SB_MyTrim(objRs.Fields("MaterialNo").Value)
                End If
            End If
        End If

        If strInItemCargoNo.Length > 0 Then
            objMaterial = New MTMaterial
            objMaterial.SetService(G_objService)
            If objMaterial.LoadFromDB(strInItemCargoNo) Then
                ' These go through the setters, which marks the object as changed; the name, style
                ' and batch number also raise bContentChange.
                InItemCargoName = objMaterial.MaterialNameC
                InItemStyleNo = objMaterial.CargoStyleNo
                InItemCodeNo = objMaterial.CargoCodeNo

                InItemPCSPerPallet = objMaterial.PCSPerPallet

                ' The package-level data comes from the material's Obj_Package: per-package count,
                ' package style, dimensions, unit volume, weights and price.
                InQtyPerPackage = objMaterial.Obj_Package.MinCount
                PackageName = objMaterial.Obj_Package.PackageStyle
                InItemLength = objMaterial.Obj_Package.LenCount
                InItemWidth = objMaterial.Obj_Package.WidCount
                InItemHeight = objMaterial.Obj_Package.HeiCount
                InItemVolumn = objMaterial.Obj_Package.VOLCount
                InItemWeight = objMaterial.Obj_Package.WTCount
                InItemNetWt = objMaterial.Obj_Package.NetWTCount
                ' The price and the three totals are written to their fields directly, so on their
                ' own they would not mark the object as changed. Example: unit price 5, weight 2
                ' and 10 PCS give amount 50 and total weight 20.
                cInItemPri = objMaterial.Obj_Package.UnitPrice
                cInItemAmount = cInItemPri * cInItemQty
                cInItemTolWt = cInItemWeight * cInItemQty
                cInItemTolVol = InItemVolumn * cInItemQty
                Return True
            End If
        End If

    End Function

    '检查核对入仓汇总信息
    Private Sub SubCheckTotal(ByVal lMyInMainID As Integer)
        ' Only a positive parent ID triggers WMSInMain.CheckTotal, so an item with InMainID -1
        ' refreshes nothing.
        If lMyInMainID > 0 Then
            Dim objInMain As New WMSInMain
            objInMain.SetService(G_objService)
            objInMain.CheckTotal(lMyInMainID)
        End If
    End Sub

    Public Function MakeItemConfirm(ByVal lMyInItemID As Integer) As Boolean
    End Function

    Public Function MakeItemConfirmCancel(ByVal lMyInItemID As Integer) As Boolean
    End Function

    Private Sub SubPrcProductionDate()
        Dim objMaterial As AWWMSMain.MTMaterial
        If dtExpiryDate < "1910-01-01" Then
            dtProductionDate = Now
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21045)) = 0 Then
                If dtExpiryDate > "1910-01-01" Then
                    If strInItemCargoNo.Length > 0 Then
                        objMaterial = New AWWMSMain.MTMaterial
                        objMaterial.SetService(G_objService)
                        If objMaterial.LoadFromDB(strInItemCargoNo) Then
                            dtProductionDate = DateAdd(DateInterval.Day, 0 - objMaterial.KeepDay, dtExpiryDate)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a set of edits to a stored row and logs them under Log_WMS_Pallet. The parameter
    ''' dtExpiryDate shadows the field of the same name, so inside this method it always means the
    ''' new value. The strLogNote argument is overwritten before use, so the caller's text is not
    ''' kept.
    ''' </summary>
    Public Function MakeInItemChange(ByVal lMyInItemID As Integer, ByVal strLogNote As String, ByVal dtNewProductionDate As Date, ByVal strNewInItemCode As String, ByVal strNewInItemColor As String, ByVal strNewItemHSCode As String, ByVal lInItemTolWt As Single, ByVal dtExpiryDate As Date) As Boolean
        Dim objInItem As WMSInItem
        objInItem = New WMSInItem
        objInItem.SetService(G_objService)

        If objInItem.LoadFromDB(lMyInItemID) Then
            ' The no-change test covers only production date, batch code, total weight and expiry
            ' date. A call that changes only the colour or the HS code is refused with this
            ' message.
            If (objInItem.ProductionDate = dtNewProductionDate And objInItem.InItemCode = strNewInItemCode And objInItem.InItemTolWt = lInItemTolWt And objInItem.ExpiryDate = dtExpiryDate) Then
                strErrorMsg = "没有发现更改内容，不可操作!"
                Return False
            End If

            strLogNote = "入库货物(InItem)信息更改，更改内容："
            ' Each field that differs appends its caption from DB_GetFieldCaption, followed by
            ' "old --> new".
            If objInItem.ProductionDate <> dtNewProductionDate Then
                strLogNote = strLogNote & G_objService.DB_GetFieldCaption(130027) & "  " & objInItem.ProductionDate & " --> " & dtNewProductionDate
            End If

            If objInItem.InItemCode <> strNewInItemCode Then
                strLogNote = strLogNote & G_objService.DB_GetFieldCaption(130023) & "  " & objInItem.InItemCode & " --> " & strNewInItemCode
            End If
            If objInItem.InItemColor <> strNewInItemColor Then
                strLogNote = strLogNote & G_objService.DB_GetFieldCaption(130022) & "  " & objInItem.InItemColor & " --> " & strNewInItemColor
            End If
            If objInItem.InItemHSCode <> strNewItemHSCode Then
                strLogNote = strLogNote & G_objService.DB_GetFieldCaption(130024) & "  " & objInItem.InItemHSCode & " --> " & strNewItemHSCode
            End If
            If objInItem.InItemTolWt <> lInItemTolWt Then
                strLogNote = strLogNote & G_objService.DB_GetFieldCaption(67508) & "  " & objInItem.InItemTolWt & " --> " & lInItemTolWt
            End If
            If objInItem.ExpiryDate <> dtExpiryDate Then
                strLogNote = strLogNote & G_objService.DB_GetFieldCaption(130028) & "  " & objInItem.ExpiryDate & " --> " & dtExpiryDate
            End If

            ' All six values go through the setters, so the row becomes LOADED and SaveToDB runs
            ' SubCheckUpdate and then an UPDATE. A changed production date also raises
            ' bContentChange, so the update log is written in addition to the entry below.
            objInItem.ProductionDate = dtNewProductionDate
            objInItem.InItemCode = strNewInItemCode
            objInItem.InItemColor = strNewInItemColor
            objInItem.InItemHSCode = strNewItemHSCode
            objInItem.InItemTolWt = lInItemTolWt
            objInItem.ExpiryDate = dtExpiryDate

            If Not objInItem.SaveToDB() Then
                strErrorMsg = objInItem.ErrorMessage
                Return False
            End If
            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLogNote, -1, -1, objInItem.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        Else
            strErrorMsg = "装载数据错误!"
            Return False
        End If

    End Function

    ''' <summary>
    ''' Creates lQty barcode rows (WMSInItemDtl), each of lQtyPer PCS, for one stored item,
    ''' optionally tied to a pallet detail row and its pallet.
    ''' </summary>
    Public Function MakeItemDtl(ByVal lMyInItemID As Integer, ByVal lMyPalletDtlID As Integer, ByVal lQty As Integer, Optional ByVal lQtyPer As Decimal = 1) As Boolean
        Dim objInItem As WMSInItem
        Dim objNewItemDtl As WMSInItemDtl
        Dim lMyPalletID, i As Integer
        Dim objRs As ADODB.Recordset
        Dim strSQL As String

        objInItem = New WMSInItem
        objInItem.SetService(G_objService)

        ' Both counts must be positive before anything is read from the database.
        If lQty <= 0 Or lQtyPer <= 0 Then
            strErrorMsg = "箱数和每箱数量不能为空!"
            Return False
        End If

        If Not objInItem.LoadFromDB(lMyInItemID) Then
            strErrorMsg = objInItem.ErrorMessage
            Return False
        End If

        ' The new PCS may not exceed what still has no barcode. Example: 100 PCS with 40 already
        ' barcoded leaves 60, so 5 boxes of 12 (60) pass and 6 boxes of 12 (72) are refused.
        If objInItem.InItemQty - objInItem.InItemBarCodeQty < lQty * lQtyPer Then
            strErrorMsg = "数量不匹配，超出!"
            Return False
        End If

        lMyPalletID = -1
        ' Pallet detail IDs of 0 or below skip the lookup, so the rows carry PalletID -1 with the
        ' given PalletDtlID. An unknown ID also leaves PalletID at -1.
        If lMyPalletDtlID > 0 Then
            strSQL = "Select PalletID From WMSPalletDtl Where PalletDtlID=" & lMyPalletDtlID
            objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not objRs.EOF Then
                lMyPalletID = CInt(G_objService.SB_MyVal(objRs.Fields("PalletID").Value))
            End If
        End If

        ' One WMSInItemDtl instance is reused. On each pass it is cleared with ClearData(False),
        ' its fields are set, and it is saved once per box.
        objNewItemDtl = New WMSInItemDtl
        objNewItemDtl.SetService(G_objService)
        For i = 1 To lQty
            objNewItemDtl.ClearData(False)
            objNewItemDtl.InItemID = objInItem.InItemID
            objNewItemDtl.InMainID = objInItem.InMainID
            objNewItemDtl.PalletID = lMyPalletID       'Pallet号码
            objNewItemDtl.PalletDtlID = lMyPalletDtlID       'Pallet明细号码 
            objNewItemDtl.DtlQty = lQtyPer            ' 明细明细数量 定点数 14 
            objNewItemDtl.MakingDate = Now            ' 制单日期 日期 8 
            ' The operator code comes from LG_GetParaStr(101), the same source MakeInItemSeperate
            ' uses for its confirmation stamp.
            objNewItemDtl.DtlInPersonNo = G_objService.LG_GetParaStr(101)            ' 入仓人编号 字符 20 
            ' A barcode number from flow-number generator 1028 is drawn for each row only when
            ' system value 21046 is positive; otherwise DtlBarCode stays as ClearData left it.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21046)) > 0 Then
                objNewItemDtl.DtlBarCode = G_objService.FL_GenerateFlowNo(1028, "")           ' 明细条码 字符 40 
            End If
            objNewItemDtl.SaveToDB()
        Next

        Return True
    End Function

    '报关信息处理
    Public Function MakeInItemCustom(ByVal lInItemCustomID As Integer, ByVal lMyInItemID As Integer, ByVal lCustoStatus As Integer, ByVal lCustomQty As Decimal, Optional ByVal dCustomWt As Decimal = 0, Optional ByVal dCustomVol As Decimal = 0) As Boolean
        ' Moves all or part of an item's remaining stock between bonded states. The locals
        ' lInMainID and lOrderBillID shadow the fields of the same names and hold the parent's
        ' values read below; they stay -1 if the parent row is not found.
        Dim objInItem As WMSInItem
        Dim lInMainID As Integer = -1
        Dim lOrderBillID As Integer = -1
        Dim lInItem3ID As Integer
        Dim objRsTmp As ADODB.Recordset
        Dim strNote, strSQL As String

        objInItem = New WMSInItem
        objInItem.SetService(G_objService)
        If objInItem.LoadFromDB(lMyInItemID) Then
            ' A quantity of zero or less is refused before any other check.
            If lCustomQty <= 0 Then
                strErrorMsg = "件数不能为零!"
                Return False
            Else
                objRsTmp = G_objService.DB_ExecSelectSQL("Select ConfirmFlag,InMainID,OrderBillID From WMSInMain Where InMainID=" & objInItem.InMainID, False)
                If Not objRsTmp.EOF Then
                    lInMainID = G_objService.SB_MyVal(objRsTmp.Fields("InMainID").Value)
                    lOrderBillID = G_objService.SB_MyVal(objRsTmp.Fields("OrderBillID").Value)
                    ' The parent inbound order must be confirmed; if no parent row exists, this
                    ' check is skipped.
                    If G_objService.SB_MyVal(objRsTmp.Fields("ConfirmFlag").Value) < 1 Then
                        strErrorMsg = "入库未完成，不可操作!"
                        Return False
                    End If
                End If

                ' Allocation must equal shipped quantity, meaning nothing is allocated that has
                ' not yet gone out.
                If objInItem.InItemAllocateQty <> objInItem.InItemOutQty Then
                    strErrorMsg = "有已配未出货物，不可操作!"
                    Return False
                End If

                ' The quantity may not exceed the remaining stock (in minus out). The message
                ' shows in minus allocated, which is the same figure once the previous check has
                ' passed. Example: with 100 in and 30 out, up to 70 may be converted.
                If lCustomQty > objInItem.InItemQty - objInItem.InItemOutQty Then
                    strErrorMsg = "件数不能大于库存件数!(" & objInItem.InItemQty - objInItem.InItemAllocateQty & ")"
                    Return False
                ElseIf objInItem.InItemMatch1Type = 0 Then
                    strErrorMsg = "当前状态为非保税货物，不可操作!"
                    Return False
                Else
                    strNote = ""
                    ' Status 0 converts to non-bonded, and status 11 is accepted only from type 1.
                    ' Any other status passes with an empty log note.
                    If lCustoStatus = 0 Then
                        strNote = "保税状态改变，保税报关->非保税，件数=" & lCustomQty
                    ElseIf lCustoStatus = 11 Then
                        If objInItem.InItemMatch1Type <> 1 Then
                            strErrorMsg = "当前保税状态错误，不可操作!"
                            Return False
                        End If

                        strNote = "保税状态改变，保税货物->保税报关，件数=" & lCustomQty
                    End If

                    '全部操作
                    If lCustomQty = objInItem.InItemQty - objInItem.InItemOutQty Then
                        strSQL = "Update WMSInItem Set InItemMatch1Type=" & lCustoStatus & " Where InItemID=" & lMyInItemID
                        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strNote, lOrderBillID, -1, lInMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
                        End If
                    Else
                        '部分操作
                        If objInItem.InItemBarCodeQty > 0 Then
                            strErrorMsg = "带序列号条码，不可部分更改保税状态!"
                            Return False
                        End If

                        '拆分明细
                        lInItem3ID = MakeInItemSeperate(0, lMyInItemID, lCustomQty, objInItem.InItemCargoNo, objInItem.InItemCodeNo, objInItem.InItemStyleNo, objInItem.InItemStatus)
                        If lInItem3ID < 1 Then
                            Return False
                        End If

                        ' The reduced source's package count is recomputed in SQL as the ceiling
                        ' of PCS over the per-package count.
                        G_objService.DB_ExecUpdateSQL("update WMSInItem set InPackageQty=ceiling(InItemQty/InQtyPerPackage) where InItemID=" & lMyInItemID, False)

                        '处理拆分后的信息
                        strSQL = "Update WMSInItem Set InItemMatch1Type=" & lCustoStatus & " Where InItemID=" & lInItem3ID
                        strSQL = strSQL & "update WMSInItemCustom set InItemID=" & lInItem3ID & " where InItemCustomID=" & lInItemCustomID
                        G_objService.DB_ExecUpdateSQL(strSQL, False)

                        '处理托盘
                        Dim strPalletDtlSQL As String = ""
                        ' Pallet stock moves with the split. Source pallet rows with positive
                        ' remaining stock (PalletInCount minus OutPcsQty) are visited in recordset
                        ' order. A row whose stock fits in the remaining quantity moves whole; the
                        ' first larger row is split with MakePalletDtlSeperateWithoutItemDtl and
                        ' only its split-off part moves. Example: converting 50 over rows of 20,
                        ' 20 and 30 moves the first two (50 → 30 → 10) and splits 10 off the
                        ' third.
                        objRsTmp = G_objService.DB_ExecSelectSQL("Select PalletDtlID,(PalletInCount-OutPcsQty) AS StkQty From WMSPalletDtl Where (PalletInCount-OutPcsQty)>0 And InItemID= " & objInItem.InItemID, False)
                        Do While Not objRsTmp.EOF
                            If lCustomQty >= G_objService.SB_MyVal(objRsTmp.Fields("StkQty").Value) Then
                                ' The statements are collected with ';' separators and run as one
                                ' batch after the loop.
                                strPalletDtlSQL = strPalletDtlSQL & "Update WMSPalletDtl Set InItemID=" & lInItem3ID & " Where PalletDtlID=" & G_objService.SB_MyVal(objRsTmp.Fields("PalletDtlID").Value) & ";"
                                ' From here on, lCustomQty holds the quantity still to be placed
                                ' on pallets; the loop ends once it reaches zero.
                                lCustomQty = lCustomQty - G_objService.SB_MyVal(objRsTmp.Fields("StkQty").Value)
                                If lCustomQty <= 0 Then
                                    Exit Do
                                End If
                            Else
                                '拆分记录
                                Dim objPalletDtl, objNewPalletDtl As WMSPalletDtl
                                objPalletDtl = New WMSPalletDtl
                                objPalletDtl.SetService(G_objService)
                                objPalletDtl.LoadFromDB(CInt(G_objService.SB_MyVal(objRsTmp.Fields("PalletDtlID").Value)))

                                objNewPalletDtl = New WMSPalletDtl
                                objNewPalletDtl.SetService(G_objService)
                                objNewPalletDtl.PalletID = objPalletDtl.PalletID
                                If objPalletDtl.MakePalletDtlSeperateWithoutItemDtl(objPalletDtl, objNewPalletDtl, lCustomQty) Then
                                    strPalletDtlSQL = strPalletDtlSQL & "Update WMSPalletDtl Set InItemID=" & lInItem3ID & " Where PalletDtlID=" & objNewPalletDtl.PalletDtlID & ";"
                                    Exit Do
                                End If
                            End If

                            objRsTmp.MoveNext()
                        Loop

                        ' The log entry is written before the batch runs, and the batch's result
                        ' becomes the method's result.
                        If strPalletDtlSQL.Length > 0 Then
                            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strNote, lOrderBillID, -1, lInMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
                            Return G_objService.DB_ExecUpdateSQL(strPalletDtlSQL, False)
                        Else
                            strErrorMsg = "最后执行SQ语句为空!"
                            Return False
                        End If
                    End If

                    Return True
                End If
            End If
        Else
            strErrorMsg = objInItem.ErrorMessage
            Return False
        End If
    End Function
End Class
