' Groups a house bill with its component records and linked order bill so they load, save and
' report a combined status as one unit. SetService must run first with a connected server: it
' stores the shared G_objService and passes it to every component, and every database method below
' relies on it. Loading reads the house bill first and then uses the IDs it stores to load each
' component. Saving a new bill saves the components first, copies their IDs onto the house bill
' and then saves it. Each save then recomputes totals and chargeable weight upward: from warehouse
' item rows to the house bill, and from house bills to their order bill.
Imports CalvoBex
Imports LanleTec
Public Class SvcCBPartBill
    Inherits SysBaseCargo


    ''' <summary>
    ''' Backs ErrorMessage. It is never reset at the start of an operation, and several paths append
    ''' with +=, so text from separate failures can run together.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Root component: its ObjStatus decides whether SaveToDB inserts or updates, and it stores the
    ''' IDs that link every other component and the order bill.
    ''' </summary>
    Private objHBill As SvcHBill
    ''' <summary>
    ''' Loaded only when the house bill's OrderBillID is above 0; otherwise it is cleared, so
    ''' callers see an empty order bill rather than stale data.
    ''' </summary>
    Private objOrderBill As SvcOrderBill
    Private objCustom As SvcOrderCustom
    Private objCustomer As SvcOrderCustomer
    ''' <summary>
    ''' Main quantity record, linked through the house bill's OrderQuantityID.
    ''' </summary>
    Private objQuantity As SvcOrderQuantity
    ''' <summary>
    ''' Second quantity record, linked through OrderSubQtyID. This is the row
    ''' MakeCalculateInMainToHBL overwrites with warehouse totals, and the row MakeCalculateHBLToOBL
    ''' sums across the house bills of one order bill.
    ''' </summary>
    Private objSubQty As SvcOrderQuantity
    ''' <summary>
    ''' Third quantity record, linked through the house bill's OrderCusQtyID.
    ''' </summary>
    Private objCusQty As SvcOrderQuantity
    Private objAir As SvcOrderAir
    Private objSea As SvcOrderSea
    Private objPort As SvcOrderPort
    Private objStock As SvcOrderStock
    Private objCargoName As SvcOrderCargoName
    Private objProfit As SvcOrderProfit
    Private objShipper As SvcOrderShipper
    Private objDisVslvoyage As SvcOrderDisVslvoyage

    ''' <summary>
    ''' The read-only accessors below hand out the component objects held in the fields. Callers
    ''' fill or edit those objects before SaveToDB writes them.
    ''' </summary>
    Public ReadOnly Property Obj_HBill() As SvcHBill
        Get
            Return objHBill
        End Get
    End Property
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


    Public ReadOnly Property Obj_Stock() As SvcOrderStock
        Get
            Return objStock
        End Get
    End Property

    Public ReadOnly Property Obj_CusQty() As SvcOrderQuantity
        Get
            Return objCusQty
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
    Public ReadOnly Property Obj_DisVslvoyage() As SvcOrderDisVslvoyage
        Get
            Return objDisVslvoyage
        End Get
    End Property


    ''' <summary>
    ''' Combined status. If the house bill is EmptyNew, the whole unit is EmptyNew. Otherwise the
    ''' unit is Changed if the house bill or any component tested below is Changed, and Saved in
    ''' every other case, including Readed. For example, with only objPort Changed the getter
    ''' returns Changed.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ' A new house bill short-circuits the check, because its components have no saved rows
            ' to compare against.
            If objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_EmptyNew Then
                ObjStatus = objHBill.ObjStatus
            Else
                Dim bWithChange As Boolean
                bWithChange = False
                If objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objCargoName.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objCustom.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objCustomer.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objQuantity.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objSubQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objAir.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objSea.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objPort.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objStock.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objCusQty.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objProfit.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objShipper.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If objDisVslvoyage.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed Then bWithChange = True
                If bWithChange Then
                    ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Changed
                Else
                    ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Saved
                End If


            End If
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Propagation is guarded by the house bill's own status: if it already equals value,
            ' none of the listed components are updated, even if they hold a different status.
            If objHBill.ObjStatus <> value Then
                objHBill.ObjStatus = value
                objCustom.ObjStatus = value
                objCustomer.ObjStatus = value
                objQuantity.ObjStatus = value
                objSubQty.ObjStatus = value
                objAir.ObjStatus = value
                objSea.ObjStatus = value
                objPort.ObjStatus = value
                objStock.ObjStatus = value
                objCusQty.ObjStatus = value
                objProfit.ObjStatus = value
                objCargoName.ObjStatus = value
                objShipper.ObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Every component is created here, so the fields are never Nothing after construction.
    ''' ClearData then puts them all in their empty state.
    ''' </summary>
    Public Sub New()
        objHBill = New SvcHBill
        objOrderBill = New SvcOrderBill
        objCustom = New SvcOrderCustom
        objCustomer = New SvcOrderCustomer
        objQuantity = New SvcOrderQuantity
        objSubQty = New SvcOrderQuantity
        objCusQty = New SvcOrderQuantity
        objAir = New SvcOrderAir
        objSea = New SvcOrderSea
        objPort = New SvcOrderPort
        objStock = New SvcOrderStock
        objCargoName = New SvcOrderCargoName
        objProfit = New SvcOrderProfit
        objShipper = New SvcOrderShipper
        objDisVslvoyage = New SvcOrderDisVslvoyage

        Call ClearData()
    End Sub


    ''' <summary>
    ''' Returns False and changes nothing when the server is not connected. On success the same
    ''' server object is shared by this instance and all of its components.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Call SetServiceOther()
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Loads the whole unit by house bill ID. On any failure, all components are cleared, so a
    ''' failed load never leaves a partly filled object.
    ''' </summary>
    Public Function LoadFromDB(ByVal lMyHBillID As Int32) As Boolean
        LoadFromDB = False
        On Error GoTo Error_Handle

        ' Only negative IDs are rejected here; 0 passes through, and the outcome then depends on
        ' whether the house bill load finds a row.
        If lMyHBillID < 0 Then
            strErrorMsg = "数据不存在,lMyHBillID不能小于0"
            Return False
        End If

        If G_objService.DB_IsConnect Then

            If LoadDataFromDB(lMyHBillID) Then
                LoadFromDB = True
            Else
                GoTo Error_Handle
            End If
        Else

            strErrorMsg = "链接数据库失败!"
            GoTo Error_Handle
        End If

        Exit Function
