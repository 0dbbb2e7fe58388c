' Keeps one SvcOrderBill row in private fields and moves it to and from the database through the
' shared G_objService object, which SetService sets. A status drives the cycle. ClearData makes
' the object new, LoadFromDB marks it loaded, and a tracked setter that changes a value turns
' loaded into edit through ChangeObjStatus. SaveToDB then chooses INSERT, UPDATE or nothing from
' that status. GetInsertSQL and GetUpdateSQL build text statements from every field,
' LoadDataFromDB reads each column back through conversion helpers, and OrderBillID ties the
' object to its row.
Imports CalvoBex

''' <summary>
''' Holds one SvcOrderBill row in memory. The status tracks whether SaveToDB must insert, update or
''' do nothing, and every tracked setter changes it through ChangeObjStatus.
''' </summary>
Public Class SvcOrderBill
    Inherits SysBaseCargo

#Region "/***** 属性定义 *****/"
    '状态
    Private lObjStatus As SysConst.SysObjStatusConstants
    '错误信息
    Private strErrorMsg As String
#End Region

#Region "/***** 自身方法定义 *****/"
    ''' <summary>
    ''' Constructing the object needs no database, since SetDefaultNew only calls ClearData.
    ''' G_objService is first used by LoadFromDB, CopyFromDB, SaveToDB or Delete. A fresh object has
    ''' OrderBillID -1, so LoadFromDB() and CopyFromDB() without a key return False on it. Delete()
    ''' without a key fails with its missing-key message until a key is assigned or an insert
    ''' succeeds.
    ''' </summary>
    Sub New()
        ' A new object starts in the new state, with every field at its cleared default, so
        ' SaveToDB on it performs an INSERT.
        SetDefaultNew()
    End Sub

    '设置数据库连接    
    Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The connection is taken only if it reports itself as connected. Otherwise G_objService
        ' keeps whatever it held before, and the later database methods use that previous
        ' connection.
        If objSvc.DB_IsConnect Then
            ' All loading, saving and deleting in this object go through this one connection
            ' object. Until a connected one has been set, those methods depend on what
            ' G_objService already held.
            G_objService = objSvc
            ' True means G_objService now refers to the same object the caller passed in. The
            ' parameter is declared ByRef but is never reassigned here, so the caller's own
            ' variable is left as it was.
            Return True
        Else
            ' A rejected connection leaves strErrorMsg untouched, so ErrorMessage carries nothing
            ' about it and the Boolean result is the only report of the refusal.
            Return False
        End If
    End Function

    '状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ' SaveToDB switches on this same value, so reading it tells a caller what the next
            ' save will do. New means an INSERT, edit means an UPDATE, loaded sends nothing, and
            ' any other value returns False with an error message.
            Return lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            ' Assigning the status bypasses ChangeObjStatus entirely, so a caller can force any
            ' state. For example, setting it to new makes the next SaveToDB insert the current
            ' values as a new row.
            If lObjStatus = value Then Exit Property
            ' Example: forcing edit on an object that was never saved makes the next SaveToDB run
            ' GetUpdateSQL with OrderBillID -1. Forcing loaded on an edited object makes SaveToDB
            ' return True without sending the pending changes.
            lObjStatus = value
        End Set
    End Property

    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Read this only after a method has returned False. It keeps the last failure text
            ' until another failure replaces it.
            Return strErrorMsg
        End Get
    End Property

#End Region

#Region "/***** 数据库连接对象 *****/"
#Region "/*** 基本字段定义 ***/"
    '订单单据的流水号
    Private lOrderBillID As Integer

    ''' <summary>
    ''' Unlike the data properties, this setter never calls ChangeObjStatus, so changing the key
    ''' does not mark the object as edited. GetUpdateSQL and Delete use lOrderBillID as the row key.
    ''' Setting it on an edit object before SaveToDB therefore redirects the UPDATE to that row.
    ''' </summary>
    Property OrderBillID() As Integer
        Get
            ' The value is -1 after construction, ClearData, CopyFromDB and a successful Delete.
            ' It holds a database ID after a successful LoadFromDB or after an INSERT through
            ' SaveToDB.
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            ' No range check is made here. A negative value stops LoadFromDB(), CopyFromDB() and
            ' Delete() called without a key from reaching the database. Any value of zero or more
            ' becomes their key and the WHERE value of the next UPDATE.
            lOrderBillID = value
        End Set
    End Property

    'LS order的流水号
    Private lOMSLSOrderID As Integer


    ''' <summary>
    ''' Like the other tracked setters, a changed value marks a loaded object as edited through
    ''' ChangeObjStatus, so SaveToDB writes it.
    ''' </summary>
    Property OMSLSOrderID() As Integer
        Get
            ' ClearData sets this field to 1 rather than -1. A new object whose caller never
            ' assigns OMSLSOrderID therefore inserts a row with OMSLSOrderID 1, and assigning 1 to
            ' a fresh object counts as no change.
            Return lOMSLSOrderID
        End Get
        Set(ByVal value As Integer)
            If lOMSLSOrderID = value Then Exit Property
            lOMSLSOrderID = value
            ChangeObjStatus()
        End Set
    End Property

    '货物名，引用数据字典表
    Private lOrderCargoNameID As Integer

    Property OrderCargoNameID() As Integer
        Get
            ' After ClearData this returns -1. After a load it returns the column value as
            ' converted by SB_MyVal. Nothing in this class looks the referenced row up or checks
            ' that it exists.
            Return lOrderCargoNameID
        End Get
        Set(ByVal value As Integer)
            ' Every tracked setter follows this pattern. An assignment that does not change the
            ' value returns early, so it neither writes the field nor marks the object as edited.
            ' For the String properties, VB's = treats Nothing and "" as equal, so swapping one
            ' for the other counts as no change.
            If lOrderCargoNameID = value Then Exit Property
            lOrderCargoNameID = value
            ChangeObjStatus()
        End Set
    End Property
    '报关
    Private lOrderCustomID As Integer

    ''' <summary>
    ''' Like the other reference IDs, this value is only stored and written. Any integer, including
    ''' the cleared -1, goes unquoted into both SQL statements with no lookup of what it points to.
    ''' </summary>
    Property OrderCustomID() As Integer
        Get
            Return lOrderCustomID
        End Get
        Set(ByVal value As Integer)
            If lOrderCustomID = value Then Exit Property
            lOrderCustomID = value
            ChangeObjStatus()
        End Set
    End Property
    '客户
    Private lOrderCustomerID As Integer

    Property OrderCustomerID() As Integer
        Get
            Return lOrderCustomerID
        End Get
        Set(ByVal value As Integer)
            If lOrderCustomerID = value Then Exit Property
            lOrderCustomerID = value
            ChangeObjStatus()
        End Set
    End Property
    '数量
    Private lOrderQuantityID As Integer

    Property OrderQuantityID() As Integer
        Get
            Return lOrderQuantityID
        End Get
        Set(ByVal value As Integer)
            If lOrderQuantityID = value Then Exit Property
            lOrderQuantityID = value
            ChangeObjStatus()
        End Set
    End Property
    '子数量
    Private lOrderSubQtyID As Integer

    Property OrderSubQtyID() As Integer
        Get
            Return lOrderSubQtyID
        End Get
        Set(ByVal value As Integer)
            If lOrderSubQtyID = value Then Exit Property
            lOrderSubQtyID = value
            ChangeObjStatus()
        End Set
    End Property
    '费用
    Private lOrderProfitID As Integer

    Property OrderProfitID() As Integer
        Get
            Return lOrderProfitID
        End Get
        Set(ByVal value As Integer)
            If lOrderProfitID = value Then Exit Property
            lOrderProfitID = value
            ChangeObjStatus()
        End Set
    End Property
    '托运人
    Private lOrderShipperID As Integer

    Property OrderShipperID() As Integer
        Get
            Return lOrderShipperID
        End Get
        Set(ByVal value As Integer)
            If lOrderShipperID = value Then Exit Property
            lOrderShipperID = value
            ChangeObjStatus()
        End Set
    End Property
    'H单信息
    Private lHBillID As Integer

    Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal value As Integer)
            If lHBillID = value Then Exit Property
            lHBillID = value
            ChangeObjStatus()
        End Set
    End Property
    '航空信息
    Private lOrderAirID As Integer

    Property OrderAirID() As Integer
        Get
            Return lOrderAirID
        End Get
        Set(ByVal value As Integer)
            If lOrderAirID = value Then Exit Property
            lOrderAirID = value
            ChangeObjStatus()
        End Set
    End Property
    '海运
    Private lOrderSeaID As Integer

    Property OrderSeaID() As Integer
        Get
            Return lOrderSeaID
        End Get
        Set(ByVal value As Integer)
            If lOrderSeaID = value Then Exit Property
            lOrderSeaID = value
            ChangeObjStatus()
        End Set
    End Property
    '港口
    Private lOrderPortID As Integer

    Property OrderPortID() As Integer
        Get
            Return lOrderPortID
        End Get
        Set(ByVal value As Integer)
            If lOrderPortID = value Then Exit Property
            lOrderPortID = value
            ChangeObjStatus()
        End Set
    End Property
    '卡车单
    Private lTruckBillID As Integer

    Property TruckBillID() As Integer
        Get
            Return lTruckBillID
        End Get
        Set(ByVal value As Integer)
            If lTruckBillID = value Then Exit Property
            lTruckBillID = value
            ChangeObjStatus()
        End Set
    End Property
    '危险品
    Private lOrderDangerID As Integer

    Property OrderDangerID() As Integer
        Get
            Return lOrderDangerID
        End Get
        Set(ByVal value As Integer)
            If lOrderDangerID = value Then Exit Property
            lOrderDangerID = value
            ChangeObjStatus()
        End Set
    End Property
    '仓储
    Private lOrderStockID As Integer

    Property OrderStockID() As Integer
        Get
            Return lOrderStockID
        End Get
        Set(ByVal value As Integer)
            If lOrderStockID = value Then Exit Property
            lOrderStockID = value
            ChangeObjStatus()
        End Set
    End Property
    '船舶航次
    Private lOrderDisVslvoyageID As Integer

    Property OrderDisVslvoyageID() As Integer
        Get
            Return lOrderDisVslvoyageID
        End Get
        Set(ByVal value As Integer)
            If lOrderDisVslvoyageID = value Then Exit Property
            lOrderDisVslvoyageID = value
            ChangeObjStatus()
        End Set
    End Property

    '海运空运，0：海运，1：空运
    Private lAirSeaType As Integer

    Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal value As Integer)
            If lAirSeaType = value Then Exit Property
            lAirSeaType = value
            ChangeObjStatus()
        End Set
    End Property
    '//进口出口，0：出口，1：进口
    Private lImExType As Integer

    ''' <summary>
    ''' ClearData leaves this at 0, which the field comment reads as export. A new object saved
    ''' without setting ImExType is therefore stored with that choice.
    ''' </summary>
    Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal value As Integer)
            If lImExType = value Then Exit Property
            lImExType = value
            ChangeObjStatus()
        End Set
    End Property
    '//整散货 0：未选 1：整柜，2：散货，3：ABC
    Private lWholePartType As Integer

    ''' <summary>
    ''' The field comment lists 0 as not chosen and 1 to 3 as the real choices. ClearData's 0
    ''' therefore inserts the unchosen value, and nothing in this class stops a save in that state.
    ''' </summary>
    Property WholePartType() As Integer
        Get
            Return lWholePartType
        End Get
        Set(ByVal value As Integer)
            If lWholePartType = value Then Exit Property
            lWholePartType = value
            ChangeObjStatus()
        End Set
    End Property
    '//配送方式 0：客户自提，1：送货上门
    Private lMBLDeliveryType As Integer

    ''' <summary>
    ''' The field comment gives 0 and 1 as the two delivery choices. A cleared object inserts 0
    ''' unless the caller sets the property first, and any other integer is stored just as readily.
    ''' </summary>
    Property MBLDeliveryType() As Integer
        Get
            Return lMBLDeliveryType
        End Get
        Set(ByVal value As Integer)
            If lMBLDeliveryType = value Then Exit Property
            lMBLDeliveryType = value
            ChangeObjStatus()
        End Set
    End Property
    '总单号
    Private strOrderBillCode As String

    ''' <summary>
    ''' Nothing here checks that the code is unique or non-empty. A new object saved with its
    ''' cleared value writes an empty quoted string to OrderBillCode.
    ''' </summary>
    Property OrderBillCode() As String
        Get
            Return strOrderBillCode
        End Get
        Set(ByVal value As String)
            If strOrderBillCode = value Then Exit Property
            strOrderBillCode = value
            ChangeObjStatus()
        End Set
    End Property
    '子单号
    Private strSubOrderBillCode As String

    Property SubOrderBillCode() As String
        Get
            Return strSubOrderBillCode
        End Get
        Set(ByVal value As String)
            If strSubOrderBillCode = value Then Exit Property
            strSubOrderBillCode = value
            ChangeObjStatus()
        End Set
    End Property
    'DR号码
    Private strDRCode As String

    Property DRCode() As String
        Get
            Return strDRCode
        End Get
        Set(ByVal value As String)
            If strDRCode = value Then Exit Property
            strDRCode = value
            ChangeObjStatus()
        End Set
    End Property

    '制单时间
    Private dtMakingDate As Date

    ''' <summary>
    ''' A Date compares down to its ticks, so assigning the same day with a different time of day
    ''' counts as a change. Nothing in this class stamps a creation time, so a new object saved
    ''' without setting MakingDate stores ClearData's placeholder date.
    ''' </summary>
    Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate = value Then Exit Property
            dtMakingDate = value
            ChangeObjStatus()
        End Set
    End Property

    '制单人
    Private strMakingPersonNo As String

    Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo = value Then Exit Property
            strMakingPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    '最后操作时间
    Private dtLatestDate As Date

    ''' <summary>
    ''' SaveToDB does not refresh this value or LatestPersonNo. Both go to the database exactly as
    ''' last set or loaded, so a caller that wants the latest edit recorded must assign them before
    ''' saving.
    ''' </summary>
    Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal value As Date)
            If dtLatestDate = value Then Exit Property
            dtLatestDate = value
            ChangeObjStatus()
        End Set
    End Property
    '最后操作人
    Private strLatestPersonNo As String

    Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal value As String)
            If strLatestPersonNo = value Then Exit Property
            strLatestPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    '运输方式CTR的流水ID
    Private lTransModeType As Integer

    Property TransModeType() As Integer
        Get
            Return lTransModeType
        End Get
        Set(ByVal value As Integer)
            If lTransModeType = value Then Exit Property
            lTransModeType = value
            ChangeObjStatus()
        End Set
    End Property
    '付费模式PayMode
    Private lMstPayModeType As Integer

    Property MstPayModeType() As Integer
        Get
            Return lMstPayModeType
        End Get
        Set(ByVal value As Integer)
            If lMstPayModeType = value Then Exit Property
            lMstPayModeType = value
            ChangeObjStatus()
        End Set
    End Property
    '付费模式
    Private lSubPayModeType As Integer

    Property SubPayModeType() As Integer
        Get
            Return lSubPayModeType
        End Get
        Set(ByVal value As Integer)
            If lSubPayModeType = value Then Exit Property
            lSubPayModeType = value
            ChangeObjStatus()
        End Set
    End Property
    '代理
    Private strAgentNo As String

    Property AgentNo() As String
        Get
            Return strAgentNo
        End Get
        Set(ByVal value As String)
            If strAgentNo = value Then Exit Property
            strAgentNo = value
            ChangeObjStatus()
        End Set
    End Property
    '操作
    Private strOpNo As String

    Property OpNo() As String
        Get
            Return strOpNo
        End Get
        Set(ByVal value As String)
            If strOpNo = value Then Exit Property
            strOpNo = value
            ChangeObjStatus()
        End Set
    End Property
    '销售
    Private strSalesNo As String

    Property SalesNo() As String
        Get
            Return strSalesNo
        End Get
        Set(ByVal value As String)
            If strSalesNo = value Then Exit Property
            strSalesNo = value
            ChangeObjStatus()
        End Set
    End Property
    '船名
    Private strVessleName As String

    Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal value As String)
            If strVessleName = value Then Exit Property
            strVessleName = value
            ChangeObjStatus()
        End Set
    End Property
    'Voyage
    Private strVoyage As String

    Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal value As String)
            If strVoyage = value Then Exit Property
            strVoyage = value
            ChangeObjStatus()
        End Set
    End Property
    '船期
    Private dtShippingDate As Date

    Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal value As Date)
            If dtShippingDate = value Then Exit Property
            dtShippingDate = value
            ChangeObjStatus()
        End Set
    End Property
    '到期期限
    Private dtArriveDate As Date

    Property ArriveDate() As Date
        Get
            Return dtArriveDate
        End Get
        Set(ByVal value As Date)
            If dtArriveDate = value Then Exit Property
            dtArriveDate = value
            ChangeObjStatus()
        End Set
    End Property
    '船公司
    Private strLinerNo As String

    Property LinerNo() As String
        Get
            Return strLinerNo
        End Get
        Set(ByVal value As String)
            If strLinerNo = value Then Exit Property
            strLinerNo = value
            ChangeObjStatus()
        End Set
    End Property
    'Carrier
    Private strCarrierNo As String

    Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal value As String)
            If strCarrierNo = value Then Exit Property
            strCarrierNo = value
            ChangeObjStatus()
        End Set
    End Property
    'OrderAgent
    Private strOrderAgentNo As String

    Property OrderAgentNo() As String
        Get
            Return strOrderAgentNo
        End Get
        Set(ByVal value As String)
            If strOrderAgentNo = value Then Exit Property
            strOrderAgentNo = value
            ChangeObjStatus()
        End Set
    End Property
    '利润占比
    Private lStatusOrderBillType As Integer

    Property StatusOrderBillType() As Integer
        Get
            Return lStatusOrderBillType
        End Get
        Set(ByVal value As Integer)
            If lStatusOrderBillType = value Then Exit Property
            lStatusOrderBillType = value
            ChangeObjStatus()
        End Set
    End Property
    '部门NO
    Private strDepartmentNo As String

    Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal value As String)
            If strDepartmentNo = value Then Exit Property
            strDepartmentNo = value
            ChangeObjStatus()
        End Set
    End Property
    '订单工作单的备注，非常重要的一个字段
    Private strOrderBillNote As String

    ''' <summary>
    ''' No length limit is applied here. The whole text is passed through SB_FormatSQLString and
    ''' placed inside the quoted literal of both statements.
    ''' </summary>
    Property OrderBillNote() As String
        Get
            Return strOrderBillNote
        End Get
        Set(ByVal value As String)
            If strOrderBillNote = value Then Exit Property
            strOrderBillNote = value
            ChangeObjStatus()
        End Set
    End Property
    'MBL的备注
    Private strMBLNote As String

    Property MBLNote() As String
        Get
            Return strMBLNote
        End Get
        Set(ByVal value As String)
            If strMBLNote = value Then Exit Property
            strMBLNote = value
            ChangeObjStatus()
        End Set
    End Property
    'MBL单据是否已关闭
    Private lMBLCloseFlag As Integer

    ''' <summary>
    ''' SaveToDB does not consult this flag. A closed record can still be edited and saved through
    ''' this object.
    ''' </summary>
    Property MBLCloseFlag() As Integer
        Get
            Return lMBLCloseFlag
        End Get
        Set(ByVal value As Integer)
            If lMBLCloseFlag = value Then Exit Property
            lMBLCloseFlag = value
            ChangeObjStatus()
        End Set
    End Property
    'MBL单据关闭的操作时间
    Private dtMBLCloseDate As Date

    Property MBLCloseDate() As Date
        Get
            Return dtMBLCloseDate
        End Get
        Set(ByVal value As Date)
            If dtMBLCloseDate = value Then Exit Property
            dtMBLCloseDate = value
            ChangeObjStatus()
        End Set
    End Property
    'MBL单据关闭的操作人员NO
    Private strMBLClosePersonNo As String

    Property MBLClosePersonNo() As String
        Get
            Return strMBLClosePersonNo
        End Get
        Set(ByVal value As String)
            If strMBLClosePersonNo = value Then Exit Property
            strMBLClosePersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    '订单是否已跟完，已跟完是0，未完成是1
    Private lOverFlag As Integer

    ''' <summary>
    ''' OverFlag, OverDate and OverPersonNo are three separate setters. Setting the flag fills in
    ''' neither the date nor the person, so a caller that records completion sets all three before
    ''' SaveToDB.
    ''' </summary>
    Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal value As Integer)
            If lOverFlag = value Then Exit Property
            lOverFlag = value
            ChangeObjStatus()
        End Set
    End Property
    'MBL的跟完时间
    Private dtOverDate As Date

    Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal value As Date)
            If dtOverDate = value Then Exit Property
            dtOverDate = value
            ChangeObjStatus()
        End Set
    End Property
    'MBL跟完操作人员NO
    Private strOverPersonNo As String

    Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal value As String)
            If strOverPersonNo = value Then Exit Property
            strOverPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    '等级
    Private strClassNo As String

    Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal value As String)
            If strClassNo = value Then Exit Property
            strClassNo = value
            ChangeObjStatus()
        End Set
    End Property
    '空运的AirCarrier
    Private strAirCarrierCode As String

    Property AirCarrierCode() As String
        Get
            Return strAirCarrierCode
        End Get
        Set(ByVal value As String)
            If strAirCarrierCode = value Then Exit Property
            strAirCarrierCode = value
            ChangeObjStatus()
        End Set
    End Property
    'Vessel的Name
    Private strVessleNameC As String

    Property VessleNameC() As String
        Get
            Return strVessleNameC
        End Get
        Set(ByVal value As String)
            If strVessleNameC = value Then Exit Property
            strVessleNameC = value
            ChangeObjStatus()
        End Set
    End Property
    'OBL起票类型，提单通过队列成功与否的标记
    Private lOBLInnerType As Integer

    Property OBLInnerType() As Integer
        Get
            Return lOBLInnerType
        End Get
        Set(ByVal value As Integer)
            If lOBLInnerType = value Then Exit Property
            lOBLInnerType = value
            ChangeObjStatus()
        End Set
    End Property
    '订单单据的操作ID
    Private lOrderOperateID As Integer

    Property OrderOperateID() As Integer
        Get
            Return lOrderOperateID
        End Get
        Set(ByVal value As Integer)
            If lOrderOperateID = value Then Exit Property
            lOrderOperateID = value
            ChangeObjStatus()
        End Set
    End Property
    'VessleNO是航次的编号
    Private strVessleNo As String

    Property VessleNo() As String
        Get
            Return strVessleNo
        End Get
        Set(ByVal value As String)
            If strVessleNo = value Then Exit Property
            strVessleNo = value
            ChangeObjStatus()
        End Set
    End Property
    'Vessel的ID，对应的是船名，不是航次
    Private strVessleCode As String

    Property VessleCode() As String
        Get
            Return strVessleCode
        End Get
        Set(ByVal value As String)
            If strVessleCode = value Then Exit Property
            strVessleCode = value
            ChangeObjStatus()
        End Set
    End Property
    '港口的超期时间，不是到期时间
    Private dtPortOverDate As Date

    Property PortOverDate() As Date
        Get
            Return dtPortOverDate
        End Get
        Set(ByVal value As Date)
            If dtPortOverDate = value Then Exit Property
            dtPortOverDate = value
            ChangeObjStatus()
        End Set
    End Property
    'OBL对应的操作类型，ex：COSCO1/COSCO2/COSCO3
    Private lOperateType As Integer

    Property OperateType() As Integer
        Get
            Return lOperateType
        End Get
        Set(ByVal value As Integer)
            If lOperateType = value Then Exit Property
            lOperateType = value
            ChangeObjStatus()
        End Set
    End Property
    'OBL对应的操作结果，ex：COSTCO的截关，约定时间内截关为成功，没有截关为失败
    Private lOperateResult As Integer

    Property OperateResult() As Integer
        Get
            Return lOperateResult
        End Get
        Set(ByVal value As Integer)
            If lOperateResult = value Then Exit Property
            lOperateResult = value
            ChangeObjStatus()
        End Set
    End Property
    '航次对应SvcVslvoyage的流水号
    Private lOrderVslvoyageID As Integer

    ''' <summary>
    ''' This ID is stored independently of VessleNo, VessleCode and OrderDisVslvoyageID. Changing
    ''' one of them updates none of the others, either in memory or in the statements.
    ''' </summary>
    Property OrderVslvoyageID() As Integer
        Get
            Return lOrderVslvoyageID
        End Get
        Set(ByVal value As Integer)
            If lOrderVslvoyageID = value Then Exit Property
            lOrderVslvoyageID = value
            ChangeObjStatus()
        End Set
    End Property
    'OverCode代码的码表
    Private strOverCode As String

    Property OverCode() As String
        Get
            Return strOverCode
        End Get
        Set(ByVal value As String)
            If strOverCode = value Then Exit Property
            strOverCode = value
            ChangeObjStatus()
        End Set
    End Property
    '订单单据实际到达时间，截图：预计时间和实际时间
    Private dtTrcRealETADate As Date

    Property TrcRealETADate() As Date
        Get
            Return dtTrcRealETADate
        End Get
        Set(ByVal value As Date)
            If dtTrcRealETADate = value Then Exit Property
            dtTrcRealETADate = value
            ChangeObjStatus()
        End Set
    End Property
    '预计到港时间？？？？SvcVslvoyage里面的ETADate字段是大概时间
    Private dtTrcIssueNotiDate As Date

    Property TrcIssueNotiDate() As Date
        Get
            Return dtTrcIssueNotiDate
        End Get
        Set(ByVal value As Date)
            If dtTrcIssueNotiDate = value Then Exit Property
            dtTrcIssueNotiDate = value
            ChangeObjStatus()
        End Set
    End Property
    '进口交货时间，针对进口提单
    Private dtTrcDeVanDate As Date

    Property TrcDeVanDate() As Date
        Get
            Return dtTrcDeVanDate
        End Get
        Set(ByVal value As Date)
            If dtTrcDeVanDate = value Then Exit Property
            dtTrcDeVanDate = value
            ChangeObjStatus()
        End Set
    End Property
    '截单的问题说明
    Private strTrcMBadNote As String

    Property TrcMBadNote() As String
        Get
            Return strTrcMBadNote
        End Get
        Set(ByVal value As String)
            If strTrcMBadNote = value Then Exit Property
            strTrcMBadNote = value
            ChangeObjStatus()
        End Set
    End Property
    '是否已发电，0：为未发电，1：已发电
    Private lTrcHEDIFlag As Integer

    ''' <summary>
    ''' The field comment names only 0 and 1, yet the setter stores any integer. ClearData returns
    ''' the flag to 0, the not-yet-sent value.
    ''' </summary>
    Property TrcHEDIFlag() As Integer
        Get
            Return lTrcHEDIFlag
        End Get
        Set(ByVal value As Integer)
            If lTrcHEDIFlag = value Then Exit Property
            lTrcHEDIFlag = value
            ChangeObjStatus()
        End Set
    End Property
    '付费模式CTN的Name，对应PayMode
    Private strMstPayModeName As String

    Property MstPayModeName() As String
        Get
            Return strMstPayModeName
        End Get
        Set(ByVal value As String)
            If strMstPayModeName = value Then Exit Property
            strMstPayModeName = value
            ChangeObjStatus()
        End Set
    End Property
    '是否已在网站发布了提单，0：未发布，1：发布成功
    Private lWebMBLFlag As Integer

    ''' <summary>
    ''' WebMBLFlag, WebMBLDate and WebMBLPersonNo are independent fields. Setting the flag to 1
    ''' leaves the date at whatever it held before, such as the placeholder after ClearData.
    ''' </summary>
    Property WebMBLFlag() As Integer
        Get
            Return lWebMBLFlag
        End Get
        Set(ByVal value As Integer)
            If lWebMBLFlag = value Then Exit Property
            lWebMBLFlag = value
            ChangeObjStatus()
        End Set
    End Property

    Private dtWebMBLDate As Date

    Property WebMBLDate() As Date
        Get
            Return dtWebMBLDate
        End Get
        Set(ByVal value As Date)
            If dtWebMBLDate = value Then Exit Property
            dtWebMBLDate = value
            ChangeObjStatus()
        End Set
    End Property
    '最近的操作WebMBLDate时间，对应的人员编号
    Private strWebMBLPersonNo As String

    Property WebMBLPersonNo() As String
        Get
            Return strWebMBLPersonNo
        End Get
        Set(ByVal value As String)
            If strWebMBLPersonNo = value Then Exit Property
            strWebMBLPersonNo = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' TrcATDDate, ATDDate and ATD are three distinct columns and fields. The class copies nothing
    ''' between them, so setting one leaves the other two as they were.
    ''' </summary>
    Private dtTrcATDDate As Date

    Property TrcATDDate() As Date
        Get
            Return dtTrcATDDate
        End Get
        Set(ByVal value As Date)
            If dtTrcATDDate = value Then Exit Property
            dtTrcATDDate = value
            ChangeObjStatus()
        End Set
    End Property
    '7.7.7版新增属性 0:未锁 1:已锁定
    Private lLockFeeFlag As Integer

    ''' <summary>
    ''' Nothing in this class checks this flag. SaveToDB writes fee-related fields whether it is 0
    ''' or 1, so any lock has to be enforced by the caller.
    ''' </summary>
    Property LockFeeFlag() As Integer
        Get
            Return lLockFeeFlag
        End Get
        Set(ByVal value As Integer)
            If lLockFeeFlag = value Then Exit Property
            lLockFeeFlag = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Together with the flag and LockFeePersonNo, this is written by both SQL builders as a plain
    ''' column. Nothing sets the date or the person when LockFeeFlag changes.
    ''' </summary>
    Private dtLockFeeDate As Date

    Property LockFeeDate() As Date
        Get
            Return dtLockFeeDate
        End Get
        Set(ByVal value As Date)
            If dtLockFeeDate = value Then Exit Property
            dtLockFeeDate = value
            ChangeObjStatus()
        End Set
    End Property

    Private strLockFeePersonNo As String

    Property LockFeePersonNo() As String
        Get
            Return strLockFeePersonNo
        End Get
        Set(ByVal value As String)
            If strLockFeePersonNo = value Then Exit Property
            strLockFeePersonNo = value
            ChangeObjStatus()
        End Set
    End Property


    '7.7.9 增加内外部人员配置
    Private strOP1No As String
    Private strOP2No As String
    Private strOP3No As String
    Private strOP4No As String
    Private strOP5No As String
    Private strSubDepNo As String
    Private strSectionNo As String


    ''' <summary>
    ''' The five OP numbers, SubDepNo and SectionNo are plain text slots with no rule linking them.
    ''' An empty string means unset after ClearData, and each is trimmed by SB_MyTrim when loaded.
    ''' </summary>
    Property OP1No() As String
        Get
            Return strOP1No
        End Get
        Set(ByVal value As String)
            If strOP1No = value Then Exit Property
            strOP1No = value
            ChangeObjStatus()
        End Set
    End Property

    Property OP2No() As String
        Get
            Return strOP2No
        End Get
        Set(ByVal value As String)
            If strOP2No = value Then Exit Property
            strOP2No = value
            ChangeObjStatus()
        End Set
    End Property

    Property OP3No() As String
        Get
            Return strOP3No
        End Get
        Set(ByVal value As String)
            If strOP3No = value Then Exit Property
            strOP3No = value
            ChangeObjStatus()
        End Set
    End Property


    Property OP4No() As String
        Get
            Return strOP4No
        End Get
        Set(ByVal value As String)
            If strOP4No = value Then Exit Property
            strOP4No = value
            ChangeObjStatus()
        End Set
    End Property

    Property OP5No() As String
        Get
            Return strOP5No
        End Get
        Set(ByVal value As String)
            If strOP5No = value Then Exit Property
            strOP5No = value
            ChangeObjStatus()
        End Set
    End Property


    Property SubDepNo() As String
        Get
            Return strSubDepNo
        End Get
        Set(ByVal value As String)
            If strSubDepNo = value Then Exit Property
            strSubDepNo = value
            ChangeObjStatus()
        End Set
    End Property


    Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal value As String)
            If strSectionNo = value Then Exit Property
            strSectionNo = value
            ChangeObjStatus()
        End Set
    End Property


    Private lMOut1ID As Integer
    Private lMOut2ID As Integer
    Private lMOut3ID As Integer
    Private lVANType As Integer

    ''' <summary>
    ''' Each MOut ID is written unquoted in both statements, so the cleared -1 is stored as the
    ''' number -1, not as NULL.
    ''' </summary>
    Property MOut1ID() As Integer
        Get
            Return lMOut1ID
        End Get
        Set(ByVal value As Integer)
            If lMOut1ID = value Then Exit Property
            lMOut1ID = value
            ChangeObjStatus()
        End Set
    End Property


    Property MOut2ID() As Integer
        Get
            Return lMOut2ID
        End Get
        Set(ByVal value As Integer)
            If lMOut2ID = value Then Exit Property
            lMOut2ID = value
            ChangeObjStatus()
        End Set
    End Property


    Property MOut3ID() As Integer
        Get
            Return lMOut3ID
        End Get
        Set(ByVal value As Integer)
            If lMOut3ID = value Then Exit Property
            lMOut3ID = value
            ChangeObjStatus()
        End Set
    End Property

    Property VANType() As Integer
        Get
            Return lVANType
        End Get
        Set(ByVal value As Integer)
            If lVANType = value Then Exit Property
            lVANType = value
            ChangeObjStatus()
        End Set
    End Property
    'PreETADate
    Private dtPreETADate As Date

    Property PreETADate() As Date
        Get
            Return dtPreETADate
        End Get
        Set(ByVal value As Date)
            If dtPreETADate = value Then Exit Property
            dtPreETADate = value
            ChangeObjStatus()
        End Set
    End Property
    '7.7.9 领MBL
    Private lMTransFlag As Integer

    ''' <summary>
    ''' MTransFlag and MTransDate are independent, and setting one does not touch the other. Both
    ''' survive into a copy made with CopyFromDB, which keeps every data field and resets only the
    ''' key and status.
    ''' </summary>
    Property MTransFlag() As Integer
        Get
            Return lMTransFlag
        End Get
        Set(ByVal value As Integer)
            If lMTransFlag = value Then Exit Property
            lMTransFlag = value
            ChangeObjStatus()
        End Set
    End Property

    '7.7.10 
    Private dtMTransDate As Date

    Property MTransDate() As Date
        Get
            Return dtMTransDate
        End Get
        Set(ByVal value As Date)
            If dtMTransDate = value Then Exit Property
            dtMTransDate = value
            ChangeObjStatus()
        End Set
    End Property

    '7.9.3 
    Private strMBarCode As String

    Property MBarCode() As String
        Get
            Return strMBarCode
        End Get
        Set(ByVal value As String)
            If strMBarCode = value Then Exit Property
            strMBarCode = value
            ChangeObjStatus()
        End Set
    End Property
    '7.9.3 
    Private strBLCode As String

    Property BLCode() As String
        Get
            Return strBLCode
        End Get
        Set(ByVal value As String)
            If strBLCode = value Then Exit Property
            strBLCode = value
            ChangeObjStatus()
        End Set
    End Property
    '7.9.6 
    Private strHBLNote As String

    Property HBLNote() As String
        Get
            Return strHBLNote
        End Get
        Set(ByVal value As String)
            If strHBLNote = value Then Exit Property
            strHBLNote = value
            ChangeObjStatus()
        End Set
    End Property
    '7.9.8 HBL类型，0：电放提单，1：原本提单
    Private lHBLType As Integer

    ''' <summary>
    ''' ClearData sets 0, the first choice in the field comment. SignDate and SignPersonNo beside it
    ''' are not filled in by this setter or any other here.
    ''' </summary>
    Property HBLType() As Integer
        Get
            Return lHBLType
        End Get
        Set(ByVal value As Integer)
            If lHBLType = value Then Exit Property
            lHBLType = value
            ChangeObjStatus()
        End Set
    End Property
    '7.9.8 提单的签发时间
    Private dtSignDate As Date

    Property SignDate() As Date
        Get
            Return dtSignDate
        End Get
        Set(ByVal value As Date)
            If dtSignDate = value Then Exit Property
            dtSignDate = value
            ChangeObjStatus()
        End Set
    End Property
    '7.9.8 提单的签发人员编号
    Private strSignPersonNo As String

    Property SignPersonNo() As String
        Get
            Return strSignPersonNo
        End Get
        Set(ByVal value As String)
            If strSignPersonNo = value Then Exit Property
            strSignPersonNo = value
            ChangeObjStatus()
        End Set
    End Property
    '7.10.5
    Private dtCutOffDate As Date

    Property CutOffDate() As Date
        Get
            Return dtCutOffDate
        End Get
        Set(ByVal value As Date)
            If dtCutOffDate = value Then Exit Property
            dtCutOffDate = value
            ChangeObjStatus()
        End Set
    End Property
    '7.10.5
    Private dtCloseDate As Date

    Property CloseDate() As Date
        Get
            Return dtCloseDate
        End Get
        Set(ByVal value As Date)
            If dtCloseDate = value Then Exit Property
            dtCloseDate = value
            ChangeObjStatus()
        End Set
    End Property
    '7.10.5
    Private dtPortOffDate As Date

    Property PortOffDate() As Date
        Get
            Return dtPortOffDate
        End Get
        Set(ByVal value As Date)
            If dtPortOffDate = value Then Exit Property
            dtPortOffDate = value
            ChangeObjStatus()
        End Set
    End Property



    ''' <summary>
    ''' The eight UserDefined slots split by type: 1 to 4 are text, 5 and 6 are Decimal, and 7 and 8
    ''' are Date. Each goes through the same load helper, clear value and SQL form as other fields
    ''' of its type.
    ''' </summary>
    Private strUserDefined1 As String

    Property UserDefined1() As String
        Get
            Return strUserDefined1
        End Get
        Set(ByVal value As String)
            If strUserDefined1 = value Then Exit Property
            strUserDefined1 = value
            ChangeObjStatus()
        End Set
    End Property

    Private strUserDefined2 As String

    Property UserDefined2() As String
        Get
            Return strUserDefined2
        End Get
        Set(ByVal value As String)
            If strUserDefined2 = value Then Exit Property
            strUserDefined2 = value
            ChangeObjStatus()
        End Set
    End Property

    Private strUserDefined3 As String

    Property UserDefined3() As String
        Get
            Return strUserDefined3
        End Get
        Set(ByVal value As String)
            If strUserDefined3 = value Then Exit Property
            strUserDefined3 = value
            ChangeObjStatus()
        End Set
    End Property

    Private strUserDefined4 As String

    Property UserDefined4() As String
        Get
            Return strUserDefined4
        End Get
        Set(ByVal value As String)
            If strUserDefined4 = value Then Exit Property
            strUserDefined4 = value
            ChangeObjStatus()
        End Set
    End Property

    Private cUserDefined5 As Decimal

    ''' <summary>
    ''' Decimal equality ignores trailing zeros, so assigning 1.00 while the field holds 1.0 counts
    ''' as no change. That assignment does not mark a loaded object as edited.
    ''' </summary>
    Property UserDefined5() As Decimal
        Get
            Return cUserDefined5
        End Get
        Set(ByVal value As Decimal)
            If cUserDefined5 = value Then Exit Property
            cUserDefined5 = value
            ChangeObjStatus()
        End Set
    End Property

    Private cUserDefined6 As Decimal

    Property UserDefined6() As Decimal
        Get
            Return cUserDefined6
        End Get
        Set(ByVal value As Decimal)
            If cUserDefined6 = value Then Exit Property
            cUserDefined6 = value
            ChangeObjStatus()
        End Set
    End Property

    Private dtUserDefined7 As Date

    ''' <summary>
    ''' Date equality includes the time. Replacing midnight with 08:30 on the same day therefore
    ''' marks a loaded object as edited.
    ''' </summary>
    Property UserDefined7() As Date
        Get
            Return dtUserDefined7
        End Get
        Set(ByVal value As Date)
            If dtUserDefined7 = value Then Exit Property
            dtUserDefined7 = value
            ChangeObjStatus()
        End Set
    End Property

    Private dtUserDefined8 As Date

    Property UserDefined8() As Date
        Get
            Return dtUserDefined8
        End Get
        Set(ByVal value As Date)
            If dtUserDefined8 = value Then Exit Property
            dtUserDefined8 = value
            ChangeObjStatus()
        End Set
    End Property

#End Region '7.10.5 增加5,6,7,8 四个自定义属性

#Region "/*** 扩展字段定义 ***/"
    'OrderCusQtyID
    Private lOrderCusQtyID As Integer

    ''' <summary>
    ''' This is cleared to -1 like the other reference IDs, loaded through SB_MyVal, and written
    ''' unquoted in both statements.
    ''' </summary>
    Property OrderCusQtyID() As Integer
        Get
            Return lOrderCusQtyID
        End Get
        Set(ByVal value As Integer)
            If lOrderCusQtyID = value Then Exit Property
            lOrderCusQtyID = value
            ChangeObjStatus()
        End Set
    End Property

    'EditTimeStamp
    Private lEditTimeStamp As Integer

    ''' <summary>
    ''' This class never increments this value. It is loaded, stored and written back exactly as the
    ''' caller set it, so no concurrency check happens here.
    ''' </summary>
    Property EditTimeStamp() As Integer
        Get
            Return lEditTimeStamp
        End Get
        Set(ByVal value As Integer)
            If lEditTimeStamp = value Then Exit Property
            lEditTimeStamp = value
            ChangeObjStatus()
        End Set
    End Property

    'YFWH
    Private strWearHouseNo As String

    Property WearHouseNo() As String
        Get
            Return strWearHouseNo
        End Get
        Set(ByVal value As String)
            If strWearHouseNo = value Then Exit Property
            strWearHouseNo = value
            ChangeObjStatus()
        End Set
    End Property

    '7.9.6 
    'ATD日期
    Private dtATDDate As Date

    Property ATDDate() As Date
        Get
            Return dtATDDate
        End Get
        Set(ByVal value As Date)
            If dtATDDate = value Then Exit Property
            dtATDDate = value
            ChangeObjStatus()
        End Set
    End Property
    'ATA日期
    Private dtATADate As Date

    Property ATADate() As Date
        Get
            Return dtATADate
        End Get
        Set(ByVal value As Date)
            If dtATADate = value Then Exit Property
            dtATADate = value
            ChangeObjStatus()
        End Set
    End Property

    '7.10.5
    Private lFCLFlag As Integer

    ''' <summary>
    ''' This flag is kept apart from WholePartType. Nothing here derives one from the other, so a
    ''' caller must keep the two consistent.
    ''' </summary>
    Property FCLFlag() As Integer
        Get
            Return lFCLFlag
        End Get
        Set(ByVal value As Integer)
            If lFCLFlag = value Then Exit Property
            lFCLFlag = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' This field is separate from AgentNo, OrderAgentNo, CusAgentNo and OPAgentNo. Each of these
    ''' five text fields has its own column, and none is copied into another.
    ''' </summary>
    Private strBookingAgentNo As String

    Property BookingAgentNo() As String
        Get
            Return strBookingAgentNo
        End Get
        Set(ByVal value As String)
            If strBookingAgentNo = value Then Exit Property
            strBookingAgentNo = value
            ChangeObjStatus()
        End Set
    End Property

    Private strOBLFeeNote As String

    Property OBLFeeNote() As String
        Get
            Return strOBLFeeNote
        End Get
        Set(ByVal value As String)
            If strOBLFeeNote = value Then Exit Property
            strOBLFeeNote = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' ATD and ATA are separate from ATDDate and ATADate. The four dates are loaded, cleared and
    ''' written independently of one another.
    ''' </summary>
    Private dtATD As Date

    Property ATD() As Date
        Get
            Return dtATD
        End Get
        Set(ByVal value As Date)
            If dtATD = value Then Exit Property
            dtATD = value
            ChangeObjStatus()
        End Set
    End Property

    Private dtATA As Date

    Property ATA() As Date
        Get
            Return dtATA
        End Get
        Set(ByVal value As Date)
            If dtATA = value Then Exit Property
            dtATA = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' SureQty, PreQty, PreWT, PreVol and PreFeeWeightCount are Decimal and clear to 0. Nothing
    ''' here computes one from another, so quantities, weight and volume are stored exactly as the
    ''' caller gives them.
    ''' </summary>
    Private cSureQty As Decimal

    Property SureQty() As Decimal
        Get
            Return cSureQty
        End Get
        Set(ByVal value As Decimal)
            If cSureQty = value Then Exit Property
            cSureQty = value
            ChangeObjStatus()
        End Set
    End Property

    Private cPreQty As Decimal

    Property PreQty() As Decimal
        Get
            Return cPreQty
        End Get
        Set(ByVal value As Decimal)
            If cPreQty = value Then Exit Property
            cPreQty = value
            ChangeObjStatus()
        End Set
    End Property

    Private cPreWT As Decimal

    Property PreWT() As Decimal
        Get
            Return cPreWT
        End Get
        Set(ByVal value As Decimal)
            If cPreWT = value Then Exit Property
            cPreWT = value
            ChangeObjStatus()
        End Set
    End Property

    Private cPreVol As Decimal

    Property PreVol() As Decimal
        Get
            Return cPreVol
        End Get
        Set(ByVal value As Decimal)
            If cPreVol = value Then Exit Property
            cPreVol = value
            ChangeObjStatus()
        End Set
    End Property

    Private lPreFlag As Integer

    Property PreFlag() As Integer
        Get
            Return lPreFlag
        End Get
        Set(ByVal value As Integer)
            If lPreFlag = value Then Exit Property
            lPreFlag = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' IOType is kept apart from ImExType. The class stores both and relates neither to the other.
    ''' </summary>
    Private lIOType As Integer

    Property IOType() As Integer
        Get
            Return lIOType
        End Get
        Set(ByVal value As Integer)
            If lIOType = value Then Exit Property
            lIOType = value
            ChangeObjStatus()
        End Set
    End Property

    Private lPlanFlag As Integer

    Property PlanFlag() As Integer
        Get
            Return lPlanFlag
        End Get
        Set(ByVal value As Integer)
            If lPlanFlag = value Then Exit Property
            lPlanFlag = value
            ChangeObjStatus()
        End Set
    End Property

    Private lDeleteFlag As Integer

    ''' <summary>
    ''' This class never reads this flag. LoadFromDB, SaveToDB and Delete behave the same whether it
    ''' is 0 or 1.
    ''' </summary>
    Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal value As Integer)
            If lDeleteFlag = value Then Exit Property
            lDeleteFlag = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Setting DeleteFlag fills in neither this date nor DeletePersonNo. A caller marking a row as
    ''' deleted sets all three and then calls SaveToDB, which sends them as an ordinary UPDATE.
    ''' </summary>
    Private dtDeleteDate As Date

    Property DeleteDate() As Date
        Get
            Return dtDeleteDate
        End Get
        Set(ByVal value As Date)
            If dtDeleteDate = value Then Exit Property
            dtDeleteDate = value
            ChangeObjStatus()
        End Set
    End Property

    Private strDeletePersonNo As String

    Property DeletePersonNo() As String
        Get
            Return strDeletePersonNo
        End Get
        Set(ByVal value As String)
            If strDeletePersonNo = value Then Exit Property
            strDeletePersonNo = value
            ChangeObjStatus()
        End Set
    End Property

    Private cPreFeeWeightCount As Decimal

    Property PreFeeWeightCount() As Decimal
        Get
            Return cPreFeeWeightCount
        End Get
        Set(ByVal value As Decimal)
            If cPreFeeWeightCount = value Then Exit Property
            cPreFeeWeightCount = value
            ChangeObjStatus()
        End Set
    End Property

    Private lSingleType As Integer

    Property SingleType() As Integer
        Get
            Return lSingleType
        End Get
        Set(ByVal value As Integer)
            If lSingleType = value Then Exit Property
            lSingleType = value
            ChangeObjStatus()
        End Set
    End Property

    Private strTurnoffNo As String

    Property TurnoffNo() As String
        Get
            Return strTurnoffNo
        End Get
        Set(ByVal value As String)
            If strTurnoffNo = value Then Exit Property
            strTurnoffNo = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' The customer-side agent block, CusAgentNo through CusAgentMail, matches the OPAgent block
    ''' below it field for field. Each field is stored in its own column with no copying between the
    ''' two blocks.
    ''' </summary>
    Private strCusAgentNo As String

    Property CusAgentNo() As String
        Get
            Return strCusAgentNo
        End Get
        Set(ByVal value As String)
            If strCusAgentNo = value Then Exit Property
            strCusAgentNo = value
            ChangeObjStatus()
        End Set
    End Property

    Private strCusLinkManNo As String

    Property CusLinkManNo() As String
        Get
            Return strCusLinkManNo
        End Get
        Set(ByVal value As String)
            If strCusLinkManNo = value Then Exit Property
            strCusLinkManNo = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Phone and mail values are free text. No format check is made, and SB_MyTrim trims them on
    ''' load.
    ''' </summary>
    Private strCusAgentTel As String

    Property CusAgentTel() As String
        Get
            Return strCusAgentTel
        End Get
        Set(ByVal value As String)
            If strCusAgentTel = value Then Exit Property
            strCusAgentTel = value
            ChangeObjStatus()
        End Set
    End Property

    Private strCusAgentQQ As String

    Property CusAgentQQ() As String
        Get
            Return strCusAgentQQ
        End Get
        Set(ByVal value As String)
            If strCusAgentQQ = value Then Exit Property
            strCusAgentQQ = value
            ChangeObjStatus()
        End Set
    End Property

    Private strCusAgentMail As String

    Property CusAgentMail() As String
        Get
            Return strCusAgentMail
        End Get
        Set(ByVal value As String)
            If strCusAgentMail = value Then Exit Property
            strCusAgentMail = value
            ChangeObjStatus()
        End Set
    End Property

    Private strOPAgentNo As String

    Property OPAgentNo() As String
        Get
            Return strOPAgentNo
        End Get
        Set(ByVal value As String)
            If strOPAgentNo = value Then Exit Property
            strOPAgentNo = value
            ChangeObjStatus()
        End Set
    End Property

    Private strOPLinkManNo As String

    Property OPLinkManNo() As String
        Get
            Return strOPLinkManNo
        End Get
        Set(ByVal value As String)
            If strOPLinkManNo = value Then Exit Property
            strOPLinkManNo = value
            ChangeObjStatus()
        End Set
    End Property

    Private strOPAgentTel As String

    Property OPAgentTel() As String
        Get
            Return strOPAgentTel
        End Get
        Set(ByVal value As String)
            If strOPAgentTel = value Then Exit Property
            strOPAgentTel = value
            ChangeObjStatus()
        End Set
    End Property

    Private strOPAgentQQ As String

    Property OPAgentQQ() As String
        Get
            Return strOPAgentQQ
        End Get
        Set(ByVal value As String)
            If strOPAgentQQ = value Then Exit Property
            strOPAgentQQ = value
            ChangeObjStatus()
        End Set
    End Property

    Private strOPAgentMail As String

    Property OPAgentMail() As String
        Get
            Return strOPAgentMail
        End Get
        Set(ByVal value As String)
            If strOPAgentMail = value Then Exit Property
            strOPAgentMail = value
            ChangeObjStatus()
        End Set
    End Property
    '7.10.5

