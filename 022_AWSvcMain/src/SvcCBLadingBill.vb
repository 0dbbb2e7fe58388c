' Wraps either an order bill or a house bill as one lading-bill view, together with the order
' parts both headers point to: cargo name, customs, customer, quantity, profit, shipper, air, sea,
' port, danger, stock and discharge vessel/voyage. SetService has to run first, because it hands
' the shared G_objService to every part and LoadFromDB reads it. LoadDataFromDB then loads the
' chosen header by key and follows the part IDs stored on it. The flat properties read and write
' those parts. lBillType picks between order-bill and house-bill fields, and bDirect picks between
' stored party text and agent-derived text. SaveToDB writes every part back.
Imports CalvoBex
Imports CalvoBex.Log

Public Class SvcCBLadingBill
    Inherits SysBaseCargo
    ''' <summary>
    ''' Edit state of the whole view. A successful LoadFromDB sets it to osNoEdit, and assigning a
    ''' different value of osNew through ObjStatus runs SetDefaultNew.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Load errors are appended here with ErrorToString, so text from earlier failed loads stays in
    ''' front of newer text. The no-connection path first replaces the whole text before appending.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' 0 selects the order bill and 1 the house bill. It is set only in LoadDataFromDB. With any
    ''' other value the mode getters return 0, BLNote returns "" and the mode and note setters drop
    ''' the value.
    ''' </summary>
    Private lBillType As Integer 'OrderBill or HBill Now
    ''' <summary>
    ''' Key of the header record last passed to LoadDataFromDB, whether that load succeeded or not.
    ''' </summary>
    Private lBillID As Integer
    ''' <summary>
    ''' True means shipper, consignee and notifier come from objShipper. False (entrusted) means
    ''' they are derived from the agent, and their setters ignore assignments.
    ''' </summary>
    Private bDirect As Boolean = True 'Direct or entrusted

    ''' <summary>
    ''' Each part object is loaded from an ID held on the order or house bill header, receives the
    ''' service in SetServiceOther, and is written back in SaveToDB.
    ''' </summary>
    Private objCargoName As New SvcOrderCargoName
    Private objCustom As New SvcOrderCustom
    Private objCustomer As New SvcOrderCustomer
    Private objQuantity As New SvcOrderQuantity
    Private objProfit As New SvcOrderProfit
    Private objShipper As New SvcOrderShipper
    Private objAir As New SvcOrderAir
    Private objSea As New SvcOrderSea
    Private objPort As New SvcOrderPort
    Private objDanger As New SvcOrderDanger
    Private objStock As New SvcOrderStock
    Private objDisVslvoyage As New SvcDisVslvoyage
    ''' <summary>
    ''' The house-bill header. For lBillType 0 it is loaded from the order bill's HBillID, and for
    ''' lBillType 1 it is the record keyed by lBillID.
    ''' </summary>
    Private objHBill As New SvcHBill
    ''' <summary>
    ''' The order-bill header. For lBillType 1 it is loaded from the house bill's OrderBillID, and
    ''' several part IDs are then read from it.
    ''' </summary>
    Private objOrderBill As New SvcOrderBill

    ''' <summary>
    ''' Plain pass-through to the order bill, with no change check and no dependence on bill type.
    ''' </summary>
    Public Property WholePartType() As Integer
        Get
            WholePartType = objOrderBill.WholePartType
        End Get
        Set(ByVal Value As Integer)
            objOrderBill.WholePartType = Value
        End Set
    End Property
    Public Property ImExType() As Integer
        Get
            ImExType = objOrderBill.ImExType
        End Get
        Set(ByVal Value As Integer)
            ' Assigns only when the value differs, so storing the current value leaves the order
            ' bill untouched. Many setters below follow the same pattern, while the plain
            ' pass-through setters assign unconditionally.
            If objOrderBill.ImExType <> Value Then
                objOrderBill.ImExType = Value
            End If
        End Set
    End Property
    Public Property AirSeaType() As Integer
        Get
            AirSeaType = objOrderBill.AirSeaType
        End Get
        Set(ByVal Value As Integer)
            If objOrderBill.AirSeaType <> Value Then
                objOrderBill.AirSeaType = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' House-bill field, read and written on objHBill whichever header was loaded.
    ''' </summary>
    Public Property HBLType() As Integer
        Get
            HBLType = objHBill.HBLType
        End Get
        Set(ByVal Value As Integer)
            If objHBill.HBLType <> Value Then
                objHBill.HBLType = Value
            End If
        End Set
    End Property
    Public Property OrderBillCode() As String
        Get
            OrderBillCode = objOrderBill.OrderBillCode
        End Get
        Set(ByVal Value As String)
            If objOrderBill.OrderBillCode <> Value Then
                objOrderBill.OrderBillCode = Value
            End If
        End Set
    End Property
    Public Property DRCode() As String
        Get
            DRCode = objOrderBill.DRCode
        End Get
        Set(ByVal Value As String)
            If objOrderBill.DRCode <> Value Then
                objOrderBill.DRCode = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Both the master and house bill codes are held on the house bill object, not on the order
    ''' bill.
    ''' </summary>
    Public Property MBLCode() As String
        Get
            MBLCode = objHBill.MBLCode
        End Get
        Set(ByVal Value As String)
            objHBill.MBLCode = Value
        End Set
    End Property
    Public Property BLCode() As String
        Get
            BLCode = objHBill.BLCode
        End Get
        Set(ByVal Value As String)
            objHBill.BLCode = Value
        End Set
    End Property
    Public Property CustomerCode() As String
        Get
            CustomerCode = objCustomer.CustomerCode
        End Get
        Set(ByVal Value As String)
            objCustomer.CustomerCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only values taken straight from the loaded house bill.
    ''' </summary>
    Public ReadOnly Property ReferenceCode() As String
        Get
            ReferenceCode = objHBill.ReferenceCode
        End Get
    End Property
    Public ReadOnly Property MasterCode() As String
        Get
            MasterCode = objHBill.MasterCode
        End Get
    End Property
    ''' <summary>
    ''' Shipper text. In direct mode it is the stored shipper. When entrusted it is looked up in
    ''' agent maintenance, keyed by the organisation number parameter.
    ''' </summary>
    Public Property Shipper() As String
        Get
            ' Receives the search result. If the search fails, the getter returns "" rather than
            ' this variable.
            Dim strShipper As String = ""
            If bDirect Then
                Shipper = objShipper.Shipper
            Else
                ' The text in strShipper after a successful exact search becomes the shipper. On
                ' failure the shipper is "".
                If G_objService.MT_ExactSearch(SysConst.MaintainTypeConstants.MTAgent, G_objService.LG_GetParaStr(SysConst.ParaConstants.ParaOrgNo), "", "", strShipper) Then
                    Shipper = strShipper
                Else
                    Shipper = ""
                End If
            End If

        End Get
        Set(ByVal Value As String)
            ' When entrusted the shipper is derived from maintenance data, so the assigned value
            ' is discarded and the getter keeps returning the looked-up text.
            If bDirect Then
                If objShipper.Shipper <> Value Then
                    objShipper.Shipper = Value
                End If
            End If
        End Set
    End Property
    Public Property Consignee() As String
        Get
            If bDirect Then
                Consignee = objShipper.Consignee
            Else    'Entrusted
                ' Entrusted bills show the order bill's agent block as consignee: English name,
                ' address, contact, telephone and fax. See GetAgentInfo.
                Consignee = GetAgentInfo()
            End If
        End Get
        Set(ByVal Value As String)
            If bDirect Then
                If objShipper.Consignee <> Value Then
                    objShipper.Consignee = Value
                End If
            End If
        End Set
    End Property
    Public Property Notifier() As String
        Get
            If bDirect Then
                Notifier = objShipper.Notifier
            Else    'Entrusted and Same as Consignee
                ' Entrusted bills always show this fixed text, whatever objShipper holds.
                Notifier = "SAME AS CONSIGNEE"
            End If
        End Get
        Set(ByVal Value As String)
            If bDirect Then
                If objShipper.Notifier <> Value Then
                    objShipper.Notifier = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only. BLAgent can only be changed through objShipper itself.
    ''' </summary>
    Public ReadOnly Property BLAgent() As String
        Get
            BLAgent = objShipper.BLAgent
        End Get
    End Property
    ''' <summary>
    ''' Port-part fields follow the change-only setter pattern.
    ''' </summary>
    Public Property PreCarriage() As String
        Get
            PreCarriage = objPort.PreCarriage
        End Get
        Set(ByVal Value As String)
            If objPort.PreCarriage <> Value Then
                objPort.PreCarriage = Value
            End If
        End Set
    End Property
    Public Property CargoSource() As String
        Get
            CargoSource = objPort.CargoSource
        End Get
        Set(ByVal Value As String)
            If objPort.CargoSource <> Value Then
                objPort.CargoSource = Value
            End If
        End Set
    End Property
    Public Property VessleName() As String
        Get
            VessleName = objOrderBill.VessleName
        End Get
        Set(ByVal Value As String)
            objOrderBill.VessleName = Value
        End Set
    End Property
    Public Property Voyage() As String
        Get
            Voyage = objOrderBill.Voyage
        End Get
        Set(ByVal Value As String)
            objOrderBill.Voyage = Value
        End Set
    End Property
    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = objPort.LoadingPortNo
        End Get
        Set(ByVal Value As String)
            If objPort.LoadingPortNo <> Value Then
                objPort.LoadingPortNo = Value
            End If
        End Set
    End Property
    Public Property LoadingPortName() As String
        Get
            LoadingPortName = objPort.LoadingPortName
        End Get
        Set(ByVal Value As String)
            If objPort.LoadingPortName <> Value Then
                objPort.LoadingPortName = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Falls back to the delivery port while no discharge port is stored. For example, discharge ""
    ''' and delivery "X" returns "X". Once a discharge port "Y" is set, it returns "Y".
    ''' </summary>
    Public Property DischargePortNo() As String
        Get
            If objDisVslvoyage.DischargePortNo <> "" Then
                DischargePortNo = objDisVslvoyage.DischargePortNo
            Else
                DischargePortNo = objPort.DeliveryPortNo
            End If

        End Get
        Set(ByVal Value As String)
            ' Writes only the discharge vessel/voyage part. Setting "" brings back the
            ' delivery-port fallback in the getter, while the delivery port itself is never
            ' changed here.
            If objDisVslvoyage.DischargePortNo <> Value Then
                objDisVslvoyage.DischargePortNo = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same fallback rule as DischargePortNo, applied to the port names.
    ''' </summary>
    Public Property DischargePortName() As String
        Get
            If objDisVslvoyage.DischargePortName <> "" Then
                DischargePortName = objDisVslvoyage.DischargePortName
            Else
                DischargePortName = objPort.DeliveryPortName
            End If
        End Get
        Set(ByVal Value As String)
            If objDisVslvoyage.DischargePortName <> Value Then
                objDisVslvoyage.DischargePortName = Value
            End If
        End Set
    End Property
    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = objPort.DeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If objPort.DeliveryPortNo <> Value Then
                objPort.DeliveryPortNo = Value
            End If
        End Set
    End Property
    Public Property DeliveryPortName() As String
        Get
            DeliveryPortName = objPort.DeliveryPortName
        End Get
        Set(ByVal Value As String)
            If objPort.DeliveryPortName <> Value Then
                objPort.DeliveryPortName = Value
            End If
        End Set
    End Property
    Public Property Destination() As String
        Get
            Destination = objPort.Destination
        End Get
        Set(ByVal Value As String)
            If objPort.Destination <> Value Then
                objPort.Destination = Value
            End If
        End Set
    End Property
    Public ReadOnly Property HBLDestination() As String
        Get
            HBLDestination = objHBill.HBLDestination
        End Get
    End Property
    ''' <summary>
    ''' The quantity totals and package text below are the values SayTotal formats.
    ''' </summary>
    Public Property QuantityCount() As Integer
        Get
            QuantityCount = objQuantity.QuantityCount
        End Get
        Set(ByVal Value As Integer)
            If objQuantity.QuantityCount <> Value Then
                objQuantity.QuantityCount = Value
            End If
        End Set
    End Property
    Public Property WeightCount() As Decimal
        Get
            WeightCount = objQuantity.WeightCount
        End Get
        Set(ByVal Value As Decimal)
            If objQuantity.WeightCount <> Value Then
                objQuantity.WeightCount = Value
            End If
        End Set
    End Property
    Public Property VolumnCount() As Decimal
        Get
            VolumnCount = objQuantity.VolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If objQuantity.VolumnCount <> Value Then
                objQuantity.VolumnCount = Value
            End If
        End Set
    End Property
    Public Property Package() As String
        Get
            Package = objQuantity.Package
        End Get
        Set(ByVal Value As String)
            If objQuantity.Package <> Value Then
                objQuantity.Package = Value
            End If
        End Set
    End Property
    Public Property FeeWeightCount() As Decimal
        Get
            FeeWeightCount = objQuantity.FeeWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If objQuantity.FeeWeightCount <> Value Then
                objQuantity.FeeWeightCount = Value
            End If
        End Set
    End Property
    Public Property CargoName() As String
        Get
            CargoName = objCargoName.CargoName
        End Get
        Set(ByVal Value As String)
            objCargoName.CargoName = Value
        End Set
    End Property
    Public Property Mark() As String
        Get
            Mark = objCargoName.Mark
        End Get
        Set(ByVal Value As String)
            objCargoName.Mark = Value
        End Set
    End Property
    ''' <summary>
    ''' Transport mode of whichever header was loaded. The order bill field is used for lBillType 0
    ''' and the house bill's HTransModeType for 1, and any other type yields 0.
    ''' </summary>
    Public Property TransModeType() As Integer
        Get
            Select Case lBillType
                Case 0
                    TransModeType = objOrderBill.TransModeType
                Case 1
                    TransModeType = objHBill.HTransModeType
            End Select

        End Get
        Set(ByVal Value As Integer)
            ' With lBillType outside 0 and 1, neither branch matches and the assigned mode is
            ' dropped.
            Select Case lBillType
                Case 0
                    If objOrderBill.TransModeType <> Value Then
                        objOrderBill.TransModeType = Value
                    End If
                Case 1
                    If objHBill.HTransModeType <> Value Then
                        objHBill.HTransModeType = Value
                    End If
            End Select

        End Set
    End Property
    ''' <summary>
    ''' Master pay mode, chosen by bill type like TransModeType. PrepaidAt and PayableAt branch on
    ''' this value, so they follow the same header.
    ''' </summary>
    Public Property MstPayModeType() As Integer
        Get
            Select Case lBillType
                Case 0
                    MstPayModeType = objOrderBill.MstPayModeType
                Case 1
                    MstPayModeType = objHBill.HMstPayModeType
            End Select

        End Get
        Set(ByVal Value As Integer)
            Select Case lBillType
                Case 0
                    If objOrderBill.MstPayModeType <> Value Then
                        objOrderBill.MstPayModeType = Value
                    End If
                Case 1
                    If objHBill.HMstPayModeType <> Value Then
                        objHBill.HMstPayModeType = Value
                    End If
            End Select

        End Set
    End Property
    ''' <summary>
    ''' Builds the "say total" line from the quantity count in English words, the same count in
    ''' digits, and a package name, all between "TOTAL:" and "ONLY".
    ''' </summary>
    Public ReadOnly Property SayTotal() As String
        Get
            ' A system setting, converted by SB_MyVal, chooses the package source. False uses the
            ' free-text Package. Otherwise the name is looked up in package maintenance by
            ' PackageNo.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(11100)) = False Then
                ' For example, a count of 12 with Package "CARTONS" gives "TOTAL: " + the English
                ' form of 12 + " (12) CARTONS ONLY".
                SayTotal = "TOTAL: " + G_objService.SB_ConvertNumToEnglish(objQuantity.QuantityCount) + " (" + CStr(objQuantity.QuantityCount) + ") " + objQuantity.Package + " ONLY"
            Else
                SayTotal = "TOTAL: " + G_objService.SB_ConvertNumToEnglish(objQuantity.QuantityCount) + " (" + CStr(objQuantity.QuantityCount) + ") " + G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTPackage, objQuantity.PackageNo) + " ONLY"
            End If
        End Get
    End Property
    Public ReadOnly Property BarCode() As String
        Get
            BarCode = objHBill.HBarCode
        End Get
    End Property
    ''' <summary>
    ''' Taken from the profit part's USD rate, whatever currency the bill uses.
    ''' </summary>
    Public ReadOnly Property ExchangeRate() As Decimal
        Get
            ExchangeRate = objProfit.USDExchangeRate
        End Get
    End Property
    ''' <summary>
    ''' Shows the house bill's pay-at place only for PrePaid and CollectTogether. PayableAt shows
    ''' the same place only for CollectAtPort and PrePaid_Collect, so for each of these four modes
    ''' exactly one of the two is filled.
    ''' </summary>
    Public ReadOnly Property PrepaidAt() As String
        Get
            Select Case MstPayModeType
                Case SysConst.PayModeTypeConstants.PrePaid, SysConst.PayModeTypeConstants.CollectTogether
                    PrepaidAt = objHBill.PayAtPlace
                Case SysConst.PayModeTypeConstants.CollectAtPort, SysConst.PayModeTypeConstants.PrePaid_Collect
                    PrepaidAt = ""
                Case Else
                    PrepaidAt = ""
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Mirror of PrepaidAt. Any mode outside the four listed leaves both PrepaidAt and PayableAt
    ''' empty.
    ''' </summary>
    Public ReadOnly Property PayableAt() As String
        Get
            Select Case MstPayModeType
                Case SysConst.PayModeTypeConstants.PrePaid, SysConst.PayModeTypeConstants.CollectTogether
                    PayableAt = ""
                Case SysConst.PayModeTypeConstants.CollectAtPort, SysConst.PayModeTypeConstants.PrePaid_Collect
                    PayableAt = objHBill.PayAtPlace
                Case Else
                    PayableAt = ""
            End Select

        End Get
    End Property
    Public ReadOnly Property IssuePlaceName() As String
        Get
            IssuePlaceName = objHBill.IssuePlaceName
        End Get
    End Property
    Public ReadOnly Property IssueDate() As Date
        Get
            IssueDate = objHBill.IssueDate
        End Get
    End Property
    ''' <summary>
    ''' The number of originals in English words followed by digits. For example, 3 gives the
    ''' English form of 3 + " (3)".
    ''' </summary>
    Public ReadOnly Property HBLOriCount() As String
        Get
            HBLOriCount = G_objService.SB_ConvertNumToEnglish(objHBill.HBLOriCount) + " (" + CStr(objHBill.HBLOriCount) + ")"
        End Get
    End Property
    Public ReadOnly Property OnBrdVslvoy() As String
        Get
            OnBrdVslvoy = objHBill.OnBrdVslvoy
        End Get
    End Property
    Public ReadOnly Property OnBrdLoading() As String
        Get
            OnBrdLoading = objHBill.OnBrdLoading
        End Get
    End Property
    ''' <summary>
    ''' Note of the loaded header: the order bill's MBLNote for type 0 and HBLNote for type 1.
    ''' Unlike the mode getters, any other type explicitly returns "".
    ''' </summary>
    Public Property BLNote() As String
        Get
            Select Case lBillType
                Case 0
                    BLNote = objOrderBill.MBLNote
                Case 1
                    BLNote = objHBill.HBLNote
                Case Else
                    BLNote = ""
            End Select
        End Get
        Set(ByVal Value As String)
            Select Case lBillType
                Case 0
                    If objOrderBill.MBLNote <> Value Then
                        objOrderBill.MBLNote = Value
                    End If
                Case 1
                    If objHBill.HBLNote <> Value Then
                        objHBill.HBLNote = Value
                    End If
            End Select
        End Set
    End Property
    Public ReadOnly Property ContainerInfo() As String
        Get
            ContainerInfo = objSea.SeaConNote
        End Get
    End Property
    ''' <summary>
    ''' These expose the live part instances, not copies, so a caller's edits through them are what
    ''' SaveToDB later writes.
    ''' </summary>
    Public ReadOnly Property Obj_Danger() As SvcOrderDanger
        Get
            Obj_Danger = objDanger
        End Get
    End Property
    Public ReadOnly Property Obj_Sea() As SvcOrderSea
        Get
            Obj_Sea = objSea
        End Get
    End Property
    Public ReadOnly Property Obj_Air() As SvcOrderAir
        Get
            Obj_Air = objAir
        End Get
    End Property
    Public Property AirCarrierCode() As String
        Get
            AirCarrierCode = objOrderBill.AirCarrierCode
        End Get
        Set(ByVal Value As String)
            If objOrderBill.AirCarrierCode <> Value Then
                objOrderBill.AirCarrierCode = Value
            End If
        End Set
    End Property
    Public Property CustomerNo() As String
        Get
            CustomerNo = objCustomer.CustomerNo
        End Get
        Set(ByVal Value As String)
            objCustomer.CustomerNo = Value
        End Set
    End Property
    ''' <summary>
    ''' Looks up consignee maintenance content by the customer's fixed consignee number on every
    ''' read.
    ''' </summary>
    Public ReadOnly Property Contactor() As String
        Get
            Contactor = G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTConsignee, objCustomer.FixConsigneeNo)
        End Get
    End Property
    ''' <summary>
    ''' Secondary pay mode, with the same bill-type switch and the same dropped writes as
    ''' MstPayModeType.
    ''' </summary>
    Public Property SubPayModeType() As Integer
        Get
            Select Case lBillType
                Case 0
                    SubPayModeType = objOrderBill.SubPayModeType
                Case 1
                    SubPayModeType = objHBill.HSubPayModeType
            End Select
        End Get
        Set(ByVal Value As Integer)
            Select Case lBillType
                Case 0
                    If objOrderBill.SubPayModeType <> Value Then
                        objOrderBill.SubPayModeType = Value
                    End If
                Case 1
                    If objHBill.HSubPayModeType <> Value Then
                        objHBill.HSubPayModeType = Value
                    End If
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The agent number GetAgentInfo loads when building the entrusted consignee block.
    ''' </summary>
    Public Property AgentNo() As String
        Get
            AgentNo = objOrderBill.AgentNo
        End Get
        Set(ByVal Value As String)
            If objOrderBill.AgentNo <> Value Then
                objOrderBill.AgentNo = Value
            End If
        End Set
    End Property
    Public Property OPNo() As String
        Get
            OPNo = objOrderBill.OPNo
        End Get
        Set(ByVal Value As String)
            objOrderBill.OPNo = Value
        End Set
    End Property
    Public Property ShippingDate() As Date
        Get
            ShippingDate = objOrderBill.ShippingDate
        End Get
        Set(ByVal Value As Date)
            If objOrderBill.ShippingDate <> Value Then
                objOrderBill.ShippingDate = Value
            End If
        End Set
    End Property
    Public Property ArriveDate() As Date
        Get
            ArriveDate = objOrderBill.ArriveDate
        End Get
        Set(ByVal Value As Date)
            objOrderBill.ArriveDate = Value
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = objOrderBill.DepartmentNo
        End Get
        Set(ByVal Value As String)
            objOrderBill.DepartmentNo = Value
        End Set
    End Property
    Public Property CargoNameC() As String
        Get
            CargoNameC = objQuantity.CargoNameC
        End Get
        Set(ByVal Value As String)
            objQuantity.CargoNameC = Value
        End Set
    End Property
    Public ReadOnly Property FaxCode() As String
        Get
            FaxCode = objCustomer.Fax
        End Get
    End Property
    Public Property CarrierNo() As String
        Get
            CarrierNo = objOrderBill.CarrierNo
        End Get
        Set(ByVal Value As String)
            If objOrderBill.CarrierNo <> Value Then
                objOrderBill.CarrierNo = Value
            End If
        End Set
    End Property
    Public Property OrderAgentNo() As String
        Get
            OrderAgentNo = objOrderBill.OrderAgentNo
        End Get
        Set(ByVal Value As String)
            If objOrderBill.OrderAgentNo <> Value Then
                objOrderBill.OrderAgentNo = Value
            End If
        End Set
    End Property
    Public ReadOnly Property StockCompanyNo() As String
        Get
            StockCompanyNo = objStock.StockCompanyNo
        End Get
    End Property
    Public ReadOnly Property HBLDistributeNo() As String
        Get
            HBLDistributeNo = objHBill.HBLDistributeNo
        End Get
    End Property
    ''' <summary>
    ''' Construction only runs SetDefaultNew. No service is attached yet, so SetService must be
    ''' called before loading or reading any lookup-based property.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Attaches the service only when it reports a live database connection, then passes it to
    ''' every part. On False, nothing is assigned or passed on.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            ' The parts must share the same service before LoadDataFromDB asks them to load.
            SetServiceOther()
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' Assigning the current status does nothing. Changing the status to osNew also resets the data
    ''' through SetDefaultNew.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
                If lObjStatus = SysConst.SysObjStatusConstants.osNew Then
                    SetDefaultNew()
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' The lBillType parameter hides the field of the same name. The field is set only inside
    ''' LoadDataFromDB. Returns True only when the header loads over a connected service, and then
    ''' marks the view osNoEdit.
    ''' </summary>
    Public Function LoadFromDB(ByVal lBillType As Integer, ByVal lBillBillKey As Integer, ByVal bTmpDirect As Boolean) As Boolean
        On Error GoTo err_LoadFromDB
        ' A negative key leaves at once with the function's default False, without touching
        ' status, data or the error text.
        If lBillBillKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False
        ' Without a connection the error text is replaced with the no-connection message before
        ' the shared failure path runs.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lBillType, lBillBillKey, bTmpDirect) Then
                LoadFromDB = True
            Else
                GoTo err_LoadFromDB
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo err_LoadFromDB
        End If
        ' Reached only on success. Every failure path jumps past this line, so the status stays
        ' unchanged after a failed load.
        lObjStatus = SysConst.SysObjStatusConstants.osNoEdit
        Exit Function
