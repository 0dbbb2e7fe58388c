' Holds one SvcPreBill booking row in memory and moves it between that table and the bill objects
' built from it. Property setters change private fields and, through ChangeObjStatus, turn a
' LOADED object into CHANGED. LoadFromDB fills the fields from a row, SaveToDB picks INSERT or
' UPDATE from that status, Delete removes the row, and CopyFromDB turns a loaded record into an
' unsaved copy. MakeToHBL and MakeToMBL copy the fields into a SvcCBPartBill or SvcCBWholeBill,
' save it, and copy the SvcPreBillCon container lines. They then store the new ids and status 10
' back into the booking. SetService must succeed first, because every database step goes through
' G_objService.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Math
Imports System
Imports CalvoBex

Partial Public Class SvcPreBill
  Inherits SysBaseCargo

  '定义内部变量

  Public Sub New()
    ' Starts every instance in the cleared state: status NEW, the id fields -1 and the dates
    ' 1900-01-01. A fresh object therefore inserts on its first SaveToDB. Calling LoadFromDB,
    ' CopyFromDB or Delete on it without a key returns False, because PreBillID is -1.
    SetDefaultNew()
  End Sub

  '全局变量
  Public Function SetService(ByVal objSvc As SysServer) As Boolean
    ' The server is stored only when its connection is open; on False, G_objService keeps whatever
    ' it held before. Every database method below tests G_objService.DB_IsConnect first. MakeToHBL
    ' and MakeToMBL hand this same server to the bill objects they build.
    If objSvc.DB_IsConnect Then
      '数据库已经连接
      G_objService = objSvc

      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' The setter writes the status directly and skips ChangeObjStatus, so any transition is
  ''' possible. Setting LOADED after edits makes SaveToDB write nothing. Setting NEW on a loaded
  ''' record makes the next SaveToDB insert a second row instead of updating the first.
  ''' </summary>
  Public Property ObjStatus() As SysConst.SysObjStatusConstants
    Get
      Return lObjStatus
    End Get
    Set(ByVal Value As SysConst.SysObjStatusConstants)
      If lObjStatus <> Value Then
        lObjStatus = Value
      End If
    End Set
  End Property
  ''' <summary>
  ''' Some failure paths assign a fresh message and then append ErrorToString(). Others, such as a
  ''' missing row in LoadDataFromDB, only append, so text from an earlier failure can stay in front.
  ''' Read it right after a method returns False.
  ''' </summary>
  Public ReadOnly Property ErrorMessage() As String
    Get
      Return strErrorMsg
    End Get
  End Property

  '定义类内属性
  Public Property PreBillID() As Integer
    Get
      Return lPreBillID
    End Get
    Set(ByVal Value As Integer)
      ' Unlike the other setters, this one does not call ChangeObjStatus. Changing only the key on
      ' a LOADED object leaves SaveToDB idle. Once another property marks the object CHANGED, the
      ' UPDATE targets the new key, because GetUpdateSQL puts lPreBillID in its WHERE clause.
      lPreBillID = Value
    End Set
  End Property

  ''' <summary>
  ''' This setter and all the ones below call ChangeObjStatus only when the value really differs.
  ''' Assigning the value already held keeps a LOADED object LOADED, and SaveToDB then writes
  ''' nothing. MakeToMBL refuses to run when this id is positive, and both Make methods set it from
  ''' the new bill after saving.
  ''' </summary>
  Public Property OrderBillID() As Integer
    Get
      Return lOrderBillID
    End Get
    Set(ByVal value As Integer)
      If (lOrderBillID <> value) Then
        lOrderBillID = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' MakeToHBL refuses to run when this id is above 0. ClearData sets -1, so a new or cleared
  ''' booking passes that check.
  ''' </summary>
  Public Property HBillID() As Integer
    Get
      Return lHBillID
    End Get
    Set(ByVal value As Integer)
      If (lHBillID <> value) Then
        lHBillID = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OutID() As Integer
    Get
      Return lOutID
    End Get
    Set(ByVal value As Integer)
      If (lOutID <> value) Then
        lOutID = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' SaveToDB passes this id to InitNewPreBill only when the object is NEW and the id is above 0.
  ''' The -1 left by ClearData skips that call.
  ''' </summary>
  Public Property VslScheduleID() As Integer
    Get
      Return lVslScheduleID
    End Get
    Set(ByVal value As Integer)
      If (lVslScheduleID <> value) Then
        lVslScheduleID = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property VslDisSchID() As Integer
    Get
      Return lVslDisSchID
    End Get
    Set(ByVal value As Integer)
      If (lVslDisSchID <> value) Then
        lVslDisSchID = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' When this is still empty at insert time, SetFlowNo fills it from FL_GenerateFlowNo. A code set
  ''' here beforehand is kept and written as it is.
  ''' </summary>
  Public Property PreBillCode() As String
    Get
      Return strPreBillCode
    End Get
    Set(ByVal value As String)
      If (strPreBillCode <> value) Then
        strPreBillCode = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' SaveToDB stamps neither this nor LatestDate; the insert and the update write whatever the
  ''' object holds. A date never set after ClearData goes out as 1900-01-01 00:00:00. MakeToHBL
  ''' gives the house bill Today rather than this value.
  ''' </summary>
  Public Property MakingDate() As Date
    Get
      Return dtMakingDate
    End Get
    Set(ByVal value As Date)
      If (dtMakingDate <> value) Then
        dtMakingDate = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property MakingPersonNo() As String
    Get
      Return strMakingPersonNo
    End Get
    Set(ByVal value As String)
      If (strMakingPersonNo <> value) Then
        strMakingPersonNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property LatestDate() As Date
    Get
      Return dtLatestDate
    End Get
    Set(ByVal value As Date)
      If (dtLatestDate <> value) Then
        dtLatestDate = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property LatestPersonNo() As String
    Get
      Return strLatestPersonNo
    End Get
    Set(ByVal value As String)
      If (strLatestPersonNo <> value) Then
        strLatestPersonNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '空海运:见枚举
  Public Property AirSeaType() As Integer
    Get
      Return lAirSeaType
    End Get
    Set(ByVal value As Integer)
      ' Copied unchanged to the voyage part in MakeToHBL and to the order bill in MakeToMBL,
      ' together with ImExType and WholePartType. All three are written as bare numbers in both
      ' SQL builders.
      If (lAirSeaType <> value) Then
        lAirSeaType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '整拼:见枚举
  Public Property WholePartType() As Integer
    Get
      Return lWholePartType
    End Get
    Set(ByVal value As Integer)
      If (lWholePartType <> value) Then
        lWholePartType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '进出口:见枚举
  Public Property ImExType() As Integer
    Get
      Return lImExType
    End Get
    Set(ByVal value As Integer)
      If (lImExType <> value) Then
        lImExType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property VessleNo() As String
    Get
      Return strVessleNo
    End Get
    Set(ByVal value As String)
      If (strVessleNo <> value) Then
        strVessleNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Vessel number, vessel name, voyage and ShippingDate travel together into the voyage part in
  ''' MakeToHBL and into the order bill in MakeToMBL.
  ''' </summary>
  Public Property VessleName() As String
    Get
      Return strVessleName
    End Get
    Set(ByVal value As String)
      If (strVessleName <> value) Then
        strVessleName = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Voyage() As String
    Get
      Return strVoyage
    End Get
    Set(ByVal value As String)
      If (strVoyage <> value) Then
        strVoyage = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ShippingDate() As Date
    Get
      Return dtShippingDate
    End Get
    Set(ByVal value As Date)
      If (dtShippingDate <> value) Then
        dtShippingDate = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Stored and reloaded with the booking, but neither Make method passes it on to a bill.
  ''' </summary>
  Public Property CFSCutDate() As Date
    Get
      Return dtCFSCutDate
    End Get
    Set(ByVal value As Date)
      If (dtCFSCutDate <> value) Then
        dtCFSCutDate = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Load, middle and delivery port numbers and names all go to Obj_Port in both Make methods, each
  ''' number with its name.
  ''' </summary>
  Public Property LoadPortNo() As String
    Get
      Return strLoadPortNo
    End Get
    Set(ByVal value As String)
      If (strLoadPortNo <> value) Then
        strLoadPortNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property LoadPortName() As String
    Get
      Return strLoadPortName
    End Get
    Set(ByVal value As String)
      If (strLoadPortName <> value) Then
        strLoadPortName = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' In both Make methods the middle port feeds two targets: Obj_Port's middle port and
  ''' Obj_DisVslvoyage's discharge port. The bill's discharge port therefore always equals this
  ''' value.
  ''' </summary>
  Public Property MiddlePortNo() As String
    Get
      Return strMiddlePortNo
    End Get
    Set(ByVal value As String)
      If (strMiddlePortNo <> value) Then
        strMiddlePortNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property MiddlePortName() As String
    Get
      Return strMiddlePortName
    End Get
    Set(ByVal value As String)
      If (strMiddlePortName <> value) Then
        strMiddlePortName = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property DeliveryPortNo() As String
    Get
      Return strDeliveryPortNo
    End Get
    Set(ByVal value As String)
      If (strDeliveryPortNo <> value) Then
        strDeliveryPortNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property DeliveryPortName() As String
    Get
      Return strDeliveryPortName
    End Get
    Set(ByVal value As String)
      If (strDeliveryPortName <> value) Then
        strDeliveryPortName = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' CargoSource and Destination go to Obj_Port in both Make methods, next to the port fields.
  ''' </summary>
  Public Property CargoSource() As String
    Get
      Return strCargoSource
    End Get
    Set(ByVal value As String)
      If (strCargoSource <> value) Then
        strCargoSource = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Destination() As String
    Get
      Return strDestination
    End Get
    Set(ByVal value As String)
      If (strDestination <> value) Then
        strDestination = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Customer number, Tel, Fax and CustomerCode go to the customer part in both Make methods.
  ''' </summary>
  Public Property CustomerNo() As String
    Get
      Return strCustomerNo
    End Get
    Set(ByVal value As String)
      If (strCustomerNo <> value) Then
        strCustomerNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CustomerName() As String
    Get
      Return strCustomerName
    End Get
    Set(ByVal value As String)
      If (strCustomerName <> value) Then
        strCustomerName = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property SectionName() As String
    Get
      Return strSectionName
    End Get
    Set(ByVal value As String)
      If (strSectionName <> value) Then
        strSectionName = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' MakeToHBL copies this number into the customer part. MakeToMBL copies Contactor instead and
  ''' leaves the number out.
  ''' </summary>
  Public Property ContactorNo() As String
    Get
      Return strContactorNo
    End Get
    Set(ByVal value As String)
      If (strContactorNo <> value) Then
        strContactorNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Contactor() As String
    Get
      Return strContactor
    End Get
    Set(ByVal value As String)
      If (strContactor <> value) Then
        strContactor = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Tel() As String
    Get
      Return strTel
    End Get
    Set(ByVal value As String)
      If (strTel <> value) Then
        strTel = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Fax() As String
    Get
      Return strFax
    End Get
    Set(ByVal value As String)
      If (strFax <> value) Then
        strFax = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property EMail() As String
    Get
      Return strEMail
    End Get
    Set(ByVal value As String)
      If (strEMail <> value) Then
        strEMail = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CustomerCode() As String
    Get
      Return strCustomerCode
    End Get
    Set(ByVal value As String)
      If (strCustomerCode <> value) Then
        strCustomerCode = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' MakeToHBL turns this into HBillNote. MakeToMBL first puts it into OrderBillNote and then
  ''' overwrites it with OrderNote.
  ''' </summary>
  Public Property PriBillNote() As String
    Get
      Return strPriBillNote
    End Get
    Set(ByVal value As String)
      If (strPriBillNote <> value) Then
        strPriBillNote = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '散货件数
  Public Property QuantityCount() As Integer
    Get
      Return lQuantityCount
    End Get
    Set(ByVal value As Integer)
      If (lQuantityCount <> value) Then
        lQuantityCount = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '散货重量
  Public Property WeightCount() As Decimal
    Get
      Return cWeightCount
    End Get
    Set(ByVal value As Decimal)
      ' LoadDataFromDB fills this Decimal from SB_MyVal through an implicit conversion that Option
      ' Strict Off allows. Both SQL builders concatenate it without quotes, as they do VolumnCount
      ' and NetWtCount.
      If (cWeightCount <> value) Then
        cWeightCount = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '散货体积
  Public Property VolumnCount() As Decimal
    Get
      Return cVolumnCount
    End Get
    Set(ByVal value As Decimal)
      If (cVolumnCount <> value) Then
        cVolumnCount = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '内装货:见枚举
  Public Property CargoType() As Integer
    Get
      Return lCargoType
    End Get
    Set(ByVal value As Integer)
      If (lCargoType <> value) Then
        lCargoType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' PackageNo, Package and CargoNameC go to the quantity part in both Make methods, beside the
  ''' counts, weight, volume and CargoType.
  ''' </summary>
  Public Property PackageNo() As String
    Get
      Return strPackageNo
    End Get
    Set(ByVal value As String)
      If (strPackageNo <> value) Then
        strPackageNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Package() As String
    Get
      Return strPackage
    End Get
    Set(ByVal value As String)
      If (strPackage <> value) Then
        strPackage = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CargoNameC() As String
    Get
      Return strCargoNameC
    End Get
    Set(ByVal value As String)
      If (strCargoNameC <> value) Then
        strCargoNameC = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '总净重
  Public Property NetWtCount() As Decimal
    Get
      Return cNetWtCount
    End Get
    Set(ByVal value As Decimal)
      ' Both Make methods hand this value to the quantity part's NewWtCount.
      If (cNetWtCount <> value) Then
        cNetWtCount = value
        ChangeObjStatus()
      End If
    End Set
  End Property


  ''' <summary>
  ''' Shipper, consignee, notifier and ConsigneeNo go to Obj_Shipper in both Make methods.
  ''' </summary>
  Public Property Shipper() As String
    Get
      Return strShipper
    End Get
    Set(ByVal value As String)
      If (strShipper <> value) Then
        strShipper = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Consignee() As String
    Get
      Return strConsignee
    End Get
    Set(ByVal value As String)
      If (strConsignee <> value) Then
        strConsignee = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Notifier() As String
    Get
      Return strNotifier
    End Get
    Set(ByVal value As String)
      If (strNotifier <> value) Then
        strNotifier = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Cargo name and Mark go to Obj_CargoName in both Make methods.
  ''' </summary>
  Public Property CargoName() As String
    Get
      Return strCargoName
    End Get
    Set(ByVal value As String)
      If (strCargoName <> value) Then
        strCargoName = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Mark() As String
    Get
      Return strMark
    End Get
    Set(ByVal value As String)
      If (strMark <> value) Then
        strMark = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property StockDate() As Date
    Get
      Return dtStockDate
    End Get
    Set(ByVal value As Date)
      If (dtStockDate <> value) Then
        dtStockDate = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' The time is kept as text, separate from the StockDate date. Both values are copied to
  ''' Obj_Stock in the two Make methods.
  ''' </summary>
  Public Property StkGetTime() As String
    Get
      Return strStkGetTime
    End Get
    Set(ByVal value As String)
      If (strStkGetTime <> value) Then
        strStkGetTime = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '制单位期
  Public Property DocDate() As Date
    Get
      Return dtDocDate
    End Get
    Set(ByVal value As Date)
      ' Stored and reloaded only; neither Make method passes this date on.
      If (dtDocDate <> value) Then
        dtDocDate = value
        ChangeObjStatus()
      End If
    End Set
  End Property


  '提单类型:见枚举
  Public Property HBLType() As Integer
    Get
      Return lHBLType
    End Get
    Set(ByVal value As Integer)
      ' MakeToHBL gives this to the house bill's HBLDeliveryType. MakeToMBL gives the same value
      ' to both the order bill's MBLDeliveryType and the house bill's HBLDeliveryType.
      If (lHBLType <> value) Then
        lHBLType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ConsigneeNo() As String
    Get
      Return strConsigneeNo
    End Get
    Set(ByVal value As String)
      If (strConsigneeNo <> value) Then
        strConsigneeNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '异地/本地报关:见枚举
  Public Property CustomDestType() As Integer
    Get
      Return lCustomDestType
    End Get
    Set(ByVal value As Integer)
      If (lCustomDestType <> value) Then
        lCustomDestType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' In MakeToMBL this value replaces PriBillNote as OrderBillNote, even when it is empty.
  ''' MakeToHBL does not read it.
  ''' </summary>
  Public Property OrderNote() As String
    Get
      Return strOrderNote
    End Get
    Set(ByVal value As String)
      If (strOrderNote <> value) Then
        strOrderNote = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '代报:见枚举
  Public Property CustomType() As Integer
    Get
      Return lCustomType
    End Get
    Set(ByVal value As Integer)
      If (lCustomType <> value) Then
        lCustomType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' CustomDestType, CustomType and this agent number go to Obj_Custom in both Make methods.
  ''' </summary>
  Public Property CustomAgentNo() As String
    Get
      Return strCustomAgentNo
    End Get
    Set(ByVal value As String)
      If (strCustomAgentNo <> value) Then
        strCustomAgentNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '委托确认标记:见枚举
  '0:未确认
  '1:已确认
  Public Property CommitFlag() As Integer
    Get
      Return lCommitFlag
    End Get
    Set(ByVal value As Integer)
      ' Stored and reloaded only. Neither Make method reads the flag, and CommitDate is likewise
      ' only stored.
      If (lCommitFlag <> value) Then
        lCommitFlag = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '委托确认日期
  Public Property CommitDate() As Date
    Get
      Return dtCommitDate
    End Get
    Set(ByVal value As Date)
      If (dtCommitDate <> value) Then
        dtCommitDate = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property PreBillNote() As String
    Get
      Return strPreBillNote
    End Get
    Set(ByVal value As String)
      If (strPreBillNote <> value) Then
        strPreBillNote = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '运输方式:见枚举
  Public Property TransModeType() As Integer
    Get
      Return lTransModeType
    End Get
    Set(ByVal value As Integer)
      If (lTransModeType <> value) Then
        lTransModeType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '支付方式:见枚举
  Public Property PayModeType() As Integer
    Get
      Return lPayModeType
    End Get
    Set(ByVal value As Integer)
      ' Both Make methods send this as the house bill's HMstPayModeType. MakeToMBL also sends it
      ' as the order bill's MstPayModeType.
      If (lPayModeType <> value) Then
        lPayModeType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '预订舱状态:见枚举
  '0:暂存
  '1:预订舱
  '2:放弃预订舱
  '3:已确认订舱
  '4:放弃已确认订舱
  '5:已拉入电子港
  '6:取消已拉入电子港
  '7:已生成船务排载
  '8:取消已生成船务排载 = 提单出口生成通过审核
  '9:出口生成通过审核
  '10:已生成分单
  '11:已生成主单
  '12:已确认舱位

  Public Property PreBillStatus() As Integer
    Get
      Return lPreBillStatus
    End Get
    Set(ByVal value As Integer)
      ' Both Make methods set 10 here after a successful bill save. Because this setter is used, a
      ' LOADED booking becomes CHANGED and is written by the following SaveToDB. No check on the
      ' current value is made before that, and ClearData sets 0.
      If (lPreBillStatus <> value) Then
        lPreBillStatus = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '代码 AgentNo -> VslVoyage
  Public Property AgentNo() As String
    Get
      Return strAgentNo
    End Get
    Set(ByVal value As String)
      If (strAgentNo <> value) Then
        strAgentNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '订舱业务员 SalesNo -> VslVoyage/HBill
  Public Property SalesNo() As String
    Get
      Return strSalesNo
    End Get
    Set(ByVal value As String)
      ' MakeToHBL sends this as the house bill's BLSalesNo. MakeToMBL sends it both as the order
      ' bill's SalesNo and as the house bill's BLSalesNo.
      If (strSalesNo <> value) Then
        strSalesNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '操作员 OPNo -> VslVoyage
  Public Property OPNo() As String
    Get
      Return strOPNo
    End Get
    Set(ByVal value As String)
      If (strOPNo <> value) Then
        strOPNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '订舱人代号 CarrierNo -> VslVoyage
  Public Property CarrierNo() As String
    Get
      Return strCarrierNo
    End Get
    Set(ByVal value As String)
      If (strCarrierNo <> value) Then
        strCarrierNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property


  ''' <summary>
  ''' ClearData sets -1 here, while the other enum-coded fields start at 0. Only MakeToMBL passes
  ''' this on, to the order bill.
  ''' </summary>
  Public Property OperateType() As Integer
    Get
      Return lOperateType
    End Get
    Set(ByVal value As Integer)
      If (lOperateType <> value) Then
        lOperateType = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '代理公司 -> VslVoyage
  Public Property OrderAgentNo() As String
    Get
      Return strOrderAgentNo
    End Get
    Set(ByVal value As String)
      If (strOrderAgentNo <> value) Then
        strOrderAgentNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property


  '部门代号
  Public Property DepartmentNo() As String
    Get
      Return strDepartmentNo
    End Get
    Set(ByVal value As String)
      ' Becomes HDepNo on the house bill in MakeToHBL and DepartmentNo on the order bill in
      ' MakeToMBL.
      If (strDepartmentNo <> value) Then
        strDepartmentNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '抬头
  Public Property InvoHead() As String
    Get
      Return strInvoHead
    End Get
    Set(ByVal value As String)
      ' InvoHead, InvoHeadNo and ContractCode are stored and reloaded, but neither Make method
      ' passes them on.
      If (strInvoHead <> value) Then
        strInvoHead = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '抬头编号
  Public Property InvoHeadNo() As String
    Get
      Return strInvoHeadNo
    End Get
    Set(ByVal value As String)
      If (strInvoHeadNo <> value) Then
        strInvoHeadNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '合同号
  Public Property ContractCode() As String
    Get
      Return strContractCode
    End Get
    Set(ByVal value As String)
      If (strContractCode <> value) Then
        strContractCode = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Passed only by MakeToMBL, to the order bill.
  ''' </summary>
  Public Property PreETADate() As Date
    Get
      Return dtPreETADate
    End Get
    Set(ByVal value As Date)
      If (dtPreETADate <> value) Then
        dtPreETADate = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Passed only by MakeToMBL, as Obj_Shipper's second notifier.
  ''' </summary>
  Public Property Notifier2() As String
    Get
      Return strNotifier2
    End Get
    Set(ByVal value As String)
      If (strNotifier2 <> value) Then
        strNotifier2 = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Passed only by MakeToMBL, to Obj_Port.
  ''' </summary>
  Public Property PortRegionNo() As String
    Get
      Return strPortRegionNo
    End Get
    Set(ByVal value As String)
      If (strPortRegionNo <> value) Then
        strPortRegionNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' PayAtPlace, HMstPayModeName, HBLOriCount and IssuePlaceNo reach only MakeToHBL, which copies
  ''' them into the house bill.
  ''' </summary>
  Public Property PayAtPlace() As String
    Get
      Return strPayAtPlace
    End Get
    Set(ByVal value As String)
      If (strPayAtPlace <> value) Then
        strPayAtPlace = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property HMstPayModeName() As String
    Get
      Return strHMstPayModeName
    End Get
    Set(ByVal value As String)
      If (strHMstPayModeName <> value) Then
        strHMstPayModeName = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property HBLOriCount() As Integer
    Get
      Return lHBLOriCount
    End Get
    Set(ByVal value As Integer)
      If (lHBLOriCount <> value) Then
        lHBLOriCount = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property IssuePlaceNo() As String
    Get
      Return strIssuePlaceNo
    End Get
    Set(ByVal value As String)
      If (strIssuePlaceNo <> value) Then
        strIssuePlaceNo = value
        ChangeObjStatus()
      End If
    End Set
  End Property

  'Obj_DisVsl_Voyage:

  '订舱单
  Default Public ReadOnly Property MHBLCode(ByVal lType As Integer) As String
    Get
      ' Index 0 gives the order bill code and any other index gives the master code. Among the
      ' methods here, only a successful MakeToMBL sets these two fields; LoadDataFromDB does not
      ' read them and ClearData does not reset them. As the Default property it is reached as
      ' booking(0) or booking(1), and strMasterCode is also what MakeToHBL sends as BLCode.
      Select Case lType
        Case 0
          Return strOrderBillCode
        Case Else
          Return strMasterCode
      End Select
    End Get
  End Property

  '定义类内方法
  ' 装载数据
  '****************************************************
  '参数:
  'lKey:主键,如果<=0 则用现存的
  ' 说明: 如果提供的关键字可以找到对象则用新的关键字代替对象的旧关键字,否则不改变对象的旧关键字
  '****************************************************
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    ' Runtime errors in this body jump to LErrorProc. A failure inside LoadDataFromDB comes back
    ' as False and is sent there by the GoTo below, so both cases end in ClearData.
    On Error GoTo LErrorProc

    Dim bResultValue As Boolean

    ' Only a negative argument falls back to PreBillID; 0 is passed on to the query unchanged.
    ' Example: LoadFromDB() on a booking holding PreBillID 57 reads row 57.
    If lKey < 0 Then
      lKey = PreBillID
    End If

    ' Still negative means no key was given and the object has none, as after ClearData. The
    ' method returns False here without clearing fields or setting a message.
    If lKey < 0 Then
      Return False
    End If

    bResultValue = False

    If G_objService.DB_IsConnect Then
      If Me.LoadDataFromDB(lKey) Then
        ' LoadDataFromDB does not read the PreBillID column, so the key is stored here, and only
        ' after a row was found.
        lPreBillID = lKey
        bResultValue = True
      Else
        GoTo LErrorProc
      End If
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo LErrorProc
    End If

    ' LoadDataFromDB writes the private fields directly and bypasses ChangeObjStatus, so LOADED is
    ' set explicitly here. Later property changes then turn the object into CHANGED.
    lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_LOADED

    Return bResultValue
' Every failure ends here, including a key with no row. ClearData resets the object to NEW with
' PreBillID -1, so the data held before the call is lost, not kept.
LErrorProc:
    ClearData()
    strErrorMsg = strErrorMsg & ErrorToString()
    Return False
  End Function

  '拷贝数据
  ' 说明:
  '    从数据库拷贝到控件的对象,处理后保密在另存时恢复为新增状态
  '****************************************************
  '参数:
  'lKey:主键
  ' 说明: 如果提供的关键字有对象可以拷贝
  '****************************************************
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    ' Same fallback as LoadFromDB: only a negative argument is replaced by the current key.
    If lKey < 0 Then
      lKey = PreBillID
    End If

    If lKey < 0 Then  '如果没有提供关键字
      Return False
    End If

    ' Already loaded with this key: the status flips to NEW without rereading, and the key becomes
    ' -1 as below. The next SaveToDB inserts a new row, because it goes by status, not by key.
    If lKey = lPreBillID And lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_LOADED Then
      lPreBillID = -1
      '如果条件是已经装载的数据
      lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
      Return True
    End If

    ' For any other key or state the row is read first; when this returns False, LoadFromDB's
    ' failure path has already cleared the object. On success every loaded field stays, including
    ' OrderBillID, HBillID, PreBillStatus and PreBillCode. The copy still refuses MakeToHBL when
    ' HBillID is positive, and SetFlowNo keeps the old code at insert.
    If LoadFromDB(lKey) Then
      lPreBillID = -1
      lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_NEW

      Return True
    Else
      Return False
    End If
  End Function

  '保存数据
  ' 说明:
  '****************************************************
  '参数:
  '说明:该函数假定数据关键字不会被传入
  '****************************************************
  Public Function SaveToDB() As Boolean

    ' Errors jump to LErrorProc. Unlike LoadFromDB's handler, it keeps all fields and the status,
    ' so a failed save can be retried as it is.
    On Error GoTo LErrorProc

    Dim strSQL As String
    Dim bResultValue As Boolean

    ' The action depends on lObjStatus only. NEW inserts, CHANGED updates the row named by
    ' lPreBillID, and LOADED writes nothing.
    If G_objService.DB_IsConnect Then
      Select Case lObjStatus
        Case SysConst.SysObjStatusConstants.OBJ_STATUS_NEW '新增状态
          '如果对象中有VslScheduleID 则继承
          If (lVslScheduleID > 0) Then
            ' Runs before the INSERT is built, so any field values it leaves on the object become
            ' part of the new row.
            InitNewPreBill(lVslScheduleID)
          End If
          '设置流水号
          SetFlowNo()
          ' Built after SetFlowNo, so a generated PreBillCode is already in the statement.
          strSQL = GetInsertSQL()
          ' The returned id is stored before it is checked. Example: a return of 57 sets
          ' lPreBillID to 57 and the status to LOADED. A return of 0 or less stays in lPreBillID
          ' while the status stays NEW. Calling SaveToDB again then inserts again, with the same
          ' PreBillCode, because the code is no longer empty.
          lPreBillID = G_objService.DB_GetInsertID(strSQL, False)
          If lPreBillID > 0 Then        '如果有了唯一指
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_LOADED
            bResultValue = True
          Else
            strErrorMsg = "新增数据错误!"
            GoTo LErrorProc
          End If

        Case SysConst.SysObjStatusConstants.OBJ_STATUS_CHANGED '改的状态
          ' The UPDATE rewrites all 81 columns from the object, not only those whose setters ran,
          ' and finds the row by lPreBillID.
          strSQL = GetUpdateSQL()
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_LOADED
            bResultValue = True
          Else
            strErrorMsg = "更新数据错误!"
            GoTo LErrorProc
          End If

        Case SysConst.SysObjStatusConstants.OBJ_STATUS_LOADED '已经存了
          '不做什么
          bResultValue = True

        ' DELETED is refused here, as is any value set through ObjStatus outside the three handled
        ' states. Delete itself leaves the object NEW, not DELETED.
        Case Else
          strErrorMsg = "当前对象状态错误!"
          GoTo LErrorProc
      End Select
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo LErrorProc
    End If

    Return bResultValue
LErrorProc:
    strErrorMsg = strErrorMsg & ErrorToString()
    Return False
  End Function

  '删除数据
  '****************************************************
  '参数:
  'lKey:主键,如果<=0 则用现存的
  ' 说明: 如果提供的关键字可以找到对象则用新的关键字代替对象的旧关键字,否则不改变对象的旧关键字
  '****************************************************
  Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    Dim strSQL As String
    On Error GoTo LErrorProc

    Dim bResultValue As Boolean

    ' As in LoadFromDB, only a negative key falls back to PreBillID. The key may name a different
    ' row from the one held; this object is still cleared afterwards.
    If lKey < 0 Then
      lKey = PreBillID
    End If

    If lKey < 0 Then
      bResultValue = False
      strErrorMsg = "请输入编号!"
      Return bResultValue
    End If

    bResultValue = False

    If G_objService.DB_IsConnect Then
      ' Only SvcPreBill is touched; this statement does not remove the SvcPreBillCon lines with
      ' the same PreBillID.
      strSQL = "Delete From SvcPreBill Where PreBillID= " & lKey
      If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
        ' The status and fields are reset after the row is gone. ClearData below also makes the
        ' key -1, so a later SaveToDB on this object inserts a new row rather than updating the
        ' deleted one.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_NEW
        bResultValue = True
      Else
        ' On this failure the fields stay as they were, because LErrorProc here does not call
        ' ClearData.
        strErrorMsg = "删除数据错误!"
        GoTo LErrorProc
      End If
      bResultValue = True
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo LErrorProc
    End If

    ClearData()

    Return bResultValue
LErrorProc:
    strErrorMsg = strErrorMsg & ErrorToString()
    Return False
  End Function

  '装载数据
  '****************************************************
  '参数:
  'lKey:主键,如果<=0 则用现存的
  ' 说明:
  '****************************************************
  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    Dim objRs As Recordset
    Dim strSQL As String

    On Error GoTo LErrorProc

    Dim bResultValue As Boolean

    ' The key is concatenated as a bare number, and only the first row of the result is read.
    strSQL = "Select * From SvcPreBill Where PreBillID = " & lKey
    objRs = G_objService.DB_ExecSelectSQL(strSQL, False)

    ' A key with no row returns False without a message of its own. LoadFromDB then jumps to its
    ' handler and clears the object.
    If objRs.EOF Then   '如果没有
      bResultValue = False
      objRs.Close()
      Return bResultValue
    End If

    bResultValue = True

    ' Columns are read by name, so a renamed or absent column raises an error that reaches
    ' LErrorProc. Integer and Decimal fields pass through SB_MyVal, strings through SB_MyTrim and
    ' dates through DB_MyDate. The same 81 columns appear in GetUpdateSQL, GetInsertSQL and
    ' ClearData.
    lOrderBillID = G_objService.SB_MyVal(objRs.Fields("OrderBillID").Value)     '
    lHBillID = G_objService.SB_MyVal(objRs.Fields("HBillID").Value)     '
    lOutID = G_objService.SB_MyVal(objRs.Fields("OutID").Value)     '
    lVslScheduleID = G_objService.SB_MyVal(objRs.Fields("VslScheduleID").Value)     '
    lVslDisSchID = G_objService.SB_MyVal(objRs.Fields("VslDisSchID").Value)     '
    strPreBillCode = G_objService.SB_MyTrim(objRs.Fields("PreBillCode").Value)     '订舱号
    dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)     '制单日期
    strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)     '制单人
    dtLatestDate = G_objService.DB_MyDate(objRs.Fields("LatestDate").Value)     '最新作业日期
    strLatestPersonNo = G_objService.SB_MyTrim(objRs.Fields("LatestPersonNo").Value)     '最新作业人
    lAirSeaType = G_objService.SB_MyVal(objRs.Fields("AirSeaType").Value)     '空海运:见枚举
    lWholePartType = G_objService.SB_MyVal(objRs.Fields("WholePartType").Value)     '整拼:见枚举
    lImExType = G_objService.SB_MyVal(objRs.Fields("ImExType").Value)     '进出口:见枚举
    strVessleNo = G_objService.SB_MyTrim(objRs.Fields("VessleNo").Value)     '船名/航次
    strVessleName = G_objService.SB_MyTrim(objRs.Fields("VessleName").Value)     '
    strVoyage = G_objService.SB_MyTrim(objRs.Fields("Voyage").Value)     '
    dtShippingDate = G_objService.DB_MyDate(objRs.Fields("ShippingDate").Value)     '船期
    dtCFSCutDate = G_objService.DB_MyDate(objRs.Fields("CFSCutDate").Value)     '截仓期
    strLoadPortNo = G_objService.SB_MyTrim(objRs.Fields("LoadPortNo").Value)     '起始港
    strLoadPortName = G_objService.SB_MyTrim(objRs.Fields("LoadPortName").Value)     '
    strMiddlePortNo = G_objService.SB_MyTrim(objRs.Fields("MiddlePortNo").Value)     '中转港
    strMiddlePortName = G_objService.SB_MyTrim(objRs.Fields("MiddlePortName").Value)     '
    strDeliveryPortNo = G_objService.SB_MyTrim(objRs.Fields("DeliveryPortNo").Value)     '目的港
    strDeliveryPortName = G_objService.SB_MyTrim(objRs.Fields("DeliveryPortName").Value)     '
    strCargoSource = G_objService.SB_MyTrim(objRs.Fields("CargoSource").Value)     '货源地
    strDestination = G_objService.SB_MyTrim(objRs.Fields("Destination").Value)     '目的地
    strCustomerNo = G_objService.SB_MyTrim(objRs.Fields("CustomerNo").Value)     '委托客户
    strCustomerName = G_objService.SB_MyTrim(objRs.Fields("CustomerName").Value)     '
    strSectionName = G_objService.SB_MyTrim(objRs.Fields("SectionName").Value)     '
    strContactorNo = G_objService.SB_MyTrim(objRs.Fields("ContactorNo").Value)     '联系人明细
    strContactor = G_objService.SB_MyTrim(objRs.Fields("Contactor").Value)     '
    strTel = G_objService.SB_MyTrim(objRs.Fields("Tel").Value)     '
    strFax = G_objService.SB_MyTrim(objRs.Fields("Fax").Value)     '
    strEMail = G_objService.SB_MyTrim(objRs.Fields("EMail").Value)     '
    strCustomerCode = G_objService.SB_MyTrim(objRs.Fields("CustomerCode").Value)     '
    strPriBillNote = G_objService.SB_MyTrim(objRs.Fields("PriBillNote").Value)     '订舱备注
    lQuantityCount = G_objService.SB_MyVal(objRs.Fields("QuantityCount").Value)     '散货件数
    cWeightCount = G_objService.SB_MyVal(objRs.Fields("WeightCount").Value)     '散货重量
    cVolumnCount = G_objService.SB_MyVal(objRs.Fields("VolumnCount").Value)     '散货体积
    lCargoType = G_objService.SB_MyVal(objRs.Fields("CargoType").Value)     '内装货:见枚举
    strPackageNo = G_objService.SB_MyTrim(objRs.Fields("PackageNo").Value)     '数量代码
    strPackage = G_objService.SB_MyTrim(objRs.Fields("Package").Value)     '
    strCargoNameC = G_objService.SB_MyTrim(objRs.Fields("CargoNameC").Value)     '
    cNetWtCount = G_objService.SB_MyVal(objRs.Fields("NetWtCount").Value)     '总净重
    strShipper = G_objService.SB_MyTrim(objRs.Fields("Shipper").Value)     '发货人
    strConsignee = G_objService.SB_MyTrim(objRs.Fields("Consignee").Value)     '收货人
    strNotifier = G_objService.SB_MyTrim(objRs.Fields("Notifier").Value)     '通知人
    strCargoName = G_objService.SB_MyTrim(objRs.Fields("CargoName").Value)     '货物名称
    strMark = G_objService.SB_MyTrim(objRs.Fields("Mark").Value)     '唛头
    dtStockDate = G_objService.DB_MyDate(objRs.Fields("StockDate").Value)     '进仓期
    strStkGetTime = G_objService.SB_MyTrim(objRs.Fields("StkGetTime").Value)     '进仓时间
    dtDocDate = G_objService.DB_MyDate(objRs.Fields("DocDate").Value)     '至单位期
    lHBLType = G_objService.SB_MyVal(objRs.Fields("HBLType").Value)     '提单类型:见枚举
    strConsigneeNo = G_objService.SB_MyTrim(objRs.Fields("ConsigneeNo").Value)     '客户编码
    lCustomDestType = G_objService.SB_MyVal(objRs.Fields("CustomDestType").Value)     '异地/本地报关:见枚举
    strOrderNote = G_objService.SB_MyTrim(objRs.Fields("OrderNote").Value)     '委托备注
    lCustomType = G_objService.SB_MyVal(objRs.Fields("CustomType").Value)     '代报:见枚举
    strCustomAgentNo = G_objService.SB_MyTrim(objRs.Fields("CustomAgentNo").Value)     '报关行代号
    lCommitFlag = G_objService.SB_MyVal(objRs.Fields("CommitFlag").Value)     '委托确认标记:见枚举
    dtCommitDate = G_objService.DB_MyDate(objRs.Fields("CommitDate").Value)     '委托确认日期
    strPreBillNote = G_objService.SB_MyTrim(objRs.Fields("PreBillNote").Value)     '预订备注
    lTransModeType = G_objService.SB_MyVal(objRs.Fields("TransModeType").Value)     '运输方式:见枚举
    lPayModeType = G_objService.SB_MyVal(objRs.Fields("PayModeType").Value)     '支付方式:见枚举
    lPreBillStatus = G_objService.SB_MyVal(objRs.Fields("PreBillStatus").Value)     '预订舱状态:见枚举
    strAgentNo = G_objService.SB_MyTrim(objRs.Fields("AgentNo").Value)     '代码 AgentNo -> VslVoyage
    strSalesNo = G_objService.SB_MyTrim(objRs.Fields("SalesNo").Value)     '订舱业务员 SalesNo -> VslVoyage/HBill
    strOPNo = G_objService.SB_MyTrim(objRs.Fields("OPNo").Value)     '操作员 OPNo -> VslVoyage
    strCarrierNo = G_objService.SB_MyTrim(objRs.Fields("CarrierNo").Value)     '订舱人代号 CarrierNo -> VslVoyage
    strOrderAgentNo = G_objService.SB_MyTrim(objRs.Fields("OrderAgentNo").Value)     '代理公司 -> VslVoyage
    lOperateType = G_objService.SB_MyVal(objRs.Fields("OperateType").Value)     '业务操作方式
    strDepartmentNo = G_objService.SB_MyTrim(objRs.Fields("DepartmentNo").Value)     '部门代号
    strInvoHead = G_objService.SB_MyTrim(objRs.Fields("InvoHead").Value)     '抬头
    strInvoHeadNo = G_objService.SB_MyTrim(objRs.Fields("InvoHeadNo").Value)     '抬头编号
    strContractCode = G_objService.SB_MyTrim(objRs.Fields("ContractCode").Value)     '合同号
    dtPreETADate = G_objService.DB_MyDate(objRs.Fields("PreETADate").Value)     'OrderBill--.
    strNotifier2 = G_objService.SB_MyTrim(objRs.Fields("Notifier2").Value)     'OrderBill--.
    strPortRegionNo = G_objService.SB_MyTrim(objRs.Fields("PortRegionNo").Value)     'OrderBill--.
    strPayAtPlace = G_objService.SB_MyTrim(objRs.Fields("PayAtPlace").Value)     'OrderBill--.
    strHMstPayModeName = G_objService.SB_MyTrim(objRs.Fields("HMstPayModeName").Value)     'OrderBill--.
    lHBLOriCount = G_objService.SB_MyVal(objRs.Fields("HBLOriCount").Value)     'OrderBill--.
    strIssuePlaceNo = G_objService.SB_MyTrim(objRs.Fields("IssuePlaceNo").Value)     'OrderBill--.

    ' The recordset is closed here on success. On the error path it is closed only while still
    ' open.
    objRs.Close()

    Return bResultValue
LErrorProc:
    ' objRs is checked for Nothing before its State is read, since the error may have come from
    ' the select call itself.
    If Not objRs Is Nothing AndAlso (objRs.State And ObjectStateEnum.adStateOpen) <> 0 Then
      objRs.Close()
    End If
    strErrorMsg = strErrorMsg & ErrorToString()
    Return False
  End Function

  '产生更新语句
  '****************************************************
  '参数:
  ' 说明:
  '****************************************************
  Private Function GetUpdateSQL() As String
    Dim strSQL As String

    ' Text fields are wrapped in single quotes after SB_FormatSQLString, Integer and Decimal
    ' fields are concatenated bare, and dates are formatted as yyyy-MM-dd HH:mm:ss inside quotes.
    ' Example: dtShippingDate of 1900-01-01 from ClearData becomes ShippingDate='1900-01-01
    ' 00:00:00'.
    strSQL = "Update SvcPreBill Set "     '
    strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
    strSQL = strSQL & "HBillID=" & lHBillID & ","
    strSQL = strSQL & "OutID=" & lOutID & ","
    strSQL = strSQL & "VslScheduleID=" & lVslScheduleID & ","
    strSQL = strSQL & "VslDisSchID=" & lVslDisSchID & ","
    strSQL = strSQL & "PreBillCode='" & G_objService.SB_FormatSQLString(strPreBillCode) & "',"    '订舱号
    strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"    '制单日期
    strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"    '制单人
    strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"    '最新作业日期
    strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"    '最新作业人
    strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","    '空海运:见枚举
    strSQL = strSQL & "WholePartType=" & lWholePartType & ","    '整拼:见枚举
    strSQL = strSQL & "ImExType=" & lImExType & ","    '进出口:见枚举
    strSQL = strSQL & "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"    '船名/航次
    strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
    strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
    strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"    '船期
    strSQL = strSQL & "CFSCutDate='" & Format(dtCFSCutDate, "yyyy-MM-dd HH:mm:ss") & "',"    '截仓期
    strSQL = strSQL & "LoadPortNo='" & G_objService.SB_FormatSQLString(strLoadPortNo) & "',"    '起始港
    strSQL = strSQL & "LoadPortName='" & G_objService.SB_FormatSQLString(strLoadPortName) & "',"
    strSQL = strSQL & "MiddlePortNo='" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"    '中转港
    strSQL = strSQL & "MiddlePortName='" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
    strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"    '目的港
    strSQL = strSQL & "DeliveryPortName='" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
    strSQL = strSQL & "CargoSource='" & G_objService.SB_FormatSQLString(strCargoSource) & "',"    '货源地
    strSQL = strSQL & "Destination='" & G_objService.SB_FormatSQLString(strDestination) & "',"    '目的地
    strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"    '委托客户
    strSQL = strSQL & "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
    strSQL = strSQL & "SectionName='" & G_objService.SB_FormatSQLString(strSectionName) & "',"
    strSQL = strSQL & "ContactorNo='" & G_objService.SB_FormatSQLString(strContactorNo) & "',"    '联系人明细
    strSQL = strSQL & "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
    strSQL = strSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
    strSQL = strSQL & "Fax='" & G_objService.SB_FormatSQLString(strFax) & "',"
    strSQL = strSQL & "EMail='" & G_objService.SB_FormatSQLString(strEMail) & "',"
    strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
    strSQL = strSQL & "PriBillNote='" & G_objService.SB_FormatSQLString(strPriBillNote) & "',"    '订舱备注
    strSQL = strSQL & "QuantityCount=" & lQuantityCount & ","    '散货件数
    strSQL = strSQL & "WeightCount=" & cWeightCount & ","    '散货重量
    strSQL = strSQL & "VolumnCount=" & cVolumnCount & ","    '散货体积
    strSQL = strSQL & "CargoType=" & lCargoType & ","    '内装货:见枚举
    strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"    '数量代码
    strSQL = strSQL & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
    strSQL = strSQL & "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
    strSQL = strSQL & "NetWtCount=" & cNetWtCount & ","    '总净重
    strSQL = strSQL & "Shipper='" & G_objService.SB_FormatSQLString(strShipper) & "',"    '发货人
    strSQL = strSQL & "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"    '收货人
    strSQL = strSQL & "Notifier='" & G_objService.SB_FormatSQLString(strNotifier) & "',"    '通知人
    strSQL = strSQL & "CargoName='" & G_objService.SB_FormatSQLString(strCargoName) & "',"    '货物名称
    strSQL = strSQL & "Mark='" & G_objService.SB_FormatSQLString(strMark) & "',"    '唛头
    strSQL = strSQL & "StockDate='" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"    '进仓期
    strSQL = strSQL & "StkGetTime='" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"    '进仓时间
    strSQL = strSQL & "DocDate='" & Format(dtDocDate, "yyyy-MM-dd HH:mm:ss") & "',"    '至单位期
    strSQL = strSQL & "HBLType=" & lHBLType & ","    '提单类型:见枚举
    strSQL = strSQL & "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"    '客户编码
    strSQL = strSQL & "CustomDestType=" & lCustomDestType & ","    '异地/本地报关:见枚举
    strSQL = strSQL & "OrderNote='" & G_objService.SB_FormatSQLString(strOrderNote) & "',"    '委托备注
    strSQL = strSQL & "CustomType=" & lCustomType & ","    '代报:见枚举
    strSQL = strSQL & "CustomAgentNo='" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"    '报关行代号
    strSQL = strSQL & "CommitFlag=" & lCommitFlag & ","    '委托确认标记:见枚举
    strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"    '委托确认日期
    strSQL = strSQL & "PreBillNote='" & G_objService.SB_FormatSQLString(strPreBillNote) & "',"    '预订备注
    strSQL = strSQL & "TransModeType=" & lTransModeType & ","    '运输方式:见枚举
    strSQL = strSQL & "PayModeType=" & lPayModeType & ","    '支付方式:见枚举
    strSQL = strSQL & "PreBillStatus=" & lPreBillStatus & ","    '预订舱状态:见枚举
    strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"    '代码 AgentNo -> VslVoyage
    strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"    '订舱业务员 SalesNo -> VslVoyage/HBill
    strSQL = strSQL & "OPNo='" & G_objService.SB_FormatSQLString(strOPNo) & "',"    '操作员 OPNo -> VslVoyage
    strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"    '订舱人代号 CarrierNo -> VslVoyage
    strSQL = strSQL & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"    '代理公司 -> VslVoyage
    strSQL = strSQL & "OperateType=" & lOperateType & ","    '业务操作方式
    strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"    '部门代号
    strSQL = strSQL & "InvoHead='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"    '抬头
    strSQL = strSQL & "InvoHeadNo='" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"    '抬头编号
    strSQL = strSQL & "ContractCode='" & G_objService.SB_FormatSQLString(strContractCode) & "',"    '合同号
    strSQL = strSQL & "PreETADate='" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"    'OrderBill--.
    strSQL = strSQL & "Notifier2='" & G_objService.SB_FormatSQLString(strNotifier2) & "',"    'OrderBill--.
    strSQL = strSQL & "PortRegionNo='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"    'OrderBill--.
    strSQL = strSQL & "PayAtPlace='" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"    'OrderBill--.
    strSQL = strSQL & "HMstPayModeName='" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"    'OrderBill--.
    strSQL = strSQL & "HBLOriCount=" & lHBLOriCount & ","    'OrderBill--.
    ' The last SET clause has no trailing comma, so adding a column after it means adding the
    ' comma here as well. A new column must also be added to GetInsertSQL, LoadDataFromDB and
    ' ClearData.
    strSQL = strSQL & "IssuePlaceNo='" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "'"    'OrderBill--.
    ' The WHERE clause uses lPreBillID, so this statement targets a real row only after an insert
    ' or load has set the key.
    strSQL = strSQL & " Where PreBillID=" & lPreBillID
    Return strSQL
  End Function

  '产生插入语句
  ' 说明:
  '****************************************************
  Private Function GetInsertSQL() As String
    Dim strSQL As String

    ' PreBillID is not in the column list; SaveToDB gets the new key back from DB_GetInsertID.
    strSQL = "Insert Into SvcPreBill ("
    strSQL = strSQL & "OrderBillID,"     '
    strSQL = strSQL & "HBillID,"     '
    strSQL = strSQL & "OutID,"     '
    strSQL = strSQL & "VslScheduleID,"     '
    strSQL = strSQL & "VslDisSchID,"     '
    strSQL = strSQL & "PreBillCode,"     '订舱号
    strSQL = strSQL & "MakingDate,"     '制单日期
    strSQL = strSQL & "MakingPersonNo,"     '制单人
    strSQL = strSQL & "LatestDate,"     '最新作业日期
    strSQL = strSQL & "LatestPersonNo,"     '最新作业人
    strSQL = strSQL & "AirSeaType,"     '空海运:见枚举
    strSQL = strSQL & "WholePartType,"     '整拼:见枚举
    strSQL = strSQL & "ImExType,"     '进出口:见枚举
    strSQL = strSQL & "VessleNo,"     '船名/航次
    strSQL = strSQL & "VessleName,"     '
    strSQL = strSQL & "Voyage,"     '
    strSQL = strSQL & "ShippingDate,"     '船期
    strSQL = strSQL & "CFSCutDate,"     '截仓期
    strSQL = strSQL & "LoadPortNo,"     '起始港
    strSQL = strSQL & "LoadPortName,"     '
    strSQL = strSQL & "MiddlePortNo,"     '中转港
    strSQL = strSQL & "MiddlePortName,"     '
    strSQL = strSQL & "DeliveryPortNo,"     '目的港
    strSQL = strSQL & "DeliveryPortName,"     '
    strSQL = strSQL & "CargoSource,"     '货源地
    strSQL = strSQL & "Destination,"     '目的地
    strSQL = strSQL & "CustomerNo,"     '委托客户
    strSQL = strSQL & "CustomerName,"     '
    strSQL = strSQL & "SectionName,"     '
    strSQL = strSQL & "ContactorNo,"     '联系人明细
    strSQL = strSQL & "Contactor,"     '
    strSQL = strSQL & "Tel,"     '
    strSQL = strSQL & "Fax,"     '
    strSQL = strSQL & "EMail,"     '
    strSQL = strSQL & "CustomerCode,"     '
    strSQL = strSQL & "PriBillNote,"     '订舱备注
    strSQL = strSQL & "QuantityCount,"     '散货件数
    strSQL = strSQL & "WeightCount,"     '散货重量
    strSQL = strSQL & "VolumnCount,"     '散货体积
    strSQL = strSQL & "CargoType,"     '内装货:见枚举
    strSQL = strSQL & "PackageNo,"     '数量代码
    strSQL = strSQL & "Package,"     '
    strSQL = strSQL & "CargoNameC,"     '
    strSQL = strSQL & "NetWtCount,"     '总净重
    strSQL = strSQL & "Shipper,"     '发货人
    strSQL = strSQL & "Consignee,"     '收货人
    strSQL = strSQL & "Notifier,"     '通知人
    strSQL = strSQL & "CargoName,"     '货物名称
    strSQL = strSQL & "Mark,"     '唛头
    strSQL = strSQL & "StockDate,"     '进仓期
    strSQL = strSQL & "StkGetTime,"     '进仓时间
    strSQL = strSQL & "DocDate,"     '至单位期
    strSQL = strSQL & "HBLType,"     '提单类型:见枚举
    strSQL = strSQL & "ConsigneeNo,"     '客户编码
    strSQL = strSQL & "CustomDestType,"     '异地/本地报关:见枚举
    strSQL = strSQL & "OrderNote,"     '委托备注
    strSQL = strSQL & "CustomType,"     '代报:见枚举
    strSQL = strSQL & "CustomAgentNo,"     '报关行代号
    strSQL = strSQL & "CommitFlag,"     '委托确认标记:见枚举
    strSQL = strSQL & "CommitDate,"     '委托确认日期
    strSQL = strSQL & "PreBillNote,"     '预订备注
    strSQL = strSQL & "TransModeType,"     '运输方式:见枚举
    strSQL = strSQL & "PayModeType,"     '支付方式:见枚举
    strSQL = strSQL & "PreBillStatus,"     '预订舱状态:见枚举
    strSQL = strSQL & "AgentNo,"     '代码 AgentNo -> VslVoyage
    strSQL = strSQL & "SalesNo,"     '订舱业务员 SalesNo -> VslVoyage/HBill
    strSQL = strSQL & "OPNo,"     '操作员 OPNo -> VslVoyage
    strSQL = strSQL & "CarrierNo,"     '订舱人代号 CarrierNo -> VslVoyage
    strSQL = strSQL & "OrderAgentNo,"     '代理公司 -> VslVoyage
    strSQL = strSQL & "OperateType,"     '业务操作方式
    strSQL = strSQL & "DepartmentNo,"     '部门代号
    strSQL = strSQL & "InvoHead,"     '抬头
    strSQL = strSQL & "InvoHeadNo,"     '抬头编号
    strSQL = strSQL & "ContractCode,"     '合同号
    strSQL = strSQL & "PreETADate,"     'OrderBill--.
    strSQL = strSQL & "Notifier2,"     'OrderBill--.
    strSQL = strSQL & "PortRegionNo,"     'OrderBill--.
    strSQL = strSQL & "PayAtPlace,"     'OrderBill--.
    strSQL = strSQL & "HMstPayModeName,"     'OrderBill--.
    strSQL = strSQL & "HBLOriCount,"     'OrderBill--.
    strSQL = strSQL & "IssuePlaceNo"     'OrderBill--.
    ' The 81 column names above and the 81 values below pair by position. Both lists must change
    ' together and in the same order.
    strSQL = strSQL & ") Values("
    ' Values are formatted as in GetUpdateSQL: quoted SB_FormatSQLString text, bare numbers and
    ' quoted yyyy-MM-dd HH:mm:ss dates.
    strSQL = strSQL & lOrderBillID & ","     '
    strSQL = strSQL & lHBillID & ","     '
    strSQL = strSQL & lOutID & ","     '
    strSQL = strSQL & lVslScheduleID & ","     '
    strSQL = strSQL & lVslDisSchID & ","     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreBillCode) & "',"     '订舱号
    strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"     '制单日期
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"     '制单人
    strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"     '最新作业日期
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"     '最新作业人
    strSQL = strSQL & lAirSeaType & ","     '空海运:见枚举
    strSQL = strSQL & lWholePartType & ","     '整拼:见枚举
    strSQL = strSQL & lImExType & ","     '进出口:见枚举
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"     '船名/航次
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"     '
    strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"     '船期
    strSQL = strSQL & "'" & Format(dtCFSCutDate, "yyyy-MM-dd HH:mm:ss") & "',"     '截仓期
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadPortNo) & "',"     '起始港
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadPortName) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"     '中转港
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"     '目的港
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoSource) & "',"     '货源地
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestination) & "',"     '目的地
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"     '委托客户
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionName) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactorNo) & "',"     '联系人明细
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMail) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriBillNote) & "',"     '订舱备注
    strSQL = strSQL & lQuantityCount & ","     '散货件数
    strSQL = strSQL & cWeightCount & ","     '散货重量
    strSQL = strSQL & cVolumnCount & ","     '散货体积
    strSQL = strSQL & lCargoType & ","     '内装货:见枚举
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"     '数量代码
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"     '
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"     '
    strSQL = strSQL & cNetWtCount & ","     '总净重
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"     '发货人
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"     '收货人
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"     '通知人
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"     '货物名称
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"     '唛头
    strSQL = strSQL & "'" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"     '进仓期
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"     '进仓时间
    strSQL = strSQL & "'" & Format(dtDocDate, "yyyy-MM-dd HH:mm:ss") & "',"     '至单位期
    strSQL = strSQL & lHBLType & ","     '提单类型:见枚举
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"     '客户编码
    strSQL = strSQL & lCustomDestType & ","     '异地/本地报关:见枚举
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNote) & "',"     '委托备注
    strSQL = strSQL & lCustomType & ","     '代报:见枚举
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"     '报关行代号
    strSQL = strSQL & lCommitFlag & ","     '委托确认标记:见枚举
    strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"     '委托确认日期
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreBillNote) & "',"     '预订备注
    strSQL = strSQL & lTransModeType & ","     '运输方式:见枚举
    strSQL = strSQL & lPayModeType & ","     '支付方式:见枚举
    strSQL = strSQL & lPreBillStatus & ","     '预订舱状态:见枚举
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"     '代码 AgentNo -> VslVoyage
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"     '订舱业务员 SalesNo -> VslVoyage/HBill
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPNo) & "',"     '操作员 OPNo -> VslVoyage
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"     '订舱人代号 CarrierNo -> VslVoyage
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"     '代理公司 -> VslVoyage
    strSQL = strSQL & lOperateType & ","     '业务操作方式
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"     '部门代号
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"     '抬头
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"     '抬头编号
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"     '合同号
    strSQL = strSQL & "'" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"     'OrderBill--.
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier2) & "',"     'OrderBill--.
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"     'OrderBill--.
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"     'OrderBill--.
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"     'OrderBill--.
    strSQL = strSQL & lHBLOriCount & ","     'OrderBill--.
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "'"     'OrderBill--.

    strSQL = strSQL & ")"
    Return strSQL
  End Function

  '清除数据
  '说明:
  '****************************************************
  '参数:
  'bCopy:是否仅拷贝模式,默认为False
  '说明:Copy模式不清除关键字以及操作者关键字,如作者关键字,代码关键字
  '****************************************************
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

    ' The status is reset first. Every field is then set by direct assignment rather than through
    ' the setters, so nothing here passes through ChangeObjStatus. strOrderBillCode, strMasterCode
    ' and strErrorMsg are not among the fields reset here.
    lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_NEW

    ' -1 is the no-key value checked throughout. LoadFromDB, CopyFromDB and Delete reject a
    ' negative key, and MakeToHBL and MakeToMBL reject a key of 0 or less.
    lPreBillID = -1     '主键,自动增加
    ' The linked ids also start at -1. The > 0 checks in MakeToHBL, MakeToMBL and SaveToDB's
    ' InitNewPreBill call all treat a cleared booking as unlinked.
    lOrderBillID = -1     '
    lHBillID = -1     '
    lOutID = -1     '
    lVslScheduleID = -1     '
    lVslDisSchID = -1     '
    strPreBillCode = ""     '订舱号
    ' 1900-01-01 marks an unset date. SaveToDB writes it out as '1900-01-01 00:00:00' rather than
    ' leaving the column out.
    dtMakingDate = CDate("1900-01-01")     '制单日期
    strMakingPersonNo = ""     '制单人
    dtLatestDate = CDate("1900-01-01")     '最新作业日期
    strLatestPersonNo = ""     '最新作业人
    lAirSeaType = 0    '空海运:见枚举
    lWholePartType = 0    '整拼:见枚举
    lImExType = 0    '进出口:见枚举
    strVessleNo = ""     '船名/航次
    strVessleName = ""     '
    strVoyage = ""     '
    dtShippingDate = CDate("1900-01-01")     '船期
    dtCFSCutDate = CDate("1900-01-01")     '截仓期
    strLoadPortNo = ""     '起始港
    strLoadPortName = ""     '
    strMiddlePortNo = ""     '中转港
    strMiddlePortName = ""     '
    strDeliveryPortNo = ""     '目的港
    strDeliveryPortName = ""     '
    strCargoSource = ""     '货源地
    strDestination = ""     '目的地
    strCustomerNo = ""     '委托客户
    strCustomerName = ""     '
    strSectionName = ""     '
    strContactorNo = ""     '联系人明细
    strContactor = ""     '
    strTel = ""     '
    strFax = ""     '
    strEMail = ""     '
    strCustomerCode = ""     '
    strPriBillNote = ""     '订舱备注
    lQuantityCount = 0    '散货件数
    cWeightCount = 0    '散货重量
    cVolumnCount = 0    '散货体积
    lCargoType = 0    '内装货:见枚举
    strPackageNo = ""     '数量代码
    strPackage = ""     '
    strCargoNameC = ""     '
    cNetWtCount = 0    '总净重
    strShipper = ""     '发货人
    strConsignee = ""     '收货人
    strNotifier = ""     '通知人
    strCargoName = ""     '货物名称
    strMark = ""     '唛头
    dtStockDate = CDate("1900-01-01")     '进仓期
    strStkGetTime = ""     '进仓时间
    dtDocDate = CDate("1900-01-01")     '至单位期
    lHBLType = 0    '提单类型:见枚举
    strConsigneeNo = ""     '客户编码
    lCustomDestType = 0    '异地/本地报关:见枚举
    strOrderNote = ""     '委托备注
    lCustomType = 0    '代报:见枚举
    strCustomAgentNo = ""     '报关行代号
    lCommitFlag = 0    '委托确认标记:见枚举
    dtCommitDate = CDate("1900-01-01")     '委托确认日期
    strPreBillNote = ""     '预订备注
    lTransModeType = 0    '运输方式:见枚举
    lPayModeType = 0    '支付方式:见枚举
    lPreBillStatus = 0    '预订舱状态:见枚举
    strAgentNo = ""     '代码 AgentNo -> VslVoyage
    strSalesNo = ""     '订舱业务员 SalesNo -> VslVoyage/HBill
    strOPNo = ""     '操作员 OPNo -> VslVoyage
    strCarrierNo = ""     '订舱人代号 CarrierNo -> VslVoyage
    strOrderAgentNo = ""     '代理公司 -> VslVoyage
    strDepartmentNo = ""     '部门代号
    ' Unlike the other enum-coded fields, this one is reset to -1 rather than 0, and MakeToMBL
    ' passes that -1 to the order bill when it was never set.
    lOperateType = -1    '业务操作方式
    strInvoHead = ""     '抬头
    strInvoHeadNo = ""     '抬头编号
    strContractCode = ""     '合同号
    dtPreETADate = CDate("1900-01-01")     'OrderBill--.
    strNotifier2 = ""     'OrderBill--.
    strPortRegionNo = ""     'OrderBill--.
    strPayAtPlace = ""     'OrderBill--.
    strHMstPayModeName = ""     'OrderBill--.
    lHBLOriCount = 0    'OrderBill--.
    strIssuePlaceNo = ""     'OrderBill--.
  End Sub

  '设置成新的对象
  ' 说明:
  '****************************************************
  Private Sub SetDefaultNew()
    ' Used by the constructor, so a new object is in the same state as one just cleared.
    ClearData()
  End Sub

  '改变对象状态
  ' 说明:
  '****************************************************
  Private Sub ChangeObjStatus()
    ' Only LOADED changes, to CHANGED. NEW stays NEW, so edits before the first save still end in
    ' an insert. CHANGED is already marked. DELETED and any other value are left as they are, and
    ' SaveToDB then refuses them.
    Select Case lObjStatus
      Case SysConst.SysObjStatusConstants.OBJ_STATUS_NEW  '新增状态
      Case SysConst.SysObjStatusConstants.OBJ_STATUS_CHANGED  '改的状态
      Case SysConst.SysObjStatusConstants.OBJ_STATUS_LOADED  '已经存了
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_CHANGED
      Case SysConst.SysObjStatusConstants.OBJ_STATUS_DELETED  '已经删除
    End Select
  End Sub

  ''' <summary>
  ''' lOBLID becomes the OrderBillID of the new house bill. The method returns True only when the
  ''' bill, the booking update and every container line were saved. Only the refusals before the
  ''' bill is built set strErrorMsg.
  ''' </summary>
  Public Function MakeToHBL(Optional ByVal lKey As Integer = -1, Optional ByVal lOBLID As Integer = -1, Optional ByVal lScheduleIndex As Integer = -1) As Boolean
    Dim bResultValue As Boolean = False
    Dim bLoaded As Boolean

    ' Here 0 also counts as missing, unlike the check for negative keys in LoadFromDB.
    If lKey <= 0 Then   '如果没有提供关键字
      lKey = lPreBillID
    End If

    If lKey <= 0 Then
      strErrorMsg = "数据错误!"
      Return bResultValue
    End If

    '定位数据表
    bLoaded = False
    ' The held data is reused only when it is LOADED under the same key. A CHANGED object with the
    ' same key is reloaded from the database, so its unsaved edits are dropped before they can
    ' reach the bill.
    If lKey = lPreBillID And lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_LOADED Then
      bLoaded = True
    Else
      ' When loading fails, LoadFromDB has already cleared this object, so PreBillID is -1
      ' afterwards.
      If LoadFromDB(lKey) Then
        bLoaded = True
      Else
        bResultValue = False
        strErrorMsg = "装载数据错误!"
        GoTo LEndCopy
      End If
    End If

    ' A booking that already points to a house bill is refused, so this method never gives the
    ' same booking a second one.
    If Me.lHBillID > 0 Then
      bResultValue = False
      strErrorMsg = "已经生成过分单,不允许重复生成!"
      GoTo LEndCopy
    End If

    ' The part-bill object is given this booking's server and connection.
    Dim bllMake As New SvcCBPartBill
    bllMake.SetService(Me.G_objService)

    bllMake.Obj_HBill.OrderBillID = lOBLID
    bllMake.Obj_Customer.ContactorNo = strContactorNo
    bllMake.Obj_Customer.CustomerNo = strCustomerNo
    bllMake.Obj_Customer.Tel = strTel
    bllMake.Obj_Customer.Fax = strFax
    bllMake.Obj_Customer.CustomerCode = strCustomerCode
    ' The house bill is dated the day it is made, not with the booking's MakingDate or DocDate.
    bllMake.Obj_HBill.MakingDate = Today
    bllMake.Obj_HBill.HDepNo = strDepartmentNo
    bllMake.Obj_HBill.HBLDeliveryType = lHBLType
    bllMake.Obj_HBill.HBillNote = strPriBillNote
    bllMake.Obj_HBill.HTransModeType = lTransModeType
    bllMake.Obj_HBill.HMstPayModeType = lPayModeType
    bllMake.Obj_HBill.HMstPayModeName = strHMstPayModeName
    bllMake.Obj_HBill.IssuePlaceNo = strIssuePlaceNo
    bllMake.Obj_HBill.PayAtPlace = strPayAtPlace
    bllMake.Obj_HBill.BLSalesNo = strSalesNo
    ' Among the methods here, only a successful MakeToMBL on this same instance sets
    ' strMasterCode. On a booking that was only loaded, whatever that field already holds is sent.
    bllMake.Obj_HBill.BLCode = strMasterCode
    bllMake.Obj_HBill.HBLOriCount = lHBLOriCount
    bllMake.Obj_Vslvoyage.AirSeaType = lAirSeaType
    bllMake.Obj_Vslvoyage.ImExType = lImExType
    bllMake.Obj_Vslvoyage.WholePartType = lWholePartType
    bllMake.Obj_Vslvoyage.VessleNo = strVessleNo
    bllMake.Obj_Vslvoyage.VessleName = strVessleName
    bllMake.Obj_Vslvoyage.Voyage = strVoyage
    bllMake.Obj_Vslvoyage.ShippingDate = dtShippingDate
    bllMake.Obj_Quantity.QuantityCount = lQuantityCount
    bllMake.Obj_Quantity.WeightCount = cWeightCount
    bllMake.Obj_Quantity.VolumnCount = cVolumnCount
    bllMake.Obj_Quantity.CargoType = lCargoType
    bllMake.Obj_Quantity.PackageNo = strPackageNo
    bllMake.Obj_Quantity.Package = strPackage
    bllMake.Obj_Quantity.CargoNameC = strCargoNameC
    bllMake.Obj_Quantity.NewWtCount = cNetWtCount
    bllMake.Obj_Shipper.Shipper = strShipper
    bllMake.Obj_Shipper.Consignee = strConsignee
    bllMake.Obj_Shipper.Notifier = strNotifier

    bllMake.Obj_Shipper.ConsigneeNo = strConsigneeNo
    bllMake.Obj_CargoName.CargoName = strCargoName
    bllMake.Obj_CargoName.Mark = strMark
    bllMake.Obj_Stock.StockDate = dtStockDate
    bllMake.Obj_Stock.StkGetTime = strStkGetTime
    bllMake.Obj_Port.LoadingPortNo = strLoadPortNo
    bllMake.Obj_Port.LoadingPortName = strLoadPortName
    bllMake.Obj_Port.MiddlePortNo = strMiddlePortNo
    bllMake.Obj_Port.MiddlePortName = strMiddlePortName
    ' The discharge port is filled from the middle port fields, the same values given to
    ' Obj_Port's middle port above.
    bllMake.Obj_DisVslvoyage.DischargePortNo = strMiddlePortNo
    bllMake.Obj_DisVslvoyage.DischargePortName = strMiddlePortName
    bllMake.Obj_Port.DeliveryPortNo = strDeliveryPortNo
    bllMake.Obj_Port.DeliveryPortName = strDeliveryPortName
    bllMake.Obj_Port.CargoSource = strCargoSource
    bllMake.Obj_Port.Destination = strDestination
    bllMake.Obj_Custom.CustomDestType = lCustomDestType
    bllMake.Obj_Custom.CustomType = lCustomType
    bllMake.Obj_Custom.CustomAgentNo = strCustomAgentNo
    ' Agent, carrier and order agent go to the voyage part. SalesNo went to the house bill above,
    ' and OPNo and OperateType are not passed by this method.
    bllMake.Obj_Vslvoyage.AgentNo = strAgentNo
    bllMake.Obj_Vslvoyage.CarrierNo = strCarrierNo
    bllMake.Obj_Vslvoyage.OrderAgentNo = strOrderAgentNo

    ' The new house bill's save and the booking update below decide the result. When it fails, this method returns
    ' False and sets no message of its own.
    If bllMake.SaveToDB Then
      ' Container lines are copied only after the bill is saved, because they need the bill's
      ' OrderBillID and HBillID. Status 10 and both ids are then set through the properties, which
      ' moves a LOADED booking to CHANGED, so the SaveToDB call below writes all three in one
      ' update. The method returns True only when that update and every container line succeed.
      Dim bConSaved As Boolean = SavePreBillCon(bllMake.Obj_HBill.OrderBillID, bllMake.Obj_HBill.HBillID)
      PreBillStatus = 10
      Me.OrderBillID = bllMake.Obj_HBill.OrderBillID
      Me.HBillID = bllMake.Obj_HBill.HBillID
      ' If this update fails, the saved bill and container lines remain. The booking in memory
      ' keeps status 10, the new ids and CHANGED, so a later SaveToDB retries the same update.
      If Me.SaveToDB() Then
        bResultValue = bConSaved
      End If
    End If

