' Groups one import or export record (ConMImEx) with its status record and its order customer,
' quantity, port, discharge voyage and voyage parts, and loads, saves, clears and services them as
' a unit. LoadFromDB reads the main record first and then each part by the ID that record holds.
' SaveToDB writes the main record before the parts, because every part is saved against its
' ConMImExID. SetService must be called before any database work, since the parts, SetImExOBL and
' DoingIt all use the server stored in G_objService. On the first-save path, AfterSaveNew links
' the parts, takes their IDs from the order bill when one is set, and saves the main record again
' so those IDs are kept.
Option Explicit On
Option Strict On
Public Class ConCBImEx
    ''' <summary>
    ''' Holds the last error text. The load methods append to it rather than reset it, so earlier
    ''' messages stay in front; SaveToDB overwrites it.
    ''' </summary>
    Private strErrorMsg As String
    'OrderBill
    Private objImEx As ConMImEx
    ''' <summary>
    ''' Linked through objImEx.ConStatusID and saved with type 1 against ConMImExID, unlike the type
    ''' 0 that ConCBMain uses for its own status.
    ''' </summary>
    Private objConStatus As ConMStatus
    Private objCustomer As AWSvcMain.SvcOrderCustomer
    Private objQuantity As AWSvcMain.SvcOrderQuantity         'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
    Private objPort As AWSvcMain.SvcOrderPort
    Private objDisVslvoyage As AWSvcMain.SvcDisVslvoyage
    ''' <summary>
    ''' Unlike the other parts, this one is left out of objStatus in both directions, but it is
    ''' loaded, saved, cleared and serviced with them.
    ''' </summary>
    Private objVslvoyage As AWSvcMain.SvcOrderVslvoyage
    '
    Public ReadOnly Property Obj_ConMImEx() As ConMImEx
        Get
            Obj_ConMImEx = objImEx
        End Get
    End Property
    Public ReadOnly Property Obj_ConStatus() As ConMStatus
        Get
            Obj_ConStatus = objConStatus
        End Get
    End Property
    Public ReadOnly Property Obj_Customer() As AWSvcMain.SvcOrderCustomer
        Get
            Obj_Customer = objCustomer
        End Get
    End Property
    Public ReadOnly Property Obj_Quantity() As AWSvcMain.SvcOrderQuantity   'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
        Get
            Obj_Quantity = objQuantity
        End Get
    End Property
    Public ReadOnly Property Obj_Port() As AWSvcMain.SvcOrderPort
        Get
            Obj_Port = objPort
        End Get
    End Property
    Public ReadOnly Property Obj_DisVslvoyage() As AWSvcMain.SvcDisVslvoyage
        Get
            Obj_DisVslvoyage = objDisVslvoyage
        End Get
    End Property
    Public ReadOnly Property Obj_Vslvoyage() As AWSvcMain.SvcOrderVslvoyage
        Get
            Obj_Vslvoyage = objVslvoyage
        End Get
    End Property
    '
    Public Property objStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Dim bTest As Boolean
            ' A SysObjStatusDel main record wins outright. Otherwise the whole is Add if the main
            ' record or any of customer, quantity, port or discharge voyage is Add, and System if
            ' none is; for example, a System main record with an Add port gives Add.
            If objImEx.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
                objStatus = objImEx.objStatus
            Else
                bTest = False
                If objImEx.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If objCustomer.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If objQuantity.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If objPort.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True 'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
                If objDisVslvoyage.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If bTest Then
                    objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd
                Else
                    objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusSystem
                End If
            End If
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Values are pushed only when the main record differs, so if it already holds Value
            ' the parts are left as they are even if theirs differ. objVslvoyage and objConStatus
            ' are never set here.
            If objImEx.objStatus <> Value Then
                objImEx.objStatus = Value
                objCustomer.ObjStatus = Value
                objQuantity.ObjStatus = Value              'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
                objPort.ObjStatus = Value
                objDisVslvoyage.ObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '
    Public Sub New()
        '
        objImEx = New ConMImEx
        objConStatus = New ConMStatus
        objCustomer = New AWSvcMain.SvcOrderCustomer
        objQuantity = New AWSvcMain.SvcOrderQuantity      'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
        objPort = New AWSvcMain.SvcOrderPort
        objDisVslvoyage = New AWSvcMain.SvcDisVslvoyage
        objVslvoyage = New AWSvcMain.SvcOrderVslvoyage
        ' Every new instance starts from cleared parts, the same state that ClearData gives.
        SetDefaultNew()
    End Sub
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected server is accepted. It is stored in G_objService, which is not a field
        ' of this class, and then handed to every part.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetServiceOther()
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Function LoadFromDB(ByVal lOrderBillKey As Integer) As Boolean
        On Error GoTo EndError
        ' A negative key returns False at once, without clearing data or setting a message; a key
        ' of zero goes on to the load.
        If lOrderBillKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        'Server Start OK ?
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            '
            If LoadDataFromDB(lOrderBillKey) Then
                LoadFromDB = True
            Else
                GoTo EndError
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EndError
        End If
        Exit Function