' Shared failure path for a failed header load, a missing connection or a runtime error. It calls
' ClearData, appends ErrorToString to the message and returns False.
err_LoadFromDB:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Order and house bill headers are saved first, and only when they are not new. Every part is
    ''' then asked to save in turn. Every call runs, and True is returned only when all of them
    ''' succeed.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim bTmp As Boolean = True
        SaveToDB = False

        ' A header still in osNew state is not saved here. The parts below are saved either way.
        If objHBill.ObjStatus <> SysConst.SysObjStatusConstants.osNew Then
            If objHBill.SaveToDB(-1) = False Then
                bTmp = False
            End If
        End If
        If objOrderBill.ObjStatus <> SysConst.SysObjStatusConstants.osNew Then
            ' VB's non-short-circuit And is used, so each SaveToDB call runs even after an earlier
            ' save has failed.
            bTmp = objOrderBill.SaveToDB(-1) And bTmp
        End If
        ' The parts are saved in a fixed order that does not depend on bill type. A single False
        ' in the chain makes the whole result False.
        bTmp = objCargoName.SaveToDB(0, -1) And bTmp
        bTmp = objCustom.SaveToDB(0, -1) And bTmp
        bTmp = objCustomer.SaveToDB(0, -1) And bTmp
        bTmp = objQuantity.SaveToDB(0, -1, 0) And bTmp
        bTmp = objProfit.SaveToDB(0, -1) And bTmp
        bTmp = objShipper.SaveToDB(0, -1) And bTmp
        bTmp = objAir.SaveToDB(0, -1) And bTmp
        bTmp = objSea.SaveToDB(0, -1) And bTmp
        bTmp = objPort.SaveToDB(0, -1) And bTmp
        bTmp = objDanger.SaveToDB(0, -1) And bTmp
        bTmp = objStock.SaveToDB(0, -1) And bTmp
        bTmp = objDisVslvoyage.SaveToDB(0, -1) And bTmp
        SaveToDB = bTmp
    End Function
    ''' <summary>
    ''' Records the key and type, loads the chosen header, then loads every part from the IDs on
    ''' that header. It returns True only when the header itself loads, since the part loads'
    ''' results are not checked.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal BillType As Integer, ByVal BillKey As Integer, ByVal bTmpDirect As Boolean) As Boolean
        On Error GoTo err_LoadDateFromDB
        lBillID = BillKey
        lBillType = BillType
        ' Only order bills take the caller's direct flag, and house bills are always direct. For
        ' an order bill that loads, the flag is overwritten below from MBLDeliveryType.
        If BillType = 0 Then
            bDirect = bTmpDirect
        Else
            bDirect = True
        End If
        LoadDataFromDB = False
        Select Case lBillType
            Case 0
                If objOrderBill.LoadFromDB(lBillID) Then

                    objCargoName.LoadFromDB(objOrderBill.OrderCargoNameID)
                    objCustom.LoadFromDB(objOrderBill.OrderCustomID)
                    objCustomer.LoadFromDB(objOrderBill.OrderCustomerID)
                    objQuantity.LoadFromDB(objOrderBill.OrderQuantityID)
                    objProfit.LoadFromDB(objOrderBill.OrderProfitID)
                    objShipper.LoadFromDB(objOrderBill.OrderShipperID)
                    objPort.LoadFromDB(objOrderBill.OrderPortID)
                    objDanger.LoadFromDB(objOrderBill.OrderDangerID)
                    objStock.LoadFromDB(objOrderBill.OrderStockID)
                    objDisVslvoyage.LoadFromDB(objOrderBill.OrderDisVslvoyageID)
                    ' The house bill is reached through the order bill's HBillID, so its fields
                    ' such as HBLType and BLCode are available for type 0 as well.
                    objHBill.LoadFromDB(objOrderBill.HBillID)
                    objSea.LoadFromDB(objOrderBill.OrderSeaID)
                    objAir.LoadFromDB(objOrderBill.OrderAirID)

                    ' MBLDeliveryType 0 means direct, and any other value means entrusted. This
                    ' replaces whatever bTmpDirect set above.
                    If objOrderBill.MBLDeliveryType = 0 Then
                        bDirect = True
                    Else
                        bDirect = False
                    End If
                    LoadDataFromDB = True
                Else
                    Exit Function
                End If
            Case 1
                ' The order bill must be loaded first. The profit and sea IDs further down are
                ' read from objOrderBill, not from the house bill.
                If objHBill.LoadFromDB(lBillID) Then
                    objOrderBill.LoadFromDB(objHBill.OrderBillID)
                    objCargoName.LoadFromDB(objHBill.OrderCargoNameID)
                    objCustom.LoadFromDB(objHBill.OrderCustomID)
                    objCustomer.LoadFromDB(objHBill.OrderCustomerID)
                    objQuantity.LoadFromDB(objHBill.OrderQuantityID)
                    ' Profit comes from the order bill, while the other part IDs come from the
                    ' house bill record.
                    objProfit.LoadFromDB(objOrderBill.OrderProfitID)
                    objShipper.LoadFromDB(objHBill.OrderShipperID)
                    objPort.LoadFromDB(objHBill.OrderPortID)
                    objDanger.LoadFromDB(objHBill.OrderDangerID)
                    objStock.LoadFromDB(objHBill.OrderStockID)
                    objDisVslvoyage.LoadFromDB(objHBill.OrderDisVslvoyageID)
                    objAir.LoadFromDB(objHBill.OrderAirID)
                    objSea.LoadFromDB(objOrderBill.OrderSeaID)

                    ' House bills are always treated as direct, so Shipper, Consignee and Notifier
                    ' read objShipper.
                    bDirect = True
                    LoadDataFromDB = True
                Else
                    Exit Function
                End If
            ' An unknown bill type returns False without loading anything, but lBillID and
            ' lBillType keep the new values.
            Case Else
                Exit Function
        End Select
        Exit Function
