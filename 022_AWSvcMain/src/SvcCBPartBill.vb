' Treats a house bill (objHBill) and the detail records it refers to by ID (cargo name, customs,
' customer, two quantity records, profit, shipper, air, danger, stock, ports, vessel voyage) as
' one unit that is loaded, cleared, copied, merged and saved together. SetService must come first:
' it stores the connection in G_objService and passes it to every part, and all later database
' work relies on that. Loading reads the house bill first and then each part by the ID stored on
' it. Saving writes the house bill first, then saves the parts against its HBillID and runs
' follow-up steps: fee-weight fill-in, port check, a stored procedure and order-bill update. Copy
' routines mark the parts NEW so that the next SaveToDB takes its insert path.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math

Public Class SvcCBPartBill
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' LoadFromDB, LoadDataFromDB and CombineHBL append to this text while SaveToDB assigns it, so
    ''' a message can still hold text from earlier calls.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' The order bill that owns the house bill. It is loaded only when OrderBillID is positive and
    ''' is the source for CopyFromOBL. It is left out of ClearData, ObjStatus and SaveToDB.
    ''' </summary>
    Dim objOrderBill As New SvcOrderBill
    Dim objHBill As New SvcHBill
    Dim objCargoName As New SvcOrderCargoName
    Dim objPort As New SvcOrderPort
    Dim objCustom As New SvcOrderCustom
    Dim objCustomer As New SvcOrderCustomer
    Dim objQuantity As New SvcOrderQuantity
    ''' <summary>
    ''' Second quantity record, loaded through OrderSubQtyID and saved with a third argument of 1,
    ''' where objQuantity uses 0.
    ''' </summary>
    Dim objSubQty As New SvcOrderQuantity
    Dim objProfit As New SvcOrderProfit
    Dim objShipper As New SvcOrderShipper
    Dim objAir As New SvcOrderAir
    Dim objDanger As New SvcOrderDanger
    Dim objStock As New SvcOrderStock
    Dim objDisVslvoyage As New SvcDisVslvoyage
    Dim objVslvoyage As New SvcOrderVslvoyage

    ''' <summary>
    ''' The getter always yields an empty string, and the setter discards the value.
    ''' </summary>
    Public Property SysFlowAtt() As String
        Get
            SysFlowAtt = ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' Each Obj_ property returns the matching field, so callers can read or fill a part before
    ''' SaveToDB. SetDefaultNew reads another instance's parts this way.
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
    ''' Composite status: a NEW house bill wins outright. Otherwise the result is MODIFY if any part
    ''' is MODIFY, and EMPTY in every other case, so statuses other than NEW and MODIFY on the parts
    ''' are reported as EMPTY. objOrderBill is not consulted.
    ''' </summary>
    Public Overloads Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Dim bNewFlag As Boolean
            If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW Then
                ObjStatus = objHBill.ObjStatus
                Exit Property
            End If

            ' Example: house bill EMPTY and only objStock MODIFY gives MODIFY; all parts EMPTY
            ' gives EMPTY.
            bNewFlag = False
            If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY Then bNewFlag = True
            If bNewFlag = True Then
                ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            Else
                ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_EMPTY
            End If
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The setter stops early when the house bill already holds Value. A part whose status
            ' differs from the house bill is then left unchanged. Example: house bill NEW, objPort
            ' MODIFY, set to NEW: objPort stays MODIFY.
            If objHBill.ObjStatus = Value Then Exit Property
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
    ''' A freshly built object has all parts cleared but no service, so SetService is needed before
    ''' any load or save.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        ClearData()

    End Sub
    ''' <summary>
    ''' Refuses an unconnected server and returns False, keeping whatever service was stored before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = False Then
            SetService = False
        Else
            G_objService = objSvc
            ' The service is stored before being handed on, because SetServiceOther reads
            ' G_objService.
            Call SetServiceOther()
            SetService = True
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the connection is up and LoadDataFromDB succeeds. Any failure,
    ''' including a runtime error trapped by On Error, clears every part and appends to the error
    ''' text.
    ''' </summary>
    Public Function LoadFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L1
        ' A negative key leaves the function with its default False and changes neither the data
        ' nor the message.
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
' Reached by the explicit GoTo statements and by trapped runtime errors alike, so a failed load
' never leaves partly loaded parts behind.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function
    ''' <summary>
    ''' Two paths, chosen by the house bill status. NEW: assign a master code if there is no order
    ''' bill, insert the house bill, then let AfterSaveNew save the parts using the IDs now on the
    ''' house bill. Otherwise: update the house bill, then save each part against HBillID. Both
    ''' paths call ExecProcedure 51, with 0 on the NEW path and 1 otherwise, and then
    ''' UpdateOrderBill.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW Then
            'check sequence no
            If objHBill.OrderBillID < 1 Then
                ' SetFlowNo is reached only for a house bill with no order bill; it does nothing
                ' if MasterCode is already filled.
                Call SetFlowNo()
            End If
            If objHBill.SaveToDB(-1) Then
                ' CheckFeeWT runs before AfterSaveNew saves objQuantity, so a fee weight it fills
                ' in is part of that save.
                Call CheckFeeWT()
                Call CheckPort(objPort, objDisVslvoyage)
                If objHBill.OrderBillID > 0 Then
                    Call AfterSaveNew()
                Else
                    Call AfterSaveNew(False)
                End If

                Call ExecProcedure(G_objService, 51, 0, objHBill.HBillID, -1, "", "")
                Call UpdateOrderBill()

                SaveToDB = True
            Else
                strErrorMsg = objHBill.ErrorMessage
            End If
            Exit Function
        End If

        ' Only a failed house-bill save stops this path. The part saves below return values that
        ' are not checked, so the True at the end reflects the house bill alone.
        If objHBill.SaveToDB(-1) = False Then
            strErrorMsg = objHBill.ErrorMessage
            Exit Function
        End If

        Call CheckFeeWT()

        objCargoName.SaveToDB(1, objHBill.HBillID)
        objCustom.SaveToDB(1, objHBill.HBillID)
        objCustomer.SaveToDB(1, objHBill.HBillID)
        objQuantity.SaveToDB(1, objHBill.HBillID, 0)
        objSubQty.SaveToDB(1, objHBill.HBillID, 1)
        objProfit.SaveToDB(1, objHBill.HBillID)

        objShipper.SaveToDB(1, objHBill.HBillID)
        objAir.SaveToDB(1, objHBill.HBillID)
        objDanger.SaveToDB(1, objHBill.HBillID)
        objStock.SaveToDB(1, objHBill.HBillID)
        ' CheckPort runs before objDisVslvoyage and objPort are saved, so any change it makes to
        ' them is written.
        Call CheckPort(objPort, objDisVslvoyage)
        objDisVslvoyage.SaveToDB(1, objHBill.HBillID)
        objPort.SaveToDB(1, objHBill.HBillID)
        objVslvoyage.SaveToDB(1, objHBill.HBillID)

        Call ExecProcedure(G_objService, 51, 1, objHBill.HBillID, -1, "", "")
        Call UpdateOrderBill()

        SaveToDB = True
    End Function
    ''' <summary>
    ''' With the default key of -1, the current HBillID is used. After a successful load, CopyHBill
    ''' turns everything into a NEW copy of that bill.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lBillKey As Int32 = -1) As Boolean

        If lBillKey < 0 Then lBillKey = objHBill.HBillID
        ' Also False when the default was taken and the current HBillID is itself negative.
        If lBillKey < 0 Then
            CopyFromDB = False
        ElseIf LoadFromDB(lBillKey) Then
            Call CopyHBill()
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Builds a new house bill from an order bill. The order bill's part IDs are used to load the
    ''' matching parts, and the house bill's own fields are cleared. objProfit and objVslvoyage are
    ''' not reloaded and keep their current contents. The part loads are not checked, so True only
    ''' means the order bill itself loaded.
    ''' </summary>
    Public Function CopyFromOBL(Optional ByVal lBillKey As Int32 = -1) As Boolean

        If lBillKey < 0 Then
            CopyFromOBL = False
            Exit Function
        End If
        If objOrderBill.LoadFromDB(lBillKey) = False Then
            CopyFromOBL = False
            Exit Function
        End If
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

        ' The loaded values become the template of a NEW bill, so SaveToDB will insert rather than
        ' update.
        CopyHBill()
        CopyFromOBL = True
    End Function
    ''' <summary>
    ''' The house bill must load first, because the part IDs used below come from it. objOrderBill
    ''' and objVslvoyage are loaded only for positive IDs and cleared otherwise; the other parts are
    ''' loaded with whatever ID is stored.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        LoadDataFromDB = False
        If objHBill.LoadFromDB(lKey) = False Then Exit Function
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
        Exit Function
' A runtime error in any part load lands here with the result still False, and LoadFromDB then
' clears everything.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Resets every part except objOrderBill, passing False, whereas CopyHBill passes True.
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
    '----------------------------------------------------------------------
    '设定缺省数据
    '输入：lDefType 复制内容类型
    Public Sub SetDefaultNew(ByVal lDefType As Integer)
        ' Fills defaults for a new house bill. It sets the local port from login parameter 102 and
        ' the stock and bill notes from system values. When the bill belongs to an order bill, it
        ' then copies port, payment and agent data from that order bill. lDefType is a bit set
        ' choosing further groups: 1 cargo names, 8 quantities, 16 parties, 32 air data. Example:
        ' 9 copies cargo names and quantities only. Bits 2 and 4 are not tested here.
        Dim objOBL As SvcCBWholeBill
        ' ImExType 1 puts the default port in the delivery fields; any other value puts it in the
        ' loading fields.
        If objVslvoyage.ImExType = 1 Then
            objPort.DeliveryPortNo = G_objService.LG_GetParaStr(102)
            objPort.DeliveryPortName = GetPortNameE(objPort.DeliveryPortNo)
        Else
            objPort.LoadingPortNo = G_objService.LG_GetParaStr(102)
            objPort.LoadingPortName = GetPortNameE(objPort.LoadingPortNo)
        End If
        objStock.StockNote = G_objService.DB_GetSystemValue(6120)
        objHBill.HBillNote = G_objService.DB_GetSystemValue(6110)
        ' Without an order bill, or if the whole bill fails to load on the next lines, only the
        ' defaults above remain.
        If objHBill.OrderBillID <= 0 Then Exit Sub
        objOBL = New SvcCBWholeBill
        objOBL.SetService(G_objService)
        If objOBL.LoadFromDB(objHBill.OrderBillID) = False Then Exit Sub
        objPort.LoadingPortNo = objOBL.Obj_Port.LoadingPortNo
        objPort.LoadingPortName = objOBL.Obj_Port.LoadingPortName
        objPort.MiddlePortNo = objOBL.Obj_Port.MiddlePortNo
        objPort.MiddlePortName = objOBL.Obj_Port.MiddlePortName
        objPort.CargoSource = objOBL.Obj_Port.CargoSource
        objDisVslvoyage.DischargePortNo = objOBL.Obj_DisVslvoyage.DischargePortNo
        objDisVslvoyage.DischargePortName = objOBL.Obj_DisVslvoyage.DischargePortName
        ' These lines overwrite whichever default port was set at the top, with the order bill's
        ' values.
        objPort.DeliveryPortNo = objOBL.Obj_Port.DeliveryPortNo
        objPort.DeliveryPortName = objOBL.Obj_Port.DeliveryPortName

        objHBill.HBLDestNo = objOBL.Obj_Port.DeliveryPortNo
        objPort.Destination = objOBL.Obj_Port.Destination
        objHBill.HBLDestination = objOBL.Obj_Port.Destination
        objHBill.HMstPayModeType = objOBL.Obj_OrderBill.MstPayModeType
        objHBill.HMstPayModeName = objOBL.Obj_OrderBill.MstPayModeName
        ' An order bill with ImExType 0 takes its consignee as the bill agent. Otherwise the agent
        ' text is built from the agent record named by AgentNo, if that number is non-empty and
        ' the record loads.
        If objOBL.Obj_OrderBill.ImExType = 0 Then
            objShipper.BLAgent = objOBL.Obj_Shipper.Consignee
        Else
            If objOBL.Obj_OrderBill.AgentNo.Length > 0 Then
                Dim objAgent As New MTObject
                objAgent.SetService(G_objService)
                If objAgent.LoadFromDB(objOBL.Obj_OrderBill.AgentNo) Then
                    objShipper.BLAgent = objAgent.ObjectNameC
                    ' Example: an agent with an empty Address gives two lines, the name and then
                    ' "TEL:… FAX:…"; with an address, the address becomes the middle line.
                    If objAgent.Address.Length > 0 Then objShipper.BLAgent = objShipper.BLAgent & vbCrLf & objAgent.Address
                    objShipper.BLAgent = objShipper.BLAgent & vbCrLf & "TEL:" & objAgent.Tel1 & " FAX:" & objAgent.Fax1
                End If
            End If
        End If
        If (lDefType And 1) <> 0 Then
            objCargoName.CargoName = objOBL.Obj_CargoName.CargoName
            objCargoName.Mark = objOBL.Obj_CargoName.Mark
            objQuantity.CargoNameC = objOBL.Obj_Quantity.CargoNameC
            objQuantity.CargoType = objOBL.Obj_Quantity.CargoType
            objQuantity.CargoNameNo = objOBL.Obj_Quantity.CargoNameNo
        End If
        If (lDefType And 8) <> 0 Then
            objQuantity.QuantityCount = objOBL.Obj_Quantity.QuantityCount
            objQuantity.WeightCount = objOBL.Obj_Quantity.WeightCount
            objQuantity.VolumnCount = objOBL.Obj_Quantity.VolumnCount
            objQuantity.FeeWeightCount = objOBL.Obj_Quantity.FeeWeightCount
            objQuantity.Package = objOBL.Obj_Quantity.Package
            objQuantity.PackageNo = objOBL.Obj_Quantity.PackageNo
        End If
        If (lDefType And 16) <> 0 Then
            objShipper.Shipper = objOBL.Obj_Shipper.Shipper
            objShipper.Consignee = objOBL.Obj_Shipper.Consignee
            objShipper.Notifier = objOBL.Obj_Shipper.Notifier
        End If

        If (lDefType And 32) <> 0 Then
            objAir.AirAccCode = objOBL.Obj_Air.AirAccCode
            objAir.CurrencyType = objOBL.Obj_Air.CurrencyType
            objAir.FeeUnitPrice = objOBL.Obj_Air.FeeUnitPrice
            objAir.FreightPayType = objOBL.Obj_Air.FreightPayType
            objAir.IATACode = objOBL.Obj_Air.IATACode
            objAir.MBLWeightCount = objOBL.Obj_Air.MBLWeightCount
            objAir.OtherFeeNote = objOBL.Obj_Air.OtherFeeNote
            objAir.OtherFeeTotal = objOBL.Obj_Air.OtherFeeTotal
            objAir.OtherPayType = objOBL.Obj_Air.OtherPayType
            objAir.RateClass = objOBL.Obj_Air.RateClass
        End If

    End Sub

    ''' <summary>
    ''' Every part, including objOrderBill, gets the same service object, so all of them act on the
    ''' same connection.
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
    ''' Runs after a new house bill is inserted. For each part whose ID on the house bill is
    ''' positive, it copies that ID into the part, forces MODIFY and saves it against the new
    ''' HBillID, so the part's save runs against the row the house bill refers to. Parts with an ID
    ''' of zero or below are skipped, except objPort and objDisVslvoyage, which are always saved.
    ''' objProfit is not saved here.
    ''' </summary>
    Private Sub AfterSaveNew(Optional ByVal bWithShare As Boolean = True)
        Dim lShareBit As Integer
        If objHBill.OrderBillID > 0 Then
            lShareBit = G_objService.SV_GetHBLShareBitValue(objHBill.HBillID)
        Else
            lShareBit = -1
        End If

        If objHBill.OrderCargoNameID > 0 Then
            objCargoName.OrderCargoNameID = objHBill.OrderCargoNameID
            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            Call objCargoName.SaveToDB(1, objHBill.HBillID)
        End If
        If objHBill.OrderCustomID > 0 Then
            objCustom.OrderCustomID = objHBill.OrderCustomID
            objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            Call objCustom.SaveToDB(1, objHBill.HBillID)
        End If
        If objHBill.OrderCustomerID > 0 Then
            objCustomer.OrderCustomerID = objHBill.OrderCustomerID
            objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            Call objCustomer.SaveToDB(1, objHBill.HBillID)
        End If
        If objHBill.OrderQuantityID > 0 Then
            objQuantity.OrderQuantityID = objHBill.OrderQuantityID
            objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            Call objQuantity.SaveToDB(1, objHBill.HBillID, 0)
        End If
        If objHBill.OrderSubQtyID > 0 Then
            objSubQty.OrderQuantityID = objHBill.OrderSubQtyID
            objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            Call objSubQty.SaveToDB(1, objHBill.HBillID, 1)
        End If
        If objHBill.OrderShipperID > 0 Then
            objShipper.OrderShipperID = objHBill.OrderShipperID
            objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            Call objShipper.SaveToDB(1, objHBill.HBillID)
        End If
        If objHBill.OrderAirID > 0 Then
            objAir.OrderAirID = objHBill.OrderAirID
            objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            objAir.SaveToDB(1, objHBill.HBillID)
        End If
        If objHBill.OrderDangerID > 0 Then
            objDanger.OrderDangerID = objHBill.OrderDangerID
            objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            Call objDanger.SaveToDB(1, objHBill.HBillID)
        End If
        If objHBill.OrderStockID > 0 Then
            objStock.OrderStockID = objHBill.OrderStockID
            objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            ' An empty stock code is filled from the bill code only when system value 213 reads as
            ' a number above zero. Val yields 0 for non-numeric text, so such a value leaves the
            ' code empty.
            If objStock.StockCode = "" Then
                If Val(G_objService.DB_GetSystemValue(213)) > 0 Then
                    objStock.StockCode = objHBill.BLCode
                End If
            End If
            Call objStock.SaveToDB(1, objHBill.HBillID)
        End If
        If objHBill.OrderVslvoyageID > 0 Then
            objVslvoyage.OrderVslvoyageID = objHBill.OrderVslvoyageID
            objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
            ' The vessel voyage is saved with the share-type constant and its own ID, not with 1
            ' and HBillID as the other parts are.
            Call objVslvoyage.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SVC_SHARE_ORDERVSLVOYAGE, objHBill.OrderVslvoyageID)
        End If
        objPort.OrderPortID = objHBill.OrderPortID
        objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
        Call objPort.SaveToDB(1, objHBill.HBillID)
        objDisVslvoyage.OrderDisVslvoyageID = objHBill.OrderDisVslvoyageID
        objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_MODIFY
        Call objDisVslvoyage.SaveToDB(1, objHBill.HBillID)
    End Sub
    '-----------------------------------------------------------------------------------------
    'Copy内容,将object canstatus set to new
    '-----------------------------------------------------------------------------------------
    Private Sub CopyHBill()
        objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objHBill.ClearData((True))
        objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objCargoName.ClearData((True))
        objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objCustom.ClearData((True))
        objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objCustomer.ClearData((True))
        objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objQuantity.ClearData((True))
        objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objSubQty.ClearData((True))
        objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objProfit.ClearData((True))
        objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objShipper.ClearData((True))
        objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objAir.ClearData((True))
        objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objPort.ClearData((True))
        objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objDanger.ClearData((True))
        objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objStock.ClearData((True))
        objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objDisVslvoyage.ClearData((True))
        objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
        objVslvoyage.ClearData((True))
    End Sub

    ''' <summary>
    ''' Merges several house bills into one new bill. The first ID in the comma list supplies the
    ''' base. For each further positive ID, Mark and CargoName gain a new line, CargoNameC gains a
    ''' space-separated entry, and the four counts are summed. Nothing is saved here; a later
    ''' SaveToDB inserts the result. It returns True even when no further ID was positive.
    ''' </summary>
    Public Function CombineHBL(ByVal strHBLIDs As String) As Boolean
        Dim I, lHBLKey As Int32
        Dim rs As ADODB.Recordset
        Dim strSQL As String
        Dim strRestict As String
        strRestict = ""
        ' The check is made on the status held before CopyFromDB runs, even though CopyFromDB
        ' makes everything NEW anyway.
        If objHBill.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW Then
            strErrorMsg = "对象当前状态必须为新增!" : CombineHBL = False : Exit Function
        End If
        If G_objService.SB_SeperateGetCount(strHBLIDs, ",") < 2 Then
            strErrorMsg = "至少两个分单!"
            CombineHBL = False
            Exit Function
        End If
        ' The first ID is loaded as the base through CopyFromDB, which turns everything into a NEW
        ' copy; if it can't be read, nothing is merged. The remaining IDs are folded into it.
        ' Non-positive IDs are skipped, and if the first one is non-positive the rest append to
        ' whatever is already loaded.
        lHBLKey = Val(G_objService.SB_SeperateGetItem(strHBLIDs, 1, ","))
        If lHBLKey > 0 AndAlso CopyFromDB(lHBLKey) = False Then
            strErrorMsg = strErrorMsg & "分单读取失败!"
            CombineHBL = False
            Exit Function
        End If
        For I = 2 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
            lHBLKey = Val(G_objService.SB_SeperateGetItem(strHBLIDs, I, ","))
            If lHBLKey > 0 Then
                ' Builds a chain of " Or HBillID=n" terms, skipping IDs that Val turns into zero
                ' or a negative number.
                strRestict = strRestict & " Or HBillID=" & lHBLKey
            End If
        Next

        If strRestict <> "" Then
            ' Drops the leading " Or", three characters long. Example: " Or HBillID=5 Or
            ' HBillID=7" becomes " HBillID=5 Or HBillID=7".
            strRestict = VB.Right(strRestict, Len(strRestict) - 3)
            strSQL = "Select CargoNameC,FeeWeightCount,SvcOrderQuantity.QuantityCount,SvcOrderQuantity.WeightCount,SvcOrderQuantity.VolumnCount,SvcOrderCargoName.CargoName,SvcOrderCargoName.Mark"
            strSQL = strSQL & " From SvcHBill,SvcOrderQuantity,SvcOrderCargoName Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
            strSQL = strSQL & " And (" & strRestict & ")"
            rs = G_objService.DB_ExecSelectSQL(strSQL, False)
            While rs.EOF = False
                ' Example: a base QuantityCount of 10 with rows of 5 and 3 ends at 18. The joined
                ' text follows the order in which the rows come back from the query.
                objCargoName.Mark = objCargoName.Mark & vbCrLf & G_objService.SB_MyTrim(rs.Fields("Mark").Value)
                objCargoName.CargoName = objCargoName.CargoName & vbCrLf & G_objService.SB_MyTrim(rs.Fields("CargoName").Value)
                objQuantity.QuantityCount = objQuantity.QuantityCount + G_objService.SB_MyVal(rs.Fields("QuantityCount").Value)
                objQuantity.WeightCount = objQuantity.WeightCount + G_objService.SB_MyVal(rs.Fields("WeightCount").Value)
                objQuantity.VolumnCount = objQuantity.VolumnCount + G_objService.SB_MyVal(rs.Fields("VolumnCount").Value)
                objQuantity.FeeWeightCount = objQuantity.FeeWeightCount + G_objService.SB_MyVal(rs.Fields("FeeWeightCount").Value)
                objQuantity.CargoNameC = objQuantity.CargoNameC & " " & G_objService.SB_MyTrim(rs.Fields("CargoNameC").Value)
                rs.MoveNext()
            End While
            rs.Close()
        End If

        CombineHBL = True
    End Function
    ''' <summary>
    ''' Both outputs start empty. The function returns whatever MT_ExactSearch writes into
    ''' strChinese for the port number; strEnglish is not used.
    ''' </summary>
    Private Function GetPortNameE(ByVal strPortNo As String) As String
        Dim strChinese As String
        Dim strEnglish As String
        strChinese = ""
        strEnglish = ""
        G_objService.MT_ExactSearch(CalvoBex.SysConst.MaintainTypeConstants.SYS_SVC_PORT, strPortNo, "", strChinese, strEnglish)
        GetPortNameE = strChinese
    End Function
    ''' <summary>
    ''' Proposes the next house-bill MasterCode for an order bill. It reads the highest MasterCode
    ''' among its house bills, by descending sort. If that code differs from the order bill's code,
    ''' it is advanced by one through SB_AddStringCount; otherwise the order bill code plus "-01" is
    ''' used. With no house bills, the result is the order bill code plus "-01", for example "A100"
    ''' gives "A100-01". It returns "" if the order bill is not found.
    ''' </summary>
    Public Function GetNextMasterCode(ByVal lOBLID As Int32) As String
        Dim rs As ADODB.Recordset

        GetNextMasterCode = ""
        rs = G_objService.DB_ExecSelectSQL("Select OrderBillCode,MasterCode From SvcHBill,SvcOrderBill Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID=" & lOBLID & " Order By MasterCode Desc", False)
        If rs.EOF = False Then
            If G_objService.SB_MyTrim(rs.Fields("MasterCode").Value) <> G_objService.SB_MyTrim(rs.Fields("OrderBillCode").Value) Then
                GetNextMasterCode = G_objService.SB_AddStringCount(CStr(rs.Fields("MasterCode").Value), 1)
            Else
                GetNextMasterCode = G_objService.SB_MyTrim(rs.Fields("OrderBillCode").Value) & "-01"
            End If
        Else
            ' The first recordset is closed before the variable is reused; the Close at the end
            ' then closes whichever recordset is current.
            rs.Close()
            rs = G_objService.DB_ExecSelectSQL("Select OrderBillCode From SvcOrderBill Where OrderBillID=" & lOBLID, False)
            If rs.EOF = False Then
                GetNextMasterCode = G_objService.SB_MyTrim(rs.Fields("OrderBillCode").Value) & "-01"
            End If
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Fills in a missing fee weight before saving. Values below 0.001 count as unset, so a weight
    ''' the user entered is kept. The transport type comes from the order bill's AirSeaType when the
    ''' bill is linked, otherwise from objVslvoyage. A linked order bill that is not found leaves
    ''' the type at 0 and so uses the sea calculation. Any non-zero type uses the air calculation
    ''' from weight and volume.
    ''' </summary>
    Private Sub CheckFeeWT()
        Dim iTransportType As Int32
        Dim rs As ADODB.Recordset

        If objHBill.OrderBillID > 0 Then
            rs = G_objService.DB_ExecSelectSQL("Select AirSeaType From SvcOrderBill Where OrderBillID=" & objHBill.OrderBillID, False)
            If rs.EOF = False Then
                iTransportType = G_objService.SB_MyVal(rs.Fields("AirSeaType").Value)
            End If
            rs.Close()
        Else
            iTransportType = objVslvoyage.AirSeaType
        End If

        If iTransportType <> 0 Then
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
    ''' Writes the house bill's customer number and sales number back to its order bill, each only
    ''' when non-empty. Single quotes are doubled so the values stay inside the SQL literals. When
    ''' both are present, the two UPDATE statements go as one batch separated by a line break.
    ''' </summary>
    Private Sub UpdateOrderBill()
        Dim strSQL As String
        If objHBill.OrderBillID > 0 Then
            strSQL = ""
            If objCustomer.CustomerNo.Length > 0 Then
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
    ''' Duplicates a stored house bill under another order bill and returns the new HBillID, or -1
    ''' if the load or save fails. It gives the copy a fresh making date and person, a new
    ''' MasterCode and status type 0, clears the profit and the stock code, and marks every part NEW
    ''' so that SaveToDB takes its insert path.
    ''' </summary>
    Public Function CopyHBLAll(ByVal lHBillID As Int32, ByVal lOrderBillID As Int32) As Int32
        If LoadFromDB(lHBillID) Then
            objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objHBill.OrderBillID = lOrderBillID
            objHBill.MakingDate = VB.Now
            objHBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            ' If this yields "" and lOrderBillID is below 1, SaveToDB's call to SetFlowNo fills in
            ' the code instead.
            objHBill.MasterCode = GetNextMasterCode(lOrderBillID)
            objHBill.StatusHBillType = 0
            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objProfit.ClearData((False))
            objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objStock.StockCode = ""
            objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            objVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SC_STATUS_NEW
            If SaveToDB() Then
                CopyHBLAll = objHBill.HBillID
            Else
                CopyHBLAll = -1
            End If
        Else
            CopyHBLAll = -1
        End If
    End Function

    ''' <summary>
    ''' Only an empty MasterCode is replaced, so a code already set, for example by CopyHBLAll, is
    ''' kept. The new number depends on the vessel voyage's AirSeaType and ImExType.
    ''' </summary>
    Private Sub SetFlowNo()
        If objHBill.MasterCode.Length = 0 Then
            objHBill.MasterCode = GetBillFlowNo(G_objService, "", 1, objVslvoyage.AirSeaType, objVslvoyage.ImExType, 1, "")
        End If
    End Sub

End Class