' Reached by an explicit GoTo or by a runtime error. ErrorToString is appended to any message
' already set, such as the connection message.
Error_Handle:
        Call ClearData()
        strErrorMsg += ErrorToString
        Return False

    End Function


    ''' <summary>
    ''' Returns True unless some step sets it to False or jumps to Error_Handle. Runtime errors also
    ''' land at Error_Handle, which returns False without adding any message.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        SaveToDB = True
        On Error GoTo Error_Handle

        ' New bill: every component must be saved before the house bill, because the house bill
        ' needs their generated IDs. Components saved before a failing step stay saved; nothing
        ' here reverses them.
        If objHBill.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_EmptyNew Then

            If objCargoName.SaveToDB = False Then
                strErrorMsg = objCargoName.ErrorMessage
                GoTo Error_Handle
            End If

            If objCustom.SaveToDB = False Then
                strErrorMsg = objCustom.ErrorMessage
                GoTo Error_Handle
            End If

            If objCustomer.SaveToDB = False Then
                strErrorMsg = objCustomer.ErrorMessage
                GoTo Error_Handle
            End If

            If objQuantity.SaveToDB = False Then
                strErrorMsg = objQuantity.ErrorMessage
                GoTo Error_Handle
            End If

            If objSubQty.SaveToDB = False Then
                strErrorMsg = objSubQty.ErrorMessage
                GoTo Error_Handle
            End If

            If objAir.SaveToDB = False Then
                strErrorMsg = objAir.ErrorMessage
                GoTo Error_Handle
            End If

            If objSea.SaveToDB = False Then
                strErrorMsg = objSea.ErrorMessage
                GoTo Error_Handle
            End If

            If objPort.SaveToDB = False Then
                strErrorMsg = objPort.ErrorMessage
                GoTo Error_Handle
            End If

            If objStock.SaveToDB = False Then
                strErrorMsg = objStock.ErrorMessage
                GoTo Error_Handle
            End If


            If objCusQty.SaveToDB = False Then
                strErrorMsg = objCusQty.ErrorMessage
                GoTo Error_Handle
            End If

            If objProfit.SaveToDB = False Then
                strErrorMsg = objProfit.ErrorMessage
                GoTo Error_Handle
            End If

            If objShipper.SaveToDB = False Then
                strErrorMsg = objShipper.ErrorMessage
                GoTo Error_Handle
            End If

            If objDisVslvoyage.SaveToDB = False Then
                strErrorMsg = objDisVslvoyage.ErrorMessage
                GoTo Error_Handle
            End If

            ' The order bill is saved last among the dependents, so that its ID is available for
            ' objHBill.OrderBillID.
            If objOrderBill.SaveToDB = False Then
                strErrorMsg = objOrderBill.ErrorMessage
                GoTo Error_Handle
            End If

            ' The quantity records share one type, so each one's OrderQuantityID goes to a
            ' different house bill column: main to OrderQuantityID, sub to OrderSubQtyID, and cus
            ' to OrderCusQtyID.
            objHBill.OrderCargoNameID = objCargoName.OrderCargoNameID
            objHBill.OrderCustomID = objCustom.OrderCustomID
            objHBill.OrderCustomerID = objCustomer.OrderCustomerID
            objHBill.OrderQuantityID = objQuantity.OrderQuantityID
            objHBill.OrderSubQtyID = objSubQty.OrderQuantityID
            objHBill.OrderAirID = objAir.OrderAirID
            objHBill.OrderSeaID = objSea.OrderSeaID
            objHBill.OrderPortID = objPort.OrderPortID
            objHBill.OrderStockID = objStock.OrderStockID
            objHBill.OrderCusQtyID = objCusQty.OrderQuantityID
            objHBill.OrderProfitID = objProfit.OrderProfitID
            objHBill.OrderShipperID = objShipper.OrderShipperID
            objHBill.OrderDisVslvoyageID = objDisVslvoyage.OrderDisVslvoyageID

            objHBill.OrderBillID = objOrderBill.OrderBillID
            objHBill.EditTimeStamp = SvcComm.DateToStamp(Now)


            ' The master code is generated from the house bill's ImExType and AirSeaType, so both
            ' must be set before saving a new bill.
            objHBill.MasterCode = SvcFlowNo.MakeHBLFlowNo(objHBill.ImExType, objHBill.AirSeaType, G_objService)


            If objHBill.SaveToDB = False Then
                strErrorMsg = objHBill.ErrorMessage
                GoTo Error_Handle
            End If

            ' Runs only after the house bill is saved, because the roll-up reads warehouse items
            ' and the house bill row by HBillID.
            Call MakeCalculateInMainToHBL(objHBill.HBillID)

            ' An order bill ID of 0 or less means no order bill, so there is nothing to roll up.
            If objHBill.OrderBillID > 0 Then
                Call MakeCalculateHBLToOBL(objHBill.OrderBillID)
            End If

        Else
            ' Existing bill: a failed house bill save only marks the result False, and the
            ' remaining steps still run.
            objHBill.EditTimeStamp = SvcComm.DateToStamp(Now)
            '这里的保存数据  如果有提单的话 要修改提单对应的信息
            If objHBill.SaveToDB = False Then
                strErrorMsg = objHBill.ErrorMessage
                SaveToDB = False
            End If
            ' Calls the App_FMSOBLSea procedure with -1 and the house bill ID. Its returned result
            ' is not used, and the save continues whatever it returns.
            G_objService.DB_ExecSelectSQL("exec [dbo].[App_FMSOBLSea] " & -1 & "," & objHBill.HBillID, False)

            ' Totals are recomputed before the components below are saved, so the roll-up reads
            ' what the database holds at this point.
            Call MakeCalculateInMainToHBL(objHBill.HBillID)

            If objHBill.OrderBillID > 0 Then
                Call MakeCalculateHBLToOBL(objHBill.OrderBillID)
            End If

            ' A cargo name failure ends the save at once. Failures for custom through stock only
            ' mark the result False and continue, so strErrorMsg keeps only the last of those
            ' messages.
            If objCargoName.SaveToDB = False Then
                strErrorMsg = objCargoName.ErrorMessage
                GoTo Error_Handle
            End If

            If objCustom.SaveToDB = False Then
                strErrorMsg = objCustom.ErrorMessage
                SaveToDB = False
            End If

            If objCustomer.SaveToDB = False Then
                strErrorMsg = objCustomer.ErrorMessage
                SaveToDB = False
            End If

            If objQuantity.SaveToDB = False Then
                strErrorMsg = objQuantity.ErrorMessage
                SaveToDB = False
            End If

            If objSubQty.SaveToDB = False Then
                strErrorMsg = objSubQty.ErrorMessage
                SaveToDB = False
            End If

            If objAir.SaveToDB = False Then
                strErrorMsg = objAir.ErrorMessage
                SaveToDB = False
            End If

            If objSea.SaveToDB = False Then
                strErrorMsg = objSea.ErrorMessage
                SaveToDB = False
            End If

            If objPort.SaveToDB = False Then
                strErrorMsg = objPort.ErrorMessage
                SaveToDB = False
            End If

            If objStock.SaveToDB = False Then
                strErrorMsg = objStock.ErrorMessage
                SaveToDB = False
            End If

            ' From here on, a failure again ends the save at once, skipping the remaining
            ' components and the order bill.
            If objCusQty.SaveToDB = False Then
                strErrorMsg = objCusQty.ErrorMessage
                GoTo Error_Handle
            End If


            If objProfit.SaveToDB = False Then
                strErrorMsg = objProfit.ErrorMessage
                GoTo Error_Handle
            End If

            If objShipper.SaveToDB = False Then
                strErrorMsg = objShipper.ErrorMessage
                GoTo Error_Handle
            End If

            If objDisVslvoyage.SaveToDB = False Then
                strErrorMsg = objDisVslvoyage.ErrorMessage
                GoTo Error_Handle
            End If


            If objOrderBill.SaveToDB = False Then
                strErrorMsg = objOrderBill.ErrorMessage
                GoTo Error_Handle
            End If

        End If

        Exit Function
' Returns False without touching strErrorMsg, which holds whatever the failing component reported,
' if anything.
Error_Handle:
        Return False

    End Function


    ''' <summary>
    ''' A key of 0 or less, including the default -1, returns False before any load. When bNewOBL is
    ''' True, the key is treated as a house bill ID and loaded through LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(ByVal bNewOBL As Boolean, Optional ByVal lBillKey As Int32 = -1) As Boolean
        If lBillKey <= 0 Then
            Return False
        End If

        If bNewOBL Then

            If Me.LoadFromDB(lBillKey) Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Public Function Delete(ByVal lMyHBillID As Int32) As Boolean
        strErrorMsg = "删除功能暂时没写"
        Return False
    End Function

    ''' <summary>
    ''' Resets the house bill, every component and the order bill. Used by the constructor and by
    ''' failed loads.
    ''' </summary>
    Public Sub ClearData()
        objHBill.ClearData(False)
        objCargoName.ClearData(False)
        objCustom.ClearData(False)
        objCustomer.ClearData(False)
        objQuantity.ClearData(False)
        objSubQty.ClearData(False)
        objAir.ClearData(False)
        objSea.ClearData(False)
        objPort.ClearData(False)
        objStock.ClearData(False)
        objCusQty.ClearData(False)
        objProfit.ClearData(False)
        objShipper.ClearData(False)
        objDisVslvoyage.ClearData(False)
        objOrderBill.ClearData(False)

    End Sub

    ''' <summary>
    ''' Called from SetService so every component talks to the same server. It must run again if the
    ''' service is replaced.
    ''' </summary>
    Private Sub SetServiceOther()

        CType(objHBill, LanleTec.SvcHBill).SetService(G_objService)
        CType(objOrderBill, LanleTec.SvcOrderBill).SetService(G_objService)
        CType(objCargoName, LanleTec.SvcOrderCargoName).SetService(G_objService)
        CType(objCustom, LanleTec.SvcOrderCustom).SetService(G_objService)
        CType(objCustomer, LanleTec.SvcOrderCustomer).SetService(G_objService)
        CType(objQuantity, LanleTec.SvcOrderQuantity).SetService(G_objService)
        CType(objSubQty, LanleTec.SvcOrderQuantity).SetService(G_objService)
        CType(objAir, LanleTec.SvcOrderAir).SetService(G_objService)
        CType(objSea, LanleTec.SvcOrderSea).SetService(G_objService)
        CType(objPort, LanleTec.SvcOrderPort).SetService(G_objService)
        CType(objStock, LanleTec.SvcOrderStock).SetService(G_objService)
        CType(objCusQty, LanleTec.SvcOrderQuantity).SetService(G_objService)
        CType(objProfit, LanleTec.SvcOrderProfit).SetService(G_objService)
        CType(objShipper, LanleTec.SvcOrderShipper).SetService(G_objService)
        CType(objDisVslvoyage, LanleTec.SvcOrderDisVslvoyage).SetService(G_objService)
    End Sub

    ''' <summary>
    ''' The house bill must load first, because the ID properties read below come from it.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lMyHBillID As Int32) As Boolean '加载数据
        LoadDataFromDB = False
        On Error GoTo L0

        If (objHBill.LoadFromDB(lMyHBillID)) Then

            ' Component load results are not checked, so a component that does not load still lets
            ' the overall load report success.
            objCargoName.LoadFromDB(objHBill.OrderCargoNameID)
            objCustom.LoadFromDB(objHBill.OrderCustomID)
            objCustomer.LoadFromDB(objHBill.OrderCustomerID)
            objQuantity.LoadFromDB(objHBill.OrderQuantityID)
            objSubQty.LoadFromDB(objHBill.OrderSubQtyID)
            objPort.LoadFromDB(objHBill.OrderPortID)
            objStock.LoadFromDB(objHBill.OrderStockID)
            objSea.LoadFromDB(objHBill.OrderSeaID)
            objAir.LoadFromDB(objHBill.OrderAirID)
            objCusQty.LoadFromDB(objHBill.OrderCusQtyID)
            objProfit.LoadFromDB(objHBill.OrderProfitID)
            objShipper.LoadFromDB(objHBill.OrderShipperID)
            objDisVslvoyage.LoadFromDB(objHBill.OrderDisVslvoyageID)

            ' Example: OrderBillID = 0 clears objOrderBill, so an order bill left from an earlier
            ' load is not shown with this house bill.
            If objHBill.OrderBillID > 0 Then
                objOrderBill.LoadFromDB(objHBill.OrderBillID)
            Else
                objOrderBill.ClearData(False)
            End If
            LoadDataFromDB = True
        Else
            ' A missing or unloadable house bill returns False without setting a message.
            ' LoadFromDB then clears the data and appends ErrorToString.
            Exit Function
        End If

        Exit Function