' Runtime errors while loading append their message and return False. LoadFromDB then runs its own
' failure path.
err_LoadDateFromDB:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    Private Function GetUpdateSQL() As String
        GetUpdateSQL = ""
    End Function
    Private Function GetInsertSQL() As String
        GetInsertSQL = ""
    End Function
    Private Sub ClearData()
    End Sub
    ''' <summary>
    ''' Called from New and when the status changes to osNew. It resets through ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only osNoEdit moves, to osEditNew. The other states are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.osNew
            Case SysConst.SysObjStatusConstants.osEditNew
            Case SysConst.SysObjStatusConstants.osNoEdit
                lObjStatus = SysConst.SysObjStatusConstants.osEditNew
            Case SysConst.SysObjStatusConstants.osDelete
        End Select
    End Sub
    ''' <summary>
    ''' Passes the shared service to each of the fourteen parts. The order follows the field list,
    ''' not the load order.
    ''' </summary>
    Private Sub SetServiceOther()
        objOrderBill.SetService(G_objService)
        objCargoName.SetService(G_objService)
        objCustom.SetService(G_objService)
        objCustomer.SetService(G_objService)
        objQuantity.SetService(G_objService)
        objProfit.SetService(G_objService)
        objShipper.SetService(G_objService)
        objAir.SetService(G_objService)
        objSea.SetService(G_objService)
        objPort.SetService(G_objService)
        objDanger.SetService(G_objService)
        objStock.SetService(G_objService)
        objDisVslvoyage.SetService(G_objService)
        objHBill.SetService(G_objService)
    End Sub
    ''' <summary>
    ''' Builds the entrusted consignee block from the agent maintenance record named by the order
    ''' bill's AgentNo. It returns "" when that record does not load.
    ''' </summary>
    Private Function GetAgentInfo() As String
        Dim objAgent As New MTObject
        Dim strInfo As String = ""
        objAgent.SetService(G_objService)
        If objAgent.LoadFromDB(objOrderBill.AgentNo) Then
            ' Lines are joined with CRLF as English name, address, "CTC: " contact, "TEL: "
            ' telephone and "FAX: " fax. For example, name "A" and address "B" start the block
            ' with "A", CRLF, "B", CRLF.
            strInfo = objAgent.ObjectNameE + vbCrLf
            strInfo += objAgent.Address + vbCrLf
            strInfo += "CTC: " + objAgent.LinkMan1 + vbCrLf
            strInfo += "TEL: " + objAgent.Tel1 + vbCrLf
            ' The fax line ends without CRLF, so the block has no trailing line break.
            strInfo += "FAX: " + objAgent.Fax1
        End If

        GetAgentInfo = strInfo

    End Function
End Class