LEndCopy:
    Return bResultValue
  End Function

  ''' <summary>
  ''' Follows the same flow as MakeToHBL, but builds a SvcCBWholeBill, which carries an order bill
  ''' and a house bill. It also records the two codes read by MHBLCode.
  ''' </summary>
  Public Function MakeToMBL(Optional ByVal lKey As Integer = -1, Optional ByVal lScheduleIndex As Integer = -1) As Boolean
    Dim bResultValue As Boolean = False
    Dim bLoaded As Boolean

    ' As in MakeToHBL, 0 counts as missing here.
    If lKey <= 0 Then   '如果没有提供关键字
      lKey = lPreBillID
    End If

    If lKey <= 0 Then
      strErrorMsg = "数据错误!"
      Return bResultValue
    End If

    '定位数据表
    bLoaded = False
    ' Same reuse rule as MakeToHBL: a CHANGED object with this key is reloaded, and its unsaved
    ' edits are dropped.
    If lKey = lPreBillID And lObjStatus = SysConst.SysObjStatusConstants.OBJ_STATUS_LOADED Then
      bLoaded = True
    Else
      If LoadFromDB(lKey) Then
        bLoaded = True
      Else
        bResultValue = False
        strErrorMsg = "装载数据错误!"
        GoTo LEndCopy
      End If
    End If

    ' The guard is on OrderBillID, not HBillID, so any booking already holding a positive
    ' OrderBillID is refused here.
    If Me.lOrderBillID > 0 Then
      bResultValue = False
      strErrorMsg = "已经生成过主单,不允许重复生成!"
      GoTo LEndCopy
    End If

    Dim bllMake As New SvcCBWholeBill
    bllMake.SetService(Me.G_objService)

    ' The ship, voyage and date fields go into the order bill itself here, where MakeToHBL put
    ' them into a voyage part.
    bllMake.Obj_OrderBill.AirSeaType = lAirSeaType
    bllMake.Obj_OrderBill.ImExType = lImExType
    bllMake.Obj_OrderBill.WholePartType = lWholePartType
    bllMake.Obj_OrderBill.VessleNo = strVessleNo
    bllMake.Obj_OrderBill.VessleName = strVessleName
    bllMake.Obj_OrderBill.Voyage = strVoyage
    bllMake.Obj_OrderBill.ShippingDate = dtShippingDate
    ' A later assignment replaces this note with OrderNote, even when OrderNote is empty. Example:
    ' PriBillNote A and OrderNote B give a bill note of B.
    bllMake.Obj_OrderBill.OrderBillNote = strPriBillNote
    bllMake.Obj_OrderBill.PreETADate = dtPreETADate
    bllMake.Obj_Port.LoadingPortNo = strLoadPortNo
    bllMake.Obj_Port.LoadingPortName = strLoadPortName
    bllMake.Obj_Port.MiddlePortNo = strMiddlePortNo
    bllMake.Obj_Port.MiddlePortName = strMiddlePortName
    bllMake.Obj_DisVslvoyage.DischargePortNo = strMiddlePortNo
    bllMake.Obj_DisVslvoyage.DischargePortName = strMiddlePortName
    bllMake.Obj_Port.DeliveryPortNo = strDeliveryPortNo
    bllMake.Obj_Port.DeliveryPortName = strDeliveryPortName
    bllMake.Obj_Port.CargoSource = strCargoSource
    bllMake.Obj_Port.Destination = strDestination
    bllMake.Obj_Port.PortRegionNo = strPortRegionNo
    bllMake.Obj_Customer.CustomerNo = strCustomerNo
    ' Only the contact name is sent here; MakeToHBL sends ContactorNo instead.
    bllMake.Obj_Customer.Contactor = strContactor
    bllMake.Obj_Customer.Tel = strTel
    bllMake.Obj_Customer.Fax = strFax
    bllMake.Obj_Customer.CustomerCode = strCustomerCode
    bllMake.Obj_Quantity.QuantityCount = lQuantityCount
    bllMake.Obj_Quantity.WeightCount = cWeightCount
    bllMake.Obj_Quantity.VolumnCount = cVolumnCount
    bllMake.Obj_Quantity.CargoType = lCargoType
    bllMake.Obj_Quantity.PackageNo = strPackageNo
    bllMake.Obj_Quantity.Package = strPackage
    bllMake.Obj_Quantity.CargoNameC = strCargoNameC
    bllMake.Obj_Quantity.NewWtCount = cNetWtCount
    bllMake.Obj_Shipper.Shipper = strShipper
    bllMake.Obj_Shipper.Consignee = strConsignee
    bllMake.Obj_Shipper.Notifier = strNotifier    '通知人
    bllMake.Obj_Shipper.Notifier2 = strNotifier2    '通知人2

    bllMake.Obj_CargoName.CargoName = strCargoName
    bllMake.Obj_CargoName.Mark = strMark
    bllMake.Obj_Stock.StockDate = dtStockDate
    bllMake.Obj_Stock.StkGetTime = strStkGetTime
    ' The delivery type, pay mode and sales number are each given to both the order bill and the
    ' house bill, so the two bills start with matching values.
    bllMake.Obj_OrderBill.MBLDeliveryType = lHBLType
    bllMake.Obj_HBill.HBLDeliveryType = lHBLType
    bllMake.Obj_Shipper.ConsigneeNo = strConsigneeNo

    bllMake.Obj_Custom.CustomDestType = lCustomDestType
    bllMake.Obj_OrderBill.OrderBillNote = strOrderNote
    bllMake.Obj_Custom.CustomType = lCustomType
    bllMake.Obj_Custom.CustomAgentNo = strCustomAgentNo

    bllMake.Obj_OrderBill.TransModeType = lTransModeType
    bllMake.Obj_OrderBill.MstPayModeType = lPayModeType
    bllMake.Obj_HBill.HMstPayModeType = lPayModeType

    bllMake.Obj_OrderBill.AgentNo = strAgentNo
    bllMake.Obj_OrderBill.SalesNo = strSalesNo
    bllMake.Obj_HBill.BLSalesNo = strSalesNo
    bllMake.Obj_OrderBill.OPNo = strOPNo
    bllMake.Obj_OrderBill.CarrierNo = strCarrierNo
    bllMake.Obj_OrderBill.OrderAgentNo = strOrderAgentNo
    ' OperateType and OPNo reach only the order bill.
    bllMake.Obj_OrderBill.OperateType = lOperateType
    bllMake.Obj_OrderBill.DepartmentNo = strDepartmentNo

    ' As in MakeToHBL, the bill save decides whether anything else happens, and a failure here
    ' returns False with no message of its own.
    If bllMake.SaveToDB Then
      ' The container lines are copied before this booking's own update, while lPreBillID still
      ' names the row whose SvcPreBillCon lines are read. Both ids come from the order bill part.
      Dim bConSaved As Boolean = SavePreBillCon(bllMake.Obj_OrderBill.OrderBillID, bllMake.Obj_OrderBill.HBillID)
      PreBillStatus = 10
      Me.OrderBillID = bllMake.Obj_OrderBill.OrderBillID
      Me.HBillID = bllMake.Obj_OrderBill.HBillID
      If Me.SaveToDB() Then
        ' The two codes are kept only after the booking update succeeds. MHBLCode and a later
        ' MakeToHBL on this instance read them.
        Me.strOrderBillCode = bllMake.Obj_OrderBill.OrderBillCode
        Me.strMasterCode = bllMake.Obj_HBill.MasterCode

        bResultValue = bConSaved
      End If
    End If

