' Treats one master bill and fourteen linked part records as one unit that loads, saves, clears
' and reports its status together. It also runs batch confirmations over the house bills attached
' to a master bill. SetService must succeed first: it stores the connected service in G_objService
' and hands it to every record, and the load, save and house-bill methods all go through that
' service. LoadFromDB reads the master bill first, then reads each part by the ID the master bill
' holds. Saving a new bill runs the other way: parts are saved first so their new IDs can be
' written onto the master bill before it is saved. Most methods report failure by returning False
' with text in ErrorMessage, while the two house-bill link methods log and rethrow exceptions.
Imports LanleTec
Imports CalvoBex.SysConst
Imports CargoWeb.Commons

Public Class SvcCBWholeBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Holds failure text for ErrorMessage; some paths overwrite it and others append to it with
    ''' +=, and nothing clears it at the start of a call, so it can still carry text from earlier
    ''' calls.
    ''' </summary>
    Private strErrorMsg As String                 '类错误信息
    ''' <summary>
    ''' Master bill record; its ObjStatus decides the reported status and the save path, and it
    ''' stores the IDs that link every other part.
    ''' </summary>
    Private objOrderBill As SvcOrderBill
    Private objCustom As SvcOrderCustom
    Private objCustomer As SvcOrderCustomer
    Private objQuantity As SvcOrderQuantity
    ''' <summary>
    ''' objSubQty and objCusQty have the same type as objQuantity; they are told apart only by the
    ''' master bill field they load from and write to (OrderSubQtyID and OrderCusQtyID).
    ''' </summary>
    Private objSubQty As SvcOrderQuantity 'SubQty
    Private objCusQty As SvcOrderQuantity
    Private objAir As SvcOrderAir
    Private objSea As SvcOrderSea
    Private objPort As SvcOrderPort
    Private objDanger As SvcOrderDanger
    Private objStock As SvcOrderStock
    Private objCargoName As SvcOrderCargoName
    Private objProfit As SvcOrderProfit
    Private objShipper As SvcOrderShipper
    Private objDisVslvoyage As SvcOrderDisVslvoyage

    Public ReadOnly Property Obj_OrderBill() As SvcOrderBill
        Get
            Obj_OrderBill = objOrderBill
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

    Public ReadOnly Property Obj_CusQty() As SvcOrderQuantity
        Get
            Obj_CusQty = objCusQty
        End Get
    End Property
    Public ReadOnly Property Obj_CargoName() As SvcOrderCargoName
        Get
            Obj_CargoName = objCargoName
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
    Public ReadOnly Property Obj_DisVslvoyage() As SvcOrderDisVslvoyage
        Get
            Obj_DisVslvoyage = objDisVslvoyage
        End Get
    End Property

    ''' <summary>
    ''' The status of the whole bill is derived from all fifteen records rather than stored
    ''' separately.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ' A master bill in ADD status wins outright: for example, a master in ADD with every
            ' part in EDIT still reports ADD, so SaveToDB takes the insert path.
            If objOrderBill.ObjStatus = SysObjStatusConstants.SYS_STATUS_ADD Then
                ObjStatus = objOrderBill.ObjStatus
            Else
                ' Otherwise only EDIT counts. A master in SAVED with one part in EDIT gives EDIT,
                ' while a part in any other status, including ADD, leaves the result at SAVED.
                Dim bDirty As Boolean = False

                If objOrderBill.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objCustom.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objCustomer.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If

                If objQuantity.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If

                If objSubQty.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If

                If objAir.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objSea.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objPort.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objDanger.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objStock.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objCusQty.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objCargoName.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objProfit.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objShipper.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If
                If objDisVslvoyage.ObjStatus = SysObjStatusConstants.SYS_STATUS_EDIT Then
                    bDirty = True
                End If

                If bDirty Then
                    Return SysObjStatusConstants.SYS_STATUS_EDIT
                Else
                    Return SysObjStatusConstants.SYS_STATUS_SAVED
                End If
            End If
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Only the master bill's status is compared; if it already equals Value, nothing is
            ' pushed down and the parts keep whatever status they have, even if they differ from
            ' the master.
            If objOrderBill.ObjStatus = Value Then
                Exit Property
            Else
                objOrderBill.ObjStatus = Value
                objCustom.ObjStatus = Value
                objCustomer.ObjStatus = Value
                objQuantity.ObjStatus = Value
                objSubQty.ObjStatus = Value
                objAir.ObjStatus = Value
                objSea.ObjStatus = Value
                objPort.ObjStatus = Value
                objDanger.ObjStatus = Value
                objStock.ObjStatus = Value
                objCusQty.ObjStatus = Value
                objProfit.ObjStatus = Value
                objCargoName.ObjStatus = Value
                objShipper.ObjStatus = Value
                objDisVslvoyage.ObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Every record must exist before ClearData runs, because ClearData calls into each of them; no
    ''' service is attached yet, so SetService has to follow before any load or save.
    ''' </summary>
    Public Sub New()
        objOrderBill = New SvcOrderBill
        objCustom = New SvcOrderCustom
        objCustomer = New SvcOrderCustomer
        objQuantity = New SvcOrderQuantity
        objSubQty = New SvcOrderQuantity
        objCusQty = New SvcOrderQuantity
        objAir = New SvcOrderAir
        objSea = New SvcOrderSea
        objPort = New SvcOrderPort
        objDanger = New SvcOrderDanger
        objStock = New SvcOrderStock
        objCargoName = New SvcOrderCargoName
        objProfit = New SvcOrderProfit
        objShipper = New SvcOrderShipper
        objDisVslvoyage = New SvcOrderDisVslvoyage
        Call ClearData()
    End Sub

    ''' <summary>
    ''' When objSvc reports no connection, the method returns False and leaves G_objService and the
    ''' records untouched; objSvc itself is never reassigned despite ByRef.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            ' The order matters: G_objService must be set before SetServiceOther passes it to the
            ' records.
            Call SetServiceOther()
            SetService = True
        Else
            SetService = False
        End If

    End Function

    ''' <summary>
    ''' Rejects a negative ID up front without clearing data; zero passes this check and is left to
    ''' the master bill's own load to accept or refuse.
    ''' </summary>
    Public Function LoadFromDB(ByVal lMyOrderBillID As Integer) As Boolean
        Dim bResult As Boolean = False
        On Error GoTo PROC_ERR
        If lMyOrderBillID < 0 Then
            strErrorMsg = "数据不存在,lMyOrderBillID不能小于0"
            LoadFromDB = False
            Exit Function
        End If
        ' The connection is checked again on every load rather than trusted from SetService.
        If G_objService.DB_IsConnect Then

            If LoadDataFromDB(lMyOrderBillID) Then
                bResult = True
            Else
                GoTo PROC_ERR
            End If
        Else

            strErrorMsg = "链接数据库失败!"
            GoTo PROC_ERR

        End If

        Return bResult

' A lost connection, a failed master load and any runtime error all end here. ClearData resets
' every record so no half-loaded bill remains, and the current error text is appended to
' strErrorMsg.
PROC_ERR:

        Call ClearData()
        strErrorMsg += ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Picks the insert or update path from the master bill's status alone, so the parts' own
    ''' statuses do not choose the path.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo PROC_ERR
        Dim bResult As Boolean = True

        ' New bill: parts are saved before the master. The first part failure copies that part's
        ' message and returns False, and parts saved before it stay saved.
        If objOrderBill.ObjStatus = SysObjStatusConstants.SYS_STATUS_ADD Then

            If objCustom.SaveToDB = False Then strErrorMsg = objCustom.ErrorMessage : GoTo PROC_ERR
            If objCustomer.SaveToDB = False Then strErrorMsg = objCustomer.ErrorMessage : GoTo PROC_ERR
            If objQuantity.SaveToDB = False Then strErrorMsg = objQuantity.ErrorMessage : GoTo PROC_ERR
            If objSubQty.SaveToDB = False Then strErrorMsg = objSubQty.ErrorMessage : GoTo PROC_ERR
            If objCusQty.SaveToDB = False Then strErrorMsg = objCusQty.ErrorMessage : GoTo PROC_ERR
            If objAir.SaveToDB = False Then strErrorMsg = objAir.ErrorMessage : GoTo PROC_ERR
            If objSea.SaveToDB = False Then strErrorMsg = objSea.ErrorMessage : GoTo PROC_ERR
            If objPort.SaveToDB = False Then strErrorMsg = objPort.ErrorMessage : GoTo PROC_ERR
            If objDanger.SaveToDB = False Then strErrorMsg = objDanger.ErrorMessage : GoTo PROC_ERR
            If objStock.SaveToDB = False Then strErrorMsg = objStock.ErrorMessage : GoTo PROC_ERR
            If objCargoName.SaveToDB = False Then strErrorMsg = objCargoName.ErrorMessage : GoTo PROC_ERR
            If objProfit.SaveToDB = False Then strErrorMsg = objProfit.ErrorMessage : GoTo PROC_ERR
            If objShipper.SaveToDB = False Then strErrorMsg = objShipper.ErrorMessage : GoTo PROC_ERR
            If objDisVslvoyage.SaveToDB = False Then strErrorMsg = objDisVslvoyage.ErrorMessage : GoTo PROC_ERR


            ' Copies each part's fresh ID onto the master bill. objSubQty and objCusQty both
            ' expose OrderQuantityID, which lands in OrderSubQtyID and OrderCusQtyID respectively.
            objOrderBill.OrderCustomID = objCustom.OrderCustomID
            objOrderBill.OrderCustomerID = objCustomer.OrderCustomerID
            objOrderBill.OrderQuantityID = objQuantity.OrderQuantityID
            objOrderBill.OrderSubQtyID = objSubQty.OrderQuantityID
            objOrderBill.OrderAirID = objAir.OrderAirID
            objOrderBill.OrderSeaID = objSea.OrderSeaID
            objOrderBill.OrderPortID = objPort.OrderPortID
            objOrderBill.OrderDangerID = objDanger.OrderDangerID
            objOrderBill.OrderStockID = objStock.OrderStockID
            objOrderBill.OrderCusQtyID = objCusQty.OrderQuantityID
            objOrderBill.OrderCargoNameID = objCargoName.OrderCargoNameID
            objOrderBill.OrderProfitID = objProfit.OrderProfitID
            objOrderBill.OrderShipperID = objShipper.OrderShipperID
            objOrderBill.OrderDisVslvoyageID = objDisVslvoyage.OrderDisVslvoyageID
            objOrderBill.EditTimeStamp = SvcComm.DateToStamp(Now)
            ' The bill code is generated from ImExType and AirSeaType only on this insert path and
            ' only after every part saved, so a part failure above never reaches code generation.
            objOrderBill.OrderBillCode = SvcFlowNo.MakeMBLFlowNo(objOrderBill.ImExType, objOrderBill.AirSeaType, G_objService)

            ' The master bill is saved last, carrying every part ID, the timestamp and the new
            ' code.
            If objOrderBill.SaveToDB = False Then strErrorMsg = objOrderBill.ErrorMessage : GoTo PROC_ERR

        Else
            ' Existing bill: the master is saved first with a fresh timestamp, then each part. For
            ' the master and the next nine parts, a failure only sets bResult to False and saving
            ' goes on, so strErrorMsg ends with the last such message. From objCusQty on, a
            ' failure stops at once.
            objOrderBill.EditTimeStamp = SvcComm.DateToStamp(Now)
            If objOrderBill.SaveToDB = False Then
                strErrorMsg = objOrderBill.ErrorMessage
                bResult = False
            End If

            If objCustom.SaveToDB = False Then
                strErrorMsg = objCustom.ErrorMessage
                bResult = False
            End If

            If objCustomer.SaveToDB = False Then
                strErrorMsg = objCustomer.ErrorMessage
                bResult = False
            End If

            If objQuantity.SaveToDB = False Then
                strErrorMsg = objQuantity.ErrorMessage
                bResult = False
            End If

            If objSubQty.SaveToDB = False Then
                strErrorMsg = objSubQty.ErrorMessage
                bResult = False
            End If
            If objAir.SaveToDB = False Then
                strErrorMsg = objAir.ErrorMessage
                bResult = False
            End If

            If objSea.SaveToDB = False Then
                strErrorMsg = objSea.ErrorMessage
                bResult = False
            End If

            If objPort.SaveToDB = False Then
                strErrorMsg = objPort.ErrorMessage
                bResult = False
            End If

            If objDanger.SaveToDB = False Then
                strErrorMsg = objDanger.ErrorMessage
                bResult = False
            End If

            If objStock.SaveToDB = False Then
                strErrorMsg = objStock.ErrorMessage
                bResult = False
            End If
            If objCusQty.SaveToDB = False Then
                strErrorMsg = objCusQty.ErrorMessage
                GoTo PROC_ERR
            End If

            If objCargoName.SaveToDB = False Then
                strErrorMsg = objCargoName.ErrorMessage
                GoTo PROC_ERR
            End If
            If objProfit.SaveToDB = False Then
                strErrorMsg = objProfit.ErrorMessage
                GoTo PROC_ERR
            End If

            If objShipper.SaveToDB = False Then
                strErrorMsg = objShipper.ErrorMessage
                GoTo PROC_ERR
            End If
            If objDisVslvoyage.SaveToDB = False Then
                strErrorMsg = objDisVslvoyage.ErrorMessage
                GoTo PROC_ERR
            End If

        End If

        Return bResult
