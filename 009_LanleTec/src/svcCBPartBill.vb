' Gathers one house bill and the order sections it points to (cargo name, customs, customer,
' quantities, profit, shipper, air, danger, stock, voyages, ports) into one object that is loaded,
' copied, defaulted and saved as a unit. SetService must run first: it stores the connected
' service in G_objService and hands it to each section, and all database work below goes through
' that service. LoadFromDB reads the house bill first, then loads each section by the ID fields on
' it. The copy methods load a source and then mark the sections New, so the next SaveToDB takes
' its add branch. ObjStatus folds the section states into one value, and SaveToDB saves the house
' bill, fills a missing chargeable weight, runs the fee procedure and writes customer and sales
' numbers back to the order bill.
Imports ADODB
Imports CalvoBex

Public Class SvcCBPartBill
    Inherits SysBaseCargo


    ''' <summary>
    ''' Error text exposed through ErrorMessage. LoadFromDB and LoadDataFromDB append to it, while
    ''' SaveToDB and CombineHBL assign it, so callers may see text from an earlier failure joined to
    ''' a new one.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Order bill that the house bill hangs on. LoadDataFromDB fills it when OrderBillID is
    ''' positive, and CopyFromOBL uses it as its source. ObjStatus and ClearData leave it alone, so
    ''' its state does not follow the other sections.
    ''' </summary>
    Private objOrderBill As New SvcOrderBill

    Private objHBill As New SvcHBill
    Private objCargoName As New SvcOrderCargoName
    Private objPort As New SvcOrderPort
    Private objCustom As New SvcOrderCustom
    Private objCustomer As New SvcOrderCustomer
    ''' <summary>
    ''' objQuantity, objSubQty and objCusQty are three instances of one quantity section. They are
    ''' bound to the house bill's OrderQuantityID, OrderSubQtyID and OrderCusQtyID respectively.
    ''' </summary>
    Private objQuantity As New SvcOrderQuantity
    Private objSubQty As New SvcOrderQuantity
    Private objCusQty As New SvcOrderQuantity
    Private objProfit As New SvcOrderProfit
    Private objShipper As New SvcOrderShipper
    Private objAir As New SvcOrderAir
    Private objDanger As New SvcOrderDanger
    Private objStock As New SvcOrderStock
    Private objDisVslvoyage As New SvcOrderDisVslvoyage
    Private objVslvoyage As New SvcOrderVslvoyage


    ''' <summary>
    ''' Reading always gives an empty string, and any value assigned is discarded.
    ''' </summary>
    Public Property SysFlowAtt() As String
        Get
            SysFlowAtt = ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    ''' <summary>
    ''' The Obj_ properties hand out the live section objects, not copies. A caller's edits through
    ''' them are what ObjStatus reports and what SaveToDB, CheckFeeWT and UpdateOrderBill later
    ''' read.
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
    Public ReadOnly Property Obj_CusQty() As SvcOrderQuantity
        Get
            Obj_CusQty = objCusQty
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
    Public ReadOnly Property Obj_DisVslvoyage() As SvcOrderDisVslvoyage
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
    ''' Combined state of the house bill and its sections, with objOrderBill left out. Setting it
    ''' pushes one state to all fifteen held sections.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Dim bChg As Boolean

            ' A New house bill makes the whole object New, whatever state the sections are in.
            If objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew Then
                ObjStatus = objHBill.ObjStatus
            Else
                ' Otherwise the result is Used if the house bill or any section is Used, and Old
                ' if none is.
                bChg = False
                If objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objCusQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objDanger.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If
                If objVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed Then
                    bChg = True
                End If

                ' Example: house bill Old, objStock Used and every other section Old gives Used.
                ' If all of them are Old, the result is Old.
                If bChg = True Then
                    ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
                Else
                    ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusOld
                End If

            End If

        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)


            ' The house bill acts as the guard. If it already holds Value, nothing is pushed, even
            ' when some sections differ from it.
            If objHBill.ObjStatus <> Value Then
                objHBill.ObjStatus = Value
                objCargoName.ObjStatus = Value
                objCustom.ObjStatus = Value
                objCustomer.ObjStatus = Value
                objQuantity.ObjStatus = Value
                objSubQty.ObjStatus = Value
                objCusQty.ObjStatus = Value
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

    ''' <summary>
    ''' Starts with every section cleared. No service is attached yet, so SetService must follow
    ''' before any database call.
    ''' </summary>
    Public Sub New()
        ClearData()
    End Sub
    ''' <summary>
    ''' Accepts the service only while it reports a live connection. On success it stores the
    ''' service in G_objService and passes it to every section, objOrderBill included. When the
    ''' connection is down it returns False and changes nothing.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetServiceOther()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Loads the house bill with key lKey, then all of its sections. A negative key returns False
    ''' at once and leaves the current data as it was. A key of 0 still reaches LoadDataFromDB.
    ''' </summary>
    Public Function LoadFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        LoadFromDB = False
        ' G_objService must already be set by SetService. Otherwise this check fails, and On Error
        ' sends control to L1.
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
' L1 is reached by a runtime error, a failed LoadDataFromDB or a missing connection. Each case
' clears all sections, so a failed load never leaves a mix of old and new section data behind.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Saves through objHBill.SaveToDB. Only when that succeeds does it fill the chargeable weight,
    ''' run the BLFeeWT procedure for this HBillID and update the linked order bill. On failure it
    ''' returns False and copies the house bill's error text.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        ' The add or update branch is chosen from the state before saving. The procedure therefore
        ' gets SysAdd for a bill that started New and SysUpdate otherwise.
        If objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew Then

            If objHBill.OrderBillID < 1 Then '创建运作流水
                SetFlowNo()
            End If

            If objHBill.SaveToDB() = True Then
                ' CheckFeeWT runs after the house bill save and before ExecProcedure and
                ' UpdateOrderBill. It only changes objQuantity.FeeWeightCount in memory.
                CheckFeeWT()
                ExecProcedure(G_objService, SysSvcMainType.SvcMainTypeBLFeeWT, SysCmdType.SysAdd, objHBill.HBillID, -1, "", "")
                UpdateOrderBill()
                SaveToDB = True
            Else
                strErrorMsg = objHBill.ErrorMessage
            End If
        Else
            If objHBill.SaveToDB() = True Then
                CheckFeeWT()
                ExecProcedure(G_objService, SysSvcMainType.SvcMainTypeBLFeeWT, SysCmdType.SysUpdate, objHBill.HBillID, -1, "", "")
                UpdateOrderBill()
                SaveToDB = True
            Else
                strErrorMsg = objHBill.ErrorMessage
            End If
        End If

        Return SaveToDB
    End Function
    ''' <summary>
    ''' Duplicates a stored house bill as a new unsaved one. With no argument it uses the current
    ''' HBillID, so a loaded bill can be copied in place. Example: after LoadFromDB(25),
    ''' CopyFromDB() reloads 25 and then resets every section to New through CopyHBill.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lBillKey As Integer = -1) As Boolean
        If lBillKey < 0 Then
            lBillKey = objHBill.HBillID
        End If
        ' The default of -1 is replaced by the current HBillID. If that ID is also negative,
        ' nothing is loaded and the method returns False.
        If lBillKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        If LoadFromDB(lBillKey) = True Then
            CopyHBill()
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Builds a new house bill from an order bill. It loads the order bill by lBillKey, clears the
    ''' house bill, loads each section named by the order bill's ID fields, and then marks
    ''' everything New through CopyHBill. A negative key or a failed order bill load returns False.
    ''' </summary>
    Public Function CopyFromOBL(Optional ByVal lBillKey As Integer = -1) As Boolean

        If lBillKey < 0 Then
            CopyFromOBL = False
            Exit Function
        End If

        If objOrderBill.LoadFromDB(lBillKey) = True Then

            ' The house bill is cleared here because the order bill only supplies section IDs, not
            ' house bill fields.
            objHBill.ClearData()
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

            CopyHBill()


            CopyFromOBL = True
        Else
            CopyFromOBL = False
        End If

    End Function
    ''' <summary>
    ''' Loads the house bill first, because its ID fields are the keys for every other section. Most
    ''' sections are loaded whatever their ID. The order bill and the voyage are loaded only for a
    ''' positive ID and are cleared otherwise. The method returns False when the house bill itself
    ''' cannot be read.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        LoadDataFromDB = False

        If objHBill.LoadFromDB(lKey) = True Then
            objCargoName.LoadFromDB(objHBill.OrderCargoNameID)
            objCustom.LoadFromDB(objHBill.OrderCustomID)
            objCustomer.LoadFromDB(objHBill.OrderCustomerID)
            objQuantity.LoadFromDB(objHBill.OrderQuantityID)
            objSubQty.LoadFromDB(objHBill.OrderSubQtyID)
            objCusQty.LoadFromDB(objHBill.OrderCusQtyID)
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
                objOrderBill.ClearData()
            End If

            If objHBill.OrderVslvoyageID > 0 Then
                objVslvoyage.LoadFromDB(objHBill.OrderVslvoyageID)
            Else
                objVslvoyage.ClearData()
            End If

            LoadDataFromDB = True
        Else
            Exit Function
        End If

        Exit Function

