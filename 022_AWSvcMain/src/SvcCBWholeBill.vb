' Treats an order bill and its fifteen linked part records as one unit that loads, saves, copies
' and tracks edit status together. SetService hands one connected server object to every part.
' LoadFromDB reads the order bill first and uses the part IDs it holds to load each part. SaveToDB
' either inserts a New order bill and then writes each part against the IDs the saved bill holds,
' or updates a loaded bill, its house bill and every part. The copy methods reload an existing
' bill, reset it to New and save it as a new bill, and two of them also duplicate its house bills
' and container rows.
Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst
Imports CalvoBex.SysConst.SysObjStatusConstants

''' <summary>
''' Each part object is created with the instance and kept for its lifetime, so loading, clearing
''' and copying overwrite the same objects rather than replacing them.
''' </summary>
Public Class SvcCBWholeBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Holds error text for callers through ErrorMessage. LoadFromDB and LoadDataFromDB append to
    ''' it rather than replace it, so earlier text stays until a caller resets the property.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' The part records of one order bill. objQuantity and objSubQty share a type and are told
    ''' apart only by the third SaveToDB argument, 0 for the main quantity and 1 for the sub
    ''' quantity.
    ''' </summary>
    Private objOrderBill As New SvcOrderBill
    Private objCargoName As New SvcOrderCargoName
    Private objCustom As New SvcOrderCustom
    Private objCustomer As New SvcOrderCustomer
    Private objQuantity As New SvcOrderQuantity
    Private objSubQty As New SvcOrderQuantity
    Private objProfit As New SvcOrderProfit
    Private objShipper As New SvcOrderShipper
    Private objAir As New SvcOrderAir
    Private objSea As New SvcOrderSea
    Private objPort As New SvcOrderPort
    Private objDanger As New SvcOrderDanger
    Private objStock As New SvcOrderStock
    Private objDisVslvoyage As New SvcDisVslvoyage
    Private objHBill As New SvcHBill
    Private objTruck As New SvcTruckBill

    ''' <summary>
    ''' The Obj_ properties hand out the live part objects, so a caller that sets fields on them
    ''' changes what SaveToDB later writes; the references themselves cannot be swapped.
    ''' </summary>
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

    Public ReadOnly Property Obj_Sea() As SvcOrderSea
        Get
            Obj_Sea = objSea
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

    Public ReadOnly Property Obj_HBill() As SvcHBill
        Get
            Obj_HBill = objHBill
        End Get
    End Property

    Public ReadOnly Property Obj_Truck() As SvcTruckBill
        Get
            Obj_Truck = objTruck
        End Get
    End Property

    ''' <summary>
    ''' Summarises the status of the whole bill from its parts. A New order bill makes the whole
    ''' bill New whatever the parts hold. Otherwise any one part in ReEdit, including the order
    ''' bill, makes the result ReEdit, and only when none is in ReEdit does it report Loading, even
    ''' if the order bill holds some other status.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ' Starts at False on every Get; it is set to True and never back, so one ReEdit part
            ' among the sixteen is enough.
            Dim bReEdit As Boolean
            If objOrderBill.ObjStatus = SysObjStatusConstants.SysObjStatus_New Then
                ObjStatus = objOrderBill.ObjStatus
            Else
                bReEdit = False
                If objOrderBill.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objCargoName.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objCustom.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objCustomer.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objQuantity.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objSubQty.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objProfit.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objShipper.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objAir.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objSea.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objPort.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objDanger.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objStock.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objDisVslvoyage.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objHBill.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If objTruck.ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit Then bReEdit = True
                If bReEdit Then
                    ObjStatus = SysObjStatusConstants.SysObjStatus_ReEdit
                Else
                    ObjStatus = SysObjStatusConstants.SysObjStatus_Loading
                End If
            End If
        End Get
        Set(ByVal lStatus As SysObjStatusConstants)
            If objOrderBill.ObjStatus <> lStatus Then
                objOrderBill.ObjStatus = lStatus
                objCargoName.ObjStatus = lStatus
                objCustom.ObjStatus = lStatus
                objCustomer.ObjStatus = lStatus
                objQuantity.ObjStatus = lStatus
                objSubQty.ObjStatus = lStatus
                objProfit.ObjStatus = lStatus
                objShipper.ObjStatus = lStatus
                objAir.ObjStatus = lStatus
                objSea.ObjStatus = lStatus
                objPort.ObjStatus = lStatus
                objDanger.ObjStatus = lStatus
                objStock.ObjStatus = lStatus
                objDisVslvoyage.ObjStatus = lStatus
                objHBill.ObjStatus = lStatus
                objTruck.ObjStatus = lStatus
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain access to strErrorMsg; setting it is how a caller clears text that the load methods
    ''' append to.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every part cleared, but no server object is assigned yet, so SetService has to
    ''' succeed before any load, save or copy call.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ClearData()
    End Sub


    ''' <summary>
    ''' Returns False and changes nothing when the given server is not connected. On success it
    ''' stores the server in G_objService and passes the same object to all sixteen parts, so the
    ''' whole bill and its parts share one connection.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetServiceOther()
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the order bill record loads. A negative key returns False at once,
    ''' with no message and with the current data left in place, while zero is passed on to the
    ''' load.
    ''' </summary>
    Public Function LoadFromDB(ByVal lOrderBillKey As Integer) As Boolean
        Dim bSuccess As Boolean
        ' Any runtime error inside the load, as well as an explicit failure, lands at LoadError,
        ' which clears all parts so no half-loaded bill remains.
        On Error GoTo LoadError
        If lOrderBillKey < 0 Then Exit Function
        bSuccess = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lOrderBillKey) Then
                bSuccess = True
            Else
                GoTo LoadError
            End If
        Else
            ' Without a connection, nothing is read and the parts are cleared through LoadError.
            strErrorMsg = "没有数据库联结!"
            GoTo LoadError
        End If
        LoadFromDB = bSuccess
        Exit Function
