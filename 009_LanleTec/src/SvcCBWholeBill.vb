Imports ADODB
Imports CalvoBex
''' <summary>
''' Holds one master shipping bill together with fifteen linked detail records, each kept in its own
''' service object, and treats them as a single unit for loading, clearing, status tracking and
''' saving. SetService hands one connected server to every contained object, so it must succeed
''' before any load, save or copy, because every database path goes through G_objService. Loading
''' reads the master first and then uses the ID fields it carries to fetch each linked record.
''' ClearData and the ObjStatus setter apply the same change to all sixteen objects. SaveToDB first
''' fills in a missing chargeable weight, then saves the master, its linked records and, for
''' existing bills, the house bill too. The copy routines load a source bill, mark records as new,
''' blank per-shipment fields, save, and then copy the source's house bills (and, in one variant, its containers) under the new
''' master ID.
''' </summary>
Public Class SvcCBWholeBill
    Inherits SysBaseCargo
    ''' <summary>
    ''' Error text for callers. LoadFromDB and LoadDataFromDB append to it, while SaveToDB and
    ''' CopyLoadOrderBill overwrite it. Nothing resets it on success, so callers should read it only
    ''' right after a call has returned False.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' The master record. Its ObjStatus decides the status of the whole unit, and its ID fields are
    ''' the keys used to load every other object.
    ''' </summary>
    Private objOrderBill As SvcOrderBill
    Private objCargoName As SvcOrderCargoName
    Private objCustom As SvcOrderCustom
    Private objCustomer As SvcOrderCustomer
    Private objQuantity As SvcOrderQuantity
    ''' <summary>
    ''' A second quantity object, loaded through OrderSubQtyID rather than OrderQuantityID. It has
    ''' the same type as objQuantity, so the two must not be swapped when keys are assigned.
    ''' </summary>
    Private objSubQty As SvcOrderQuantity
    Private objProfit As SvcOrderProfit
    Private objShipper As SvcOrderShipper
    Private objAir As SvcOrderAir
    Private objSea As SvcOrderSea
    Private objPort As SvcOrderPort
    Private objDanger As SvcOrderDanger
    Private objStock As SvcOrderStock
    Private objDisVslvoyage As SvcOrderDisVslvoyage
    ''' <summary>
    ''' House bill linked through objOrderBill.HBillID. SaveToDB saves it only when that ID is
    ''' positive.
    ''' </summary>
    Private objHBill As SvcHBill
    Private objTruck As SvcTruckBill

    ''' <summary>
    ''' These read-only properties return the live contained objects, not copies. Callers edit
    ''' fields through them directly, and ObjStatus and SaveToDB see those edits.
    ''' </summary>
    Public ReadOnly Property Obj_OrderBill() As SvcOrderBill
        Get
            Return objOrderBill
        End Get
    End Property
    Public ReadOnly Property Obj_CargoName() As SvcOrderCargoName
        Get
            Return objCargoName
        End Get
    End Property
    Public ReadOnly Property Obj_Custom() As SvcOrderCustom
        Get
            Return objCustom
        End Get
    End Property
    Public ReadOnly Property Obj_Customer() As SvcOrderCustomer
        Get
            Return objCustomer
        End Get
    End Property
    Public ReadOnly Property Obj_Quantity() As SvcOrderQuantity
        Get
            Return objQuantity
        End Get
    End Property
    Public ReadOnly Property Obj_SubQty() As SvcOrderQuantity
        Get
            Return objSubQty
        End Get
    End Property
    Public ReadOnly Property Obj_Profit() As SvcOrderProfit
        Get
            Return objProfit
        End Get
    End Property
    Public ReadOnly Property Obj_Shipper() As SvcOrderShipper
        Get
            Return objShipper
        End Get
    End Property
    Public ReadOnly Property Obj_Air() As SvcOrderAir
        Get
            Return objAir
        End Get
    End Property
    Public ReadOnly Property Obj_Sea() As SvcOrderSea
        Get
            Return objSea
        End Get
    End Property
    Public ReadOnly Property Obj_Port() As SvcOrderPort
        Get
            Return objPort
        End Get
    End Property
    Public ReadOnly Property Obj_Danger() As SvcOrderDanger
        Get
            Return objDanger
        End Get
    End Property
    Public ReadOnly Property Obj_Stock() As SvcOrderStock
        Get
            Return objStock
        End Get
    End Property
    Public ReadOnly Property Obj_DisVslvoyage() As SvcOrderDisVslvoyage
        Get
            Return objDisVslvoyage
        End Get
    End Property
    Public ReadOnly Property Obj_HBill() As SvcHBill
        Get
            Return objHBill
        End Get
    End Property
    Public ReadOnly Property Obj_Truck() As SvcTruckBill
        Get
            Return objTruck
        End Get
    End Property
    ''' <summary>
    ''' Status of the whole unit. An Empty master makes the unit Empty whatever the children hold.
    ''' Otherwise the unit is Changed if any of the sixteen objects is Changed, and New in every
    ''' other case; for example, a master at New with only objPort at Changed yields Changed.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            If objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty Then
                Return objOrderBill.ObjStatus
            Else
                Dim blnHaveChange As Boolean = False
                If objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objCargoName.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objCustom.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objCustomer.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objQuantity.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objSubQty.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objProfit.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objShipper.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objAir.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objSea.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objPort.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objDanger.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objStock.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objHBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If objTruck.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged Then blnHaveChange = True
                If blnHaveChange Then
                    Return SysConst.SysObjStatusConstants.MO_statusChanged
                Else
                    Return SysConst.SysObjStatusConstants.MO_statusNew
                End If
            End If
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' The guard compares against the master only. If the master already holds Value,
            ' children that differ are left as they are.
            If objOrderBill.ObjStatus <> Value Then
                objOrderBill.ObjStatus = Value
                objCargoName.ObjStatus = Value
                objCustom.ObjStatus = Value
                objCustomer.ObjStatus = Value
                objQuantity.ObjStatus = Value
                objSubQty.ObjStatus = Value
                objProfit.ObjStatus = Value
                objShipper.ObjStatus = Value
                objAir.ObjStatus = Value
                objSea.ObjStatus = Value
                objPort.ObjStatus = Value
                objDanger.ObjStatus = Value
                objStock.ObjStatus = Value
                objDisVslvoyage.ObjStatus = Value
                objHBill.ObjStatus = Value
                objTruck.ObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Every contained object exists from construction onward, so the properties never return
    ''' Nothing. No server is attached yet; SetService must follow before any database call.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        objOrderBill = New SvcOrderBill
        objCargoName = New SvcOrderCargoName
        objCustom = New SvcOrderCustom
        objCustomer = New SvcOrderCustomer
        objQuantity = New SvcOrderQuantity
        objSubQty = New SvcOrderQuantity
        objProfit = New SvcOrderProfit
        objShipper = New SvcOrderShipper
        objAir = New SvcOrderAir
        objSea = New SvcOrderSea
        objPort = New SvcOrderPort
        objDanger = New SvcOrderDanger
        objStock = New SvcOrderStock
        objDisVslvoyage = New SvcOrderDisVslvoyage
        objHBill = New SvcHBill
        objTruck = New SvcTruckBill

        ' Resets all sixteen objects so a new instance starts blank.
        ClearData()
    End Sub
    ''' <summary>
    ''' Takes the server only when it reports a live connection. On failure it returns False and
    ''' leaves G_objService and the children unchanged.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Call SetServiceOther()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Public load entry point. A negative key returns False without touching any state, while a
    ''' key of zero goes on to LoadDataFromDB. Every failure path (no connection, a failed master
    ''' load, or a runtime error) reaches L1. There all objects are cleared, so a failed load never
    ''' leaves a half-loaded bill behind.
    ''' </summary>
    Public Function LoadFromDB(ByVal lOrderBillKey As Integer) As Boolean
        On Error GoTo L1
        If lOrderBillKey < 0 Then Return False
        Dim blnLoadSuccess As Boolean = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lOrderBillKey) Then
                blnLoadSuccess = True
            Else
                GoTo L1
            End If
        Else
            ' Fixed message for a missing connection. L1 then appends the ErrorToString text to
            ' it.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return blnLoadSuccess
