''' <summary>
''' Holds one order bill together with fifteen dependent part objects and loads, saves, clears and
''' copies them as one unit. SetService must run first with a connected server, because it stores
''' the server in G_objService and hands it to every part, and all database work goes through it.
''' LoadFromDB reads the order bill and then each part by the keys the order bill holds. SaveToDB
''' inserts or updates depending on the order bill's own status. The Copy functions reload a source
''' bill, reset or keep selected fields, mark the parts AddNew and save a duplicate.
''' </summary>
Public Class SvcCBWholeBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Last error text. LoadFromDB and LoadDataFromDB append to it, while SaveToDB and
    ''' CopyLoadOrderBill overwrite it, so clear it through ErrorMessage before a load if only that
    ''' call's text is wanted.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Root part: its status alone picks SaveToDB's insert or update path, and its ...ID fields are
    ''' the keys every other part is loaded by and, after an insert, saved under.
    ''' </summary>
    Private objOrderBill As SvcOrderBill            '提单
    Private objCargoName As SvcOrderCargoName       '货名
    Private objCustom As SvcOrderCustom             '报关信息
    Private objCustomer As SvcOrderCustomer         '客户信息
    ''' <summary>
    ''' Its FeeWeightCount is filled by CheckFeeWT at the start of every SaveToDB when it is below
    ''' 0.001.
    ''' </summary>
    Private objQuantity As SvcOrderQuantity         '数量／费用吨
    ''' <summary>
    ''' Same type as objQuantity but a separate instance: loaded from OrderSubQtyID and saved with a
    ''' last argument of 1, where objQuantity uses 0.
    ''' </summary>
    Private objSubQty As SvcOrderQuantity           '分提单的件数
    ''' <summary>
    ''' After an insert, its default exchange rates may be reset from the shipping date, depending
    ''' on a system value.
    ''' </summary>
    Private objProfit As SvcOrderProfit             '利润
    Private objShipper As SvcOrderShipper           '托运人
    ''' <summary>
    ''' On insert, when AirSeaType is 1, its MBLWeightCount is taken from objQuantity's fee weight.
    ''' </summary>
    Private objAir As SvcOrderAir                   '空运
    Private objSea As SvcOrderSea                   '海运
    Private objPort As SvcOrderPort                 '海运内运
    Private objDanger As SvcOrderDanger             '危险物品
    Private objStock As SvcOrderStock               '仓储
    Private objDisVslvoyage As SvcDisVslvoyage    '中转船期
    ''' <summary>
    ''' Loaded when the order bill's HBillID is positive and cleared otherwise; on update it is
    ''' saved only in the positive case, though its MBLCode may still be filled from DRCode.
    ''' </summary>
    Private objHBill As SvcHBill                    '分提单
    ''' <summary>
    ''' On update it is saved only when the order bill's TruckBillID is positive.
    ''' </summary>
    Private objTruck As SvcTruckBill                '拖卡服务

    ''' <summary>
    ''' Each read-only accessor returns one part object created in New; none of these fields is
    ''' reassigned afterwards, so the object a caller gets stays the one that LoadFromDB fills and
    ''' SaveToDB writes.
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
    ''' Combined status for the whole bill. If the order bill is AddNew, that is returned no matter
    ''' what the parts hold, matching SaveToDB, which also keys on the order bill. Otherwise the
    ''' result is Modified when any of the sixteen objects, order bill included, is Modified.
    ''' Example: order bill Empty and only objTruck Modified gives Modified.
    ''' </summary>
    Public Overloads Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        'objSt : 对象状态,
        '        SysStatusEmpty,        '空状态
        '        SysStatusAddNew,       '新增状态
        '        SysStatusModified,     '修改状态
        Get
            If objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew Then
                ObjStatus = objOrderBill.ObjStatus
            Else
                Dim bModify As Boolean
                bModify = False
                If objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objSea.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                If objTruck.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified Then
                    bModify = True
                End If
                ' Only Modified counts here; parts that are AddNew or Empty leave the result
                ' Empty.
                If bModify Then
                    ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
                Else
                    ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusEmpty
                End If
            End If
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The value is pushed to the parts only when it differs from the order bill's status.
            ' If the order bill already has Value, the parts keep their own status. For example,
            ' setting Modified while the order bill is Modified leaves an Empty objTruck Empty.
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
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    Public Sub New()
        MyBase.New()

        ' Every part must exist before ClearData runs, since ClearData calls into all sixteen; the
        ' two quantity fields are distinct instances of the same type.
        objOrderBill = New SvcOrderBill
        objCargoName = New SvcOrderCargoName
        objCustom = New SvcOrderCustom
        objCustomer = New SvcOrderCustomer
        objQuantity = New SvcOrderQuantity()
        objSubQty = New SvcOrderQuantity()
        objProfit = New SvcOrderProfit()
        objShipper = New SvcOrderShipper()
        objAir = New SvcOrderAir()
        objSea = New SvcOrderSea()
        objPort = New SvcOrderPort()
        objDanger = New SvcOrderDanger()
        objStock = New SvcOrderStock()
        objDisVslvoyage = New SvcDisVslvoyage
        objHBill = New SvcHBill()
        objTruck = New SvcTruckBill()

        ' Leaves every part cleared, but no service is set yet, so SetService must still be called
        ' before any database method.
        ClearData()
    End Sub
    ''' <summary>
    ''' Accepts only a connected server. On False nothing is stored and the parts keep whatever
    ''' service they had before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        'objSvc： 外部联结
        If objSvc.DB_IsConnect = True Then
            ' G_objService is what SaveToDB, SetDefaultNew, GetPortNameE, CheckFeeWT and the Copy
            ' functions all read.
            G_objService = objSvc
            ' Must follow the assignment, because it hands the just-stored G_objService to each
            ' part.
            SetServiceOther()
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' Loads the order bill and its parts for the given key. Any failure with a non-negative key
    ''' clears every part and appends the current error text to strErrorMsg, so a failed load does
    ''' not leave the previous bill in memory. That covers a lost connection, a failed order-bill
    ''' load and a runtime error.
    ''' </summary>
    Public Function LoadFromDB(ByVal lOrderBillKey As Int32) As Boolean
        'Purpose        '得到订舱信息(分提单由业务生成)
        '              '得到后得到分提单信息 lKey为订舱单主健
        Dim bFlag As Boolean

        On Error GoTo L1
        ' Only negative keys are rejected here, and they return without clearing data or touching
        ' strErrorMsg; a key of 0 goes on to LoadDataFromDB.
        If lOrderBillKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        bFlag = False
        If G_objService.DB_IsConnect Then
            bFlag = Me.LoadDataFromDB(lOrderBillKey)
            If bFlag = True Then
                bFlag = True
            Else
                ' A False from LoadDataFromDB takes the same cleanup path as a runtime error.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' On success strErrorMsg is left as it was.
        LoadFromDB = bFlag
        Exit Function
