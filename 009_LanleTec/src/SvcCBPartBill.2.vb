' Combines one objHBill record with the component records it refers to by ID (cargo name,
' quantities, parties, ports, voyages, stock, profit and others) and handles them as one unit for
' loading, status tracking, saving, copying and merging. SetService must succeed first, because it
' stores the connected G_objService and passes it to every component; the load, save, default and
' lookup methods all go through that service. Loading always starts with objHBill and then loads
' each component from an ID field on it. The copy routines load existing data, then mark the
' components New so that the next SaveToDB inserts them. Failures are recorded in strErrorMsg and
' read back through ErrorMessage.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports ADODB
Public Class SvcCBPartBill '分单
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' LoadFromDB, LoadDataFromDB and CombineHBL append to this text, while SaveToDB, CombineHBL's
    ''' early checks and the connection check overwrite it; ClearData does not reset it, so text
    ''' from an earlier failure can remain ahead of new text.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Loaded from objHBill.OrderBillID or directly by CopyFromOBL; it is left out of ObjStatus,
    ''' ClearData and CopyHBill, so its status and contents change independently of the other
    ''' components.
    ''' </summary>
    Private objOrderBill As New SvcOrderBill
    Private objHBill As New SvcHBill
    Private objCargoName As New SvcOrderCargoName
    Private objPort As New SvcOrderPort
    Private objCustom As New SvcOrderCustom
    Private objCustomer As New SvcOrderCustomer
    Private objQuantity As New SvcOrderQuantity
    ''' <summary>
    ''' A second SvcOrderQuantity instance, loaded from OrderSubQtyID, so it holds a different
    ''' record from objQuantity.
    ''' </summary>
    Private objSubQty As New SvcOrderQuantity
    Private objProfit As New SvcOrderProfit
    Private objShipper As New SvcOrderShipper
    Private objAir As New SvcOrderAir
    Private objDanger As New SvcOrderDanger
    Private objStock As New SvcOrderStock

    Private objDisVslvoyage As New SvcDisVslvoyage
    ''' <summary>
    ''' Supplies ImExType and AirSeaType to SetDefaultNew, CheckFeeWT and SetFlowNo; it is loaded
    ''' only when OrderVslvoyageID is above zero and cleared otherwise.
    ''' </summary>
    Private objVslvoyage As New SvcOrderVslvoyage

#Region "对象属性 - Object Properties"

    ''' <summary>
    ''' The getter always returns an empty string and the setter discards the value, so nothing
    ''' assigned here is kept.
    ''' </summary>
    Public Property SysFlowAtt() As String
        '--- Not Read and Save !!! System Use Only
        Get
            SysFlowAtt = ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' Each Obj_ property returns the same instance held in the field, not a copy, so a caller's
    ''' edits go straight into the objects this class loads, copies and saves.
    ''' </summary>
    Public ReadOnly Property Obj_HBill() As SvcHBill
        Get
            Obj_HBill = objHBill
        End Get
    End Property
    Public ReadOnly Property Obj_OrderBill() As SvcOrderBill
        Get
            Obj_OrderBill = objOrderBill
        End Get
    End Property
    Public ReadOnly Property Obj_CargoName() As SvcOrderCargoName
        Get
            Obj_CargoName = objCargoName
        End Get

    End Property
    Public ReadOnly Property Obj_Custom() As SvcOrderCustom
        Get
            Obj_Custom = objCustom
        End Get
    End Property
    Public ReadOnly Property Obj_Customer() As SvcOrderCustomer
        Get
            Obj_Customer = objCustomer
        End Get
    End Property
    Public ReadOnly Property Obj_Quantity() As SvcOrderQuantity
        Get
            Obj_Quantity = objQuantity
        End Get
    End Property
    Public ReadOnly Property Obj_SubQty() As SvcOrderQuantity
        Get
            Obj_SubQty = objSubQty
        End Get
    End Property
    Public ReadOnly Property Obj_Profit() As SvcOrderProfit
        Get
            Obj_Profit = objProfit
        End Get
    End Property
    Public ReadOnly Property Obj_Shipper() As SvcOrderShipper
        Get
            Obj_Shipper = objShipper
        End Get
    End Property
    Public ReadOnly Property Obj_Air() As SvcOrderAir
        Get
            Obj_Air = objAir
        End Get
    End Property
    Public ReadOnly Property Obj_Port() As SvcOrderPort
        Get
            Obj_Port = objPort
        End Get
    End Property
    Public ReadOnly Property Obj_Danger() As SvcOrderDanger
        Get
            Obj_Danger = objDanger
        End Get
    End Property
    Public ReadOnly Property Obj_Stock() As SvcOrderStock
        Get
            Obj_Stock = objStock
        End Get

    End Property
    Public ReadOnly Property Obj_DisVslvoyage() As SvcDisVslvoyage
        Get
            Obj_DisVslvoyage = objDisVslvoyage
        End Get
    End Property
    Public ReadOnly Property Obj_Vslvoyage() As SvcOrderVslvoyage
        Get
            Obj_Vslvoyage = objVslvoyage
        End Get
    End Property

    ''' <summary>
    ''' A New objHBill makes the result New regardless of the components. Otherwise the result is
    ''' Altered if objHBill or any component other than objOrderBill is Altered, and HasRead if none
    ''' is. For example, objHBill HasRead and objPort Altered gives Altered. Only the Altered value
    ''' is tested, so a component that is New under a HasRead objHBill still gives HasRead.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants

        Get
            Dim bTrue As Boolean

            If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew Then
                ObjStatus = objHBill.ObjStatus
            Else
                bTrue = False
                If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If

                If objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If
                If objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered Then
                    bTrue = True
                End If

                If bTrue = True Then
                    ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered
                Else
                    ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusHasRead
                End If
            End If
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The change reaches the components only when objHBill's status differs from Value; if
            ' objHBill already has Value, components with other statuses keep them. objOrderBill
            ' is never set here.
            If objHBill.ObjStatus <> Value Then
                objHBill.ObjStatus = Value
                objCargoName.ObjStatus = Value
                objCustom.ObjStatus = Value
                objCustomer.ObjStatus = Value
                objQuantity.ObjStatus = Value
                objSubQty.ObjStatus = Value
                objProfit.ObjStatus = Value
                objShipper.ObjStatus = Value
                objAir.ObjStatus = Value
                objDanger.ObjStatus = Value
                objStock.ObjStatus = Value
                objDisVslvoyage.ObjStatus = Value
                objVslvoyage.ObjStatus = Value
                objPort.ObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

