' Combines an order master bill with ten sub-record objects (customs, customer, three quantity
' records, air, sea, port, danger, stock), each exposed as a read-only property. SetService must
' succeed first: it stores a connected server in G_objService and hands it to all eleven objects.
' LoadFromDB loads the master by ID, then loads each part by the IDs the master holds. SaveToDB on
' a new bill saves the parts first, copies their IDs into the master, and deletes saved records if
' any step fails. ObjStatus rolls all the statuses up into one value, and two methods attach or
' detach a house bill by rewriting its OrderBillID.
Imports AWFMSBASE
''' <summary>
''' 主单综合处理
''' </summary>
Public Class SvcCBWholeBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Last failure text, read through ErrorMessage; it is never cleared on success, so it means
    ''' something only after a method returns False.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Master record: its ObjStatus chooses between the insert and update paths in SaveToDB, and
    ''' its ID fields point at every other part.
    ''' </summary>
    Private objOrderBill As New SvcOrderBill
    Private objCustom As New SvcOrderCustom
    Private objCustomer As New SvcOrderCustomer
    Private objQuantity As New SvcOrderQuantity
    ''' <summary>
    ''' objQuantity, objSubQty and objCusQty share SvcOrderQuantity but are linked through separate
    ''' master fields: OrderQuantityID, OrderSubQtyID and OrderCusQtyID.
    ''' </summary>
    Private objSubQty As New SvcOrderQuantity
    Private objAir As New SvcOrderAir
    Private objSea As New SvcOrderSea
    Private objPort As New SvcOrderPort
    Private objDanger As New SvcOrderDanger
    Private objStock As New SvcOrderStock
    Private objCusQty As New SvcOrderQuantity
    ' --------------------------------------------------------------- -
    ' 属性定义
    ' --------------------------------------------------------------- -
    ''' <summary>
    ''' 订单主单
    ''' </summary>
    Public ReadOnly Property Obj_OrderBill() As SvcOrderBill
        Get
            ' Each property returns the held instance itself, so edits made through it are what
            ' SaveToDB writes.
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
    ''' <summary>
    ''' 对象 读写属性
    ''' </summary>
    Public Overloads Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Dim bEdit As Boolean
            ' A master in OBJ_UNDEFINED means a bill not yet saved, and that status is reported
            ' whatever the parts hold.
            If objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_UNDEFINED Then
                ObjStatus = objOrderBill.ObjStatus
            Else
                ' Otherwise any one of the eleven objects in OBJ_EDIT makes the result OBJ_EDIT,
                ' else OBJ_LOADED; for example, master loaded and only objPort edited gives
                ' OBJ_EDIT.
                bEdit = False
                If objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objCustom.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objSubQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objAir.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objSea.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objDanger.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objStock.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If objCusQty.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT Then bEdit = True
                If bEdit Then
                    ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT
                Else
                    ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
                End If
            End If
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Only the master is compared: if it already equals value, the parts are left as they
            ' are even when their statuses differ.
            If objOrderBill.ObjStatus <> value Then
                objOrderBill.ObjStatus = value
                objCustom.ObjStatus = value
                objCustomer.ObjStatus = value
                objQuantity.ObjStatus = value
                objSubQty.ObjStatus = value
                objAir.ObjStatus = value
                objSea.ObjStatus = value
                objPort.ObjStatus = value
                objDanger.ObjStatus = value
                objStock.ObjStatus = value
                objCusQty.ObjStatus = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' 获取最后一次错误代码
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    Public Sub New()
        ' Resets all eleven objects so a new aggregate starts from their cleared state.
        ClearData()
    End Sub
    ' --------------------------------------------------------------- -
    ' 外部方法定义
    ' --------------------------------------------------------------- -
    ''' <summary>
    ''' 为对象设置数据库服务
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' --- >>> Step.1 判断服务提供者
        If objSvc.DB_IsConnect Then
            ' The service is stored only when it reports a connection; on False, G_objService and
            ' the parts keep whatever they had.
            G_objService = objSvc
            ' Must follow the assignment, because SetServiceOther hands G_objService to each part.
            SetServiceOther()
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Needs SetService to have succeeded, since it reads G_objService before loading.
    ''' </summary>
    Public Function LoadFromDB(ByVal lMyOrderBillID As Integer) As Boolean
        LoadFromDB = False
        ' On Error GoTo L1
        ' --- >>> Step.1 检查前置条件
        If lMyOrderBillID < 0 Then
            strErrorMsg = "数据不存在,lMyOrderBillID不能小于0"
            Exit Function
        End If
        If G_objService.DB_IsConnect Then
            ' A failed master load or a lost connection reaches L1, which clears every object so
            ' no half-loaded bill remains.
            If Not LoadDataFromDB(lMyOrderBillID) Then GoTo L1
            LoadFromDB = True
        Else
            strErrorMsg = "链接数据库失败!"
            GoTo L1
        End If
        Exit Function
L1:
        ClearData()
        ' ErrorToString() adds the text for the current Err number, which is empty when no runtime
        ' error is set.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function SaveToDB() As Boolean
        ' Starts True: the insert path jumps to L2 at its first failure, while the update path
        ' keeps going and only clears this flag.
        SaveToDB = True
        'On Error GoTo L2
        ' 如果是对象是新创建的
        If objOrderBill.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_UNDEFINED Then
            If Not objCustom.SaveToDB() Then
                strErrorMsg = objCustom.ErrorMessage
                GoTo L2
            End If
            If Not objCustomer.SaveToDB() Then
                strErrorMsg = objCustomer.ErrorMessage
                GoTo L2
            End If
            If Not objQuantity.SaveToDB() Then
                strErrorMsg = objQuantity.ErrorMessage
                GoTo L2
            End If
            If Not objSubQty.SaveToDB() Then
                strErrorMsg = objSubQty.ErrorMessage
                GoTo L2
            End If
            If Not objAir.SaveToDB() Then
                strErrorMsg = objAir.ErrorMessage
                GoTo L2
            End If
            If Not objSea.SaveToDB() Then
                strErrorMsg = objSea.ErrorMessage
                GoTo L2
            End If
            If Not objPort.SaveToDB() Then
                strErrorMsg = objPort.ErrorMessage
                GoTo L2
            End If
            If Not objDanger.SaveToDB() Then
                strErrorMsg = objDanger.ErrorMessage
                GoTo L2
            End If
            If Not objStock.SaveToDB() Then
                strErrorMsg = objStock.ErrorMessage
                GoTo L2
            End If
            If Not objCusQty.SaveToDB() Then
                strErrorMsg = objCusQty.ErrorMessage
                GoTo L2
            End If
            ' Copies each part's new ID into its master field; this must come after all part saves
            ' and before the master save.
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
            ' The edit stamp is refreshed on both paths, insert and update, right before the
            ' master is saved.
            objOrderBill.EditTimeStamp = DateToStamp(Now)
            ' The bill code is generated only on insert, from ImExType and AirSeaType, so both
            ' must be set before the first save.
            objOrderBill.OrderBillCode = MakeMBLFlowNo(objOrderBill.ImExType, objOrderBill.AirSeaType, G_objService)
            If Not objOrderBill.SaveToDB() Then
                strErrorMsg = objOrderBill.ErrorMessage
                GoTo L2
            End If
        Else
            ' Existing bill: the master goes first and every part is still tried after a failure.
            ' Nothing is rolled back, and strErrorMsg keeps the last failing message; for example,
            ' it holds objPort's message if both objAir and objPort fail.
            objOrderBill.EditTimeStamp = DateToStamp(Now)
            If Not objOrderBill.SaveToDB() Then
                strErrorMsg = objOrderBill.ErrorMessage
                SaveToDB = False
            End If
            If Not objCustom.SaveToDB() Then
                strErrorMsg = objCustom.ErrorMessage
                SaveToDB = False
            End If
            If Not objCustomer.SaveToDB() Then
                strErrorMsg = objCustomer.ErrorMessage
                SaveToDB = False
            End If
            If Not objQuantity.SaveToDB() Then
                strErrorMsg = objQuantity.ErrorMessage
                SaveToDB = False
            End If
            If Not objSubQty.SaveToDB() Then
                strErrorMsg = objSubQty.ErrorMessage
                SaveToDB = False
            End If
            If Not objAir.SaveToDB() Then
                strErrorMsg = objAir.ErrorMessage
                SaveToDB = False
            End If
            If Not objSea.SaveToDB() Then
                strErrorMsg = objSea.ErrorMessage
                SaveToDB = False
            End If
            If Not objPort.SaveToDB() Then
                strErrorMsg = objPort.ErrorMessage
                SaveToDB = False
            End If
            If Not objDanger.SaveToDB() Then
                strErrorMsg = objDanger.ErrorMessage
                SaveToDB = False
            End If
            If Not objStock.SaveToDB() Then
                strErrorMsg = objStock.ErrorMessage
                SaveToDB = False
            End If
            If Not objCusQty.SaveToDB() Then
                strErrorMsg = objCusQty.ErrorMessage
                SaveToDB = False
            End If
        End If
        ' Success and the whole update path leave here; only insert failures reach L2.
        Exit Function
L2:
        ' Rollback deletes every object whose ID is positive, parts first and the master last, so
        ' parts saved before the failing step are removed too; objects whose ID is not positive
        ' are skipped.
        If objCustom.OrderCustomID > 0 Then objCustom.Delete(objCustom.OrderCustomID)
        If objCustomer.OrderCustomerID > 0 Then objCustomer.Delete(objCustomer.OrderCustomerID)
        If objQuantity.OrderQuantityID > 0 Then objQuantity.Delete(objQuantity.OrderQuantityID)
        If objSubQty.OrderQuantityID > 0 Then objSubQty.Delete(objSubQty.OrderQuantityID)
        If objAir.OrderAirID > 0 Then objAir.Delete(objAir.OrderAirID)
        If objSea.OrderSeaID > 0 Then objSea.Delete(objSea.OrderSeaID)
        If objPort.OrderPortID > 0 Then objPort.Delete(objPort.OrderPortID)
        If objDanger.OrderDangerID > 0 Then objDanger.Delete(objDanger.OrderDangerID)
        If objStock.OrderStockID > 0 Then objStock.Delete(objStock.OrderStockID)
        If objCusQty.OrderQuantityID > 0 Then objCusQty.Delete(objCusQty.OrderQuantityID)
        If objOrderBill.OrderBillID > 0 Then objOrderBill.Delete(objOrderBill.OrderBillID)
        SaveToDB = False
    End Function
    ''' <summary>
    ''' 清空数据
    ''' </summary>
    Public Sub ClearData()
        ' False is passed to every object's ClearData alike; this is the reset used by New and by
        ' a failed LoadFromDB.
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
    End Sub

    ' --------------------------------------------------------------- -
    ' 内部方法定义
    ' --------------------------------------------------------------- -
    ''' <summary>
    ''' 设置服务
    ''' </summary>
    Private Sub SetServiceOther()
        ' Every object gets the same server object, so all of them read and write through
        ' G_objService.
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
    End Sub
    ''' <summary>
    ''' 加载数据
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lMyOrderBillID As Integer) As Boolean
        LoadDataFromDB = False
        'On Error GoTo L0
        If objOrderBill.LoadFromDB(lMyOrderBillID) Then

            ' Part load results are ignored: once the master loads, the method returns True even
            ' if some part fails to load.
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
            LoadDataFromDB = True
        Else
            Exit Function
        End If

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    Public Function MakeHBLAddToMBL(ByVal lMyOrderBillID As Integer, ByVal lMyHBillID As Integer) As Boolean
        MakeHBLAddToMBL = False
        ' Both IDs must be positive; zero and negatives are refused before any database work.
        If lMyOrderBillID <= 0 Then
            strErrorMsg = "OrderBillID不能小于0"
            Exit Function
        End If

        If lMyHBillID <= 0 Then
            strErrorMsg = "HBillID不能小于0"
            Exit Function
        End If
        Try
            ' A new SvcHBill loads the house bill whose OrderBillID is rewritten below.
            Dim objH As New SvcHBill
            ' The house bill uses the same server as this aggregate, which SetService must already
            ' have set.
            objH.SetService(G_objService)
            If Not objH.LoadFromDB(lMyHBillID) Then
                ' The house bill's own ErrorMessage is appended so the caller sees why the load
                ' failed.
                strErrorMsg = "分单数据加载出错 " & objH.ErrorMessage
                Exit Function
            End If
            ' Any positive OrderBillID means the house bill is already attached, so a stale page
            ' cannot move it to another master.
            If objH.OrderBillID > 0 Then
                strErrorMsg = "当前分单已添加了主单,请先刷新页面,再进行操作."
                Exit Function
            End If
            objH.OrderBillID = lMyOrderBillID
            If Not objH.SaveToDB() Then
                strErrorMsg = "分单数据保存出错 " & objH.ErrorMessage
                Exit Function
            End If
            ' The recalculation runs after the link is saved, so a False here makes the method
            ' return False while the house bill stays attached.
            If Not MakeMBLQTYReCalculate(lMyOrderBillID) Then Exit Function
            MakeHBLAddToMBL = True
        Catch ex As Exception
            ' Exceptions are logged under the method name through Sys_WriteDebug, then rethrown to
            ' the caller.
            G_objService.Sys_WriteDebug("MakeHBLAddToMBL", ex.Message)
            Throw ex
        End Try
    End Function

    Public Function MakeHBLMoveOutMBL(ByVal lMyOrderBillID As Integer, ByVal lMyHBillID As Integer) As Boolean
        MakeHBLMoveOutMBL = False
        If lMyOrderBillID <= 0 Then
            strErrorMsg = "OrderBillID不能小于0"
            Exit Function
        End If

        If lMyHBillID <= 0 Then
            strErrorMsg = "HBillID不能小于0"
            Exit Function
        End If
        Try
            Dim objH As New SvcHBill
            objH.SetService(G_objService)
            If Not objH.LoadFromDB(lMyHBillID) Then
                strErrorMsg = "分单数据加载出错 " & objH.ErrorMessage
                Exit Function
            End If
            ' -1 marks a detached house bill; only that exact value is refused, so any other
            ' OrderBillID, including another master's, is overwritten with -1.
            If objH.OrderBillID = -1 Then
                strErrorMsg = "当前分单已脱离了主单,请先刷新页面,再进行操作."
                Exit Function
            End If
            objH.OrderBillID = -1 '设置为脱离主单
            If Not objH.SaveToDB() Then
                strErrorMsg = "分单数据保存出错 " & objH.ErrorMessage
                Exit Function
            End If
            ' Recalculates the master ID passed in, not one read from the house bill; as above, a
            ' False here leaves the detach saved.
            If Not MakeMBLQTYReCalculate(lMyOrderBillID) Then Exit Function
            MakeHBLMoveOutMBL = True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("MakeHBLMoveOutMBL", ex.Message)
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' 重算主单下面已发生数量
    ''' </summary>
    ''' <param name="lMyOrderBillID">主单ID</param>
    Public Function MakeMBLQTYReCalculate(ByVal lMyOrderBillID As String) As Boolean
        MakeMBLQTYReCalculate = False

    End Function
    ''' <summary>
    ''' 将主单锁定(不允许操作)
    ''' </summary>
    Public Function MakeMBLLocked(ByVal lMyOrderBillID As Integer) As Boolean
        MakeMBLLocked = False

    End Function
    ''' <summary>
    ''' 主单费用锁定(不允许添加费用及借贷)
    ''' </summary>
    Public Function MakeMBLFeeLocked(ByVal lMyOrderBillID As Integer) As Boolean
        MakeMBLFeeLocked = False

    End Function
    ''' <summary>
    ''' 从主单基础数据新建数据
    ''' </summary>
    Public Function MakeTakeDataToAddHBL(ByVal lMyOrderBillID As Integer) As Boolean
        MakeTakeDataToAddHBL = False

    End Function
End Class