' Shared failure exit, reached by GoTo and by On Error alike.
L1:
        Call ClearData()
        strErrorMsg += ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' The chargeable weight is completed before either branch saves, so the saved quantity values
    ''' always include it. An Empty master takes the new-bill branch, where its linked records are
    ''' inserted first and then objOrderBill is saved. Any other status takes the update branch,
    ''' which saves the house bill or syncs bill codes, then saves the master and its changed linked
    ''' records, then runs the procedure.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Call CheckFeeWT()
        If objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty Then
            If Not SaveNewChildren() Then Return False
            If objOrderBill.SaveToDB Then
                ' After the master is saved, its SalesNo is copied into the house bill's
                ' BLSalesNo, but only when a house bill ID exists and BLSalesNo is still blank. An
                ' existing BLSalesNo is never overwritten.
                If objOrderBill.HBillID > 0 And objOrderBill.SalesNo.Length > 0 And objHBill.BLSalesNo.Length = 0 Then objHBill.BLSalesNo = objOrderBill.SalesNo
                If Val(G_objService.DB_GetSystemValue(10205)) > 0 Then
                End If
                SaveToDB = True
            Else
                strErrorMsg = objOrderBill.ErrorMessage
            End If
        Else
            ' With a house bill, it gets the master's SalesNo if its own is blank and is saved
            ' before the master. Without one, MBLCode and DRCode fill each other: whichever is
            ' blank takes the other's value, and if both are blank both stay blank.
            If objOrderBill.HBillID > 0 Then
                If objOrderBill.SalesNo.Length > 0 And objHBill.BLSalesNo.Length = 0 Then objHBill.BLSalesNo = objOrderBill.SalesNo
                If Not objHBill.SaveToDB() Then
                    strErrorMsg = objHBill.ErrorMessage
                    Return False
                End If
            Else
                If objHBill.MBLCode = "" Then objHBill.MBLCode = objOrderBill.DRCode
                If objOrderBill.DRCode = "" Then objOrderBill.DRCode = objHBill.MBLCode
            End If

            If Not objOrderBill.SaveToDB() Then
                strErrorMsg = objOrderBill.ErrorMessage
                Return False
            End If
            Call SaveChildren()
            ' Runs database procedure 50 with the master's ID. It comes after
            ' objOrderBill.SaveToDB in this branch.
            Call modDBProcedure.ExecProcedure(G_objService, 50, 1, objOrderBill.OrderBillID, -1, "", "")
            SaveToDB = True
        End If
    End Function
    ''' <summary>
    ''' A key of zero or less falls back to the currently loaded master ID; if that is also not
    ''' positive, the call returns False. With bNewOBL set, the source bill is loaded and then
    ''' turned into an unsaved new bill by CopyNewOrderBill. Without it, selected content from the
    ''' source is merged into the bill already loaded here. For example, CopyFromDB(False, 42) on
    ''' loaded bill 7 copies bill 42's agent, carrier and similar fields into bill 7.
    ''' </summary>
    Public Function CopyFromDB(ByVal bNewOBL As Boolean, Optional ByVal lBillKey As Integer = -1) As Boolean
        If lBillKey <= 0 Then lBillKey = objOrderBill.OrderBillID
        If lBillKey <= 0 Then Return False
        If bNewOBL Then
            If LoadFromDB(lBillKey) Then
                Call CopyNewOrderBill()
                Return True
            Else
                Return False
            End If
        Else
            Return CopyLoadOrderBill(lBillKey)
        End If
    End Function
    ''' <summary>
    ''' The master must load first, because each child is fetched by an ID field read from it. If
    ''' the master load fails, nothing else is loaded and False is returned. The children's own
    ''' LoadFromDB results are not checked, so a missing child record does not fail the load.
    ''' Runtime errors jump to L0, and the calling LoadFromDB then clears everything.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lOrderBillKey As Integer) As Boolean
        On Error GoTo L0
        Dim blnLoadSuccess As Boolean = False
        If objOrderBill.LoadFromDB(lOrderBillKey) Then
            objCargoName.LoadFromDB(objOrderBill.OrderCargoNameID)
            objCustom.LoadFromDB(objOrderBill.OrderCustomID)
            objCustomer.LoadFromDB(objOrderBill.OrderCustomerID)
            objQuantity.LoadFromDB(objOrderBill.OrderQuantityID)
            objSubQty.LoadFromDB(objOrderBill.OrderSubQtyID)
            objProfit.LoadFromDB(objOrderBill.OrderProfitID)
            objShipper.LoadFromDB(objOrderBill.OrderShipperID)
            objPort.LoadFromDB(objOrderBill.OrderPortID)
            objDanger.LoadFromDB(objOrderBill.OrderDangerID)
            objStock.LoadFromDB(objOrderBill.OrderStockID)
            objDisVslvoyage.LoadFromDB(objOrderBill.OrderDisVslvoyageID)
            objSea.LoadFromDB(objOrderBill.OrderSeaID)
            objAir.LoadFromDB(objOrderBill.OrderAirID)
            objHBill.LoadFromDB(objOrderBill.HBillID)
            objTruck.LoadFromDB(objOrderBill.TruckBillID)
            ' The house bill ends up loaded only for a positive HBillID. Otherwise it is cleared,
            ' so no data from a previously loaded bill remains in it.
            If objOrderBill.HBillID > 0 Then
                objHBill.LoadFromDB(objOrderBill.HBillID)
            Else
                objHBill.ClearData(False)
            End If
            blnLoadSuccess = True
        Else
            Return blnLoadSuccess
        End If
        Return blnLoadSuccess