' Any failure, including a runtime error caught by On Error, clears all parts so that no
' half-loaded record stays, then appends the ErrorToString() text to the message.
EndError:
        'Set Default Clear
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    Public Function SaveToDB() As Boolean
        ' This SysObjStatusDel path is the one that calls AfterSaveNew, which runs after the main
        ' record has been saved and holds its ConMImExID, so the parts can be linked to it.
        If objImEx.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
            If objImEx.SaveToDB Then
                'if the objimex  is new add will set other flg

                AfterSaveNew()
                SaveToDB = True
            Else
                strErrorMsg = objImEx.ErrorMessage
                Exit Function
            End If
        Else
            'first false  [0:not new]
            If Not objImEx.SaveToDB() Then
                strErrorMsg = objImEx.ErrorMessage
                Exit Function
            End If
            'Con status saveing
            objConStatus.SaveToDB(1, objImEx.ConMImExID)
            'Save
            '
            If objCustomer.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
                ' Each part is saved under the SysTsMImEx share type against ConMImExID, so the
                ' main record is saved before them. Parts still new (SysObjStatusDel) are skipped.
                objCustomer.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID)
            End If
            '
            If objQuantity.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then      'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
                ' The extra 0 argument is passed only to the quantity save, here and in
                ' AfterSaveNew.
                objQuantity.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID, 0)
            End If
            If objPort.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
                objPort.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID)
            End If
            If objDisVslvoyage.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
                objDisVslvoyage.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID)
            End If
            'ver 1.0.41.27 add for R036 on 2009-04-22
            If objVslvoyage.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
                objVslvoyage.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID)
            End If
            SaveToDB = True
        End If
        ' Both branches end here with True; only the early exits after a failed main save return
        ' False.
        SaveToDB = True
    End Function
    Public Function CopyFromDB(ByVal bNewOBL As Boolean, Optional ByVal lBillKey As Integer = -1) As Boolean
    End Function
    Public Function Delete(Optional ByVal lBillKey As Integer = -1) As Boolean
    End Function
    '
    Private Function LoadDataFromDB(ByVal lOrderBillKey As Integer) As Boolean
        On Error GoTo EndError
        '
        LoadDataFromDB = False
        ' Only the main load decides the result. Each part is then loaded by the ID stored in the
        ' main record, and the results of those loads are ignored.
        If objImEx.LoadFromDB(lOrderBillKey) Then
            objConStatus.LoadFromDB(objImEx.ConStatusID)
            '
            objCustomer.LoadFromDB(objImEx.OrderCustomerID)
            objQuantity.LoadFromDB(objImEx.OrderQuantityID)
            objPort.LoadFromDB(objImEx.OrderPortID)
            objDisVslvoyage.LoadFromDB(objImEx.OrderDisVslvoyageID)
            'ver1.0.41.25 add for R032 on 2009-04-22
            objVslvoyage.LoadFromDB(objImEx.OrderVslvoyageID)
            'ver1.0.41.25 end
            LoadDataFromDB = True
        Else
            Exit Function
        End If
        Exit Function