#End Region

#Region "对象初始化 - "

    ''' <summary>
    ''' Every component starts cleared, before any service has been attached.
    ''' </summary>
    Public Sub New()
        ClearData()
    End Sub

    ''' <summary>
    ''' When the connection is down, nothing is stored and False is returned, so G_objService keeps
    ''' whatever it held before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Call SetServiceOther()

            SetService = True
        Else
            SetService = False
        End If
    End Function

#End Region

#Region "对象方法-公共方法 - Object Common Methods"
    ''' <summary>
    ''' A negative key fails at once and leaves the loaded data in place; zero is passed on to
    ''' LoadDataFromDB. Any failure path ends at L1, which clears every component except
    ''' objOrderBill and appends the current runtime error text to strErrorMsg.
    ''' </summary>
    Public Function LoadFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L1

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            ' Overwrites strErrorMsg before the jump, so L1 appends the runtime error text after
            ' this message.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        ClearData()
        strErrorMsg &= ErrorToString()

        LoadFromDB = False

    End Function

    ''' <summary>
    ''' A New objHBill takes the insert path: a master code is generated if needed, and after
    ''' objHBill saves, fee weight, ports, the cargo name follow-up, procedure 51 and the order bill
    ''' update all run. An existing record skips SetFlowNo, CheckPort and AfterSaveNew. If
    ''' objHBill.SaveToDB fails, the return value stays at its default False and strErrorMsg takes
    ''' objHBill's message.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew Then
            ' Only bills not linked to an order bill get a flow number here, and SetFlowNo changes
            ' MasterCode only while it is empty.
            If objHBill.OrderBillID < 1 Then
                Call SetFlowNo()
            End If

            If objHBill.SaveToDB = True Then
                ' CheckFeeWT runs only after objHBill.SaveToDB has returned True, so a fee weight
                ' it fills in is set on objQuantity after that save call.
                Call CheckFeeWT()
                Call CheckPort(objPort, objDisVslvoyage)

                If objHBill.OrderBillID > 0 Then
                    AfterSaveNew(True)
                Else
                    AfterSaveNew(False)
                End If

                ' HBillID is read after objHBill.SaveToDB returns; the resave branch below makes
                ' the same call with HasRead in place of New.
                Call ExecProcedure(G_objService, 51, CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew, objHBill.HBillID, -1, "", "")

                '更新订舱单上的‘分单号’,'副单号'
                Call UpdateOrderBill()

                SaveToDB = True
            Else
                strErrorMsg = objHBill.ErrorMessage
            End If
        Else
            If objHBill.SaveToDB = True Then
                Call CheckFeeWT()
                Call ExecProcedure(G_objService, 51, CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusHasRead, objHBill.HBillID, -1, "", "")
                '更新订舱单上的‘分单号’,'副单号'
                Call UpdateOrderBill()

                SaveToDB = True
            Else
                strErrorMsg = objHBill.ErrorMessage
            End If
        End If
        Return SaveToDB
    End Function
    ''' <summary>
    ''' With the default argument, the current objHBill.HBillID is used; if that is still negative,
    ''' the call fails without loading. A failed LoadFromDB has already cleared the components, and
    ''' on success CopyHBill marks them New so the data becomes an unsaved copy.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lBillKey As Integer = -1) As Boolean
        If lBillKey < 0 Then lBillKey = objHBill.HBillID

        If lBillKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        If LoadFromDB(lBillKey) = True Then
            Call CopyHBill()
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Needs an explicit non-negative key. Components are loaded from the ID fields of
    ''' objOrderBill, not objHBill, and their individual load results are ignored. objProfit and
    ''' objVslvoyage are not loaded here, so they hold whatever they held before CopyHBill runs.
    ''' </summary>
    Public Function CopyFromOBL(Optional ByVal lBillKey As Integer = -1) As Boolean
        Dim bOk As Boolean

        If lBillKey < 0 Then
            CopyFromOBL = False
            Exit Function
        End If

        bOk = objOrderBill.LoadFromDB(lBillKey)
        If bOk = True Then
            objHBill.ClearData(False)

            objCargoName.LoadFromDB(objOrderBill.OrderCargoNameID)
            objCustom.LoadFromDB(objOrderBill.OrderCustomID)
            objCustomer.LoadFromDB(objOrderBill.OrderCustomerID)
            objQuantity.LoadFromDB(objOrderBill.OrderQuantityID)
            objSubQty.LoadFromDB(objOrderBill.OrderSubQtyID)

            objShipper.LoadFromDB(objOrderBill.OrderShipperID)

            objAir.LoadFromDB(objOrderBill.OrderAirID)

            objDanger.LoadFromDB(objOrderBill.OrderDangerID)
            objStock.LoadFromDB(objOrderBill.OrderStockID)
            objDisVslvoyage.LoadFromDB(objOrderBill.OrderDisVslvoyageID)
            objPort.LoadFromDB(objOrderBill.OrderPortID)

            Call CopyHBill()

            CopyFromOBL = True
        Else
            CopyFromOBL = False
        End If

    End Function