' A runtime error while loading sections ends here. The message is appended, and LoadFromDB then
' clears everything.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Clears the fifteen held sections but not objOrderBill. The constructor and LoadFromDB's
    ''' failure path rely on it.
    ''' </summary>
    Public Sub ClearData()
        objHBill.ClearData()
        objCargoName.ClearData()
        objCustom.ClearData()
        objCustomer.ClearData()
        objQuantity.ClearData()
        objSubQty.ClearData()
        objCusQty.ClearData()
        objProfit.ClearData()
        objShipper.ClearData()
        objAir.ClearData()
        objDanger.ClearData()
        objStock.ClearData()
        objDisVslvoyage.ClearData()
        objPort.ClearData()
        objVslvoyage.ClearData()
    End Sub
    ''' <summary>
    ''' Fills defaults for a new house bill. First the local port is set from service parameter 102
    ''' and the notes are set from system values. Then, if the bill is linked to an order bill,
    ''' ports, payment mode and agent are copied from the whole bill. Cargo name, quantities,
    ''' parties and air data are copied as well, but only for the flags set in lDefType.
    ''' </summary>
    Public Sub SetDefaultNew(ByVal lDefType As Integer)

        ' This direction test uses the held voyage's ImExType, read before anything is copied from
        ' the order bill. Only an ImExType of 1 sets the delivery port; any other value sets the
        ' loading port.
        If objVslvoyage.ImExType = 1 Then
            objPort.DeliveryPortNo = G_objService.LG_GetParaStr(102)
            objPort.DeliveryPortName = GetPortNameE(objPort.DeliveryPortNo)
        Else
            objPort.LoadingPortNo = G_objService.LG_GetParaStr(102)
            objPort.LoadingPortName = GetPortNameE(objPort.LoadingPortNo)
        End If

        objStock.StockNote = G_objService.DB_GetSystemValue(6120)

        objHBill.HBillNote = G_objService.DB_GetSystemValue(6110)

        ' With no linked order bill, the defaults above are all that is applied.
        If objHBill.OrderBillID > 0 Then
            Dim objWBill As New SvcCBWholeBill
            objWBill.SetService(G_objService)
            ' The whole-bill object is loaded separately from objOrderBill, so this method does
            ' not depend on LoadDataFromDB having run.
            If objWBill.LoadFromDB(objHBill.OrderBillID) = True Then

                ' This overwrites whichever local port the parameter step set above with the order
                ' bill's ports.
                objPort.LoadingPortNo = objWBill.Obj_Port.LoadingPortNo                                     '装货港
                objPort.LoadingPortName = objWBill.Obj_Port.LoadingPortName                                 '装货港名称
                objPort.MiddlePortNo = objWBill.Obj_Port.MiddlePortNo                                       '中转港
                objPort.MiddlePortName = objWBill.Obj_Port.MiddlePortName                                   '中转港名称
                objPort.CargoSource = objWBill.Obj_Port.CargoSource                                         '货源地
                objDisVslvoyage.DischargePortNo = objWBill.Obj_DisVslvoyage.DischargePortNo                 '卸货港
                objDisVslvoyage.DischargePortName = objWBill.Obj_DisVslvoyage.DischargePortName             '卸货港名称
                objPort.DeliveryPortNo = objWBill.Obj_Port.DeliveryPortNo                                   '交货地
                objPort.DeliveryPortName = objWBill.Obj_Port.DeliveryPortName                               '交货地名称
                objHBill.HBLDestNo = objWBill.Obj_Port.DeliveryPortNo                                       '目的地
                objPort.Destination = objWBill.Obj_Port.Destination                                         '目标地(Destination)
                objHBill.HBLDestination = objWBill.Obj_Port.Destination                                         '目标地(Destination)

                objHBill.HMstPayModeType = objWBill.Obj_OrderBill.MstPayModeType
                objHBill.HMstPayModeName = objWBill.Obj_OrderBill.MstPayModeName


                ' The agent comes from the order bill's ImExType. A value of 0 uses the order
                ' bill's consignee. Any other value looks up AgentNo and uses it only when AgentNo
                ' is not empty and the lookup succeeds.
                If objWBill.Obj_OrderBill.ImExType = 0 Then
                    objShipper.BLAgent = objWBill.Obj_Shipper.Consignee
                Else
                    If objWBill.Obj_OrderBill.AgentNo.Length > 0 Then
                        Dim objCon As New MTObject
                        objCon.SetService(G_objService)
                        If objCon.LoadFromDB(objWBill.Obj_OrderBill.AgentNo) = True Then
                            objShipper.BLAgent = objCon.ObjectNameC



                            If objCon.Address.Length > 0 Then
                                objShipper.BLAgent = objShipper.BLAgent & vbCrLf & objCon.Address
                            End If

                            ' Example result: the name, then the address on its own line if
                            ' present, then "TEL:" with Tel1 and " FAX:" with Fax1. The TEL line
                            ' is added even when both numbers are empty.
                            objShipper.BLAgent = objShipper.BLAgent & vbCrLf & "TEL:" & objCon.Tel1 & " FAX:" & objCon.Fax1

                        End If
                    End If
                End If


                ' lDefType is a bit set, and each DefaultSetTypeConstants flag is tested on its
                ' own with And. Example: passing BillCargoNameDef Or BillShipper copies cargo
                ' name, mark, goods fields and the three parties, but leaves quantities and air
                ' data as they were.
                If (lDefType And DefaultSetTypeConstants.BillCargoNameDef) <> 0 Then
                    objCargoName.CargoName = objWBill.Obj_CargoName.CargoName
                    objCargoName.Mark = objWBill.Obj_CargoName.Mark

                    objQuantity.CargoNameC = objWBill.Obj_Quantity.CargoNameC
                    objQuantity.CargoType = objWBill.Obj_Quantity.CargoType
                    objQuantity.CargoNameNo = objWBill.Obj_Quantity.CargoNameNo

                End If
                If (lDefType And DefaultSetTypeConstants.BillQtity) <> 0 Then
                    objQuantity.QuantityCount = objWBill.Obj_Quantity.QuantityCount
                    objQuantity.WeightCount = objWBill.Obj_Quantity.WeightCount
                    objQuantity.VolumnCount = objWBill.Obj_Quantity.VolumnCount
                    objQuantity.FeeWeightCount = objWBill.Obj_Quantity.FeeWeightCount
                    objQuantity.Package = objWBill.Obj_Quantity.Package
                    objQuantity.PackageNo = objWBill.Obj_Quantity.PackageNo

                End If

                If (lDefType And DefaultSetTypeConstants.BillShipper) <> 0 Then
                    objShipper.Shipper = objWBill.Obj_Shipper.Shipper
                    objShipper.Consignee = objWBill.Obj_Shipper.Consignee
                    objShipper.Notifier = objWBill.Obj_Shipper.Notifier

                End If
                If (lDefType And DefaultSetTypeConstants.BillAirCGName) <> 0 Then
                    objAir.AirAccCode = objWBill.Obj_Air.AirAccCode
                    objAir.CurrencyType = objWBill.Obj_Air.CurrencyType
                    objAir.FeeUnitPrice = objWBill.Obj_Air.FeeUnitPrice
                    objAir.FreightPayType = objWBill.Obj_Air.FreightPayType
                    objAir.IATACode = objWBill.Obj_Air.IATACode
                    objAir.MBLWeightCount = objWBill.Obj_Air.MBLWeightCount
                    objAir.OtherFeeNote = objWBill.Obj_Air.OtherFeeNote
                    objAir.OtherFeeTotal = objWBill.Obj_Air.OtherFeeTotal
                    objAir.OtherPayType = objWBill.Obj_Air.OtherPayType
                    objAir.RateClass = objWBill.Obj_Air.RateClass


                End If

            End If
        Else

        End If


    End Sub
    ''' <summary>
    ''' Every section, objOrderBill included, gets the same service object. Loads and saves on any
    ''' section use the connection checked in SetService.
    ''' </summary>
    Private Sub SetServiceOther()
        objCargoName.SetService(G_objService)
        objCustom.SetService(G_objService)
        objCustomer.SetService(G_objService)
        objQuantity.SetService(G_objService)
        objSubQty.SetService(G_objService)
        objCusQty.SetService(G_objService)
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

    ''' <summary>
    ''' For each section it covers, the ID stored on the house bill decides the state. A positive ID
    ''' is copied into the section, which is then marked Used; otherwise the section is marked New.
    ''' </summary>
    Private Sub AfterSaveNew(Optional ByVal bWithShare As Boolean = True)
        Dim lShare As Integer

        If objHBill.OrderBillID > 0 Then
            lShare = G_objService.SV_GetHBLShareBitValue(objHBill.HBillID)
        Else
            lShare = -1  '不出现再按弹出框
        End If


        If objHBill.OrderCargoNameID > 0 Then
            objCargoName.OrderCargoNameID = objHBill.OrderCargoNameID
            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If
        If objHBill.OrderCustomID > 0 Then
            objCustom.OrderCustomID = objHBill.OrderCustomID
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If
        If objHBill.OrderCustomerID > 0 Then
            objCustomer.OrderCustomerID = objHBill.OrderCustomerID
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If

        If objHBill.OrderQuantityID > 0 Then
            objQuantity.OrderQuantityID = objHBill.OrderQuantityID
            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If
        If objHBill.OrderSubQtyID > 0 Then
            objSubQty.OrderQuantityID = objHBill.OrderSubQtyID
            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If

        If objHBill.OrderShipperID > 0 Then
            objShipper.OrderShipperID = objHBill.OrderShipperID
            objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If
        If objHBill.OrderAirID > 0 Then
            objAir.OrderAirID = objHBill.OrderAirID
            objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If

        If objHBill.OrderStockID > 0 Then
            objStock.OrderStockID = objHBill.OrderStockID
            objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If
        If objHBill.OrderVslvoyageID > 0 Then
            objVslvoyage.OrderVslvoyageID = objHBill.OrderVslvoyageID
            objVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If
        If objHBill.OrderPortID > 0 Then
            objPort.OrderPortID = objHBill.OrderPortID
            objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If
        If objHBill.OrderDisVslvoyageID > 0 Then
            objDisVslvoyage.OrderDisVslvoyageID = objHBill.OrderDisVslvoyageID
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If
        If objHBill.OrderProfitID > 0 Then
            objProfit.OrderProfitID = objHBill.OrderProfitID
            objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed
        Else
            objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        End If

    End Sub
    ''' <summary>
    ''' Marks the house bill and all fourteen other sections New and calls ClearData(True) on each.
    ''' The state is set before ClearData on every object. objOrderBill is not touched.
    ''' </summary>
    Private Sub CopyHBill()
        objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objHBill.ClearData(True)

        objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objCargoName.ClearData(True)
        objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objCustom.ClearData(True)
        objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objCustomer.ClearData(True)
        objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objQuantity.ClearData(True)
        objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objSubQty.ClearData(True)
        objCusQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objCusQty.ClearData(True)
        objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objProfit.ClearData(True)

        objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objShipper.ClearData(True)
        objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objAir.ClearData(True)
        objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objPort.ClearData(True)
        objDanger.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objDanger.ClearData(True)
        objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objStock.ClearData(True)
        objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objDisVslvoyage.ClearData(True)
        objVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        objVslvoyage.ClearData(True)
    End Sub
    ''' <summary>
    ''' Merges several house bills into this new one. strHBLIDs is a comma-separated list of
    ''' HBillIDs. The first is copied in full as the base. The rest add their marks and cargo names
    ''' as new lines, add their quantity, weight, volume and chargeable weight, and append their
    ''' goods names after a space.
    ''' </summary>
    Public Function CombineHBL(ByVal strHBLIDs As String) As Boolean
        Dim i As Integer, lItem As Integer
        Dim rsThis As ADODB.Recordset
        Dim strWhere As String = ""
        Dim strSQL As String, lCount As Integer
        ' Only a New object may be combined into, because the merge starts from CopyFromDB and
        ' edits the sections in memory.
        If objHBill.ObjStatus <> SysConst.SysObjStatusConstants.SysObjStatusNew Then
            strErrorMsg = "对象当前状态必须为新增!"
            Return False
        End If
        ' Fewer than two list items is rejected before anything is loaded.
        If G_objService.SB_SeperateGetCount(strHBLIDs, ",") < 2 Then
            strErrorMsg = "至少两个分单!"
            Return False
        End If

        ' A first item that is not positive is skipped, and the current contents then serve as the
        ' base.
        lItem = Val(G_objService.SB_SeperateGetItem(strHBLIDs, 1, ","))
        If lItem > 0 Then
            If CopyFromDB(lItem) = False Then
                strErrorMsg = strErrorMsg & "分单读取失败!"
                Return False
            End If
        End If
        lCount = G_objService.SB_SeperateGetCount(strHBLIDs, ",")
        For i = 2 To lCount
            lItem = Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
            If lItem > 0 Then
                strWhere = strWhere & " Or HBillID=" & lItem
            End If
        Next i
        If strWhere <> "" Then
            ' Example: for "12,15,20" the loop builds " Or HBillID=15 Or HBillID=20". Dropping the
            ' first three characters removes the leading " Or", which leaves " HBillID=15 Or
            ' HBillID=20" for the parenthesised filter. Items that are not positive are left out
            ' of the list.
            strWhere = Right(strWhere, Len(strWhere) - 3)
            strSQL = "Select CargoNameC,FeeWeightCount,SvcOrderQuantity.QuantityCount,SvcOrderQuantity.WeightCount,SvcOrderQuantity.VolumnCount,SvcOrderCargoName.CargoName,SvcOrderCargoName.Mark"
            ' The inner join keeps only house bills that have both a quantity row and a cargo name
            ' row, so a bill missing either adds nothing.
            strSQL = strSQL & " From SvcHBill,SvcOrderQuantity,SvcOrderCargoName Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
            strSQL = strSQL & " And (" & strWhere & ")"
            rsThis = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do Until rsThis.EOF
                objCargoName.Mark = objCargoName.Mark & vbCrLf & G_objService.SB_MyTrim(rsThis.Fields("Mark").Value)
                objCargoName.CargoName = objCargoName.CargoName & vbCrLf & G_objService.SB_MyTrim(rsThis.Fields("CargoName").Value)
                objQuantity.QuantityCount = objQuantity.QuantityCount + G_objService.SB_MyVal(rsThis.Fields("QuantityCount").Value)
                objQuantity.WeightCount = objQuantity.WeightCount + G_objService.SB_MyVal(rsThis.Fields("WeightCount").Value)
                objQuantity.VolumnCount = objQuantity.VolumnCount + G_objService.SB_MyVal(rsThis.Fields("VolumnCount").Value)
                objQuantity.FeeWeightCount = objQuantity.FeeWeightCount + G_objService.SB_MyVal(rsThis.Fields("FeeWeightCount").Value)
                objQuantity.CargoNameC = objQuantity.CargoNameC & " " & G_objService.SB_MyTrim(rsThis.Fields("CargoNameC").Value)
                rsThis.MoveNext()
            Loop
            rsThis.Close()
        End If

        Return True
    End Function
    Private Function GetPortNameE(ByVal strPortNo As String) As String
        Dim strPortNameE As String = ""
        Dim strExtraInfor As String = ""
        G_objService.MT_ExactSearch(SysConst.MaintainTypeConstants.MaintainPortType, strPortNo, "", strPortNameE, strExtraInfor)
        Return strPortNameE
    End Function
    ''' <summary>
    ''' Returns the master code for the next house bill under order bill lOBLID. The highest
    ''' MasterCode among its house bills is read. If it differs from the order bill code,
    ''' SB_AddStringCount with a step of 1 derives the next code from it. If it equals the order
    ''' bill code, or the order bill has no house bills yet, "-01" is appended to the order bill
    ''' code. An unknown order bill returns an empty string.
    ''' </summary>
    Public Function GetNextMasterCode(ByVal lOBLID As Integer) As String
        Dim strNext As String = ""
        Dim rsThis As ADODB.Recordset
        rsThis = G_objService.DB_ExecSelectSQL("Select OrderBillCode,MasterCode From SvcHBill,SvcOrderBill Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID=" & lOBLID & " Order By MasterCode Desc", False)
        If rsThis.EOF = False Then
            If G_objService.SB_MyTrim(rsThis.Fields("MasterCode").Value) <> G_objService.SB_MyTrim(rsThis.Fields("OrderBillCode").Value) Then
                strNext = G_objService.SB_AddStringCount(rsThis.Fields("MasterCode").Value, 1)
            Else
                strNext = G_objService.SB_MyTrim(rsThis.Fields("OrderBillCode").Value) & "-01"
            End If
        Else
            ' Example: order bill code SE100 with no house bills gives SE100-01.
            rsThis.Close()
            rsThis = G_objService.DB_ExecSelectSQL("Select OrderBillCode From SvcOrderBill Where OrderBillID=" & lOBLID, False)
            If rsThis.EOF = False Then
                strNext = G_objService.SB_MyTrim(rsThis.Fields("OrderBillCode").Value) & "-01"
            End If
        End If

        rsThis.Close()
        Return strNext
    End Function
    ''' <summary>
    ''' Fills a missing chargeable weight from weight and volume. A value below 0.001 counts as
    ''' missing, and any larger value is kept. The air or sea rule comes from the linked order
    ''' bill's AirSeaType, or from the held voyage when there is no link. A nonzero type uses the
    ''' air formula, and 0 uses the sea formula.
    ''' </summary>
    Private Sub CheckFeeWT()
        Dim lAirSeaType As Integer
        Dim rsTmp As ADODB.Recordset
        If objHBill.OrderBillID > 0 Then
            rsTmp = G_objService.DB_ExecSelectSQL("Select AirSeaType From SvcOrderBill Where OrderBillID=" & objHBill.OrderBillID, False)
            ' If the order bill row is not found, lAirSeaType stays 0 and the sea formula is used.
            If rsTmp.EOF = False Then
                lAirSeaType = G_objService.SB_MyVal(rsTmp.Fields("AirSeaType").Value)
            End If
            rsTmp.Close()
        Else
            lAirSeaType = objVslvoyage.AirSeaType
        End If

        If lAirSeaType <> 0 Then
            If objQuantity.FeeWeightCount < 0.001 Then
                objQuantity.FeeWeightCount = G_objService.SV_GetAirFeeWeightCount(objQuantity.WeightCount, objQuantity.VolumnCount)
            End If
        Else
            If objQuantity.FeeWeightCount < 0.001 Then
                objQuantity.FeeWeightCount = G_objService.SV_GetSeaFeeWeightCount(objQuantity.WeightCount, objQuantity.VolumnCount)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the customer number and sales number back to the linked order bill. Each one is
    ''' included only when it is not empty. Both statements go in a single DB_ExecUpdateSQL call,
    ''' separated by a line break. Nothing runs when the bill has no order bill or both values are
    ''' empty.
    ''' </summary>
    Private Sub UpdateOrderBill()
        Dim strSQL As String

        If objHBill.OrderBillID > 0 Then
            strSQL = ""
            If objCustomer.CustomerNo.Length > 0 Then
                ' Single quotes in the value are doubled, so an apostrophe stays inside the SQL
                ' string literal.
                strSQL = strSQL & "Update SvcOrderCustomer Set CustomerNo='" & Replace(objCustomer.CustomerNo, "'", "''") & "' From SvcOrderCustomer,SvcOrderBill Where SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID And SvcOrderBill.OrderBillID=" & objHBill.OrderBillID & vbCrLf
            End If
            If objHBill.BLSalesNo.Length > 0 Then
                strSQL = strSQL & "Update SvcOrderBill Set SalesNo='" & Replace(objHBill.BLSalesNo, "'", "''") & "' From SvcOrderBill Where OrderBillID=" & objHBill.OrderBillID
            End If

            If strSQL.Length > 0 Then
                G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies house bill lHBillID under order bill lOrderBillID and saves it as a new record. It
    ''' returns the new HBillID, or -1 when either the load or the save fails.
    ''' </summary>
    Public Function CopyHBLAll(ByVal lHBillID As Integer, ByVal lOrderBillID As Integer) As Integer
        If LoadFromDB(lHBillID) = True Then
            ' Every section is set to New, so SaveToDB takes its add branch. The making date,
            ' maker from parameter 101, master code and begin status are reset for the copy. The
            ' profit section is emptied and the stock code is blanked; all other data is carried
            ' over.
            objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objHBill.OrderBillID = lOrderBillID
            objHBill.MakingDate = Now
            objHBill.MakingPersonNo = G_objService.LG_GetParaStr(101)


            ' The master code is computed before saving, so the copy itself is not counted among
            ' the target's house bills.
            objHBill.MasterCode = GetNextMasterCode(lOrderBillID)
            objHBill.StatusHBillType = StatusHBLTypeConstants.OrderBeginStatus '普通提单
            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objCusQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objProfit.ClearData()
            objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objDanger.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objStock.StockCode = ""

            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            objVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            If SaveToDB() = True Then
                Return objHBill.HBillID
            End If
        End If

        Return -1
    End Function
    Private Sub SetFlowNo()

        If objHBill.MasterCode.Length = 0 Then '创建主单号
        End If
    End Sub
End Class