L0:
        strErrorMsg += ErrorToString()
        Return False

    End Function


    '首先计算 item 对 入库单的汇总信息  
    Public Function MakeCalculateItemToOBL(ByVal lMyInMainID As Int32) As Boolean
        ' Rolls totals up three levels: warehouse items into their in-main row, the in-main's
        ' house bill from all of its items, and that house bill's order bill from all of its house
        ' bills. It stops with True wherever a level has no parent, and with False when a
        ' recalculation fails.
        If MakeCalculateInItemToInMain(lMyInMainID) = False Then
            Return False
        End If

        Dim strSql As String
        Dim lMyHBLID As Int32 = -1
        Dim objRds As ADODB.Recordset
        ' Finds which house bill the in-main belongs to. No row, or an HBillID of 0 or less,
        ' leaves lMyHBLID at -1.
        strSql = "Select HBillID from WMSInMain where InMainID=" & lMyInMainID
        objRds = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not objRds.EOF Then
            lMyHBLID = G_objService.SB_MyVal(objRds.Fields("HBillID").Value)
        End If

        If lMyHBLID > 0 Then
            If Not MakeCalculateInMainToHBL(lMyHBLID) Then

                Return False
            End If
        Else
            ' An in-main with no house bill has no higher levels to update, so the item roll-up
            ' alone counts as success.
            objRds.Close()
            Return True
            'HBillID 为0 入库单需要独立出来
        End If


        Dim lMyOBLID As Int32 = -1

        ' The order bill ID is read from the database rather than from objHBill, because this
        ' method can run for any house bill, not only the loaded one.
        strSql = "Select OrderBillID from SvcHBill where HBillID=" & lMyHBLID
        objRds.Close()
        objRds = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not objRds.EOF Then
            lMyOBLID = G_objService.SB_MyVal(objRds.Fields("OrderBillID").Value)
        End If
        objRds.Close()


        ' Only a positive order bill ID triggers the last level; 0 or less means the house bill is
        ' not linked.
        If lMyOBLID > 0 Then
            If Not MakeCalculateHBLToOBL(lMyOBLID) Then

                Return False
            End If
        Else
            '总单为0 不需要进行计算
            Return True
        End If

        Return True
    End Function

    ''' <summary>
    ''' Sums quantity, weight and volume over all item rows of one in-main and writes them to
    ''' TotalQty, TotalWt and TotalVol. With no items, all three totals are written as 0.
    ''' </summary>
    Public Function MakeCalculateInItemToInMain(ByVal lMyInMainID As Int32) As Boolean
        MakeCalculateInItemToInMain = False
        Try
            Dim dbQuantity As Decimal = 0
            Dim dbWeightCount As Decimal = 0
            Dim dbVol As Decimal = 0
            Dim strSVal As String = ""

            Dim objDr As System.Data.DataTable

            Dim strSql As String



            strSql = ""
            strSql = "Select WMSInItem.InItemQty,WMSInItem.InItemWt,"
            strSql += " WMSInItem.InItemLength,WMSInItem.InItemWidth,"
            strSql += " WMSInItem.InItemHeight,WMSInItem.InItemVol "
            strSql += " From WMSInItem "
            strSql += " where WMSInItem.InMainID =" & lMyInMainID

            ' Length, width and height are selected but not used; only InItemQty, InItemWt and
            ' InItemVol feed the totals.
            objDr = G_objService.DB_ExecSelectSQLTable(strSql, False)
            If objDr IsNot Nothing Then
                If objDr.Rows.Count > 0 Then
                    For Each objR As System.Data.DataRow In objDr.Rows
                        dbQuantity = dbQuantity + G_objService.SB_MyVal(objR("InItemQty"))
                        dbWeightCount += G_objService.SB_MyVal(objR("InItemWt"))
                        dbVol += G_objService.SB_MyVal(objR("InItemVol"))
                    Next
                End If
            End If

            ' The return value is the update's own result, so True means the totals were written.
            MakeCalculateInItemToInMain = G_objService.DB_ExecUpdateSQL("Update WMSInMain set TotalQty=" & dbQuantity & ",TotalWt=" & dbWeightCount & ",TotalVol=" & dbVol & " where InMainID=" & lMyInMainID, False)
        Catch ex As Exception
            Throw ex
        End Try

        Return MakeCalculateInItemToInMain
    End Function
    ''' <summary>
    ''' Recomputes a house bill's totals and chargeable weight from every warehouse item linked to
    ''' it by HBillID. It writes them to the house bill's sub-quantity row, its stock size, and its
    ''' Pre* columns.
    ''' </summary>
    Public Function MakeCalculateInMainToHBL(ByVal lMyHBillID As Int32) As Boolean
        MakeCalculateInMainToHBL = False
        ' A separate house bill instance is loaded only to read OrderSubQtyID and OrderStockID for
        ' the updates. The load result is not checked.
        Dim objHBL As New SvcHBill()
        CType(objHBL, LanleTec.SvcHBill).SetService(G_objService)
        objHBL.LoadFromDB(lMyHBillID)

        Try
            Dim dbQuantity As Int32 = 0
            Dim dbWeightCount As Decimal = 0
            Dim dbVol As Decimal = 0
            Dim dbVfeet As Decimal = 0
            Dim strSVal As String = ""

            Dim objDr As System.Data.DataTable
            Dim objDr2 As DataTable
            Dim strSql As String


            Dim strSql2 As String

            strSql = ""
            strSql = "Select WMSInItem.InItemQty,WMSInItem.InItemWt,"
            strSql += " WMSInItem.InItemLength,WMSInItem.InItemWidth,"
            strSql += " WMSInItem.InItemHeight,WMSInItem.InItemVol,WMSInItem.WarehouseSize "
            strSql += " From WMSInItem "
            strSql += " where WMSInItem.HBillID =" & lMyHBillID

            objDr = G_objService.DB_ExecSelectSQLTable(strSql, False)
            If objDr IsNot Nothing Then
                If objDr.Rows.Count > 0 Then
                    For Each objR As System.Data.DataRow In objDr.Rows
                        dbQuantity = dbQuantity + G_objService.SB_MyVal(objR("InItemQty"))
                        dbWeightCount += G_objService.SB_MyVal(objR("InItemWt"))
                        dbVol += G_objService.SB_MyVal(objR("InItemVol"))
                        ' Sizes are joined with "/" in row order, e.g. rows "A1" and "B2" give
                        ' "A1/B2". IIf evaluates both branches, but only the chosen one is
                        ' appended.
                        strSVal &= IIf(strSVal = "", G_objService.SB_MyTrim(objR("WarehouseSize")), "/" & G_objService.SB_MyTrim(objR("WarehouseSize")))
                    Next
                End If
            End If

            ' AirSeaType is read fresh from the table. A missing row leaves it at 0, which takes
            ' the sea branch.
            strSql = "select AirSeaType from svcHbill where HBillID=" & lMyHBillID
            objDr2 = G_objService.DB_ExecSelectSQLTable(strSql, False)

            Dim AirSeaType As Int32 = 0

            If objDr2 IsNot Nothing Then
                If objDr2.Rows.Count > 0 Then
                    AirSeaType = G_objService.SB_MyVal(objDr2.Rows(0).Item("AirSeaType"))
                End If
            End If

            If dbWeightCount = 0 Then
                If dbVol = 0 Then
                    dbVfeet = 0
                End If
            End If

            If AirSeaType = 0 Then '海运

                ' Sea: the chargeable value is the larger of weight/1000 and volume. E.g. 2500 and
                ' 1.8 give 2.5. With 1200 and 3.456, volume wins, and adding 0.5/1000 gives
                ' 3.4565, which the two-decimal format turns into 3.46.
                Dim dbFeeType As Decimal = dbWeightCount / 1000

                If dbFeeType > dbVol Then
                    dbVfeet = dbFeeType
                Else
                    dbVfeet = dbVol
                    dbVfeet = (dbVfeet * 1000 + 0.5) / 1000
                End If

                ' Sea has a floor of 1. E.g. 800 and 0.6 give 0.8, which is raised to 1, and a
                ' bill with no items also ends at 1.
                If dbVfeet < 1 Then
                    dbVfeet = 1
                End If
            Else  '空运
                ' Air: volume is converted by dividing by 0.006 and compared with weight. Weight
                ' is used as is when it is equal or larger, e.g. volume 0.5 gives 83.33, so a
                ' weight of 90 is charged as 90.
                Dim ChaijianTiji As Decimal = dbVol / 0.006
                If ChaijianTiji > dbWeightCount Then
                    ' The converted value is rounded up by halves, with 0.00001 added to the
                    ' fraction before testing. A fraction from 0.5 goes to the next whole number
                    ' (50.75 gives 51). From 0.05 it goes to .5 (83.33 gives 83.5). Below 0.05 it
                    ' drops (50.02 gives 50).
                    If ChaijianTiji - Int(ChaijianTiji) + 0.00001 >= 0.05 Then
                        If ChaijianTiji - Int(ChaijianTiji) + 0.00001 >= 0.5 Then
                            dbVfeet = Int(ChaijianTiji) + 1
                        Else
                            dbVfeet = Int(ChaijianTiji) + 0.5
                        End If

                    Else
                        dbVfeet = Int(ChaijianTiji)

                    End If
                Else
                    dbVfeet = dbWeightCount
                End If
            End If
            ' FormatNumber returns text rounded to two decimals, which is converted back into the
            ' Decimal.
            dbVfeet = FormatNumber(dbVfeet, 2)

            ' Writes the raw sums, not the chargeable value, into the sub-quantity row that
            ' MakeCalculateHBLToOBL later adds up per order bill.
            strSql2 = "Update SvcOrderQuantity set QuantityCount =" & dbQuantity & ",WeightCount=" & dbWeightCount & ",VolumnCount =" & dbVol & " where OrderQuantityID=" & objHBL.OrderSubQtyID

            ' Single quotes are doubled so a size containing an apostrophe stays inside the SQL
            ' string literal.
            strSql2 += vbCrLf & "Update SvcOrderStock set Size ='" & strSVal.Replace("'", "''") & "' where OrderStockID=" & objHBL.OrderStockID


            ' Rows with PreFlag = 1 are left unchanged, so their Pre* values are kept.
            strSql = "Update svcHbill Set PreQty=" & dbQuantity & ",PreWT=" & dbWeightCount & ",PreVol=" & dbVol & ",PreFeeWeightCount=" & dbVfeet & " Where PreFlag<>1 And  HBillID=" & lMyHBillID

            ' The result of the sub-quantity and stock update is ignored; only the house bill
            ' update decides the return value.
            G_objService.DB_ExecUpdateSQL(strSql2, False)

            MakeCalculateInMainToHBL = G_objService.DB_ExecUpdateSQL(strSql, False)   ' 不能更新 finflag字段

        Catch ex As Exception
            Throw ex
        End Try



    End Function


    ''' <summary>
    ''' Adds up the sub-quantity rows of every house bill linked to one order bill. It computes
    ''' chargeable weight with the same sea and air rules as MakeCalculateInMainToHBL, using the
    ''' order bill's own AirSeaType.
    ''' </summary>
    Public Function MakeCalculateHBLToOBL(ByVal lMyOrderBillID As Int32) As Boolean
        MakeCalculateHBLToOBL = False
        Try
            Dim dbQuantity As Int32 = 0
            Dim dbWeightCount As Decimal = 0
            Dim dbVol As Decimal = 0
            Dim dbVfeet As Decimal = 0
            Dim strSVal As String = ""

            Dim objDr As System.Data.DataTable
            Dim objDr2 As DataTable
            Dim strSql As String

            strSql = ""
            ' The inner joins only return house bills that have a sub-quantity row and an existing
            ' order bill, so any other house bill adds nothing to the totals.
            strSql = "select SvcOrderQuantity.QuantityCount ,SvcOrderQuantity.WeightCount,SvcOrderQuantity.VolumnCount"
            strSql += " from SvcOrderQuantity "
            strSql += " inner join SvcHBill on SvcOrderQuantity.OrderQuantityID =SvcHBill.OrderSubQtyID "
            strSql += " inner join SvcOrderBill on SvcOrderBill.OrderBillID =SvcHBill.OrderBillID "
            strSql += " where  SvcOrderBill.OrderBillID=" & lMyOrderBillID
            objDr = G_objService.DB_ExecSelectSQLTable(strSql, False)

            ' A missing order bill row leaves AirSeaType at 0, the sea branch, whose floor of 1
            ' then applies.
            strSql = "select AirSeaType from SvcOrderBill where OrderBillID=" & lMyOrderBillID
            objDr2 = G_objService.DB_ExecSelectSQLTable(strSql, False)

            Dim AirSeaType As Int32 = 0

            If objDr2 IsNot Nothing Then
                If objDr2.Rows.Count > 0 Then
                    AirSeaType = G_objService.SB_MyVal(objDr2.Rows(0).Item("AirSeaType"))
                End If
            End If

            If objDr IsNot Nothing Then
                If objDr.Rows.Count > 0 Then
                    For Each objR As System.Data.DataRow In objDr.Rows
                        dbQuantity = dbQuantity + G_objService.SB_MyVal(objR("QuantityCount"))
                        dbWeightCount += G_objService.SB_MyVal(objR("WeightCount"))
                        dbVol += G_objService.SB_MyVal(objR("VolumnCount"))
                    Next
                End If
            End If

            If dbWeightCount = 0 Then
                If dbVol = 0 Then
                    dbVfeet = 0
                End If
            End If

            ' Same thresholds as the house bill calculation. E.g. totals of 3000 and 2.2 give 3.0
            ' for sea, since weight/1000 exceeds the volume.
            If AirSeaType = 0 Then '海运

                Dim dbFeeType As Decimal = dbWeightCount / 1000

                If dbFeeType > dbVol Then
                    dbVfeet = dbFeeType
                Else
                    dbVfeet = dbVol
                    dbVfeet = (dbVfeet * 1000 + 0.5) / 1000
                End If

                If dbVfeet < 1 Then
                    dbVfeet = 1
                End If
            Else  '空运
                Dim ChaijianTiji As Decimal = dbVol / 0.006

                If ChaijianTiji > dbWeightCount Then
                    If ChaijianTiji - Int(ChaijianTiji) + 0.00001 >= 0.05 Then
                        If ChaijianTiji - Int(ChaijianTiji) + 0.00001 >= 0.5 Then
                            dbVfeet = Int(ChaijianTiji) + 1
                        Else
                            dbVfeet = Int(ChaijianTiji) + 0.5
                        End If

                    Else
                        dbVfeet = Int(ChaijianTiji)

                    End If
                Else
                    dbVfeet = dbWeightCount
                End If
            End If
            dbVfeet = FormatNumber(dbVfeet, 2)

            ' Pre* columns are written only where PreFlag is not 1, and this update's result is
            ' ignored.
            G_objService.DB_ExecUpdateSQL("Update SvcOrderBill set PreQty=" & dbQuantity & ",PreWT=" & dbWeightCount & ",PreVol=" & dbVol & ",PreFeeWeightCount=" & dbVfeet & " Where PreFlag<>1 And  OrderBillID=" & lMyOrderBillID, False)
            ' Copies the summed totals into the order bill's own sub-quantity row. This update
            ' decides the return value.
            MakeCalculateHBLToOBL = G_objService.DB_ExecUpdateSQL("Update SvcOrderQuantity set QuantityCount =" & dbQuantity & ",WeightCount=" & dbWeightCount & ",VolumnCount =" & dbVol & " from SvcOrderQuantity inner join SvcOrderBill on SvcOrderQuantity.OrderQuantityID =SvcOrderBill.OrderSubQtyID where  SvcOrderBill.OrderBillID=" & lMyOrderBillID, False)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns True and sets strMyBLCode only when the house bill row exists; otherwise strMyBLCode
    ''' is left as the caller passed it.
    ''' </summary>
    Public Function MakeGetBLCodeByHBLID(ByVal lMyHBillID As Int32, ByRef strMyBLCode As String) As Boolean
        MakeGetBLCodeByHBLID = False
        Dim objRds As ADODB.Recordset
        Dim strSql As String
        strSql = "select top 1 SvcHBill.BLCode from SvcHBill where SvcHBill.HBillID=" & lMyHBillID
        objRds = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not objRds.EOF Then
            strMyBLCode = G_objService.SB_MyTrim(objRds.Fields("BLCode").Value)
            MakeGetBLCodeByHBLID = True
        End If

    End Function
    ''' <summary>
    ''' The inner join means a house bill without a matching order bill returns False, and both
    ''' outputs are left untouched.
    ''' </summary>
    Public Function MakeGetBLCodeByHBLID(ByVal lMyHBillID As Int32, ByRef strMyBLCode As String, ByRef strMyDRCode As String) As Boolean
        MakeGetBLCodeByHBLID = False
        Dim objRds As ADODB.Recordset
        Dim strSql As String
        strSql = "select top 1 SvcHBill.BLCode,SvcOrderBill.DRCode from SvcHBill inner join SvcOrderBill on SvcOrderBill.OrderBillID=SvcHBill.OrderBillID  where SvcHBill.HBillID=" & lMyHBillID
        objRds = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not objRds.EOF Then
            strMyBLCode = G_objService.SB_MyTrim(objRds.Fields("BLCode").Value)
            strMyDRCode = G_objService.SB_MyTrim(objRds.Fields("DRCode").Value)
            MakeGetBLCodeByHBLID = True
        End If
    End Function


    ''' <summary>
    ''' True only means the house bill row exists. The returned ID can still be 0 or less, which the
    ''' roll-up methods treat as no order bill.
    ''' </summary>
    Public Function MakeGetOBLIDByHBLID(ByVal lMyHBillID As Int32, ByRef lMyOrderBillID As Int32) As Boolean
        MakeGetOBLIDByHBLID = False

        Dim objRds As ADODB.Recordset
        Dim strSql As String


        strSql = "select top 1 SvcHBill.OrderBillID from SvcHBill where SvcHBill.HBillID=" & lMyHBillID
        objRds = G_objService.DB_ExecSelectSQL(strSql, False)

        If Not objRds.EOF Then

            lMyOrderBillID = G_objService.SB_MyVal(objRds.Fields("OrderBillID").Value)

            MakeGetOBLIDByHBLID = True
        End If

        Return MakeGetOBLIDByHBLID
    End Function

    Public Function MakeGetUnitHBL(ByVal lMyHBillID As Int32, ByVal lMyUnitType As Int32, ByRef dMyUnit As Double) As Boolean

        Return False

    End Function



    '刷新状态 计划状态    修改状态

    Public Function ReFashHBLStatus(ByVal lHBLID As Int32) As Boolean
        ' Advances a house bill's workflow status from its flags and saves it. A load failure
        ' returns False with the loaded object's message.
        ReFashHBLStatus = False

        Dim objTmpHBL As New SvcHBill
        CType(objTmpHBL, LanleTec.SvcHBill).SetService(G_objService)
        If Not objTmpHBL.LoadFromDB(lHBLID) Then
            strErrorMsg = objTmpHBL.ErrorMessage
            Return False
        End If

        ' The status is set to Readed after loading, before the status fields are changed and
        ' saved.
        objTmpHBL.ObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Readed

        ' The tests run in sequence on the updated value, so a status moved by one test is seen by
        ' the tests after it. Import and export bills test different flag sets.
        If objTmpHBL.ImExType = SysConst.SvcABTypeConstants.ABType_Im Then
            '进出口类型为进口

            If objTmpHBL.StatusHBillType = 0 And objTmpHBL.OrderFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_Plan
            End If

            If objTmpHBL.StatusHBillType = 1 And objTmpHBL.IOType = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_Locks
            End If

            If objTmpHBL.StatusHBillType = 2 And objTmpHBL.ChFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_GoHouse
            End If

            If objTmpHBL.StatusHBillType = 4 And objTmpHBL.CustomRelFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_CustomRel
            End If

            If objTmpHBL.StatusHBillType = 5 And objTmpHBL.OverFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_OutComplete
            End If


            '追加结算
            If objTmpHBL.StatusHBillType = 7 And objTmpHBL.FinFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_Realize
            End If


        Else
            '进出口类型为出口

            If objTmpHBL.StatusHBillType = 0 And objTmpHBL.OrderFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_Plan
            End If

            If objTmpHBL.StatusHBillType = 3 And objTmpHBL.PlanFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_CTPlan
            End If

            If objTmpHBL.StatusHBillType = 4 And objTmpHBL.CustomRelFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_CustomRel
            End If

            If objTmpHBL.StatusHBillType = 5 And objTmpHBL.OverFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_OutComplete
            End If


            If objTmpHBL.StatusHBillType = 6 And objTmpHBL.IOType = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_GoHouse
            End If

            If objTmpHBL.StatusHBillType = 7 And objTmpHBL.FinFlag = 1 Then
                objTmpHBL.StatusHBillType = SysConst.SvcHBillTypeConstants.HBillType_Realize
            End If

        End If

        ' The result depends only on this save, and strErrorMsg takes its message on failure.
        If objTmpHBL.SaveToDB = False Then
            strErrorMsg = objTmpHBL.ErrorMessage
            Return False
        End If

        Return True

    End Function

End Class