' Reached on a stopping failure or any runtime error. For a runtime error, strErrorMsg is not
' updated here, so it may hold text from an earlier call.
PROC_ERR:

        Return False

    End Function

    ''' <summary>
    ''' A key of zero or less falls back to the ID of the master bill currently held. For example,
    ''' after LoadFromDB(42), CopyFromDB(True) reloads bill 42.
    ''' </summary>
    Public Function CopyFromDB(ByVal bNewOBL As Boolean, Optional ByVal lBillKey As Integer = -1) As Boolean
        If (lBillKey <= 0) Then
            lBillKey = objOrderBill.OrderBillID
        End If

        ' Still no positive key, for example when nothing has been loaded yet, so the call returns
        ' False.
        If (lBillKey <= 0) Then
            CopyFromDB = False
            Exit Function
        End If

        ' With bNewOBL True the copy is a fresh LoadFromDB of that key, which reloads all fifteen
        ' records of this instance and clears them if the load fails.
        If bNewOBL = True Then
            If (LoadFromDB(lBillKey)) Then
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        Else

        End If
    End Function

    ''' <summary>
    ''' Resets all fifteen records; LoadFromDB's error path and the constructor rely on it.
    ''' </summary>
    Public Sub ClearData()

        objOrderBill.ClearData(False)
        objCustom.ClearData(False)
        objCustomer.ClearData(False)
        objQuantity.ClearData(False)
        objSubQty.ClearData(False)
        objAir.ClearData(False)
        objSea.ClearData(False)
        objPort.ClearData(False)
        objDanger.ClearData(False)
        objStock.ClearData(False)
        objCusQty.ClearData(False)
        objCargoName.ClearData(False)
        objProfit.ClearData(False)
        objShipper.ClearData(False)
        objDisVslvoyage.ClearData(False)
    End Sub

    ''' <summary>
    ''' Hands the one service to all fifteen records; it is called only from SetService, after
    ''' G_objService is set.
    ''' </summary>
    Private Sub SetServiceOther()

        objOrderBill.SetService(G_objService)
        objCustom.SetService(G_objService)
        objCustomer.SetService(G_objService)
        objQuantity.SetService(G_objService)
        objSubQty.SetService(G_objService)
        objAir.SetService(G_objService)
        objSea.SetService(G_objService)
        objPort.SetService(G_objService)
        objDanger.SetService(G_objService)
        objStock.SetService(G_objService)
        objCusQty.SetService(G_objService)
        objCargoName.SetService(G_objService)
        objProfit.SetService(G_objService)
        objShipper.SetService(G_objService)
        objDisVslvoyage.SetService(G_objService)
    End Sub

    ''' <summary>
    ''' Only the master bill's load decides the result. The part loads ignore their return values,
    ''' so a part that fails to load does not change the True returned here.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lMyOrderBillID As Integer) As Boolean
        Dim bPartialData As Boolean = False

        On Error GoTo PROC_ERR

        ' Each part is looked up by the ID stored on the freshly loaded master bill, which is why
        ' the master must load first.
        If objOrderBill.LoadFromDB(lMyOrderBillID) Then
            objCustom.LoadFromDB(objOrderBill.OrderCustomID)
            objCustomer.LoadFromDB(objOrderBill.OrderCustomerID)
            objQuantity.LoadFromDB(objOrderBill.OrderQuantityID)
            objSubQty.LoadFromDB(objOrderBill.OrderSubQtyID)
            objPort.LoadFromDB(objOrderBill.OrderPortID)
            objDanger.LoadFromDB(objOrderBill.OrderDangerID)
            objStock.LoadFromDB(objOrderBill.OrderStockID)
            objSea.LoadFromDB(objOrderBill.OrderSeaID)
            objAir.LoadFromDB(objOrderBill.OrderAirID)
            objCusQty.LoadFromDB(objOrderBill.OrderCusQtyID)
            objCargoName.LoadFromDB(objOrderBill.OrderCargoNameID)
            objProfit.LoadFromDB(objOrderBill.OrderProfitID)
            objShipper.LoadFromDB(objOrderBill.OrderShipperID)
            objDisVslvoyage.LoadFromDB(objOrderBill.OrderDisVslvoyageID)

            bPartialData = True

        Else
            LoadDataFromDB = bPartialData

            Exit Function
        End If

        Return bPartialData

