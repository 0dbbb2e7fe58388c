Option Strict Off
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
''' <summary>
''' Holds one row of the WMSInItemInit table in memory and moves it between the database and callers
''' through a small state machine kept in lObjStatus. A new object starts in def_New via ClearData;
''' LoadFromDB fills every field from the row and marks it def_Active; each property setter that
''' sees a real change calls ChangeObjStatus, which turns def_Active into def_Changed. SaveToDB
''' picks its action from that state: GetInsertSQL for def_New, GetUpdateSQL for def_Changed,
''' nothing for def_Active. CopyFromInItem fills the fields from a WMSInItem record instead of this
''' table, and Delete removes the row and resets the object. SetService must supply a connected
''' service first, because every database step goes through G_objService.
''' </summary>
Public Class WMSInItemInit
    Inherits SysBaseCargo
    '自定义变量
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.def_New '对象状态
    ''' <summary>
    ''' Error text returned by ErrorMessage. LoadFromDB, SaveToDB, Delete and LoadDataFromDB append
    ''' the runtime error text to it rather than replacing it, so messages from several failed calls
    ''' pile up until an explicit assignment such as the one in CopyFromInItem overwrites it;
    ''' ClearData never resets it.
    ''' </summary>
    Private strErrorMsg As String = ""     '绩效信息加入提供外部程式的传出参数空间
    ''' <summary>
    ''' Key of the WMSInItemInit row. ClearData sets it to -1, which LoadFromDB and Delete read as
    ''' no key. SaveToDB sets it from the ID returned on insert, and GetUpdateSQL uses it in its
    ''' Where clause, so it must hold the saved row's ID before an update.
    ''' </summary>
    Private lInItemID As Integer
    ''' <summary>
    ''' These link IDs are written to the columns of the same name. ClearData sets each to -1, so an
    ''' object saved without setting them stores -1 rather than 0.
    ''' </summary>
    Private lInMainID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lOutPreItemID As Integer
    ''' <summary>
    ''' CopyFromInItem sets this to the source WMSInItem's InItemID, while this object's own
    ''' lInItemID is left as it was.
    ''' </summary>
    Private lFromInItemID As Integer
    ''' <summary>
    ''' Loaded and saved like the other link IDs, and set to -1 by ClearData.
    ''' </summary>
    Private lStkFeeMakeID As Integer
    Private lInItemType As Integer       '入库商品种类，1=直拨，2=入库，8=加工入，9=异常入，11=调仓入,21=移仓，31=退货
    Private cInItemQty As Decimal     'InMain下的Item数量，库存进位，缺省值为0，不录入时为0
    Private cInPackageQty As Decimal  'InMain下的纸箱累计数，库存进位，缺省值为1，单纸箱商品可不录入时为1，多纸箱商品时，由仓库人员计数，
    '如果是2011-2-22号前的旧数据，则，后面有空的纸箱号，则在此地方写上纸箱累计，肯定也有多个
    Private cInQtyPerPackage As Decimal  '每箱数量，库存进位，缺省值为0，不录入时为0,2011-02-22号后，只对每个纸箱有效。
    ''' <summary>
    ''' Quantity and package count already taken out of this line. They are stored as given, and
    ''' nothing in this class checks them against cInItemQty or cInPackageQty.
    ''' </summary>
    Private cInItemOutQty As Decimal
    Private cInItemOutPkgQty As Decimal
    Private cInItemPri As Decimal          '入库价格，缺省值为0
    ''' <summary>
    ''' No code here derives this from cInItemQty and cInItemPri. It is stored exactly as set or
    ''' copied, so a caller who changes the quantity or the price must update it as well.
    ''' </summary>
    Private cInItemAmount As Decimal       '入库金额，应该是 Qty * Pri，可缺省为0
    Private strInItemCargoNo As String     '商品货号，编号，可以带-等字符，也可以是其他含义的编号，暂定为8个字符。
    Private strInItemCargoName As String   'InMain中商品名，可缺省为空字符串
    Private strInItemStyleNo As String     '商品款号，可缺省为空字符串，2011-11-23,将其改为客户自己对此商品的编号
    Private strInItemCodeNo As String      'InMain.InItemCodeNo
    Private strInItemColor As String       '颜色，可缺省为空字符串
    Private strInItemCode As String        '条码，可缺省为空字符串
    Private strInItemHSCode As String      '美国货品代码
    Private strPackageName As String       '包装名称
    Private strInItemDesc As String        '商品描述
    Private cInItemLength As Decimal       '长，支持缺省值0
    Private cInItemWidth As Decimal        '宽，支持缺省值0
    Private cInItemHeight As Decimal       '高，支持缺省值0
    Private cInItemWeight As Decimal       '重量(单位为：千克,KG)，支持缺省值0
    Private cInItemVolumn As Decimal       '体积（单位为：立方厘米），支持缺省值0
    Private cInItemNetWt As Decimal   '每箱净质量，库存进位，缺省值为0，不录入时为0
    Private cInItemTolWt As Decimal   '每箱总质量，库存进位，缺省值为0，不录入时为0
    Private cInItemTolVol As Decimal  '每箱总体积，库存进位，缺省值为0，不录入时为0
    Private strInItemNote As String        '备注，可缺省为空字符串
    Private lInItemStatus As Integer     'InMain状态，对InItem分批入库新增的状态, 0=未入库完，1=已入库成功，6=已拆单，7=已收货，8=已组包，9=已发运
    ''' <summary>
    ''' Date fields that are never set keep the fixed default from ClearData. GetInsertSQL and
    ''' GetUpdateSQL always write a formatted date for them, never NULL.
    ''' </summary>
    Private dtMakingDate As Date           '制造出来的日期，可缺省  '=-1，2010-03-17，Added;
    Private strMakingPersonNo As String    '打包人员编号，可缺省
    Private dtProductionDate As Date       '生产日期，可缺省
    Private dtExpiryDate As Date           '截止日期，可缺省
    Private strInItemLocation As String     '库存地点，支持缺省值空字符串
    Private strLocationNote As String       '库位说明，支持缺省值空字符串
    Private strHBillCode As String          '入库明细单号
    Private strInVenderNo As String         '合同号，2012-03-29,新增字段
    Private cInPrePackageQty As Decimal '对应的PreInItem下的累计纸箱数
    ''' <summary>
    ''' ClearData resets this to 0, not -1. LoadDataFromDB reads it without Math.Round.
    ''' </summary>
    Private lItemLock As Integer         '主表的锁定号，使用时，为MainID*10+‘最后一个纸箱号
    ''' <summary>
    ''' Loaded from and saved to the OutPreItemQty column. CopyFromInItem takes it from the source
    ''' record, and ClearData sets it to 0.
    ''' </summary>
    Private cOutPreItemQty As Decimal
    Private dtOverDate As Date                '整理完毕时间 20120428
    Private strOverPersonNo As String   '操作人员编号 20120428
    Private cInItemPCSPerPallet As Decimal '当每个体积超过一定值时，InItem下每个PC的体积，如果没有，则为0
    Private cInItemFreezePCS As Decimal   'Item中暂时冻结的PCS,流水数量，主要是对长宽高等于0的情况，库存进位，缺省值为0，不录入时为0
    Private cInItemFreezePkgPCS As Decimal   'Item中暂时冻结的NumberOfPackage中的PCS流水数量，主要是对长宽高等于0的情况，库存进位，缺省值为0，不录入时为0
    Private cInItemQtyCus1 As Decimal  '客户自定义数量1 20130708
    Private cInItemQtyCus2 As Decimal  '客户自定义数量2 20130708
    Private cInItemQtyCus3 As Decimal  '客户自定义数量3 20130708
    Private lCustomType As Integer     '报关类型 1 = 非报税， 2=报税
    Private lConfirmFlag As Integer    '确认标记 ， 0 或 空 = 未确认 ，1  已确认 ， 99=已删除
    Private dtConfirmDate As Date      '对应的InMain的ConfirmDate
    Private strConfirmPersonNo As String '把该单据确认的人员 20131006 ,和 ConfirmDate 对应，程序在确认时，进行填写
    Private lInItemOutDateQty As Integer   '本商品的出库计费方式 48=按出库天计费，16=按件数计费,20=按进仓天计费，如果为0,则等同16
    Private dtFeeBeginDate As Date     '费用开始计算的日期
    Private cInItemQtyVirtual1 As Decimal '虚拟库存数，需要强制占用的仓库面积,可以设置为负值
    Private cInItemQtyVirtual2 As Decimal '该数量同上，分开，避免不同系统调用的不一致
    Private strInItemCargoModel As String '单项商品货物型号 20170825
    ''' <summary>
    ''' Set to -1 by ClearData, unlike most integer fields, which default to 0.
    ''' </summary>
    Private lInPackageID As Integer    '入库单项纸箱打包后绑定的InPackageID
    Private cInItemAllocateQty As Decimal  '20180502,Added;对应出库订单占用该商品的数量
    Private strInItemMatch1No As String     '商品配件1编号，可缺省为空字符串' 20190225
    Private strInItemMatch2No As String     '商品配件2编号，可缺省为空字符串' 20190225
    Private strInItemMatch3No As String     '商品配件3编号，可缺省为空字符串' 20190225
    Private dtFeeCutDate As Date      '费用被划分停止计算的日期 20190715
    Private cInItemBarCodeQty As Decimal  '20190820,用于记录同一条码的总体数量
    ''' <summary>
    ''' Like InPackageID, these three IDs start at -1 after ClearData.
    ''' </summary>
    Private lInItemOut1ID As Integer   '20190820,记录某一Item出库的OutItem 1 的 ItemID
    Private lInItemOut2ID As Integer   '同上
    Private lInItemOut3ID As Integer   '同上
    Private lInItemMatch1Type As Integer '关联物件类型 0 空或默认 = 与本商品合并 1 = 与本商品独立 ，20200530
    Private lInItemMatch2Type As Integer '关联物件类型 0 空或默认 = 与本商品合并 1 = 与本商品独立 ，20200530
    Private strInItemMatch4No As String     '商品配件4编号，可缺省为空字符串' 20210118
    Private strInItemMatch5No As String     '商品配件5编号，可缺省为空字符串' 20210118
    Private strInItemMatch6No As String     '商品配件6编号，可缺省为空字符串' 20210118
    Private strInItemMatch7No As String     '商品配件7编号，可缺省为空字符串' 20210118

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a fresh object is in def_New with its IDs at -1 and
    ''' its dates at the fixed default. It has no database service until SetService is called, and
    ''' LoadFromDB, SaveToDB, Delete and CopyFromInItem all need one.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only when it reports an open connection. On False, any service held
    ''' before stays in place, and the caller should not go on to load or save.
    ''' </summary>
    Public Function SetService(objSvc As SysServer) As Boolean 'Implements.设置DB联结，如果是前端把此方法设成Friend
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '定义属性
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(plStatus As SysObjStatusConstants)
            ' Callers may force the state here. Setting def_Changed makes the next SaveToDB run an
            ' update, and setting def_New makes it insert a new row that gets a new InItemID.
            ' Nothing is validated, and def_Invalid makes SaveToDB fail.
            If lObjStatus <> plStatus Then lObjStatus = plStatus
        End Set
    End Property
    '自定义属性
    '只读属性
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns the accumulated text in strErrorMsg, which may still carry messages from
            ' earlier failed calls.
            Return strErrorMsg
        End Get
    End Property
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(value As Integer)
            ' Assigned directly, without calling ChangeObjStatus, so setting it alone leaves
            ' ObjStatus unchanged. The value still decides which row GetUpdateSQL updates and
            ' which row LoadFromDB and Delete use when called without a key.
            lInItemID = value
        End Set
    End Property
    Public Property InMainID() As Integer
        Get
            Return lInMainID
        End Get
        Set(value As Integer)
            ' Every setter below follows this pattern: it writes and calls ChangeObjStatus only
            ' when the value differs, so assigning the same value keeps a def_Active object from
            ' being saved needlessly. Example: after LoadFromDB reads InMainID 40, setting 40
            ' keeps def_Active, while setting 41 moves the object to def_Changed.
            If lInMainID <> value Then lInMainID = value : ChangeObjStatus()
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(value As Integer)
            If lOrderBillID <> value Then lOrderBillID = value : ChangeObjStatus()
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(value As Integer)
            If lHBillID <> value Then lHBillID = value : ChangeObjStatus()
        End Set
    End Property
    Public Property OutPreItemID() As Integer
        Get
            Return lOutPreItemID
        End Get
        Set(value As Integer)
            If lOutPreItemID <> value Then lOutPreItemID = value : ChangeObjStatus()
        End Set
    End Property
    Public Property FromInItemID() As Integer
        Get
            Return lFromInItemID
        End Get
        Set(value As Integer)
            If lFromInItemID <> value Then lFromInItemID = value : ChangeObjStatus()
        End Set
    End Property
    Public Property StkFeeMakeID() As Integer
        Get
            Return lStkFeeMakeID
        End Get
        Set(value As Integer)
            If lStkFeeMakeID <> value Then lStkFeeMakeID = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemType() As Integer
        Get
            Return lInItemType
        End Get
        Set(value As Integer)
            If lInItemType <> value Then lInItemType = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemQty() As Decimal
        Get
            Return cInItemQty
        End Get
        Set(value As Decimal)
            ' Any Decimal is accepted, including negative or fractional quantities. Nothing here
            ' recomputes InItemAmount, InItemOutQty or the package counts when this changes.
            If cInItemQty <> value Then cInItemQty = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InPackageQty() As Decimal
        Get
            Return cInPackageQty
        End Get
        Set(value As Decimal)
            If cInPackageQty <> value Then cInPackageQty = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InQtyPerPackage() As Decimal
        Get
            Return cInQtyPerPackage
        End Get
        Set(value As Decimal)
            If cInQtyPerPackage <> value Then cInQtyPerPackage = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemOutQty() As Decimal
        Get
            Return cInItemOutQty
        End Get
        Set(value As Decimal)
            If cInItemOutQty <> value Then cInItemOutQty = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemOutPkgQty() As Decimal
        Get
            Return cInItemOutPkgQty
        End Get
        Set(value As Decimal)
            If cInItemOutPkgQty <> value Then cInItemOutPkgQty = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemPri() As Decimal
        Get
            Return cInItemPri
        End Get
        Set(value As Decimal)
            If cInItemPri <> value Then cInItemPri = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemAmount() As Decimal
        Get
            Return cInItemAmount
        End Get
        Set(value As Decimal)
            If cInItemAmount <> value Then cInItemAmount = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemCargoNo() As String
        Get
            Return strInItemCargoNo
        End Get
        Set(value As String)
            ' Visual Basic's <> on strings treats Nothing as equal to an empty string. Replacing
            ' an empty field with Nothing is therefore not seen as a change, and the field keeps
            ' its empty value.
            If strInItemCargoNo <> value Then strInItemCargoNo = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemCargoName() As String
        Get
            Return strInItemCargoName
        End Get
        Set(value As String)
            If strInItemCargoName <> value Then strInItemCargoName = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemStyleNo() As String
        Get
            Return strInItemStyleNo
        End Get
        Set(value As String)
            If strInItemStyleNo <> value Then strInItemStyleNo = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemCodeNo() As String
        Get
            Return strInItemCodeNo
        End Get
        Set(value As String)
            If strInItemCodeNo <> value Then strInItemCodeNo = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemColor() As String
        Get
            Return strInItemColor
        End Get
        Set(value As String)
            If strInItemColor <> value Then strInItemColor = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemCode() As String
        Get
            Return strInItemCode
        End Get
        Set(value As String)
            If strInItemCode <> value Then strInItemCode = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemHSCode() As String
        Get
            Return strInItemHSCode
        End Get
        Set(value As String)
            If strInItemHSCode <> value Then strInItemHSCode = value : ChangeObjStatus()
        End Set
    End Property
    Public Property PackageName() As String
        Get
            Return strPackageName
        End Get
        Set(value As String)
            If strPackageName <> value Then strPackageName = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemDesc() As String
        Get
            Return strInItemDesc
        End Get
        Set(value As String)
            If strInItemDesc <> value Then strInItemDesc = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemLength() As Decimal
        Get
            Return cInItemLength
        End Get
        Set(value As Decimal)
            If cInItemLength <> value Then cInItemLength = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemWidth() As Decimal
        Get
            Return cInItemWidth
        End Get
        Set(value As Decimal)
            If cInItemWidth <> value Then cInItemWidth = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemHeight() As Decimal
        Get
            Return cInItemHeight
        End Get
        Set(value As Decimal)
            If cInItemHeight <> value Then cInItemHeight = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemWeight() As Decimal
        Get
            Return cInItemWeight
        End Get
        Set(value As Decimal)
            If cInItemWeight <> value Then cInItemWeight = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemVolumn() As Decimal
        Get
            Return cInItemVolumn
        End Get
        Set(value As Decimal)
            If cInItemVolumn <> value Then cInItemVolumn = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemNetWt() As Decimal
        Get
            Return cInItemNetWt
        End Get
        Set(value As Decimal)
            If cInItemNetWt <> value Then cInItemNetWt = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemTolWt() As Decimal
        Get
            Return cInItemTolWt
        End Get
        Set(value As Decimal)
            If cInItemTolWt <> value Then cInItemTolWt = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemTolVol() As Decimal
        Get
            Return cInItemTolVol
        End Get
        Set(value As Decimal)
            If cInItemTolVol <> value Then cInItemTolVol = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemNote() As String
        Get
            Return strInItemNote
        End Get
        Set(value As String)
            If strInItemNote <> value Then strInItemNote = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemStatus() As Integer
        Get
            Return lInItemStatus
        End Get
        Set(value As Integer)
            ' Any Integer is stored. The value is not checked against the status codes listed on
            ' the field.
            If lInItemStatus <> value Then lInItemStatus = value : ChangeObjStatus()
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(value As Date)
            ' Date comparison is exact to the tick, so the same day with a different time part
            ' counts as a change. GetInsertSQL and GetUpdateSQL write dates to whole seconds, so
            ' fractions of a second are not saved.
            If dtMakingDate <> value Then dtMakingDate = value : ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(value As String)
            If strMakingPersonNo <> value Then strMakingPersonNo = value : ChangeObjStatus()
        End Set
    End Property
    Public Property ProductionDate() As Date
        Get
            Return dtProductionDate
        End Get
        Set(value As Date)
            If dtProductionDate <> value Then dtProductionDate = value : ChangeObjStatus()
        End Set
    End Property
    Public Property ExpiryDate() As Date
        Get
            Return dtExpiryDate
        End Get
        Set(value As Date)
            If dtExpiryDate <> value Then dtExpiryDate = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemLocation() As String
        Get
            Return strInItemLocation
        End Get
        Set(value As String)
            If strInItemLocation <> value Then strInItemLocation = value : ChangeObjStatus()
        End Set
    End Property
    Public Property LocationNote() As String
        Get
            Return strLocationNote
        End Get
        Set(value As String)
            If strLocationNote <> value Then strLocationNote = value : ChangeObjStatus()
        End Set
    End Property
    Public Property HBillCode() As String
        Get
            Return strHBillCode
        End Get
        Set(value As String)
            If strHBillCode <> value Then strHBillCode = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InVenderNo() As String
        Get
            Return strInVenderNo
        End Get
        Set(value As String)
            If strInVenderNo <> value Then strInVenderNo = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InPrePackageQty() As Decimal
        Get
            Return cInPrePackageQty
        End Get
        Set(value As Decimal)
            If cInPrePackageQty <> value Then cInPrePackageQty = value : ChangeObjStatus()
        End Set
    End Property
    Public Property ItemLock() As Integer
        Get
            Return lItemLock
        End Get
        Set(value As Integer)
            If lItemLock <> value Then lItemLock = value : ChangeObjStatus()
        End Set
    End Property
    Public Property OutPreItemQty() As Decimal
        Get
            Return cOutPreItemQty
        End Get
        Set(value As Decimal)
            If cOutPreItemQty <> value Then cOutPreItemQty = value : ChangeObjStatus()
        End Set
    End Property
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(value As Date)
            If dtOverDate <> value Then dtOverDate = value : ChangeObjStatus()
        End Set
    End Property
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(value As String)
            If strOverPersonNo <> value Then strOverPersonNo = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemPCSPerPallet() As Decimal
        Get
            Return cInItemPCSPerPallet
        End Get
        Set(value As Decimal)
            If cInItemPCSPerPallet <> value Then cInItemPCSPerPallet = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemFreezePCS() As Decimal
        Get
            Return cInItemFreezePCS
        End Get
        Set(value As Decimal)
            If cInItemFreezePCS <> value Then cInItemFreezePCS = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemFreezePkgPCS() As Decimal
        Get
            Return cInItemFreezePkgPCS
        End Get
        Set(value As Decimal)
            If cInItemFreezePkgPCS <> value Then cInItemFreezePkgPCS = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemQtyCus1() As Decimal
        Get
            Return cInItemQtyCus1
        End Get
        Set(value As Decimal)
            If cInItemQtyCus1 <> value Then cInItemQtyCus1 = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemQtyCus2() As Decimal
        Get
            Return cInItemQtyCus2
        End Get
        Set(value As Decimal)
            If cInItemQtyCus2 <> value Then cInItemQtyCus2 = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemQtyCus3() As Decimal
        Get
            Return cInItemQtyCus3
        End Get
        Set(value As Decimal)
            If cInItemQtyCus3 <> value Then cInItemQtyCus3 = value : ChangeObjStatus()
        End Set
    End Property
    Public Property CustomType() As Integer
        Get
            Return lCustomType
        End Get
        Set(value As Integer)
            If lCustomType <> value Then lCustomType = value : ChangeObjStatus()
        End Set
    End Property
    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(value As Integer)
            ' Only the flag changes here. ConfirmDate and ConfirmPersonNo must be set on their own
            ' if they should match.
            If lConfirmFlag <> value Then lConfirmFlag = value : ChangeObjStatus()
        End Set
    End Property
    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(value As Date)
            If dtConfirmDate <> value Then dtConfirmDate = value : ChangeObjStatus()
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(value As String)
            If strConfirmPersonNo <> value Then strConfirmPersonNo = value : ChangeObjStatus()
        End Set
    End Property

    Public Property InItemOutDateQty() As Integer
        Get
            Return lInItemOutDateQty
        End Get
        Set(value As Integer)
            ' Stored as given. A 0 stays 0 in this class, with no mapping to another mode.
            If lInItemOutDateQty <> value Then lInItemOutDateQty = value : ChangeObjStatus()
        End Set
    End Property
    Public Property FeeBeginDate() As Date
        Get
            Return dtFeeBeginDate
        End Get
        Set(value As Date)
            If dtFeeBeginDate <> value Then dtFeeBeginDate = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemQtyVirtual1() As Decimal
        Get
            Return cInItemQtyVirtual1
        End Get
        Set(value As Decimal)
            ' Negative values pass through unchanged; the same is true of every Decimal setter in
            ' this class.
            If cInItemQtyVirtual1 <> value Then cInItemQtyVirtual1 = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemQtyVirtual2() As Decimal
        Get
            Return cInItemQtyVirtual2
        End Get
        Set(value As Decimal)
            If cInItemQtyVirtual2 <> value Then cInItemQtyVirtual2 = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemCargoModel() As String
        Get
            Return strInItemCargoModel
        End Get
        Set(value As String)
            If strInItemCargoModel <> value Then strInItemCargoModel = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InPackageID() As Integer
        Get
            Return lInPackageID
        End Get
        Set(value As Integer)
            ' Keeps the -1 from ClearData until a caller or CopyFromInItem sets a package ID.
            If lInPackageID <> value Then lInPackageID = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemAllocateQty() As Decimal
        Get
            Return cInItemAllocateQty
        End Get
        Set(value As Decimal)
            If cInItemAllocateQty <> value Then cInItemAllocateQty = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemMatch1No() As String
        Get
            Return strInItemMatch1No
        End Get
        Set(value As String)
            If strInItemMatch1No <> value Then strInItemMatch1No = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemMatch2No() As String
        Get
            Return strInItemMatch2No
        End Get
        Set(value As String)
            If strInItemMatch2No <> value Then strInItemMatch2No = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemMatch3No() As String
        Get
            Return strInItemMatch3No
        End Get
        Set(value As String)
            If strInItemMatch3No <> value Then strInItemMatch3No = value : ChangeObjStatus()
        End Set
    End Property
    Public Property FeeCutDate() As Date
        Get
            Return dtFeeCutDate
        End Get
        Set(value As Date)
            If dtFeeCutDate <> value Then dtFeeCutDate = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemBarCodeQty() As Decimal
        Get
            Return cInItemBarCodeQty
        End Get
        Set(value As Decimal)
            If cInItemBarCodeQty <> value Then cInItemBarCodeQty = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemOut1ID() As Integer
        Get
            Return lInItemOut1ID
        End Get
        Set(value As Integer)
            If lInItemOut1ID <> value Then lInItemOut1ID = value : ChangeObjStatus()
        End Set
    End Property    '20190820,记录某一Item出库的OutItem 1 的 ItemID
    Public Property InItemOut2ID() As Integer
        Get
            Return lInItemOut2ID
        End Get
        Set(value As Integer)
            If lInItemOut2ID <> value Then lInItemOut2ID = value : ChangeObjStatus()
        End Set
    End Property    '20190820,记录某一Item出库的OutItem 2 的 ItemID
    Public Property InItemOut3ID() As Integer
        Get
            Return lInItemOut3ID
        End Get
        Set(value As Integer)
            If lInItemOut3ID <> value Then lInItemOut3ID = value : ChangeObjStatus()
        End Set
    End Property '20190820,记录某一Item出库的OutItem 3 的 ItemID
    Public Property InItemMatch1Type() As Integer
        Get
            Return lInItemMatch1Type
        End Get
        Set(value As Integer)
            If lInItemMatch1Type <> value Then lInItemMatch1Type = value : ChangeObjStatus()
        End Set
    End Property
    Public Property InItemMatch2Type() As Integer
        Get
            Return lInItemMatch2Type
        End Get
        Set(value As Integer)
            If lInItemMatch2Type <> value Then lInItemMatch2Type = value : ChangeObjStatus()
        End Set
    End Property

    Public Property InItemMatch4No() As String
        Get
            Return strInItemMatch4No
        End Get
        Set(value As String)
            If strInItemMatch4No <> value Then strInItemMatch4No = value : ChangeObjStatus()
        End Set
    End Property

    Public Property InItemMatch5No() As String
        Get
            Return strInItemMatch5No
        End Get
        Set(value As String)
            If strInItemMatch5No <> value Then strInItemMatch5No = value : ChangeObjStatus()
        End Set
    End Property

    Public Property InItemMatch6No() As String
        Get
            Return strInItemMatch6No
        End Get
        Set(value As String)
            If strInItemMatch6No <> value Then strInItemMatch6No = value : ChangeObjStatus()
        End Set
    End Property

    Public Property InItemMatch7No() As String
        Get
            Return strInItemMatch7No
        End Get
        Set(value As String)
            If strInItemMatch7No <> value Then strInItemMatch7No = value : ChangeObjStatus()
        End Set
    End Property


    '定义的对象方法。
    Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean                 '从数据库中装载数据,根据口令使用ID号
        ' Any runtime error below jumps to L1, which clears the object, so a failed load never
        ' leaves a mix of old and new field values.
        On Error GoTo L1
        '装载数据
        If lKey < 0 Then lKey = lInItemID
        ' Without an argument, the current lInItemID is used. Example: after ClearData it is -1,
        ' so LoadFromDB() returns False at once without clearing data or setting a message.
        If lKey < 0 Then Return False
        LoadFromDB = False
        ' When the service is not connected, this branch sets a message and jumps to L1, which
        ' runs ClearData. When no service was set at all, reading DB_IsConnect raises an error
        ' that also lands in L1.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB has already stored the row's own InItemID; this assignment keeps
                ' the field equal to the requested key.
                lInItemID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only a successful load reaches this line. The object becomes def_Active, and later
        ' setter changes turn it into def_Changed.
        lObjStatus = SysObjStatusConstants.def_Active '激活状态
        Exit Function
L1:    '发生错误时清除所有属性
        ' ClearData resets every field and puts the object back into def_New, so a SaveToDB after
        ' a failed load would insert rather than update.
        ClearData()
        ' ErrorToString without an argument describes the current Err. When the jump came from an
        ' explicit check and no runtime error is pending, it adds nothing, and only the message
        ' set earlier remains.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads the source through a separate WMSInItem object that uses this object's service, then
    ''' writes straight into the fields, bypassing the setters, so ObjStatus does not change. On a
    ''' newly built or cleared object the state stays def_New and SaveToDB inserts a new row. On a
    ''' def_Active object, SaveToDB would write nothing unless ObjStatus is set first.
    ''' </summary>
    Public Function CopyFromInItem(lMyInItemID As Integer) As Boolean                 '从数据库中装载数据,根据口令使用ID号
        '装载数据
        Dim myInItem As New WMSInItem()
        myInItem.SetService(G_objService)

        ' Fields are copied only after a successful load. On failure every field keeps its earlier
        ' value.
        If myInItem.LoadFromDB(lMyInItemID) Then
            lInMainID = myInItem.InMainID
            lOrderBillID = myInItem.OrderBillID
            lHBillID = myInItem.HBillID
            lOutPreItemID = myInItem.OutPreItemID
            ' The source's InItemID goes into FromInItemID, not InItemID, so the copy keeps its
            ' own key and records where it came from.
            lFromInItemID = myInItem.InItemID
            lInItemType = myInItem.InItemType
            cInItemQty = myInItem.InItemQty
            cInPackageQty = myInItem.InPackageQty
            cInQtyPerPackage = myInItem.InQtyPerPackage
            cInItemOutQty = myInItem.InItemOutQty
            cInItemOutPkgQty = myInItem.InItemOutPkgQty
            cInItemPri = myInItem.InItemPri
            cInItemAmount = myInItem.InItemAmount
            strInItemCargoNo = myInItem.InItemCargoNo
            strInItemCargoName = myInItem.InItemCargoName
            strInItemStyleNo = myInItem.InItemStyleNo
            strInItemCodeNo = myInItem.InItemCodeNo
            strInItemColor = myInItem.InItemColor
            strInItemCode = myInItem.InItemCode
            strInItemHSCode = myInItem.InItemHSCode
            strPackageName = myInItem.PackageName
            strInItemDesc = myInItem.InItemDesc
            cInItemLength = myInItem.InItemLength
            cInItemWidth = myInItem.InItemWidth
            cInItemHeight = myInItem.InItemHeight
            cInItemWeight = myInItem.InItemWeight
            cInItemVolumn = myInItem.InItemVolumn
            cInItemNetWt = myInItem.InItemNetWt
            cInItemTolWt = myInItem.InItemTolWt
            cInItemTolVol = myInItem.InItemTolVol
            strInItemNote = myInItem.InItemNote
            lInItemStatus = myInItem.InItemStatus
            dtMakingDate = myInItem.MakingDate
            strMakingPersonNo = myInItem.MakingPersonNo
            dtProductionDate = myInItem.ProductionDate
            dtExpiryDate = myInItem.ExpiryDate
            strInItemLocation = myInItem.InItemLocation
            strLocationNote = myInItem.LocationNote
            strHBillCode = myInItem.HBillCode
            strInVenderNo = myInItem.InVenderNo
            cInPrePackageQty = myInItem.InPrePackageQty
            lItemLock = myInItem.ItemLock
            cOutPreItemQty = myInItem.OutPreItemQty
            dtOverDate = myInItem.OverDate
            strOverPersonNo = myInItem.OverPersonNo
            cInItemPCSPerPallet = myInItem.InItemPCSPerPallet
            cInItemFreezePCS = myInItem.InItemFreezePCS
            cInItemFreezePkgPCS = myInItem.InItemFreezePkgPCS
            cInItemQtyCus1 = myInItem.InItemQtyCus1
            cInItemQtyCus2 = myInItem.InItemQtyCus2
            cInItemQtyCus3 = myInItem.InItemQtyCus3
            lCustomType = myInItem.CustomType
            lConfirmFlag = myInItem.ConfirmFlag
            dtConfirmDate = myInItem.ConfirmDate
            strConfirmPersonNo = myInItem.ConfirmPersonNo
            lInItemOutDateQty = myInItem.InItemOutDateQty
            dtFeeBeginDate = myInItem.FeeBeginDate
            strInItemCargoModel = myInItem.InItemCargoModel
            lInPackageID = myInItem.InPackageID
            cInItemAllocateQty = myInItem.InItemAllocateQty
            strInItemMatch1No = myInItem.InItemMatch1No
            strInItemMatch2No = myInItem.InItemMatch2No
            strInItemMatch3No = myInItem.InItemMatch3No
            strInItemMatch4No = myInItem.InItemMatch4No
            strInItemMatch5No = myInItem.InItemMatch5No
            strInItemMatch6No = myInItem.InItemMatch6No
            strInItemMatch7No = myInItem.InItemMatch7No
            dtFeeCutDate = myInItem.FeeCutDate
            cInItemBarCodeQty = myInItem.InItemBarCodeQty
            lInItemOut1ID = myInItem.InItemOut1ID
            lInItemOut2ID = myInItem.InItemOut2ID
            lInItemOut3ID = myInItem.InItemOut3ID
            lInItemMatch1Type = myInItem.InItemMatch1Type
            lInItemMatch2Type = myInItem.InItemMatch2Type
            Return True
        Else
            ' Assigned with =, so this replaces any earlier message instead of appending to it as
            ' the other methods do.
            strErrorMsg = "装载InItemID错误!"
            Return False
        End If
    End Function
    Public Function SaveToDB() As Boolean           '默认为缺省参数,把本类存入数据库中
        ' Errors jump to L1, which only records the message. Unlike LoadFromDB, it does not clear
        ' data, so the object keeps its fields and its state and the save can be retried.
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            ' The action follows ObjStatus: def_New inserts, def_Changed updates, def_Active does
            ' nothing and still reports success, and any other state fails.
            Select Case lObjStatus
                Case SysObjStatusConstants.def_New '新建状态
                    strSQL = GetInsertSQL()
                    ' The new row's ID comes back from DB_GetInsertID; the insert SQL leaves
                    ' InItemID out of its column list.
                    lInItemID = G_objService.DB_GetInsertID(strSQL, False) '调用DB接口方法新增（缺省参数时，MainID是自动产生的数字段）
                    ' A result of 0 or less counts as failure. lInItemID then holds that value and
                    ' the state stays def_New, so a retry inserts again.
                    If lInItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.def_Active
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.def_Changed '修改状态
                    strSQL = GetUpdateSQL()
                    ' The update targets the row named by lInItemID, so that field must hold the
                    ' saved row's key. On success the object returns to def_Active.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.def_Active
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.def_Active '激活状态
                    ' Nothing has changed since the last load or save, so no SQL runs and True is
                    ' returned.
                    SaveToDB = True
                Case Else
                    ' Reached for def_Invalid or any other state value, with no SQL sent.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:    '发生错误时
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function                                           '把本类存入数据库中
    Public Function Delete(Optional lKey As Integer = -1) As Boolean                '删除数据库中数据
        ' Errors jump to L1, which records the message and returns False without clearing the
        ' object.
        On Error GoTo L1
        If lKey < 0 Then lKey = lInItemID
        ' A negative key, such as the -1 left by ClearData, stops here with a message and sends no
        ' SQL.
        If lKey < 0 Then
            Delete = False : strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        '删除数据库中数据
        If G_objService.DB_IsConnect Then
            ' Deletes by InItemID only. The returned result depends only on what DB_ExecUpdateSQL
            ' reports.
            Dim strSQL As String = "Delete From WMSInItemInit Where InItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.def_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete the object is reset through ClearData. This happens even when
        ' lKey named a different row from this object's own, so the caller loses the loaded values
        ' either way.
        ClearData()
        Exit Function
L1:    '发生错误时
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '自定义的私有函数，DB存取
    Private Function LoadDataFromDB(lKey As Integer) As Boolean
        ' Any error, such as an absent column, no service or a failed query, jumps to L0. Fields
        ' assigned before the failure keep their new values, which is why LoadFromDB clears data
        ' when this returns False.
        On Error GoTo L0
        '装载数据
        Dim rsData As Recordset = G_objService.DB_ExecSelectSQL("Select * From WMSInItemInit Where InItemID = " & lKey, False)
        ' When no row matches, the method returns False without touching any field.
        If rsData.EOF Then LoadDataFromDB = False : rsData.Close() : Return LoadDataFromDB
        LoadDataFromDB = True
        '将数据库的信息放到应用程序变量
        lInItemID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InItemID.Value))
        lInMainID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InMainID.Value))
        lOrderBillID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!OrderBillID.Value))
        lHBillID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!HBillID.Value))
        lOutPreItemID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!OutPreItemID.Value))
        lFromInItemID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!FromInItemID.Value))
        lStkFeeMakeID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!StkFeeMakeID.Value))
        lInItemType = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InItemType.Value))
        ' Decimal fields take the SB_MyVal result without rounding.
        cInItemQty = G_objService.SB_MyVal(rsData.Fields!InItemQty.Value)
        cInPackageQty = G_objService.SB_MyVal(rsData.Fields!InPackageQty.Value)
        cInQtyPerPackage = G_objService.SB_MyVal(rsData.Fields!InQtyPerPackage.Value)
        cInItemOutQty = G_objService.SB_MyVal(rsData.Fields!InItemOutQty.Value)
        cInItemOutPkgQty = G_objService.SB_MyVal(rsData.Fields!InItemOutPkgQty.Value)
        cInItemPri = G_objService.SB_MyVal(rsData.Fields!InItemPri.Value)
        cInItemAmount = G_objService.SB_MyVal(rsData.Fields!InItemAmount.Value)
        ' Text fields are read through SB_MyTrim and date fields through DB_MyDate, both on
        ' G_objService, so how NULL columns arrive depends on those helpers.
        strInItemCargoNo = G_objService.SB_MyTrim(rsData.Fields!InItemCargoNo.Value)
        strInItemCargoName = G_objService.SB_MyTrim(rsData.Fields!InItemCargoName.Value)
        strInItemStyleNo = G_objService.SB_MyTrim(rsData.Fields!InItemStyleNo.Value)
        strInItemCodeNo = G_objService.SB_MyTrim(rsData.Fields!InItemCodeNo.Value)
        strInItemColor = G_objService.SB_MyTrim(rsData.Fields!InItemColor.Value)
        strInItemCode = G_objService.SB_MyTrim(rsData.Fields!InItemCode.Value)
        strInItemHSCode = G_objService.SB_MyTrim(rsData.Fields!InItemHSCode.Value)
        strPackageName = G_objService.SB_MyTrim(rsData.Fields!PackageName.Value)
        strInItemDesc = G_objService.SB_MyTrim(rsData.Fields!InItemDesc.Value)
        cInItemLength = G_objService.SB_MyVal(rsData.Fields!InItemLength.Value)
        cInItemWidth = G_objService.SB_MyVal(rsData.Fields!InItemWidth.Value)
        cInItemHeight = G_objService.SB_MyVal(rsData.Fields!InItemHeight.Value)
        cInItemWeight = G_objService.SB_MyVal(rsData.Fields!InItemWeight.Value)
        cInItemVolumn = G_objService.SB_MyVal(rsData.Fields!InItemVolumn.Value)
        cInItemNetWt = G_objService.SB_MyVal(rsData.Fields!InItemNetWt.Value)
        cInItemTolWt = G_objService.SB_MyVal(rsData.Fields!InItemTolWt.Value)
        cInItemTolVol = G_objService.SB_MyVal(rsData.Fields!InItemTolVol.Value)
        strInItemNote = G_objService.SB_MyTrim(rsData.Fields!InItemNote.Value)
        lInItemStatus = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InItemStatus.Value))
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields!MakingDate.Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields!MakingPersonNo.Value)
        dtProductionDate = G_objService.DB_MyDate(rsData.Fields!ProductionDate.Value)
        dtExpiryDate = G_objService.DB_MyDate(rsData.Fields!ExpiryDate.Value)
        strInItemLocation = G_objService.SB_MyTrim(rsData.Fields!InItemLocation.Value)
        strLocationNote = G_objService.SB_MyTrim(rsData.Fields!LocationNote.Value)
        strHBillCode = G_objService.SB_MyTrim(rsData.Fields!HBillCode.Value)
        strInVenderNo = G_objService.SB_MyTrim(rsData.Fields!InVenderNo.Value)
        cInPrePackageQty = G_objService.SB_MyVal(rsData.Fields!InPrePackageQty.Value)
        ' ItemLock, CustomType and ConfirmFlag are assigned here without Math.Round. They rely on
        ' the implicit conversion that Option Strict Off allows, unlike most integer fields.
        lItemLock = G_objService.SB_MyVal(rsData.Fields!ItemLock.Value)
        cOutPreItemQty = G_objService.SB_MyVal(rsData.Fields!OutPreItemQty.Value)
        dtOverDate = G_objService.DB_MyDate(rsData.Fields!OverDate.Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsData.Fields!OverPersonNo.Value)
        cInItemPCSPerPallet = G_objService.SB_MyVal(rsData.Fields!InItemPCSPerPallet.Value)
        cInItemFreezePCS = G_objService.SB_MyVal(rsData.Fields!InItemFreezePCS.Value)
        cInItemFreezePkgPCS = G_objService.SB_MyVal(rsData.Fields!InItemFreezePkgPCS.Value)
        cInItemQtyCus1 = G_objService.SB_MyVal(rsData.Fields!InItemQtyCus1.Value)
        cInItemQtyCus2 = G_objService.SB_MyVal(rsData.Fields!InItemQtyCus2.Value)
        cInItemQtyCus3 = G_objService.SB_MyVal(rsData.Fields!InItemQtyCus3.Value)
        lCustomType = G_objService.SB_MyVal(rsData.Fields!CustomType.Value)
        lConfirmFlag = G_objService.SB_MyVal(rsData.Fields!ConfirmFlag.Value)
        dtConfirmDate = G_objService.DB_MyDate(rsData.Fields!ConfirmDate.Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(rsData.Fields!ConfirmPersonNo.Value)
        lInItemOutDateQty = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InItemOutDateQty.Value))
        dtFeeBeginDate = G_objService.DB_MyDate(rsData.Fields!FeeBeginDate.Value)
        cInItemQtyVirtual1 = G_objService.SB_MyVal(rsData.Fields!InItemQtyVirtual1.Value)
        cInItemQtyVirtual2 = G_objService.SB_MyVal(rsData.Fields!InItemQtyVirtual2.Value)
        strInItemCargoModel = G_objService.SB_MyTrim(rsData.Fields!InItemCargoModel.Value)
        lInPackageID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InPackageID.Value))
        cInItemAllocateQty = G_objService.SB_MyVal(rsData.Fields!InItemAllocateQty.Value)
        strInItemMatch1No = G_objService.SB_MyTrim(rsData.Fields!InItemMatch1No.Value)
        strInItemMatch2No = G_objService.SB_MyTrim(rsData.Fields!InItemMatch2No.Value)
        strInItemMatch3No = G_objService.SB_MyTrim(rsData.Fields!InItemMatch3No.Value)
        strInItemMatch4No = G_objService.SB_MyTrim(rsData.Fields!InItemMatch4No.Value)
        strInItemMatch5No = G_objService.SB_MyTrim(rsData.Fields!InItemMatch5No.Value)
        strInItemMatch6No = G_objService.SB_MyTrim(rsData.Fields!InItemMatch6No.Value)
        strInItemMatch7No = G_objService.SB_MyTrim(rsData.Fields!InItemMatch7No.Value)
        dtFeeCutDate = G_objService.DB_MyDate(rsData.Fields!FeeCutDate.Value)
        cInItemBarCodeQty = G_objService.SB_MyVal(rsData.Fields!InItemBarCodeQty.Value)
        lInItemOut1ID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InItemOut1ID.Value))
        lInItemOut2ID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InItemOut2ID.Value))
        lInItemOut3ID = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InItemOut3ID.Value))
        lInItemMatch1Type = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InItemMatch1Type.Value))
        lInItemMatch2Type = System.Math.Round(G_objService.SB_MyVal(rsData.Fields!InItemMatch2Type.Value))
        ' Exit Function keeps the True set after the EOF check as the result.
        rsData.Close()
        Exit Function
L0:
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        ' Appends the runtime error text and returns False. LoadFromDB answers that by clearing
        ' all fields.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '自定义的内部方法，并不设定为私有，在同组件内可调用。自定义的私有函数或方法
    Friend Function GetUpdateSQL() As String
        ' Builds one Update that sets every column from the current fields, not just the changed
        ' ones, so a save overwrites the whole row with this object's values. Friend scope lets
        ' other code in the same assembly take the text.
        Dim strSQL As String
        strSQL = "Update WMSInItemInit Set "
        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OutPreItemID=" & lOutPreItemID & ","
        strSQL = strSQL & "FromInItemID=" & lFromInItemID & ","
        strSQL = strSQL & "StkFeeMakeID=" & lStkFeeMakeID & ","
        strSQL = strSQL & "InItemType=" & lInItemType & ","
        strSQL = strSQL & "InItemQty=" & cInItemQty & ","
        strSQL = strSQL & "InPackageQty=" & cInPackageQty & ","
        strSQL = strSQL & "InQtyPerPackage=" & cInQtyPerPackage & ","
        strSQL = strSQL & "InItemOutQty=" & cInItemOutQty & ","
        strSQL = strSQL & "InItemOutPkgQty=" & cInItemOutPkgQty & ","
        strSQL = strSQL & "InItemPri=" & cInItemPri & ","
        strSQL = strSQL & "InItemAmount=" & cInItemAmount & ","
        ' Text values pass through SB_FormatSQLString and are wrapped in single quotes; numbers
        ' are concatenated without quotes.
        strSQL = strSQL & "InItemCargoNo='" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strSQL = strSQL & "InItemCargoName='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        strSQL = strSQL & "InItemStyleNo='" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        strSQL = strSQL & "InItemCodeNo='" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        strSQL = strSQL & "InItemColor='" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        strSQL = strSQL & "InItemCode='" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        strSQL = strSQL & "InItemHSCode='" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        strSQL = strSQL & "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "InItemDesc='" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        strSQL = strSQL & "InItemLength=" & cInItemLength & ","
        strSQL = strSQL & "InItemWidth=" & cInItemWidth & ","
        strSQL = strSQL & "InItemHeight=" & cInItemHeight & ","
        strSQL = strSQL & "InItemWeight=" & cInItemWeight & ","
        strSQL = strSQL & "InItemVolumn=" & cInItemVolumn & ","
        strSQL = strSQL & "InItemNetWt=" & cInItemNetWt & ","
        strSQL = strSQL & "InItemTolWt=" & cInItemTolWt & ","
        strSQL = strSQL & "InItemTolVol=" & cInItemTolVol & ","
        strSQL = strSQL & "InItemNote='" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        strSQL = strSQL & "InItemStatus=" & lInItemStatus & ","
        ' Dates are written as quoted text in the pattern yyyy-MM-dd HH:mm:ss. Fractions of a
        ' second are dropped, and a date that was never set writes the ClearData default.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExpiryDate='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InItemLocation='" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"
        strSQL = strSQL & "LocationNote='" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        strSQL = strSQL & "HBillCode='" & G_objService.SB_FormatSQLString(strHBillCode) & "',"
        strSQL = strSQL & "InVenderNo='" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"
        strSQL = strSQL & "InPrePackageQty=" & cInPrePackageQty & ","
        strSQL = strSQL & "ItemLock=" & lItemLock & ","
        strSQL = strSQL & "OutPreItemQty=" & cOutPreItemQty & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "InItemPCSPerPallet=" & cInItemPCSPerPallet & ","
        strSQL = strSQL & "InItemFreezePCS=" & cInItemFreezePCS & ","
        strSQL = strSQL & "InItemFreezePkgPCS=" & cInItemFreezePkgPCS & ","
        strSQL = strSQL & "InItemQtyCus1=" & cInItemQtyCus1 & ","
        strSQL = strSQL & "InItemQtyCus2=" & cInItemQtyCus2 & ","
        strSQL = strSQL & "InItemQtyCus3=" & cInItemQtyCus3 & ","
        strSQL = strSQL & "CustomType=" & lCustomType & ","
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "InItemOutDateQty=" & lInItemOutDateQty & ","
        strSQL = strSQL & "FeeBeginDate='" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InItemQtyVirtual1=" & cInItemQtyVirtual1 & ","
        strSQL = strSQL & "InItemQtyVirtual2=" & cInItemQtyVirtual2 & ","
        strSQL = strSQL & "InItemCargoModel='" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"
        strSQL = strSQL & "InPackageID=" & lInPackageID & ","
        strSQL = strSQL & "InItemAllocateQty=" & cInItemAllocateQty & ","
        strSQL = strSQL & "InItemMatch1No='" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        strSQL = strSQL & "InItemMatch2No='" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        strSQL = strSQL & "InItemMatch3No='" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        strSQL = strSQL & "InItemMatch4No='" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        strSQL = strSQL & "InItemMatch5No='" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        strSQL = strSQL & "InItemMatch6No='" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        strSQL = strSQL & "InItemMatch7No='" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        strSQL = strSQL & "FeeCutDate='" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InItemBarCodeQty=" & cInItemBarCodeQty & ","
        strSQL = strSQL & "InItemOut1ID=" & lInItemOut1ID & ","
        strSQL = strSQL & "InItemOut2ID=" & lInItemOut2ID & ","
        strSQL = strSQL & "InItemOut3ID=" & lInItemOut3ID & ","
        strSQL = strSQL & "InItemMatch1Type=" & lInItemMatch1Type & ","
        ' The last column has no trailing comma. A new column needs a comma added here, or must
        ' itself be placed last without one.
        strSQL = strSQL & "InItemMatch2Type=" & lInItemMatch2Type & ""
        ' The Where clause uses lInItemID, so the field must hold the saved row's key for the
        ' update to reach that row.
        strSQL = strSQL & " Where InItemID=" & lInItemID
        Return strSQL
    End Function
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        ' InItemID is left out so the database supplies it; SaveToDB reads the new ID back through
        ' DB_GetInsertID.
        strSQL = "Insert Into WMSInItemInit ("
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OutPreItemID,"
        strSQL = strSQL & "FromInItemID,"
        strSQL = strSQL & "StkFeeMakeID,"
        strSQL = strSQL & "InItemType,"
        strSQL = strSQL & "InItemQty,"
        strSQL = strSQL & "InPackageQty,"
        strSQL = strSQL & "InQtyPerPackage,"
        strSQL = strSQL & "InItemOutQty,"
        strSQL = strSQL & "InItemOutPkgQty,"
        strSQL = strSQL & "InItemPri,"
        strSQL = strSQL & "InItemAmount,"
        strSQL = strSQL & "InItemCargoNo,"
        strSQL = strSQL & "InItemCargoName,"
        strSQL = strSQL & "InItemStyleNo,"
        strSQL = strSQL & "InItemCodeNo,"
        strSQL = strSQL & "InItemColor,"
        strSQL = strSQL & "InItemCode,"
        strSQL = strSQL & "InItemHSCode,"
        strSQL = strSQL & "PackageName,"
        strSQL = strSQL & "InItemDesc,"
        strSQL = strSQL & "InItemLength,"
        strSQL = strSQL & "InItemWidth,"
        strSQL = strSQL & "InItemHeight,"
        strSQL = strSQL & "InItemWeight,"
        strSQL = strSQL & "InItemVolumn,"
        strSQL = strSQL & "InItemNetWt,"
        strSQL = strSQL & "InItemTolWt,"
        strSQL = strSQL & "InItemTolVol,"
        strSQL = strSQL & "InItemNote,"
        strSQL = strSQL & "InItemStatus,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ProductionDate,"
        strSQL = strSQL & "ExpiryDate,"
        strSQL = strSQL & "InItemLocation,"
        strSQL = strSQL & "LocationNote,"
        strSQL = strSQL & "HBillCode,"
        strSQL = strSQL & "InVenderNo,"
        strSQL = strSQL & "InPrePackageQty,"
        strSQL = strSQL & "ItemLock,"
        strSQL = strSQL & "OutPreItemQty,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "InItemPCSPerPallet,"
        strSQL = strSQL & "InItemFreezePCS,"
        strSQL = strSQL & "InItemFreezePkgPCS,"
        strSQL = strSQL & "InItemQtyCus1,"
        strSQL = strSQL & "InItemQtyCus2,"
        strSQL = strSQL & "InItemQtyCus3,"
        strSQL = strSQL & "CustomType,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "InItemOutDateQty,"
        strSQL = strSQL & "FeeBeginDate,"
        strSQL = strSQL & "InItemQtyVirtual1,"
        strSQL = strSQL & "InItemQtyVirtual2,"
        strSQL = strSQL & "InItemCargoModel,"
        strSQL = strSQL & "InPackageID,"
        strSQL = strSQL & "InItemAllocateQty,"
        strSQL = strSQL & "InItemMatch1No,"
        strSQL = strSQL & "InItemMatch2No,"
        strSQL = strSQL & "InItemMatch3No,"
        strSQL = strSQL & "InItemMatch4No,"
        strSQL = strSQL & "InItemMatch5No,"
        strSQL = strSQL & "InItemMatch6No,"
        strSQL = strSQL & "InItemMatch7No,"
        strSQL = strSQL & "FeeCutDate,"
        strSQL = strSQL & "InItemBarCodeQty,"
        strSQL = strSQL & "InItemOut1ID,"
        strSQL = strSQL & "InItemOut2ID,"
        strSQL = strSQL & "InItemOut3ID,"
        strSQL = strSQL & "InItemMatch1Type,"
        ' The column list and the value list below must keep the same order and length. A column
        ' added to one list and not the other breaks the insert, and two swapped entries silently
        ' store values in the wrong columns.
        strSQL = strSQL & "InItemMatch2Type"
        strSQL = strSQL & ") Values("
        ' Values follow the column order above one for one, with the same quoting and formatting
        ' rules as GetUpdateSQL.
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOutPreItemID & ","
        strSQL = strSQL & lFromInItemID & ","
        strSQL = strSQL & lStkFeeMakeID & ","
        strSQL = strSQL & lInItemType & ","
        strSQL = strSQL & cInItemQty & ","
        strSQL = strSQL & cInPackageQty & ","
        strSQL = strSQL & cInQtyPerPackage & ","
        strSQL = strSQL & cInItemOutQty & ","
        strSQL = strSQL & cInItemOutPkgQty & ","
        strSQL = strSQL & cInItemPri & ","
        strSQL = strSQL & cInItemAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        strSQL = strSQL & cInItemLength & ","
        strSQL = strSQL & cInItemWidth & ","
        strSQL = strSQL & cInItemHeight & ","
        strSQL = strSQL & cInItemWeight & ","
        strSQL = strSQL & cInItemVolumn & ","
        strSQL = strSQL & cInItemNetWt & ","
        strSQL = strSQL & cInItemTolWt & ","
        strSQL = strSQL & cInItemTolVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        strSQL = strSQL & lInItemStatus & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"
        strSQL = strSQL & cInPrePackageQty & ","
        strSQL = strSQL & lItemLock & ","
        strSQL = strSQL & cOutPreItemQty & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & cInItemPCSPerPallet & ","
        strSQL = strSQL & cInItemFreezePCS & ","
        strSQL = strSQL & cInItemFreezePkgPCS & ","
        strSQL = strSQL & cInItemQtyCus1 & ","
        strSQL = strSQL & cInItemQtyCus2 & ","
        strSQL = strSQL & cInItemQtyCus3 & ","
        strSQL = strSQL & lCustomType & ","
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & lInItemOutDateQty & ","
        strSQL = strSQL & "'" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cInItemQtyVirtual1 & ","
        strSQL = strSQL & cInItemQtyVirtual2 & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"
        strSQL = strSQL & lInPackageID & ","
        strSQL = strSQL & cInItemAllocateQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        strSQL = strSQL & "'" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cInItemBarCodeQty & ","
        strSQL = strSQL & lInItemOut1ID & ","
        strSQL = strSQL & lInItemOut2ID & ","
        strSQL = strSQL & lInItemOut3ID & ","
        strSQL = strSQL & lInItemMatch1Type & ","
        ' As in the column list, the last value has no trailing comma before the closing
        ' parenthesis.
        strSQL = strSQL & lInItemMatch2Type & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its empty default and puts the object into def_New, so the next
    ''' SaveToDB inserts. IDs go to -1, which LoadFromDB and Delete read as no key, while counts,
    ''' types, flags and measurements go to 0. It leaves strErrorMsg and the database service as
    ''' they were.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)
        ''------这里不能有自定义变量
        lObjStatus = SysObjStatusConstants.def_New
        lInItemID = -1
        lInMainID = -1
        lOrderBillID = -1
        lHBillID = -1
        lOutPreItemID = -1
        lFromInItemID = -1
        lStkFeeMakeID = -1
        lInItemType = 0
        cInItemQty = 0
        cInPackageQty = 0
        cInQtyPerPackage = 0
        cInItemOutQty = 0
        cInItemOutPkgQty = 0
        cInItemPri = 0
        cInItemAmount = 0
        strInItemCargoNo = ""
        strInItemCargoName = ""
        strInItemStyleNo = ""
        strInItemCodeNo = ""
        strInItemColor = ""
        strInItemCode = ""
        strInItemHSCode = ""
        strPackageName = ""
        strInItemDesc = ""
        cInItemLength = 0
        cInItemWidth = 0
        cInItemHeight = 0
        cInItemWeight = 0
        cInItemVolumn = 0
        cInItemNetWt = 0
        cInItemTolWt = 0
        cInItemTolVol = 0
        strInItemNote = ""
        lInItemStatus = 0
        ' Every date field gets the same fixed default, which GetInsertSQL and GetUpdateSQL write
        ' as it is when no real date was set.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtProductionDate = CDate("1900-01-01")
        dtExpiryDate = CDate("1900-01-01")
        strInItemLocation = ""
        strLocationNote = ""
        strHBillCode = ""
        strInVenderNo = ""
        cInPrePackageQty = 0
        lItemLock = 0
        cOutPreItemQty = 0
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        cInItemPCSPerPallet = 0
        cInItemFreezePCS = 0
        cInItemFreezePkgPCS = 0
        cInItemQtyCus1 = 0
        cInItemQtyCus2 = 0
        cInItemQtyCus3 = 0
        lCustomType = 0
        lConfirmFlag = 0
        dtConfirmDate = CDate("1900-01-01")
        strConfirmPersonNo = ""
        lInItemOutDateQty = 0
        dtFeeBeginDate = CDate("1900-01-01")
        cInItemQtyVirtual1 = 0
        cInItemQtyVirtual2 = 0
        strInItemCargoModel = ""
        ' InPackageID and, further down, the three Out IDs go to -1 like the other IDs, while
        ' lItemLock above stays at 0.
        lInPackageID = -1
        cInItemAllocateQty = 0
        strInItemMatch1No = ""
        strInItemMatch2No = ""
        strInItemMatch3No = ""
        strInItemMatch4No = ""
        strInItemMatch5No = ""
        strInItemMatch6No = ""
        strInItemMatch7No = ""

        dtFeeCutDate = CDate("1900-01-01")
        cInItemBarCodeQty = 0
        lInItemOut1ID = -1
        lInItemOut2ID = -1
        lInItemOut3ID = -1
        lInItemMatch1Type = 0
        lInItemMatch2Type = 0
    End Sub
    '对象私有事件
    Private Sub SetDefaultNew()
        '设置缺省值
        ClearData()
    End Sub
    ''' <summary>
    ''' Only def_Active moves, to def_Changed. def_New stays so an unsaved object is still inserted,
    ''' def_Changed stays for repeated edits, and def_Invalid stays so SaveToDB keeps refusing it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.def_New
                '保持状态不变
            Case SysObjStatusConstants.def_Changed
                '保持状态不变，累加对象时不每次都加状态
            Case SysObjStatusConstants.def_Active
                ' Example: LoadFromDB leaves def_Active; setting InItemQty from 10 to 12 passes
                ' through here to def_Changed; SaveToDB then runs GetUpdateSQL and returns the
                ' object to def_Active.
                lObjStatus = SysObjStatusConstants.def_Changed 'A状态变为更新状态
            Case SysObjStatusConstants.def_Invalid
                '保持状态不变
        End Select
    End Sub

End Class
