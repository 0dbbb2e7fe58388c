' Holds one SvcPreBill row in memory with change tracking; it loads the row, inserts or updates it
' through SQL built from strings, deletes it, and turns it into a master bill (SvcCBWholeBill) or
' a part bill (SvcCBPartBill). SetService must first hand over a connected SysServer, which is
' kept in G_objService and used by every database method here. lObjStatus drives saving: ClearData
' and CopyFromDB set S_OJ_NEW so SaveToDB inserts, LoadFromDB and a successful save set S_OJ_EDIT,
' and most property setters move S_OJ_EDIT to S_OJ_MODIFIED so the next SaveToDB issues an UPDATE.
' MakeToMBL and MakeToHBL load the record if needed and refuse when the target bill already
' exists. Otherwise they copy the fields across, save the new bill, copy the container rows with
' SavePreBillCon, then write the new IDs back through the properties and save again. Failures are
' reported through Boolean returns and through text collected in strErrorMsg.
Imports CalvoBex
Imports CalvoBex.SysConst
Partial Public Class SvcPreBill
    Inherits SysBaseCargo
    ''' <summary>
    ''' Record state that SaveToDB switches on: S_OJ_NEW inserts, S_OJ_MODIFIED updates, S_OJ_EDIT
    ''' writes nothing and reports success, and any other value is rejected as an error. ClearData
    ''' sets S_OJ_NEW, LoadFromDB and successful saves set S_OJ_EDIT, and ChangeObjStatus moves
    ''' S_OJ_EDIT to S_OJ_MODIFIED.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' Error text read back through ErrorMessage. Failure paths append to it with &amp;= and
    ''' ClearData leaves it alone. Text from earlier failures therefore stays in front of later text
    ''' unless a branch assigns a new message with =.
    ''' </summary>
    Private strErrorMsg As String


    ''' <summary>
    ''' Database key of the row; -1 means no row yet. ClearData, CopyFromDB and Delete leave it at
    ''' -1, LoadFromDB sets it to the loaded key, and SaveToDB sets it from the ID returned by the
    ''' insert. Unlike the data fields, changing it through its property does not mark the object
    ''' modified.
    ''' </summary>
    Private lPreBillID As Integer
    ''' <summary>
    ''' Cleared to -1. MakeToMBL treats any value above zero as proof that a master bill was already
    ''' generated and refuses to run again.
    ''' </summary>
    Private lOrderBillID As Integer
    ''' <summary>
    ''' Cleared to -1. MakeToHBL refuses to run when this is above zero, and both Make methods write
    ''' the generated bill's ID here afterwards.
    ''' </summary>
    Private lHBillID As Integer
    Private lOutID As Integer
    ''' <summary>
    ''' When this is above zero at insert time, SaveToDB passes it to InitNewPreBill before the code
    ''' is assigned and the INSERT text is built, so anything that call sets on this object goes
    ''' into the new row. ClearData sets it to -1, so a fresh object skips that call.
    ''' </summary>
    Private lVslScheduleID As Integer
    Private lVslDisSchID As Integer
    Private strPreBillCode As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private lAirSeaType As Integer
    Private lWholePartType As Integer
    Private lImExType As Integer
    Private strVessleNo As String
    Private strVessleName As String
    Private strVoyage As String
    Private dtShippingDate As Date
    Private dtCFSCutDate As Date
    Private strLoadPortNo As String
    Private strLoadPortName As String
    Private strMiddlePortNo As String
    Private strMiddlePortName As String
    Private strDeliveryPortNo As String
    Private strDeliveryPortName As String
    Private strCargoSource As String
    Private strDestination As String
    Private strCustomerNo As String
    Private strCustomerName As String
    Private strSectionName As String
    Private strContactorNo As String
    Private strContactor As String
    Private strTel As String
    Private strFax As String
    Private strEMail As String
    Private strCustomerCode As String
    Private strPriBillNote As String
    Private lQuantityCount As Integer
    Private cWeightCount As Decimal
    Private cVolumnCount As Decimal
    Private lCargoType As Integer
    Private strPackageNo As String
    Private strPackage As String
    Private strCargoNameC As String
    Private cNetWtCount As Decimal
    Private strShipper As String
    Private strConsignee As String
    Private strNotifier As String
    Private strCargoName As String
    Private strMark As String
    Private dtStockDate As Date
    Private strStkGetTime As String
    Private dtDocDate As Date
    Private lHBLType As Integer
    Private strConsigneeNo As String
    Private lCustomDestType As Integer
    Private strOrderNote As String
    Private lCustomType As Integer
    Private strCustomAgentNo As String
    Private lCommitFlag As Integer
    Private dtCommitDate As Date
    Private strPreBillNote As String
    Private lTransModeType As Integer
    Private lPayModeType As Integer
    Private lPreBillStatus As Integer
    Private strAgentNo As String
    Private strSalesNo As String
    Private strOPNo As String
    Private strCarrierNo As String
    Private strOrderAgentNo As String
    ''' <summary>
    ''' The one type code that ClearData resets to -1 instead of 0.
    ''' </summary>
    Private lOperateType As Integer
    Private strDepartmentNo As String
    Private strInvoHead As String

    ''' <summary>
    ''' This field and strMasterCode are filled only at the end of MakeToMBL and are read through
    ''' MHBLCode. LoadDataFromDB, ClearData and the SQL builders never touch them, so they keep the
    ''' values from the last MakeToMBL on this instance, even after a reload or a clear.
    ''' </summary>
    Private strOrderBillCode As String
    ''' <summary>
    ''' MakeToHBL copies this into the new part bill's BLCode. It holds a value there only if
    ''' MakeToMBL ran earlier on the same instance; otherwise the field has never been assigned.
    ''' </summary>
    Private strMasterCode As String
    Private strInvoHeadNo As String
    Private strContractCode As String
    Private dtPreETADate As Date
    Private strNotifier2 As String
    Private strPortRegionNo As String
    Private strPayAtPlace As String
    Private strHMstPayModeName As String
    Private lHBLOriCount As Integer
    Private strIssuePlaceNo As String

    ' 构造函数
    Public Sub New()
        ' A new object starts cleared, with status S_OJ_NEW, key and linked IDs at -1 and most
        ' type codes at 0. It is ready for SaveToDB to insert once SetService has supplied a
        ' connection.
        SetDefaultNew()
    End Sub

    ' 设定服务器
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The server is adopted only when it already reports a connection. On False, any
        ' G_objService stored before stays in place. Every database method in this class calls
        ' through G_objService, so this must succeed before LoadFromDB, SaveToDB, Delete or the
        ' Make methods are used.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    ' 对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigns the status directly, without ChangeObjStatus, so a caller can force any
            ' state. For example, setting S_OJ_MODIFIED on an unchanged loaded record makes the
            ' next SaveToDB issue a full UPDATE, and setting S_OJ_NEW makes it insert another row.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ' 错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ' 主键
    Public Property PreBillID() As Integer
        Get
            Return lPreBillID
        End Get
        Set(ByVal Value As Integer)
            ' Changes the key without calling ChangeObjStatus. In S_OJ_EDIT state, SaveToDB writes
            ' nothing afterwards. In S_OJ_MODIFIED state, the next UPDATE targets the new key,
            ' because GetUpdateSQL builds its WHERE clause from this field.
            lPreBillID = Value
        End Set
    End Property

    ' OrderBillID
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Every change-tracked setter has this shape: only a different value is stored, and
            ' only then is ChangeObjStatus called, so assigning the current value again leaves the
            ' status alone. Example: a loaded record (S_OJ_EDIT) with OrderBillID 15 stays
            ' S_OJ_EDIT after OrderBillID = 15, but becomes S_OJ_MODIFIED after OrderBillID = 16.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 拼箱委托正本ID
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            ' Both Make methods assign the generated bill's ID through this setter rather than the
            ' field, which is what marks a loaded record for the UPDATE that follows.
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 物流服务ID
    Public Property OutID() As Integer
        Get
            Return lOutID
        End Get
        Set(ByVal Value As Integer)
            ' OutID and VslDisSchID are loaded and saved with the row, but neither Make method
            ' passes them to the generated bill.
            If lOutID <> Value Then
                lOutID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 船期表主键
    Public Property VslScheduleID() As Integer
        Get
            Return lVslScheduleID
        End Get
        Set(ByVal Value As Integer)
            If lVslScheduleID <> Value Then
                lVslScheduleID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 出口航程表主键
    Public Property VslDisSchID() As Integer
        Get
            Return lVslDisSchID
        End Get
        Set(ByVal Value As Integer)
            If lVslDisSchID <> Value Then
                lVslDisSchID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预订舱编号
    Public Property PreBillCode() As String
        Get
            Return strPreBillCode
        End Get
        Set(ByVal Value As String)
            ' VB's <> on strings treats Nothing as an empty string, so assigning Nothing where the
            ' field holds "" counts as no change and the status stays as it is; the same holds for
            ' every String property here. A non-empty code assigned before the first save stops
            ' SetFlowNo from generating one.
            If strPreBillCode <> Value Then
                strPreBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预订舱建立日期
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Nothing here stamps this on insert, so a new record keeps 1900-01-01 unless the
            ' caller assigns a date. Dates compare by full value, time included, so assigning the
            ' same day with a different time of day counts as a change.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预订舱建立人员编号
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

    ' 最后更新日期
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            ' SaveToDB does not set the latest-update date or person. They change only when a
            ' caller assigns them or a load reads them.
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 最后更新人员编号
    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预订舱海空类型 0:空类型 10: 空运出口 20:空运进口 30:海运出口 40:海运进口
    Public Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            ' The code is stored as given and is not checked against the listed values, so any
            ' Integer is accepted and saved. Both Make methods copy it unchanged into the new
            ' bill.
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预订舱整拼箱类型 10:拼箱 20:整箱
    Public Property WholePartType() As Integer
        Get
            Return lWholePartType
        End Get
        Set(ByVal Value As Integer)
            If lWholePartType <> Value Then
                lWholePartType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预订舱国际进出口类型 10: 国际进口; 20: 国际出口;
    Public Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 船名航次编号
    Public Property VessleNo() As String
        Get
            Return strVessleNo
        End Get
        Set(ByVal Value As String)
            If strVessleNo <> Value Then
                strVessleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 船名
    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal Value As String)
            If strVessleName <> Value Then
                strVessleName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 船期表航次
    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 开航日期
    Public Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtShippingDate <> Value Then
                dtShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 截仓日期
    Public Property CFSCutDate() As Date
        Get
            Return dtCFSCutDate
        End Get
        Set(ByVal Value As Date)
            If dtCFSCutDate <> Value Then
                dtCFSCutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 装货港口编号
    Public Property LoadPortNo() As String
        Get
            Return strLoadPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadPortNo <> Value Then
                strLoadPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 装货港口名称
    Public Property LoadPortName() As String
        Get
            Return strLoadPortName
        End Get
        Set(ByVal Value As String)
            If strLoadPortName <> Value Then
                strLoadPortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 中转港口编号
    Public Property MiddlePortNo() As String
        Get
            Return strMiddlePortNo
        End Get
        Set(ByVal Value As String)
            If strMiddlePortNo <> Value Then
                strMiddlePortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 中转港口名称
    Public Property MiddlePortName() As String
        Get
            Return strMiddlePortName
        End Get
        Set(ByVal Value As String)
            If strMiddlePortName <> Value Then
                strMiddlePortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 交货港口编号
    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 交货港口名称
    Public Property DeliveryPortName() As String
        Get
            Return strDeliveryPortName
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortName <> Value Then
                strDeliveryPortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物来源 当货物的来源地点
    Public Property CargoSource() As String
        Get
            Return strCargoSource
        End Get
        Set(ByVal Value As String)
            If strCargoSource <> Value Then
                strCargoSource = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 目的地 签单公司需通知到
    Public Property Destination() As String
        Get
            Return strDestination
        End Get
        Set(ByVal Value As String)
            If strDestination <> Value Then
                strDestination = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 客户编号
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 客户名称
    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal Value As String)
            If strCustomerName <> Value Then
                strCustomerName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 客户所属部门名称
    Public Property SectionName() As String
        Get
            Return strSectionName
        End Get
        Set(ByVal Value As String)
            If strSectionName <> Value Then
                strSectionName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 联系人编号
    Public Property ContactorNo() As String
        Get
            Return strContactorNo
        End Get
        Set(ByVal Value As String)
            ' MakeToHBL passes this contact number to the part bill, while MakeToMBL passes the
            ' Contactor name field instead.
            If strContactorNo <> Value Then
                strContactorNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 联系人
    Public Property Contactor() As String
        Get
            Return strContactor
        End Get
        Set(ByVal Value As String)
            If strContactor <> Value Then
                strContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 电话
    Public Property Tel() As String
        Get
            Return strTel
        End Get
        Set(ByVal Value As String)
            If strTel <> Value Then
                strTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 传真
    Public Property Fax() As String
        Get
            Return strFax
        End Get
        Set(ByVal Value As String)
            If strFax <> Value Then
                strFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' E-Mail
    Public Property EMail() As String
        Get
            Return strEMail
        End Get
        Set(ByVal Value As String)
            If strEMail <> Value Then
                strEMail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 客户代号
    Public Property CustomerCode() As String
        Get
            Return strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预订舱备注
    Public Property PriBillNote() As String
        Get
            Return strPriBillNote
        End Get
        Set(ByVal Value As String)
            If strPriBillNote <> Value Then
                strPriBillNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 数量统计
    Public Property QuantityCount() As Integer
        Get
            Return lQuantityCount
        End Get
        Set(ByVal Value As Integer)
            If lQuantityCount <> Value Then
                lQuantityCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 重量统计
    Public Property WeightCount() As Decimal
        Get
            Return cWeightCount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores trailing zeros, so assigning 12.50 when 12.5 is stored is
            ' not a change and does not mark the record modified.
            If cWeightCount <> Value Then
                cWeightCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 体积统计
    Public Property VolumnCount() As Decimal
        Get
            Return cVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolumnCount <> Value Then
                cVolumnCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物类型
    Public Property CargoType() As Integer
        Get
            Return lCargoType
        End Get
        Set(ByVal Value As Integer)
            If lCargoType <> Value Then
                lCargoType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 包装代号
    Public Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo <> Value Then
                strPackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 包装
    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 中文货名
    Public Property CargoNameC() As String
        Get
            Return strCargoNameC
        End Get
        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 净重统计
    Public Property NetWtCount() As Decimal
        Get
            Return cNetWtCount
        End Get
        Set(ByVal Value As Decimal)
            If cNetWtCount <> Value Then
                cNetWtCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 托运人
    Public Property Shipper() As String
        Get
            Return strShipper
        End Get
        Set(ByVal Value As String)
            If strShipper <> Value Then
                strShipper = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 收货人
    Public Property Consignee() As String
        Get
            Return strConsignee
        End Get
        Set(ByVal Value As String)
            If strConsignee <> Value Then
                strConsignee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 通知人
    Public Property Notifier() As String
        Get
            Return strNotifier
        End Get
        Set(ByVal Value As String)
            If strNotifier <> Value Then
                strNotifier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 英文货名
    Public Property CargoName() As String
        Get
            Return strCargoName
        End Get
        Set(ByVal Value As String)
            If strCargoName <> Value Then
                strCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 标记
    Public Property Mark() As String
        Get
            Return strMark
        End Get
        Set(ByVal Value As String)
            If strMark <> Value Then
                strMark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 进仓日期
    Public Property StockDate() As Date
        Get
            Return dtStockDate
        End Get
        Set(ByVal Value As Date)
            If dtStockDate <> Value Then
                dtStockDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 进仓时段
    Public Property StkGetTime() As String
        Get
            Return strStkGetTime
        End Get
        Set(ByVal Value As String)
            If strStkGetTime <> Value Then
                strStkGetTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 单证装货日期
    Public Property DocDate() As Date
        Get
            Return dtDocDate
        End Get
        Set(ByVal Value As Date)
            If dtDocDate <> Value Then
                dtDocDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' HBLType
    Public Property HBLType() As Integer
        Get
            Return lHBLType
        End Get
        Set(ByVal Value As Integer)
            ' Both Make methods copy this into HBLDeliveryType, and MakeToMBL also copies it into
            ' the order bill's MBLDeliveryType.
            If lHBLType <> Value Then
                lHBLType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 收货人代号 限信用担保状况确保付款方式
    Public Property ConsigneeNo() As String
        Get
            Return strConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strConsigneeNo <> Value Then
                strConsigneeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 报关目的地类型 0:出口地报关 10:目的地报关
    Public Property CustomDestType() As Integer
        Get
            Return lCustomDestType
        End Get
        Set(ByVal Value As Integer)
            If lCustomDestType <> Value Then
                lCustomDestType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' OrderNote
    Public Property OrderNote() As String
        Get
            Return strOrderNote
        End Get
        Set(ByVal Value As String)
            If strOrderNote <> Value Then
                strOrderNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' CustomType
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

    ' 委托报关行编号
    Public Property CustomAgentNo() As String
        Get
            Return strCustomAgentNo
        End Get
        Set(ByVal Value As String)
            If strCustomAgentNo <> Value Then
                strCustomAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 委托正式提交单标记
    Public Property CommitFlag() As Integer
        Get
            Return lCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 委托正式提交单日期
    Public Property CommitDate() As Date
        Get
            Return dtCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预订舱备注
    Public Property PreBillNote() As String
        Get
            Return strPreBillNote
        End Get
        Set(ByVal Value As String)
            If strPreBillNote <> Value Then
                strPreBillNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 运输方式类型 0:CY厢到厢 10:CY场到厢 20:CY厢到场 30:CY场到场 40:CFS-CFS
    Public Property TransModeType() As Integer
        Get
            Return lTransModeType
        End Get
        Set(ByVal Value As Integer)
            If lTransModeType <> Value Then
                lTransModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 总付款方式类型 0:无类型 10:预付 20:到付 30:第三国付 40:自动付
    Public Property PayModeType() As Integer
        Get
            Return lPayModeType
        End Get
        Set(ByVal Value As Integer)
            If lPayModeType <> Value Then
                lPayModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预订舱状态代码 00:预订舱初始状态 09:预订舱判定状态  10:预订舱做成运输业务中 30:预订舱已完成 50:预订舱已取消
    Public Property PreBillStatus() As Integer
        Get
            Return lPreBillStatus
        End Get
        Set(ByVal Value As Integer)
            ' Both Make methods set this to 10 through the property after the new bill is saved.
            ' Because that goes through the setter, a loaded record moves to S_OJ_MODIFIED and the
            ' SaveToDB that follows writes the new status.
            If lPreBillStatus <> Value Then
                lPreBillStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 委托代理编号
    Public Property AgentNo() As String
        Get
            Return strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo <> Value Then
                strAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 销售员编号
    Public Property SalesNo() As String
        Get
            Return strSalesNo
        End Get
        Set(ByVal Value As String)
            ' MakeToHBL puts this into the part bill's BLSalesNo; MakeToMBL puts it into both the
            ' order bill's SalesNo and the HBill's BLSalesNo.
            If strSalesNo <> Value Then
                strSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 运行编号
    Public Property OPNo() As String
        Get
            Return strOPNo
        End Get
        Set(ByVal Value As String)
            If strOPNo <> Value Then
                strOPNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 船公司编号
    Public Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo <> Value Then
                strCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 委托方信息
    Public Property OrderAgentNo() As String
        Get
            Return strOrderAgentNo
        End Get
        Set(ByVal Value As String)
            If strOrderAgentNo <> Value Then
                strOrderAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 运行分类 0:一般货物 10:物流货物 20:报关物流货物
    Public Property OperateType() As Integer
        Get
            Return lOperateType
        End Get
        Set(ByVal Value As Integer)
            If lOperateType <> Value Then
                lOperateType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 部门编号
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            ' MakeToHBL sends this as the part bill's HDepNo, and MakeToMBL sends it as the order
            ' bill's DepartmentNo.
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 发票抬头
    Public Property InvoHead() As String
        Get
            Return strInvoHead
        End Get
        Set(ByVal Value As String)
            ' Stored and saved with the row, but neither Make method copies this, InvoHeadNo or
            ' ContractCode into the generated bill.
            If strInvoHead <> Value Then
                strInvoHead = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 发票抬头号
    Public Property InvoHeadNo() As String
        Get
            Return strInvoHeadNo
        End Get
        Set(ByVal Value As String)
            If strInvoHeadNo <> Value Then
                strInvoHeadNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 合同编号
    Public Property ContractCode() As String
        Get
            Return strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode <> Value Then
                strContractCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 预计到港日期
    Public Property PreETADate() As Date
        Get
            Return dtPreETADate
        End Get
        Set(ByVal Value As Date)
            ' Passed on only by MakeToMBL, as the order bill's PreETADate; the part bill made by
            ' MakeToHBL does not receive it.
            If dtPreETADate <> Value Then
                dtPreETADate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 通知人2
    Public Property Notifier2() As String
        Get
            Return strNotifier2
        End Get
        Set(ByVal Value As String)
            ' Passed on only by MakeToMBL, as Obj_Shipper.Notifier2; MakeToHBL does not copy it.
            If strNotifier2 <> Value Then
                strNotifier2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 区域代号
    Public Property PortRegionNo() As String
        Get
            Return strPortRegionNo
        End Get
        Set(ByVal Value As String)
            ' Used only by MakeToMBL, which sends it to Obj_Port.PortRegionNo.
            If strPortRegionNo <> Value Then
                strPortRegionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 付款地点
    Public Property PayAtPlace() As String
        Get
            Return strPayAtPlace
        End Get
        Set(ByVal Value As String)
            ' This field, IssuePlaceNo, HMstPayModeName and HBLOriCount are passed on only by
            ' MakeToHBL, into the part bill's Obj_HBill; MakeToMBL does not copy them.
            If strPayAtPlace <> Value Then
                strPayAtPlace = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 付款方式名称
    Public Property HMstPayModeName() As String
        Get
            Return strHMstPayModeName
        End Get
        Set(ByVal Value As String)
            If strHMstPayModeName <> Value Then
                strHMstPayModeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' HBL 正本份数
    Public Property HBLOriCount() As Integer
        Get
            Return lHBLOriCount
        End Get
        Set(ByVal Value As Integer)
            If lHBLOriCount <> Value Then
                lHBLOriCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 签发地编号
    Public Property IssuePlaceNo() As String
        Get
            Return strIssuePlaceNo
        End Get
        Set(ByVal Value As String)
            If strIssuePlaceNo <> Value Then
                strIssuePlaceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Default Public ReadOnly Property MHBLCode(ByVal lType As Integer) As String
        Get
            ' As the class's default property, obj(0) returns the order bill code, and any other
            ' index, such as obj(1) or obj(-1), returns the master code. Both values come only
            ' from MakeToMBL.
            If lType = 0 Then
                Return strOrderBillCode
            Else
                Return strMasterCode
            End If
        End Get
    End Property


    ' 从数据库装载
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error from here on, including a call through a G_objService that was never
        ' set, jumps to L1, which clears the object and returns False.
        On Error GoTo L1
        Dim bResult As Boolean
        Dim bLoadData As Boolean

        ' 确定唯一键
        If lKey < 0 Then
            ' A default or negative key falls back to the key already held. A cleared object holds
            ' -1, so LoadFromDB() on it returns False at the next check without setting any
            ' message.
            lKey = lPreBillID
        End If
        ' Zero passes this check and is queried as PreBillID = 0.
        If lKey < 0 Then
            Return False
        End If

        bResult = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills every data field except the key, so the key is stored only
            ' after the read succeeds. A missing row or a failed read goes to L1.
            If LoadDataFromDB(lKey) Then
                lPreBillID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful read. The fields now match the row, so the status is
        ' S_OJ_EDIT and SaveToDB writes nothing until a setter marks a change.
        lObjStatus = SysObjStatusConstants.S_OJ_EDIT
        Return bResult
L1:
        ' A failed load wipes the object, including any record it held before the call. Example:
        ' an object holding PreBillID 57 that calls LoadFromDB(99) for a missing row ends with
        ' PreBillID -1, status S_OJ_NEW and every field cleared.
        ClearData()
        ' Appends the text ErrorToString gives for the current error to any message already set,
        ' such as the no-connection text.
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ' 拷贝对象数据
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' 确定唯一键
        If lKey < 0 Then lKey = lPreBillID
        ' Copying means dropping the key and setting S_OJ_NEW. The next SaveToDB then inserts a
        ' new row with the same field values, and the source row is left as it is.
        If lKey < 0 Then
            ' 为新定义
            Return False
        End If

        ' 已装载过的数据据直接拷贝
        If lKey = lPreBillID And lObjStatus = SysObjStatusConstants.S_OJ_EDIT Then
            ' When the requested record is already loaded and unchanged, the in-memory fields are
            ' reused instead of re-read. An object in S_OJ_MODIFIED state with the same key does
            ' not take this path: it reloads from the database, and its unsaved edits are replaced
            ' by the stored values.
            lPreBillID = -1
            lObjStatus = SysObjStatusConstants.S_OJ_NEW
            Return True
        End If
        ' The copy keeps strPreBillCode, and SetFlowNo fills a code only when it is empty. The
        ' inserted copy therefore carries the same pre-bill code as its source, unless the caller
        ' changes or blanks PreBillCode first.
        If LoadFromDB(lKey) Then
            lPreBillID = -1
            lObjStatus = SysObjStatusConstants.S_OJ_NEW
            Return True
        Else
            Return False
        End If
    End Function

    ' 存入数据库
    Public Function SaveToDB() As Boolean
        Dim bResult As Boolean
        Dim strSQL As String
        On Error GoTo L1
        ' Every failing branch jumps to L1, which appends ErrorToString's text; only S_OJ_NEW,
        ' S_OJ_MODIFIED and S_OJ_EDIT can return True.
        If G_objService.DB_IsConnect() Then
            ' Example: right after LoadFromDB the status is S_OJ_EDIT, so no SQL runs and True is
            ' returned. After Tel is changed it is S_OJ_MODIFIED and the full UPDATE runs. After
            ' ClearData or CopyFromDB it is S_OJ_NEW and an INSERT runs.
            Select Case lObjStatus
                Case SysObjStatusConstants.S_OJ_NEW
                    If lVslScheduleID > 0 Then
                        ' Runs before SetFlowNo and GetInsertSQL so that whatever it sets on this
                        ' object is part of the inserted row. It is skipped when no schedule ID
                        ' above zero has been set.
                        InitNewPreBill(lVslScheduleID)
                    End If
                    ' Called on every insert, and it leaves a code that is already present
                    ' untouched.
                    SetFlowNo()
                    strSQL = GetInsertSQL()
                    ' The INSERT leaves out PreBillID; the database assigns it and DB_GetInsertID
                    ' hands it back. A result of zero or less counts as failure: the status stays
                    ' S_OJ_NEW, so a later SaveToDB tries the insert again, and lPreBillID keeps
                    ' whatever value came back.
                    lPreBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPreBillID > 0 Then
                        lObjStatus = SysObjStatusConstants.S_OJ_EDIT
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.S_OJ_MODIFIED
                    strSQL = GetUpdateSQL()
                    ' GetUpdateSQL rewrites every column from the current fields, not only the
                    ' ones changed since the load, and finds the row by lPreBillID.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.S_OJ_EDIT
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.S_OJ_EDIT
                    ' An unchanged record already matches its row, so no SQL is sent and True is
                    ' returned.
                    bResult = True
                Case Else
                    ' Any other status is refused. S_OJ_NONE is never set inside this class, only
                    ' through the ObjStatus property.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bResult
L1:
        ' A failed save leaves the field values and the status as they were, so the caller can
        ' correct the data and call SaveToDB again.
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ' 删除对象
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bResult As Boolean

        On Error GoTo L1

        ' 确定唯一键
        If lKey < 0 Then
            ' A default or negative key falls back to the held key. Unlike LoadFromDB, a missing
            ' key here sets a message. Zero is accepted and sent as PreBillID= 0.
            lKey = lPreBillID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        bResult = False
        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From SvcPreBill Where PreBillID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After the delete, the object no longer matches a row, so it goes back to
                ' S_OJ_NEW; ClearData below also resets the key to -1.
                lObjStatus = SysObjStatusConstants.S_OJ_NEW
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The current object is cleared even when lKey named a record other than the one it holds,
        ' so deleting another row by key also drops the fields held here.
        ClearData()
        Return bResult
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ' 从数据库装载数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim adoData As ADODB.Recordset
        On Error GoTo L0

        ' Selects every column of the row whose key matches. The columns are then read by name, so
        ' a renamed or dropped column raises an error that lands at L0.
        adoData = G_objService.DB_ExecSelectSQL("Select * From SvcPreBill Where PreBillID = " & lKey, False)
        ' When no row matches, False is returned without a message, and LoadFromDB then clears the
        ' object.
        If adoData.EOF Then
            ' 没有找到记录
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True
        ' Integer and Decimal columns go through SB_MyVal, text columns through SB_MyTrim, and
        ' dates through DB_MyDate. The key column is not read here, because LoadFromDB assigns
        ' lPreBillID itself after this returns True.
        lOrderBillID = G_objService.SB_MyVal(adoData.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(adoData.Fields("HBillID").Value)
        lOutID = G_objService.SB_MyVal(adoData.Fields("OutID").Value)
        lVslScheduleID = G_objService.SB_MyVal(adoData.Fields("VslScheduleID").Value)
        lVslDisSchID = G_objService.SB_MyVal(adoData.Fields("VslDisSchID").Value)
        strPreBillCode = G_objService.SB_MyTrim(adoData.Fields("PreBillCode").Value)
        dtMakingDate = G_objService.DB_MyDate(adoData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(adoData.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(adoData.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(adoData.Fields("LatestPersonNo").Value)
        lAirSeaType = G_objService.SB_MyVal(adoData.Fields("AirSeaType").Value)
        lWholePartType = G_objService.SB_MyVal(adoData.Fields("WholePartType").Value)
        lImExType = G_objService.SB_MyVal(adoData.Fields("ImExType").Value)
        strVessleNo = G_objService.SB_MyTrim(adoData.Fields("VessleNo").Value)
        strVessleName = G_objService.SB_MyTrim(adoData.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(adoData.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(adoData.Fields("ShippingDate").Value)
        dtCFSCutDate = G_objService.DB_MyDate(adoData.Fields("CFSCutDate").Value)
        strLoadPortNo = G_objService.SB_MyTrim(adoData.Fields("LoadPortNo").Value)
        strLoadPortName = G_objService.SB_MyTrim(adoData.Fields("LoadPortName").Value)
        strMiddlePortNo = G_objService.SB_MyTrim(adoData.Fields("MiddlePortNo").Value)
        strMiddlePortName = G_objService.SB_MyTrim(adoData.Fields("MiddlePortName").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(adoData.Fields("DeliveryPortNo").Value)
        strDeliveryPortName = G_objService.SB_MyTrim(adoData.Fields("DeliveryPortName").Value)
        strCargoSource = G_objService.SB_MyTrim(adoData.Fields("CargoSource").Value)
        strDestination = G_objService.SB_MyTrim(adoData.Fields("Destination").Value)
        strCustomerNo = G_objService.SB_MyTrim(adoData.Fields("CustomerNo").Value)
        strCustomerName = G_objService.SB_MyTrim(adoData.Fields("CustomerName").Value)
        strSectionName = G_objService.SB_MyTrim(adoData.Fields("SectionName").Value)
        strContactorNo = G_objService.SB_MyTrim(adoData.Fields("ContactorNo").Value)
        strContactor = G_objService.SB_MyTrim(adoData.Fields("Contactor").Value)
        strTel = G_objService.SB_MyTrim(adoData.Fields("Tel").Value)
        strFax = G_objService.SB_MyTrim(adoData.Fields("Fax").Value)
        strEMail = G_objService.SB_MyTrim(adoData.Fields("EMail").Value)
        strCustomerCode = G_objService.SB_MyTrim(adoData.Fields("CustomerCode").Value)
        strPriBillNote = G_objService.SB_MyTrim(adoData.Fields("PriBillNote").Value)
        lQuantityCount = G_objService.SB_MyVal(adoData.Fields("QuantityCount").Value)
        cWeightCount = G_objService.SB_MyVal(adoData.Fields("WeightCount").Value)
        cVolumnCount = G_objService.SB_MyVal(adoData.Fields("VolumnCount").Value)
        lCargoType = G_objService.SB_MyVal(adoData.Fields("CargoType").Value)
        strPackageNo = G_objService.SB_MyTrim(adoData.Fields("PackageNo").Value)
        strPackage = G_objService.SB_MyTrim(adoData.Fields("Package").Value)
        strCargoNameC = G_objService.SB_MyTrim(adoData.Fields("CargoNameC").Value)
        cNetWtCount = G_objService.SB_MyVal(adoData.Fields("NetWtCount").Value)
        strShipper = G_objService.SB_MyTrim(adoData.Fields("Shipper").Value)
        strConsignee = G_objService.SB_MyTrim(adoData.Fields("Consignee").Value)
        strNotifier = G_objService.SB_MyTrim(adoData.Fields("Notifier").Value)
        strCargoName = G_objService.SB_MyTrim(adoData.Fields("CargoName").Value)
        strMark = G_objService.SB_MyTrim(adoData.Fields("Mark").Value)
        dtStockDate = G_objService.DB_MyDate(adoData.Fields("StockDate").Value)
        strStkGetTime = G_objService.SB_MyTrim(adoData.Fields("StkGetTime").Value)
        dtDocDate = G_objService.DB_MyDate(adoData.Fields("DocDate").Value)
        lHBLType = G_objService.SB_MyVal(adoData.Fields("HBLType").Value)
        strConsigneeNo = G_objService.SB_MyTrim(adoData.Fields("ConsigneeNo").Value)
        lCustomDestType = G_objService.SB_MyVal(adoData.Fields("CustomDestType").Value)
        strOrderNote = G_objService.SB_MyTrim(adoData.Fields("OrderNote").Value)
        lCustomType = G_objService.SB_MyVal(adoData.Fields("CustomType").Value)
        strCustomAgentNo = G_objService.SB_MyTrim(adoData.Fields("CustomAgentNo").Value)
        lCommitFlag = G_objService.SB_MyVal(adoData.Fields("CommitFlag").Value)
        dtCommitDate = G_objService.DB_MyDate(adoData.Fields("CommitDate").Value)
        strPreBillNote = G_objService.SB_MyTrim(adoData.Fields("PreBillNote").Value)
        lTransModeType = G_objService.SB_MyVal(adoData.Fields("TransModeType").Value)
        lPayModeType = G_objService.SB_MyVal(adoData.Fields("PayModeType").Value)
        lPreBillStatus = G_objService.SB_MyVal(adoData.Fields("PreBillStatus").Value)
        strAgentNo = G_objService.SB_MyTrim(adoData.Fields("AgentNo").Value)
        strSalesNo = G_objService.SB_MyTrim(adoData.Fields("SalesNo").Value)
        strOPNo = G_objService.SB_MyTrim(adoData.Fields("OPNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(adoData.Fields("CarrierNo").Value)
        strOrderAgentNo = G_objService.SB_MyTrim(adoData.Fields("OrderAgentNo").Value)
        lOperateType = G_objService.SB_MyVal(adoData.Fields("OperateType").Value)
        strDepartmentNo = G_objService.SB_MyTrim(adoData.Fields("DepartmentNo").Value)
        strInvoHead = G_objService.SB_MyTrim(adoData.Fields("InvoHead").Value)
        strInvoHeadNo = G_objService.SB_MyTrim(adoData.Fields("InvoHeadNo").Value)
        strContractCode = G_objService.SB_MyTrim(adoData.Fields("ContractCode").Value)
        dtPreETADate = G_objService.DB_MyDate(adoData.Fields("PreETADate").Value)
        strNotifier2 = G_objService.SB_MyTrim(adoData.Fields("Notifier2").Value)
        strPortRegionNo = G_objService.SB_MyTrim(adoData.Fields("PortRegionNo").Value)
        strPayAtPlace = G_objService.SB_MyTrim(adoData.Fields("PayAtPlace").Value)
        strHMstPayModeName = G_objService.SB_MyTrim(adoData.Fields("HMstPayModeName").Value)
        lHBLOriCount = G_objService.SB_MyVal(adoData.Fields("HBLOriCount").Value)
        strIssuePlaceNo = G_objService.SB_MyTrim(adoData.Fields("IssuePlaceNo").Value)
        adoData.Close()
        Exit Function
L0:
        ' The function result was set to True before the fields were read, so an error partway
        ' through can leave some fields updated. Returning False here makes LoadFromDB clear them
        ' all.
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ' 取得更新SQL语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Builds one UPDATE that sets every data column. Integer and Decimal fields are
        ' concatenated bare, strings pass through SB_FormatSQLString and are wrapped in single
        ' quotes, and dates are formatted. Example: AirSeaType 30 appears as AirSeaType=30, and a
        ' key of 57 ends the text with Where PreBillID=57.
        strSQL = "Update SvcPreBill Set "
        strSQL &= "OrderBillID=" & lOrderBillID & ","
        strSQL &= "HBillID=" & lHBillID & ","
        strSQL &= "OutID=" & lOutID & ","
        strSQL &= "VslScheduleID=" & lVslScheduleID & ","
        strSQL &= "VslDisSchID=" & lVslDisSchID & ","
        strSQL &= "PreBillCode='" & G_objService.SB_FormatSQLString(strPreBillCode) & "',"
        ' This pattern writes a 24-hour time with seconds, so the cleared value 1900-01-01 is
        ' written as '1900-01-01 00:00:00'.
        strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= "AirSeaType=" & lAirSeaType & ","
        strSQL &= "WholePartType=" & lWholePartType & ","
        strSQL &= "ImExType=" & lImExType & ","
        strSQL &= "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL &= "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL &= "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL &= "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "CFSCutDate='" & Format(dtCFSCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "LoadPortNo='" & G_objService.SB_FormatSQLString(strLoadPortNo) & "',"
        strSQL &= "LoadPortName='" & G_objService.SB_FormatSQLString(strLoadPortName) & "',"
        strSQL &= "MiddlePortNo='" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSQL &= "MiddlePortName='" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
        strSQL &= "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL &= "DeliveryPortName='" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSQL &= "CargoSource='" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSQL &= "Destination='" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSQL &= "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL &= "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL &= "SectionName='" & G_objService.SB_FormatSQLString(strSectionName) & "',"
        strSQL &= "ContactorNo='" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL &= "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL &= "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL &= "Fax='" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL &= "EMail='" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSQL &= "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL &= "PriBillNote='" & G_objService.SB_FormatSQLString(strPriBillNote) & "',"
        strSQL &= "QuantityCount=" & lQuantityCount & ","
        strSQL &= "WeightCount=" & cWeightCount & ","
        strSQL &= "VolumnCount=" & cVolumnCount & ","
        strSQL &= "CargoType=" & lCargoType & ","
        strSQL &= "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL &= "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL &= "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL &= "NetWtCount=" & cNetWtCount & ","
        strSQL &= "Shipper='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL &= "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL &= "Notifier='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL &= "CargoName='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL &= "Mark='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL &= "StockDate='" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "StkGetTime='" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
        strSQL &= "DocDate='" & Format(dtDocDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "HBLType=" & lHBLType & ","
        strSQL &= "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL &= "CustomDestType=" & lCustomDestType & ","
        strSQL &= "OrderNote='" & G_objService.SB_FormatSQLString(strOrderNote) & "',"
        strSQL &= "CustomType=" & lCustomType & ","
        strSQL &= "CustomAgentNo='" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strSQL &= "CommitFlag=" & lCommitFlag & ","
        strSQL &= "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "PreBillNote='" & G_objService.SB_FormatSQLString(strPreBillNote) & "',"
        strSQL &= "TransModeType=" & lTransModeType & ","
        strSQL &= "PayModeType=" & lPayModeType & ","
        strSQL &= "PreBillStatus=" & lPreBillStatus & ","
        strSQL &= "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL &= "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL &= "OPNo='" & G_objService.SB_FormatSQLString(strOPNo) & "',"
        strSQL &= "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL &= "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL &= "OperateType=" & lOperateType & ","
        strSQL &= "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL &= "InvoHead='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL &= "InvoHeadNo='" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        strSQL &= "ContractCode='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL &= "PreETADate='" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "Notifier2='" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL &= "PortRegionNo='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSQL &= "PayAtPlace='" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        strSQL &= "HMstPayModeName='" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        strSQL &= "HBLOriCount=" & lHBLOriCount & ","
        ' The last assignment has no trailing comma because the WHERE clause follows directly; a
        ' column added after it would need the comma moved.
        strSQL &= "IssuePlaceNo='" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "'"
        ' lPreBillID picks the row, so it must still hold the loaded key; a value of -1 here would
        ' match no row.
        strSQL &= " Where PreBillID=" & lPreBillID
        Return strSQL
    End Function

    ' 取得Insert SQL语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column list and the Values list are built in the same order, and each value lines up
        ' with its column only by position. Adding or moving a column means changing both lists at
        ' the same place. PreBillID is left out so the database assigns it.
        strSQL = "Insert Into SvcPreBill ("
        strSQL &= "OrderBillID,"
        strSQL &= "HBillID,"
        strSQL &= "OutID,"
        strSQL &= "VslScheduleID,"
        strSQL &= "VslDisSchID,"
        strSQL &= "PreBillCode,"
        strSQL &= "MakingDate,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "LatestDate,"
        strSQL &= "LatestPersonNo,"
        strSQL &= "AirSeaType,"
        strSQL &= "WholePartType,"
        strSQL &= "ImExType,"
        strSQL &= "VessleNo,"
        strSQL &= "VessleName,"
        strSQL &= "Voyage,"
        strSQL &= "ShippingDate,"
        strSQL &= "CFSCutDate,"
        strSQL &= "LoadPortNo,"
        strSQL &= "LoadPortName,"
        strSQL &= "MiddlePortNo,"
        strSQL &= "MiddlePortName,"
        strSQL &= "DeliveryPortNo,"
        strSQL &= "DeliveryPortName,"
        strSQL &= "CargoSource,"
        strSQL &= "Destination,"
        strSQL &= "CustomerNo,"
        strSQL &= "CustomerName,"
        strSQL &= "SectionName,"
        strSQL &= "ContactorNo,"
        strSQL &= "Contactor,"
        strSQL &= "Tel,"
        strSQL &= "Fax,"
        strSQL &= "EMail,"
        strSQL &= "CustomerCode,"
        strSQL &= "PriBillNote,"
        strSQL &= "QuantityCount,"
        strSQL &= "WeightCount,"
        strSQL &= "VolumnCount,"
        strSQL &= "CargoType,"
        strSQL &= "PackageNo,"
        strSQL &= "Package,"
        strSQL &= "CargoNameC,"
        strSQL &= "NetWtCount,"
        strSQL &= "Shipper,"
        strSQL &= "Consignee,"
        strSQL &= "Notifier,"
        strSQL &= "CargoName,"
        strSQL &= "Mark,"
        strSQL &= "StockDate,"
        strSQL &= "StkGetTime,"
        strSQL &= "DocDate,"
        strSQL &= "HBLType,"
        strSQL &= "ConsigneeNo,"
        strSQL &= "CustomDestType,"
        strSQL &= "OrderNote,"
        strSQL &= "CustomType,"
        strSQL &= "CustomAgentNo,"
        strSQL &= "CommitFlag,"
        strSQL &= "CommitDate,"
        strSQL &= "PreBillNote,"
        strSQL &= "TransModeType,"
        strSQL &= "PayModeType,"
        strSQL &= "PreBillStatus,"
        strSQL &= "AgentNo,"
        strSQL &= "SalesNo,"
        strSQL &= "OPNo,"
        strSQL &= "CarrierNo,"
        strSQL &= "OrderAgentNo,"
        strSQL &= "OperateType,"
        strSQL &= "DepartmentNo,"
        strSQL &= "InvoHead,"
        strSQL &= "InvoHeadNo,"
        strSQL &= "ContractCode,"
        strSQL &= "PreETADate,"
        strSQL &= "Notifier2,"
        strSQL &= "PortRegionNo,"
        strSQL &= "PayAtPlace,"
        strSQL &= "HMstPayModeName,"
        strSQL &= "HBLOriCount,"
        strSQL &= "IssuePlaceNo"
        strSQL &= ") Values("
        ' Values are formatted as in GetUpdateSQL: bare numbers, quoted strings from
        ' SB_FormatSQLString, and dates in yyyy-MM-dd HH:mm:ss. Cleared IDs go in as -1.
        strSQL &= lOrderBillID & ","
        strSQL &= lHBillID & ","
        strSQL &= lOutID & ","
        strSQL &= lVslScheduleID & ","
        strSQL &= lVslDisSchID & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPreBillCode) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= lAirSeaType & ","
        strSQL &= lWholePartType & ","
        strSQL &= lImExType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL &= "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Format(dtCFSCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLoadPortNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLoadPortName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSectionName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPriBillNote) & "',"
        strSQL &= lQuantityCount & ","
        strSQL &= cWeightCount & ","
        strSQL &= cVolumnCount & ","
        strSQL &= lCargoType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL &= cNetWtCount & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL &= "'" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
        strSQL &= "'" & Format(dtDocDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= lHBLType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL &= lCustomDestType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strOrderNote) & "',"
        strSQL &= lCustomType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strSQL &= lCommitFlag & ","
        strSQL &= "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPreBillNote) & "',"
        strSQL &= lTransModeType & ","
        strSQL &= lPayModeType & ","
        strSQL &= lPreBillStatus & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strOPNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL &= lOperateType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL &= "'" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strNotifier2) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        strSQL &= lHBLOriCount & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "'"
        strSQL &= ")"
        Return strSQL
    End Function

    ' 数据定义初始化
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' 数据值初始化
        lObjStatus = SysObjStatusConstants.S_OJ_NEW
        ' Resets every persisted field to its empty value: the key and linked IDs to -1, most
        ' codes and counts to 0, strings to "" and dates to 1900-01-01. The status goes back to
        ' S_OJ_NEW, so the next SaveToDB inserts.
        lPreBillID = -1
        lOrderBillID = -1
        lHBillID = -1
        lOutID = -1
        lVslScheduleID = -1
        lVslDisSchID = -1
        strPreBillCode = ""
        ' The string literal converts implicitly to a Date. Each date field reset here is written
        ' by SaveToDB as '1900-01-01 00:00:00' unless a value is assigned first.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lAirSeaType = 0
        lWholePartType = 0
        lImExType = 0
        strVessleNo = ""
        strVessleName = ""
        strVoyage = ""
        dtShippingDate = "1900-01-01"
        dtCFSCutDate = "1900-01-01"
        strLoadPortNo = ""
        strLoadPortName = ""
        strMiddlePortNo = ""
        strMiddlePortName = ""
        strDeliveryPortNo = ""
        strDeliveryPortName = ""
        strCargoSource = ""
        strDestination = ""
        strCustomerNo = ""
        strCustomerName = ""
        strSectionName = ""
        strContactorNo = ""
        strContactor = ""
        strTel = ""
        strFax = ""
        strEMail = ""
        strCustomerCode = ""
        strPriBillNote = ""
        lQuantityCount = 0
        cWeightCount = 0
        cVolumnCount = 0
        lCargoType = 0
        strPackageNo = ""
        strPackage = ""
        strCargoNameC = ""
        cNetWtCount = 0
        strShipper = ""
        strConsignee = ""
        strNotifier = ""
        strCargoName = ""
        strMark = ""
        dtStockDate = "1900-01-01"
        strStkGetTime = ""
        dtDocDate = "1900-01-01"
        lHBLType = 0
        strConsigneeNo = ""
        lCustomDestType = 0
        strOrderNote = ""
        lCustomType = 0
        strCustomAgentNo = ""
        lCommitFlag = 0
        dtCommitDate = "1900-01-01"
        strPreBillNote = ""
        lTransModeType = 0
        lPayModeType = 0
        lPreBillStatus = 0
        strAgentNo = ""
        strSalesNo = ""
        strOPNo = ""
        strCarrierNo = ""
        strOrderAgentNo = ""
        strDepartmentNo = ""
        ' MakeToMBL copies OperateType unchanged into the new order bill, so a record that was
        ' never given one passes -1 there.
        lOperateType = -1
        strInvoHead = ""
        strInvoHeadNo = ""
        strContractCode = ""
        dtPreETADate = "1900-01-01"
        strNotifier2 = ""
        strPortRegionNo = ""
        strPayAtPlace = ""
        strHMstPayModeName = ""
        lHBLOriCount = 0
        strIssuePlaceNo = ""
    End Sub

    ' 设定默认新建状态
    Private Sub SetDefaultNew()
        ' Sharing ClearData makes the new-object state identical to the state after a delete or a
        ' failed load.
        ClearData()
    End Sub

    ' 改变对象状态
    Private Sub ChangeObjStatus()
        ' Only S_OJ_EDIT moves to S_OJ_MODIFIED. S_OJ_NEW must stay new so that an object edited
        ' but never saved is still inserted rather than updated. S_OJ_MODIFIED is already marked,
        ' and S_OJ_NONE is left alone, so SaveToDB still refuses it. Example: on a fresh object,
        ' setting Tel keeps S_OJ_NEW, and SaveToDB inserts.
        Select Case lObjStatus
            Case SysObjStatusConstants.S_OJ_NEW
            Case SysObjStatusConstants.S_OJ_MODIFIED
            Case SysObjStatusConstants.S_OJ_EDIT
                lObjStatus = SysObjStatusConstants.S_OJ_MODIFIED
            Case SysObjStatusConstants.S_OJ_NONE
        End Select
    End Sub

    ' 生成到拼箱委托
    Public Function MakeToHBL(Optional ByVal lKey As Integer = -1, Optional ByVal lOBLID As Integer = -1, Optional ByVal lScheduleIndex As Integer = -1) As Boolean
        Dim bResult As Boolean
        Dim bLoadData As Boolean
        Dim objHBLPart As SvcCBPartBill

        bResult = False

        ' 确定唯一键
        If lKey <= 0 Then
            ' Unlike LoadFromDB, a key of zero also falls back to the held key, and a held key of
            ' zero or below stops the method with a message.
            lKey = lPreBillID
        End If

        If lKey <= 0 Then
            strErrorMsg = "数据错误!"
            Return bResult
        End If

        ' 装载数据
        bLoadData = False
        ' A record that is already loaded and unchanged is used as it stands. Otherwise LoadFromDB
        ' reads it, which discards any unsaved edits and, on failure, clears the object.
        If lKey = lPreBillID And lObjStatus = SysObjStatusConstants.S_OJ_EDIT Then
            bLoadData = True
        Else
            If LoadFromDB(lKey) Then
                bLoadData = True
            Else
                bResult = False
                strErrorMsg = "装载数据错误!"
                GoTo L0
            End If
        End If

        ' 判定数据
        If lHBillID > 0 Then
            ' A positive HBillID means a part bill was already made from this record, and this
            ' check stops a second one. The cleared value -1 and 0 both pass.
            bResult = False
            strErrorMsg = "已经生成过分单,不允许重复生成!"
            GoTo L0
        End If

        ' 设定分单数据
        objHBLPart = New SvcCBPartBill
        ' The new part bill shares this object's server connection, so both saves go through the
        ' same G_objService. The caller's lOBLID then becomes the part bill's OrderBillID, which
        ' ties it to that order bill; the default -1 is passed through as it is.
        objHBLPart.SetService(G_objService)
        ' 订舱
        objHBLPart.Obj_HBill.OrderBillID = lOBLID        ' 订舱主键
        objHBLPart.Obj_Customer.ContactorNo = strContactorNo      ' 联系人编号
        objHBLPart.Obj_Customer.CustomerNo = strCustomerNo      ' 客户编号
        ' 客户
        objHBLPart.Obj_Customer.Tel = strTel         ' 电话
        objHBLPart.Obj_Customer.Fax = strFax         ' 传真
        objHBLPart.Obj_Customer.CustomerCode = strCustomerCode    ' 客户代号
        ' 拼箱委托正本
        objHBLPart.Obj_HBill.MakingDate = Today     ' 拼箱委托正本建立日期
        objHBLPart.Obj_HBill.HDepNo = strDepartmentNo    ' 拼箱委托正本部门编号
        objHBLPart.Obj_HBill.HBLDeliveryType = lHBLType  ' 拼箱委托正本到仓类型 0:自行到仓 10:物流到仓 20:现场提货
        objHBLPart.Obj_HBill.HBillNote = strPriBillNote   ' Boking订舱信息备注
        objHBLPart.Obj_HBill.HTransModeType = lTransModeType     ' 拼箱委托正本运输方式类型 0:CY厢到厢 10:CY场到厢 20:CY厢到场 30:CY场到场 40:CFS-CFS
        objHBLPart.Obj_HBill.HMstPayModeType = lPayModeType   ' 拼箱委托正本总付款方式类型 0:无类型 10:预付 20:到付 30:第三国付 40:自动付
        objHBLPart.Obj_HBill.HMstPayModeName = strHMstPayModeName  ' 付款方式名称
        objHBLPart.Obj_HBill.IssuePlaceNo = strIssuePlaceNo   ' 签发地编号
        objHBLPart.Obj_HBill.PayAtPlace = strPayAtPlace     ' 付款地点
        objHBLPart.Obj_HBill.BLSalesNo = strSalesNo       ' 拼箱委托正本营业员编号
        ' strMasterCode is set only by an earlier MakeToMBL on this same instance, so that is the
        ' only case in which a master code reaches the new part bill here.
        objHBLPart.Obj_HBill.BLCode = strMasterCode     ' 拼箱委托正本编号
        objHBLPart.Obj_HBill.HBLOriCount = lHBLOriCount   ' HBL 正本份数
        ' 船期表
        objHBLPart.Obj_Vslvoyage.AirSeaType = lAirSeaType      ' 船期表空运海运类型 10:空运 20:海运
        objHBLPart.Obj_Vslvoyage.ImExType = lImExType        ' 船期表国际进出口类型 10: 国际进口; 20: 国际出口;
        objHBLPart.Obj_Vslvoyage.WholePartType = lWholePartType   ' 船期表整拼箱类型 10: 整柜; 20:拼箱
        objHBLPart.Obj_Vslvoyage.VessleNo = strVessleNo      ' 船名航次编号
        objHBLPart.Obj_Vslvoyage.VessleName = strVessleName    ' 船名
        objHBLPart.Obj_Vslvoyage.Voyage = strVoyage       ' 航次
        objHBLPart.Obj_Vslvoyage.ShippingDate = dtShippingDate  ' 开航日期
        ' 数量统计
        objHBLPart.Obj_Quantity.QuantityCount = lQuantityCount  ' 数量统计
        objHBLPart.Obj_Quantity.WeightCount = cWeightCount   ' 重量统计
        objHBLPart.Obj_Quantity.VolumnCount = cVolumnCount   ' 体积统计
        objHBLPart.Obj_Quantity.CargoType = lCargoType     ' 货物类型
        objHBLPart.Obj_Quantity.PackageNo = strPackageNo    ' 包装代号
        objHBLPart.Obj_Quantity.Package = strPackage      ' 包装
        objHBLPart.Obj_Quantity.CargoNameC = strCargoNameC   ' 中文货名
        objHBLPart.Obj_Quantity.NewWtCount = cNetWtCount    ' 净重统计
        ' 托运人
        objHBLPart.Obj_Shipper.Shipper = strShipper      ' 托运人
        objHBLPart.Obj_Shipper.Consignee = strConsignee    ' 收货人
        objHBLPart.Obj_Shipper.Notifier = strNotifier     ' 通知人
        objHBLPart.Obj_Shipper.ConsigneeNo = strConsigneeNo  ' 收货人代号 限信用担保状况确保付款方式
        ' 货名
        objHBLPart.Obj_CargoName.CargoName = strCargoName    ' 英文货名
        objHBLPart.Obj_CargoName.Mark = strMark        ' 标记
        ' 进仓日期
        objHBLPart.Obj_Stock.StockDate = dtStockDate     ' 进仓日期
        objHBLPart.Obj_Stock.StkGetTime = strStkGetTime    ' 进仓时段
        ' 话单港口
        objHBLPart.Obj_Port.LoadingPortNo = strLoadPortNo    ' 装货港口编号
        objHBLPart.Obj_Port.LoadingPortName = strLoadPortName  ' 装货港口名称
        objHBLPart.Obj_Port.MiddlePortNo = strMiddlePortNo   ' 中转港口编号
        objHBLPart.Obj_Port.MiddlePortName = strMiddlePortName ' 中转港口名称
        ' The discharge port of Obj_DisVslvoyage is filled from the middle-port fields, not the
        ' delivery-port fields; MakeToMBL does the same.
        objHBLPart.Obj_DisVslvoyage.DischargePortNo = strMiddlePortNo
        objHBLPart.Obj_DisVslvoyage.DischargePortName = strMiddlePortName
        objHBLPart.Obj_Port.DeliveryPortNo = strDeliveryPortNo  ' 交货港口编号
        objHBLPart.Obj_Port.DeliveryPortName = strDeliveryPortName ' 交货港口名称
        objHBLPart.Obj_Port.CargoSource = strCargoSource     ' 货物来源 当货物的来源地点
        objHBLPart.Obj_Port.Destination = strDestination     ' 目的地 签单公司需通知到
        ' 报关信息
        objHBLPart.Obj_Custom.CustomDestType = lCustomDestType  ' 报关目的地类型 0:出口地报关 10:目的地报关
        objHBLPart.Obj_Custom.CustomType = lCustomType      ' 报关分类 10:非报关 20:保税库 30:出口加工区 40:保税物流园区
        objHBLPart.Obj_Custom.CustomAgentNo = strCustomAgentNo  ' 委托报关行编号
        ' 船期表
        objHBLPart.Obj_Vslvoyage.AgentNo = strAgentNo      ' 代理编号
        objHBLPart.Obj_Vslvoyage.CarrierNo = strCarrierNo    ' 船公司编号
        objHBLPart.Obj_Vslvoyage.OrderAgentNo = strOrderAgentNo  ' 委托方信息
        ' 保存
        If objHBLPart.SaveToDB() Then
            ' 更新数据
            SavePreBillCon(objHBLPart.Obj_HBill.OrderBillID, objHBLPart.Obj_HBill.HBillID)
            ' SavePreBillCon has already copied the container rows with the IDs read back from
            ' objHBLPart after its save. Setting the values through the properties, not the
            ' fields, is what runs ChangeObjStatus: a loaded record becomes S_OJ_MODIFIED, and
            ' SaveToDB below issues the UPDATE. Assigning the fields directly would leave
            ' S_OJ_EDIT, and nothing would be written.
            PreBillStatus = 10
            OrderBillID = objHBLPart.Obj_HBill.OrderBillID
            HBillID = objHBLPart.Obj_HBill.HBillID
            ' The method returns the result of this update. When it fails, the part bill and the
            ' container rows saved just before remain in the database.
            bResult = SaveToDB()
        End If
L0:
        ' If objHBLPart.SaveToDB fails, this record is left unchanged and False is returned, with
        ' no new message added to strErrorMsg on that path.
        Return bResult
    End Function

    ' 生成到主单
    Public Function MakeToMBL(Optional ByVal lKey As Integer = -1, Optional ByVal lScheduleIndex As Integer = -1) As Boolean
        Dim bResult As Boolean
        Dim bLoadData As Boolean
        Dim objWhole As SvcCBWholeBill
        bResult = False
        ' 确定唯一键
        If lKey <= 0 Then
            ' The key rules match MakeToHBL: zero or below falls back to the held key, and the
            ' method stops with a message if that key is not positive.
            lKey = lPreBillID
        End If

        If lKey <= 0 Then
            strErrorMsg = "数据错误!"
            Return bResult
        End If

        ' 装载数据
        bLoadData = False
        ' As in MakeToHBL, a loaded and unchanged record is reused; any other case reloads, and a
        ' failed load clears the object and returns False.
        If lKey = lPreBillID And lObjStatus = SysObjStatusConstants.S_OJ_EDIT Then
            bLoadData = True
        Else
            If LoadFromDB(lKey) Then
                bLoadData = True
            Else
                bResult = False
                strErrorMsg = "装载数据错误!"
                GoTo L0
            End If
        End If

        ' 判定数据
        If lOrderBillID > 0 Then
            ' A positive OrderBillID means a master bill already exists. MakeToHBL also writes
            ' OrderBillID, taken from its part bill's Obj_HBill, so a record whose part bill
            ' received a positive OrderBillID is refused here too.
            bResult = False
            strErrorMsg = "已经生成过主单,不允许重复生成!"
            GoTo L0
        End If

        ' 设定主单数据
        objWhole = New SvcCBWholeBill
        ' As in MakeToHBL, the new whole bill uses this object's connection for its own save.
        objWhole.SetService(G_objService)

        ' 订舱基本信息
        objWhole.Obj_OrderBill.AirSeaType = lAirSeaType ' 订舱海空运海运类型 10:海运出口 20:海运进口 30:空运出口 40:空运进口
        objWhole.Obj_OrderBill.ImExType = lImExType ' 订舱国际进出口类型 10: 国际进口; 20: 国际出口;
        objWhole.Obj_OrderBill.WholePartType = lWholePartType ' 订舱整拼箱类型 10: 整柜; 20:拼箱
        objWhole.Obj_OrderBill.VessleNo = strVessleNo ' 船名航次编号
        objWhole.Obj_OrderBill.VessleName = strVessleName ' 船名
        objWhole.Obj_OrderBill.Voyage = strVoyage ' 航次
        objWhole.Obj_OrderBill.ShippingDate = dtShippingDate ' 开航日期
        ' OrderBillNote gets strPriBillNote here and strOrderNote again further down, so the
        ' assignment of strOrderNote is the last one made.
        objWhole.Obj_OrderBill.OrderBillNote = strPriBillNote ' Boking订舱信息备注
        objWhole.Obj_OrderBill.PreETADate = dtPreETADate  ' 预计到港日期
        ' 话单港口
        objWhole.Obj_Port.LoadingPortNo = strLoadPortNo     ' 装货港口编号
        objWhole.Obj_Port.LoadingPortName = strLoadPortName  ' 装货港口名称
        objWhole.Obj_Port.MiddlePortNo = strMiddlePortNo ' 中转港口编号
        objWhole.Obj_Port.MiddlePortName = strMiddlePortName ' 中转港口名称
        objWhole.Obj_DisVslvoyage.DischargePortNo = strMiddlePortNo
        objWhole.Obj_DisVslvoyage.DischargePortName = strMiddlePortName
        objWhole.Obj_Port.DeliveryPortNo = strDeliveryPortNo ' 交货港口编号
        objWhole.Obj_Port.DeliveryPortName = strDeliveryPortName ' 交货港口名称
        objWhole.Obj_Port.CargoSource = strCargoSource ' 货物来源 当货物的来源地点
        objWhole.Obj_Port.Destination = strDestination ' 目的地 签单公司需通知到
        objWhole.Obj_Port.PortRegionNo = strPortRegionNo ' 区域代号
        ' 客户
        objWhole.Obj_Customer.CustomerNo = strCustomerNo ' 客户编号
        objWhole.Obj_Customer.Contactor = strContactor ' 联系人
        objWhole.Obj_Customer.Tel = strTel ' 电话
        objWhole.Obj_Customer.Fax = strFax ' 传真
        objWhole.Obj_Customer.CustomerCode = strCustomerCode ' 客户代号
        ' 数量统计
        objWhole.Obj_Quantity.QuantityCount = lQuantityCount  ' 数量统计
        objWhole.Obj_Quantity.WeightCount = cWeightCount ' 重量统计
        objWhole.Obj_Quantity.VolumnCount = cVolumnCount ' 体积统计
        objWhole.Obj_Quantity.CargoType = lCargoType  ' 货物类型
        objWhole.Obj_Quantity.PackageNo = strPackageNo ' 包装代号
        objWhole.Obj_Quantity.Package = strPackage ' 包装
        objWhole.Obj_Quantity.CargoNameC = strCargoNameC ' 中文货名
        objWhole.Obj_Quantity.NewWtCount = cNetWtCount ' 净重统计
        ' 托运人
        objWhole.Obj_Shipper.Shipper = strShipper ' 托运人
        objWhole.Obj_Shipper.Consignee = strConsignee ' 收货人
        objWhole.Obj_Shipper.Notifier = strNotifier ' 通知人
        objWhole.Obj_Shipper.Notifier2 = strNotifier2 ' 通知人2
        ' 货名
        objWhole.Obj_CargoName.CargoName = strCargoName ' 英文货名
        objWhole.Obj_CargoName.Mark = strMark ' 标记
        ' 进仓日期
        objWhole.Obj_Stock.StockDate = dtStockDate ' 进仓日期
        objWhole.Obj_Stock.StkGetTime = strStkGetTime ' 进仓时段
        ' lHBLType feeds both the order bill's MBLDeliveryType and the HBill's HBLDeliveryType;
        ' lPayModeType and strSalesNo are likewise copied into both parts below.
        objWhole.Obj_OrderBill.MBLDeliveryType = lHBLType     ' 拼箱委托正本到仓类型 0:自行到仓 10:物流到仓 20:现场提货
        objWhole.Obj_HBill.HBLDeliveryType = lHBLType     ' 拼箱委托到仓类型 0:自行到仓 10:物流到仓 20:现场提货
        objWhole.Obj_Shipper.ConsigneeNo = strConsigneeNo ' 收货人代号 限信用担保状况确保付款方式
        ' 报关信息
        objWhole.Obj_Custom.CustomDestType = lCustomDestType ' 报关目的地类型 0:出口地报关 10:目的地报关
        objWhole.Obj_OrderBill.OrderBillNote = strOrderNote ' 订舱委托备注
        objWhole.Obj_Custom.CustomType = lCustomType ' 报关分类 10:非报关 20:保税库 30:出口加工区 40:保税物流园区
        objWhole.Obj_Custom.CustomAgentNo = strCustomAgentNo ' 委托报关行编号
        ' 订舱主单
        objWhole.Obj_OrderBill.TransModeType = lTransModeType    ' 运输方式类型 0:CY厢到厢 10:CY场到厢 20:CY厢到场 30:CY场到场 40:CFS-CFS
        objWhole.Obj_OrderBill.MstPayModeType = lPayModeType ' 订舱主总付款方式类型 0:无类型 10:预付 20:到付 30:第三国付 40:自动付
        objWhole.Obj_HBill.HMstPayModeType = lPayModeType ' 订舱主总付款方式类型 0:无类型 10:预付 20:到付 30:第三国付 40:自动付
        objWhole.Obj_OrderBill.AgentNo = strAgentNo ' 委托代理编号
        objWhole.Obj_OrderBill.SalesNo = strSalesNo ' 销售员编号
        objWhole.Obj_HBill.BLSalesNo = strSalesNo       ' 拼箱委托正本营业员编号
        objWhole.Obj_OrderBill.OpNo = strOPNo ' 运行编号
        objWhole.Obj_OrderBill.CarrierNo = strCarrierNo ' 船公司编号
        objWhole.Obj_OrderBill.OrderAgentNo = strOrderAgentNo ' 委托方信息
        objWhole.Obj_OrderBill.OperateType = lOperateType ' 运行分类 0:一般货物 10:物流货物 20:报关物流货物
        objWhole.Obj_OrderBill.DepartmentNo = strDepartmentNo ' 部门编号
        ' 保存
        If objWhole.SaveToDB() Then
            ' 更新数据
            SavePreBillCon(objWhole.Obj_OrderBill.OrderBillID, objWhole.Obj_OrderBill.HBillID)
            PreBillStatus = 10
            OrderBillID = objWhole.Obj_OrderBill.OrderBillID
            ' Both IDs are read from Obj_OrderBill after the save, HBillID included, and are set
            ' through the properties so the following SaveToDB writes them.
            HBillID = objWhole.Obj_OrderBill.HBillID
            bResult = SaveToDB()
            ' The codes are stored after SaveToDB whatever its result, so MHBLCode reports them
            ' even when the update of this record fails.
            strOrderBillCode = objWhole.Obj_OrderBill.OrderBillCode
            strMasterCode = objWhole.Obj_HBill.MasterCode
        End If
L0:
        Return bResult
    End Function

    ' 保存PreBillCon
    Private Sub SavePreBillCon(ByVal lOBLID As Integer, ByVal lHBLID As Integer)
        Dim objPreBillCon As SvcOrderContainer
        Dim adoData As ADODB.Recordset

        ' One SvcOrderContainer is created, given this object's connection, and reused for every
        ' row below.
        objPreBillCon = New SvcOrderContainer
        objPreBillCon.SetService(G_objService)

        ' A key of zero or less has no child rows to read, so the method returns before querying.
        If lPreBillID <= 0 Then Exit Sub

        ' Each SvcPreBillCon row for this pre-bill becomes one SvcOrderContainer save tied to the
        ' new bill. Example: two rows with counts 2 and 1 produce two saves, both carrying
        ' OrderBillID lOBLID and HBillID lHBLID.
        adoData = G_objService.DB_ExecSelectSQL("Select * from SvcPreBillCon Where PreBillID=" & lPreBillID, False)
        Do While Not adoData.EOF
            ' ClearData(False) runs on the reused object before each row's values are copied in,
            ' so each save starts from that object's cleared state.
            objPreBillCon.ClearData(False)
            objPreBillCon.ContainerTypeNo = G_objService.SB_MyTrim(adoData.Fields("ContainerTypeNo").Value)
            objPreBillCon.ContainerCount = G_objService.SB_MyVal(adoData.Fields("ContainerCount").Value)
            ' 保存到OrderGoodsCon
            objPreBillCon.OrderBillID = lOBLID    ' 订舱主键
            objPreBillCon.HBillID = lHBLID       ' 订舱委托主键
            objPreBillCon.SaveToDB()
            adoData.MoveNext()
        Loop
        adoData.Close()
    End Sub


    ' 设定预订舱编号
    Private Sub SetFlowNo()
        ' Only an empty code is replaced, so a code set by the caller, by InitNewPreBill or kept
        ' by CopyFromDB stays as it is; a new code comes from FL_GenerateFlowNo with the arguments
        ' shown.
        If strPreBillCode = "" Then
            ' 取预订舱编号
            strPreBillCode = G_objService.FL_GenerateFlowNo(130, "")
        End If
    End Sub

End Class
