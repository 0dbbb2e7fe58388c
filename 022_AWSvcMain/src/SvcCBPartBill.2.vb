' Gathers a house bill header and the part records hung from it (cargo name, customs, customer,
' two quantity records, profit, shipper, air, danger, stock, discharge voyage, port and voyage)
' and loads, clears, copies, merges and saves them as one unit. SetService must run first, because
' it hands the connected service to every member object. LoadFromDB reads the header and then each
' part by the ID the header stores. SaveToDB writes the header first so the part saves can be
' keyed to its HBillID. ObjStatus is the shared state: setting it fans out to the parts, and
' reading it folds their statuses into one value. The copy routines load an existing bill or order
' bill and then mark everything New, so the next save inserts a new bill.
Option Strict Off
Option Explicit On
Imports ADODB

Public Class SvcCBPartBill
    Inherits CalvoBex.SysBaseCargo '20110325

    ''' <summary>
    ''' Error text read through ErrorMessage; the load error handlers append ErrorToString() to it
    ''' instead of replacing it, so text can pile up over repeated failed loads.
    ''' </summary>
    Private strErrorMsg As String

    '订舱单
    Private objOrderBill As New SvcOrderBill
    ''' <summary>
    ''' Header record. Its ObjStatus picks the New or modify branch of SaveToDB, and it holds the ID
    ''' of every part record that LoadDataFromDB and AfterSaveNew use.
    ''' </summary>
    Private objHBill As New SvcHBill
    '货物品名
    Private objCargoName As New SvcOrderCargoName
    ''运输项目
    Private objPort As New SvcOrderPort
    ''报关项目
    Private objCustom As New SvcOrderCustom
    ''委托人
    Private objCustomer As New SvcOrderCustomer
    ''件、重量、体积
    Private objQuantity As New SvcOrderQuantity
    ''' <summary>
    ''' Second quantity record, kept by the header in OrderSubQtyID; it is saved with a trailing 1
    ''' while objQuantity is saved with 0.
    ''' </summary>
    Private objSubQty As New SvcOrderQuantity
    ''利润
    Private objProfit As New SvcOrderProfit
    '发货人
    Private objShipper As New SvcOrderShipper
    ''航空
    Private objAir As New SvcOrderAir
    ''危险品
    Private objDanger As New SvcOrderDanger
    ''进仓单
    Private objStock As New SvcOrderStock
    ''20100820
    Private objDisVslvoyage As New SvcDisVslvoyage
    ''' <summary>
    ''' Voyage record, loaded only when the header's OrderVslvoyageID is positive. Its AirSeaType
    ''' and ImExType feed CheckFeeWT, SetFlowNo and SetDefaultNew.
    ''' </summary>
    Private objVslvoyage As New SvcOrderVslvoyage

    ''' <summary>
    ''' The getter always returns an empty string and the setter discards the value, so nothing is
    ''' stored.
    ''' </summary>
    Public Property SysFlowAtt() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Each of these accessors hands out the live member object rather than a snapshot, so callers
    ''' edit parts in place and those edits reach ObjStatus and SaveToDB.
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

    '船期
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
    ''' A header in New status decides the result by itself. Otherwise the result is Modify if the
    ''' header or any of the 13 parts reports Modify, else NoChange. For example, a NoChange header
    ''' with only objStock in Modify gives Modify. A part in New under a non-New header does not
    ''' count as a change.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get

            If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New Then
                ObjStatus = objHBill.ObjStatus
            Else
                Dim blnIsModify As Boolean
                blnIsModify = False
                If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If

                If objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If

                If objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If

                If objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify Then
                    blnIsModify = True
                End If
                If blnIsModify Then
                    ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify

                Else
                    ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_NoChange
                End If
            End If
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The early exit tests only the header, so a part whose status differs from the
            ' header's keeps it. For example, with the header at Modify and objCargoName at New,
            ' setting Modify leaves objCargoName at New.
            If objHBill.ObjStatus = Value Then Exit Property
            ' The value goes to the header and all 13 parts; objOrderBill is not touched.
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

        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Starts every part blank. G_objService is not set yet, so SetService must be called before
    ''' any database method.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ClearData()
    End Sub

    ''' <summary>
    ''' Accepts only a connected service. On False nothing is stored and the member objects keep
    ''' whatever service they had before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            Me.G_objService = objSvc

            SetServiceOther()
            SetService = True
        Else

            SetService = False
        End If
    End Function

    ''' <summary>
    ''' A negative key returns False at once, leaving the data and the message untouched; 0 is
    ''' passed on. Only a missing connection or an error raised in this method reaches L1. A plain
    ''' False from LoadDataFromDB (header not found) returns without clearing.
    ''' </summary>
    Public Function LoadFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            LoadFromDB = False

            Exit Function
        End If
        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                LoadFromDB = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