LEndCopy:
    Return bResultValue
  End Function

  ''' <summary>
  ''' Copies each SvcPreBillCon row of this booking as an order container under the given bill ids.
  ''' Only ContainerTypeNo and ContainerCount are carried over. A non-positive lPreBillID or an
  ''' empty result writes nothing. A failed row does not stop the rest, but makes the result False.
  ''' </summary>
  Private Function SavePreBillCon(ByVal lOBLID As Integer, ByVal lHBLID As Integer) As Boolean
    ' One container object is reused for every row and cleared with ClearData(False) at the top of
    ' each pass.
    Dim WkSvcOrderContainer As New SvcOrderContainer
    Dim objRs As Recordset

    SavePreBillCon = True
    WkSvcOrderContainer.SetService(Me.G_objService)

    ' With no key the function ends here and returns True, the value set just above.
    If lPreBillID <= 0 Then
      Exit Function
    End If

    ' Reads the lines by this booking's key. The Make methods call this before their own SaveToDB,
    ' while that key is set.
    objRs = Me.G_objService.DB_ExecSelectSQL("Select * from SvcPreBillCon Where PreBillID=" & lPreBillID, False)

    While objRs.EOF = False

      WkSvcOrderContainer.ClearData(False)

      WkSvcOrderContainer.ContainerTypeNo = Me.G_objService.SB_MyTrim(objRs.Fields("ContainerTypeNo").Value)
      WkSvcOrderContainer.ContainerCount = Me.G_objService.SB_MyVal(objRs.Fields("ContainerCount").Value)
      WkSvcOrderContainer.OrderBillID = lOBLID  '提单号码ID
      WkSvcOrderContainer.HBillID = lHBLID  '分单号码ID
      ' The loop goes on after a failed save, so later lines are still written; only the return
      ' value records the failure.
      If Not WkSvcOrderContainer.SaveToDB() Then SavePreBillCon = False

      objRs.MoveNext()
    End While
    ' There is no On Error in this function, so an error from the query or a container save passes
    ' up to the calling Make method.
    objRs.Close()

  End Function

  ''' <summary>
  ''' Called only on the insert path of SaveToDB. A code is generated only when PreBillCode is
  ''' empty, so one set by the caller or kept by CopyFromDB goes into the new row unchanged. The
  ''' arguments 130 and an empty string are passed as they stand.
  ''' </summary>
  Private Sub SetFlowNo()

    If Me.strPreBillCode = "" Then
      Me.strPreBillCode = Me.G_objService.FL_GenerateFlowNo(130, "")
    End If
  End Sub

End Class