EndError:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    '
    Public Sub ClearData()
        ' Clears every part, including the status and voyage parts, but leaves strErrorMsg and the
        ' service unchanged.
        objImEx.ClearData()
        objCustomer.ClearData()
        objQuantity.ClearData()      'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
        objPort.ClearData()
        objDisVslvoyage.ClearData()
        objVslvoyage.ClearData()
        objConStatus.ClearData()
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    Private Sub SetServiceOther()
        objImEx.SetService(G_objService)
        objCustomer.SetService(G_objService)
        objQuantity.SetService(G_objService)          'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
        objPort.SetService(G_objService)
        objDisVslvoyage.SetService(G_objService)
        objVslvoyage.SetService(G_objService)
        objConStatus.SetService(G_objService)
    End Sub
    '
    Private Sub AfterSaveNew()
        '
        objConStatus.SetService(G_objService)
        ' Saved with type 1 against ConMImExID. The new ID goes into ConStatusID only if the save
        ' succeeds, and it reaches the database through the objImEx.SaveToDB call that ends this
        ' method.
        If objConStatus.SaveToDB(1, objImEx.ConMImExID) Then objImEx.ConStatusID = objConStatus.ConMStatusID
        'set order  bill info
        'ver 1.0.18.228 add for VIP on 2008-1-16
        If objImEx.OrderBillID <= 0 Then
            objImEx.SaveToDB()
            Exit Sub
        End If
        'ver 1.0.40.03 add on 2008-12-22
        ' R003 导入动态数据时,系统自动产生的数据要自动带入对应的打单信息。
        '
        SetImExOBL()
        'set customer info
        If objImEx.OrderCustomerID < 0 Then
            ' SetImExOBL has already run, so a part is saved only when its ID is still negative,
            ' and its new ID is written back only on success. For example, a bill with
            ' OrderCustomerID 57 sets that ID and this save is skipped, while a bill that fails to
            ' load leaves the IDs as they were.
            If objCustomer.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID) Then
                objImEx.OrderCustomerID = objCustomer.OrderCustomerID
            End If
        End If
        'set 提单船次信息 'ver1.0.41.25 add for R032 on 2009-04-22

        If objImEx.OrderVslvoyageID < 0 Then
            If objVslvoyage.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID) Then
                objImEx.OrderVslvoyageID = objVslvoyage.OrderVslvoyageID
            End If
        End If
        '

        'set port info
        If objImEx.OrderPortID < 0 Then
            If objPort.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID) Then
                objImEx.OrderPortID = objPort.OrderPortID
            End If
        End If
        'set Dis Vslvoyage info
        If objImEx.OrderDisVslvoyageID < 0 Then
            If objDisVslvoyage.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID) Then
                objImEx.OrderDisVslvoyageID = objDisVslvoyage.OrderDisVslvoyageID
            End If
        End If
        'set quantity   'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
        If objImEx.OrderQuantityID < 0 Then
            If objQuantity.SaveToDB(CalvoBex.SysConst.SvcTabShareTypeConstants.SysTsMImEx, objImEx.ConMImExID, 0) Then
                objImEx.OrderQuantityID = objQuantity.OrderQuantityID
            End If
        End If
        'ver 1.0.18.228 end
        '
        objImEx.SaveToDB()
    End Sub
    Private Sub SetImExOBL()
        ' A fresh order bill object is made on each call, and its service must be set before
        ' LoadFromDB.
        Dim objOBill As New AWSvcMain.SvcOrderBill
        'ver1.0.40.02 add for 624 on 2008-12-09
        objOBill.SetService(G_objService)
        ' The part IDs and OrderBillCode are overwritten only when the bill loads; otherwise
        ' objImEx keeps its own values.
        If objOBill.LoadFromDB(objImEx.OrderBillID) Then
            objImEx.OrderVslvoyageID = objOBill.OrderVslvoyageID       'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
            objImEx.OrderCustomerID = objOBill.OrderCustomerID
            objImEx.OrderPortID = objOBill.OrderPortID                  'ver 1.0.17.33 add for common
            objImEx.OrderDisVslvoyageID = objOBill.OrderDisVslvoyageID  'ver 1.0.17.33 add for customer
            objImEx.OrderQuantityID = objOBill.OrderQuantityID          'ver 1.0.17.104 change for 获得单个对象 AWSvcMain.SvcOrderQuantity
            'dd mark the obl is no in order is charge
            objImEx.OrderBillCode = objOBill.OrderBillCode 'ver 1.0.17.33 end
        End If
    End Sub
    'Doing it import /export
    Public Function DoingIt(ByVal lKey As Integer, ByVal lType As Integer, _
                                                Optional ByVal bToOperate As Boolean = True, _
                                                Optional ByVal bToMain As Boolean = True) As Boolean
        DoingIt = False
        ' The reload is skipped only when this object already holds the requested record in System
        ' status. Any other status, or a different key, reloads it from the database.
        If objImEx.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusSystem And objImEx.ConMImExID = lKey Then
        Else
            ' A failed load jumps to EndError, where nothing is set, so the result stays False.
            If Not LoadFromDB(lKey) Then GoTo EndError
        End If
        'Do
        Dim objConB As New ConMCon
        Dim objConOP As ConMOperate
        Dim iTemp As Integer
        iTemp = 0
        ' The operate code comes from system value 20011 for type 1 and 20016 for type 2. Any
        ' other ConImExType leaves it at 0, so OverOperate is not called.
        If objImEx.ConImExType = 1 Then iTemp = CInt(G_objService.DB_GetSystemValue(20011))
        If objImEx.ConImExType = 2 Then iTemp = CInt(G_objService.DB_GetSystemValue(20016))
        '
        objConB.SetService(G_objService)
        objConOP = New ConMOperate
        ' The container record named by ConMConID is loaded; if it does not load, the method
        ' returns False.
        If objConB.LoadFromDB(objImEx.ConMConID) Then
            If iTemp > 0 Then
                ' OverOperate is called on the container's ConOperateID with the code read again
                ' below and with the operator, date and time held in objConStatus.
                objConOP.SetService(G_objService)
                If objImEx.ConImExType = 1 Then iTemp = CInt(G_objService.DB_GetSystemValue(20011))
                If objImEx.ConImExType = 2 Then iTemp = CInt(G_objService.DB_GetSystemValue(20016))
                'both then set
                objConOP.OverOperate(True, objConB.ConOperateID, iTemp, "", True, objConStatus.OperatePersonNo, CStr(objConStatus.OperateDate), objConStatus.OperateTime, 1)
                'obj to con main
            End If
            ' When bToMain is set, this record's status is copied into the container's status
            ' record, ConStatusID.
            If bToMain Then objConStatus.CopyTo(objConB.ConStatusID)
            DoingIt = True
        Else
            GoTo EndError
        End If
' Both success and failure reach this label, which only ends the function with whatever result was
' already set.
EndError:
    End Function
    '
End Class