#End Region

#Region "对象私有方法- Object Private Methods"
    ''' <summary>
    ''' objHBill must load first; only then are the components loaded from its ID fields. Their
    ''' results are ignored, so only objHBill's failure returns False. objOrderBill and objVslvoyage
    ''' are loaded only for IDs above zero and cleared otherwise, so values from an earlier load do
    ''' not carry over; the other components are loaded with their IDs as they are.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        LoadDataFromDB = False
        If objHBill.LoadFromDB(lKey) Then
            objCargoName.LoadFromDB(objHBill.OrderCargoNameID)
            objCustom.LoadFromDB(objHBill.OrderCustomID)
            objCustomer.LoadFromDB(objHBill.OrderCustomerID)
            objQuantity.LoadFromDB(objHBill.OrderQuantityID)
            objSubQty.LoadFromDB(objHBill.OrderSubQtyID)
            objProfit.LoadFromDB(objHBill.OrderProfitID)
            objShipper.LoadFromDB(objHBill.OrderShipperID)
            objAir.LoadFromDB(objHBill.OrderAirID)
            objDanger.LoadFromDB(objHBill.OrderDangerID)
            objStock.LoadFromDB(objHBill.OrderStockID)
            objDisVslvoyage.LoadFromDB(objHBill.OrderDisVslvoyageID)
            objPort.LoadFromDB(objHBill.OrderPortID)

            If objHBill.OrderBillID > 0 Then
                objOrderBill.LoadFromDB(objHBill.OrderBillID)
            Else
                objOrderBill.ClearData(False)
            End If
            If objHBill.OrderVslvoyageID > 0 Then
                objVslvoyage.LoadFromDB(objHBill.OrderVslvoyageID)
            Else
                objVslvoyage.ClearData(False)
            End If

            LoadDataFromDB = True
        Else
            Exit Function
        End If

        Exit Function
' Reached only through a runtime error, not when objHBill.LoadFromDB returns False.
L0:
        strErrorMsg &= ErrorToString()
        LoadDataFromDB = False

    End Function
    ''' <summary>
    ''' Clears every component except objOrderBill, which keeps its last loaded order bill.
    ''' </summary>
    Public Sub ClearData()
        objHBill.ClearData(False)
        objCargoName.ClearData(False)
        objCustom.ClearData(False)
        objCustomer.ClearData(False)
        objQuantity.ClearData(False)
        objSubQty.ClearData(False)
        objProfit.ClearData(False)
        objShipper.ClearData(False)
        objAir.ClearData(False)
        objDanger.ClearData(False)
        objStock.ClearData(False)
        objDisVslvoyage.ClearData(False)
        objPort.ClearData(False)
        objVslvoyage.ClearData(False)
    End Sub

    ''' <summary>
    ''' The first default port comes from parameter 102 and goes into the delivery port when
    ''' objVslvoyage.ImExType is 1, and into the loading port otherwise. Notes come from system
    ''' values. When the bill is linked to an order bill, that bill's port, discharge, destination
    ''' and pay mode values overwrite these defaults. lDefType is a bit mask: 1 cargo name, 8
    ''' quantities, 16 shipper/consignee/notifier, 32 air data. For example, 9 copies cargo name and
    ''' quantities only.
    ''' </summary>
    Public Sub SetDefaultNew(ByVal lDefType As Integer)
        Dim objCB As SvcCBWholeBill
        Dim objTmp As MTObject

        If objVslvoyage.ImExType = 1 Then
            objPort.DeliveryPortNo = G_objService.LG_GetParaStr(102)
            objPort.DeliveryPortName = GetPortNameE(objPort.DeliveryPortNo)
        Else
            objPort.LoadingPortNo = G_objService.LG_GetParaStr(102)
            objPort.LoadingPortName = GetPortNameE(objPort.LoadingPortNo)
        End If

        objStock.StockNote = G_objService.DB_GetSystemValue(6120)
        objHBill.HBillNote = G_objService.DB_GetSystemValue(6110)

        '从订舱单传递默认内容
        If objHBill.OrderBillID > 0 Then
            ' A separate SvcCBWholeBill loads the linked order bill, so this object's own
            ' components are only written to, never reloaded.
            objCB = New SvcCBWholeBill
            objCB.SetService(G_objService)

            ' If the order bill does not load, only the port and note defaults set above remain.
            If objCB.LoadFromDB(objHBill.OrderBillID) Then
                '起运港-loading port. 装货港-discharging port. 中转港- Transition port. 转港入库-Stock port. 目的港-Destination port.发货地-Destination
                objPort.LoadingPortNo = objCB.Obj_Port.LoadingPortNo
                objPort.LoadingPortName = objCB.Obj_Port.LoadingPortName
                objPort.MiddlePortNo = objCB.Obj_Port.MiddlePortNo
                objPort.MiddlePortName = objCB.Obj_Port.MiddlePortName
                objPort.CargoSource = objCB.Obj_Port.CargoSource

                objDisVslvoyage.DischargePortNo = objCB.Obj_DisVslvoyage.DischargePortNo
                objDisVslvoyage.DischargePortName = objCB.Obj_DisVslvoyage.DischargePortName

                objPort.DeliveryPortNo = objCB.Obj_Port.DeliveryPortNo
                objPort.DeliveryPortName = objCB.Obj_Port.DeliveryPortName

                objHBill.HBLDestNo = objCB.Obj_Port.DeliveryPortNo

                objPort.Destination = objCB.Obj_Port.Destination
                objHBill.HBLDestination = objCB.Obj_Port.Destination

                objHBill.HMstPayModeType = objCB.Obj_OrderBill.MstPayModeType
                objHBill.HMstPayModeName = objCB.Obj_OrderBill.MstPayModeName

                ' This test reads ImExType from the loaded order bill, while the port default
                ' above reads objVslvoyage.ImExType; any value other than 0 takes the agent lookup
                ' branch.
                If objCB.Obj_OrderBill.ImExType = 0 Then
                    objShipper.BLAgent = objCB.Obj_Shipper.Consignee
                Else    '进口
                    '代理-BLAgent
                    If objCB.Obj_OrderBill.AgentNo.Length > 0 Then
                        objTmp = New MTObject
                        objTmp.SetService(G_objService)

                        ' BLAgent becomes the agent name, then the address on a new line when it
                        ' is not empty, then a TEL/FAX line. For example, name "X" with no address
                        ' gives "X", a newline, then "TEL:… FAX:…". If the lookup fails, BLAgent
                        ' keeps its earlier value.
                        If objTmp.LoadFromDB(objCB.Obj_OrderBill.AgentNo) Then
                            objShipper.BLAgent = objTmp.ObjectNameC
                            If objTmp.Address.Length > 0 Then objShipper.BLAgent &= vbNewLine & objTmp.Address
                            objShipper.BLAgent &= vbNewLine & "TEL:" & objTmp.Tel1 & " FAX:" & objTmp.Fax1
                        End If
                    End If
                End If

                '货物名称对象-OrderCargoName
                If (lDefType And 1) Then
                    objCargoName.CargoName = objCB.Obj_CargoName.CargoName
                    objCargoName.Mark = objCB.Obj_CargoName.Mark
                    objQuantity.CargoNameC = objCB.Obj_Quantity.CargoNameC
                    objQuantity.CargoType = objCB.Obj_Quantity.CargoType
                    objQuantity.CargoNameNo = objCB.Obj_Quantity.CargoNameNo
                End If

                '数量对象-objQuantity
                If (lDefType And 8) Then
                    objQuantity.QuantityCount = objCB.Obj_Quantity.QuantityCount
                    objQuantity.WeightCount = objCB.Obj_Quantity.WeightCount
                    objQuantity.VolumnCount = objCB.Obj_Quantity.VolumnCount
                    objQuantity.FeeWeightCount = objCB.Obj_Quantity.FeeWeightCount
                    objQuantity.Package = objCB.Obj_Quantity.Package
                    objQuantity.PackageNo = objCB.Obj_Quantity.PackageNo
                End If

                '托运人，收货人，通知人 Shipper, Consignee , Notifier
                If (lDefType And 16) Then
                    objShipper.Shipper = objCB.Obj_Shipper.Shipper
                    objShipper.Consignee = objCB.Obj_Shipper.Consignee
                    objShipper.Notifier = objCB.Obj_Shipper.Notifier
                End If

                '航空对象-OrderAir
                If (lDefType And 32) Then
                    objAir.AirAccCode = objCB.Obj_Air.AirAccCode
                    objAir.CurrencyType = objCB.Obj_Air.CurrencyType
                    objAir.FeeUnitPrice = objCB.Obj_Air.FeeUnitPrice
                    objAir.FreightPayType = objCB.Obj_Air.FreightPayType
                    objAir.IATACode = objCB.Obj_Air.IATACode
                    objAir.MBLWeightCount = objCB.Obj_Air.MBLWeightCount
                    objAir.OtherFeeNote = objCB.Obj_Air.OtherFeeNote
                    objAir.OtherFeeTotal = objCB.Obj_Air.OtherFeeTotal
                    objAir.OtherPayType = objCB.Obj_Air.OtherPayType
                    objAir.RateClass = objCB.Obj_Air.RateClass
                End If
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Every component, including objOrderBill and objVslvoyage, gets the same service instance
    ''' that SetService stored.
    ''' </summary>
    Private Sub SetServiceOther()
        objCargoName.SetService(G_objService)
        objCustom.SetService(G_objService)
        objCustomer.SetService(G_objService)
        objQuantity.SetService(G_objService)
        objSubQty.SetService(G_objService)
        objProfit.SetService(G_objService)
        objShipper.SetService(G_objService)
        objAir.SetService(G_objService)
        objDanger.SetService(G_objService)
        objStock.SetService(G_objService)
        objHBill.SetService(G_objService)
        objDisVslvoyage.SetService(G_objService)
        objPort.SetService(G_objService)
        objOrderBill.SetService(G_objService)
        objVslvoyage.SetService(G_objService)
    End Sub