L1:
        Me.ClearData()
        ' ErrorToString() with no argument gives the current error's text; it is added to any
        ' message already set, such as the connection message.
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Inserts or updates the whole bill, choosing by objOrderBill's status rather than by the
    ''' combined ObjStatus property. The insert path returns True only when the order bill itself
    ''' saved. The update path returns True once every part save has been called; the parts' own
    ''' return values are not consulted.
    ''' </summary>
    Public Function SaveToDB() As Boolean
     ' Runs first so that a missing fee weight is filled before objQuantity is saved and before
     ' AfterSaveNew can copy it to the air part.
     CheckFeeWT()
        If objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew Then
            ' Insert path: the order bill is saved first, and AfterSaveNew then relies on the part
            ' keys the order bill holds afterwards (OrderCargoNameID and the rest) to write each
            ' part.
            If objOrderBill.SaveToDB(-1) Then
                ' The order's SalesNo goes to the house bill only when the house bill is linked,
                ' SalesNo is non-empty and BLSalesNo is empty, so an existing BLSalesNo is never
                ' overwritten. AfterSaveNew then persists it.
                If objOrderBill.HBillID > 0 And objOrderBill.SalesNo.Length > 0 And objHBill.BLSalesNo.Length = 0 Then
                    objHBill.BLSalesNo = objOrderBill.SalesNo
                End If
                Call AfterSaveNew()
                ' The exchange-rate default is applied only when the system value
                ' DFUPDATEPROFITLOADCLASS reads through Val as greater than 0; anything Val reads
                ' as 0 or less skips the call.
                If Val(G_objService.DB_GetSystemValue(CalvoBex.SysConst.SystemValueConstants.DFUPDATEPROFITLOADCLASS)) > 0 Then
                    objProfit.SetDefExchByETD(objProfit.OrderProfitID, objOrderBill.ShippingDate)
                End If

                ' The refresh procedure gets 0 after an insert and 1 after an update, with the
                ' same order bill key and other arguments.
                Call ExecProcedure(G_objService, CalvoBex.SysConst.RefreshTypeConstants.REFRESHCBHBLLIST, 0, objOrderBill.OrderBillID, -1, "", "")
                SaveToDB = True
            Else
                ' On a failed insert the function result is never assigned, so it returns False
                ' and both AfterSaveNew and the refresh are skipped.
                strErrorMsg = objOrderBill.ErrorMessage
            End If
        Else

            ' Update path with a house bill: the sales number is carried over under the same rule
            ' as on insert, and the house bill is saved before the order bill.
            If objOrderBill.HBillID > 0 Then
                If objOrderBill.SalesNo.Length > 0 And objHBill.BLSalesNo.Length = 0 Then
                    objHBill.BLSalesNo = objOrderBill.SalesNo
                End If
                objHBill.SaveToDB(-1)
            Else
                ' Without a linked house bill, DRCode and the house bill's MBLCode are filled from
                ' each other, whichever is empty. Example: MBLCode "" and DRCode "D1" gives
                ' MBLCode "D1", and DRCode stays "D1".
                If objHBill.MBLCode = "" Then
                    objHBill.MBLCode = objOrderBill.DRCode
                End If
                If objOrderBill.DRCode = "" Then
                    objOrderBill.DRCode = objHBill.MBLCode
                End If

            End If

            ' The order bill is saved before its parts, and each part save below receives its
            ' OrderBillID as the owner key.
            objOrderBill.SaveToDB(-1)

            ' Every part save here uses first argument 0 and the owner key, the same call shape
            ' AfterSaveNew uses.
            objCargoName.SaveToDB(0, objOrderBill.OrderBillID)

            objCustom.SaveToDB(0, objOrderBill.OrderBillID)

            objCustomer.SaveToDB(0, objOrderBill.OrderBillID)

            ' The two quantity saves differ only in the last argument: 0 for objQuantity and 1 for
            ' objSubQty, matching AfterSaveNew.
            objQuantity.SaveToDB(0, objOrderBill.OrderBillID, 0)

            objSubQty.SaveToDB(0, objOrderBill.OrderBillID, 1)

            objProfit.SaveToDB(0, objOrderBill.OrderBillID)

            objShipper.SaveToDB(0, objOrderBill.OrderBillID)

            objAir.SaveToDB(0, objOrderBill.OrderBillID)

            objSea.SaveToDB(0, objOrderBill.OrderBillID)

            ' When the order bill has no truck bill, the truck part is not written.
            If objOrderBill.TruckBillID > 0 Then
                objTruck.SaveToDB(0, objOrderBill.OrderBillID)
            End If

            ' CheckPort gets the port and transfer-voyage parts before either is saved, so
            ' whatever it sets on them is written by the next two saves.
            Call CheckPort(objPort, objDisVslvoyage)

            Me.objDisVslvoyage.SaveToDB(0, objOrderBill.OrderBillID)

            objPort.SaveToDB(0, objOrderBill.OrderBillID)

            objDanger.SaveToDB(0, objOrderBill.OrderBillID)

            objStock.SaveToDB(0, objOrderBill.OrderBillID)


            Call ExecProcedure(G_objService, CalvoBex.SysConst.RefreshTypeConstants.REFRESHCBHBLLIST, 1, objOrderBill.OrderBillID, -1, "", "")
            SaveToDB = True
        End If

        Return SaveToDB
    End Function
    ''' <summary>
    ''' Two copy modes. With bNewOBL True it reloads the source bill and marks every part AddNew, so
    ''' the next SaveToDB takes the insert path. With False it copies selected content into the
    ''' current, already stored bill. A missing or non-positive key falls back to the current
    ''' OrderBillID; for example, CopyFromDB(True) on loaded bill 57 uses 57. If that is also 0 or
    ''' less, it returns False.
    ''' </summary>
    Public Function CopyFromDB(ByVal bNewOBL As Boolean, Optional ByVal lBillKey As Integer = -1) As Boolean
        If lBillKey <= 0 Then lBillKey = objOrderBill.OrderBillID
        If lBillKey <= 0 Then
            CopyFromDB = False
            Exit Function
        End If
        If bNewOBL = True Then
            ' LoadFromDB replaces the current contents, and on failure it has already cleared
            ' every part.
            If Me.LoadFromDB(lBillKey) Then
                Call CopyNewOrderBill()
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        Else
            ' In this mode the current bill is the target, and lBillKey names only the source.
            CopyFromDB = CopyLoadOrderBill(lBillKey)
        End If
    End Function
    ''' <summary>
    ''' Loads the order bill by key and then each part by the ID the order bill carries. Only the
    ''' order bill's load decides the result; the parts' loads are called without checking theirs. A
    ''' runtime error appends text to strErrorMsg and returns False, which LoadFromDB then turns
    ''' into a full clear.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lOrderBillKey As Int32) As Boolean
        Dim bFlag As Boolean

        On Error GoTo L0
        bFlag = False
        ' If the order bill is not found, the parts still hold their previous contents at this
        ' point; LoadFromDB clears them afterwards.
        If objOrderBill.LoadFromDB(lOrderBillKey) = True Then
            objCargoName.LoadFromDB(objOrderBill.OrderCargoNameID)

            objCustom.LoadFromDB(objOrderBill.OrderCustomID)

            objCustomer.LoadFromDB(objOrderBill.OrderCustomerID)

            objQuantity.LoadFromDB(objOrderBill.OrderQuantityID)
            ' objSubQty is read from OrderSubQtyID, a different key from objQuantity's.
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

            ' With HBillID 0 or less the house-bill part is cleared, so no house-bill data from an
            ' earlier load stays attached to this bill.
            If objOrderBill.HBillID > 0 Then
                objHBill.LoadFromDB(objOrderBill.HBillID)
            Else
                objHBill.ClearData(False)
            End If

            bFlag = True
        Else
            LoadDataFromDB = bFlag
            Exit Function
        End If

        LoadDataFromDB = bFlag
        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Calls ClearData(False) on all sixteen objects and sets no status, unlike CopyNewOrderBill,
    ''' which sets AddNew and uses ClearData(True). A part added to the class needs a call here too.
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
    ''' Fills defaults for a new bill from login parameters and system values. With ImExType 1 the
    ''' login port becomes the delivery port and the default shipper text goes to Consignee. Any
    ''' other ImExType uses the loading port and Shipper instead. Notifier, stock note, house-bill
    ''' note and payment-mode name are set on both branches. G_objService is read, so SetService
    ''' must have succeeded first.
    ''' </summary>
    Public Sub SetDefaultNew(ByVal lDefType As Int32)
        'Purpose        :装载新建订舱单的默认值／
        'Remark        :不同格式订舱单，调入的数据值也不同
        If objOrderBill.ImExType = 1 Then
            ' The port name is looked up from the login port number through GetPortNameE.
            objPort.DeliveryPortNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.PORTNO)
            objPort.DeliveryPortName = GetPortNameE(objPort.DeliveryPortNo)
            objOrderBill.MBLNote = G_objService.DB_GetSystemValue(CalvoBex.SysConst.SystemValueConstants.DFBLNOTE)
            objShipper.Consignee = GetDefShipper(G_objService)
            objShipper.Notifier = G_objService.DB_GetSystemValue(CalvoBex.SysConst.SystemValueConstants.DFNOTIFIER)
        Else
            objPort.LoadingPortNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.PORTNO)
            objPort.LoadingPortName = GetPortNameE(objPort.LoadingPortNo)
            objOrderBill.MBLNote = G_objService.DB_GetSystemValue(CalvoBex.SysConst.SystemValueConstants.DFSHIPPINGNOTE)
            objShipper.Shipper = GetDefShipper(G_objService)
            objShipper.Notifier = G_objService.DB_GetSystemValue(CalvoBex.SysConst.SystemValueConstants.DFNOTIFIER)
        End If
        objStock.StockNote = G_objService.DB_GetSystemValue(CalvoBex.SysConst.SystemValueConstants.DFSTOCKNOTE)
        objHBill.HBillNote = G_objService.DB_GetSystemValue(CalvoBex.SysConst.SystemValueConstants.DFHBLNOTE)
        ' The name is derived from MstPayModeType as already held by the order bill, so that type
        ' must be set before this call.
        objOrderBill.MstPayModeName = G_objService.CO_ConvertToString(CalvoBex.SysConst.AllConstants.SHPAYMODETYPECONST, objOrderBill.MstPayModeType)
    End Sub
    ''' <summary>
    ''' Passes the same server to all sixteen objects. A new part field needs a line here, as well
    ''' as in New, ClearData, ObjStatus, LoadDataFromDB, SaveToDB and CopyNewOrderBill.
    ''' </summary>
    Private Sub SetServiceOther()
        objOrderBill.SetService(G_objService)                'SetService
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
    ''' Runs after the order bill's insert has succeeded. For each part whose key the saved order
    ''' bill carries (greater than 0), it copies that key into the part, marks it Modified and saves
    ''' it under the new OrderBillID, so the part is written onto that row. A part whose key is 0 or
    ''' less is not saved here. The stock, port and other parts follow the same steps; only air,
    ''' truck and house bill add extra work.
    ''' </summary>
    Private Sub AfterSaveNew()
        Dim bFlag As Boolean
        Dim objHBillTemp As SvcHBill
        Dim objTruckTemp As SvcTruckBill

        If objOrderBill.OrderCargoNameID > 0 Then
            objCargoName.OrderCargoNameID = objOrderBill.OrderCargoNameID
            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objCargoName.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        If objOrderBill.OrderCustomID > 0 Then
            objCustom.OrderCustomID = objOrderBill.OrderCustomID
            objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objCustom.SaveToDB(0, objOrderBill.OrderBillID)
        End If
        If objOrderBill.OrderCustomerID > 0 Then
            objCustomer.OrderCustomerID = objOrderBill.OrderCustomerID
            objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objCustomer.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        If objOrderBill.OrderQuantityID > 0 Then
            objQuantity.OrderQuantityID = objOrderBill.OrderQuantityID
            objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objQuantity.SaveToDB(0, objOrderBill.OrderBillID, 0)
        End If

        If objOrderBill.OrderSubQtyID > 0 Then
            ' The sub-quantity key goes into OrderQuantityID, the same property the main quantity
            ' uses; the last save argument, 1, is what differs.
            objSubQty.OrderQuantityID = objOrderBill.OrderSubQtyID
            objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objSubQty.SaveToDB(0, objOrderBill.OrderBillID, 1)
        End If

        If objOrderBill.OrderShipperID > 0 Then
            objShipper.OrderShipperID = objOrderBill.OrderShipperID
            objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objShipper.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        If objOrderBill.OrderAirID > 0 Then
            objAir.OrderAirID = objOrderBill.OrderAirID
            objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            ' When AirSeaType is 1, the air part's MBLWeightCount takes the fee weight, which
            ' CheckFeeWT may have just computed.
            If objOrderBill.AirSeaType = 1 Then '补
                objAir.MBLWeightCount = objQuantity.FeeWeightCount
            End If
            bFlag = objAir.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        If objOrderBill.OrderPortID > 0 Then
            objPort.OrderPortID = objOrderBill.OrderPortID
            objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objPort.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        If objOrderBill.OrderDangerID > 0 Then
            objDanger.OrderDangerID = objOrderBill.OrderDangerID
            objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objDanger.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        If objOrderBill.OrderStockID > 0 Then
            objStock.OrderStockID = objOrderBill.OrderStockID
            objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objStock.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        If objOrderBill.OrderDisVslvoyageID > 0 Then
            objDisVslvoyage.OrderDisVslvoyageID = objOrderBill.OrderDisVslvoyageID
            objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objDisVslvoyage.SaveToDB(0, objOrderBill.OrderBillID)
        End If


        If objOrderBill.OrderSeaID > 0 Then
            objSea.OrderSeaID = objOrderBill.OrderSeaID
            objSea.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objSea.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        If objOrderBill.OrderProfitID > 0 Then
            objProfit.OrderProfitID = objOrderBill.OrderProfitID
            objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objProfit.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        ' The stored truck-bill row supplies TruckBillCode, TkContainerChar, TkContainerCode and
        ' TkSealCode, replacing the in-memory values before the save. If that load fails, the
        ' in-memory values are kept.
        If objOrderBill.TruckBillID > 0 Then
            objTruckTemp = New SvcTruckBill
            objTruckTemp.SetService(G_objService)
            If objTruckTemp.LoadFromDB(objOrderBill.TruckBillID) Then
                objTruck.TruckBillCode = objTruckTemp.TruckBillCode
                objTruck.TkContainerChar = objTruckTemp.TkContainerChar
                objTruck.TkContainerCode = objTruckTemp.TkContainerCode
                objTruck.TkSealCode = objTruckTemp.TkSealCode
            End If
            ' The truck part is then tied to this order bill and its house bill, whatever the load
            ' returned.
            objTruck.TruckBillID = objOrderBill.TruckBillID
            objTruck.OrderBillID = objOrderBill.OrderBillID
            objTruck.HBillID = objOrderBill.HBillID
            objTruck.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
            bFlag = objTruck.SaveToDB(0, objOrderBill.OrderBillID)
        End If

        ' The stored house-bill row is read into a separate object so its keys can be copied into
        ' objHBill while the other in-memory edits stay. BLCode, HDepNo, MasterCode and HBarCode
        ' are taken from the stored row only where objHBill's own value is empty.
        objHBillTemp = New SvcHBill
        objHBillTemp.SetService(G_objService)
        ' Only when the saved order bill carries a house-bill key; otherwise this method does not
        ' save objHBill.
        If objOrderBill.HBillID > 0 Then
            bFlag = objHBillTemp.SetService(G_objService)
            ' If the stored house bill cannot be loaded, objHBill is not saved.
            If objHBillTemp.LoadFromDB(objOrderBill.HBillID) Then

                objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
                objHBill.HBillID = objOrderBill.HBillID
                ' OrderBillID and every part key come from the stored house-bill row, not from
                ' objOrderBill.
                objHBill.OrderBillID = objHBillTemp.OrderBillID
                objHBill.OrderCargoNameID = objHBillTemp.OrderCargoNameID
                objHBill.OrderCustomID = objHBillTemp.OrderCustomID
                objHBill.OrderProfitID = objHBillTemp.OrderProfitID
                objHBill.OrderCustomerID = objHBillTemp.OrderCustomerID
                objHBill.OrderQuantityID = objHBillTemp.OrderQuantityID
                objHBill.OrderSubQtyID = objHBillTemp.OrderSubQtyID
                objHBill.OrderAirID = objHBillTemp.OrderAirID
                objHBill.OrderShipperID = objHBillTemp.OrderShipperID
                objHBill.OrderPortID = objHBillTemp.OrderPortID
                objHBill.TruckBillID = objHBillTemp.TruckBillID
                objHBill.OrderDangerID = objHBillTemp.OrderDangerID
                objHBill.OrderStockID = objHBillTemp.OrderStockID
                objHBill.OrderDisVslvoyageID = objHBillTemp.OrderDisVslvoyageID
                objHBill.OrderVslvoyageID = objHBillTemp.OrderVslvoyageID
                objHBill.OrderHBLOpID = objHBillTemp.OrderHBLOpID

                objHBill.TruckBillID = objHBillTemp.TruckBillID

                If objHBill.BLCode = "" Then
                    objHBill.BLCode = objHBillTemp.BLCode
                End If
                If objHBill.HDepNo.Length = 0 Then
                    objHBill.HDepNo = objHBillTemp.HDepNo
                End If

                If objHBill.MasterCode = "" Then
                    objHBill.MasterCode = objHBillTemp.MasterCode
                End If
                If objHBill.HBarCode.Length = 0 Then
                    objHBill.HBarCode = objHBillTemp.HBarCode
                End If

                bFlag = objHBill.SaveToDB(-1)

            End If

        End If
    End Sub
    ''' <summary>
    ''' Used by CopyFromDB right after a successful LoadFromDB. Every one of the sixteen objects
    ''' gets AddNew and then ClearData(True), in that order. A part added to the class needs the
    ''' same pair of calls here.
    ''' </summary>
    Private Sub CopyNewOrderBill()
        objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objOrderBill.ClearData(True)
        objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objCargoName.ClearData(True)
        objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objCustom.ClearData(True)
        objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objCustomer.ClearData(True)
        objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objQuantity.ClearData(True)
        objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objSubQty.ClearData(True)
        objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objProfit.ClearData(True)
        objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objShipper.ClearData(True)
        objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objAir.ClearData(True)
        objSea.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objSea.ClearData(True)
        objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objPort.ClearData(True)
        objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objDanger.ClearData(True)
        objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objStock.ClearData(True)
        objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objDisVslvoyage.ClearData(True)
        objHBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objHBill.ClearData(True)
        objTruck.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
        objTruck.ClearData(True)
    End Sub
    ''' <summary>
    ''' Copies content from another stored bill into the current bill while keeping the current
    ''' bill's keys. It returns False with a message when the order bill is AddNew, or when the
    ''' source cannot be loaded. Ten header fields of the order bill are copied. Seven parts are
    ''' filled from the source's keys and then get back their own key and a Modified status, so the
    ''' next SaveToDB updates the current rows. Quantities, profit, air, sea, stock, house bill and
    ''' truck are left unchanged.
    ''' </summary>
    Private Function CopyLoadOrderBill(ByVal lFromOBLID As Integer) As Boolean
        Dim objOrderBill1 As SvcOrderBill
        Dim lKeyTemp As Integer

        If objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew Then
            strErrorMsg = "当前状态不能为新增状态!"
            CopyLoadOrderBill = False
            Exit Function
        End If

        ' A separate order-bill object is used so the current objOrderBill keeps its own key and
        ' status.
        objOrderBill1 = New SvcOrderBill
        objOrderBill1.SetService(G_objService)
        ' A source that cannot be loaded leaves the current bill unchanged.
        If objOrderBill1.LoadFromDB(lFromOBLID) = False Then
            strErrorMsg = "未找到对应拷贝内容!"
            CopyLoadOrderBill = False
            Exit Function
        End If

        '事实上新的OrderBill对象不应有这么多的数据

        objOrderBill.AgentNo = objOrderBill1.AgentNo
        objOrderBill.CarrierNo = objOrderBill1.CarrierNo
        objOrderBill.DepartmentNo = objOrderBill1.DepartmentNo '保持不变
        objOrderBill.DRCode = objOrderBill1.DRCode '保持不变
        objOrderBill.LinerNo = objOrderBill1.LinerNo
        objOrderBill.OPNo = objOrderBill1.OPNo
        objOrderBill.OrderAgentNo = objOrderBill1.OrderAgentNo
        objOrderBill.SalesNo = objOrderBill1.SalesNo
        objOrderBill.SubPayModeType = objOrderBill1.SubPayModeType
        objOrderBill.TransModeType = objOrderBill1.TransModeType

        ' Pattern for each part: remember the current key, let CopyFromDB overwrite the part from
        ' the source key, then restore the key. Example: current cargo-name key 12 and source key
        ' 40 leave the part holding source 40's content under key 12.
        lKeyTemp = objCargoName.OrderCargoNameID
        objCargoName.CopyFromDB(objOrderBill1.OrderCargoNameID)
        objCargoName.OrderCargoNameID = lKeyTemp
        objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified

        lKeyTemp = objCustom.OrderCustomID
        objCustom.CopyFromDB(objOrderBill1.OrderCustomID)
        objCustom.OrderCustomID = lKeyTemp
        objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified

        lKeyTemp = objCustomer.OrderCustomerID
        objCustomer.CopyFromDB(objOrderBill1.OrderCustomerID)
        objCustomer.OrderCustomerID = lKeyTemp
        objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified

        lKeyTemp = objShipper.OrderShipperID
        objShipper.CopyFromDB(objOrderBill1.OrderShipperID)
        objShipper.OrderShipperID = lKeyTemp
        objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified

        lKeyTemp = objPort.OrderPortID
        objPort.CopyFromDB(objOrderBill1.OrderPortID)
        objPort.OrderPortID = lKeyTemp
        objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified

        lKeyTemp = objDanger.OrderDangerID
        objDanger.CopyFromDB(objOrderBill1.OrderDangerID)
        objDanger.OrderDangerID = lKeyTemp
        objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
        lKeyTemp = objDisVslvoyage.OrderDisVslvoyageID
        objDisVslvoyage.CopyFromDB(objOrderBill1.OrderDisVslvoyageID)
        objDisVslvoyage.OrderDisVslvoyageID = lKeyTemp
        objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified

        CopyLoadOrderBill = True
    End Function


    ''' <summary>
    ''' Looks up a port number in the port maintenance data and returns the first of the two name
    ''' outputs. strNameE starts empty, so the result stays empty if the search does not set it.
    ''' </summary>
    Private Function GetPortNameE(ByVal strPortNo As String) As String
        Dim strNameE, strNameC As String
        strNameE = ""
        strNameC = ""
        G_objService.MT_ExactSearch(CalvoBex.SysConst.MaintainTypeConstants.PORTTYPE, strPortNo, "", strNameE, strNameC)
        Return strNameE
    End Function
    ''' <summary>
    ''' Fills the fee weight only when it is below 0.001, that is, treated as unset; a value already
    ''' set is kept. AirSeaType 1 uses the air fee-weight rule and every other value uses the sea
    ''' rule, both computed from the current weight and volume.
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
    ''' Duplicates order bill lOrderBillID together with its house bills. It loads the source,
    ''' resets operator, codes, vessel, voyage, dates and closing and lock flags, keeps only Package
    ''' and CargoNameC from the quantity, and clears sub-quantity, profit and sea. It then inserts
    ''' the copy through SaveToDB. Returns the new OrderBillID, or -1 when the load or the save
    ''' fails.
    ''' </summary>
    Public Function CopyMBLAll(ByVal lOrderBillID As Integer) As Integer
        Dim strCargoNameC As String
        Dim strPackage As String
        Dim objCBPartBill As SvcCBPartBill
        ' This local objHBill hides the field of the same name inside this function. SaveToDB
        ' still works on the field, while the Delete below uses this separate instance.
        Dim objHBill As SvcHBill
        Dim rsTemp As ADODB.Recordset
        Dim bFlag As Boolean


        If LoadFromDB(lOrderBillID) Then
            ' Marking the reloaded order bill AddNew makes SaveToDB insert. Making date, maker,
            ' department and operator come from the current login.
            objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objOrderBill.MakingDate = Now()
            objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.CURPERSONNO)
            objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.DEPARTMENTNO)
            objOrderBill.OPNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.CURPERSONNO)

            ' Clearing HBillID detaches the copy from the source's house bill before the insert.
            objOrderBill.HBillID = -1
            objOrderBill.DRCode = ""

            '业务号码,订舱单号码
            objOrderBill.OrderBillCode = ""
            objOrderBill.VessleName = ""
            objOrderBill.Voyage = ""
            '船期
            objOrderBill.MBLCloseFlag = 0
            objOrderBill.MBLClosePersonNo = ""
            objOrderBill.MBLCloseDate = "1900-01-01"
            objOrderBill.OverFlag = 0
            objOrderBill.OverPersonNo = ""
            objOrderBill.OverDate = "1900-01-01"
            objOrderBill.StatusOrderBillType = 0
            objOrderBill.SubOrderBillCode = ""
            objOrderBill.ShippingDate = "1900-01-01"
            objOrderBill.ArriveDate = "1900-01-01"
            objOrderBill.LockFeeFlag = 0
            objOrderBill.LockFeePersonNo = ""
            objOrderBill.LockFeeDate = "1900-01-01"

            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew

            objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew

            objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew

            ' The quantity is cleared except Package and CargoNameC, which are held across
            ' ClearData(False) and put back.
            objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            strPackage = objQuantity.Package
            strCargoNameC = objQuantity.CargoNameC
            objQuantity.ClearData(False)
            objQuantity.Package = strPackage
            objQuantity.CargoNameC = strCargoNameC

            objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objSubQty.ClearData(False)

            objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objProfit.ClearData(False)

            objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objSea.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objSea.ClearData(False)
            objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            ' Only the stock code is cleared; the other stock fields travel with the copy.
            objStock.StockCode = ""

            objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew


            objCBPartBill = New SvcCBPartBill
            objCBPartBill.SetService(G_objService)

            objHBill = New SvcHBill
            objHBill.SetService(G_objService)
            bFlag = SaveToDB()
            If bFlag = True Then
                ' If the inserted bill ends up with an HBillID, that house bill is deleted, so the
                ' new order's house bills are the ones the loop below copies.
                If objOrderBill.HBillID > 0 Then
                    objHBill.Delete(objOrderBill.HBillID)
                End If
                ' Every house bill still linked to the source lOrderBillID is copied by CopyHBLAll
                ' onto the new OrderBillID.
                rsTemp = G_objService.DB_ExecSelectSQL("Select HBillID From SvcHBill Where OrderBillID=" & lOrderBillID.ToString, False)
                Do While Not rsTemp.EOF

                    objCBPartBill.CopyHBLAll(rsTemp.Fields("HBillID").Value, objOrderBill.OrderBillID)
                    rsTemp.MoveNext()
                Loop
                ' The return value is the new bill's key, read after SaveToDB has run.
                CopyMBLAll = objOrderBill.OrderBillID
                Exit Function
            End If
        End If
        CopyMBLAll = -1
    End Function
    ''' <summary>
    ''' Like CopyMBLAll, but it keeps DRCode, vessel, voyage, dates and the full quantities, and it
    ''' sets SysInitTruckBill False. After the insert it also renames the new bill and copies the
    ''' source's container rows. Returns the new OrderBillID, or -1 when the load or save fails. The
    ''' local objHBill again hides the field.
    ''' </summary>
    Public Function CopyOBLAllCon(ByVal lOrderBillID As Integer) As Integer
        Dim objConBill As SvcConBill
        Dim objCBPartBill As SvcCBPartBill
        Dim objHBill As SvcHBill
        Dim rsTemp As ADODB.Recordset
        Dim rs As ADODB.Recordset
        Dim rsConBill As ADODB.Recordset
        Dim bFlag As Boolean
        If LoadFromDB(lOrderBillID) Then
            objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objOrderBill.MakingDate = Now()
            objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.CURPERSONNO)
            objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.DEPARTMENTNO)
            objOrderBill.OPNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.CURPERSONNO)
            objOrderBill.HBillID = -1
            objOrderBill.SysInitTruckBill = False
            objOrderBill.StatusOrderBillType = 0
            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objProfit.ClearData(False)
            objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objSea.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objSea.ClearData(False)
            objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objStock.StockCode = ""
            objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objCBPartBill = New SvcCBPartBill
            objCBPartBill.SetService(G_objService)
            objHBill = New SvcHBill
            objHBill.SetService(G_objService)
            objConBill = New SvcConBill
            objConBill.SetService(G_objService)
            bFlag = SaveToDB()
            If bFlag = True Then
                If objOrderBill.HBillID > 0 Then
                    objHBill.Delete(objOrderBill.HBillID)
                End If
                ' The new bill's OrderBillCode becomes the source's trimmed code plus "-1"; for
                ' example, "SH100" becomes "SH100-1". Single quotes are doubled so the code stays
                ' inside the SQL string literal.
                rs = G_objService.DB_ExecSelectSQL("Select OrderBillCode From SvcOrderBill Where OrderBillID=" & lOrderBillID.ToString, False)
                G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set OrderBillCode='" & Replace(G_objService.SB_MyTrim(rs.Fields("OrderBillCode").Value), "'", "''") & "-1' Where OrderBillID=" & objOrderBill.OrderBillID.ToString, False)
                rs.Close()
                rsTemp = G_objService.DB_ExecSelectSQL("Select HBillID From SvcHBill Where OrderBillID=" & lOrderBillID.ToString, False)
                Do While Not rsTemp.EOF

                    ' Here HBillID passes through SB_MyVal before CopyHBLAll, while CopyMBLAll
                    ' passes the field value directly.
                    objCBPartBill.CopyHBLAll(G_objService.SB_MyVal(rsTemp.Fields("HBillID").Value), objOrderBill.OrderBillID)
                    rsTemp.MoveNext()
                Loop
                rsTemp.Close()

                ' Every SvcConBill row of the source is copied field by field to a new row under
                ' the new OrderBillID. HBillID and TruckBillID are taken from the source row
                ' unchanged.
                rsConBill = G_objService.DB_ExecSelectSQL("Select * From SvcConBill Where OrderBillID=" & lOrderBillID.ToString, False)
                Do While Not rsConBill.EOF
                    objConBill.OrderBillID = objOrderBill.OrderBillID
                    objConBill.ContainerTypeNo = G_objService.SB_MyTrim(rsConBill.Fields("ContainerTypeNo").Value)
                    objConBill.ContainerCode = G_objService.SB_MyTrim(rsConBill.Fields("ContainerCode").Value)
                    objConBill.SealCode = G_objService.SB_MyTrim(rsConBill.Fields("SealCode").Value)
                    objConBill.PackingDate = rsConBill.Fields("PackingDate").Value
                    objConBill.TruckCode = G_objService.SB_MyTrim(rsConBill.Fields("TruckCode").Value)
                    objConBill.TotalQty = G_objService.SB_MyVal(rsConBill.Fields("TotalQty").Value)
                    objConBill.TotalWt = G_objService.SB_MyVal(rsConBill.Fields("TotalWt").Value)
                    objConBill.TotalVol = G_objService.SB_MyVal(rsConBill.Fields("TotalVol").Value)
                    objConBill.ConWt = G_objService.SB_MyVal(rsConBill.Fields("ConWt").Value)
                    objConBill.ConBillNote = G_objService.SB_MyTrim(rsConBill.Fields("ConBillNote").Value)

                    objConBill.HBillID = G_objService.SB_MyVal(rsConBill.Fields("HBillID").Value)
                    objConBill.VessleCode = G_objService.SB_MyTrim(rsConBill.Fields("VessleCode").Value)
                    objConBill.CustomCode = G_objService.SB_MyTrim(rsConBill.Fields("CustomCode").Value)
                    objConBill.FullEmptyFlag = G_objService.SB_MyVal(rsConBill.Fields("FullEmptyFlag").Value)
                    objConBill.ConObjNo = G_objService.SB_MyTrim(rsConBill.Fields("ConObjNo").Value)
                    objConBill.EIRCode = G_objService.SB_MyTrim(rsConBill.Fields("EIRCode").Value)
                    objConBill.ConTruckType = G_objService.SB_MyVal(rsConBill.Fields("ConTruckType").Value)
                    objConBill.TruckBillID = G_objService.SB_MyVal(rsConBill.Fields("TruckBillID").Value)
                    objConBill.LoadingAddress = G_objService.SB_MyTrim(rsConBill.Fields("LoadingAddress").Value)
                    objConBill.ConLinkMan = G_objService.SB_MyTrim(rsConBill.Fields("ConLinkMan").Value)
                    objConBill.ConTel = G_objService.SB_MyTrim(rsConBill.Fields("ConTel").Value)
                    objConBill.ConFax = G_objService.SB_MyTrim(rsConBill.Fields("ConFax").Value)
                    ' ClearData(False) follows each save because the same SvcConBill object is
                    ' reused for every row.
                    Call objConBill.SaveToDB(False)
                    objConBill.ClearData(False)
                    rsConBill.MoveNext()
                Loop
                rsConBill.Close()

                CopyOBLAllCon = objOrderBill.OrderBillID
                Exit Function
            End If


        End If
        CopyOBLAllCon = -1
    End Function
    ''' <summary>
    ''' Lighter copy: it applies the same resets as CopyOBLAllCon and also sets TruckBillID to -1.
    ''' No house bills or container rows are copied. Returns the new OrderBillID, or -1.
    ''' </summary>
    Public Function CopyTMSOBLAll(ByVal lOrderBillID As Integer) As Integer

        If LoadFromDB(lOrderBillID) Then
            objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objOrderBill.MakingDate = Now()      '制单时间
            objOrderBill.MakingPersonNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.CURPERSONNO)        '制单人
            objOrderBill.DepartmentNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.DEPARTMENTNO) '制单部门
            objOrderBill.OPNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginConstants.CURPERSONNO)          '操作员

            objOrderBill.HBillID = -1
            objOrderBill.SysInitTruckBill = False
            ' With TruckBillID -1, AfterSaveNew skips the truck part, so the copy is inserted
            ' without a truck bill.
            objOrderBill.TruckBillID = -1
            objOrderBill.StatusOrderBillType = 0
            objCargoName.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objProfit.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objProfit.ClearData(False)
            objShipper.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objSea.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objSea.ClearData(False)
            objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            objStock.StockCode = ""          '仓库编码
            objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusAddNew
            If SaveToDB() Then
                CopyTMSOBLAll = objOrderBill.OrderBillID
                Exit Function
            End If

        End If

        CopyTMSOBLAll = -1
    End Function
End Class