LoadError:
        ClearData()
        ' Appends the text of the current runtime error to any message already set.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Picks its path by the order bill's status. For a New bill, it inserts the order bill and
    ''' then saves each part through AfterSaveNew. For any other status, it updates the house bill
    ''' or syncs bill codes, then updates the order bill and every part. Both paths run
    ''' ExecProcedure with code 50 and a second argument of 0 after an insert or 1 after an update.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim bSuccess As Boolean
        ' Runs before either path so that a missing chargeable weight is filled in before the
        ' quantity part is written and before AfterSaveNew copies it to the air part.
        CheckFeeWT()
        If objOrderBill.ObjStatus = SysObjStatusConstants.SysObjStatus_New Then
            ' On this path, the result depends only on this insert; the part saves made in
            ' AfterSaveNew do not change the value returned.
            If objOrderBill.SaveToDB(True) Then
                ' Copies the sales number to the house bill only when a house bill is linked, the
                ' order bill has one and the house bill's own is empty, so an existing house bill
                ' value is never overwritten.
                If objOrderBill.HBillID > 0 And objOrderBill.SalesNo.Length > 0 And objHBill.BLSalesNo.Length = 0 Then
                    objHBill.BLSalesNo = objOrderBill.SalesNo
                End If
                AfterSaveNew()
                ' Resets the profit exchange data from the shipping date only when the system
                ' value read here converts to a positive number. Val turns an empty or non-numeric
                ' value into 0, which skips the step.
                If Val(G_objService.DB_GetSystemValue(10205)) > 0.0# Then
                    objProfit.SetDefExchByETD(objProfit.OrderProfitID, objOrderBill.ShippingDate)
                End If
                ExecProcedure(G_objService, 50, 0, objOrderBill.OrderBillID, -1, "", "")
                bSuccess = True
            Else
                strErrorMsg = objOrderBill.ErrorMessage()
            End If
        Else
            ' Starts at True so that the chained And below reports False once any single save
            ' fails.
            bSuccess = True
            If objOrderBill.HBillID > 0 Then
                If objOrderBill.SalesNo.Length > 0 And objHBill.BLSalesNo.Length = 0 Then
                    objHBill.BLSalesNo = objOrderBill.SalesNo
                End If
                bSuccess = objHBill.SaveToDB(True) And bSuccess
            Else
                ' With no house bill linked, it fills whichever of MBLCode and DRCode is empty
                ' from the other. For example, with MBLCode empty and DRCode "A1", both become
                ' "A1", and with both empty, both stay empty.
                If objHBill.MBLCode = "" Then objHBill.MBLCode = objOrderBill.DRCode
                If objOrderBill.DRCode = "" Then objOrderBill.DRCode = objHBill.MBLCode
            End If
            ' Once the order bill is not New, every part is still saved when one fails, and any
            ' failed save makes this path return False.
            bSuccess = objOrderBill.SaveToDB(True) And bSuccess
            bSuccess = objCargoName.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            bSuccess = objCustom.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            bSuccess = objCustomer.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            bSuccess = objQuantity.SaveToDB(0, objOrderBill.OrderBillID, 0) And bSuccess
            bSuccess = objSubQty.SaveToDB(0, objOrderBill.OrderBillID, 1) And bSuccess
            bSuccess = objProfit.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            bSuccess = objShipper.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            bSuccess = objAir.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            bSuccess = objSea.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            ' The truck part is written only when the order bill links a truck bill with a
            ' positive ID.
            If objOrderBill.TruckBillID > 0 Then
                bSuccess = objTruck.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            End If
            ' Runs before the vessel-voyage and port parts are saved, so that whatever it adjusts
            ' in either object is what gets written.
            CheckPort(objPort, objDisVslvoyage)
            bSuccess = objDisVslvoyage.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            bSuccess = objPort.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            bSuccess = objDanger.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            bSuccess = objStock.SaveToDB(0, objOrderBill.OrderBillID) And bSuccess
            ExecProcedure(G_objService, 50, 1, objOrderBill.OrderBillID, -1, "", "")
        End If
        SaveToDB = bSuccess
    End Function

    ''' <summary>
    ''' Copies into the current bill from the stored bill lBillKey. If no positive key is given, it
    ''' uses the loaded bill's own ID; for example, with the default -1 and bill 57 loaded, it
    ''' copies from 57. If that is not positive either, it returns False.
    ''' </summary>
    Public Function CopyFromDB(ByVal bNewOBL As Boolean, Optional ByVal lBillKey As Integer = -1) As Boolean
        Dim bSuccess As Boolean
        If lBillKey <= 0 Then lBillKey = objOrderBill.OrderBillID
        If lBillKey <= 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' When bNewOBL is True, it reloads the source bill and turns every part into a New record
        ' ready to be inserted. Otherwise it keeps the current records and pulls selected content
        ' over them through CopyLoadOrderBill.
        If bNewOBL Then
            If LoadFromDB(lBillKey) Then
                CopyNewOrderBill()
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        Else
            bSuccess = CopyLoadOrderBill(lBillKey)
            CopyFromDB = bSuccess
        End If
    End Function

    ''' <summary>
    ''' Success rests only on the order bill loading. The part loads that follow ignore their own
    ''' return values, so a part whose ID finds nothing does not fail the whole load.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lOrderBillKey As Integer) As Boolean
        Dim bSuccess As Boolean
        On Error GoTo LoadError
        bSuccess = False
        ' The order bill has to load first, because every ID passed to the part loads is read from
        ' it.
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
            ' A house bill ID of zero or less clears the house bill part, so no earlier house bill
            ' data stays attached to this order bill.
            If objOrderBill.HBillID > 0 Then
                objHBill.LoadFromDB(objOrderBill.HBillID)
            Else
                objHBill.ClearData(False)
            End If

            bSuccess = True
        Else
            LoadDataFromDB = bSuccess : Exit Function
        End If
        LoadDataFromDB = bSuccess
        Exit Function

LoadError:
        ' Records the error text and returns False. The caller LoadFromDB then clears all parts.
        strErrorMsg = strErrorMsg & ErrorToString() : LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Calls ClearData(False) on all sixteen objects; the copy path in CopyNewOrderBill uses
    ''' ClearData(True) instead.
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
    ''' Fills defaults for a new bill according to the order bill's ImExType. At 1, the login port
    ''' becomes the delivery port and the default shipper becomes the consignee. Any other value
    ''' uses the login port as the loading port and puts the default shipper in the shipper field.
    ''' Both branches pick different MBL notes from system values. The lDefType argument is not
    ''' read.
    ''' </summary>
    Public Sub SetDefaultNew(ByVal lDefType As Integer)
        If objOrderBill.ImExType = 1 Then
            objPort.DeliveryPortNo = G_objService.LG_GetParaStr(102)
            ' The port name comes from GetPortNameE, so an unknown port number leaves the name as
            ' whatever the lookup returns.
            objPort.DeliveryPortName = GetPortNameE(objPort.DeliveryPortNo)
            objOrderBill.MBLNote = G_objService.DB_GetSystemValue(6101)
            objShipper.Consignee = GetDefShipper(G_objService)
            objShipper.Notifier = G_objService.DB_GetSystemValue(10019)
        Else
            objPort.LoadingPortNo = G_objService.LG_GetParaStr(102)
            objPort.LoadingPortName = GetPortNameE(objPort.LoadingPortNo)
            objOrderBill.MBLNote = G_objService.DB_GetSystemValue(6100)
            objShipper.Shipper = GetDefShipper(G_objService)
            objShipper.Notifier = G_objService.DB_GetSystemValue(10019)
        End If
        objStock.StockNote = G_objService.DB_GetSystemValue(6120)
        objHBill.HBillNote = G_objService.DB_GetSystemValue(6110)
        ' Turns the master pay mode type, already set on the order bill, into its display name
        ' through the pay mode constant table.
        objOrderBill.MstPayModeName = G_objService.CO_ConvertToString(AllConstants.CO_PayModeType, objOrderBill.MstPayModeType)
    End Sub

    ''' <summary>
    ''' Called only from SetService, after G_objService is set, so each part gets the same connected
    ''' server.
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
    ''' After a new order bill is inserted, it writes each part whose ID on the saved order bill is
    ''' positive. It sets that ID on the in-memory part and marks it ReEdit, so the part's SaveToDB
    ''' updates that row with the data held in memory. The individual results are stored in bSuccess
    ''' but are never returned.
    ''' </summary>
    Private Sub AfterSaveNew()
        Dim bSuccess As Boolean
        If objOrderBill.OrderCargoNameID > 0 Then
            objCargoName.OrderCargoNameID = objOrderBill.OrderCargoNameID
            objCargoName.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objCargoName.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderCustomID > 0 Then
            objCustom.OrderCustomID = objOrderBill.OrderCustomID
            objCustom.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objCustom.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderCustomerID > 0 Then
            objCustomer.OrderCustomerID = objOrderBill.OrderCustomerID
            objCustomer.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objCustomer.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderQuantityID > 0 Then
            objQuantity.OrderQuantityID = objOrderBill.OrderQuantityID
            objQuantity.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objQuantity.SaveToDB(0, objOrderBill.OrderBillID, 0)
        End If
        If objOrderBill.OrderSubQtyID > 0 Then
            objSubQty.OrderQuantityID = objOrderBill.OrderSubQtyID
            objSubQty.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objSubQty.SaveToDB(0, objOrderBill.OrderBillID, 1)
        End If
        If objOrderBill.OrderShipperID > 0 Then
            objShipper.OrderShipperID = objOrderBill.OrderShipperID
            objShipper.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objShipper.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderAirID > 0 Then
            objAir.OrderAirID = objOrderBill.OrderAirID
            objAir.ObjStatus = sysObjStatus_ReEdit
            ' For an air bill (AirSeaType 1), the air part takes its MBL weight from the
            ' quantity's chargeable weight, which CheckFeeWT has already filled if it was below
            ' 0.001.
            If objOrderBill.AirSeaType = 1 Then
                objAir.MBLWeightCount = CDbl(objQuantity.FeeWeightCount)
            End If
            bSuccess = objAir.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderPortID > 0 Then
            objPort.OrderPortID = objOrderBill.OrderPortID
            objPort.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objPort.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderDangerID > 0 Then
            objDanger.OrderDangerID = objOrderBill.OrderDangerID
            objDanger.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objDanger.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderStockID > 0 Then
            objStock.OrderStockID = objOrderBill.OrderStockID
            objStock.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objStock.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderDisVslvoyageID > 0 Then
            objDisVslvoyage.OrderDisVslvoyageID = objOrderBill.OrderDisVslvoyageID
            objDisVslvoyage.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objDisVslvoyage.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderSeaID > 0 Then
            objSea.OrderSeaID = objOrderBill.OrderSeaID
            objSea.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objSea.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderProfitID > 0 Then
            objProfit.OrderProfitID = objOrderBill.OrderProfitID
            objProfit.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objProfit.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        ' Reads the stored truck bill first, so that its bill code, container prefix, container
        ' code and seal code carry over into objTruck. The in-memory values would otherwise
        ' overwrite them when the row is updated with the order and house bill IDs.
        If objOrderBill.TruckBillID > 0 Then
            Dim objTB As New SvcTruckBill
            objTB.SetService(G_objService)
            If objTB.LoadFromDB(objOrderBill.TruckBillID) Then
                objTruck.TruckBillCode = objTB.TruckBillCode
                objTruck.TkContainerChar = objTB.TkContainerChar
                objTruck.TkContainerCode = objTB.TkContainerCode
                objTruck.TkSealCode = objTB.TkSealCode
            End If
            objTruck.TruckBillID = objOrderBill.TruckBillID
            objTruck.OrderBillID = objOrderBill.OrderBillID
            objTruck.HBillID = objOrderBill.HBillID
            objTruck.ObjStatus = sysObjStatus_ReEdit
            bSuccess = objTruck.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        ' Loads the stored house bill into a separate object and copies its ID links into
        ' objHBill, so the update keeps the stored links and does not use whatever IDs the
        ' in-memory house bill held.
        Dim objHB As New SvcHBill
        objHB.SetService(G_objService)
        If objOrderBill.HBillID > 0 Then
            bSuccess = objHB.SetService(G_objService)
            If objHB.LoadFromDB(objOrderBill.HBillID) Then
                objHBill.ObjStatus = sysObjStatus_ReEdit
                objHBill.HBillID = objOrderBill.HBillID
                objHBill.OrderBillID = objHB.OrderBillID
                objHBill.OrderCargoNameID = objHB.OrderCargoNameID
                objHBill.OrderCustomID = objHB.OrderCustomID
                objHBill.OrderProfitID = objHB.OrderProfitID
                objHBill.OrderCustomerID = objHB.OrderCustomerID
                objHBill.OrderQuantityID = objHB.OrderQuantityID
                objHBill.OrderSubQtyID = objHB.OrderSubQtyID
                objHBill.OrderAirID = objHB.OrderAirID
                objHBill.OrderShipperID = objHB.OrderShipperID
                objHBill.OrderPortID = objHB.OrderPortID
                objHBill.TruckBillID = objHB.TruckBillID
                objHBill.OrderDangerID = objHB.OrderDangerID
                objHBill.OrderStockID = objHB.OrderStockID
                objHBill.OrderDisVslvoyageID = objHB.OrderDisVslvoyageID
                objHBill.OrderVslvoyageID = objHB.OrderVslvoyageID
                objHBill.OrderHBLOpID = objHB.OrderHBLOpID
                objHBill.TruckBillID = objHB.TruckBillID

                ' 2010.03.10 HAWB及海关相关信息不能清空
                If objHBill.BLCode = "" Then objHBill.BLCode = objHB.BLCode
                If objHBill.HDepNo.Length = 0 Then objHBill.HDepNo = objHB.HDepNo
                If objHBill.MasterCode = "" Then objHBill.MasterCode = objHB.MasterCode
                If objHBill.HBarCode.Length = 0 Then objHBill.HBarCode = objHB.HBarCode
                ' Runs only when the stored house bill loaded; otherwise objHBill is not saved on
                ' this path.
                bSuccess = objHBill.SaveToDB(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks every one of the sixteen objects New before calling ClearData(True) on it, so the next
    ''' SaveToDB takes the insert path.
    ''' </summary>
    Private Sub CopyNewOrderBill()
        objOrderBill.ObjStatus = sysObjStatus_New
        objOrderBill.ClearData(True)
        objCargoName.ObjStatus = sysObjStatus_New
        objCargoName.ClearData(True)
        objCustom.ObjStatus = sysObjStatus_New
        objCustom.ClearData(True)
        objCustomer.ObjStatus = sysObjStatus_New
        objCustomer.ClearData(True)
        objQuantity.ObjStatus = sysObjStatus_New
        objQuantity.ClearData(True)
        objSubQty.ObjStatus = sysObjStatus_New
        objSubQty.ClearData(True)
        objProfit.ObjStatus = sysObjStatus_New
        objProfit.ClearData(True)
        objShipper.ObjStatus = sysObjStatus_New
        objShipper.ClearData(True)
        objAir.ObjStatus = sysObjStatus_New
        objAir.ClearData(True)
        objSea.ObjStatus = sysObjStatus_New
        objSea.ClearData(True)
        objPort.ObjStatus = sysObjStatus_New
        objPort.ClearData(True)
        objDanger.ObjStatus = sysObjStatus_New
        objDanger.ClearData(True)
        objStock.ObjStatus = sysObjStatus_New
        objStock.ClearData(True)
        objDisVslvoyage.ObjStatus = sysObjStatus_New
        objDisVslvoyage.ClearData(True)
        objHBill.ObjStatus = sysObjStatus_New
        objHBill.ClearData(True)
        objTruck.ObjStatus = sysObjStatus_New
        objTruck.ClearData(True)
    End Sub

    ''' <summary>
    ''' Copies carrier, agent, department, DR code, liner, operator, sales and mode fields from
    ''' another stored order bill, along with the content of seven parts, into the loaded bill. It
    ''' refuses a New bill and returns False with a message. Nothing is saved here; the caller must
    ''' call SaveToDB.
    ''' </summary>
    Private Function CopyLoadOrderBill(ByVal lFromOBLID As Integer) As Boolean
        Dim lTemp As Integer
        Dim objOB As New SvcOrderBill
        If objOrderBill.ObjStatus = SysObjStatusConstants.SysObjStatus_New Then strErrorMsg = "当前状态不能为新增状态!" : Exit Function
        objOB.SetService(G_objService)
        If objOB.LoadFromDB(lFromOBLID) = False Then strErrorMsg = "未找到对应拷贝内容!" : Exit Function

        objOrderBill.AgentNo = objOB.AgentNo
        objOrderBill.CarrierNo = objOB.CarrierNo
        objOrderBill.DepartmentNo = objOB.DepartmentNo
        objOrderBill.DRCode = objOB.DRCode
        objOrderBill.LinerNo = objOB.LinerNo
        objOrderBill.OPNo = objOB.OPNo
        objOrderBill.OrderAgentNo = objOB.OrderAgentNo
        objOrderBill.SalesNo = objOB.SalesNo
        objOrderBill.SubPayModeType = objOB.SubPayModeType
        objOrderBill.TransModeType = objOB.TransModeType

        ' For each part, it keeps the current record ID, copies content from the source part and
        ' then restores the ID and sets ReEdit, so the next save updates the current rows instead
        ' of touching the source rows. Quantity, sub quantity, profit, air, sea, stock, house bill
        ' and truck are not copied.
        lTemp = objCargoName.OrderCargoNameID
        objCargoName.CopyFromDB(objOB.OrderCargoNameID)
        objCargoName.OrderCargoNameID = lTemp
        objCargoName.ObjStatus = sysObjStatus_ReEdit
        lTemp = objCustom.OrderCustomID
        objCustom.CopyFromDB(objOB.OrderCustomID)
        objCustom.OrderCustomID = lTemp
        objCustom.ObjStatus = sysObjStatus_ReEdit
        lTemp = objCustomer.OrderCustomerID
        objCustomer.CopyFromDB(objOB.OrderCustomerID)
        objCustomer.OrderCustomerID = lTemp
        objCustomer.ObjStatus = sysObjStatus_ReEdit
        lTemp = objShipper.OrderShipperID
        objShipper.CopyFromDB(objOB.OrderShipperID)
        objShipper.OrderShipperID = lTemp
        objShipper.ObjStatus = sysObjStatus_ReEdit
        lTemp = objPort.OrderPortID
        objPort.CopyFromDB(objOB.OrderPortID)
        objPort.OrderPortID = lTemp
        objPort.ObjStatus = sysObjStatus_ReEdit
        lTemp = objDanger.OrderDangerID
        objDanger.CopyFromDB(objOB.OrderDangerID)
        objDanger.OrderDangerID = lTemp
        objDanger.ObjStatus = sysObjStatus_ReEdit
        lTemp = objDisVslvoyage.OrderDisVslvoyageID
        objDisVslvoyage.CopyFromDB(objOB.OrderDisVslvoyageID)
        objDisVslvoyage.OrderDisVslvoyageID = lTemp
        objDisVslvoyage.ObjStatus = sysObjStatus_ReEdit
        CopyLoadOrderBill = True
    End Function

    ''' <summary>
    ''' The local strErrorMsg hides the class field, so a failed port lookup leaves ErrorMessage
    ''' untouched and yields whatever name the lookup left, starting from an empty string.
    ''' </summary>
    Private Function GetPortNameE(ByVal strPortNo As String) As String
        Dim strPortName, strErrorMsg As String
        strPortName = "" : strErrorMsg = ""

        G_objService.MT_ExactSearch(MaintainTypeConstants.MT_PORT, strPortNo, "", strPortName, strErrorMsg)
        GetPortNameE = strPortName
    End Function

    ''' <summary>
    ''' Fills the quantity's chargeable weight only when it is below 0.001, so 0 or a negative value
    ''' is recalculated while 12.5 stays as entered. It uses the air calculation when AirSeaType is
    ''' 1 and the sea calculation for any other value, both from weight and volume.
    ''' </summary>
    Private Sub CheckFeeWT()
        If objOrderBill.AirSeaType = 1 Then
            If CDbl(objQuantity.FeeWeightCount) < 0.001 Then
                objQuantity.FeeWeightCount = G_objService.SV_GetAirFeeWeightCount(CDbl(objQuantity.WeightCount), CDbl(objQuantity.VolumnCount))
            End If
        Else
            If CDbl(objQuantity.FeeWeightCount) < 0.001 Then
                objQuantity.FeeWeightCount = G_objService.SV_GetSeaFeeWeightCount(CDbl(objQuantity.WeightCount), CDbl(objQuantity.VolumnCount))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a new bill from stored bill lOrderBillID and duplicates its house bills onto it,
    ''' returning the new order bill ID, or -1 if the load or save fails.
    ''' </summary>
    Public Function CopyMBLAll(ByVal lOrderBillID As Integer) As Integer
        Dim objPBL As SvcCBPartBill
        Dim objSvcHB As SvcHBill, rsHBL As ADODB.Recordset
        Dim strCargoNameC As String, strPackage As String
        If LoadFromDB(lOrderBillID) = False Then CopyMBLAll = -1 : Exit Function

        ' Setting the order bill to New makes SaveToDB insert a fresh row. The codes, vessel,
        ' voyage and close, finish and fee-lock flags are reset, and their dates are set to
        ' 1900-01-01, so nothing of the source's progress carries over.
        objOrderBill.ObjStatus = SysObjStatus_New
        objOrderBill.MakingDate = Now()
        objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
        objOrderBill.OPNo = G_objService.LG_GetParaStr(101)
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

        objCargoName.ObjStatus = SysObjStatus_New
        objCustom.ObjStatus = SysObjStatus_New
        objCustomer.ObjStatus = SysObjStatus_New
        objQuantity.ObjStatus = SysObjStatus_New
        ' Only the package and Chinese cargo name survive on the quantity part; every other
        ' quantity field is cleared before the save.
        strPackage = objQuantity.Package : strCargoNameC = objQuantity.CargoNameC
        objQuantity.ClearData(False)
        objQuantity.Package = strPackage : objQuantity.CargoNameC = strCargoNameC
        objSubQty.ObjStatus = SysObjStatus_New
        objSubQty.ClearData(False)
        objProfit.ObjStatus = SysObjStatus_New
        objProfit.ClearData(False)
        objShipper.ObjStatus = SysObjStatus_New
        objAir.ObjStatus = SysObjStatus_New
        objSea.ObjStatus = SysObjStatus_New
        objSea.ClearData(False)
        objPort.ObjStatus = SysObjStatus_New
        objDanger.ObjStatus = SysObjStatus_New
        objStock.ObjStatus = SysObjStatus_New
        objStock.StockCode = ""
        objDisVslvoyage.ObjStatus = SysObjStatus_New

        objPBL = New SvcCBPartBill
        objPBL.SetService(G_objService)
        objSvcHB = New SvcHBill
        objSvcHB.SetService(G_objService)
        If SaveToDB() Then
            ' A positive HBillID after the save means a house bill was created with the new bill.
            ' It is deleted because the source bill's house bills are copied over it below.
            If objOrderBill.HBillID > 0 Then objSvcHB.Delete(objOrderBill.HBillID)
            ' The house bills are read by the source ID, so each copied house bill comes from the
            ' original bill and is attached to the new order bill ID.
            rsHBL = G_objService.DB_ExecSelectSQL("Select HBillID From SvcHBill Where OrderBillID=" & lOrderBillID.ToString, False)
            Do Until rsHBL.EOF
                objPBL.CopyHBLAll(CInt(rsHBL.Fields("HBillID").Value), objOrderBill.OrderBillID)
                rsHBL.MoveNext()
            Loop
            CopyMBLAll = objOrderBill.OrderBillID
        Else
            CopyMBLAll = -1
        End If
    End Function

    ''' <summary>
    ''' Works like CopyMBLAll, but it keeps the source's codes, dates and quantities, turns off
    ''' SysInitTruckBill and also copies the source's container rows. It returns the new order bill
    ''' ID, or -1 if the load or save fails.
    ''' </summary>
    Public Function CopyOBLAllCon(ByVal lOrderBillID As Integer) As Integer
        Dim objPBL As SvcCBPartBill
        Dim objSvcHB As SvcHBill, rsHBL As ADODB.Recordset
        Dim rsCon As ADODB.Recordset
        Dim objSvcCon As SvcConBill
        If LoadFromDB(lOrderBillID) = False Then CopyOBLAllCon = -1 : Exit Function
        objOrderBill.ObjStatus = SysObjStatus_New
        objOrderBill.MakingDate = Now()
        objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
        objOrderBill.OPNo = G_objService.LG_GetParaStr(101)
        objOrderBill.HBillID = -1
        objOrderBill.SysInitTruckBill = False
        objOrderBill.StatusOrderBillType = 0

        objCargoName.ObjStatus = SysObjStatus_New
        objCustom.ObjStatus = SysObjStatus_New
        objCustomer.ObjStatus = SysObjStatus_New
        objQuantity.ObjStatus = SysObjStatus_New
        objSubQty.ObjStatus = SysObjStatus_New
        objProfit.ObjStatus = SysObjStatus_New
        objProfit.ClearData(False)
        objShipper.ObjStatus = SysObjStatus_New
        objAir.ObjStatus = SysObjStatus_New
        objSea.ObjStatus = SysObjStatus_New
        objSea.ClearData(False)
        objPort.ObjStatus = SysObjStatus_New
        objDanger.ObjStatus = SysObjStatus_New
        objStock.ObjStatus = SysObjStatus_New
        objStock.StockCode = ""
        objDisVslvoyage.ObjStatus = SysObjStatus_New

        objPBL = New SvcCBPartBill
        objPBL.SetService(G_objService)
        objSvcHB = New SvcHBill
        objSvcHB.SetService(G_objService)
        objSvcCon = New SvcConBill
        objSvcCon.SetService(G_objService)
        If SaveToDB() Then
            If objOrderBill.HBillID > 0 Then objSvcHB.Delete(objOrderBill.HBillID)
            ' Gives the new bill the source's order bill code with "-1" appended, doubling any
            ' single quote so the SQL stays valid. For example, source code "SE001" becomes
            ' "SE001-1".
            rsHBL = G_objService.DB_ExecSelectSQL("Select OrderBillCode From SvcOrderBill Where OrderBillID=" & lOrderBillID.ToString, False)
            G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set OrderBillCode='" & Replace(G_objService.SB_MyTrim(rsHBL.Fields("OrderBillCode").Value), "'", "''") & "-1' Where OrderBillID=" & objOrderBill.OrderBillID.ToString, False)
            rsHBL.Close()
            rsHBL = G_objService.DB_ExecSelectSQL("Select HBillID From SvcHBill Where OrderBillID=" & lOrderBillID.ToString, False)
            Do Until rsHBL.EOF
                objPBL.CopyHBLAll(CInt(G_objService.SB_MyVal(rsHBL.Fields("HBillID").Value)), objOrderBill.OrderBillID)
                rsHBL.MoveNext()
            Loop
            rsHBL.Close()

            ' Copies every container row of the source into a new record on the new order bill.
            ' The row's HBillID and TruckBillID values are copied as they stand.
            rsCon = G_objService.DB_ExecSelectSQL("Select * From SvcConBill Where OrderBillID=" & lOrderBillID.ToString, False)
            Do Until rsCon.EOF
                objSvcCon.OrderBillID = objOrderBill.OrderBillID
                objSvcCon.ContainerTypeNo = G_objService.SB_MyTrim(rsCon.Fields("ContainerTypeNo").Value)
                objSvcCon.ContainerCode = G_objService.SB_MyTrim(rsCon.Fields("ContainerCode").Value)
                objSvcCon.SealCode = G_objService.SB_MyTrim(rsCon.Fields("SealCode").Value)
                objSvcCon.PackingDate = CDate(rsCon.Fields("PackingDate").Value)
                objSvcCon.TruckCode = G_objService.SB_MyTrim(rsCon.Fields("TruckCode").Value)
                objSvcCon.TotalQty = CInt(G_objService.SB_MyVal(rsCon.Fields("TotalQty").Value))
                objSvcCon.TotalWt = CDec(G_objService.SB_MyVal(rsCon.Fields("TotalWt").Value))
                objSvcCon.TotalVol = CDec(G_objService.SB_MyVal(rsCon.Fields("TotalVol").Value))
                objSvcCon.ConWt = CDec(G_objService.SB_MyVal(rsCon.Fields("ConWt").Value))
                objSvcCon.ConBillNote = G_objService.SB_MyTrim(rsCon.Fields("ConBillNote").Value)
                objSvcCon.HBillID = CInt(G_objService.SB_MyVal(rsCon.Fields("HBillID").Value))
                objSvcCon.VessleCode = G_objService.SB_MyTrim(rsCon.Fields("VessleCode").Value)
                objSvcCon.CustomCode = G_objService.SB_MyTrim(rsCon.Fields("CustomCode").Value)
                objSvcCon.FullEmptyFlag = CInt(G_objService.SB_MyVal(rsCon.Fields("FullEmptyFlag").Value))
                objSvcCon.ConObjNo = G_objService.SB_MyTrim(rsCon.Fields("ConObjNo").Value)
                objSvcCon.EIRCode = G_objService.SB_MyTrim(rsCon.Fields("EIRCode").Value)
                objSvcCon.ConTruckType = CInt(G_objService.SB_MyVal(rsCon.Fields("ConTruckType").Value))
                objSvcCon.TruckBillID = CInt(G_objService.SB_MyVal(rsCon.Fields("TruckBillID").Value))
                objSvcCon.LoadingAddress = G_objService.SB_MyTrim(rsCon.Fields("LoadingAddress").Value)
                objSvcCon.ConLinkMan = G_objService.SB_MyTrim(rsCon.Fields("ConLinkMan").Value)
                objSvcCon.ConTel = G_objService.SB_MyTrim(rsCon.Fields("ConTel").Value)
                objSvcCon.ConFax = G_objService.SB_MyTrim(rsCon.Fields("ConFax").Value)
                objSvcCon.SaveToDB(False)
                ' One SvcConBill object is reused for every row, so clearing it after each save
                ' keeps a field from one row reaching the next.
                objSvcCon.ClearData(False)
                rsCon.MoveNext()
            Loop
            rsCon.Close()

            CopyOBLAllCon = objOrderBill.OrderBillID
        Else
            CopyOBLAllCon = -1
        End If
    End Function

    ''' <summary>
    ''' Creates a new bill from stored bill lOrderBillID like the other copy methods, but copies no
    ''' house bills or containers. It also sets TruckBillID to -1 before saving, so the source's
    ''' truck bill link does not carry over. It returns the new ID, or -1 if the load or save fails.
    ''' </summary>
    Public Function CopyTMSOBLAll(ByVal lOrderBillID As Integer) As Integer
        If LoadFromDB(lOrderBillID) = False Then CopyTMSOBLAll = -1 : Exit Function

        objOrderBill.ObjStatus = SysObjStatus_New
        objOrderBill.MakingDate = Now()
        objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(100)
        objOrderBill.OPNo = G_objService.LG_GetParaStr(101)
        objOrderBill.HBillID = -1
        objOrderBill.SysInitTruckBill = False
        objOrderBill.TruckBillID = -1
        objOrderBill.StatusOrderBillType = 0

        objCargoName.ObjStatus = SysObjStatus_New
        objCustom.ObjStatus = SysObjStatus_New
        objCustomer.ObjStatus = SysObjStatus_New
        objQuantity.ObjStatus = SysObjStatus_New
        objSubQty.ObjStatus = SysObjStatus_New
        objProfit.ObjStatus = SysObjStatus_New
        objProfit.ClearData(False)
        objShipper.ObjStatus = SysObjStatus_New
        objAir.ObjStatus = SysObjStatus_New
        objSea.ObjStatus = SysObjStatus_New
        objSea.ClearData(False)
        objPort.ObjStatus = SysObjStatus_New
        objDanger.ObjStatus = SysObjStatus_New
        objStock.ObjStatus = SysObjStatus_New
        objStock.StockCode = ""
        objDisVslvoyage.ObjStatus = SysObjStatus_New

        If SaveToDB() Then
            CopyTMSOBLAll = objOrderBill.OrderBillID
        Else
            CopyTMSOBLAll = -1
        End If
    End Function

End Class