' Appends the current error text; LoadFromDB then reaches its own PROC_ERR as well, which clears
' every record.
PROC_ERR:

        strErrorMsg += ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Links a house bill to master bill lMyOrderBillID, and both IDs must be positive. The house
    ''' bill is loaded fresh and refused if it already has a positive OrderBillID, so a bill cannot
    ''' be moved between masters here; MakeHBLMoveOutMBL has to unlink it first.
    ''' </summary>
    Public Function MakeHBLAddToMBL(ByVal lMyOrderBillID As Integer, ByVal lMyHBillID As Integer) As Boolean
        Dim bResult As Boolean = False
        If lMyOrderBillID <= 0 Then
            strErrorMsg = "OrderBillID不能小于0"
            Return bResult
        End If
        If lMyHBillID <= 0 Then
            strErrorMsg = "HBillID不能小于0"
            Return bResult
        End If
        Try
            Dim objHBill As SvcHBill
            objHBill = New SvcHBill
            objHBill.SetService(G_objService)
            If Not objHBill.LoadFromDB(lMyHBillID) Then
                strErrorMsg = "分单数据加载出错 " & objHBill.ErrorMessage
                Return bResult
            End If
            If objHBill.OrderBillID > 0 Then
                strErrorMsg = "当前分单已添加了主单,请先刷新页面,再进行操作."
                Return bResult
            End If

            objHBill.OrderBillID = lMyOrderBillID

            ' The link is saved before the quantity step runs. If MakeMBLQTYReCalculate returns
            ' False, the house bill stays linked while this method still returns False.
            If Not objHBill.SaveToDB Then
                strErrorMsg = "分单数据保存出错 " & objHBill.ErrorMessage
                Return bResult
            End If

            '************************
            '数量重新分配
            '************************
            If Not MakeMBLQTYReCalculate(lMyOrderBillID) Then
                Return bResult
            End If
            '**************************
            '数量重新分配 End
            '**************************
            bResult = True
        Catch ex As Exception
            ' Logs under the method name and rethrows, so callers get the exception instead of a
            ' False result, and strErrorMsg is not set on this path.
            G_objService.Sys_WriteDebug("MakeHBLAddToMBL", ex.Message)
            Throw ex

        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' This is the reverse of MakeHBLAddToMBL. The house bill must currently point at exactly
    ''' lMyOrderBillID; otherwise it was already moved or unlinked, and the call is refused with a
    ''' refresh message.
    ''' </summary>
    Public Function MakeHBLMoveOutMBL(ByVal lMyOrderBillID As Integer, ByVal lMyHBillID As Integer) As Boolean
        Dim bResult As Boolean = False
        If lMyOrderBillID <= 0 Then
            strErrorMsg = "OrderBillID不能小于0"
            Return bResult
        End If
        If lMyHBillID <= 0 Then
            strErrorMsg = "HBillID不能小于0"
            Return bResult
        End If
        Try
            Dim objHBill As SvcHBill
            objHBill = New SvcHBill
            objHBill.SetService(G_objService)
            If Not objHBill.LoadFromDB(lMyHBillID) Then
                strErrorMsg = "分单数据加载出错 " & objHBill.ErrorMessage
                Return bResult
            End If
            If objHBill.OrderBillID <> lMyOrderBillID Then
                strErrorMsg = "当前分单已脱离了主单,请先刷新页面,再进行操作."
                Return bResult
            End If

            ' A value of -1 marks the house bill as having no master. MakeHBLAddToMBL accepts it
            ' again because it refuses only IDs above zero.
            objHBill.OrderBillID = -1


            ' As in MakeHBLAddToMBL, the unlink is saved before the quantity step, so a False from
            ' that step leaves the house bill already unlinked.
            If Not objHBill.SaveToDB Then
                strErrorMsg = "分单数据保存出错 " & objHBill.ErrorMessage
                Return bResult
            End If

            '************************
            '数量重新分配
            '************************
            If Not MakeMBLQTYReCalculate(lMyOrderBillID) Then
                Return bResult
            End If
            '************************
            '数量重新分配 End
            '************************
            bResult = True
        Catch ex As Exception
            ' Same logging and rethrow as MakeHBLAddToMBL, with no text placed in strErrorMsg.
            G_objService.Sys_WriteDebug("MakeHBLMoveOutMBL", ex.Message)
            Throw ex

        End Try
        Return bResult
    End Function
    ''' <summary>
    ''' 合并数量重新计算
    ''' </summary>
    ''' <param name="lMyOrderBillID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeMBLQTYReCalculate(ByVal lMyOrderBillID As String) As Boolean
        Dim bResult As Boolean = False


        Return bResult

    End Function

    Public Function MakeMBLLocked(ByVal lMyOrderBillID As Integer) As Boolean
        Dim bResult As Boolean = False


        Return bResult
    End Function

    Public Function MakeMBLFeeLocked(ByVal lMyOrderBillID As Integer) As Boolean
        Dim bResult As Boolean = False
        Return bResult

    End Function
    Public Function MakeTakeDataToAddHBL(ByVal lMyOrderBillID As Integer) As Boolean
        Dim bResult As Boolean = False

        Return bResult
    End Function
    ''' <summary>
    ''' 复制分单字段到主单字段.
    ''' </summary>
    Private Sub CopyHBLItemWithOBLItem()


    End Sub
    ''' <summary>
    ''' 抵港确认.
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ArrivalChk(lKey As Integer) As Boolean
        ' Works on local objects: the local objOrderBill hides the class field, so the bill held
        ' by this instance is neither read nor changed. One objHbl is reloaded for each house bill
        ' in turn.
        Dim objHbl As New SvcHBill
        Dim objOrderBill As New SvcOrderBill
        objOrderBill.SetService(G_objService)
        objHbl.SetService(G_objService)
        If Not objOrderBill.LoadFromDB(lKey) Then
            strErrorMsg = objOrderBill.ErrorMessage
            Return False
        End If
        Dim strSQL, strHBLID As String
        ' House bills belong to this master through their OrderBillID column; each returned ID is
        ' converted with CInt before loading.
        strSQL = "Select HBillID from SvcHBill where OrderBillID =" & lKey
        Dim dtHBillNO As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtHBillNO IsNot Nothing Then
            If dtHBillNO.Rows.Count > 0 Then
                For Each dr As DataRow In dtHBillNO.Rows
                    strHBLID = G_objService.SB_MyVal(dr("HBillID"))
                    ' A house bill that fails to load is skipped without any message.
                    If objHbl.LoadFromDB(CInt(strHBLID)) Then
                        '关联的订单未出运时 需要执行编号操作 否则不需要 
                        If objHbl.IOType = 0 Then
                            objHbl.IOType = 1   '已抵港已出运   
                            objHbl.IODate = Now
                            objHbl.IOPerNo = G_objService.LG_GetParaStr(101)   '当前用户编号！
                            ' A save failure is appended to strErrorMsg and the loop goes on, so
                            ' the method can still return True with error text present.
                            If Not objHbl.SaveToDB Then
                                strErrorMsg += objHbl.ErrorMessage
                            Else
                                '重新刷新舱单状态！
                                objHbl.ReFashHBLStatus(G_objService, strHBLID)
                                '添加日志
                                SvcHBill.HBillLog(G_objService, strHBLID, "抵港确认！")
                            End If
                        Else
                            ' House bills whose IOType is already set still get their status
                            ' refreshed.
                            objHbl.ReFashHBLStatus(G_objService, strHBLID)
                        End If
                    End If
                Next
                '关联的订单未出运时 需要执行编号操作 否则不需要 
                objOrderBill.IOType = 1
                ' The master is marked only when at least one house bill row came back. With none,
                ' the method returns True and changes nothing. A failed master save is the only
                ' failure that returns False after the loop.
                If Not objOrderBill.SaveToDB() Then
                    strErrorMsg += CType(objOrderBill, LanleTec.SvcOrderBill).ErrorMessage
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' 是否配舱
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoMakingPlan(lKey As Integer) As Boolean
        ' Uses the same local-object pattern as ArrivalChk, so this instance's own bill is
        ' untouched.
        Dim objHbl As New SvcHBill
        Dim objOrderBill As New SvcOrderBill
        objOrderBill.SetService(G_objService)
        objHbl.SetService(G_objService)
        If Not objOrderBill.LoadFromDB(lKey) Then
            strErrorMsg = objOrderBill.ErrorMessage
            Return False
        End If
        ' A master already at PlanFlag 1 is refused, so a second confirmation returns False with
        ' that message.
        If objOrderBill.PlanFlag = 1 Then
            strErrorMsg = "已配舱确认！"
            Return False
        End If
        Dim strSQL, strHBLID As String
        strSQL = "Select HBillID from SvcHBill where OrderBillID =" & lKey
        Dim dtHBillNO As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtHBillNO IsNot Nothing Then
            If dtHBillNO.Rows.Count > 0 Then
                For Each dr As DataRow In dtHBillNO.Rows
                    strHBLID = G_objService.SB_MyVal(dr("HBillID"))
                    If objHbl.LoadFromDB(CInt(strHBLID)) Then
                        '关联的订单未配舱时 需要执行确认 否则不执行 
                        If objHbl.PlanFlag = 0 Then
                            objHbl.PlanFlag = 1
                            objHbl.PlanDate = Now
                            objHbl.PlanPerNo = G_objService.LG_GetParaStr(101)   '当前用户编号！
                            If Not objHbl.SaveToDB Then
                                strErrorMsg += objHbl.ErrorMessage
                            Else
                                ' The master is saved inside the loop, once for each loaded house
                                ' bill, and the result of that save is ignored. A single loaded
                                ' house bill, whether newly confirmed or already confirmed, is
                                ' enough to set PlanFlag on the master.
                                objOrderBill.PlanFlag = 1
                                objOrderBill.SaveToDB()
                                '重新刷新舱单状态！
                                objHbl.ReFashHBLStatus(G_objService, strHBLID)
                                '添加日志
                                SvcHBill.HBillLog(G_objService, strHBLID, "配舱确认！")
                            End If
                        Else
                            objOrderBill.PlanFlag = 1
                            objOrderBill.SaveToDB()
                        End If
                    End If
                Next

            End If
        End If
        ' Returns True even when a house bill save failed; those failures are collected in
        ' strErrorMsg.
        Return True
    End Function

    ''' <summary>
    ''' 出运确认
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DoShipping(lKey As Integer) As Boolean
        ' Uses the same local-object pattern as ArrivalChk; the master must not already have
        ' IOType 1.
        Dim objHbl As New SvcHBill
        Dim objOrderBill As New SvcOrderBill
        objOrderBill.SetService(G_objService)
        objHbl.SetService(G_objService)
        If Not objOrderBill.LoadFromDB(lKey) Then
            strErrorMsg = objOrderBill.ErrorMessage
            Return False
        End If
        If objOrderBill.IOType = 1 Then
            strErrorMsg = "已出运确认！"
            Return False
        End If
        Dim strSQL, strHBLID As String
        strSQL = "Select HBillID from SvcHBill where OrderBillID =" & lKey
        Dim dtHBillNO As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtHBillNO IsNot Nothing Then
            If dtHBillNO.Rows.Count > 0 Then
                For Each dr As DataRow In dtHBillNO.Rows
                    strHBLID = G_objService.SB_MyVal(dr("HBillID"))
                    If objHbl.LoadFromDB(CInt(strHBLID)) Then
                        ' Every linked house bill must be released. The first unreleased one stops
                        ' the method with False, and house bills handled before it stay saved. The
                        ' master flag is saved only after every house bill has passed.
                        If objHbl.CustomRelFlag = 1 Then '已放行
                            '关联的订单未出运时 需要执行编号及出运操作 否则不执行
                            If objHbl.IOType = 0 Then
                                objHbl.IOType = 1 '已抵港已出运  
                                objHbl.IODate = Now
                                objHbl.IOPerNo = G_objService.LG_GetParaStr(101)   '当前用户编号！
                                If Not objHbl.SaveToDB Then
                                    strErrorMsg += objHbl.ErrorMessage
                                    Return False
                                Else
                                    ' Sets the flag only in memory here; the master is saved once
                                    ' after the loop.
                                    objOrderBill.IOType = 1

                                    '重新刷新舱单状态！
                                    objHbl.ReFashHBLStatus(G_objService, strHBLID)
                                    '添加日志
                                    SvcHBill.HBillLog(G_objService, strHBLID, "出运确认！")
                                End If
                            Else
                                objOrderBill.IOType = 1
                            End If
                        Else
                            ' Appends the house bill ID to the message; for example, a house bill
                            ' with ID 17 adds ID=17 followed by the not-released text.
                            strErrorMsg += "ID=" & strHBLID & "未放行！"
                            Return False
                        End If
                    End If
                Next
                ' The loaded master had an IOType other than 1, so this is true only if the loop
                ' set it for at least one loaded house bill; the result of the save is not
                ' checked.
                If objOrderBill.IOType = 1 Then
                    objOrderBill.SaveToDB()
                End If
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Returns False when any house bill under master lOBLID has MBLCloseFlag 1, and True
    ''' otherwise, including when the query returns no table. Nothing is written to the database.
    ''' </summary>
    Public Function UnLock(ByVal lOBLID As Integer) As Boolean
        Dim strSQL As String = "select MBLCloseFlag from svchbill where MBLCloseFlag=1 and orderbillID =" & lOBLID
        Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                Return False
            End If
        End If
        Return True
    End Function
End Class