L0:
        ' Appends rather than replaces, so text already in strErrorMsg is kept.
        strErrorMsg += ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Passes False to every child's ClearData. CopyNewOrderBill passes True instead, and what that
    ''' argument does is decided inside each child class.
    ''' </summary>
    Public Sub ClearData()
        objOrderBill.ClearData(False)
        objCargoName.ClearData(False)
        objCustom.ClearData(False)
        objCustomer.ClearData(False)
        objQuantity.ClearData(False)
        objSubQty.ClearData(False)
        objProfit.ClearData(False)
        objShipper.ClearData(False)
        objAir.ClearData(False)
        objSea.ClearData(False)
        objPort.ClearData(False)
        objDanger.ClearData(False)
        objStock.ClearData(False)
        objDisVslvoyage.ClearData(False)
        objHBill.ClearData(False)
        objTruck.ClearData(False)
    End Sub
    ''' <summary>
    ''' Fills defaults for a new bill. It reads ImExType, so that field must be set before the call,
    ''' and it needs an attached server. When ImExType is 1, the parameter-102 port and its
    ''' looked-up English name go to the delivery port and the MBL note comes from system value
    ''' 6101. Any other value fills the loading port and takes the note from 6100. Stock note,
    ''' house-bill note and notifier are set the same way in both cases.
    ''' </summary>
    Public Sub SetDefaultNew(ByVal lDefType As Integer)
        If objOrderBill.ImExType = 1 Then
            objPort.DeliveryPortNo = G_objService.LG_GetParaStr(102)
            objPort.DeliveryPortName = GetPortNameE(objPort.DeliveryPortNo)
            objOrderBill.MBLNote = G_objService.DB_GetSystemValue(6101)
            objShipper.Notifier = G_objService.DB_GetSystemValue(10019)
        Else
            objPort.LoadingPortNo = G_objService.LG_GetParaStr(102)
            objPort.LoadingPortName = GetPortNameE(objPort.LoadingPortNo)
            objOrderBill.MBLNote = G_objService.DB_GetSystemValue(6100)
            objShipper.Notifier = G_objService.DB_GetSystemValue(10019)
        End If
        objStock.StockNote = G_objService.DB_GetSystemValue(6120)
        objHBill.HBillNote = G_objService.DB_GetSystemValue(6110)

        ' The display name of the master pay mode is derived from its type code, so MstPayModeType
        ' must already hold its final value.
        objOrderBill.MstPayModeName = G_objService.CO_ConvertToString(SysConst.AllConstants.MO_MasterPayModeType, objOrderBill.MstPayModeType)
    End Sub
    ''' <summary>
    ''' Gives every child the same server instance as this object, so all of them work on one
    ''' connection.
    ''' </summary>
    Private Sub SetServiceOther()
        objOrderBill.SetService(G_objService)
        objCargoName.SetService(G_objService)
        objCustom.SetService(G_objService)
        objCustomer.SetService(G_objService)
        objQuantity.SetService(G_objService)
        objSubQty.SetService(G_objService)
        objProfit.SetService(G_objService)
        objShipper.SetService(G_objService)
        objAir.SetService(G_objService)
        objSea.SetService(G_objService)
        objPort.SetService(G_objService)
        objDanger.SetService(G_objService)
        objStock.SetService(G_objService)
        objDisVslvoyage.SetService(G_objService)
        objHBill.SetService(G_objService)
        objTruck.SetService(G_objService)
    End Sub
    ''' <summary>
    ''' Copies each positive foreign-key ID from the master into the matching child's own ID field
    ''' and marks that child Changed. Children whose master ID is zero or negative are left
    ''' untouched. objSubQty receives OrderSubQtyID in its OrderQuantityID field.
    ''' </summary>
    Private Sub AfterSaveNew()
        If objOrderBill.OrderCargoNameID > 0 Then
            objCargoName.OrderCargoNameID = objOrderBill.OrderCargoNameID
            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderCustomID > 0 Then
            objCustom.OrderCustomID = objOrderBill.OrderCustomID
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderCustomerID > 0 Then
            objCustomer.OrderCustomerID = objOrderBill.OrderCustomerID
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderQuantityID > 0 Then
            objQuantity.OrderQuantityID = objOrderBill.OrderQuantityID
            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderSubQtyID > 0 Then
            objSubQty.OrderQuantityID = objOrderBill.OrderSubQtyID
            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderShipperID > 0 Then
            objShipper.OrderShipperID = objOrderBill.OrderShipperID
            objShipper.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderAirID > 0 Then
            objAir.OrderAirID = objOrderBill.OrderAirID
            objAir.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
            ' For an air bill (AirSeaType 1), the air record's MBL weight count takes the
            ' chargeable weight from objQuantity.
            If objOrderBill.AirSeaType = 1 Then
                objAir.MBLWeightCount = objQuantity.FeeWeightCount
            End If
        End If
        If objOrderBill.OrderPortID > 0 Then
            objPort.OrderPortID = objOrderBill.OrderPortID
            objPort.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderStockID > 0 Then
            objStock.OrderStockID = objOrderBill.OrderStockID
            objStock.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderDisVslvoyageID > 0 Then
            objDisVslvoyage.OrderDisVslvoyageID = objOrderBill.OrderDisVslvoyageID
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderSeaID > 0 Then
            objSea.OrderSeaID = objOrderBill.OrderSeaID
            objSea.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
        If objOrderBill.OrderProfitID > 0 Then
            objProfit.OrderProfitID = objOrderBill.OrderProfitID
            objProfit.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        End If
    End Sub
    ''' <summary>
    ''' Marks every object Empty and then calls ClearData(True) on each, in that order. An Empty
    ''' master makes ObjStatus report Empty, so the next SaveToDB takes the new-bill branch.
    ''' </summary>
    Private Sub CopyNewOrderBill()
        objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objOrderBill.ClearData(True)
        objCargoName.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objCargoName.ClearData(True)
        objCustom.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objCustom.ClearData(True)
        objCustomer.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objCustomer.ClearData(True)
        objQuantity.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objQuantity.ClearData(True)
        objSubQty.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objSubQty.ClearData(True)
        objProfit.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objProfit.ClearData(True)
        objShipper.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objShipper.ClearData(True)
        objAir.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objAir.ClearData(True)
        objSea.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objSea.ClearData(True)
        objPort.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objPort.ClearData(True)
        objDanger.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objDanger.ClearData(True)
        objStock.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objStock.ClearData(True)
        objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objDisVslvoyage.ClearData(True)
        objHBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objHBill.ClearData(True)
        objTruck.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
        objTruck.ClearData(True)
    End Sub
    ''' <summary>
    ''' Merges a source bill into the existing bill loaded here, without saving. The caller must
    ''' call SaveToDB afterwards. A bill still in Empty (new) state is refused. The source master is
    ''' read into a separate SvcOrderBill so that the current master keeps its identity; only the
    ''' ten fields listed below are copied into it.
    ''' </summary>
    Private Function CopyLoadOrderBill(ByVal lFromOBLID As Integer) As Boolean
        If objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty Then
            ' Error message for the case where the current bill is still in new state, set before
            ' returning False.
            strErrorMsg = "当前状态不能为新增状态!"
            Return False
        End If
        Dim objOrderBillNew As SvcOrderBill = New SvcOrderBill
        objOrderBillNew.SetService(G_objService)
        If Not objOrderBillNew.LoadFromDB(lFromOBLID) Then
            ' Error message for a source bill that could not be loaded, set before returning
            ' False.
            strErrorMsg = "未找到对应拷贝内容!"
            Return False
        End If
        objOrderBill.AgentNo = objOrderBillNew.AgentNo
        objOrderBill.CarrierNo = objOrderBillNew.CarrierNo
        objOrderBill.DepartmentNo = objOrderBillNew.DepartmentNo
        objOrderBill.DRCode = objOrderBillNew.DRCode
        objOrderBill.LinerNo = objOrderBillNew.LinerNo
        objOrderBill.OpNo = objOrderBillNew.OpNo
        objOrderBill.OrderAgentNo = objOrderBillNew.OrderAgentNo
        objOrderBill.SalesNo = objOrderBillNew.SalesNo
        objOrderBill.SubPayModeType = objOrderBillNew.SubPayModeType
        objOrderBill.TransModeType = objOrderBillNew.TransModeType
        ' Each child follows the same pattern: remember its own ID, copy the source's data in, put
        ' the ID back, and mark it Changed. For example, a cargo-name record with ID 15 copied
        ' from source record 88 ends up holding 88's data under ID 15. Quantity, sub-quantity,
        ' profit, air, sea, stock, house bill and truck are not copied.
        Dim lOldMainKey As Integer = objCargoName.OrderCargoNameID
        objCargoName.CopyFromDB(objOrderBillNew.OrderCargoNameID)
        objCargoName.OrderCargoNameID = lOldMainKey
        objCargoName.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged

        lOldMainKey = objCustom.OrderCustomID
        objCustom.CopyFromDB(objOrderBillNew.OrderCustomID)
        objCustom.OrderCustomID = lOldMainKey
        objCustom.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged

        lOldMainKey = objCustomer.OrderCustomerID
        objCustomer.CopyFromDB(objOrderBillNew.OrderCustomerID)
        objCustomer.OrderCustomerID = lOldMainKey
        objCustomer.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged

        lOldMainKey = objShipper.OrderShipperID
        objShipper.CopyFromDB(objOrderBillNew.OrderShipperID)
        objShipper.OrderShipperID = lOldMainKey
        objShipper.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged

        lOldMainKey = objPort.OrderPortID
        objPort.CopyFromDB(objOrderBillNew.OrderPortID)
        objPort.OrderPortID = lOldMainKey
        objPort.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged

        lOldMainKey = objDanger.OrderDangerID
        objDanger.CopyFromDB(objOrderBillNew.OrderDangerID)
        objDanger.OrderDangerID = lOldMainKey
        objDanger.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged
        lOldMainKey = objDisVslvoyage.OrderDisVslvoyageID
        objDisVslvoyage.CopyFromDB(objOrderBillNew.OrderDisVslvoyageID)
        objDisVslvoyage.OrderDisVslvoyageID = lOldMainKey
        objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.MO_statusChanged

        Return True
    End Function
    ''' <summary>
    ''' Exact lookup of a port number in the port maintenance data. It returns the name the lookup
    ''' writes into strPortName and ignores strOut.
    ''' </summary>
    Private Function GetPortNameE(ByVal strPortNo As String) As String
        Dim strPortName As String = ""
        Dim strOut As String = ""
        G_objService.MT_ExactSearch(SysConst.MaintainTypeConstants.MO_MT_Port, strPortNo, "", strPortName, strOut)
        Return strPortName
    End Function
    ''' <summary>
    ''' Recomputes the chargeable weight only when the stored value is below 0.001, so a positive
    ''' value entered by the user is kept. AirSeaType 1 uses the air formula and every other type
    ''' uses the sea formula. For example, a sea bill with FeeWeightCount 0, WeightCount 500 and
    ''' VolumnCount 3 gets SV_GetSeaFeeWeightCount(500, 3).
    ''' </summary>
    Private Sub CheckFeeWT()
        If objOrderBill.AirSeaType = 1 Then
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
    ''' Inserts the linked records of a new bill (an Empty record inserts a new row, so a copy keeps
    ''' the source's rows untouched) and puts their new IDs on the master before it is written.
    ''' </summary>
    Private Function SaveNewChildren() As Boolean
        If Not objCargoName.SaveToDB() Then strErrorMsg = objCargoName.ErrorMessage : Return False
        If Not objCustom.SaveToDB() Then strErrorMsg = objCustom.ErrorMessage : Return False
        If Not objCustomer.SaveToDB() Then strErrorMsg = objCustomer.ErrorMessage : Return False
        If Not objQuantity.SaveToDB() Then strErrorMsg = objQuantity.ErrorMessage : Return False
        If Not objSubQty.SaveToDB() Then strErrorMsg = objSubQty.ErrorMessage : Return False
        If Not objProfit.SaveToDB() Then strErrorMsg = objProfit.ErrorMessage : Return False
        If Not objShipper.SaveToDB() Then strErrorMsg = objShipper.ErrorMessage : Return False
        If Not objAir.SaveToDB() Then strErrorMsg = objAir.ErrorMessage : Return False
        If Not objSea.SaveToDB() Then strErrorMsg = objSea.ErrorMessage : Return False
        If Not objPort.SaveToDB() Then strErrorMsg = objPort.ErrorMessage : Return False
        If Not objDanger.SaveToDB() Then strErrorMsg = objDanger.ErrorMessage : Return False
        If Not objStock.SaveToDB() Then strErrorMsg = objStock.ErrorMessage : Return False
        If Not objDisVslvoyage.SaveToDB() Then strErrorMsg = objDisVslvoyage.ErrorMessage : Return False
        objOrderBill.OrderCargoNameID = objCargoName.OrderCargoNameID
        objOrderBill.OrderCustomID = objCustom.OrderCustomID
        objOrderBill.OrderCustomerID = objCustomer.OrderCustomerID
        objOrderBill.OrderQuantityID = objQuantity.OrderQuantityID
        objOrderBill.OrderSubQtyID = objSubQty.OrderQuantityID
        objOrderBill.OrderProfitID = objProfit.OrderProfitID
        objOrderBill.OrderShipperID = objShipper.OrderShipperID
        objOrderBill.OrderAirID = objAir.OrderAirID
        objOrderBill.OrderSeaID = objSea.OrderSeaID
        objOrderBill.OrderPortID = objPort.OrderPortID
        objOrderBill.OrderDangerID = objDanger.OrderDangerID
        objOrderBill.OrderStockID = objStock.OrderStockID
        objOrderBill.OrderDisVslvoyageID = objDisVslvoyage.OrderDisVslvoyageID
        Return True
    End Function

    ''' <summary>
    ''' Each stored, not new linked record saves itself; its own status decides whether that
    ''' writes an update (the records do not share one status numbering).
    ''' </summary>
    Private Sub SaveChildren()
        If objCargoName.OrderCargoNameID > 0 AndAlso objCargoName.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objCargoName.SaveToDB()
        If objCustom.OrderCustomID > 0 AndAlso objCustom.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objCustom.SaveToDB()
        If objCustomer.OrderCustomerID > 0 AndAlso objCustomer.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objCustomer.SaveToDB()
        If objQuantity.OrderQuantityID > 0 AndAlso objQuantity.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objQuantity.SaveToDB()
        If objSubQty.OrderQuantityID > 0 AndAlso objSubQty.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objSubQty.SaveToDB()
        If objProfit.OrderProfitID > 0 AndAlso objProfit.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objProfit.SaveToDB()
        If objShipper.OrderShipperID > 0 AndAlso objShipper.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objShipper.SaveToDB()
        If objAir.OrderAirID > 0 AndAlso objAir.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objAir.SaveToDB()
        If objSea.OrderSeaID > 0 AndAlso objSea.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objSea.SaveToDB()
        If objPort.OrderPortID > 0 AndAlso objPort.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objPort.SaveToDB()
        If objDanger.OrderDangerID > 0 AndAlso objDanger.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objDanger.SaveToDB()
        If objStock.OrderStockID > 0 AndAlso objStock.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objStock.SaveToDB()
        If objDisVslvoyage.OrderDisVslvoyageID > 0 AndAlso objDisVslvoyage.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objDisVslvoyage.SaveToDB()
        If objTruck.TruckBillID > 0 AndAlso objTruck.ObjStatus <> SysConst.SysObjStatusConstants.MO_statusNew Then objTruck.SaveToDB()
    End Sub

#Region "-------------- （复制提单信息--开始）------------"
    '复制主提单
    Public Function CopyMBLAll(ByVal lOrderBillID As Integer) As Integer
        ' Returns -1 if the source cannot be loaded. Otherwise the loaded master is made Empty so
        ' the save inserts a new row, takes its making and operator fields from login parameters
        ' 100 and 101, drops its house-bill link, and has its codes, vessel, voyage, and close,
        ' finish and fee-lock flags reset, with their dates set to 1900-01-01.
        If LoadFromDB(lOrderBillID) Then
            objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objOrderBill.MakingDate = Now
            objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            objOrderBill.OpNo = G_objService.LG_GetParaStr(101)
            objOrderBill.HBillID = -1
            objOrderBill.DRCode = ""
            objOrderBill.OrderBillCode = ""
            objOrderBill.VessleName = ""
            objOrderBill.Voyage = ""
            objOrderBill.MBLCloseFlag = 0
            objOrderBill.MBLClosePersonNo = ""
            objOrderBill.MBLCloseDate = CDate("1900-01-01")
            objOrderBill.OverFlag = 0
            objOrderBill.OverPersonNo = ""
            objOrderBill.OverDate = CDate("1900-01-01")
            objOrderBill.StatusOrderBillType = 0
            objOrderBill.SubOrderBillCode = ""
            objOrderBill.ShippingDate = CDate("1900-01-01")
            objOrderBill.ArriveDate = CDate("1900-01-01")
            objOrderBill.LockFeeFlag = 0
            objOrderBill.LockFeePersonNo = ""
            objOrderBill.LockFeeDate = CDate("1900-01-01")

            ' Marked Empty but not cleared, so these records keep the source's contents into the
            ' copy. The shipper, air, port, danger and voyage objects below are handled the same
            ' way.
            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            ' Package and CargoNameC are saved before ClearData(False) and restored afterwards, so
            ' they are the only quantity values that carry over.
            Dim strPackage As String = objQuantity.Package
            Dim strCloneNameC As String = objQuantity.CargoNameC
            objQuantity.ClearData(False)
            objQuantity.Package = strPackage
            objQuantity.CargoNameC = strCloneNameC

            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objSubQty.ClearData(False)

            objProfit.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objProfit.ClearData(False)

            objShipper.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objAir.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objSea.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objSea.ClearData(False)

            objPort.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objDanger.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            ' Stock keeps its other fields, but its code is blanked.
            objStock.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objStock.StockCode = ""
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            ' Helpers for copying house bills and deleting the house bill linked to the new
            ' master. Both get the same server as this object.
            Dim objCBPartBill As SvcCBPartBill = New SvcCBPartBill
            objCBPartBill.SetService(G_objService)

            Dim objHBillTemp As SvcHBill = New SvcHBill
            objHBillTemp.SetService(G_objService)

            ' Once SaveToDB succeeds, objOrderBill.OrderBillID holds the new bill's ID, which the
            ' steps below attach records to.
            If SaveToDB() Then

                ' Removes any house bill linked to the new master before the source's house bills
                ' are copied in.
                If objOrderBill.HBillID > 0 Then objHBillTemp.Delete(objOrderBill.HBillID)

                Dim rlsAll As Recordset
                ' House bills are selected by the source ID lOrderBillID and copied under the new
                ' ID. A source with no house bills skips the loop, and the new ID is still
                ' returned.
                rlsAll = G_objService.DB_ExecSelectSQL("Select HBillID From SvcHBill Where OrderBillID=" & lOrderBillID.ToString, False)
                While Not rlsAll.EOF
                    objCBPartBill.CopyHBLAll(CInt(rlsAll.Fields("HBillID").Value), objOrderBill.OrderBillID)
                    rlsAll.MoveNext()
                End While
                rlsAll.Close()

                Return objOrderBill.OrderBillID
            End If
        End If
        ' Reached when the load or the save failed.
        Return -1
    End Function

    Public Function CopyOBLAllCon(ByVal lOrderBillID As Integer) As Integer
        ' Same flow as CopyMBLAll, but only the house-bill link and status type are reset. Codes,
        ' vessel, voyage, flags and quantities all carry over from the source. After saving, it
        ' also copies the source's house bills and containers.
        If LoadFromDB(lOrderBillID) Then
            objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objOrderBill.MakingDate = Now
            objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            objOrderBill.OpNo = G_objService.LG_GetParaStr(101)
            objOrderBill.HBillID = -1
            objOrderBill.StatusOrderBillType = 0

            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            objProfit.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objProfit.ClearData(False)

            objShipper.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objAir.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objSea.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objSea.ClearData(False)

            objPort.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objDanger.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            objStock.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objStock.StockCode = ""
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            Dim objCBPartBill As SvcCBPartBill = New SvcCBPartBill
            objCBPartBill.SetService(G_objService)

            Dim objHBillTemp As SvcHBill = New SvcHBill
            objHBillTemp.SetService(G_objService)

            Dim objConBillTemp As SvcConBill = New SvcConBill
            objConBillTemp.SetService(G_objService)

            If SaveToDB() Then

                If objOrderBill.HBillID > 0 Then objHBillTemp.Delete(objOrderBill.HBillID)

                Dim rlsOrderBillCode As Recordset
                rlsOrderBillCode = G_objService.DB_ExecSelectSQL("Select OrderBillCode From SvcOrderBill Where OrderBillID=" & lOrderBillID.ToString, False)
                ' The new master's OrderBillCode becomes the source's trimmed code plus "-1", so
                ' source "OB100" gives "OB100-1". Single quotes in the code are doubled before it
                ' goes into the SQL text.
                G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set OrderBillCode='" & G_objService.SB_MyTrim(rlsOrderBillCode.Fields("OrderBillCode").Value).Replace("'", "''") & "-1' Where OrderBillID=" & objOrderBill.OrderBillID.ToString, False)
                rlsOrderBillCode.Close()

                Dim rlsAll As Recordset
                rlsAll = G_objService.DB_ExecSelectSQL("Select HBillID From SvcHBill Where OrderBillID=" & lOrderBillID.ToString, False)
                While Not rlsAll.EOF
                    objCBPartBill.CopyHBLAll(CInt(G_objService.SB_MyVal(rlsAll.Fields("HBillID").Value)), objOrderBill.OrderBillID)
                    rlsAll.MoveNext()
                End While
                rlsAll.Close()

                Dim rlsCon As Recordset
                ' Every container row of the source is copied field by field into one reused
                ' SvcConBill, with OrderBillID replaced by the new master's ID. HBillID and
                ' TruckBillID are copied unchanged from the source row.
                rlsCon = G_objService.DB_ExecSelectSQL("Select * From SvcConBill Where OrderBillID=" & lOrderBillID.ToString, False)
                While Not rlsCon.EOF
                    objConBillTemp.OrderBillID = objOrderBill.OrderBillID
                    objConBillTemp.ContainerTypeNo = G_objService.SB_MyTrim(rlsCon.Fields("ContainerTypeNo").Value)
                    objConBillTemp.ContainerCode = G_objService.SB_MyTrim(rlsCon.Fields("ContainerCode").Value)
                    objConBillTemp.SealCode = G_objService.SB_MyTrim(rlsCon.Fields("SealCode").Value)
                    If Not IsDBNull(rlsCon.Fields("PackingDate").Value) Then objConBillTemp.PackingDate = CDate(rlsCon.Fields("PackingDate").Value)
                    objConBillTemp.TruckCode = G_objService.SB_MyTrim(rlsCon.Fields("TruckCode").Value)
                    objConBillTemp.TotalQty = CInt(G_objService.SB_MyVal(rlsCon.Fields("TotalQty").Value))
                    objConBillTemp.TotalWt = CDec(G_objService.SB_MyVal(rlsCon.Fields("TotalWt").Value))
                    objConBillTemp.TotalVol = CDec(G_objService.SB_MyVal(rlsCon.Fields("TotalVol").Value))
                    objConBillTemp.ConWt = CDec(G_objService.SB_MyVal(rlsCon.Fields("ConWt").Value))
                    objConBillTemp.ConBillNote = G_objService.SB_MyTrim(rlsCon.Fields("ConBillNote").Value)
                    objConBillTemp.HBillID = CInt(G_objService.SB_MyVal(rlsCon.Fields("HBillID").Value))
                    objConBillTemp.VessleCode = G_objService.SB_MyTrim(rlsCon.Fields("VessleCode").Value)
                    objConBillTemp.CustomCode = G_objService.SB_MyTrim(rlsCon.Fields("CustomCode").Value)
                    objConBillTemp.FullEmptyFlag = CInt(G_objService.SB_MyVal(rlsCon.Fields("FullEmptyFlag").Value))
                    objConBillTemp.ConObjNo = G_objService.SB_MyTrim(rlsCon.Fields("ConObjNo").Value)
                    objConBillTemp.EIRCode = G_objService.SB_MyTrim(rlsCon.Fields("EIRCode").Value)
                    objConBillTemp.ConTruckType = CInt(G_objService.SB_MyVal(rlsCon.Fields("ConTruckType").Value))
                    objConBillTemp.TruckBillID = CInt(G_objService.SB_MyVal(rlsCon.Fields("TruckBillID").Value))
                    objConBillTemp.LoadingAddress = G_objService.SB_MyTrim(rlsCon.Fields("LoadingAddress").Value)
                    objConBillTemp.ConLinkMan = G_objService.SB_MyTrim(rlsCon.Fields("ConLinkMan").Value)
                    objConBillTemp.ConTel = G_objService.SB_MyTrim(rlsCon.Fields("ConTel").Value)
                    objConBillTemp.ConFax = G_objService.SB_MyTrim(rlsCon.Fields("ConFax").Value)
                    objConBillTemp.SaveToDB()
                    ' Resets the reused container object after each save so that no values leak
                    ' into the next row.
                    objConBillTemp.ClearData(False)
                    rlsCon.MoveNext()
                End While
                rlsCon.Close()

                Return objOrderBill.OrderBillID
            End If
        End If
        Return -1
    End Function

    Public Function CopyTMSOBLAll(ByVal lOrderBillID As Integer) As Integer
        ' Shorter copy variant. It also drops the truck-bill link, saves, and copies no house
        ' bills or containers. It returns the new ID, or -1 if the load or the save fails.
        If LoadFromDB(lOrderBillID) Then
            objOrderBill.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objOrderBill.MakingDate = Now
            objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            objOrderBill.OpNo = G_objService.LG_GetParaStr(101)
            objOrderBill.HBillID = -1
            objOrderBill.TruckBillID = -1
            objOrderBill.StatusOrderBillType = 0

            objCargoName.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objCustom.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objCustomer.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            objQuantity.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objSubQty.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            objProfit.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objProfit.ClearData(False)

            objShipper.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objAir.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objSea.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objSea.ClearData(False)

            objPort.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objDanger.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            objStock.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty
            objStock.StockCode = ""
            objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.MO_statusEmpty

            If SaveToDB() Then
                Return objOrderBill.OrderBillID
            End If
        End If
        Return -1
    End Function

#End Region

End Class