#End Region


    Private Sub AfterSaveNew(Optional ByVal bWithShare As Boolean = True)
        Dim lHShareBit As Integer

        If objHBill.OrderBillID > 0 Then
            lHShareBit = G_objService.SV_GetHBLShareBitValue(objHBill.HBillID)
        Else
            lHShareBit = -1
        End If

        ' Copies objHBill's cargo name ID into objCargoName and forces it to Altered, so
        ' SaveToDB(1, HBillID) is called as an update of that record under the new bill's ID.
        ' Nothing is saved when the ID is zero or negative.
        If objHBill.OrderCargoNameID > 0 Then
            objCargoName.OrderCargoNameID = objHBill.OrderCargoNameID
            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAltered
            objCargoName.SaveToDB(1, objHBill.HBillID)
        End If
    End Sub

    ''' <summary>
    ''' Each component except objOrderBill is marked New and then cleared with True; objOrderBill
    ''' keeps what was loaded.
    ''' </summary>
    Private Sub CopyHBill()
        objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objHBill.ClearData(True)

        objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objCargoName.ClearData(True)

        objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objCustom.ClearData(True)
        objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objCustomer.ClearData(True)
        objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objQuantity.ClearData(True)
        objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objSubQty.ClearData(True)
        objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objProfit.ClearData(True)
        objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objShipper.ClearData(True)
        objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objAir.ClearData(True)
        objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objPort.ClearData(True)
        objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objDanger.ClearData(True)
        objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objStock.ClearData(True)
        objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objDisVslvoyage.ClearData(True)
        objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objVslvoyage.ClearData(True)
    End Sub

    ''' <summary>
    ''' Preconditions are that objHBill is New and that the comma list has at least two items. The
    ''' first ID is copied in full through CopyFromDB. For each later ID, its mark and cargo name
    ''' are appended on new lines, its quantity, weight, volume and fee weight are added, and its
    ''' CargoNameC is appended after a space. IDs that are not positive are skipped.
    ''' </summary>
    Public Function CombineHBL(ByVal strHBLIDs As String) As Boolean
        Dim lHBLID, i As Integer
        Dim strIDs As String
        Dim strTmp As String
        Dim rsTmp As Recordset

        strIDs = ""
        If objHBill.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew Then
            strErrorMsg = "对象当前状态必须为新增!"
            CombineHBL = False
            Exit Function
        End If

        If G_objService.SB_SeperateGetCount(strHBLIDs, ",") < 2 Then    '至少选择了两个分单
            strErrorMsg = "至少两个分单!"
            CombineHBL = False
            Exit Function
        End If

        lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, 1, ","))
        ' Val returns 0 for non-numeric text, and OrElse then skips CopyFromDB. The message is
        ' appended after anything LoadFromDB already added.
        If lHBLID < 1 OrElse CopyFromDB(lHBLID) = False Then
            strErrorMsg &= "分单读取失败!"
            CombineHBL = False
            Exit Function
        End If
        For i = 2 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
            lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
            If lHBLID > 0 Then strIDs &= " Or HBillID=" & lHBLID
        Next

        If strIDs <> "" Then
            ' Removes the leading " Or". For example, "12,15,0,20" gives " Or HBillID=15 Or
            ' HBillID=20" (the 0 is skipped), which becomes " HBillID=15 Or HBillID=20".
            strIDs = Right(strIDs, Len(strIDs) - 3)
            strTmp = "Select CargoNameC,FeeWeightCount,SvcOrderQuantity.QuantityCount,SvcOrderQuantity.WeightCount,SvcOrderQuantity.VolumnCount,SvcOrderCargoName.CargoName,SvcOrderCargoName.Mark"
            strTmp &= " From SvcHBill,SvcOrderQuantity,SvcOrderCargoName Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
            strTmp &= " And (" & strIDs & ")"
            rsTmp = G_objService.DB_ExecSelectSQL(strTmp, False)
            ' Totals build on the values held after the first bill was copied, so that bill's
            ' quantities and text come first.
            Do While rsTmp.EOF = False
                objCargoName.Mark = objCargoName.Mark & vbNewLine & G_objService.SB_MyTrim(rsTmp.Fields("Mark").Value)
                objCargoName.CargoName = objCargoName.CargoName & vbNewLine & G_objService.SB_MyTrim(rsTmp.Fields("CargoName").Value)
                objQuantity.QuantityCount = objQuantity.QuantityCount + G_objService.SB_MyVal(rsTmp.Fields("QuantityCount").Value)
                objQuantity.WeightCount = objQuantity.WeightCount + G_objService.SB_MyVal(rsTmp.Fields("WeightCount").Value)
                objQuantity.VolumnCount = objQuantity.VolumnCount + G_objService.SB_MyVal(rsTmp.Fields("VolumnCount").Value)
                objQuantity.FeeWeightCount = objQuantity.FeeWeightCount + G_objService.SB_MyVal(rsTmp.Fields("FeeWeightCount").Value)
                objQuantity.CargoNameC = objQuantity.CargoNameC & " " & G_objService.SB_MyTrim(rsTmp.Fields("CargoNameC").Value)
                rsTmp.MoveNext()
            Loop
            rsTmp.Close()
        End If

        CombineHBL = True

    End Function

    ''' <summary>
    ''' Returns the English name filled in by MT_ExactSearch, or an empty string if the search does
    ''' not fill it.
    ''' </summary>
    Private Function GetPortNameE(ByVal strPortNo As String) As String
        Dim strPortNameC As String
        Dim strPortNameE As String

        strPortNameC = ""
        strPortNameE = ""

        Call G_objService.MT_ExactSearch(CalvoBex.SysConst.MaintainTypeConstants.MainPort, strPortNo, "", strPortNameC, strPortNameE)
        GetPortNameE = strPortNameE

    End Function

    ''' <summary>
    ''' Rows are sorted by MasterCode in descending string order, so the first row has the greatest
    ''' existing code. If that code differs from the order bill's own code, it is advanced by one;
    ''' otherwise "-01" is appended. With no existing rows, the order bill's code plus "-01" is used
    ''' (for example "A100" gives "A100-01"), and an unknown order bill gives an empty string.
    ''' </summary>
    Public Function GetNextMasterCode(ByVal lOBLID As Integer) As String
        Dim rsTmp As Recordset
        Dim strTmp As String

        strTmp = ""
        rsTmp = G_objService.DB_ExecSelectSQL("Select OrderBillCode,MasterCode From SvcHBill,SvcOrderBill Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID=" & lOBLID & " Order By MasterCode Desc", False)
        If rsTmp.EOF = False Then
            If G_objService.SB_MyTrim(rsTmp.Fields("MasterCode").Value) <> G_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value) Then
                strTmp = G_objService.SB_AddStringCount(rsTmp.Fields("MasterCode").Value, 1)
            Else
                strTmp = G_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value) & "-01"
            End If
        Else
            ' The first recordset is closed before the variable is reused for the fallback query.
            rsTmp.Close()
            rsTmp = G_objService.DB_ExecSelectSQL("Select OrderBillCode From SvcOrderBill Where OrderBillID=" & lOBLID, False)
            If rsTmp.EOF = False Then
                strTmp = G_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value) & "-01"
            End If
        End If
        rsTmp.Close()

        Return strTmp
    End Function
    ''' <summary>
    ''' AirSeaType comes from the linked order bill row, or from objVslvoyage when the bill is not
    ''' linked; a missing row leaves it at 0 and takes the sea path. Nonzero uses the air formula
    ''' and zero the sea formula. A fee weight below 0.001 counts as blank and is computed from
    ''' weight and volume; any larger value is kept as entered.
    ''' </summary>
    Private Sub CheckFeeWT()
        Dim iImExType As Integer
        Dim rsTmp As Recordset

        If objHBill.OrderBillID > 0 Then
            rsTmp = G_objService.DB_ExecSelectSQL("Select AirSeaType From SvcOrderBill Where OrderBillID=" & objHBill.OrderBillID, False)
            If rsTmp.EOF = False Then
                iImExType = G_objService.SB_MyVal(rsTmp.Fields("AirSeaType").Value)
            End If
            rsTmp.Close()
        Else
            iImExType = objVslvoyage.AirSeaType
        End If

        If iImExType <> 0 Then
            '航空
            If objQuantity.FeeWeightCount < 0.001 Then '空白则计算
                objQuantity.FeeWeightCount = G_objService.SV_GetAirFeeWeightCount(objQuantity.WeightCount, objQuantity.VolumnCount)
            End If
        Else
            '默认海运 Default shipping
            If objQuantity.FeeWeightCount < 0.001 Then
                objQuantity.FeeWeightCount = G_objService.SV_GetSeaFeeWeightCount(objQuantity.WeightCount, objQuantity.VolumnCount)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only for linked bills. It writes CustomerNo to the order bill's customer record and
    ''' BLSalesNo to the order bill's SalesNo, each only when not empty. Single quotes are doubled
    ''' so the values fit inside SQL literals, the two statements are run as one batch, and nothing
    ''' runs when both are empty.
    ''' </summary>
    Private Sub UpdateOrderBill()
        Dim strSQL As String

        If objHBill.OrderBillID > 0 Then
            strSQL = ""
            If objCustomer.CustomerNo.Length > 0 Then
                strSQL &= "Update SvcOrderCustomer Set CustomerNo='" & Replace(objCustomer.CustomerNo, "'", "''") & "' From SvcOrderCustomer,SvcOrderBill Where SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID And SvcOrderBill.OrderBillID=" & objHBill.OrderBillID & vbNewLine
            End If
            If objHBill.BLSalesNo.Length > 0 Then
                strSQL &= "Update SvcOrderBill Set SalesNo='" & Replace(objHBill.BLSalesNo, "'", "''") & "' From SvcOrderBill Where OrderBillID=" & objHBill.OrderBillID
            End If

            If strSQL.Length > 0 Then
                G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the new HBillID, or -1 if the load or the save fails. Unlike CopyHBill, the
    ''' components are only marked New, not cleared, so their loaded values are inserted again; only
    ''' profit is cleared and the stock code blanked. If GetNextMasterCode returns an empty string,
    ''' SaveToDB falls back to SetFlowNo only when lOrderBillID is below 1.
    ''' </summary>
    Public Function CopyHBLAll(ByVal lHBillID As Integer, ByVal lOrderBillID As Integer) As Integer
        Dim bTmp As Boolean

        bTmp = LoadFromDB(lHBillID)
        If bTmp = True Then
            objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objHBill.OrderBillID = lOrderBillID
            objHBill.MakingDate = Now
            objHBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objHBill.MasterCode = GetNextMasterCode(lOrderBillID)
            objHBill.StatusHBillType = 0

            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objProfit.ClearData(False)
            objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.StockCode = ""
            objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

            bTmp = SaveToDB()
            If bTmp = True Then
                CopyHBLAll = objHBill.HBillID
                Exit Function
            End If
        End If

        CopyHBLAll = -1
    End Function

    ''' <summary>
    ''' A code is generated only while MasterCode is empty, from objVslvoyage's AirSeaType and
    ''' ImExType; a code that is already set is kept.
    ''' </summary>
    Private Sub SetFlowNo()
        If objHBill.MasterCode.Length = 0 Then
            objHBill.MasterCode = GetBillFlowNo(G_objService, "", 1, objVslvoyage.AirSeaType, objVslvoyage.ImExType, 1, "")
        End If
    End Sub

End Class
