Imports CalvoBex.SysConst

''' <summary>
''' Row object for the table WMSInItemInit. Every tracked setter sends a saved object to
''' SB_NEEDUPDATE through ChangeObjStatus, and SaveToDB chooses INSERT or UPDATE from that status.
''' Code that writes the private fields directly, as CopyFromInItem and the loaders do, skips change
''' tracking. SetService must succeed before any database method is called, because every one of
''' them goes through G_objService.
''' </summary>
Public Class WMSInItemInit
    Inherits CalvoBex.SysBaseCargo
    '本类是业务类，对应于系统中的某一业务过程，用于操作同名的数据库表格‘
    '本类的创建日期为：1900-01-01 
    '本类在系统中的唯一标示为：WMSInItemInit 
    '本类对应的数据库表格名称为：WMSInItemInit 

    '对象状态 
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.SB_NEW
    '错误信息 
    Private strErrorMsg As String = ""

    '入库序号  对应字段 InItemID
    Private lInItemID As Integer
    '入库主单号  对应字段 InMainID
    Private lInMainID As Integer
    '进仓主单号  对应字段 OrderBillID
    Private lOrderBillID As Integer
    '其他入仓单号  对应字段 HBillID
    Private lHBillID As Integer
    '出库预配序号  对应字段 OutPreItemID
    Private lOutPreItemID As Integer
    ''' <summary>
    ''' This field has no description in the field list. CopyFromInItem sets it to the InItemID of
    ''' the WMSInItem line it copied, ClearData resets it to -1, and it is read, inserted and
    ''' updated like the other columns.
    ''' </summary>
    Private lFromInItemID As Integer
    '计费制造序号  对应字段 StkFeeMakeID
    Private lStkFeeMakeID As Integer
    '入库类型  对应字段 InItemType
    Private lInItemType As Integer
    '入库数量  对应字段 InItemQty
    Private cInItemQty As Decimal
    '入库件数  对应字段 InPackageQty
    Private cInPackageQty As Decimal
    '包装中数量  对应字段 InQtyPerPackage
    Private cInQtyPerPackage As Decimal
    '已出数量  对应字段 InItemOutQty
    Private cInItemOutQty As Decimal
    '已出件数  对应字段 InItemOutPkgQty
    Private cInItemOutPkgQty As Decimal
    '单价  对应字段 InItemPri
    Private cInItemPri As Decimal
    '金额  对应字段 InItemAmount
    Private cInItemAmount As Decimal
    '货号  对应字段 InItemCargoNo
    Private strInItemCargoNo As String
    '品名  对应字段 InItemCargoName
    Private strInItemCargoName As String
    '款号  对应字段 InItemStyleNo
    Private strInItemStyleNo As String
    '订单号  对应字段 InItemCodeNo
    Private strInItemCodeNo As String
    '颜色  对应字段 InItemColor
    Private strInItemColor As String
    '客户代码  对应字段 InItemCode
    Private strInItemCode As String
    '海关代码  对应字段 InItemHSCode
    Private strInItemHSCode As String
    '包装名称  对应字段 PackageName
    Private strPackageName As String
    '品名描述  对应字段 InItemDesc
    Private strInItemDesc As String
    '货物长度  对应字段 InItemLength
    Private cInItemLength As Decimal
    '货物宽度  对应字段 InItemWidth
    Private cInItemWidth As Decimal
    '货物高度  对应字段 InItemHeight
    Private cInItemHeight As Decimal
    '货物重量  对应字段 InItemWeight
    Private cInItemWeight As Decimal
    '货物体积  对应字段 InItemVolumn
    Private cInItemVolumn As Decimal
    '原始净重  对应字段 InItemNetWt
    Private cInItemNetWt As Decimal
    '原始毛重  对应字段 InItemTolWt
    Private cInItemTolWt As Decimal
    '原始体积  对应字段 InItemTolVol
    Private cInItemTolVol As Decimal
    '规格说明  对应字段 InItemNote
    Private strInItemNote As String
    '单据状态  对应字段 InItemStatus
    Private lInItemStatus As Integer
    '制单日期  对应字段 MakingDate
    Private dtMakingDate As Date
    '制单人员  对应字段 MakingPersonNo
    Private strMakingPersonNo As String
    '生产日期  对应字段 ProductionDate
    Private dtProductionDate As Date
    '到期日期  对应字段 ExpiryDate
    Private dtExpiryDate As Date
    '货位代码  对应字段 InItemLocation
    Private strInItemLocation As String
    '货位描述  对应字段 LocationNote
    Private strLocationNote As String
    '单证编码  对应字段 HBillCode
    Private strHBillCode As String
    '供应商  对应字段 InVenderNo
    Private strInVenderNo As String
    '预入件数  对应字段 InPrePackageQty
    Private cInPrePackageQty As Decimal
    '货品锁定  对应字段 ItemLock
    Private lItemLock As Integer
    '实际预出数量  对应字段 OutPreItemQty
    Private cOutPreItemQty As Decimal
    '入库过账日期  对应字段 OverDate
    Private dtOverDate As Date
    '入库过帐人员编号  对应字段 OverPersonNo
    Private strOverPersonNo As String
    '件(托)板(竖码)数  对应字段 InItemPCSPerPallet
    Private cInItemPCSPerPallet As Decimal
    '冻结PCS  对应字段 InItemFreezePCS
    Private cInItemFreezePCS As Decimal
    '冻结件数  对应字段 InItemFreezePkgPCS
    Private cInItemFreezePkgPCS As Decimal
    '入库数量1  对应字段 InItemQtyCus1
    Private cInItemQtyCus1 As Decimal
    '入库数量2  对应字段 InItemQtyCus2
    Private cInItemQtyCus2 As Decimal
    '入库数量3  对应字段 InItemQtyCus3
    Private cInItemQtyCus3 As Decimal
    '报关类型  对应字段 CustomType
    Private lCustomType As Integer
    '确认标志  对应字段 ConfirmFlag
    Private lConfirmFlag As Integer
    '确认日期  对应字段 ConfirmDate
    Private dtConfirmDate As Date
    '确认人员编码  对应字段 ConfirmPersonNo
    Private strConfirmPersonNo As String
    '入库超期日值  对应字段 InItemOutDateQty
    Private lInItemOutDateQty As Integer
    '计费开始日期  对应字段 FeeBeginDate
    Private dtFeeBeginDate As Date
    '入库数量虚拟1  对应字段 InItemQtyVirtual1
    Private cInItemQtyVirtual1 As Decimal
    '入库数量虚拟2  对应字段 InItemQtyVirtual2
    Private cInItemQtyVirtual2 As Decimal
    '型号  对应字段 InItemCargoModel
    Private strInItemCargoModel As String
    '创建单据包装序号  对应字段 InPackageID
    Private lInPackageID As Integer
    '已经分货数量  对应字段 InItemAllocateQty
    Private cInItemAllocateQty As Decimal
    '网购商品识别码  对应字段 InItemMatch1No
    Private strInItemMatch1No As String
    '网购快递单号  对应字段 InItemMatch2No
    Private strInItemMatch2No As String
    '网购订单号  对应字段 InItemMatch3No
    Private strInItemMatch3No As String
    '保留字段4  对应字段 InItemMatch4No
    Private strInItemMatch4No As String
    '保留字段5  对应字段 InItemMatch5No
    Private strInItemMatch5No As String
    '保留字段6  对应字段 InItemMatch6No
    Private strInItemMatch6No As String
    '保留字段7  对应字段 InItemMatch7No
    Private strInItemMatch7No As String
    '已解费日期 不必更新到记录 而是作为已解费标志  对应字段 FeeCutDate
    Private dtFeeCutDate As Date
    '入库数量扩展2  对应字段 InItemBarCodeQty
    Private cInItemBarCodeQty As Decimal
    '入库后出库1  对应字段 InItemOut1ID
    Private lInItemOut1ID As Integer
    '入库后出库2  对应字段 InItemOut2ID
    Private lInItemOut2ID As Integer
    '入库后出库3  对应字段 InItemOut3ID
    Private lInItemOut3ID As Integer
    '进仓检验是否完成  对应字段 InItemMatch1Type
    Private lInItemMatch1Type As Integer
    '进仓等待上架  对应字段 InItemMatch2Type
    Private lInItemMatch2Type As Integer
    '对象初始化 新建 
    Public Sub New()
        ' ClearData runs here, so a new object starts in SB_NEW with key fields at -1, numbers at
        ' 0, strings empty and dates at 1900-01-01. No service is attached yet, so database calls
        ' need SetService first.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is attached only when it reports a live connection. On False, G_objService keeps
    ''' whatever it held before, which may be an older service or none, so callers should check the
    ''' return value before loading or saving.
    ''' </summary>
    Public Overloads Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        '对象初始化 新建 
        If objSvc.DB_IsConnect Then
            '操作对象的构造器中必须有此语句，而且要有G_objService 
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '对象的状态

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status here skips ChangeObjStatus. A caller can force SB_SAVED so that
            ' SaveToDB sends nothing, or SB_NEW so that SaveToDB inserts a new row even though
            ' InItemID is already set.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '出现最后一次方法执行错误时的错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' This holds the failure text. Neither ClearData nor a successful call resets it, and
            ' the error handlers append ErrorToString() to whatever is already there, so on a
            ' long-lived object it can carry text from earlier failures.
            Return strErrorMsg
        End Get
    End Property

    '属性方法
    '入库序号
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal Value As Integer)
            ' Setting the key does not call ChangeObjStatus, so changing InItemID alone never
            ' makes SaveToDB write anything. On an SB_NEEDUPDATE object it changes which row the
            ' UPDATE targets, because GetUpdateSQL builds its WHERE clause from this field.
            lInItemID = Value
        End Set
    End Property

    '入库主单号
    Public Property InMainID() As Integer
        Get
            Return lInMainID
        End Get
        Set(ByVal Value As Integer)
            ' Every tracked property below follows the same pattern. A write that leaves the value
            ' unchanged does not mark the object dirty, so putting loaded values back into the
            ' setters costs no UPDATE.
            If lInMainID <> Value Then
                lInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '进仓主单号
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '其他入仓单号
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出库预配序号
    Public Property OutPreItemID() As Integer
        Get
            Return lOutPreItemID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreItemID <> Value Then
                lOutPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' This is tracked like the other properties. CopyFromInItem fills the field without going
    ''' through this setter.
    ''' </summary>
    Public Property FromInItemID() As Integer
        Get
            Return lFromInItemID
        End Get
        Set(ByVal Value As Integer)
            If lFromInItemID <> Value Then
                lFromInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '计费制造序号
    Public Property StkFeeMakeID() As Integer
        Get
            Return lStkFeeMakeID
        End Get
        Set(ByVal Value As Integer)
            If lStkFeeMakeID <> Value Then
                lStkFeeMakeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库类型
    Public Property InItemType() As Integer
        Get
            Return lInItemType
        End Get
        Set(ByVal Value As Integer)
            If lInItemType <> Value Then
                lInItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库数量
    Public Property InItemQty() As Decimal
        Get
            Return cInItemQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQty <> Value Then
                cInItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库件数
    Public Property InPackageQty() As Decimal
        Get
            Return cInPackageQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPackageQty <> Value Then
                cInPackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '包装中数量
    Public Property InQtyPerPackage() As Decimal
        Get
            Return cInQtyPerPackage
        End Get
        Set(ByVal Value As Decimal)
            If cInQtyPerPackage <> Value Then
                cInQtyPerPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '已出数量
    Public Property InItemOutQty() As Decimal
        Get
            Return cInItemOutQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemOutQty <> Value Then
                cInItemOutQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '已出件数
    Public Property InItemOutPkgQty() As Decimal
        Get
            Return cInItemOutPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemOutPkgQty <> Value Then
                cInItemOutPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '单价
    Public Property InItemPri() As Decimal
        Get
            Return cInItemPri
        End Get
        Set(ByVal Value As Decimal)
            If cInItemPri <> Value Then
                cInItemPri = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '金额
    Public Property InItemAmount() As Decimal
        Get
            Return cInItemAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInItemAmount <> Value Then
                cInItemAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货号
    Public Property InItemCargoNo() As String
        Get
            Return strInItemCargoNo
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing and "" as equal. Assigning Nothing over an empty field
            ' therefore counts as no change, and the field keeps "".
            If strInItemCargoNo <> Value Then
                strInItemCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '品名
    Public Property InItemCargoName() As String
        Get
            Return strInItemCargoName
        End Get
        Set(ByVal Value As String)
            If strInItemCargoName <> Value Then
                strInItemCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '款号
    Public Property InItemStyleNo() As String
        Get
            Return strInItemStyleNo
        End Get
        Set(ByVal Value As String)
            If strInItemStyleNo <> Value Then
                strInItemStyleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '订单号
    Public Property InItemCodeNo() As String
        Get
            Return strInItemCodeNo
        End Get
        Set(ByVal Value As String)
            If strInItemCodeNo <> Value Then
                strInItemCodeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '颜色
    Public Property InItemColor() As String
        Get
            Return strInItemColor
        End Get
        Set(ByVal Value As String)
            If strInItemColor <> Value Then
                strInItemColor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '客户代码
    Public Property InItemCode() As String
        Get
            Return strInItemCode
        End Get
        Set(ByVal Value As String)
            If strInItemCode <> Value Then
                strInItemCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '海关代码
    Public Property InItemHSCode() As String
        Get
            Return strInItemHSCode
        End Get
        Set(ByVal Value As String)
            If strInItemHSCode <> Value Then
                strInItemHSCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '包装名称
    Public Property PackageName() As String
        Get
            Return strPackageName
        End Get
        Set(ByVal Value As String)
            If strPackageName <> Value Then
                strPackageName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '品名描述
    Public Property InItemDesc() As String
        Get
            Return strInItemDesc
        End Get
        Set(ByVal Value As String)
            If strInItemDesc <> Value Then
                strInItemDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物长度
    Public Property InItemLength() As Decimal
        Get
            Return cInItemLength
        End Get
        Set(ByVal Value As Decimal)
            If cInItemLength <> Value Then
                cInItemLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物宽度
    Public Property InItemWidth() As Decimal
        Get
            Return cInItemWidth
        End Get
        Set(ByVal Value As Decimal)
            If cInItemWidth <> Value Then
                cInItemWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物高度
    Public Property InItemHeight() As Decimal
        Get
            Return cInItemHeight
        End Get
        Set(ByVal Value As Decimal)
            If cInItemHeight <> Value Then
                cInItemHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物重量
    Public Property InItemWeight() As Decimal
        Get
            Return cInItemWeight
        End Get
        Set(ByVal Value As Decimal)
            If cInItemWeight <> Value Then
                cInItemWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物体积
    Public Property InItemVolumn() As Decimal
        Get
            Return cInItemVolumn
        End Get
        Set(ByVal Value As Decimal)
            If cInItemVolumn <> Value Then
                cInItemVolumn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '原始净重
    Public Property InItemNetWt() As Decimal
        Get
            Return cInItemNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cInItemNetWt <> Value Then
                cInItemNetWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '原始毛重
    Public Property InItemTolWt() As Decimal
        Get
            Return cInItemTolWt
        End Get
        Set(ByVal Value As Decimal)
            If cInItemTolWt <> Value Then
                cInItemTolWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '原始体积
    Public Property InItemTolVol() As Decimal
        Get
            Return cInItemTolVol
        End Get
        Set(ByVal Value As Decimal)
            If cInItemTolVol <> Value Then
                cInItemTolVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '规格说明
    Public Property InItemNote() As String
        Get
            Return strInItemNote
        End Get
        Set(ByVal Value As String)
            If strInItemNote <> Value Then
                strInItemNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '单据状态
    Public Property InItemStatus() As Integer
        Get
            Return lInItemStatus
        End Get
        Set(ByVal Value As Integer)
            If lInItemStatus <> Value Then
                lInItemStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单日期
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare to the tick, so a value that differs only below a second still marks
            ' the object dirty. The SQL text written later drops fractions of a second.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单人员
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

    '生产日期
    Public Property ProductionDate() As Date
        Get
            Return dtProductionDate
        End Get
        Set(ByVal Value As Date)
            If dtProductionDate <> Value Then
                dtProductionDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '到期日期
    Public Property ExpiryDate() As Date
        Get
            Return dtExpiryDate
        End Get
        Set(ByVal Value As Date)
            If dtExpiryDate <> Value Then
                dtExpiryDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货位代码
    Public Property InItemLocation() As String
        Get
            Return strInItemLocation
        End Get
        Set(ByVal Value As String)
            If strInItemLocation <> Value Then
                strInItemLocation = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货位描述
    Public Property LocationNote() As String
        Get
            Return strLocationNote
        End Get
        Set(ByVal Value As String)
            If strLocationNote <> Value Then
                strLocationNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '单证编码
    Public Property HBillCode() As String
        Get
            Return strHBillCode
        End Get
        Set(ByVal Value As String)
            If strHBillCode <> Value Then
                strHBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '供应商
    Public Property InVenderNo() As String
        Get
            Return strInVenderNo
        End Get
        Set(ByVal Value As String)
            If strInVenderNo <> Value Then
                strInVenderNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '预入件数
    Public Property InPrePackageQty() As Decimal
        Get
            Return cInPrePackageQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPrePackageQty <> Value Then
                cInPrePackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货品锁定
    Public Property ItemLock() As Integer
        Get
            Return lItemLock
        End Get
        Set(ByVal Value As Integer)
            If lItemLock <> Value Then
                lItemLock = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '实际预出数量
    Public Property OutPreItemQty() As Decimal
        Get
            Return cOutPreItemQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreItemQty <> Value Then
                cOutPreItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库过账日期
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库过帐人员编号
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '件(托)板(竖码)数
    Public Property InItemPCSPerPallet() As Decimal
        Get
            Return cInItemPCSPerPallet
        End Get
        Set(ByVal Value As Decimal)
            If cInItemPCSPerPallet <> Value Then
                cInItemPCSPerPallet = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '冻结PCS
    Public Property InItemFreezePCS() As Decimal
        Get
            Return cInItemFreezePCS
        End Get
        Set(ByVal Value As Decimal)
            If cInItemFreezePCS <> Value Then
                cInItemFreezePCS = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '冻结件数
    Public Property InItemFreezePkgPCS() As Decimal
        Get
            Return cInItemFreezePkgPCS
        End Get
        Set(ByVal Value As Decimal)
            If cInItemFreezePkgPCS <> Value Then
                cInItemFreezePkgPCS = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库数量1
    Public Property InItemQtyCus1() As Decimal
        Get
            Return cInItemQtyCus1
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQtyCus1 <> Value Then
                cInItemQtyCus1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库数量2
    Public Property InItemQtyCus2() As Decimal
        Get
            Return cInItemQtyCus2
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQtyCus2 <> Value Then
                cInItemQtyCus2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库数量3
    Public Property InItemQtyCus3() As Decimal
        Get
            Return cInItemQtyCus3
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQtyCus3 <> Value Then
                cInItemQtyCus3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '报关类型
    Public Property CustomType() As Integer
        Get
            Return lCustomType
        End Get
        Set(ByVal Value As Integer)
            If lCustomType <> Value Then
                lCustomType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '确认标志
    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '确认日期
    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '确认人员编码
    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库超期日值
    Public Property InItemOutDateQty() As Integer
        Get
            Return lInItemOutDateQty
        End Get
        Set(ByVal Value As Integer)
            If lInItemOutDateQty <> Value Then
                lInItemOutDateQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计费开始日期
    Public Property FeeBeginDate() As Date
        Get
            Return dtFeeBeginDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeBeginDate <> Value Then
                dtFeeBeginDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库数量虚拟1
    Public Property InItemQtyVirtual1() As Decimal
        Get
            Return cInItemQtyVirtual1
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQtyVirtual1 <> Value Then
                cInItemQtyVirtual1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库数量虚拟2
    Public Property InItemQtyVirtual2() As Decimal
        Get
            Return cInItemQtyVirtual2
        End Get
        Set(ByVal Value As Decimal)
            If cInItemQtyVirtual2 <> Value Then
                cInItemQtyVirtual2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '型号
    Public Property InItemCargoModel() As String
        Get
            Return strInItemCargoModel
        End Get
        Set(ByVal Value As String)
            If strInItemCargoModel <> Value Then
                strInItemCargoModel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '创建单据包装序号
    Public Property InPackageID() As Integer
        Get
            Return lInPackageID
        End Get
        Set(ByVal Value As Integer)
            If lInPackageID <> Value Then
                lInPackageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '已经分货数量
    Public Property InItemAllocateQty() As Decimal
        Get
            Return cInItemAllocateQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemAllocateQty <> Value Then
                cInItemAllocateQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '网购商品识别码
    Public Property InItemMatch1No() As String
        Get
            Return strInItemMatch1No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch1No <> Value Then
                strInItemMatch1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '网购快递单号
    Public Property InItemMatch2No() As String
        Get
            Return strInItemMatch2No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch2No <> Value Then
                strInItemMatch2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '网购订单号
    Public Property InItemMatch3No() As String
        Get
            Return strInItemMatch3No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch3No <> Value Then
                strInItemMatch3No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '已解费日期 不必更新到记录 而是作为已解费标志
    Public Property FeeCutDate() As Date
        Get
            Return dtFeeCutDate
        End Get
        Set(ByVal Value As Date)
            ' FeeCutDate is tracked here and is written by both GetUpdateSQL and GetInsertSQL like
            ' any other column, despite its description.
            If dtFeeCutDate <> Value Then
                dtFeeCutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库数量扩展2
    Public Property InItemBarCodeQty() As Decimal
        Get
            Return cInItemBarCodeQty
        End Get
        Set(ByVal Value As Decimal)
            If cInItemBarCodeQty <> Value Then
                cInItemBarCodeQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库后出库1
    Public Property InItemOut1ID() As Integer
        Get
            Return lInItemOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lInItemOut1ID <> Value Then
                lInItemOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库后出库2
    Public Property InItemOut2ID() As Integer
        Get
            Return lInItemOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lInItemOut2ID <> Value Then
                lInItemOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库后出库3
    Public Property InItemOut3ID() As Integer
        Get
            Return lInItemOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lInItemOut3ID <> Value Then
                lInItemOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '进仓检验是否完成
    Public Property InItemMatch1Type() As Integer
        Get
            Return lInItemMatch1Type
        End Get
        Set(ByVal Value As Integer)
            If lInItemMatch1Type <> Value Then
                lInItemMatch1Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '进仓等待上架
    Public Property InItemMatch2Type() As Integer
        Get
            Return lInItemMatch2Type
        End Get
        Set(ByVal Value As Integer)
            If lInItemMatch2Type <> Value Then
                lInItemMatch2Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '保留字段4
    Public Property InItemMatch4No() As String
        Get
            Return strInItemMatch4No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch4No <> Value Then
                strInItemMatch4No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '保留字段5
    Public Property InItemMatch5No() As String
        Get
            Return strInItemMatch5No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch5No <> Value Then
                strInItemMatch5No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '保留字段6
    Public Property InItemMatch6No() As String
        Get
            Return strInItemMatch6No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch6No <> Value Then
                strInItemMatch6No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '保留字段7
    Public Property InItemMatch7No() As String
        Get
            Return strInItemMatch7No
        End Get
        Set(ByVal Value As String)
            If strInItemMatch7No <> Value Then
                strInItemMatch7No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '根据给定的kay从数据库装载一个对象的信息
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The handler also catches a missing G_objService. Calling this before SetService returns
        ' False instead of throwing, and it clears the object on the way out.
        On Error GoTo errHandle
        ' A negative key, including the default -1, means "reload the current row". For example,
        ' after ClearData lInItemID is -1, so LoadFromDB() with no argument returns False at the
        ' next check. It does so without touching the fields or strErrorMsg.
        If lKey < 0 Then
            lKey = lInItemID
        End If
        If lKey < 0 Then
            Return False
        End If
        Dim bRet As Boolean = False
        '下面调用对象装载过程„„„ 
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both when no row matches and when reading a field
            ' fails. Either way the object is cleared at errHandle, so partly filled fields never
            ' remain.
            If LoadDataFromDB(lKey) = False Then
                GoTo errHandle
            End If
            ' LoadDataFromDB has already read InItemID from the row. This line keeps the key equal
            ' to the one that was asked for.
            lInItemID = lKey
            bRet = True
        Else
            ' This replaces any earlier message. errHandle then appends ErrorToString() to it.
            strErrorMsg = "没有数据库联结!"
            GoTo errHandle
        End If
        ' Only a successful load reaches this line. Marking SB_SAVED makes later setter changes
        ' become an UPDATE of this row rather than a second INSERT.
        lObjStatus = SysObjStatusConstants.SB_SAVED
        Return bRet
errHandle:
        ' A failed load wipes every field and resets the status to SB_NEW, so unsaved edits on
        ' this object are lost. A SaveToDB after that would insert a row of cleared defaults
        ' rather than update anything.
        Me.ClearData(False)
        ' The text is appended to what strErrorMsg already holds, so repeated failures on one
        ' object add up in the same string.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills this object from the WMSInItem row with key lMyInItemID. Values go straight into the
    ''' private fields, so ObjStatus does not change. On a new object the next SaveToDB inserts the
    ''' copy. On an object already SB_SAVED, the copied values are not written until a setter marks
    ''' it dirty. InItemID itself is not copied, so this object keeps its own key, and the source
    ''' key lands in FromInItemID. StkFeeMakeID, InItemQtyVirtual1 and InItemQtyVirtual2 are not
    ''' copied and keep their current values. This method has no On Error, so an exception raised
    ''' here reaches the caller.
    ''' </summary>
    Public Function CopyFromInItem(ByVal lMyInItemID As Integer) As Boolean
        Dim objFrom As New WMSInItem
        objFrom.SetService(G_objService)

        If objFrom.LoadFromDB(lMyInItemID) = True Then
            lInMainID = objFrom.InMainID
            lOrderBillID = objFrom.OrderBillID
            lHBillID = objFrom.HBillID
            lOutPreItemID = objFrom.OutPreItemID
            ' The source key is recorded here rather than in InItemID, so the copy stays tied to
            ' the row it came from while getting its own key on insert.
            lFromInItemID = objFrom.InItemID
            lInItemType = objFrom.InItemType
            cInItemQty = objFrom.InItemQty
            cInPackageQty = objFrom.InPackageQty
            cInQtyPerPackage = objFrom.InQtyPerPackage
            cInItemOutQty = objFrom.InItemOutQty
            cInItemOutPkgQty = objFrom.InItemOutPkgQty
            cInItemPri = objFrom.InItemPri
            cInItemAmount = objFrom.InItemAmount
            strInItemCargoNo = objFrom.InItemCargoNo
            strInItemCargoName = objFrom.InItemCargoName
            strInItemStyleNo = objFrom.InItemStyleNo
            strInItemCodeNo = objFrom.InItemCodeNo
            strInItemColor = objFrom.InItemColor
            strInItemCode = objFrom.InItemCode
            strInItemHSCode = objFrom.InItemHSCode
            strPackageName = objFrom.PackageName
            strInItemDesc = objFrom.InItemDesc
            cInItemLength = objFrom.InItemLength
            cInItemWidth = objFrom.InItemWidth
            cInItemHeight = objFrom.InItemHeight
            cInItemWeight = objFrom.InItemWeight
            cInItemVolumn = objFrom.InItemVolumn
            cInItemNetWt = objFrom.InItemNetWt
            cInItemTolWt = objFrom.InItemTolWt
            cInItemTolVol = objFrom.InItemTolVol
            strInItemNote = objFrom.InItemNote
            lInItemStatus = objFrom.InItemStatus
            dtMakingDate = objFrom.MakingDate
            strMakingPersonNo = objFrom.MakingPersonNo
            dtProductionDate = objFrom.ProductionDate
            dtExpiryDate = objFrom.ExpiryDate
            strInItemLocation = objFrom.InItemLocation
            strLocationNote = objFrom.LocationNote
            strHBillCode = objFrom.HBillCode
            strInVenderNo = objFrom.InVenderNo
            cInPrePackageQty = objFrom.InPrePackageQty
            lItemLock = objFrom.ItemLock
            cOutPreItemQty = objFrom.OutPreItemQty
            dtOverDate = objFrom.OverDate
            strOverPersonNo = objFrom.OverPersonNo
            cInItemPCSPerPallet = objFrom.InItemPCSPerPallet
            cInItemFreezePCS = objFrom.InItemFreezePCS
            cInItemFreezePkgPCS = objFrom.InItemFreezePkgPCS
            cInItemQtyCus1 = objFrom.InItemQtyCus1
            cInItemQtyCus2 = objFrom.InItemQtyCus2
            cInItemQtyCus3 = objFrom.InItemQtyCus3
            lCustomType = objFrom.CustomType
            lConfirmFlag = objFrom.ConfirmFlag
            dtConfirmDate = objFrom.ConfirmDate
            strConfirmPersonNo = objFrom.ConfirmPersonNo
            lInItemOutDateQty = objFrom.InItemOutDateQty
            dtFeeBeginDate = objFrom.FeeBeginDate
            strInItemCargoModel = objFrom.InItemCargoModel
            lInPackageID = objFrom.InPackageID
            cInItemAllocateQty = objFrom.InItemAllocateQty
            strInItemMatch1No = objFrom.InItemMatch1No
            strInItemMatch2No = objFrom.InItemMatch2No
            strInItemMatch3No = objFrom.InItemMatch3No
            strInItemMatch4No = objFrom.InItemMatch4No
            strInItemMatch5No = objFrom.InItemMatch5No
            strInItemMatch6No = objFrom.InItemMatch6No
            strInItemMatch7No = objFrom.InItemMatch7No
            dtFeeCutDate = objFrom.FeeCutDate
            cInItemBarCodeQty = objFrom.InItemBarCodeQty
            lInItemOut1ID = objFrom.InItemOut1ID
            lInItemOut2ID = objFrom.InItemOut2ID
            lInItemOut3ID = objFrom.InItemOut3ID
            lInItemMatch1Type = objFrom.InItemMatch1Type
            lInItemMatch2Type = objFrom.InItemMatch2Type
            Return True
        Else
            ' On this path no field of this object has been changed. The message replaces, rather
            ' than appends to, any earlier text.
            strErrorMsg = "装载InItemID错误!"
            Return False
        End If

    End Function

    '保存一个对象的信息到数据库，首先会判断主键以确定进行更新还是新增操作
    Public Function SaveToDB() As Boolean
        ' The handler also covers a missing service, so SaveToDB before SetService returns False.
        ' The work done depends only on lObjStatus, not on whether InItemID is set.
        On Error GoTo errHandle

        Dim lRet As Boolean
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                ' Insert path. GetInsertSQL leaves InItemID out, and the key for this object comes
                ' back from DB_GetInsertID.
                Case SysObjStatusConstants.SB_NEW
                    strSQL = GetInsertSQL()
                    ' lInItemID is overwritten before the check. After a failed insert it holds
                    ' whatever non-positive value came back, and the status stays SB_NEW, so a
                    ' retry inserts again.
                    lInItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInItemID > 0 Then
                        ' From now on, setter changes mark the object SB_NEEDUPDATE, and the next
                        ' save updates the row with the key just returned.
                        lObjStatus = SysObjStatusConstants.SB_SAVED
                        lRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo errHandle
                    End If
                ' The UPDATE writes every column, not only the changed ones. Values another
                ' process wrote to the row since this object was loaded are overwritten.
                Case SysObjStatusConstants.SB_NEEDUPDATE
                    strSQL = GetUpdateSQL()
                    ' On failure the status stays SB_NEEDUPDATE, so calling SaveToDB again resends
                    ' the same full UPDATE.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SB_SAVED
                        lRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo errHandle
                    End If
                ' Nothing has changed since the last load or save. No SQL is sent and the call
                ' still reports success.
                Case SysObjStatusConstants.SB_SAVED

                    lRet = True

                ' SB_READONLY lands here. A read-only object therefore fails to save with an error
                ' instead of returning True.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo errHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errHandle
        End If
        Return lRet

errHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row with key lKey, or the current row when lKey is negative. After a successful
    ''' delete the object is cleared even when lKey named a different row, so deleting another key
    ''' through this object also discards this object's data.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo errHandle

        If lKey < 0 Then lKey = lInItemID
        If lKey < 0 Then
            Dim bRet As Boolean
            bRet = False
            strErrorMsg = "请输入编号!"
            Return bRet
        End If

        Dim lRet As Boolean
        lRet = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete From WMSInItemInit Where InItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Back to SB_NEW. Together with ClearData below, this makes the object ready to be
                ' reused for a fresh insert.
                lObjStatus = SysObjStatusConstants.SB_NEW
                lRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo errHandle

            End If

            lRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errHandle
        End If
        ' Only a successful delete reaches this line. The failure paths jump past it and keep the
        ' fields as they were.
        ClearData(False)
        Return lRet

errHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '根据KEY装载数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' LoadFromDB clears the whole object whenever this returns False, so fields filled before
        ' a failing read are not left behind.
        On Error GoTo ERROR_HANDLE
        '注意字段的类型，按不同的数据类型采用不同的数据读取方式
        Dim myRecordset As ADODB.Recordset
        ' Fields are read by name below, so the column order of the table does not matter. A
        ' renamed or missing column raises an error, and the whole load fails.
        myRecordset = G_objService.DB_ExecSelectSQL("Select * From WMSInItemInit Where InItemID = " & lKey, False)
        ' No message is set when no row matches. The caller's handler only appends ErrorToString()
        ' to whatever text is already present.
        If myRecordset.EOF Then
            '没有找到，失败
            myRecordset.Close()
            Return False
        End If
        ' This is set early so that reaching Exit Function after the last field returns True.
        ' ERROR_HANDLE overrides it with False when any read fails.
        LoadDataFromDB = True

        '字段 入库序号 对应变量 lInItemID
        lInItemID = G_objService.SB_MyVal(myRecordset.Fields("InItemID").Value)

        '字段 入库主单号 对应变量 lInMainID
        lInMainID = G_objService.SB_MyVal(myRecordset.Fields("InMainID").Value)

        '字段 进仓主单号 对应变量 lOrderBillID
        lOrderBillID = G_objService.SB_MyVal(myRecordset.Fields("OrderBillID").Value)

        '字段 其他入仓单号 对应变量 lHBillID
        lHBillID = G_objService.SB_MyVal(myRecordset.Fields("HBillID").Value)

        '字段 出库预配序号 对应变量 lOutPreItemID
        lOutPreItemID = G_objService.SB_MyVal(myRecordset.Fields("OutPreItemID").Value)

        '字段 序号 对应变量 lFromInItemID
        lFromInItemID = G_objService.SB_MyVal(myRecordset.Fields("FromInItemID").Value)

        '字段 计费制造序号 对应变量 lStkFeeMakeID
        lStkFeeMakeID = G_objService.SB_MyVal(myRecordset.Fields("StkFeeMakeID").Value)

        '字段 入库类型 对应变量 lInItemType
        lInItemType = G_objService.SB_MyVal(myRecordset.Fields("InItemType").Value)

        '字段 入库数量 对应变量 cInItemQty
        cInItemQty = G_objService.SB_MyVal(myRecordset.Fields("InItemQty").Value)

        '字段 入库件数 对应变量 cInPackageQty
        cInPackageQty = G_objService.SB_MyVal(myRecordset.Fields("InPackageQty").Value)

        '字段 包装中数量 对应变量 cInQtyPerPackage
        cInQtyPerPackage = G_objService.SB_MyVal(myRecordset.Fields("InQtyPerPackage").Value)

        '字段 已出数量 对应变量 cInItemOutQty
        cInItemOutQty = G_objService.SB_MyVal(myRecordset.Fields("InItemOutQty").Value)

        '字段 已出件数 对应变量 cInItemOutPkgQty
        cInItemOutPkgQty = G_objService.SB_MyVal(myRecordset.Fields("InItemOutPkgQty").Value)

        '字段 单价 对应变量 cInItemPri
        cInItemPri = G_objService.SB_MyVal(myRecordset.Fields("InItemPri").Value)

        '字段 金额 对应变量 cInItemAmount
        cInItemAmount = G_objService.SB_MyVal(myRecordset.Fields("InItemAmount").Value)

        '字段 货号 对应变量 strInItemCargoNo
        strInItemCargoNo = G_objService.SB_MyTrim(myRecordset.Fields("InItemCargoNo").Value)

        '字段 品名 对应变量 strInItemCargoName
        strInItemCargoName = G_objService.SB_MyTrim(myRecordset.Fields("InItemCargoName").Value)

        '字段 款号 对应变量 strInItemStyleNo
        strInItemStyleNo = G_objService.SB_MyTrim(myRecordset.Fields("InItemStyleNo").Value)

        '字段 订单号 对应变量 strInItemCodeNo
        strInItemCodeNo = G_objService.SB_MyTrim(myRecordset.Fields("InItemCodeNo").Value)

        '字段 颜色 对应变量 strInItemColor
        strInItemColor = G_objService.SB_MyTrim(myRecordset.Fields("InItemColor").Value)

        '字段 客户代码 对应变量 strInItemCode
        strInItemCode = G_objService.SB_MyTrim(myRecordset.Fields("InItemCode").Value)

        '字段 海关代码 对应变量 strInItemHSCode
        strInItemHSCode = G_objService.SB_MyTrim(myRecordset.Fields("InItemHSCode").Value)

        '字段 包装名称 对应变量 strPackageName
        strPackageName = G_objService.SB_MyTrim(myRecordset.Fields("PackageName").Value)

        '字段 品名描述 对应变量 strInItemDesc
        strInItemDesc = G_objService.SB_MyTrim(myRecordset.Fields("InItemDesc").Value)

        '字段 货物长度 对应变量 cInItemLength
        cInItemLength = G_objService.SB_MyVal(myRecordset.Fields("InItemLength").Value)

        '字段 货物宽度 对应变量 cInItemWidth
        cInItemWidth = G_objService.SB_MyVal(myRecordset.Fields("InItemWidth").Value)

        '字段 货物高度 对应变量 cInItemHeight
        cInItemHeight = G_objService.SB_MyVal(myRecordset.Fields("InItemHeight").Value)

        '字段 货物重量 对应变量 cInItemWeight
        cInItemWeight = G_objService.SB_MyVal(myRecordset.Fields("InItemWeight").Value)

        '字段 货物体积 对应变量 cInItemVolumn
        cInItemVolumn = G_objService.SB_MyVal(myRecordset.Fields("InItemVolumn").Value)

        '字段 原始净重 对应变量 cInItemNetWt
        cInItemNetWt = G_objService.SB_MyVal(myRecordset.Fields("InItemNetWt").Value)

        '字段 原始毛重 对应变量 cInItemTolWt
        cInItemTolWt = G_objService.SB_MyVal(myRecordset.Fields("InItemTolWt").Value)

        '字段 原始体积 对应变量 cInItemTolVol
        cInItemTolVol = G_objService.SB_MyVal(myRecordset.Fields("InItemTolVol").Value)

        '字段 规格说明 对应变量 strInItemNote
        strInItemNote = G_objService.SB_MyTrim(myRecordset.Fields("InItemNote").Value)

        '字段 单据状态 对应变量 lInItemStatus
        lInItemStatus = G_objService.SB_MyVal(myRecordset.Fields("InItemStatus").Value)

        '字段 制单日期 对应变量 dtMakingDate
        dtMakingDate = G_objService.DB_MyDate(myRecordset.Fields("MakingDate").Value)

        '字段 制单人员 对应变量 strMakingPersonNo
        strMakingPersonNo = G_objService.SB_MyTrim(myRecordset.Fields("MakingPersonNo").Value)

        '字段 生产日期 对应变量 dtProductionDate
        dtProductionDate = G_objService.DB_MyDate(myRecordset.Fields("ProductionDate").Value)

        '字段 到期日期 对应变量 dtExpiryDate
        dtExpiryDate = G_objService.DB_MyDate(myRecordset.Fields("ExpiryDate").Value)

        '字段 货位代码 对应变量 strInItemLocation
        strInItemLocation = G_objService.SB_MyTrim(myRecordset.Fields("InItemLocation").Value)

        '字段 货位描述 对应变量 strLocationNote
        strLocationNote = G_objService.SB_MyTrim(myRecordset.Fields("LocationNote").Value)

        '字段 单证编码 对应变量 strHBillCode
        strHBillCode = G_objService.SB_MyTrim(myRecordset.Fields("HBillCode").Value)

        '字段 供应商 对应变量 strInVenderNo
        strInVenderNo = G_objService.SB_MyTrim(myRecordset.Fields("InVenderNo").Value)

        '字段 预入件数 对应变量 cInPrePackageQty
        cInPrePackageQty = G_objService.SB_MyVal(myRecordset.Fields("InPrePackageQty").Value)

        '字段 货品锁定 对应变量 lItemLock
        lItemLock = G_objService.SB_MyVal(myRecordset.Fields("ItemLock").Value)

        '字段 实际预出数量 对应变量 cOutPreItemQty
        cOutPreItemQty = G_objService.SB_MyVal(myRecordset.Fields("OutPreItemQty").Value)

        '字段 入库过账日期 对应变量 dtOverDate
        dtOverDate = G_objService.DB_MyDate(myRecordset.Fields("OverDate").Value)

        '字段 入库过帐人员编号 对应变量 strOverPersonNo
        strOverPersonNo = G_objService.SB_MyTrim(myRecordset.Fields("OverPersonNo").Value)

        '字段 件(托)板(竖码)数 对应变量 cInItemPCSPerPallet
        cInItemPCSPerPallet = G_objService.SB_MyVal(myRecordset.Fields("InItemPCSPerPallet").Value)

        '字段 冻结PCS 对应变量 cInItemFreezePCS
        cInItemFreezePCS = G_objService.SB_MyVal(myRecordset.Fields("InItemFreezePCS").Value)

        '字段 冻结件数 对应变量 cInItemFreezePkgPCS
        cInItemFreezePkgPCS = G_objService.SB_MyVal(myRecordset.Fields("InItemFreezePkgPCS").Value)

        '字段 入库数量1 对应变量 cInItemQtyCus1
        cInItemQtyCus1 = G_objService.SB_MyVal(myRecordset.Fields("InItemQtyCus1").Value)

        '字段 入库数量2 对应变量 cInItemQtyCus2
        cInItemQtyCus2 = G_objService.SB_MyVal(myRecordset.Fields("InItemQtyCus2").Value)

        '字段 入库数量3 对应变量 cInItemQtyCus3
        cInItemQtyCus3 = G_objService.SB_MyVal(myRecordset.Fields("InItemQtyCus3").Value)

        '字段 报关类型 对应变量 lCustomType
        lCustomType = G_objService.SB_MyVal(myRecordset.Fields("CustomType").Value)

        '字段 确认标志 对应变量 lConfirmFlag
        lConfirmFlag = G_objService.SB_MyVal(myRecordset.Fields("ConfirmFlag").Value)

        '字段 确认日期 对应变量 dtConfirmDate
        dtConfirmDate = G_objService.DB_MyDate(myRecordset.Fields("ConfirmDate").Value)

        '字段 确认人员编码 对应变量 strConfirmPersonNo
        strConfirmPersonNo = G_objService.SB_MyTrim(myRecordset.Fields("ConfirmPersonNo").Value)

        '字段 入库超期日值 对应变量 lInItemOutDateQty
        lInItemOutDateQty = G_objService.SB_MyVal(myRecordset.Fields("InItemOutDateQty").Value)

        '字段 计费开始日期 对应变量 dtFeeBeginDate
        dtFeeBeginDate = G_objService.DB_MyDate(myRecordset.Fields("FeeBeginDate").Value)

        '字段 入库数量虚拟1 对应变量 cInItemQtyVirtual1
        cInItemQtyVirtual1 = G_objService.SB_MyVal(myRecordset.Fields("InItemQtyVirtual1").Value)

        '字段 入库数量虚拟2 对应变量 cInItemQtyVirtual2
        cInItemQtyVirtual2 = G_objService.SB_MyVal(myRecordset.Fields("InItemQtyVirtual2").Value)

        '字段 型号 对应变量 strInItemCargoModel
        strInItemCargoModel = G_objService.SB_MyTrim(myRecordset.Fields("InItemCargoModel").Value)

        '字段 创建单据包装序号 对应变量 lInPackageID
        lInPackageID = G_objService.SB_MyVal(myRecordset.Fields("InPackageID").Value)

        '字段 已经分货数量 对应变量 cInItemAllocateQty
        cInItemAllocateQty = G_objService.SB_MyVal(myRecordset.Fields("InItemAllocateQty").Value)

        '字段 网购商品识别码 对应变量 strInItemMatch1No
        strInItemMatch1No = G_objService.SB_MyTrim(myRecordset.Fields("InItemMatch1No").Value)

        '字段 网购快递单号 对应变量 strInItemMatch2No
        strInItemMatch2No = G_objService.SB_MyTrim(myRecordset.Fields("InItemMatch2No").Value)

        '字段 网购订单号 对应变量 strInItemMatch3No
        strInItemMatch3No = G_objService.SB_MyTrim(myRecordset.Fields("InItemMatch3No").Value)

        '字段 保留字段4 对应变量 strInItemMatch4No
        strInItemMatch4No = G_objService.SB_MyTrim(myRecordset.Fields("InItemMatch4No").Value)

        '字段 保留字段5 对应变量 strInItemMatch5No
        strInItemMatch5No = G_objService.SB_MyTrim(myRecordset.Fields("InItemMatch5No").Value)

        '字段 保留字段6 对应变量 strInItemMatch6No
        strInItemMatch6No = G_objService.SB_MyTrim(myRecordset.Fields("InItemMatch6No").Value)

        '字段 保留字段7 对应变量 strInItemMatch7No
        strInItemMatch7No = G_objService.SB_MyTrim(myRecordset.Fields("InItemMatch7No").Value)

        '字段 已解费日期 不必更新到记录 而是作为已解费标志 对应变量 dtFeeCutDate
        dtFeeCutDate = G_objService.DB_MyDate(myRecordset.Fields("FeeCutDate").Value)

        '字段 入库数量扩展2 对应变量 cInItemBarCodeQty
        cInItemBarCodeQty = G_objService.SB_MyVal(myRecordset.Fields("InItemBarCodeQty").Value)

        '字段 入库后出库1 对应变量 lInItemOut1ID
        lInItemOut1ID = G_objService.SB_MyVal(myRecordset.Fields("InItemOut1ID").Value)

        '字段 入库后出库2 对应变量 lInItemOut2ID
        lInItemOut2ID = G_objService.SB_MyVal(myRecordset.Fields("InItemOut2ID").Value)

        '字段 入库后出库3 对应变量 lInItemOut3ID
        lInItemOut3ID = G_objService.SB_MyVal(myRecordset.Fields("InItemOut3ID").Value)

        '字段 进仓检验是否完成 对应变量 lInItemMatch1Type
        lInItemMatch1Type = G_objService.SB_MyVal(myRecordset.Fields("InItemMatch1Type").Value)

        '字段 进仓等待上架 对应变量 lInItemMatch2Type
        lInItemMatch2Type = G_objService.SB_MyVal(myRecordset.Fields("InItemMatch2Type").Value)


        myRecordset.Close()
        Exit Function