' Clears every part so a failed load leaves blank data rather than a mix of old and newly read
' records.
L1:
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' The New branch saves the header first. It then relies on AfterSaveNew reading the part IDs
    ''' back from the header to save each part under the new HBillID. The other branch saves the
    ''' header and then every part directly.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New Then
            ' Only a bill that is not attached to an order bill gets a generated number here, and
            ' SetFlowNo fills MasterCode only when it is empty.
            If objHBill.OrderBillID < 1 Then
                SetFlowNo()
            End If
            If objHBill.SaveToDB(-1) Then
                ' Chargeable weight is filled before any part is saved, so the quantity record
                ' written by AfterSaveNew carries the computed value.
                CheckFeeWT()

                ' Runs before AfterSaveNew saves objPort and objDisVslvoyage, so anything it sets
                ' on them is written in that save.
                Call CheckPort(objPort, objDisVslvoyage)

                ' AfterSaveNew receives False when the saved header is not linked to an order
                ' bill.
                If objHBill.OrderBillID > 0 Then
                    Call AfterSaveNew()

                Else
                    Call AfterSaveNew(False)
                End If

                ' ExecProcedure gets code 51 with 0 on this New path and with 1 on the modify path
                ' below, plus the new HBillID.
                Call ExecProcedure(G_objService, 51, 0, objHBill.HBillID, -1, "", "")

                ' Copies the customer number and the sales number back onto the parent order bill,
                ' if there is one.
                UpdateOrderBill()

                SaveToDB = True
                Exit Function
            Else
                ' The function result stays at its default of False, and the header's own error
                ' text is passed through.
                strErrorMsg = objHBill.ErrorMessage
            End If
        Else
            ' On this path a failed header save returns False; otherwise the method returns True
            ' whatever the part saves report.
            If Not objHBill.SaveToDB(-1) Then
                strErrorMsg = objHBill.ErrorMessage
                Return False
            End If

            CheckFeeWT()
            ' On this path no IDs are copied from the header; each part is saved with the ID and
            ' status it already holds, keyed to the header's HBillID.
            objCargoName.SaveToDB(1, objHBill.HBillID) '20041225 b
            objCustom.SaveToDB(1, objHBill.HBillID)
            objCustomer.SaveToDB(1, objHBill.HBillID)
            ' The last argument tells the main quantity record (0) from the sub-quantity record
            ' (1), matching AfterSaveNew.
            objQuantity.SaveToDB(1, objHBill.HBillID, 0)
            objSubQty.SaveToDB(1, objHBill.HBillID, 1)
            objProfit.SaveToDB(1, objHBill.HBillID)
            objShipper.SaveToDB(1, objHBill.HBillID)
            objAir.SaveToDB(1, objHBill.HBillID)
            objDanger.SaveToDB(1, objHBill.HBillID)

            objStock.SaveToDB(1, objHBill.HBillID)

            ' Same ordering as the New path: CheckPort runs before the discharge-voyage and port
            ' records are saved.
            Call CheckPort(objPort, objDisVslvoyage)

            objDisVslvoyage.SaveToDB(1, objHBill.HBillID)
            objPort.SaveToDB(1, objHBill.HBillID)
            objVslvoyage.SaveToDB(1, objHBill.HBillID)
            Call ExecProcedure(G_objService, 51, 1, objHBill.HBillID, -1, "", "")
            UpdateOrderBill()

            Return True

        End If
    End Function
    ''' <summary>
    ''' With no argument, the bill currently held is reloaded; if the header has no ID yet
    ''' (negative), the method gives False. On success CopyHBill turns the freshly loaded bill into
    ''' an unsaved New copy. For example, CopyFromDB() on bill 120 reloads 120 and leaves a copy
    ''' that SaveToDB would insert.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lBillKey As Integer = -1) As Boolean
        If lBillKey < 0 Then
            lBillKey = objHBill.HBillID
        End If
        If lBillKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        If LoadFromDB(lBillKey) Then
            CopyHBill()
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Builds a new house bill from an order bill's part records. The header is only cleared, not
    ''' loaded. objProfit and objVslvoyage are not loaded here and keep what they held before. Part
    ''' load results are not checked, and CopyHBill then marks everything New.
    ''' </summary>
    Public Function CopyFromOBL(Optional ByVal lBillKey As Integer = -1) As Boolean
        If lBillKey < 0 Then
            CopyFromOBL = False
            Exit Function
        End If
        If objOrderBill.LoadFromDB(lBillKey) Then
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
            CopyHBill()
            CopyFromOBL = True
        Else
            CopyFromOBL = False
        End If
    End Function
    ''' <summary>
    ''' The header loads first, because its ID fields point to every part. Part load results are
    ''' ignored. The order bill and the voyage are loaded only when their IDs are positive and are
    ''' cleared otherwise. A failed header load returns False without touching the parts or the
    ''' message.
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

L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Clears the header and all 13 parts with False; objOrderBill is left as it is.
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
    ''' Fills defaults for a new house bill. Parameter 102 and its port name go to the delivery side
    ''' when the voyage's ImExType is 1 and to the loading side otherwise. System values 6120 and
    ''' 6110 seed the stock and header notes. If the bill has an order bill that loads, its routing,
    ''' destination, pay mode and agent text are copied. lDefType then picks further groups by bit:
    ''' 1 cargo names, 8 quantities, 16 parties, 32 air rates. For example, 9 copies cargo names and
    ''' quantities only.
    ''' </summary>
    Public Sub SetDefaultNew(ByVal lDefType As Integer)

        Dim objSvcBill As SvcCBWholeBill
        Dim objMTObject As MTObject
        If objVslvoyage.ImExType = 1 Then
            objPort.DeliveryPortNo = G_objService.LG_GetParaStr(102)
            objPort.DeliveryPortName = Me.GetPortNameE(objPort.DeliveryPortNo)
        Else
            objPort.LoadingPortNo = G_objService.LG_GetParaStr(102)
            objPort.LoadingPortName = Me.GetPortNameE(objPort.LoadingPortNo)

        End If
        objStock.StockNote = G_objService.DB_GetSystemValue(6120)
        objHBill.HBillNote = G_objService.DB_GetSystemValue(6110)
        If objHBill.OrderBillID > 0 Then
            objSvcBill = New SvcCBWholeBill
            objSvcBill.SetService(G_objService)
            ' Values from the order bill overwrite the port defaults set just above, so the
            ' parameter-based port only survives when no order bill loads.
            If objSvcBill.LoadFromDB(objHBill.OrderBillID) Then

                objPort.LoadingPortNo = objSvcBill.Obj_Port.LoadingPortNo
                objPort.LoadingPortName = objSvcBill.Obj_Port.LoadingPortName
                objPort.MiddlePortNo = objSvcBill.Obj_Port.MiddlePortNo
                objPort.MiddlePortName = objSvcBill.Obj_Port.MiddlePortName
                objPort.CargoSource = objSvcBill.Obj_Port.CargoSource
                objDisVslvoyage.DischargePortNo = objSvcBill.Obj_DisVslvoyage.DischargePortNo
                objDisVslvoyage.DischargePortName = objSvcBill.Obj_DisVslvoyage.DischargePortName
                objPort.DeliveryPortNo = objSvcBill.Obj_Port.DeliveryPortNo
                objPort.DeliveryPortName = objSvcBill.Obj_Port.DeliveryPortName
                ' The header's destination fields mirror the order bill's delivery port and
                ' destination.
                objHBill.HBLDestNo = objSvcBill.Obj_Port.DeliveryPortNo
                objPort.Destination = objSvcBill.Obj_Port.Destination
                objHBill.HBLDestination = objSvcBill.Obj_Port.Destination
                objHBill.HMstPayModeType = objSvcBill.Obj_OrderBill.MstPayModeType
                objHBill.HMstPayModeName = objSvcBill.Obj_OrderBill.MstPayModeName
                ''20100820
                If objSvcBill.Obj_OrderBill.ImExType = 0 Then
                    objShipper.BLAgent = objSvcBill.Obj_Shipper.Consignee
                Else

                    If objSvcBill.Obj_OrderBill.AgentNo.Length > 0 Then
                        objMTObject = New MTObject
                        objMTObject.SetService(G_objService)
                        If objMTObject.LoadFromDB(objSvcBill.Obj_OrderBill.AgentNo) Then
                            objShipper.BLAgent = objMTObject.ObjectNameC
                            If objMTObject.Address.Length > 0 Then
                                objShipper.BLAgent = objShipper.BLAgent + vbCrLf + objMTObject.Address
                            End If
                            objShipper.BLAgent = objShipper.BLAgent + vbCrLf + "TEL:" + objMTObject.Tel1 + " FAX:" + objMTObject.Fax1
                        End If
                    End If

                End If
                ' With Option Strict Off the masked integer turns into a Boolean, so any nonzero
                ' result counts as set; bits 2 and 4 select nothing in this method.
                If (lDefType And 1) Then
                    objCargoName.CargoName = objSvcBill.Obj_CargoName.CargoName
                    objCargoName.Mark = objSvcBill.Obj_CargoName.Mark
                    objQuantity.CargoNameC = objSvcBill.Obj_Quantity.CargoNameC
                    objQuantity.CargoType = objSvcBill.Obj_Quantity.CargoType
                    objQuantity.CargoNameNo = objSvcBill.Obj_Quantity.CargoNameNo
                End If
                If (lDefType And 8) Then

                    objQuantity.QuantityCount = objSvcBill.Obj_Quantity.QuantityCount
                    objQuantity.WeightCount = objSvcBill.Obj_Quantity.WeightCount
                    objQuantity.VolumnCount = objSvcBill.Obj_Quantity.VolumnCount
                    objQuantity.FeeWeightCount = objSvcBill.Obj_Quantity.FeeWeightCount
                    objQuantity.Package = objSvcBill.Obj_Quantity.Package
                    objQuantity.PackageNo = objSvcBill.Obj_Quantity.PackageNo
                End If
                If (lDefType And 16) Then

                    objShipper.Shipper = objSvcBill.Obj_Shipper.Shipper
                    objShipper.Consignee = objSvcBill.Obj_Shipper.Consignee

                    objShipper.Notifier = objSvcBill.Obj_Shipper.Notifier
                End If
                If (lDefType And 32) Then

                    objAir.AirAccCode = objSvcBill.Obj_Air.AirAccCode
                    objAir.CurrencyType = objSvcBill.Obj_Air.CurrencyType
                    objAir.FeeUnitPrice = objSvcBill.Obj_Air.FeeUnitPrice
                    objAir.FreightPayType = objSvcBill.Obj_Air.FreightPayType
                    objAir.IATACode = objSvcBill.Obj_Air.IATACode
                    objAir.MBLWeightCount = objSvcBill.Obj_Air.MBLWeightCount
                    objAir.OtherFeeNote = objSvcBill.Obj_Air.OtherFeeNote
                    objAir.OtherFeeTotal = objSvcBill.Obj_Air.OtherFeeTotal
                    objAir.OtherPayType = objSvcBill.Obj_Air.OtherPayType
                    objAir.RateClass = objSvcBill.Obj_Air.RateClass
                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' Every member object, objOrderBill included, gets the same service; objects never given one
    ''' here cannot reach the database.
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

    ''' <summary>
    ''' Handles each part whose ID on the header is positive: the ID is copied onto the part, its
    ''' status is set to Modify rather than New, and the part is saved under the header's HBillID.
    ''' Parts whose ID is 0 are skipped, except the port and discharge-voyage records, which are
    ''' always saved.
    ''' </summary>
    Private Sub AfterSaveNew(Optional ByVal bWithShare As Boolean = True)
        Dim iBitValue As Integer
        If objHBill.OrderBillID > 0 Then
            iBitValue = G_objService.SV_GetHBLShareBitValue(objHBill.HBillID)
        Else
            iBitValue = -1
        End If
        ''货物品名
        If objHBill.OrderCargoNameID > 0 Then
            objCargoName.OrderCargoNameID = objHBill.OrderCargoNameID
            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            objCargoName.SaveToDB(1, objHBill.HBillID)
        End If
        ''报关条款
        If objHBill.OrderCustomID > 0 Then
            objCustom.OrderCustomID = objHBill.OrderCustomID
            objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            objCustom.SaveToDB(1, objHBill.HBillID)
        End If
        ''委托
        If objHBill.OrderCustomerID > 0 Then
            objCustomer.OrderCustomerID = objHBill.OrderCustomerID
            objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            objCustomer.SaveToDB(1, objHBill.HBillID)
        End If
        ''件数重量体积
        If objHBill.OrderQuantityID > 0 Then
            objQuantity.OrderQuantityID = objHBill.OrderQuantityID
            objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            objQuantity.SaveToDB(1, objHBill.HBillID, 0)
        End If

        ''件数重量体积
        If objHBill.OrderSubQtyID > 0 Then
            objSubQty.OrderQuantityID = objHBill.OrderSubQtyID
            objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            objSubQty.SaveToDB(1, objHBill.HBillID, 1)
        End If
        ''托运人
        If objHBill.OrderShipperID > 0 Then
            objShipper.OrderShipperID = objHBill.OrderShipperID
            objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            objShipper.SaveToDB(1, objHBill.HBillID)
        End If
        ''航空
        If objHBill.OrderAirID > 0 Then
            objAir.OrderAirID = objHBill.OrderAirID
            objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            objAir.SaveToDB(1, objHBill.HBillID)
        End If
        ''危险品
        If objHBill.OrderDangerID > 0 Then
            objDanger.OrderDangerID = objHBill.OrderDangerID
            objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            objDanger.SaveToDB(1, objHBill.HBillID)
        End If
        ''进仓单
        If objHBill.OrderStockID > 0 Then
            objStock.OrderStockID = objHBill.OrderStockID
            objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            ' An empty stock code takes the header's BLCode only when system value 213 is above 0.
            ' Val gives 0 for text that does not start with a number, which leaves the code empty.
            If objStock.StockCode = "" Then
                If Val(G_objService.DB_GetSystemValue(213)) > 0 Then
                    objStock.StockCode = objHBill.BLCode
                End If
            End If

            objStock.SaveToDB(1, objHBill.HBillID)
        End If

        If objHBill.OrderVslvoyageID > 0 Then
            objVslvoyage.OrderVslvoyageID = objHBill.OrderVslvoyageID
            objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
            objVslvoyage.SaveToDB(1, objHBill.HBillID)
        End If
        ' The port record is saved without a positive-ID check, unlike the parts above.
        objPort.OrderPortID = objHBill.OrderPortID
        objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
        objPort.SaveToDB(1, objHBill.HBillID)
        ''20100821
        objDisVslvoyage.OrderDisVslvoyageID = objHBill.OrderDisVslvoyageID
        objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_Modify
        objDisVslvoyage.SaveToDB(1, objHBill.HBillID)


    End Sub

    ''' <summary>
    ''' Marks the header and all 13 parts New and clears each with True. Status is set before
    ''' ClearData for every object, and objOrderBill is not touched.
    ''' </summary>
    Private Sub CopyHBill()
        objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objHBill.ClearData(True)
        ''货物品名
        objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objCargoName.ClearData(True)

        objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objCustom.ClearData(True)

        objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objCustomer.ClearData(True)
        ''件数重量体积
        objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objQuantity.ClearData(True)

        ''件数重量体积

        objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objSubQty.ClearData(True)
        objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objProfit.ClearData(True)
        objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objShipper.ClearData(True)
        objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objAir.ClearData(True)
        ''船期


        objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objPort.ClearData(True)
        ''危险品
        objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objDanger.ClearData(True)
        ''进仓单
        objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objStock.ClearData(True)
        ''20100820
        objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objDisVslvoyage.ClearData(True)
        objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
        objVslvoyage.ClearData(True)
    End Sub

    ''' <summary>
    ''' Merges several house bills into this New one. The first ID is copied in through CopyFromDB,
    ''' and the cargo text and counts of the remaining IDs are added from one joined query.
    ''' Non-positive or non-numeric IDs after the first are skipped. If none remain, no query runs
    ''' and the result is just the copy of the first bill.
    ''' </summary>
    Public Function CombineHBL(ByVal strHBLIDs As String) As Boolean
        Dim i, lHBLID As Integer
        Dim rsTemp As Recordset
        Dim strWhere As String = ""
        Dim strSQL As String
        ' The precondition is checked on the current header before the first bill is copied in.
        If objHBill.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New Then

            strErrorMsg = "对象当前状态必须为新增!"
            Return False

        End If
        If G_objService.SB_SeperateGetCount(strHBLIDs, ",") < 2 Then
            strErrorMsg = "至少两个分单!"

            Return False

        End If

        lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, 1, ","))
        If lHBLID > 0 Then
            Me.CopyFromDB(lHBLID)
        End If
        ' The count is taken again from the same string, so the loop covers items 2 through the
        ' last.
        For i = 2 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
            lHBLID = Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
            If lHBLID > 0 Then
                strWhere = strWhere + " Or HBillID=" + CStr(lHBLID)
            End If


        Next
        If strWhere <> "" Then
            ' Strips the leading " Or". For example, "12,15,18" builds " Or HBillID=15 Or
            ' HBillID=18", and dropping 3 characters leaves " HBillID=15 Or HBillID=18".
            strWhere = Right(strWhere, Len(strWhere) - 3)
            strSQL = "Select CargoNameC,FeeWeightCount,SvcOrderQuantity.QuantityCount,SvcOrderQuantity.WeightCount,SvcOrderQuantity.VolumnCount,SvcOrderCargoName.CargoName,SvcOrderCargoName.Mark"
            strSQL = strSQL + " From SvcHBill,SvcOrderQuantity,SvcOrderCargoName Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
            strSQL = strSQL + " And (" + strWhere + ")"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' Each merged row adds a CRLF and its mark and cargo name to the text, adds its four
            ' counts to the totals, and adds a space and its CargoNameC.
            Do Until rsTemp.EOF
                objCargoName.Mark = objCargoName.Mark + vbCrLf + G_objService.SB_MyTrim(rsTemp.Fields("Mark").Value)
                objCargoName.CargoName = objCargoName.CargoName + vbCrLf + G_objService.SB_MyTrim(rsTemp.Fields("CargoName").Value)
                objQuantity.QuantityCount = objQuantity.QuantityCount + G_objService.SB_MyVal(rsTemp.Fields("QuantityCount").Value)
                objQuantity.WeightCount = objQuantity.WeightCount + G_objService.SB_MyVal(rsTemp.Fields("WeightCount").Value)
                objQuantity.VolumnCount = objQuantity.VolumnCount + G_objService.SB_MyVal(rsTemp.Fields("VolumnCount").Value)
                objQuantity.FeeWeightCount = objQuantity.FeeWeightCount + G_objService.SB_MyVal(rsTemp.Fields("FeeWeightCount").Value)
                '20050808
                objQuantity.CargoNameC = objQuantity.CargoNameC + " " + G_objService.SB_MyTrim(rsTemp.Fields("CargoNameC").Value)
                rsTemp.MoveNext()
            Loop
            rsTemp.Close()
        End If

        CombineHBL = True
    End Function
    ''' <summary>
    ''' Looks the port number up in the port maintenance data and returns whatever English name the
    ''' search leaves in strNameE, which starts out empty.
    ''' </summary>
    Private Function GetPortNameE(ByVal strPortNo As String) As String
        Dim strNameE As String = ""

        Dim strNameC As String = ""
        G_objService.MT_ExactSearch(CalvoBex.SysConst.MaintainTypeConstants.Mtk_Const_Port, strPortNo, "", strNameE, strNameC)
        GetPortNameE = strNameE
    End Function
    ''' <summary>
    ''' Takes the order bill's house bills, highest MasterCode first. If that code differs from the
    ''' order bill code, the next code comes from SB_AddStringCount on it. If it equals the order
    ''' bill code, or there are no house bills, the result is the order code plus "-01", for example
    ''' "A100" gives "A100-01". An unknown order bill gives an empty string.
    ''' </summary>
    Public Function GetNextMasterCode(ByVal lOBLID As Integer) As String
        Dim strTemp As String = ""
        Dim rsTemp As Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select OrderBillCode,MasterCode From SvcHBill,SvcOrderBill Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID=" + CStr(lOBLID) + " Order By MasterCode Desc", False)

        If rsTemp.EOF = False Then
            If G_objService.SB_MyTrim(rsTemp.Fields("MasterCode").Value) <> G_objService.SB_MyTrim(rsTemp.Fields("OrderBillCode").Value) Then
                strTemp = G_objService.SB_AddStringCount(rsTemp.Fields("MasterCode").Value, 1)
            Else
                strTemp = G_objService.SB_MyTrim(rsTemp.Fields("OrderBillCode").Value) + "-01"
            End If
        Else   ' 20050125a
            ' The first recordset is closed before being reused, and the shared Close below covers
            ' the second one.
            rsTemp.Close()
            rsTemp = G_objService.DB_ExecSelectSQL("Select OrderBillCode From SvcOrderBill Where OrderBillID=" + CStr(lOBLID), False)
            If rsTemp.EOF = False Then
                strTemp = G_objService.SB_MyTrim(rsTemp.Fields("OrderBillCode").Value) + "-01"
            End If
        End If
        rsTemp.Close()
        Return strTemp

    End Function

    ''' <summary>
    ''' Chooses the air or sea chargeable-weight formula from AirSeaType. The value comes from the
    ''' order bill when there is one and from the voyage otherwise; a missing order-bill row leaves
    ''' it 0, which means sea. Only a FeeWeightCount below 0.001 is replaced, so a value already
    ''' entered is kept.
    ''' </summary>
    Private Sub CheckFeeWT()
        Dim rsBill As Recordset
        Dim iAirSeaType As Integer
        ''20050727
        If objHBill.OrderBillID > 0 Then
            rsBill = G_objService.DB_ExecSelectSQL("Select AirSeaType From SvcOrderBill Where OrderBillID=" + CStr(objHBill.OrderBillID), False)
            If rsBill.EOF = False Then
                iAirSeaType = G_objService.SB_MyVal(rsBill.Fields("AirSeaType").Value)
            End If
            rsBill.Close()
        Else
            iAirSeaType = objVslvoyage.AirSeaType
        End If
        ' With Option Strict Off any nonzero AirSeaType counts as True and selects the air
        ' formula.
        If iAirSeaType Then
            If objQuantity.FeeWeightCount < (0.001) Then

                objQuantity.FeeWeightCount = G_objService.SV_GetAirFeeWeightCount(objQuantity.WeightCount, objQuantity.VolumnCount)

            End If
        Else
            If objQuantity.FeeWeightCount < (0.001) Then

                objQuantity.FeeWeightCount = G_objService.SV_GetSeaFeeWeightCount(objQuantity.WeightCount, objQuantity.VolumnCount)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds at most two UPDATE statements in one batch: the customer number onto the order bill's
    ''' customer record, and the sales number onto the order bill. Single quotes are doubled, empty
    ''' values are skipped, and nothing is sent when both are empty.
    ''' </summary>
    Private Sub UpdateOrderBill()
        Dim strSQL As String
        If objHBill.OrderBillID > 0 Then
            strSQL = ""
            ''客户
            If objCustomer.CustomerNo.Length > 0 Then
                '20071106
                ''客户不相等?
                strSQL = strSQL + "Update SvcOrderCustomer Set CustomerNo='" + objCustomer.CustomerNo.Replace("'", "''") + "' From SvcOrderCustomer,SvcOrderBill Where SvcOrderCustomer.OrderCustomerID=SvcOrderBill.OrderCustomerID And SvcOrderBill.OrderBillID=" + objHBill.OrderBillID.ToString + vbCrLf

            End If
            ''业务员
            If objHBill.BLSalesNo.Length > 0 Then
                strSQL = strSQL + "Update SvcOrderBill Set SalesNo='" + objHBill.BLSalesNo.Replace("'", "''") + "' From SvcOrderBill Where OrderBillID=" + objHBill.OrderBillID.ToString
            End If
            If strSQL.Length > 0 Then
                G_objService.DB_ExecUpdateSQL(strSQL, False)

            End If

        End If
    End Sub


    ''' <summary>
    ''' Copies a house bill under the order bill lOrderBillID. The making date, the making person
    ''' (parameter 101) and a new MasterCode from GetNextMasterCode are set, and the status type is
    ''' reset to 0. Every part is marked New, with profit cleared and the stock code blanked. Unlike
    ''' CopyHBill, the other part data is not cleared. The result is the new HBillID, or -1 if the
    ''' load or the save fails.
    ''' </summary>
    Public Function CopyHBLAll(ByVal lHBillID As Integer, ByVal lOrderBillID As Integer) As Integer
        CopyHBLAll = -1
        If LoadFromDB(lHBillID) Then
            objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objHBill.OrderBillID = lOrderBillID
            objHBill.MakingDate = Now
            objHBill.MakingPersonNo = G_objService.LG_GetParaStr(101)

            objHBill.MasterCode = GetNextMasterCode(lOrderBillID)

            objHBill.StatusHBillType = 0
            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objProfit.ClearData(False)


            objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New

            objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New

            objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objStock.StockCode = ""

            objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Sys_Const_New
            ' Since MasterCode is already set, SetFlowNo would leave it alone even if SaveToDB
            ' called it.
            If SaveToDB() Then
                Return objHBill.HBillID

            End If
        End If

    End Function


    ''' <summary>
    ''' Fills MasterCode only when it is empty, from GetBillFlowNo using the voyage's AirSeaType and
    ''' ImExType; an existing code is never replaced here.
    ''' </summary>
    Private Sub SetFlowNo()
        If objHBill.MasterCode.Length = 0 Then

            objHBill.MasterCode = GetBillFlowNo(G_objService, "", 1, objVslvoyage.AirSeaType, objVslvoyage.ImExType, 1, "")
        End If


    End Sub

End Class
