Imports System
''' <summary>
''' Holds only enums. Their members are compared and stored as integers, so the explicit values are
''' what other code and saved data depend on, not the names or the order they are listed in.
''' </summary>
Public Class SysConst
    'Main constans for framework'
    'Enterprise constans'
    Public Enum MsgMessageTypeConstants
        MessageNews = 0
        MessageLocal = 1
        MessageNotifyIn = 2
        MessageNotifyOut = 3
        MessageBroad = 4
        MessageApp = 5
        MessageJob = 6
    End Enum
    '----------------------------------------------------'
    Public Enum SysObjStatusConstants
        ObjStatusInitial = 0
        ObjStatusSaved = 1
        ObjStatusModified = 2
        ObjStatusDeleted = 3
    End Enum
    Public Enum SysBooleanConstants
        BooleanFalse = 0
        BooleanTrue = 1
    End Enum
    Public Enum SysFlowNoFormatConstants
        FlowNoFmtYYMMDD = 0
        FlowNoFmtYYMM = 1
        FlowNoFmtYY = 2
        FlowNoFmtNothing = 3
    End Enum
    Public Enum SysFlowNoIntervalConstants
        FlowNoItvDay = 0
        FlowNoItvMonth = 1
        FlowNoItvYear = 2
        FlowNoItvLimited = 3
    End Enum
    Public Enum SysFormOperateConstants
        FormOperateSearch = 0
        FormOperateUpdate = 1
        FormOperateView = 2
        FormOperateNew = 3
        FormOperateCopy = 4
        FormOperateDelete = 5
    End Enum
    ''' <summary>
    ''' A member without "=" takes the previous value plus one, so rgCountry is 1 and rgMaterial is
    ''' 17. Inserting a member inside a run shifts every later value in that run, so add new members
    ''' at the end of a run.
    ''' </summary>
    Public Enum MaintainTypeConstants
        'System'
        rgContainerType = 0
        rgCountry
        rgCustomDoc
        rgDepartment
        rgEmployee
        rgFeeType
        rgLiner
        rgObject
        rgPackage
        rgPort
        rgVessle
        rgWorkType
        rgFeeGroup
        rgDocument
        rgUserGroup
        rgCity
        rgContact
        rgMaterial
        ''' <summary>
        ''' Starts a new run at 50, so the block from 0 to 17 can grow up to 49 without overlapping
        ''' it.
        ''' </summary>
        rgCus_Cargo = 50
        rgCus_Currency
        rgCus_CutMode
        rgCus_ExPort
        rgCus_PayMode
        rgCus_PayWay
        rgCus_Trade
        rgCus_Trans
        ''' <summary>
        ''' Counting from here makes rgConDest 101, rgLocation 102 and rgWareHouse 103.
        ''' </summary>
        rgConStatus = 100
        rgConDest
        rgLocation
        rgWareHouse
        ''' <summary>
        ''' This explicit 104 is the same value counting would give. If a member is added above this
        ''' line in the run, the counted value also reaches 104, and two names then share one value.
        ''' </summary>
        rgVehicle = 104
        'Financail Object'
        rgFinItem = 200
        ''' <summary>
        ''' Counted from rgFinItem, so this is 201.
        ''' </summary>
        rgFinProject

        ''' <summary>
        ''' Stands alone in its own run at 500.
        ''' </summary>
        rgContainerCode = 500

    End Enum
    Public Enum SysSQLOperatorConstants
        SQLEqual = 0
        SQLLike = 1
        SQLGreater = 2
        SQLGreaterOrEqual = 3
        SQLLess = 4
        SQLLessOrEqual = 5
        SQLNotEqual = 6
    End Enum
    Public Enum SysFlowNoItemConstants
        FlowNoItemEmployee = 0
        FlowNoItemHeader1 = 1
        FlowNoItemHeader2 = 2
        FlowNoItemHeader3 = 3
        FlowNoItemMonth = 4
        FlowNoItemNum = 5
        FlowNoItemSOType = 6
        FlowNoItemYear = 7
        FlowNoItemImEx = 8
        FlowNoItemDep = 9
        FlowNoItemInsert = 10
        FlowNoItemDepStdCode = 11
        FlowNoItemDay = 12
    End Enum
    Public Enum SysManWomanConstants
        SysMan = 0
        SysWoman = 1
    End Enum
    Public Enum SysFieldTypeConstants
        FieldConst = 0
        FieldMaintain = 1
        FieldChar = 2
        FieldNumber = 3
        FieldDate = 4
        FieldID = 5
    End Enum
    Public Enum SysPrvValueConstants
        PrvOther = 0
        PrvCurrUser = 1
        PrvCurrDep = 2
        PrvCurrDate = 3
        PrvCurrUserCompany = 4
        PrvCurrDocLvl = 5
        PrvCurrMsgLvl = 6
        PrvDateAdd = 7
        PrvCurrUserWareHouse = 8
        PrvCurrSection = 9
        PrvCurrCity = 10
    End Enum
    Public Enum SvcUnitTypeConstants
        UnitWeight = 0
        UnitVolumn = 1
        UnitTEU = 2
        UnitConst = 3
        UnitFeeWeight = 4
        UnitStockDay = 5
        UnitQuantity = 6
    End Enum
    Public Enum SvcUserTypeConstants
        UserLocal = 0
        UserBranch = 1
        UserCustomer = 2
    End Enum
    Public Enum SvcEmployeeTypeConstants
        EpContract = 0
        EpWorker = 1
        EpTester = 2
    End Enum
    Public Enum SvcAirSeaTypeConstants
        BySea = 0
        ByAir = 1
        ByTruck = 2
        ByAll = 3
        ByRailway = 4
        ''' <summary>
        ''' Skips 5 to 7. Every member after it has an explicit value, so those numbers stay unused.
        ''' </summary>
        ByOther = 8
        ByInsure = 9
        ByCustom = 10
        ByCheck = 11
        ByBack = 12
    End Enum
    Public Enum SvcTransModeTypeConstants
        CYToCY = 0
        CYToCFS = 1
        CYToDOOR = 2
        CFSToCY = 3
        CFSToCFS = 4
        CFSToDOOR = 5
        DOORToCY = 6
        DOORToCFS = 7
        DOORToDOOR = 8
    End Enum
    Public Enum SvcImExTypeConstants
        Export = 0
        Import = 1
        LocalTran = 2
    End Enum
    Public Enum SvcBLTypeConstants
        BLDirect = 0
        BLHBill = 1
        BLAgent = 2
    End Enum
    Public Enum SvcOrderPayTypeConstants
        OrderPayContract = 0
        OrderPayDirect = 1
        OrderPayCertify = 2
    End Enum
    Public Enum SvcWholePartConstants
        OrderWhole = 0
        OrderPart = 1
        OrderBulk = 2
    End Enum
    Public Enum SvcTabShareTypeConstants
        TabShareOrderBill = 0
        TabShareHBill = 1
        TabSharePreOrder = 2
        TabSharePriCustomer = 3
        TabShareConManageImEx = 4
        TabShareInvoice = 5
        TabShareBoard = 6
    End Enum
    Public Enum SvcObjectTypeConstants
        ObjObjectTypeCustomer = 0
        ObjObjectTypePartner = 1
        ObjObjectTypeCarrier = 2
        ObjObjectTypeAgent = 3
        ObjObjectTypeTruck = 4
        ObjObjectTypeWareHouse = 5
        ObjObjectTypeFixAgent = 6
        ObjObjectTypeCustom = 7
        ObjObjectTypeOther = 8
        ObjObjectTypeTenCode = 9
        ObjObjectTypeAccTitle = 10
    End Enum
    Public Enum SvcPriCustomerTypeConstants
        PriCustomerAir = 0
        PriCustomerSea = 1
        PriCustomerTruck = 2
    End Enum
    Public Enum SvcPriceTypeConstants
        PriceTypeCarrier = 0
        PriceTypeCustomer = 1
        PriceTypeOut = 2
    End Enum
    Public Enum SvcFeePayTypeConstants
        FeePayTypePrePay = 0
        FeePayTypeCollect = 1
        FeePayTypeAt = 2
    End Enum
    Public Enum SvcTabFeeObjectConstants
        TabOrderCustomer_CustomerNo = 0
        TabOrderBill_AgentNo = 1
        TabOrderBill_CarrierNo = 2
        TabOrderBill_OrderAgentNo = 3
        TabOrderCustom_CustomAgentNo = 4
        TabOrderStock_StockCompanyNo = 5
        TabTruckBill_TruckCompanyNo = 6
        TabOrderShipper_ConsigneeNo = 7
        TabOrderCustomer_SubCustomerNo = 8
        TabOrderDisVslvoyage_DischargeAgentNo = 9
    End Enum
    Public Enum SvcFeeDistributeTypeConstants
        DisByAverge = 0
        DisByFeeWeight = 1
    End Enum
    Public Enum SvcCurrencyTypeConstants
        CurrencyTypeRMB = 0
        CurrencyTypeUSD = 1
        CurrencyTypeHKD = 2
        CurrencyTypeEUR = 3
        CurrencyTypeJPY = 4
    End Enum
    Public Enum SvcCustomResultConstants
        CustomResultIntial = 0
        CustomResultSuccess = 1
        CustomResultFail = 2
        CustomResultCheck = 3
        CustomResultBack = 4
        CustomResultOver = 5
        CustomResultEdit = 6
    End Enum
    Public Enum SvcCustomTypeConstants
        SelfCustom = 0
        AgentCustom = 1
        OurCustom = 2
    End Enum
    Public Enum SvcCustomDestTypeConstants
        CusDestSource = 0
        CusDestShipping = 1
    End Enum
    Public Enum StatusOrderBillConstants
        StatusOrderBillIntial = 0
        StatusOrderBillCommit = 1
        StatusOrderBillBL = 2
        StatusOrderBillOver = 3
    End Enum
    Public Enum StatusTruckBillConstants
        StatusTruckBillIntial = 0
        StatusTruckBillArrange = 1
        StatusTruckBillOver = 2
    End Enum
    ''' <summary>
    ''' Stages are spaced five apart, so a new stage can go between two others without renumbering.
    ''' StatusOBLTruck at 12 already sits between 10 and 15.
    ''' </summary>
    Public Enum StatusOBLConstants
        StatusOBLIntial = 0
        StatusOBLCommit = 5
        StatusOBLOrder = 10
        StatusOBLTruck = 12
        StatusOBLCustom = 15
        StatusOBLOperate = 20
        StatusOBLBLSign = 25
        StatusOBLBLConfirm = 30
        StatusOBLBLInvoice = 35
        StatusOBLBLPay = 40
        StatusOBLBLKB = 45
        StatusOBLOver = 50
    End Enum
    Public Enum StatusCustomDocConstants
        CustomDocIntial = 0
        CustomDocSuccess = 1
        CustomDocEdit = 2
    End Enum
    Public Enum StatusAccountConstants
        StatusAccountIntial = 0
        StatusAccountOver = 1
        StatusAccountCancel = 10
    End Enum
    ''' <summary>
    ''' BitHBillSP and BitHBillAP have the same value, 9151, so no comparison can tell them apart,
    ''' and Enum.ToString returns one name for both. BitHBillSW is 0, so And with it always gives 0.
    ''' </summary>
    Public Enum SvcHBillShareBitConstants
        BitHBillSW = 0
        BitHBillSP = 9151
        BitHBillAP = 9151
        BitHBillAW = 8249
        BitHBillSingle = 13311
    End Enum
    ''' <summary>
    ''' Each member is a different power of two, so several can be joined with Or and tested one by
    ''' one with And. For example, IDOrderCustomer Or IDOrderPort is 68. The underlying type is
    ''' Integer, so single bits up to 2^30 are still free.
    ''' </summary>
    Public Enum SvcIDOrderBillConstants
        IDOrderCargoName = 1
        IDOrderCustom = 2
        IDOrderCustomer = 4
        IDOrderQuantity = 8
        IDOrderShipper = 16
        IDOrderAir = 32
        IDOrderPort = 64
        IDOrderDanger = 128
        IDOrderStock = 256
        IDOrderProfit = 512
        IDOrderSea = 1024
        IDTruckBill = 2048
        IDOrderDisVslvoyage = 4096
        IDOrderSubQty = 8192
        IDOrderVslvoyage = 16384
        IDOrderOperate = 32768
        IDOrderCusQty = 65536
        ''' <summary>
        ''' Jumps from 65536 to 1048576, so 131072, 262144 and 524288 are not assigned.
        ''' </summary>
        IDOrderBill = 1048576
        IDHBill = 2097152
    End Enum
    Public Enum SvcAccountOverConstants
        AccOverInitial = 0
        AccOver = 1
        AccOverPart = 2
    End Enum
    Public Enum SvcCreditDebitConstants
        Credit = 0
        Deibt = 1
    End Enum
    Public Enum SvcAccountTypeConstants
        AccTypeInvoice = 0
        AccTypeForeign = 1
        AccTypeLocal = 2
        AccTypeKB = 3
        AccTypeOther = 4
        AccTypeSubst = 5
        AccTypeOut = 6
        AccTypeTrans = 7
    End Enum
    ''' <summary>
    ''' Values are explicit and do not follow the listed order: AccPayOther is 3 but comes after 5.
    ''' Give any new member its own unused number.
    ''' </summary>
    Public Enum SvcAccountPayModeConstants
        AccPayCash = 0
        AccPayCheck = 1
        AccPayMonth = 2
        AccPayBank = 4
        AccPay30Day = 5
        AccPayOther = 3
        AccPayBankCredit = 6
    End Enum
    'Form maintains permissions constants'
    Public Enum PrvFormOperatorConstants
        FormNotOpen = 0
        FormReadOnly = 1
        FormEdit = 2
        FormDelete = 3
    End Enum
    ''' <summary>
    ''' Each value identifies one enum group. Every member has an explicit value and the numbers
    ''' have gaps (2, 9, 13 to 19 and others), so a new entry needs a number no other member uses.
    ''' </summary>
    Public Enum AllConstants
        RGSysObjStatusConstants = 0
        RGSysBooleanConstants = 1
        RGSysFlowNoFormatConstants = 3
        RGSysFlowNoIntervalConstants = 4
        RGSysFormOperateConstants = 5
        RGSysMaintainTypeConstants = 6
        RGSysSQLOperatorConstants = 7
        RGSysFieldTypeConstants = 8
        RGSysPrvValueConstants = 10
        RGSysFlowNoItemConstants = 11
        RGSysManWomanConstants = 12
        RGTabIDShareConstants = 20
        RGTabFeeObjectConstants = 21
        RGSvcUnitTypeConstants = 22
        RGSvcUserTypeConstants = 23
        RGSvcEmployeeTypeConstants = 24
        RGSvcOrderPayTypeConstants = 25
        RGSvcTabShareTypeConstants = 26
        RGSvcCustomResultConstants = 40
        RGSvcCurrencyTypeConstants = 41
        RGSvcCreditDebitConstants = 42
        RGSvcAccountTypeConstants = 44
        RGSvcAccountPayModeConstants = 45
        RGSvcAccountOverConstants = 46
        RGSvcFeePayTypeConstants = 47
        RGSvcWholePartConstants = 48
        RGSvcObjectTypeConstants = 49
        RGSvcAirSeaTypeConstants = 50
        RGSvcImExTypeConstants = 51
        RGSvcBLTypeConstants = 52
        RGSvcTransModeTypeConstants = 53
        RGSvcCustomTypeConstants = 54
        RGSvcFeeDistributeTypeConstants = 55
        RGMsgMessageTypeConstants = 56
        RGSvcPriCustomerTypeConstants = 57
        RGSvcPriceTypeConstants = 58
        RGSvcCustomDestTypeConstants = 59
        RGStatusTruckBillConstants = 90
        RGStatusContainerBillConstants = 91
        RGStatusAccountConstants = 92
        RGStatusOrderBillConstants = 93
        RGStatusHBillConstants = 94
        RGStatusCustomDocConstants = 95
        RGStatusStkDetailConstants = 96
        RGPrvFormOperatorConstants = 120
        RGSvcAirFeePayTypeConstants = 200
        RGSvcAirCurrencyTypeConstants = 201
    End Enum
End Class