ERROR_HANDLE:
        If Not myRecordset Is Nothing AndAlso myRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then myRecordset.Close()
        ' This appends rather than replaces. LoadFromDB's own handler appends again after this
        ' returns False.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '得到一个UPDATE语句，其中包括所有字段，但主键例外
    Private Function GetUpdateSQL() As String
        ' Builds one UPDATE that covers every column except InItemID, which appears only in the
        ' WHERE clause. Numbers are written unquoted. Strings go through SB_FormatSQLString and
        ' are wrapped in single quotes. Dates are quoted in yyyy-MM-dd HH:mm:ss form. For example,
        ' a MakingDate left at the ClearData default is written as MakingDate='1900-01-01
        ' 00:00:00'. Every fragment ends with a comma except the last, so a column added at the
        ' end must take over the comma-less position.
        Dim strSQL As String
        strSQL = "Update WMSInItemInit Set "

        '字段 入库主单号 对应变量 lInMainID
        strSQL = strSQL & "InMainID=" & lInMainID & ","

        '字段 进仓主单号 对应变量 lOrderBillID
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","

        '字段 其他入仓单号 对应变量 lHBillID
        strSQL = strSQL & "HBillID=" & lHBillID & ","

        '字段 出库预配序号 对应变量 lOutPreItemID
        strSQL = strSQL & "OutPreItemID=" & lOutPreItemID & ","

        '字段 序号 对应变量 lFromInItemID
        strSQL = strSQL & "FromInItemID=" & lFromInItemID & ","

        '字段 计费制造序号 对应变量 lStkFeeMakeID
        strSQL = strSQL & "StkFeeMakeID=" & lStkFeeMakeID & ","

        '字段 入库类型 对应变量 lInItemType
        strSQL = strSQL & "InItemType=" & lInItemType & ","

        '字段 入库数量 对应变量 cInItemQty
        strSQL = strSQL & "InItemQty=" & cInItemQty & ","

        '字段 入库件数 对应变量 cInPackageQty
        strSQL = strSQL & "InPackageQty=" & cInPackageQty & ","

        '字段 包装中数量 对应变量 cInQtyPerPackage
        strSQL = strSQL & "InQtyPerPackage=" & cInQtyPerPackage & ","

        '字段 已出数量 对应变量 cInItemOutQty
        strSQL = strSQL & "InItemOutQty=" & cInItemOutQty & ","

        '字段 已出件数 对应变量 cInItemOutPkgQty
        strSQL = strSQL & "InItemOutPkgQty=" & cInItemOutPkgQty & ","

        '字段 单价 对应变量 cInItemPri
        strSQL = strSQL & "InItemPri=" & cInItemPri & ","

        '字段 金额 对应变量 cInItemAmount
        strSQL = strSQL & "InItemAmount=" & cInItemAmount & ","

        '字段 货号 对应变量 strInItemCargoNo
        strSQL = strSQL & "InItemCargoNo='" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"

        '字段 品名 对应变量 strInItemCargoName
        strSQL = strSQL & "InItemCargoName='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"

        '字段 款号 对应变量 strInItemStyleNo
        strSQL = strSQL & "InItemStyleNo='" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"

        '字段 订单号 对应变量 strInItemCodeNo
        strSQL = strSQL & "InItemCodeNo='" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"

        '字段 颜色 对应变量 strInItemColor
        strSQL = strSQL & "InItemColor='" & G_objService.SB_FormatSQLString(strInItemColor) & "',"

        '字段 客户代码 对应变量 strInItemCode
        strSQL = strSQL & "InItemCode='" & G_objService.SB_FormatSQLString(strInItemCode) & "',"

        '字段 海关代码 对应变量 strInItemHSCode
        strSQL = strSQL & "InItemHSCode='" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"

        '字段 包装名称 对应变量 strPackageName
        strSQL = strSQL & "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"

        '字段 品名描述 对应变量 strInItemDesc
        strSQL = strSQL & "InItemDesc='" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"

        '字段 货物长度 对应变量 cInItemLength
        strSQL = strSQL & "InItemLength=" & cInItemLength & ","

        '字段 货物宽度 对应变量 cInItemWidth
        strSQL = strSQL & "InItemWidth=" & cInItemWidth & ","

        '字段 货物高度 对应变量 cInItemHeight
        strSQL = strSQL & "InItemHeight=" & cInItemHeight & ","

        '字段 货物重量 对应变量 cInItemWeight
        strSQL = strSQL & "InItemWeight=" & cInItemWeight & ","

        '字段 货物体积 对应变量 cInItemVolumn
        strSQL = strSQL & "InItemVolumn=" & cInItemVolumn & ","

        '字段 原始净重 对应变量 cInItemNetWt
        strSQL = strSQL & "InItemNetWt=" & cInItemNetWt & ","

        '字段 原始毛重 对应变量 cInItemTolWt
        strSQL = strSQL & "InItemTolWt=" & cInItemTolWt & ","

        '字段 原始体积 对应变量 cInItemTolVol
        strSQL = strSQL & "InItemTolVol=" & cInItemTolVol & ","

        '字段 规格说明 对应变量 strInItemNote
        strSQL = strSQL & "InItemNote='" & G_objService.SB_FormatSQLString(strInItemNote) & "',"

        '字段 单据状态 对应变量 lInItemStatus
        strSQL = strSQL & "InItemStatus=" & lInItemStatus & ","

        '字段 制单日期 对应变量 dtMakingDate
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 制单人员 对应变量 strMakingPersonNo
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        '字段 生产日期 对应变量 dtProductionDate
        strSQL = strSQL & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 到期日期 对应变量 dtExpiryDate
        strSQL = strSQL & "ExpiryDate='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 货位代码 对应变量 strInItemLocation
        strSQL = strSQL & "InItemLocation='" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"

        '字段 货位描述 对应变量 strLocationNote
        strSQL = strSQL & "LocationNote='" & G_objService.SB_FormatSQLString(strLocationNote) & "',"

        '字段 单证编码 对应变量 strHBillCode
        strSQL = strSQL & "HBillCode='" & G_objService.SB_FormatSQLString(strHBillCode) & "',"

        '字段 供应商 对应变量 strInVenderNo
        strSQL = strSQL & "InVenderNo='" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"

        '字段 预入件数 对应变量 cInPrePackageQty
        strSQL = strSQL & "InPrePackageQty=" & cInPrePackageQty & ","

        '字段 货品锁定 对应变量 lItemLock
        strSQL = strSQL & "ItemLock=" & lItemLock & ","

        '字段 实际预出数量 对应变量 cOutPreItemQty
        strSQL = strSQL & "OutPreItemQty=" & cOutPreItemQty & ","

        '字段 入库过账日期 对应变量 dtOverDate
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 入库过帐人员编号 对应变量 strOverPersonNo
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"

        '字段 件(托)板(竖码)数 对应变量 cInItemPCSPerPallet
        strSQL = strSQL & "InItemPCSPerPallet=" & cInItemPCSPerPallet & ","

        '字段 冻结PCS 对应变量 cInItemFreezePCS
        strSQL = strSQL & "InItemFreezePCS=" & cInItemFreezePCS & ","

        '字段 冻结件数 对应变量 cInItemFreezePkgPCS
        strSQL = strSQL & "InItemFreezePkgPCS=" & cInItemFreezePkgPCS & ","

        '字段 入库数量1 对应变量 cInItemQtyCus1
        strSQL = strSQL & "InItemQtyCus1=" & cInItemQtyCus1 & ","

        '字段 入库数量2 对应变量 cInItemQtyCus2
        strSQL = strSQL & "InItemQtyCus2=" & cInItemQtyCus2 & ","

        '字段 入库数量3 对应变量 cInItemQtyCus3
        strSQL = strSQL & "InItemQtyCus3=" & cInItemQtyCus3 & ","

        '字段 报关类型 对应变量 lCustomType
        strSQL = strSQL & "CustomType=" & lCustomType & ","

        '字段 确认标志 对应变量 lConfirmFlag
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","

        '字段 确认日期 对应变量 dtConfirmDate
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 确认人员编码 对应变量 strConfirmPersonNo
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"

        '字段 入库超期日值 对应变量 lInItemOutDateQty
        strSQL = strSQL & "InItemOutDateQty=" & lInItemOutDateQty & ","

        '字段 计费开始日期 对应变量 dtFeeBeginDate
        strSQL = strSQL & "FeeBeginDate='" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 入库数量虚拟1 对应变量 cInItemQtyVirtual1
        strSQL = strSQL & "InItemQtyVirtual1=" & cInItemQtyVirtual1 & ","

        '字段 入库数量虚拟2 对应变量 cInItemQtyVirtual2
        strSQL = strSQL & "InItemQtyVirtual2=" & cInItemQtyVirtual2 & ","

        '字段 型号 对应变量 strInItemCargoModel
        strSQL = strSQL & "InItemCargoModel='" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"

        '字段 创建单据包装序号 对应变量 lInPackageID
        strSQL = strSQL & "InPackageID=" & lInPackageID & ","

        '字段 已经分货数量 对应变量 cInItemAllocateQty
        strSQL = strSQL & "InItemAllocateQty=" & cInItemAllocateQty & ","

        '字段 网购商品识别码 对应变量 strInItemMatch1No
        strSQL = strSQL & "InItemMatch1No='" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"

        '字段 网购快递单号 对应变量 strInItemMatch2No
        strSQL = strSQL & "InItemMatch2No='" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"

        '字段 网购订单号 对应变量 strInItemMatch3No
        strSQL = strSQL & "InItemMatch3No='" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"

        '字段 保留字段4 对应变量 strInItemMatch4No
        strSQL = strSQL & "InItemMatch4No='" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"

        '字段 保留字段5 对应变量 strInItemMatch5No
        strSQL = strSQL & "InItemMatch5No='" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"

        '字段 保留字段6 对应变量 strInItemMatch6No
        strSQL = strSQL & "InItemMatch6No='" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"

        '字段 保留字段7 对应变量 strInItemMatch7No
        strSQL = strSQL & "InItemMatch7No='" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"

        '字段 已解费日期 不必更新到记录 而是作为已解费标志 对应变量 dtFeeCutDate
        strSQL = strSQL & "FeeCutDate='" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 入库数量扩展2 对应变量 cInItemBarCodeQty
        strSQL = strSQL & "InItemBarCodeQty=" & cInItemBarCodeQty & ","

        '字段 入库后出库1 对应变量 lInItemOut1ID
        strSQL = strSQL & "InItemOut1ID=" & lInItemOut1ID & ","

        '字段 入库后出库2 对应变量 lInItemOut2ID
        strSQL = strSQL & "InItemOut2ID=" & lInItemOut2ID & ","

        '字段 入库后出库3 对应变量 lInItemOut3ID
        strSQL = strSQL & "InItemOut3ID=" & lInItemOut3ID & ","

        '字段 进仓检验是否完成 对应变量 lInItemMatch1Type
        strSQL = strSQL & "InItemMatch1Type=" & lInItemMatch1Type & ","

        '字段 进仓等待上架 对应变量 lInItemMatch2Type
        strSQL = strSQL & "InItemMatch2Type=" & lInItemMatch2Type & ""

        ' The target row is whatever lInItemID holds now, and the InItemID setter can change that
        ' without marking the object dirty.
        strSQL = strSQL & " Where InItemID=" & lInItemID
        GetUpdateSQL = strSQL

    End Function

    '得到一个INSERT语句，其中包括所有必须字段，
    Private Function GetInsertSQL() As String
        ' Builds one INSERT in two passes, first the column names and then the values. The two
        ' lists must keep the same order and count. A column added to only one of them either
        ' makes the statement fail or shifts every later value into the wrong column. InItemID is
        ' left out of both lists, and SaveToDB takes the new key from DB_GetInsertID.
        Dim strSQL As String
        strSQL = "Insert Into WMSInItemInit ("

        '字段 入库主单号 对应变量 lInMainID
        strSQL = strSQL & "InMainID,"

        '字段 进仓主单号 对应变量 lOrderBillID
        strSQL = strSQL & "OrderBillID,"

        '字段 其他入仓单号 对应变量 lHBillID
        strSQL = strSQL & "HBillID,"

        '字段 出库预配序号 对应变量 lOutPreItemID
        strSQL = strSQL & "OutPreItemID,"

        '字段 序号 对应变量 lFromInItemID
        strSQL = strSQL & "FromInItemID,"

        '字段 计费制造序号 对应变量 lStkFeeMakeID
        strSQL = strSQL & "StkFeeMakeID,"

        '字段 入库类型 对应变量 lInItemType
        strSQL = strSQL & "InItemType,"

        '字段 入库数量 对应变量 cInItemQty
        strSQL = strSQL & "InItemQty,"

        '字段 入库件数 对应变量 cInPackageQty
        strSQL = strSQL & "InPackageQty,"

        '字段 包装中数量 对应变量 cInQtyPerPackage
        strSQL = strSQL & "InQtyPerPackage,"

        '字段 已出数量 对应变量 cInItemOutQty
        strSQL = strSQL & "InItemOutQty,"

        '字段 已出件数 对应变量 cInItemOutPkgQty
        strSQL = strSQL & "InItemOutPkgQty,"

        '字段 单价 对应变量 cInItemPri
        strSQL = strSQL & "InItemPri,"

        '字段 金额 对应变量 cInItemAmount
        strSQL = strSQL & "InItemAmount,"

        '字段 货号 对应变量 strInItemCargoNo
        strSQL = strSQL & "InItemCargoNo,"

        '字段 品名 对应变量 strInItemCargoName
        strSQL = strSQL & "InItemCargoName,"

        '字段 款号 对应变量 strInItemStyleNo
        strSQL = strSQL & "InItemStyleNo,"

        '字段 订单号 对应变量 strInItemCodeNo
        strSQL = strSQL & "InItemCodeNo,"

        '字段 颜色 对应变量 strInItemColor
        strSQL = strSQL & "InItemColor,"

        '字段 客户代码 对应变量 strInItemCode
        strSQL = strSQL & "InItemCode,"

        '字段 海关代码 对应变量 strInItemHSCode
        strSQL = strSQL & "InItemHSCode,"

        '字段 包装名称 对应变量 strPackageName
        strSQL = strSQL & "PackageName,"

        '字段 品名描述 对应变量 strInItemDesc
        strSQL = strSQL & "InItemDesc,"

        '字段 货物长度 对应变量 cInItemLength
        strSQL = strSQL & "InItemLength,"

        '字段 货物宽度 对应变量 cInItemWidth
        strSQL = strSQL & "InItemWidth,"

        '字段 货物高度 对应变量 cInItemHeight
        strSQL = strSQL & "InItemHeight,"

        '字段 货物重量 对应变量 cInItemWeight
        strSQL = strSQL & "InItemWeight,"

        '字段 货物体积 对应变量 cInItemVolumn
        strSQL = strSQL & "InItemVolumn,"

        '字段 原始净重 对应变量 cInItemNetWt
        strSQL = strSQL & "InItemNetWt,"

        '字段 原始毛重 对应变量 cInItemTolWt
        strSQL = strSQL & "InItemTolWt,"

        '字段 原始体积 对应变量 cInItemTolVol
        strSQL = strSQL & "InItemTolVol,"

        '字段 规格说明 对应变量 strInItemNote
        strSQL = strSQL & "InItemNote,"

        '字段 单据状态 对应变量 lInItemStatus
        strSQL = strSQL & "InItemStatus,"

        '字段 制单日期 对应变量 dtMakingDate
        strSQL = strSQL & "MakingDate,"

        '字段 制单人员 对应变量 strMakingPersonNo
        strSQL = strSQL & "MakingPersonNo,"

        '字段 生产日期 对应变量 dtProductionDate
        strSQL = strSQL & "ProductionDate,"

        '字段 到期日期 对应变量 dtExpiryDate
        strSQL = strSQL & "ExpiryDate,"

        '字段 货位代码 对应变量 strInItemLocation
        strSQL = strSQL & "InItemLocation,"

        '字段 货位描述 对应变量 strLocationNote
        strSQL = strSQL & "LocationNote,"

        '字段 单证编码 对应变量 strHBillCode
        strSQL = strSQL & "HBillCode,"

        '字段 供应商 对应变量 strInVenderNo
        strSQL = strSQL & "InVenderNo,"

        '字段 预入件数 对应变量 cInPrePackageQty
        strSQL = strSQL & "InPrePackageQty,"

        '字段 货品锁定 对应变量 lItemLock
        strSQL = strSQL & "ItemLock,"

        '字段 实际预出数量 对应变量 cOutPreItemQty
        strSQL = strSQL & "OutPreItemQty,"

        '字段 入库过账日期 对应变量 dtOverDate
        strSQL = strSQL & "OverDate,"

        '字段 入库过帐人员编号 对应变量 strOverPersonNo
        strSQL = strSQL & "OverPersonNo,"

        '字段 件(托)板(竖码)数 对应变量 cInItemPCSPerPallet
        strSQL = strSQL & "InItemPCSPerPallet,"

        '字段 冻结PCS 对应变量 cInItemFreezePCS
        strSQL = strSQL & "InItemFreezePCS,"

        '字段 冻结件数 对应变量 cInItemFreezePkgPCS
        strSQL = strSQL & "InItemFreezePkgPCS,"

        '字段 入库数量1 对应变量 cInItemQtyCus1
        strSQL = strSQL & "InItemQtyCus1,"

        '字段 入库数量2 对应变量 cInItemQtyCus2
        strSQL = strSQL & "InItemQtyCus2,"

        '字段 入库数量3 对应变量 cInItemQtyCus3
        strSQL = strSQL & "InItemQtyCus3,"

        '字段 报关类型 对应变量 lCustomType
        strSQL = strSQL & "CustomType,"

        '字段 确认标志 对应变量 lConfirmFlag
        strSQL = strSQL & "ConfirmFlag,"

        '字段 确认日期 对应变量 dtConfirmDate
        strSQL = strSQL & "ConfirmDate,"

        '字段 确认人员编码 对应变量 strConfirmPersonNo
        strSQL = strSQL & "ConfirmPersonNo,"

        '字段 入库超期日值 对应变量 lInItemOutDateQty
        strSQL = strSQL & "InItemOutDateQty,"

        '字段 计费开始日期 对应变量 dtFeeBeginDate
        strSQL = strSQL & "FeeBeginDate,"

        '字段 入库数量虚拟1 对应变量 cInItemQtyVirtual1
        strSQL = strSQL & "InItemQtyVirtual1,"

        '字段 入库数量虚拟2 对应变量 cInItemQtyVirtual2
        strSQL = strSQL & "InItemQtyVirtual2,"

        '字段 型号 对应变量 strInItemCargoModel
        strSQL = strSQL & "InItemCargoModel,"

        '字段 创建单据包装序号 对应变量 lInPackageID
        strSQL = strSQL & "InPackageID,"

        '字段 已经分货数量 对应变量 cInItemAllocateQty
        strSQL = strSQL & "InItemAllocateQty,"

        '字段 网购商品识别码 对应变量 strInItemMatch1No
        strSQL = strSQL & "InItemMatch1No,"

        '字段 网购快递单号 对应变量 strInItemMatch2No
        strSQL = strSQL & "InItemMatch2No,"

        '字段 网购订单号 对应变量 strInItemMatch3No
        strSQL = strSQL & "InItemMatch3No,"

        '字段 保留字段4 对应变量 strInItemMatch4No
        strSQL = strSQL & "InItemMatch4No,"

        '字段 保留字段5 对应变量 strInItemMatch5No
        strSQL = strSQL & "InItemMatch5No,"

        '字段 保留字段6 对应变量 strInItemMatch6No
        strSQL = strSQL & "InItemMatch6No,"

        '字段 保留字段7 对应变量 strInItemMatch7No
        strSQL = strSQL & "InItemMatch7No,"

        '字段 已解费日期 不必更新到记录 而是作为已解费标志 对应变量 dtFeeCutDate
        strSQL = strSQL & "FeeCutDate,"

        '字段 入库数量扩展2 对应变量 cInItemBarCodeQty
        strSQL = strSQL & "InItemBarCodeQty,"

        '字段 入库后出库1 对应变量 lInItemOut1ID
        strSQL = strSQL & "InItemOut1ID,"

        '字段 入库后出库2 对应变量 lInItemOut2ID
        strSQL = strSQL & "InItemOut2ID,"

        '字段 入库后出库3 对应变量 lInItemOut3ID
        strSQL = strSQL & "InItemOut3ID,"

        '字段 进仓检验是否完成 对应变量 lInItemMatch1Type
        strSQL = strSQL & "InItemMatch1Type,"

        '字段 进仓等待上架 对应变量 lInItemMatch2Type
        strSQL = strSQL & "InItemMatch2Type"

        ' The value list starts here, and from this point its order must mirror the column list
        ' above one for one. Quoting follows the same rules as GetUpdateSQL: numbers bare, strings
        ' through SB_FormatSQLString in single quotes, dates in yyyy-MM-dd HH:mm:ss in single
        ' quotes.
        strSQL = strSQL & ") Values("

        '字段 入库主单号 对应变量 lInMainID
        strSQL = strSQL & lInMainID & ","

        '字段 进仓主单号 对应变量 lOrderBillID
        strSQL = strSQL & lOrderBillID & ","

        '字段 其他入仓单号 对应变量 lHBillID
        strSQL = strSQL & lHBillID & ","

        '字段 出库预配序号 对应变量 lOutPreItemID
        strSQL = strSQL & lOutPreItemID & ","

        '字段 序号 对应变量 lFromInItemID
        strSQL = strSQL & lFromInItemID & ","

        '字段 计费制造序号 对应变量 lStkFeeMakeID
        strSQL = strSQL & lStkFeeMakeID & ","

        '字段 入库类型 对应变量 lInItemType
        strSQL = strSQL & lInItemType & ","

        '字段 入库数量 对应变量 cInItemQty
        strSQL = strSQL & cInItemQty & ","

        '字段 入库件数 对应变量 cInPackageQty
        strSQL = strSQL & cInPackageQty & ","

        '字段 包装中数量 对应变量 cInQtyPerPackage
        strSQL = strSQL & cInQtyPerPackage & ","

        '字段 已出数量 对应变量 cInItemOutQty
        strSQL = strSQL & cInItemOutQty & ","

        '字段 已出件数 对应变量 cInItemOutPkgQty
        strSQL = strSQL & cInItemOutPkgQty & ","

        '字段 单价 对应变量 cInItemPri
        strSQL = strSQL & cInItemPri & ","

        '字段 金额 对应变量 cInItemAmount
        strSQL = strSQL & cInItemAmount & ","

        '字段 货号 对应变量 strInItemCargoNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"

        '字段 品名 对应变量 strInItemCargoName
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"

        '字段 款号 对应变量 strInItemStyleNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"

        '字段 订单号 对应变量 strInItemCodeNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"

        '字段 颜色 对应变量 strInItemColor
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemColor) & "',"

        '字段 客户代码 对应变量 strInItemCode
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCode) & "',"

        '字段 海关代码 对应变量 strInItemHSCode
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"

        '字段 包装名称 对应变量 strPackageName
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"

        '字段 品名描述 对应变量 strInItemDesc
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"

        '字段 货物长度 对应变量 cInItemLength
        strSQL = strSQL & cInItemLength & ","

        '字段 货物宽度 对应变量 cInItemWidth
        strSQL = strSQL & cInItemWidth & ","

        '字段 货物高度 对应变量 cInItemHeight
        strSQL = strSQL & cInItemHeight & ","

        '字段 货物重量 对应变量 cInItemWeight
        strSQL = strSQL & cInItemWeight & ","

        '字段 货物体积 对应变量 cInItemVolumn
        strSQL = strSQL & cInItemVolumn & ","

        '字段 原始净重 对应变量 cInItemNetWt
        strSQL = strSQL & cInItemNetWt & ","

        '字段 原始毛重 对应变量 cInItemTolWt
        strSQL = strSQL & cInItemTolWt & ","

        '字段 原始体积 对应变量 cInItemTolVol
        strSQL = strSQL & cInItemTolVol & ","

        '字段 规格说明 对应变量 strInItemNote
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemNote) & "',"

        '字段 单据状态 对应变量 lInItemStatus
        strSQL = strSQL & lInItemStatus & ","

        '字段 制单日期 对应变量 dtMakingDate
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 制单人员 对应变量 strMakingPersonNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        '字段 生产日期 对应变量 dtProductionDate
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 到期日期 对应变量 dtExpiryDate
        strSQL = strSQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 货位代码 对应变量 strInItemLocation
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemLocation) & "',"

        '字段 货位描述 对应变量 strLocationNote
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNote) & "',"

        '字段 单证编码 对应变量 strHBillCode
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBillCode) & "',"

        '字段 供应商 对应变量 strInVenderNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInVenderNo) & "',"

        '字段 预入件数 对应变量 cInPrePackageQty
        strSQL = strSQL & cInPrePackageQty & ","

        '字段 货品锁定 对应变量 lItemLock
        strSQL = strSQL & lItemLock & ","

        '字段 实际预出数量 对应变量 cOutPreItemQty
        strSQL = strSQL & cOutPreItemQty & ","

        '字段 入库过账日期 对应变量 dtOverDate
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 入库过帐人员编号 对应变量 strOverPersonNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"

        '字段 件(托)板(竖码)数 对应变量 cInItemPCSPerPallet
        strSQL = strSQL & cInItemPCSPerPallet & ","

        '字段 冻结PCS 对应变量 cInItemFreezePCS
        strSQL = strSQL & cInItemFreezePCS & ","

        '字段 冻结件数 对应变量 cInItemFreezePkgPCS
        strSQL = strSQL & cInItemFreezePkgPCS & ","

        '字段 入库数量1 对应变量 cInItemQtyCus1
        strSQL = strSQL & cInItemQtyCus1 & ","

        '字段 入库数量2 对应变量 cInItemQtyCus2
        strSQL = strSQL & cInItemQtyCus2 & ","

        '字段 入库数量3 对应变量 cInItemQtyCus3
        strSQL = strSQL & cInItemQtyCus3 & ","

        '字段 报关类型 对应变量 lCustomType
        strSQL = strSQL & lCustomType & ","

        '字段 确认标志 对应变量 lConfirmFlag
        strSQL = strSQL & lConfirmFlag & ","

        '字段 确认日期 对应变量 dtConfirmDate
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 确认人员编码 对应变量 strConfirmPersonNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"

        '字段 入库超期日值 对应变量 lInItemOutDateQty
        strSQL = strSQL & lInItemOutDateQty & ","

        '字段 计费开始日期 对应变量 dtFeeBeginDate
        strSQL = strSQL & "'" & Format(dtFeeBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 入库数量虚拟1 对应变量 cInItemQtyVirtual1
        strSQL = strSQL & cInItemQtyVirtual1 & ","

        '字段 入库数量虚拟2 对应变量 cInItemQtyVirtual2
        strSQL = strSQL & cInItemQtyVirtual2 & ","

        '字段 型号 对应变量 strInItemCargoModel
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoModel) & "',"

        '字段 创建单据包装序号 对应变量 lInPackageID
        strSQL = strSQL & lInPackageID & ","

        '字段 已经分货数量 对应变量 cInItemAllocateQty
        strSQL = strSQL & cInItemAllocateQty & ","

        '字段 网购商品识别码 对应变量 strInItemMatch1No
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"

        '字段 网购快递单号 对应变量 strInItemMatch2No
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"

        '字段 网购订单号 对应变量 strInItemMatch3No
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"

        '字段 保留字段4 对应变量 strInItemMatch4No
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"

        '字段 保留字段5 对应变量 strInItemMatch5No
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"

        '字段 保留字段6 对应变量 strInItemMatch6No
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"

        '字段 保留字段7 对应变量 strInItemMatch7No
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"

        '字段 已解费日期 不必更新到记录 而是作为已解费标志 对应变量 dtFeeCutDate
        strSQL = strSQL & "'" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '字段 入库数量扩展2 对应变量 cInItemBarCodeQty
        strSQL = strSQL & cInItemBarCodeQty & ","

        '字段 入库后出库1 对应变量 lInItemOut1ID
        strSQL = strSQL & lInItemOut1ID & ","

        '字段 入库后出库2 对应变量 lInItemOut2ID
        strSQL = strSQL & lInItemOut2ID & ","

        '字段 入库后出库3 对应变量 lInItemOut3ID
        strSQL = strSQL & lInItemOut3ID & ","

        '字段 进仓检验是否完成 对应变量 lInItemMatch1Type
        strSQL = strSQL & lInItemMatch1Type & ","

        '字段 进仓等待上架 对应变量 lInItemMatch2Type
        strSQL = strSQL & lInItemMatch2Type & ""

        ' The last value carries no trailing comma, matching the last column name.
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    '对对象的所有属性清零

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting to SB_NEW means a cleared object inserts a new row on its next save.
        ' strErrorMsg and the attached service are left as they are. Key-like fields go to -1
        ' while counts, amounts and flags go to 0.
        lObjStatus = SysObjStatusConstants.SB_NEW

        ' LoadFromDB and Delete treat any negative key as "no key given". With this value a call
        ' without an argument returns False without reaching the database.
        lInItemID = -1 '入库序号 

        lInMainID = -1 '入库主单号 

        lOrderBillID = -1 '进仓主单号 

        lHBillID = -1 '其他入仓单号 

        lOutPreItemID = -1 '出库预配序号 

        lFromInItemID = -1 '序号 

        lStkFeeMakeID = -1 '计费制造序号 

        lInItemType = 0 '入库类型 

        cInItemQty = 0 '入库数量 

        cInPackageQty = 0 '入库件数 

        cInQtyPerPackage = 0 '包装中数量 

        cInItemOutQty = 0 '已出数量 

        cInItemOutPkgQty = 0 '已出件数 

        cInItemPri = 0 '单价 

        cInItemAmount = 0 '金额 

        strInItemCargoNo = "" '货号 

        strInItemCargoName = "" '品名 

        strInItemStyleNo = "" '款号 

        strInItemCodeNo = "" '订单号 

        strInItemColor = "" '颜色 

        strInItemCode = "" '客户代码 

        strInItemHSCode = "" '海关代码 

        strPackageName = "" '包装名称 

        strInItemDesc = "" '品名描述 

        cInItemLength = 0 '货物长度 

        cInItemWidth = 0 '货物宽度 

        cInItemHeight = 0 '货物高度 

        cInItemWeight = 0 '货物重量 

        cInItemVolumn = 0 '货物体积 

        cInItemNetWt = 0 '原始净重 

        cInItemTolWt = 0 '原始毛重 

        cInItemTolVol = 0 '原始体积 

        strInItemNote = "" '规格说明 

        lInItemStatus = 0 '单据状态 

        ' The string literal is converted to a Date implicitly. Any date never set afterwards is
        ' saved as 1900-01-01 00:00:00.
        dtMakingDate = "1900-01-01" '制单日期 

        strMakingPersonNo = "" '制单人员 

        dtProductionDate = "1900-01-01" '生产日期 

        dtExpiryDate = "1900-01-01" '到期日期 

        strInItemLocation = "" '货位代码 

        strLocationNote = "" '货位描述 

        strHBillCode = "" '单证编码 

        strInVenderNo = "" '供应商 

        cInPrePackageQty = 0 '预入件数 

        lItemLock = 0 '货品锁定 

        cOutPreItemQty = 0 '实际预出数量 

        dtOverDate = "1900-01-01" '入库过账日期 

        strOverPersonNo = "" '入库过帐人员编号 

        cInItemPCSPerPallet = 0 '件(托)板(竖码)数 

        cInItemFreezePCS = 0 '冻结PCS 

        cInItemFreezePkgPCS = 0 '冻结件数 

        cInItemQtyCus1 = 0 '入库数量1 

        cInItemQtyCus2 = 0 '入库数量2 

        cInItemQtyCus3 = 0 '入库数量3 

        lCustomType = 0 '报关类型 

        lConfirmFlag = 0 '确认标志 

        dtConfirmDate = "1900-01-01" '确认日期 

        strConfirmPersonNo = "" '确认人员编码 

        lInItemOutDateQty = 0 '入库超期日值 

        dtFeeBeginDate = "1900-01-01" '计费开始日期 

        cInItemQtyVirtual1 = 0 '入库数量虚拟1 

        cInItemQtyVirtual2 = 0 '入库数量虚拟2 

        strInItemCargoModel = "" '型号 

        lInPackageID = -1 '创建单据包装序号 

        cInItemAllocateQty = 0 '已经分货数量 

        strInItemMatch1No = "" '网购商品识别码 

        strInItemMatch2No = "" '网购快递单号 

        strInItemMatch3No = "" '网购订单号 

        strInItemMatch4No = "" '保留字段4 

        strInItemMatch5No = "" '保留字段5 

        strInItemMatch6No = "" '保留字段6 

        strInItemMatch7No = "" '保留字段7 

        dtFeeCutDate = "1900-01-01" '已解费日期 不必更新到记录 而是作为已解费标志 

        cInItemBarCodeQty = 0 '入库数量扩展2 

        lInItemOut1ID = -1 '入库后出库1 

        lInItemOut2ID = -1 '入库后出库2 

        lInItemOut3ID = -1 '入库后出库3 

        lInItemMatch1Type = 0 '进仓检验是否完成 

        lInItemMatch2Type = 0 '进仓等待上架

    End Sub

    ''' <summary>
    ''' Runs only from the constructor and is the single place for defaults on new objects. Anything
    ''' assigned here after ClearData applies to new objects but not to objects cleared later by
    ''' LoadFromDB or Delete.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()

        '可以在此给属性赋于系统认可的默认值
    End Sub

    ''' <summary>
    ''' Only SB_SAVED moves to SB_NEEDUPDATE. An SB_NEW object stays new, because its INSERT already
    ''' writes every field. SB_READONLY is left alone, so SaveToDB still rejects it however many
    ''' properties are set.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SB_NEW
                '对象未保存内容，也不用设定更新标志
            Case SysObjStatusConstants.SB_NEEDUPDATE
                '已设定，没有必要再设定
            Case SysObjStatusConstants.SB_SAVED
                lObjStatus = SysObjStatusConstants.SB_NEEDUPDATE
            Case SysObjStatusConstants.SB_READONLY
                '对象是只读，不能设定
        End Select
    End Sub

End Class