#End Region

#End Region

#Region "/***** 对象的方法 *****/"
    'load
    Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative or omitted key means "reload the current record". Zero is not rejected here;
        ' it only fails if no row has OrderBillID 0.
        If lKey < 0 Then lKey = lOrderBillID
        ' This is reached only when no key was passed and the object has no key yet, as after
        ' ClearData sets -1. The fields are left as they are, unlike the failed-load branch below,
        ' which clears them.
        If lKey < 0 Then Return False
        ' Example: with the object holding row 57, LoadFromDB(12) reads row 12, sets OrderBillID
        ' to 12 and marks it loaded. A later LoadFromDB() rereads row 12 and discards any unsaved
        ' edits made in between.
        If LoadDataFromDB(lKey) = True Then
            ' The key is copied only after the read succeeds, because LoadDataFromDB fills the
            ' data fields but never assigns lOrderBillID itself.
            lOrderBillID = lKey
            ' After a load the status is the loaded state. A SaveToDB straight after LoadFromDB
            ' therefore writes nothing unless a setter changed a value. It also means CopyFromDB
            ' right after LoadFromDB takes its shortcut, not the reload path.
            lObjStatus = SysConst.SysObjStatusConstants.enmObjStatusIsLoad
            Return True
        Else
            ' A failed read clears the whole object, including setting OrderBillID back to -1 and
            ' the status to new. What the caller held before the call is lost.
            ClearData()
            Return False
        End If
    End Function

    'copy
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' This follows the same key rules as LoadFromDB: a negative argument means the current
        ' key, and a negative current key returns False without changing anything.
        If lKey < 0 Then lKey = lOrderBillID
        If lKey < 0 Then Return False
        ' This shortcut applies only when the object already holds the requested row in the saved
        ' state, which LoadFromDB sets after a read and SaveToDB after a successful insert or
        ' update. It skips the database
        ' read and just flips the status to new, so the next SaveToDB inserts a second row built
        ' from the values in memory. OrderBillID is reset to -1, as on the reload path, so the copy
        ' no longer points at the source row.
        If lKey = lOrderBillID And lObjStatus = SysConst.SysObjStatusConstants.enmObjStatusIsLoad Then
            ' Example: after LoadFromDB(57), CopyFromDB(57) takes this path. The fields keep row
            ' 57's values and OrderBillID becomes -1. A SaveToDB then inserts those values under
            ' whatever new ID DB_GetInsertID returns, and row 57 is left untouched.
            lOrderBillID = -1
            lObjStatus = SysConst.SysObjStatusConstants.enmObjStatusIsNew
            ' True here means no database call was made. A row removed from the table since the
            ' load is not noticed, and the copy is built from memory alone.
            Return True
        Else
            ' LoadFromDB leaves the status as loaded. The next two lines then turn the record into
            ' an unsaved copy, so SaveToDB inserts it instead of updating the source row.
            If LoadFromDB(lKey) = True Then
                ' -1 marks the copy as having no database row. Delete and LoadFromDB called
                ' without a key on it will return False until SaveToDB assigns the new ID.
                lOrderBillID = -1
                ' These two assignments match the shortcut branch, so both paths end with the
                ' row's field values, no key and the new status.
                lObjStatus = SysConst.SysObjStatusConstants.enmObjStatusIsNew
                Return True
            Else
                ' When LoadFromDB fails it has already cleared the object, so a failed copy leaves
                ' an empty new record, not the previous contents.
                Return False
            End If
        End If
    End Function

    'save
    Function SaveToDB() As Boolean
        ' The statement is built before the Try only so the variable exists in both branches. Any
        ' exception from GetInsertSQL, GetUpdateSQL or the database call is still caught below.
        Dim strSQL As String = String.Empty
        ' Every False return from this method comes with a message in strErrorMsg: the insert,
        ' update and status branches each set one, and the Catch stores ex.Message.
        Try
            ' The status chooses the statement. New inserts, edit updates, loaded writes nothing.
            ' Anything else, including the delete state, is refused.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.enmObjStatusIsNew
                    ' GetInsertSQL reads every field as it stands. A new object whose setters were
                    ' never called inserts the ClearData values, such as -1 for most reference IDs
                    ' and '1900-01-01 00:00:00' for the dates.
                    strSQL = GetInsertSQL()
                    ' The insert statement omits OrderBillID, so the key comes only from
                    ' DB_GetInsertID. Any result of zero or below counts as failure. In that case
                    ' lOrderBillID keeps that returned value, the status stays new, and calling
                    ' SaveToDB again tries the insert again.
                    lOrderBillID = G_objService.DB_GetInsertID(strSQL, False)
                    ' The check is "greater than zero", so an ID of 0 returned by the database is
                    ' treated as a failed insert.
                    If lOrderBillID > 0 Then
                        ' After an insert the object counts as saved. The first setter that
                        ' changes a value then moves it to edit, so the following SaveToDB issues
                        ' an UPDATE against the new ID.
                        lObjStatus = SysConst.SysObjStatusConstants.enmObjStatusIsLoad
                        ' Worked trace: a new object saved when DB_GetInsertID returns 58 ends
                        ' with OrderBillID 58 and the loaded status. An immediate second SaveToDB
                        ' takes the loaded branch and sends nothing.
                        Return True
                    Else
                        ' The message is fixed text. Database detail reaches ErrorMessage only
                        ' when DB_GetInsertID throws and the Catch records ex.Message.
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                ' Example: LoadFromDB(57), then setting DRCode to a new value, then SaveToDB
                ' arrives here. It sends one UPDATE whose WHERE clause ends in OrderBillID =57.
                Case SysConst.SysObjStatusConstants.enmObjStatusIsEdit
                    strSQL = GetUpdateSQL()
                    ' A failed update leaves the status at edit and the fields unchanged. A later
                    ' SaveToDB rebuilds the same statement from them and tries again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' Success depends only on DB_ExecUpdateSQL returning True. An UPDATE whose
                        ' WHERE clause matches no row can still be reported as saved.
                        lObjStatus = SysConst.SysObjStatusConstants.enmObjStatusIsLoad
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' A loaded object has no pending changes, so saving is a successful no-op that
                ' sends nothing to the database.
                Case SysConst.SysObjStatusConstants.enmObjStatusIsLoad
                    Return True
                ' This branch covers the delete state and any value forced through the ObjStatus
                ' setter that is not new, edit or loaded.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' strErrorMsg is assigned only on failure paths and is never cleared on success.
            ' ErrorMessage can still hold an older message after a later call returned True.
            strErrorMsg = ex.Message
            ' The status is not changed on an exception, and on the insert path lOrderBillID is
            ' not assigned when DB_GetInsertID throws. The object keeps its pending insert or
            ' update, and SaveToDB can be called again.
            Return False
        End Try
    End Function

    'del
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String = String.Empty
        ' The key rule matches LoadFromDB: a negative argument falls back to the current ID. A
        ' new, unsaved object therefore cannot be deleted without an explicit key.
        If lKey < 0 Then lKey = lOrderBillID
        ' A key supplied neither as an argument nor on the object is reported through
        ' ErrorMessage, unlike LoadFromDB, which returns False silently.
        If lKey < 0 Then
            ' The message is set before returning so that ErrorMessage explains the refusal.
            ' Nothing is read or deleted on this path.
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' The row is read before the delete so that a missing key is reported as an error instead
        ' of deleting nothing. This read overwrites every data field except the status, and
        ' OrderBillID follows them, so after a failed delete the object holds that row under its
        ' own key.
        If LoadDataFromDB(lKey) = False Then
            ' LoadDataFromDB returns False both when no row matches and when the query or a column
            ' read throws, so this one message covers both. The exception text itself goes only to
            ' the debug log.
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' Example: on an object holding row 57, Delete(12) reads row 12 first. If the DELETE that
        ' follows fails or throws, the object holds row 12's fields with OrderBillID 12, not 57.
        lOrderBillID = lKey
        ' This is a physical delete of one row by key. DeleteFlag, DeleteDate and DeletePersonNo
        ' are neither read nor set here, so marking a record as deleted is left to those
        ' properties and SaveToDB.
        strSQL = "Delete From SvcOrderBill Where OrderBillID= " & lKey
        ' Example: Delete(57) sends Delete From SvcOrderBill Where OrderBillID= 57. The key is a
        ' non-negative Integer at this point, so the statement ends in plain digits.
        Try
            ' Success is judged only by the return value of DB_ExecUpdateSQL. The number of rows
            ' removed is not checked, though the read just before found the row at that moment.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' ClearData also sets the new state and resets OrderBillID to -1. Afterwards the
                ' object is an empty new record, and SaveToDB would insert a blank row.
                lObjStatus = SysConst.SysObjStatusConstants.enmObjStatusIsNew
                ClearData()
                ' A successful Delete leaves OrderBillID at -1. Calling Delete() again without a
                ' key therefore fails with the missing-key message and does not touch the
                ' database.
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            ' An exception from the DELETE leaves the fields and key from the preceding read in
            ' place. Only ErrorMessage records what went wrong.
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    'load data
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' The DataTable is local and used only to copy values into fields. Later property reads
        ' never go back to it.
        Dim dtb As DataTable
        Try
            ' Example: key 57 produces Select * From SvcOrderBill Where OrderBillID= 57. Because
            ' every column is fetched, columns that no line below names are read but ignored.
            dtb = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderBill Where OrderBillID= " & lKey, False)
            ' If no table or no matching row comes back, the method returns before touching any
            ' field, so the caller's values survive.
            If dtb Is Nothing Then Return False
            ' A query that succeeds but finds nothing is reported the same way as a failed query:
            ' both return False with no message.
            If dtb.Rows.Count = 0 Then Return False

            ' Only the first row is read. OrderBillID is the key used in the WHERE clause, so at
            ' most one row is expected. A missing column makes the DataRow indexer throw, which
            ' the Catch below turns into a False return. Fields assigned before the failing column
            ' keep their new values.
            lOMSLSOrderID = G_objService.SB_MyVal(dtb.Rows(0)("OMSLSOrderID"))
            lOrderCargoNameID = G_objService.SB_MyVal(dtb.Rows(0)("OrderCargoNameID"))
            lOrderCustomID = G_objService.SB_MyVal(dtb.Rows(0)("OrderCustomID"))
            lOrderCustomerID = G_objService.SB_MyVal(dtb.Rows(0)("OrderCustomerID"))
            lOrderQuantityID = G_objService.SB_MyVal(dtb.Rows(0)("OrderQuantityID"))
            lOrderSubQtyID = G_objService.SB_MyVal(dtb.Rows(0)("OrderSubQtyID"))
            lOrderProfitID = G_objService.SB_MyVal(dtb.Rows(0)("OrderProfitID"))
            lOrderShipperID = G_objService.SB_MyVal(dtb.Rows(0)("OrderShipperID"))
            lHBillID = G_objService.SB_MyVal(dtb.Rows(0)("HBillID"))
            lOrderAirID = G_objService.SB_MyVal(dtb.Rows(0)("OrderAirID"))
            lOrderSeaID = G_objService.SB_MyVal(dtb.Rows(0)("OrderSeaID"))
            lOrderPortID = G_objService.SB_MyVal(dtb.Rows(0)("OrderPortID"))
            lTruckBillID = G_objService.SB_MyVal(dtb.Rows(0)("TruckBillID"))
            lOrderDangerID = G_objService.SB_MyVal(dtb.Rows(0)("OrderDangerID"))
            lOrderStockID = G_objService.SB_MyVal(dtb.Rows(0)("OrderStockID"))
            lOrderDisVslvoyageID = G_objService.SB_MyVal(dtb.Rows(0)("OrderDisVslvoyageID"))
            ' The type codes are read as numbers with no range check. A stored 5 for AirSeaType
            ' loads as 5 even though the field comment lists only 0 and 1.
            lAirSeaType = G_objService.SB_MyVal(dtb.Rows(0)("AirSeaType"))
            lImExType = G_objService.SB_MyVal(dtb.Rows(0)("ImExType"))
            lWholePartType = G_objService.SB_MyVal(dtb.Rows(0)("WholePartType"))
            lMBLDeliveryType = G_objService.SB_MyVal(dtb.Rows(0)("MBLDeliveryType"))
            ' SB_MyTrim is applied to every text column on load. Values saved with leading or
            ' trailing blanks come back trimmed, and the next setter comparison is made against
            ' the trimmed text.
            strOrderBillCode = G_objService.SB_MyTrim(dtb.Rows(0)("OrderBillCode"))
            strSubOrderBillCode = G_objService.SB_MyTrim(dtb.Rows(0)("SubOrderBillCode"))
            strDRCode = G_objService.SB_MyTrim(dtb.Rows(0)("DRCode"))
            ' Each date column passes through DB_MyDate, so what a NULL column turns into is
            ' decided by that helper, not by ClearData's 1900-01-01 value.
            dtMakingDate = G_objService.DB_MyDate(dtb.Rows(0)("MakingDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(dtb.Rows(0)("MakingPersonNo"))
            dtLatestDate = G_objService.DB_MyDate(dtb.Rows(0)("LatestDate"))
            strLatestPersonNo = G_objService.SB_MyTrim(dtb.Rows(0)("LatestPersonNo"))
            ' The three pay-mode and transport type numbers are read as integers. MstPayModeName,
            ' loaded further down, is a separate text column, and neither is derived from the
            ' other.
            lTransModeType = G_objService.SB_MyVal(dtb.Rows(0)("TransModeType"))
            lMstPayModeType = G_objService.SB_MyVal(dtb.Rows(0)("MstPayModeType"))
            lSubPayModeType = G_objService.SB_MyVal(dtb.Rows(0)("SubPayModeType"))
            strAgentNo = G_objService.SB_MyTrim(dtb.Rows(0)("AgentNo"))
            strOpNo = G_objService.SB_MyTrim(dtb.Rows(0)("OpNo"))
            strSalesNo = G_objService.SB_MyTrim(dtb.Rows(0)("SalesNo"))
            strVessleName = G_objService.SB_MyTrim(dtb.Rows(0)("VessleName"))
            strVoyage = G_objService.SB_MyTrim(dtb.Rows(0)("Voyage"))
            dtShippingDate = G_objService.DB_MyDate(dtb.Rows(0)("ShippingDate"))
            dtArriveDate = G_objService.DB_MyDate(dtb.Rows(0)("ArriveDate"))
            strLinerNo = G_objService.SB_MyTrim(dtb.Rows(0)("LinerNo"))
            strCarrierNo = G_objService.SB_MyTrim(dtb.Rows(0)("CarrierNo"))
            strOrderAgentNo = G_objService.SB_MyTrim(dtb.Rows(0)("OrderAgentNo"))
            lStatusOrderBillType = G_objService.SB_MyVal(dtb.Rows(0)("StatusOrderBillType"))
            strDepartmentNo = G_objService.SB_MyTrim(dtb.Rows(0)("DepartmentNo"))
            strOrderBillNote = G_objService.SB_MyTrim(dtb.Rows(0)("OrderBillNote"))
            strMBLNote = G_objService.SB_MyTrim(dtb.Rows(0)("MBLNote"))
            lMBLCloseFlag = G_objService.SB_MyVal(dtb.Rows(0)("MBLCloseFlag"))
            dtMBLCloseDate = G_objService.DB_MyDate(dtb.Rows(0)("MBLCloseDate"))
            strMBLClosePersonNo = G_objService.SB_MyTrim(dtb.Rows(0)("MBLClosePersonNo"))
            lOverFlag = G_objService.SB_MyVal(dtb.Rows(0)("OverFlag"))
            dtOverDate = G_objService.DB_MyDate(dtb.Rows(0)("OverDate"))
            strOverPersonNo = G_objService.SB_MyTrim(dtb.Rows(0)("OverPersonNo"))
            strClassNo = G_objService.SB_MyTrim(dtb.Rows(0)("ClassNo"))
            strAirCarrierCode = G_objService.SB_MyTrim(dtb.Rows(0)("AirCarrierCode"))
            strVessleNameC = G_objService.SB_MyTrim(dtb.Rows(0)("VessleNameC"))
            lOBLInnerType = G_objService.SB_MyVal(dtb.Rows(0)("OBLInnerType"))
            lOrderOperateID = G_objService.SB_MyVal(dtb.Rows(0)("OrderOperateID"))
            strVessleNo = G_objService.SB_MyTrim(dtb.Rows(0)("VessleNo"))
            strVessleCode = G_objService.SB_MyTrim(dtb.Rows(0)("VessleCode"))
            dtPortOverDate = G_objService.DB_MyDate(dtb.Rows(0)("PortOverDate"))
            lOperateType = G_objService.SB_MyVal(dtb.Rows(0)("OperateType"))
            lOperateResult = G_objService.SB_MyVal(dtb.Rows(0)("OperateResult"))
            lOrderVslvoyageID = G_objService.SB_MyVal(dtb.Rows(0)("OrderVslvoyageID"))
            strOverCode = G_objService.SB_MyTrim(dtb.Rows(0)("OverCode"))
            dtTrcRealETADate = G_objService.DB_MyDate(dtb.Rows(0)("TrcRealETADate"))
            dtTrcIssueNotiDate = G_objService.DB_MyDate(dtb.Rows(0)("TrcIssueNotiDate"))
            dtTrcDeVanDate = G_objService.DB_MyDate(dtb.Rows(0)("TrcDeVanDate"))
            strTrcMBadNote = G_objService.SB_MyTrim(dtb.Rows(0)("TrcMBadNote"))
            lTrcHEDIFlag = G_objService.SB_MyVal(dtb.Rows(0)("TrcHEDIFlag"))
            strMstPayModeName = G_objService.SB_MyTrim(dtb.Rows(0)("MstPayModeName"))
            lWebMBLFlag = G_objService.SB_MyVal(dtb.Rows(0)("WebMBLFlag"))
            dtWebMBLDate = G_objService.DB_MyDate(dtb.Rows(0)("WebMBLDate"))
            strWebMBLPersonNo = G_objService.SB_MyTrim(dtb.Rows(0)("WebMBLPersonNo"))
            dtTrcATDDate = G_objService.DB_MyDate(dtb.Rows(0)("TrcATDDate"))
            lLockFeeFlag = G_objService.SB_MyVal(dtb.Rows(0)("LockFeeFlag"))
            dtLockFeeDate = G_objService.DB_MyDate(dtb.Rows(0)("LockFeeDate"))
            strLockFeePersonNo = G_objService.SB_MyTrim(dtb.Rows(0)("LockFeePersonNo"))

            ' The OP numbers, SubDepNo and SectionNo are read in the same order in which
            ' GetUpdateSQL and GetInsertSQL write them. This keeps the three lists easy to compare
            ' when a column is added.
            strOP1No = G_objService.SB_MyTrim(dtb.Rows(0)("OP1No"))
            strOP2No = G_objService.SB_MyTrim(dtb.Rows(0)("OP2No"))
            strOP3No = G_objService.SB_MyTrim(dtb.Rows(0)("OP3No"))
            strOP4No = G_objService.SB_MyTrim(dtb.Rows(0)("OP4No"))
            strOP5No = G_objService.SB_MyTrim(dtb.Rows(0)("OP5No"))
            strSubDepNo = G_objService.SB_MyTrim(dtb.Rows(0)("SubDepNo"))
            strSectionNo = G_objService.SB_MyTrim(dtb.Rows(0)("SectionNo"))
            lMOut1ID = G_objService.SB_MyVal(dtb.Rows(0)("MOut1ID"))
            lMOut2ID = G_objService.SB_MyVal(dtb.Rows(0)("MOut2ID"))
            lMOut3ID = G_objService.SB_MyVal(dtb.Rows(0)("MOut3ID"))
            lVANType = G_objService.SB_MyVal(dtb.Rows(0)("VANType"))

            dtPreETADate = G_objService.DB_MyDate(dtb.Rows(0)("PreETADate"))
            lMTransFlag = G_objService.SB_MyVal(dtb.Rows(0)("MTransFlag"))
            dtMTransDate = G_objService.DB_MyDate(dtb.Rows(0)("MTransDate"))

            strMBarCode = G_objService.SB_MyTrim(dtb.Rows(0)("MBarCode"))
            strBLCode = G_objService.SB_MyTrim(dtb.Rows(0)("BLCode"))
            strHBLNote = G_objService.SB_MyTrim(dtb.Rows(0)("HBLNote"))
            lHBLType = G_objService.SB_MyVal(dtb.Rows(0)("HBLType"))
            dtSignDate = G_objService.DB_MyDate(dtb.Rows(0)("SignDate"))
            strSignPersonNo = G_objService.SB_MyTrim(dtb.Rows(0)("SignPersonNo"))
            dtCutOffDate = G_objService.DB_MyDate(dtb.Rows(0)("CutOffDate"))
            dtCloseDate = G_objService.DB_MyDate(dtb.Rows(0)("CloseDate"))
            dtPortOffDate = G_objService.DB_MyDate(dtb.Rows(0)("PortOffDate"))

            ' The four text user fields go through SB_MyTrim like every other String here. The
            ' Decimal and Date user fields that follow use SB_MyVal and DB_MyDate.
            strUserDefined1 = G_objService.SB_MyTrim(dtb.Rows(0)("UserDefined1"))
            strUserDefined2 = G_objService.SB_MyTrim(dtb.Rows(0)("UserDefined2"))
            strUserDefined3 = G_objService.SB_MyTrim(dtb.Rows(0)("UserDefined3"))
            strUserDefined4 = G_objService.SB_MyTrim(dtb.Rows(0)("UserDefined4"))
            ' SB_MyVal also feeds the Decimal fields. UserDefined5/6 and the quantity, weight and
            ' volume fields round-trip only as precisely as that helper's return value allows.
            cUserDefined5 = G_objService.SB_MyVal(dtb.Rows(0)("UserDefined5"))
            cUserDefined6 = G_objService.SB_MyVal(dtb.Rows(0)("UserDefined6"))
            dtUserDefined7 = G_objService.DB_MyDate(dtb.Rows(0)("UserDefined7"))
            dtUserDefined8 = G_objService.DB_MyDate(dtb.Rows(0)("UserDefined8"))
            lOrderCusQtyID = G_objService.SB_MyVal(dtb.Rows(0)("OrderCusQtyID"))
            lEditTimeStamp = G_objService.SB_MyVal(dtb.Rows(0)("EditTimeStamp"))
            strWearHouseNo = G_objService.SB_MyTrim(dtb.Rows(0)("WearHouseNo"))
            dtATDDate = G_objService.DB_MyDate(dtb.Rows(0)("ATDDate"))
            dtATADate = G_objService.DB_MyDate(dtb.Rows(0)("ATADate"))
            lFCLFlag = G_objService.SB_MyVal(dtb.Rows(0)("FCLFlag"))
            strBookingAgentNo = G_objService.SB_MyTrim(dtb.Rows(0)("BookingAgentNo"))
            strOBLFeeNote = G_objService.SB_MyTrim(dtb.Rows(0)("OBLFeeNote"))
            dtATD = G_objService.DB_MyDate(dtb.Rows(0)("ATD"))
            dtATA = G_objService.DB_MyDate(dtb.Rows(0)("ATA"))
            cSureQty = G_objService.SB_MyVal(dtb.Rows(0)("SureQty"))
            cPreQty = G_objService.SB_MyVal(dtb.Rows(0)("PreQty"))
            cPreWT = G_objService.SB_MyVal(dtb.Rows(0)("PreWT"))
            cPreVol = G_objService.SB_MyVal(dtb.Rows(0)("PreVol"))
            lPreFlag = G_objService.SB_MyVal(dtb.Rows(0)("PreFlag"))
            lIOType = G_objService.SB_MyVal(dtb.Rows(0)("IOType"))
            lPlanFlag = G_objService.SB_MyVal(dtb.Rows(0)("PlanFlag"))
            ' The delete marker columns are loaded like any others, so a row marked deleted still
            ' loads. LoadFromDB returns True for it just as for an unmarked row.
            lDeleteFlag = G_objService.SB_MyVal(dtb.Rows(0)("DeleteFlag"))
            dtDeleteDate = G_objService.DB_MyDate(dtb.Rows(0)("DeleteDate"))
            strDeletePersonNo = G_objService.SB_MyTrim(dtb.Rows(0)("DeletePersonNo"))
            cPreFeeWeightCount = G_objService.SB_MyVal(dtb.Rows(0)("PreFeeWeightCount"))
            lSingleType = G_objService.SB_MyVal(dtb.Rows(0)("SingleType"))
            strTurnoffNo = G_objService.SB_MyTrim(dtb.Rows(0)("TurnoffNo"))
            ' The customer and OP agent contact columns are read as ten text values through
            ' SB_MyTrim, in the same order as GetUpdateSQL writes them.
            strCusAgentNo = G_objService.SB_MyTrim(dtb.Rows(0)("CusAgentNo"))
            strCusLinkManNo = G_objService.SB_MyTrim(dtb.Rows(0)("CusLinkManNo"))
            strCusAgentTel = G_objService.SB_MyTrim(dtb.Rows(0)("CusAgentTel"))
            strCusAgentQQ = G_objService.SB_MyTrim(dtb.Rows(0)("CusAgentQQ"))
            strCusAgentMail = G_objService.SB_MyTrim(dtb.Rows(0)("CusAgentMail"))
            strOPAgentNo = G_objService.SB_MyTrim(dtb.Rows(0)("OPAgentNo"))
            strOPLinkManNo = G_objService.SB_MyTrim(dtb.Rows(0)("OPLinkManNo"))
            strOPAgentTel = G_objService.SB_MyTrim(dtb.Rows(0)("OPAgentTel"))
            strOPAgentQQ = G_objService.SB_MyTrim(dtb.Rows(0)("OPAgentQQ"))
            ' OPAgentMail is the last column read. Reaching Return True means every named column
            ' existed in the row and converted without an exception.
            strOPAgentMail = G_objService.SB_MyTrim(dtb.Rows(0)("OPAgentMail"))
            '7.10.5

            Return True
        Catch ex As Exception
            ' Exceptions are written to the debug log, not to strErrorMsg. Callers of LoadFromDB
            ' or Delete see only False, or Delete's own generic message.
            G_objService.Sys_WriteDebug("SvcOrderBill.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    'getupdatesql
    Function GetUpdateSQL() As String
        ' Every column is written on every update, not only the ones that changed. Two objects
        ' holding the same row will overwrite each other's edits in full.
        Dim strSQL As String = "Update SvcOrderBill Set "
        ' Example of the form produced: an object holding OMSLSOrderID 1 starts the SET list with
        ' 'OMSLSOrderID =1,'. Each pair ends in a comma until the last column.
        strSQL = strSQL & "OMSLSOrderID =" & lOMSLSOrderID & ","
        ' A cleared reference ID is written as the number -1, for instance 'OrderCargoNameID
        ' =-1,'. Integer fields are concatenated as their digits, without quotes.
        strSQL = strSQL & "OrderCargoNameID =" & lOrderCargoNameID & ","
        strSQL = strSQL & "OrderCustomID =" & lOrderCustomID & ","
        strSQL = strSQL & "OrderCustomerID =" & lOrderCustomerID & ","
        strSQL = strSQL & "OrderQuantityID =" & lOrderQuantityID & ","
        strSQL = strSQL & "OrderSubQtyID =" & lOrderSubQtyID & ","
        strSQL = strSQL & "OrderProfitID =" & lOrderProfitID & ","
        strSQL = strSQL & "OrderShipperID =" & lOrderShipperID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "OrderAirID =" & lOrderAirID & ","
        strSQL = strSQL & "OrderSeaID =" & lOrderSeaID & ","
        strSQL = strSQL & "OrderPortID =" & lOrderPortID & ","
        strSQL = strSQL & "TruckBillID =" & lTruckBillID & ","
        strSQL = strSQL & "OrderDangerID =" & lOrderDangerID & ","
        strSQL = strSQL & "OrderStockID =" & lOrderStockID & ","
        strSQL = strSQL & "OrderDisVslvoyageID =" & lOrderDisVslvoyageID & ","
        ' The type codes are plain integers. The meanings given in the property comments, such as
        ' 0 for sea and 1 for air, are not checked here, so any integer is written.
        strSQL = strSQL & "AirSeaType =" & lAirSeaType & ","
        strSQL = strSQL & "ImExType =" & lImExType & ","
        strSQL = strSQL & "WholePartType =" & lWholePartType & ","
        strSQL = strSQL & "MBLDeliveryType =" & lMBLDeliveryType & ","
        ' Every text field is passed through SB_FormatSQLString and then wrapped in single quotes.
        ' A text column added here has to keep both steps.
        strSQL = strSQL & "OrderBillCode ='" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & "SubOrderBillCode ='" & G_objService.SB_FormatSQLString(strSubOrderBillCode) & "',"
        strSQL = strSQL & "DRCode ='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        ' All dates are formatted with a fixed pattern so the literal does not depend on the
        ' regional date settings. For example, 1900-01-01 becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The creator's number and date are rewritten on every update along with everything else.
        ' After a load they keep their stored values only because LoadDataFromDB filled the fields
        ' in.
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "TransModeType =" & lTransModeType & ","
        strSQL = strSQL & "MstPayModeType =" & lMstPayModeType & ","
        strSQL = strSQL & "SubPayModeType =" & lSubPayModeType & ","
        strSQL = strSQL & "AgentNo ='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "OpNo ='" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & "SalesNo ='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "VessleName ='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage ='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate ='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveDate ='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerNo ='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CarrierNo ='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "OrderAgentNo ='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "StatusOrderBillType =" & lStatusOrderBillType & ","
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "OrderBillNote ='" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
        strSQL = strSQL & "MBLNote ='" & G_objService.SB_FormatSQLString(strMBLNote) & "',"
        ' The close flag, close date and close person are three independent SET pairs. Writing the
        ' flag changes nothing in the other two unless the caller set them as well.
        strSQL = strSQL & "MBLCloseFlag =" & lMBLCloseFlag & ","
        strSQL = strSQL & "MBLCloseDate ='" & Format(dtMBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MBLClosePersonNo ='" & G_objService.SB_FormatSQLString(strMBLClosePersonNo) & "',"
        strSQL = strSQL & "OverFlag =" & lOverFlag & ","
        strSQL = strSQL & "OverDate ='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo ='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "ClassNo ='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "AirCarrierCode ='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "VessleNameC ='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "OBLInnerType =" & lOBLInnerType & ","
        strSQL = strSQL & "OrderOperateID =" & lOrderOperateID & ","
        strSQL = strSQL & "VessleNo ='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "VessleCode ='" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "PortOverDate ='" & Format(dtPortOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OperateType =" & lOperateType & ","
        strSQL = strSQL & "OperateResult =" & lOperateResult & ","
        strSQL = strSQL & "OrderVslvoyageID =" & lOrderVslvoyageID & ","
        strSQL = strSQL & "OverCode ='" & G_objService.SB_FormatSQLString(strOverCode) & "',"
        strSQL = strSQL & "TrcRealETADate ='" & Format(dtTrcRealETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcIssueNotiDate ='" & Format(dtTrcIssueNotiDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcDeVanDate ='" & Format(dtTrcDeVanDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcMBadNote ='" & G_objService.SB_FormatSQLString(strTrcMBadNote) & "',"
        strSQL = strSQL & "TrcHEDIFlag =" & lTrcHEDIFlag & ","
        strSQL = strSQL & "MstPayModeName ='" & G_objService.SB_FormatSQLString(strMstPayModeName) & "',"
        strSQL = strSQL & "WebMBLFlag =" & lWebMBLFlag & ","
        strSQL = strSQL & "WebMBLDate ='" & Format(dtWebMBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "WebMBLPersonNo ='" & G_objService.SB_FormatSQLString(strWebMBLPersonNo) & "',"
        strSQL = strSQL & "TrcATDDate ='" & Format(dtTrcATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LockFeeFlag =" & lLockFeeFlag & ","
        strSQL = strSQL & "LockFeeDate ='" & Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LockFeePersonNo ='" & G_objService.SB_FormatSQLString(strLockFeePersonNo) & "',"

        ' The seven OP, SubDepNo and SectionNo text columns follow the lock-fee fields in the same
        ' order as in GetInsertSQL and LoadDataFromDB.
        strSQL = strSQL & "OP1No ='" & G_objService.SB_FormatSQLString(strOP1No) & "',"
        strSQL = strSQL & "OP2No ='" & G_objService.SB_FormatSQLString(strOP2No) & "',"
        strSQL = strSQL & "OP3No ='" & G_objService.SB_FormatSQLString(strOP3No) & "',"
        strSQL = strSQL & "OP4No ='" & G_objService.SB_FormatSQLString(strOP4No) & "',"
        strSQL = strSQL & "OP5No ='" & G_objService.SB_FormatSQLString(strOP5No) & "',"
        strSQL = strSQL & "SubDepNo ='" & G_objService.SB_FormatSQLString(strSubDepNo) & "',"
        strSQL = strSQL & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MOut1ID =" & lMOut1ID & ","
        strSQL = strSQL & "MOut2ID =" & lMOut2ID & ","
        strSQL = strSQL & "MOut3ID =" & lMOut3ID & ","
        strSQL = strSQL & "VANType =" & lVANType & ","
        strSQL = strSQL & "PreETADate ='" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MTransFlag =" & lMTransFlag & ","
        strSQL = strSQL & "MTransDate ='" & Format(dtMTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MBarCode ='" & G_objService.SB_FormatSQLString(strMBarCode) & "',"
        strSQL = strSQL & "BLCode ='" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "HBLNote ='" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        strSQL = strSQL & "HBLType =" & lHBLType & ","
        strSQL = strSQL & "SignDate ='" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SignPersonNo ='" & G_objService.SB_FormatSQLString(strSignPersonNo) & "',"
        strSQL = strSQL & "CutOffDate ='" & Format(dtCutOffDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CloseDate ='" & Format(dtCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PortOffDate ='" & Format(dtPortOffDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "UserDefined1 ='" & G_objService.SB_FormatSQLString(strUserDefined1) & "',"
        strSQL = strSQL & "UserDefined2 ='" & G_objService.SB_FormatSQLString(strUserDefined2) & "',"
        strSQL = strSQL & "UserDefined3 ='" & G_objService.SB_FormatSQLString(strUserDefined3) & "',"
        strSQL = strSQL & "UserDefined4 ='" & G_objService.SB_FormatSQLString(strUserDefined4) & "',"
        ' The Decimal fields are concatenated unquoted, like the integers, so the text produced
        ' for a Decimal must be a valid SQL number.
        strSQL = strSQL & "UserDefined5 =" & cUserDefined5 & ","
        strSQL = strSQL & "UserDefined6 =" & cUserDefined6 & ","
        strSQL = strSQL & "UserDefined7 ='" & Format(dtUserDefined7, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UserDefined8 ='" & Format(dtUserDefined8, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderCusQtyID =" & lOrderCusQtyID & ","
        strSQL = strSQL & "EditTimeStamp =" & lEditTimeStamp & ","
        strSQL = strSQL & "WearHouseNo ='" & G_objService.SB_FormatSQLString(strWearHouseNo) & "',"
        strSQL = strSQL & "ATDDate ='" & Format(dtATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ATADate ='" & Format(dtATADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FCLFlag =" & lFCLFlag & ","
        strSQL = strSQL & "BookingAgentNo ='" & G_objService.SB_FormatSQLString(strBookingAgentNo) & "',"
        strSQL = strSQL & "OBLFeeNote ='" & G_objService.SB_FormatSQLString(strOBLFeeNote) & "',"
        strSQL = strSQL & "ATD ='" & Format(dtATD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ATA ='" & Format(dtATA, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The quantity, weight and volume Decimals are appended bare. Their text comes from VB's
        ' Decimal-to-String conversion, which follows the current culture's decimal separator.
        strSQL = strSQL & "SureQty =" & cSureQty & ","
        strSQL = strSQL & "PreQty =" & cPreQty & ","
        strSQL = strSQL & "PreWT =" & cPreWT & ","
        strSQL = strSQL & "PreVol =" & cPreVol & ","
        strSQL = strSQL & "PreFlag =" & lPreFlag & ","
        strSQL = strSQL & "IOType =" & lIOType & ","
        strSQL = strSQL & "PlanFlag =" & lPlanFlag & ","
        strSQL = strSQL & "DeleteFlag =" & lDeleteFlag & ","
        strSQL = strSQL & "DeleteDate ='" & Format(dtDeleteDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DeletePersonNo ='" & G_objService.SB_FormatSQLString(strDeletePersonNo) & "',"
        strSQL = strSQL & "PreFeeWeightCount =" & cPreFeeWeightCount & ","
        strSQL = strSQL & "SingleType =" & lSingleType & ","
        strSQL = strSQL & "TurnoffNo ='" & G_objService.SB_FormatSQLString(strTurnoffNo) & "',"
        strSQL = strSQL & "CusAgentNo ='" & G_objService.SB_FormatSQLString(strCusAgentNo) & "',"
        strSQL = strSQL & "CusLinkManNo ='" & G_objService.SB_FormatSQLString(strCusLinkManNo) & "',"
        strSQL = strSQL & "CusAgentTel ='" & G_objService.SB_FormatSQLString(strCusAgentTel) & "',"
        strSQL = strSQL & "CusAgentQQ ='" & G_objService.SB_FormatSQLString(strCusAgentQQ) & "',"
        strSQL = strSQL & "CusAgentMail ='" & G_objService.SB_FormatSQLString(strCusAgentMail) & "',"
        strSQL = strSQL & "OPAgentNo ='" & G_objService.SB_FormatSQLString(strOPAgentNo) & "',"
        strSQL = strSQL & "OPLinkManNo ='" & G_objService.SB_FormatSQLString(strOPLinkManNo) & "',"
        strSQL = strSQL & "OPAgentTel ='" & G_objService.SB_FormatSQLString(strOPAgentTel) & "',"
        strSQL = strSQL & "OPAgentQQ ='" & G_objService.SB_FormatSQLString(strOPAgentQQ) & "',"
        ' The last column has no trailing comma because the WHERE clause is appended directly
        ' after it. A column added after this one must move the comma.
        strSQL = strSQL & "OPAgentMail ='" & G_objService.SB_FormatSQLString(strOPAgentMail) & "'"
        '7.10.5
        strSQL = strSQL & " Where OrderBillID =" & lOrderBillID
        ' The WHERE clause uses lOrderBillID as it stands. With the cleared value of -1 it matches
        ' no row.
        Return strSQL
    End Function

    'getinsertsql
    Function GetInsertSQL() As String
        ' The column list and the Values list further down must stay in the same order and have
        ' the same count. A column added to one list and not the other shifts every later value
        ' into the wrong column.
        Dim strSQL As String = "Insert Into SvcOrderBill ("
        ' Each column name is appended with its own trailing comma. Its value is the one at the
        ' same position counted from the start of the Values list.
        strSQL = strSQL & "OMSLSOrderID,"
        strSQL = strSQL & "OrderCargoNameID,"
        strSQL = strSQL & "OrderCustomID,"
        strSQL = strSQL & "OrderCustomerID,"
        strSQL = strSQL & "OrderQuantityID,"
        strSQL = strSQL & "OrderSubQtyID,"
        strSQL = strSQL & "OrderProfitID,"
        strSQL = strSQL & "OrderShipperID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderAirID,"
        strSQL = strSQL & "OrderSeaID,"
        strSQL = strSQL & "OrderPortID,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "OrderDangerID,"
        strSQL = strSQL & "OrderStockID,"
        strSQL = strSQL & "OrderDisVslvoyageID,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "WholePartType,"
        strSQL = strSQL & "MBLDeliveryType,"
        ' OrderBillCode is the twenty-first column and the first text one. On the Values side it
        ' is likewise the first value wrapped in quotes.
        strSQL = strSQL & "OrderBillCode,"
        strSQL = strSQL & "SubOrderBillCode,"
        strSQL = strSQL & "DRCode,"
        ' MakingDate is the first Date column. Its value is sent as a quoted literal in the fixed
        ' yyyy-MM-dd HH:mm:ss pattern.
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "TransModeType,"
        strSQL = strSQL & "MstPayModeType,"
        strSQL = strSQL & "SubPayModeType,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "OpNo,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ArriveDate,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "OrderAgentNo,"
        strSQL = strSQL & "StatusOrderBillType,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "OrderBillNote,"
        strSQL = strSQL & "MBLNote,"
        strSQL = strSQL & "MBLCloseFlag,"
        strSQL = strSQL & "MBLCloseDate,"
        strSQL = strSQL & "MBLClosePersonNo,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "AirCarrierCode,"
        strSQL = strSQL & "VessleNameC,"
        strSQL = strSQL & "OBLInnerType,"
        strSQL = strSQL & "OrderOperateID,"
        strSQL = strSQL & "VessleNo,"
        strSQL = strSQL & "VessleCode,"
        strSQL = strSQL & "PortOverDate,"
        strSQL = strSQL & "OperateType,"
        strSQL = strSQL & "OperateResult,"
        strSQL = strSQL & "OrderVslvoyageID,"
        strSQL = strSQL & "OverCode,"
        strSQL = strSQL & "TrcRealETADate,"
        strSQL = strSQL & "TrcIssueNotiDate,"
        strSQL = strSQL & "TrcDeVanDate,"
        strSQL = strSQL & "TrcMBadNote,"
        strSQL = strSQL & "TrcHEDIFlag,"
        strSQL = strSQL & "MstPayModeName,"
        strSQL = strSQL & "WebMBLFlag,"
        strSQL = strSQL & "WebMBLDate,"
        strSQL = strSQL & "WebMBLPersonNo,"
        strSQL = strSQL & "TrcATDDate,"
        strSQL = strSQL & "LockFeeFlag,"
        strSQL = strSQL & "LockFeeDate,"
        strSQL = strSQL & "LockFeePersonNo,"

        ' These are seven text columns, OP1No through SectionNo. They pair with seven quoted
        ' values at the same position after Values, followed by four bare integers for the MOut
        ' IDs and VANType.
        strSQL = strSQL & "OP1No,"
        strSQL = strSQL & "OP2No,"
        strSQL = strSQL & "OP3No,"
        strSQL = strSQL & "OP4No,"
        strSQL = strSQL & "OP5No,"
        strSQL = strSQL & "SubDepNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MOut1ID,"
        strSQL = strSQL & "MOut2ID,"
        strSQL = strSQL & "MOut3ID,"
        strSQL = strSQL & "VANType,"
        ' PreETADate, MTransFlag and MTransDate alternate date, integer and date. The Values list
        ' keeps that pattern: quoted, bare, quoted.
        strSQL = strSQL & "PreETADate,"
        strSQL = strSQL & "MTransFlag,"
        strSQL = strSQL & "MTransDate,"

        strSQL = strSQL & "MBarCode,"
        strSQL = strSQL & "BLCode,"
        strSQL = strSQL & "HBLNote,"
        strSQL = strSQL & "HBLType,"
        strSQL = strSQL & "SignDate,"
        strSQL = strSQL & "SignPersonNo,"

        ' These are three date columns in a row. In the Values list they become three quoted
        ' literals formatted the same way.
        strSQL = strSQL & "CutOffDate,"
        strSQL = strSQL & "CloseDate,"
        strSQL = strSQL & "PortOffDate,"

        strSQL = strSQL & "UserDefined1,"
        strSQL = strSQL & "UserDefined2,"
        strSQL = strSQL & "UserDefined3,"
        strSQL = strSQL & "UserDefined4,"
        ' UserDefined5 and 6 sit between the four text and the two date user fields. In the Values
        ' list they are the only bare values in that run of eight.
        strSQL = strSQL & "UserDefined5,"
        strSQL = strSQL & "UserDefined6,"
        strSQL = strSQL & "UserDefined7,"
        strSQL = strSQL & "UserDefined8,"
        strSQL = strSQL & "OrderCusQtyID,"
        strSQL = strSQL & "EditTimeStamp,"
        strSQL = strSQL & "WearHouseNo,"
        strSQL = strSQL & "ATDDate,"
        strSQL = strSQL & "ATADate,"
        strSQL = strSQL & "FCLFlag,"
        strSQL = strSQL & "BookingAgentNo,"
        strSQL = strSQL & "OBLFeeNote,"
        strSQL = strSQL & "ATD,"
        strSQL = strSQL & "ATA,"
        ' The quantity, weight and volume Decimals are listed together here and appended bare in
        ' the Values list, as in the SET list of GetUpdateSQL.
        strSQL = strSQL & "SureQty,"
        strSQL = strSQL & "PreQty,"
        strSQL = strSQL & "PreWT,"
        strSQL = strSQL & "PreVol,"
        strSQL = strSQL & "PreFlag,"
        strSQL = strSQL & "IOType,"
        strSQL = strSQL & "PlanFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "DeleteDate,"
        strSQL = strSQL & "DeletePersonNo,"
        strSQL = strSQL & "PreFeeWeightCount,"
        strSQL = strSQL & "SingleType,"
        strSQL = strSQL & "TurnoffNo,"
        strSQL = strSQL & "CusAgentNo,"
        strSQL = strSQL & "CusLinkManNo,"
        strSQL = strSQL & "CusAgentTel,"
        strSQL = strSQL & "CusAgentQQ,"
        strSQL = strSQL & "CusAgentMail,"
        strSQL = strSQL & "OPAgentNo,"
        strSQL = strSQL & "OPLinkManNo,"
        strSQL = strSQL & "OPAgentTel,"
        strSQL = strSQL & "OPAgentQQ,"
        ' The last column has no comma because the closing parenthesis follows. Keep this in step
        ' with the last entry of the Values list.
        strSQL = strSQL & "OPAgentMail"

        ' OrderBillID is deliberately absent from both lists; SaveToDB takes the key from
        ' DB_GetInsertID.
        strSQL = strSQL & ") Values("
        ' Example: a cleared object starts the Values list with 1 followed by fifteen -1 values.
        ' ClearData sets OMSLSOrderID to 1 and each of the next fifteen reference IDs to -1.
        strSQL = strSQL & lOMSLSOrderID & ","
        strSQL = strSQL & lOrderCargoNameID & ","
        strSQL = strSQL & lOrderCustomID & ","
        strSQL = strSQL & lOrderCustomerID & ","
        strSQL = strSQL & lOrderQuantityID & ","
        strSQL = strSQL & lOrderSubQtyID & ","
        strSQL = strSQL & lOrderProfitID & ","
        strSQL = strSQL & lOrderShipperID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderAirID & ","
        strSQL = strSQL & lOrderSeaID & ","
        strSQL = strSQL & lOrderPortID & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & lOrderDangerID & ","
        strSQL = strSQL & lOrderStockID & ","
        strSQL = strSQL & lOrderDisVslvoyageID & ","
        ' Four type codes follow, each 0 on a cleared object. They match AirSeaType, ImExType,
        ' WholePartType and MBLDeliveryType in the column list.
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & lWholePartType & ","
        strSQL = strSQL & lMBLDeliveryType & ","
        ' Text values begin here. Each is quoted, so an empty string left by ClearData is written
        ' as an empty literal, not as NULL.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubOrderBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        ' HH gives the 24-hour hour, so a MakingDate whose time is 3:07:09 in the afternoon is
        ' written with 15:07:09 as its time part.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & lTransModeType & ","
        strSQL = strSQL & lMstPayModeType & ","
        strSQL = strSQL & lSubPayModeType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & lStatusOrderBillType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLNote) & "',"
        strSQL = strSQL & lMBLCloseFlag & ","
        strSQL = strSQL & "'" & Format(dtMBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLClosePersonNo) & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & lOBLInnerType & ","
        strSQL = strSQL & lOrderOperateID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "'" & Format(dtPortOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOperateType & ","
        strSQL = strSQL & lOperateResult & ","
        strSQL = strSQL & lOrderVslvoyageID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverCode) & "',"
        strSQL = strSQL & "'" & Format(dtTrcRealETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTrcIssueNotiDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTrcDeVanDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrcMBadNote) & "',"
        strSQL = strSQL & lTrcHEDIFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstPayModeName) & "',"
        strSQL = strSQL & lWebMBLFlag & ","
        strSQL = strSQL & "'" & Format(dtWebMBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWebMBLPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtTrcATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lLockFeeFlag & ","
        strSQL = strSQL & "'" & Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLockFeePersonNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubDepNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' On a cleared object this run appends -1,-1,-1,0 for the three MOut IDs and VANType.
        strSQL = strSQL & lMOut1ID & ","
        strSQL = strSQL & lMOut2ID & ","
        strSQL = strSQL & lMOut3ID & ","
        strSQL = strSQL & lVANType & ","

        strSQL = strSQL & "'" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lMTransFlag & ","
        strSQL = strSQL & "'" & Format(dtMTransDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        strSQL = strSQL & lHBLType & ","
        strSQL = strSQL & "'" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSignPersonNo) & "',"

        strSQL = strSQL & "'" & Format(dtCutOffDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtPortOffDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined4) & "',"
        ' A cleared object appends 0,0 here for UserDefined5 and 6.
        strSQL = strSQL & cUserDefined5 & ","
        strSQL = strSQL & cUserDefined6 & ","
        strSQL = strSQL & "'" & Format(dtUserDefined7, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtUserDefined8, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderCusQtyID & ","
        ' EditTimeStamp is inserted as the object holds it, which is 0 after ClearData. The class
        ' does not choose a starting value of its own.
        strSQL = strSQL & lEditTimeStamp & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWearHouseNo) & "',"
        strSQL = strSQL & "'" & Format(dtATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtATADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lFCLFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBookingAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOBLFeeNote) & "',"
        strSQL = strSQL & "'" & Format(dtATD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtATA, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cSureQty & ","
        strSQL = strSQL & cPreQty & ","
        strSQL = strSQL & cPreWT & ","
        strSQL = strSQL & cPreVol & ","
        strSQL = strSQL & lPreFlag & ","
        strSQL = strSQL & lIOType & ","
        strSQL = strSQL & lPlanFlag & ","
        ' DeleteFlag is inserted as set, 0 on a cleared object, so a fresh row starts unmarked
        ' unless the caller set the flag.
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & Format(dtDeleteDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeletePersonNo) & "',"
        strSQL = strSQL & cPreFeeWeightCount & ","
        strSQL = strSQL & lSingleType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTurnoffNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusLinkManNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusAgentTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusAgentQQ) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusAgentMail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPLinkManNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPAgentTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPAgentQQ) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPAgentMail) & "'"
        ' Text values go through SB_FormatSQLString inside single quotes. Integer and Decimal
        ' values are concatenated bare. Dates are quoted in yyyy-MM-dd HH:mm:ss form.
        strSQL = strSQL & ")"
        ' The statement is returned without being run. SaveToDB passes it to DB_GetInsertID, whose
        ' return value it takes as the new key.
        Return strSQL
    End Function

    'clear
    Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' ClearData always leaves the object new and without a key. Calling it on a loaded record
        ' detaches the object from that row rather than blanking the row.
        lObjStatus = SysConst.SysObjStatusConstants.enmObjStatusIsNew

        ' OMSLSOrderID defaults to 1, while the other reference IDs in this method default to -1.
        ' Code that tests for "no LS order" by checking for -1 will not see a cleared object that
        ' way.
        lOMSLSOrderID = 1
        ' The key is cleared here, so each caller of ClearData ends up without a key: the
        ' constructor, a failed LoadFromDB and a successful Delete.
        lOrderBillID = -1
        ' The reference IDs use -1 for "none", since 0 could be a real key. Code that checks for
        ' an unset reference should test for -1, not 0.
        lOrderCargoNameID = -1
        lOrderCustomID = -1
        lOrderCustomerID = -1
        lOrderQuantityID = -1
        lOrderSubQtyID = -1
        lOrderProfitID = -1
        lOrderShipperID = -1
        lHBillID = -1
        lOrderAirID = -1
        lOrderSeaID = -1
        lOrderPortID = -1
        lTruckBillID = -1
        lOrderDangerID = -1
        lOrderStockID = -1
        lOrderDisVslvoyageID = -1
        ' The type and flag fields reset to 0, which the property comments give as the first
        ' choice. For example, AirSeaType 0 is sea and ImExType 0 is export.
        lAirSeaType = 0
        lImExType = 0
        lWholePartType = 0
        lMBLDeliveryType = 0
        ' Text fields become empty strings rather than Nothing, so after a clear both SQL builders
        ' pass a real String to SB_FormatSQLString.
        strOrderBillCode = ""
        strSubOrderBillCode = ""
        strDRCode = ""
        ' The date fields use 1900-01-01 as their "not set" value. The string is converted
        ' implicitly to a Date at midnight, so on save it is written as '1900-01-01 00:00:00', not
        ' as NULL. Readers should compare against that date rather than Date.MinValue or Nothing.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        ' TransModeType, MstPayModeType and SubPayModeType reset to 0 like the type codes.
        ' MstPayModeName below resets to an empty string, so a cleared object carries no pay mode
        ' in either form.
        lTransModeType = 0
        lMstPayModeType = 0
        lSubPayModeType = 0
        strAgentNo = ""
        strOpNo = ""
        strSalesNo = ""
        strVessleName = ""
        strVoyage = ""
        dtShippingDate = "1900-01-01"
        dtArriveDate = "1900-01-01"
        strLinerNo = ""
        strCarrierNo = ""
        strOrderAgentNo = ""
        lStatusOrderBillType = 0
        strDepartmentNo = ""
        strOrderBillNote = ""
        strMBLNote = ""
        ' The flag fields reset to 0 together with their dates and person numbers. For TrcHEDIFlag
        ' and WebMBLFlag, the field comments read 0 as not sent and not published.
        lMBLCloseFlag = 0
        dtMBLCloseDate = "1900-01-01"
        strMBLClosePersonNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        strClassNo = ""
        strAirCarrierCode = ""
        strVessleNameC = ""
        lOBLInnerType = 0
        ' OrderOperateID and the voyage IDs are references, so they reset to -1 like the other
        ' IDs, not to 0 like the type codes.
        lOrderOperateID = -1
        strVessleNo = ""
        strVessleCode = ""
        dtPortOverDate = "1900-01-01"
        lOperateType = 0
        lOperateResult = 0
        lOrderVslvoyageID = -1
        strOverCode = ""
        dtTrcRealETADate = "1900-01-01"
        dtTrcIssueNotiDate = "1900-01-01"
        dtTrcDeVanDate = "1900-01-01"
        strTrcMBadNote = ""
        lTrcHEDIFlag = 0
        strMstPayModeName = ""
        lWebMBLFlag = 0
        dtWebMBLDate = "1900-01-01"
        strWebMBLPersonNo = ""
        dtTrcATDDate = "1900-01-01"
        lLockFeeFlag = 0
        dtLockFeeDate = "1900-01-01"
        strLockFeePersonNo = ""

        ' The OP numbers, SubDepNo and SectionNo reset to empty strings. A cleared object
        ' therefore inserts empty literals for all seven.
        strOP1No = ""
        strOP2No = ""
        strOP3No = ""
        strOP4No = ""
        strOP5No = ""
        strSubDepNo = ""
        strSectionNo = ""
        ' The MOut IDs reset to -1, while VANType next to them resets to 0. Only the ID fields use
        ' -1 as "none".
        lMOut1ID = -1
        lMOut2ID = -1
        lMOut3ID = -1
        lVANType = 0

        dtPreETADate = "1900-01-01"
        lMTransFlag = 0
        dtMTransDate = "1900-01-01"

        strMBarCode = ""
        strBLCode = ""
        strHBLNote = ""
        lHBLType = 0
        dtSignDate = "1900-01-01"
        strSignPersonNo = ""
        dtCutOffDate = "1900-01-01"
        dtCloseDate = "1900-01-01"
        dtPortOffDate = "1900-01-01"

        strUserDefined1 = ""
        strUserDefined2 = ""
        strUserDefined3 = ""
        strUserDefined4 = ""
        ' UserDefined5 and 6 are Decimals and reset to 0. UserDefined7 and 8 are dates and use the
        ' 1900-01-01 value.
        cUserDefined5 = 0
        cUserDefined6 = 0
        dtUserDefined7 = "1900-01-01"
        dtUserDefined8 = "1900-01-01"
        ' OrderCusQtyID is a reference and resets to -1. EditTimeStamp next to it resets to 0.
        lOrderCusQtyID = -1
        lEditTimeStamp = 0
        strWearHouseNo = ""
        dtATDDate = "1900-01-01"
        dtATADate = "1900-01-01"
        lFCLFlag = 0
        strBookingAgentNo = ""
        strOBLFeeNote = ""
        dtATD = "1900-01-01"
        dtATA = "1900-01-01"
        ' The quantity, weight and volume Decimals all reset to 0 and are inserted as bare zeros.
        cSureQty = 0
        cPreQty = 0
        cPreWT = 0
        cPreVol = 0
        lPreFlag = 0
        lIOType = 0
        lPlanFlag = 0
        ' The delete marker resets to 0, its date to the placeholder and its person to an empty
        ' string, so a cleared object is not marked deleted.
        lDeleteFlag = 0
        dtDeleteDate = "1900-01-01"
        strDeletePersonNo = ""
        cPreFeeWeightCount = 0
        lSingleType = 0
        strTurnoffNo = ""
        strCusAgentNo = ""
        strCusLinkManNo = ""
        strCusAgentTel = ""
        strCusAgentQQ = ""
        strCusAgentMail = ""
        strOPAgentNo = ""
        strOPLinkManNo = ""
        strOPAgentTel = ""
        strOPAgentQQ = ""
        ' After this line every String data field holds an empty string. strErrorMsg is not
        ' touched, so ErrorMessage keeps its last text across a clear.
        strOPAgentMail = ""
    End Sub

    ''' <summary>
    ''' Kept as a separate routine so the constructor's defaults stay the same as those ClearData
    ''' applies after a failed load or a delete.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' This is the only place a setter moves the status. Only loaded becomes edit. A new object
    ''' stays new, so its changes still go out as an INSERT. An edit object stays edit. A deleted
    ''' object is left as it is, so SaveToDB on it falls into the error branch.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Worked trace: LoadFromDB(57) gives loaded, and setting OrderBillNote to new text moves
        ' it to edit. Setting DRCode as well leaves it at edit, and SaveToDB then brings it back
        ' to loaded.
        Select Case lObjStatus
            ' These empty cases leave new and edit unchanged. A status matching none of the four
            ' listed values is likewise left as it is, since no case applies.
            Case SysConst.SysObjStatusConstants.enmObjStatusIsNew
            Case SysConst.SysObjStatusConstants.enmObjStatusIsEdit
            Case SysConst.SysObjStatusConstants.enmObjStatusIsLoad
                lObjStatus = SysConst.SysObjStatusConstants.enmObjStatusIsEdit
            Case SysConst.SysObjStatusConstants.enmObjStatusIsDelete
        End Select
    End Sub
#End Region
End Class
