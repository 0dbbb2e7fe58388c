' Adds business rules for truck transport and stock records on top of the base data classes:
' checks before saves, deletes that cascade, and recalculation of summed quantity, weight and
' volume. Totals flow upward: saving or deleting a stock detail re-sums its stock item, which then
' totals its stock and cargo item, and its transport item, whose MakeTotal re-sums the transport
' bill and then the car bill. Deletes flow the other way, removing a transport bill's items, each
' item's stock details, and the bill itself once its last item is gone. Every helper object is
' given the caller's service through SetService before use, so all reads and writes go through one
' service. Line sites keep a 1-based order per line number that adding, deleting and moving
' maintain.
Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex

''' <summary>
''' Adds no members to the base stock barcode type.
''' </summary>
Public Class TrkStockBarCode
    Inherits Fennoza.AWTruckBase.TrkStockBarCode

End Class

Public Class TrkStockDetail
    Inherits Fennoza.AWTruckBase.TrkStockDetail
    ''' <summary>
    ''' For a new detail, refuses to save unless the cargo item, stock item and stock IDs are
    ''' positive and the quantity is nonzero; a negative quantity passes. After the base save
    ''' succeeds it recalculates the totals of the linked transport item and stock item, which in
    ''' turn cascade to the transport bill, car bill, stock and cargo item.
    ''' </summary>
    Public Overloads Function SaveToDB() As Boolean
    
        ' The checks apply only to a new object; an existing detail goes straight to the base
        ' save.
        If ObjStatus = SysObjStatusConstants.SysObjStatus_New Then
            If Me.TrkCargoItemID < 1 Then
                Me.ErrorMessage = "TrkCargoItemID不能为空!"
                Return False
            End If
            If Me.TrkStockItemID < 1 Then
                Me.ErrorMessage = "TrkStockItemID不能为空!"
                Return False
            End If
            If Me.TrkStockID < 1 Then
                Me.ErrorMessage = "TrkStockID不能为空!"
                Return False
            End If
            If Me.StockDtlQty = 0 Then
                Me.ErrorMessage = "入库明细数量不能为空!"
                Return False
            End If
        End If
        ' Totals are refreshed only after the row is written, because each MakeTotal reads detail
        ' rows back from the database rather than using this object's fields.
        If MyBase.SaveToDB = True Then
            '更新运输单的货品
            If Me.TrkTransItemID >= 1 Then
                Dim objTransItem As New TrkTransItem()
                objTransItem.SetService(Me.G_objService)
                objTransItem.MakeTotal(Me.TrkTransItemID)
            End If
            '更新入库货品
            If Me.TrkStockItemID >= 1 Then
                Dim objStockItem As New TrkStockItem()
                objStockItem.SetService(Me.G_objService)
                objStockItem.MakeTotal(Me.TrkStockItemID)
            End If
            If Me.TrkTransItemID >= 1 Then
                Dim objTransItem As New TrkTransItem()
                objTransItem.SetService(Me.G_objService)
                objTransItem.MakeTotal(Me.TrkTransItemID)
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Loads the detail first so its parent IDs are known, deletes it, then re-totals the transport
    ''' item and stock item it fed, so their sums no longer include the removed quantity. Returns
    ''' False if the load or the base delete fails.
    ''' </summary>
    Public Function Delete(ByVal lMyTrkStockDetailID As Integer) As Boolean
        If MyBase.LoadFromDB(lMyTrkStockDetailID) = True Then
            ' Parent IDs are copied before the row is removed so the totals can still be refreshed
            ' for the records it belonged to.
            Dim lMyTrkTransItemID As Integer = Me.TrkTransItemID
            Dim lMyTrkCargoItemID As Integer = Me.TrkCargoItemID
            Dim lMyTrkStockItemID As Integer = Me.TrkStockItemID
            Dim lMyTrkStockID As Integer = Me.TrkStockID
            If MyBase.Delete(lMyTrkStockDetailID) = True Then
                '更新TransItem
                If lMyTrkTransItemID >= 1 Then
                    Dim objTransItem As New TrkTransItem()
                    objTransItem.SetService(Me.G_objService)
                    objTransItem.MakeTotal(lMyTrkTransItemID)
                End If
                If lMyTrkStockItemID >= 1 Then
                    Dim objStockItem As New TrkStockItem()
                    objStockItem.SetService(Me.G_objService)
                    objStockItem.MakeTotal(lMyTrkStockItemID)
                End If
                Return True
            End If
        End If
        Return False
    End Function

End Class

Public Class TrkStockItem
    Inherits Fennoza.AWTruckBase.TrkStockItem

    ''' <summary>
    ''' A new stock item must name a positive stock and cargo item; an existing one is saved without
    ''' these checks. No totals are recalculated here.
    ''' </summary>
    Public Overloads Function SaveToDB() As Boolean
        If ObjStatus = SysObjStatusConstants.SysObjStatus_New Then
            If Me.TrkStockID < 1 Then
                Me.ErrorMessage = "TrkStockID不能为空!"
                Return False
            End If
            If Me.TrkCargoItemID < 1 Then
                Me.ErrorMessage = "TrkCargoItemID不能为空!"
                Return False
            End If
        End If
        If MyBase.SaveToDB = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Re-sums the six in/out totals of one stock item in a single UPDATE, then has its stock and
    ''' cargo item re-total themselves. An ID below 1, or an item that can't be loaded, does
    ''' nothing.
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyTrkStockItemID As Integer)
        If lMyTrkStockItemID < 1 Then
            Exit Sub
        End If
        Dim objStockItem As New TrkStockItem()
        objStockItem.SetService(Me.G_objService)
        Dim strSQL As String = ""
        If objStockItem.LoadFromDB(lMyTrkStockItemID) = True Then
            strSQL = "Update TrkStockItem Set "
            ' Only details whose StockDtlType equals the item's StockItemStkType count, with
            ' in/out type 0 as in and 1 as out. Example: for a type-2 item with in details of 5
            ' and 3 and an out detail of 4, StockItemInQty becomes 8 and StockItemOutQty becomes
            ' 4. ISNULL turns "no matching rows" into 0.
            strSQL = strSQL + "StockItemInQty=(Select ISNULL(SUM(StockDtlQty),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" + CStr(objStockItem.StockItemStkType) + " And TrkStockDetail.TrkStockItemID=" + CStr(lMyTrkStockItemID) + "),"
            strSQL = strSQL + "StockItemInWT=(Select ISNULL(SUM(StockDtlWT),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" + CStr(objStockItem.StockItemStkType) + " And TrkStockDetail.TrkStockItemID=" + CStr(lMyTrkStockItemID) + "),"
            strSQL = strSQL + "StockItemInVol=(Select ISNULL(SUM(StockDtlVol),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" + CStr(objStockItem.StockItemStkType) + " And TrkStockDetail.TrkStockItemID=" + CStr(lMyTrkStockItemID) + "),"
            strSQL = strSQL + "StockItemOutQty=(Select ISNULL(SUM(StockDtlQty),0) From TrkStockDetail Where StockDtlInOutType=1 And StockDtlType=" + CStr(objStockItem.StockItemStkType) + " And TrkStockDetail.TrkStockItemID=" + CStr(lMyTrkStockItemID) + "),"
            strSQL = strSQL + "StockItemOutWT=(Select ISNULL(SUM(StockDtlWT),0) From TrkStockDetail Where StockDtlInOutType=1 And StockDtlType=" + CStr(objStockItem.StockItemStkType) + " And TrkStockDetail.TrkStockItemID=" + CStr(lMyTrkStockItemID) + "),"
            strSQL = strSQL + "StockItemOutVol=(Select ISNULL(SUM(StockDtlVol),0) From TrkStockDetail Where StockDtlInOutType=1 And StockDtlType=" + CStr(objStockItem.StockItemStkType) + " And TrkStockDetail.TrkStockItemID=" + CStr(lMyTrkStockItemID) + ")"
            strSQL = strSQL + " Where TrkStockItemID=" + CStr(lMyTrkStockItemID)
            ' The UPDATE result isn't checked; the parent totals below run whether or not it
            ' succeeded.
            Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
            '重新统计Stock
            If objStockItem.TrkStockID > 0 Then
                Dim objStock As New TrkStock()
                objStock.SetService(Me.G_objService)
                objStock.MakeTotal(objStockItem.TrkStockID)
            End If
            If objStockItem.TrkCargoItemID >= 1 Then
                Dim objCargoItem As New TrkCargoItem()
                objCargoItem.SetService(Me.G_objService)
                objCargoItem.MakeTotal(objStockItem.TrkCargoItemID)
            End If
        End If
    End Sub


End Class

''' <summary>
''' Adds no members to the base trace type.
''' </summary>
Public Class TrkTrace
    Inherits Fennoza.AWTruckBase.TrkTrace

End Class


Public Class TrkTransBill
    Inherits Fennoza.AWTruckBase.TrkTransBill

    ''' <summary>
    ''' A new bill saved without a flow number gets one generated by the service before the base
    ''' save. A bill that already has a number, or an existing bill, keeps its number.
    ''' </summary>
    Public Overloads Function SaveToDB() As Boolean
        If Me.ObjStatus = SysObjStatusConstants.SysObjStatus_New Then
            If Me.TransBillFlowNo.Length = 0 Then
                Me.TransBillFlowNo = Me.G_objService.FL_GenerateFlowNo(1302, "")
            End If
        End If
        If MyBase.SaveToDB = True Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Refuses to delete if any item of the bill has an arrived quantity above 0. Otherwise it
    ''' deletes every item through TrkTransItem.Delete, which also removes their stock details, then
    ''' deletes the bill and re-totals its car bill.
    ''' </summary>
    Public Overloads Function Delete(ByVal lMyTrkTransBillID As Integer) As Boolean
        If MyBase.LoadFromDB(lMyTrkTransBillID) = True Then
            '是有货品已经到货?
            Dim strSQL As String = "Select TrkTransItemID,TransArriQty From TrkTransItem Where (TrkTransBillID=" + CStr(lMyTrkTransBillID) + ")"
            Dim objRecordSet As New ADODB.Recordset()
            ' A static read-only cursor is requested so the same rows can be walked twice: once to
            ' check arrivals and once to delete.
            Me.G_objService.DB_GetRecordSet(objRecordSet, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            ' All items are checked before any is deleted, so a refused delete leaves every item
            ' in place.
            Do While objRecordSet.EOF = False
                If Me.G_objService.SB_MyVal(objRecordSet.Fields("TransArriQty").Value) > 0 Then
                    Me.ErrorMessage = "已经站点卸货，不可删除!"
                    Return False
                End If
                objRecordSet.MoveNext()
            Loop
            '删除所有的明细
            If objRecordSet.BOF = False Then objRecordSet.MoveFirst()
            Dim objTransItem As New TrkTransItem()
            objTransItem.SetService(Me.G_objService)
            Do While objRecordSet.EOF = False
                ' TrkTransItem.Delete deletes this bill itself once its last item is gone, so
                ' the bill may already be removed before MyBase.Delete below runs.
                If objTransItem.Delete(Me.G_objService.SB_MyVal(objRecordSet.Fields("TrkTransItemID").Value)) = False Then
                    ' Stops at the first item that fails; items deleted before it stay deleted.
                    Me.ErrorMessage = "删除TransItem错误! TrkTransItemID=" + CStr(Me.G_objService.SB_MyVal(objRecordSet.Fields("TrkTransItemID").Value))
                    Return False
                End If
                objRecordSet.MoveNext()
            Loop
            ' The car bill ID is read before the delete so that car bill's totals can be refreshed
            ' afterwards.
            Dim lMyTrkCarBillID As Integer = Me.TrkCarBillID
            If MyBase.Delete(lMyTrkTransBillID) = True Then
                If lMyTrkCarBillID >= 1 Then
                    Dim objCarBill As New TrkCarBill()
                    objCarBill.SetService(Me.G_objService)
                    objCarBill.MakeTotal(lMyTrkCarBillID)
                End If
                Return True
            End If
        End If

        Return False
    End Function
    '统计本单：更新本单的数量!
    Public Sub MakeTotal(ByVal lMyTrkTransBillID As Integer)
        If lMyTrkTransBillID < 1 Then
            Exit Sub
        End If
        Dim objTransBill As New TrkTransBill()
        objTransBill.SetService(Me.G_objService)
        Dim strSQL As String = ""
        If objTransBill.LoadFromDB(lMyTrkTransBillID) = True Then
            strSQL = "Update TrkTransBill Set "
            strSQL = strSQL + "TransBillQty=(Select ISNULL(SUM(TransItemQty),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" + CStr(lMyTrkTransBillID) + "),"
            strSQL = strSQL + "TransBillWT=(Select ISNULL(SUM(TransItemWT),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" + CStr(lMyTrkTransBillID) + "),"
            strSQL = strSQL + "TransBillVol=(Select ISNULL(SUM(TransItemVol),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" + CStr(lMyTrkTransBillID) + "),"
            strSQL = strSQL + "TransBillArriQty=(Select ISNULL(SUM(TransArriQty),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" + CStr(lMyTrkTransBillID) + "),"
            strSQL = strSQL + "TransBillArriWT=(Select ISNULL(SUM(TransArriWT),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" + CStr(lMyTrkTransBillID) + "),"
            strSQL = strSQL + "TransBillArriVol=(Select ISNULL(SUM(TransArriVol),0) From TrkTransItem Where TrkTransItem.TrkTransBillID=" + CStr(lMyTrkTransBillID) + ")"
            strSQL = strSQL + " Where TrkTransBillID=" + CStr(lMyTrkTransBillID)
            Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
            '重新统计
            If objTransBill.TrkCarBillID > 0 Then
                Dim objCarBill As New TrkCarBill()
                objCarBill.SetService(Me.G_objService)
                objCarBill.MakeTotal(objTransBill.TrkCarBillID)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Moves a bill from a status below 1 to status 1 and stamps the departure time from the
    ''' service clock. A bill at status 1 or higher is refused with a status error. On success, a
    ''' TMS order-bill log entry links the order, the car bill and this bill.
    ''' </summary>
    Public Function MakeDepart(ByVal lMyTrkTransBillID As Integer) As Boolean
        If MyBase.LoadFromDB(lMyTrkTransBillID) = True Then
            If Me.TransBillStatus >= 1 Then
                Me.ErrorMessage = "当前状态错误!"
                Return False
            End If

            Dim blnCTL As Boolean
            ' Status is written with a direct UPDATE rather than the base save, so only these two
            ' columns change.
            Dim strSQL As String = "Update TrkTransBill Set TransBillStatus=" + CStr(1) + ",TransDepartDate='" + Me.G_objService.SB_GetTimeNow() + "'"
            strSQL = strSQL + " Where TrkTransBillID=" + CStr(lMyTrkTransBillID)
            blnCTL = Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
            If blnCTL = True Then
                '写入日志!
                modSysLog.G_MakeLogTMS(Me.G_objService, modSysLog.SysLogType.Log_TMS_OrderBill, "订单运输发车!", Me.OrderBillID, Me.TrkCarBillID, -1, Me.TrkTransBillID)
                Return True
            Else
                ' A failed UPDATE passes the service's error message to the caller.
                Me.ErrorMessage = Me.G_objService.ErrorMessage
                Return False
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Reverses MakeDepart: only a bill at exactly status 1 goes back to 0, with the departure date
    ''' reset to the fixed date 1900-01-01. Any other status, including later ones, is refused.
    ''' </summary>
    Public Function MakeDepartCancel(ByVal lMyTrkTransBillID As Integer) As Boolean
        If MyBase.LoadFromDB(lMyTrkTransBillID) = True Then
            If Me.TransBillStatus <> 1 Then
                Me.ErrorMessage = "当前状态错误!"
                Return False
            End If

            Dim blnCTL As Boolean
            Dim strSQL As String = "Update TrkTransBill Set TransBillStatus=" + CStr(0) + ",TransDepartDate='1900-01-01'"
            strSQL = strSQL + " Where TrkTransBillID=" + CStr(lMyTrkTransBillID)
            blnCTL = Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
            If blnCTL = True Then
                '写入日志!
                modSysLog.G_MakeLogTMS(Me.G_objService, modSysLog.SysLogType.Log_TMS_OrderBill, "订单运输取消发车!", Me.OrderBillID, Me.TrkCarBillID, -1, Me.TrkTransBillID)
                Return True
            Else
                Me.ErrorMessage = Me.G_objService.ErrorMessage
                Return False
            End If
        End If
        Return False
    End Function
End Class


Public Class TrkTransItem
    Inherits Fennoza.AWTruckBase.TrkTransItem
    ''' <summary>
    ''' A new item must belong to a bill. After any successful save the bill's totals are
    ''' recalculated, which then cascades to the car bill.
    ''' </summary>
    Public Overloads Function SaveToDB() As Boolean
        If Me.ObjStatus = SysObjStatusConstants.SysObjStatus_New Then
            If Me.TrkTransBillID < 1 Then
                Me.ErrorMessage = "TransBillID不能为空!"
                Return False
            End If
        End If

        If MyBase.SaveToDB = True Then
            If Me.TrkTransBillID >= 1 Then
                Dim objTransBill As New TrkTransBill()
                objTransBill.SetService(Me.G_objService)
                objTransBill.MakeTotal(Me.TrkTransBillID)
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Refuses if anything has arrived. Otherwise it deletes every stock detail that points at this
    ''' item, deletes the item, re-totals its bill, and deletes the bill when this was its last
    ''' item.
    ''' </summary>
    Public Overloads Function Delete(ByVal lMyTrkTransItemID As Integer) As Boolean
        If MyBase.LoadFromDB(lMyTrkTransItemID) = True Then
            '有货品已经入库到货?
            If Me.TransArriQty > 0 Then
                Me.ErrorMessage = "已经站点卸货，不可删除!"
                Return False
            End If

            ' The bill ID is captured before the base delete so the bill can be re-totalled and
            ' checked for remaining items afterwards.
            Dim lMyTrkTransBillID As Integer = Me.TrkTransBillID
            Dim strSQL As String = ""
            Dim recSet As ADODB.Recordset
            Dim objStockDetail As New TrkStockDetail()
            objStockDetail.SetService(Me.G_objService)
            '有出入库操作?
            strSQL = "Select TrkStockDetailID From TrkStockDetail Where TrkTransItemID=" + CStr(lMyTrkTransItemID)
            recSet = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While recSet.EOF = False
                If objStockDetail.Delete(recSet.Fields("TrkStockDetailID").Value) = False Then
                    Me.ErrorMessage = objStockDetail.ErrorMessage
                    Return False
                End If
                recSet.MoveNext()
            Loop
            If MyBase.Delete(lMyTrkTransItemID) = True Then
                If lMyTrkTransBillID >= 1 Then
                    Dim objTransBill As New TrkTransBill()
                    objTransBill.SetService(Me.G_objService)
                    objTransBill.MakeTotal(lMyTrkTransBillID)

                    strSQL = "Select TrkTransItemID From TrkTransItem Where TrkTransBillID=" + CStr(lMyTrkTransBillID)
                    recSet = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
                    ' No rows left means the bill is empty; TrkTransBill.Delete then finds no
                    ' items to check or delete and removes the bill. Its return value is not used,
                    ' so this delete still reports True.
                    If recSet.EOF = True Then
                        objTransBill.Delete(lMyTrkTransBillID)
                    End If
                End If

                Return True
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' Rebuilds an item's figures from its stock details rather than from stored values: out
    ''' movements become the planned TransItem figures and in movements become the arrived TransArri
    ''' figures. Example: in details of 4 and 2 and an out detail of 10 give TransItemQty 10 and
    ''' TransArriQty 6. The bill is then re-totalled.
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyTrkTransItemID As Integer)
        If lMyTrkTransItemID < 1 Then
            Exit Sub
        End If
        Dim objTransItem As New TrkTransItem()
        objTransItem.SetService(Me.G_objService)
        Dim strSQL As String = ""
        Dim dblInQty, dblOutQty, dblInVol, dblOutVol, dblInWT, dblOutWT As Double
        dblOutQty = 0
        dblOutWT = 0
        dblOutVol = 0
        dblInQty = 0
        dblInWT = 0
        dblInVol = 0
        If objTransItem.LoadFromDB(lMyTrkTransItemID) = True Then


            strSQL = "Select StockDtlQty,StockDtlWT,StockDtlVol,StockDtlInOutType "
            ' The inner join with TrkStock leaves out detail rows that have no matching stock
            ' header.
            strSQL = strSQL + " From TrkStockDetail,TrkStock Where TrkStockDetail.TrkStockID=TrkStock.TrkStockID And TrkStockDetail.TrkTransItemID=" + CStr(lMyTrkTransItemID)
            strSQL = strSQL + " Order By StockDtlInOutType"

            Dim recSet As ADODB.Recordset
            recSet = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While recSet.EOF = False
                ' Type 0 counts as in; every other value, not just 1, counts as out.
                If Me.G_objService.SB_MyVal(recSet.Fields("StockDtlInOutType").Value) = 0 Then
                    dblInQty = dblInQty + Me.G_objService.SB_MyVal(recSet.Fields("StockDtlQty").Value)
                    dblInWT = dblInWT + Me.G_objService.SB_MyVal(recSet.Fields("StockDtlWT").Value)
                    dblInVol = dblInVol + Me.G_objService.SB_MyVal(recSet.Fields("StockDtlVol").Value)
                Else
                    dblOutQty = dblOutQty + Me.G_objService.SB_MyVal(recSet.Fields("StockDtlQty").Value)
                    dblOutWT = dblOutWT + Me.G_objService.SB_MyVal(recSet.Fields("StockDtlWT").Value)
                    dblOutVol = dblOutVol + Me.G_objService.SB_MyVal(recSet.Fields("StockDtlVol").Value)
                End If

                recSet.MoveNext()
            Loop
            objTransItem.TransItemQty = dblOutQty
            objTransItem.TransItemWT = dblOutWT
            objTransItem.TransItemVol = dblOutVol
            objTransItem.TransArriQty = dblInQty
            objTransItem.TransArriWT = dblInWT
            objTransItem.TransArriVol = dblInVol
            ' Goes through this class's SaveToDB overload, which itself calls
            ' TrkTransBill.MakeTotal when the item has a bill.
            objTransItem.SaveToDB()
            If objTransItem.TrkTransBillID > 0 Then
                Dim objTransBill As New TrkTransBill()
                objTransBill.SetService(Me.G_objService)
                objTransBill.MakeTotal(objTransItem.TrkTransBillID)
            End If
        End If
    End Sub

End Class

Public Class TsLinerSite
    Inherits Fennoza.AWTruckBase.TsLinerSite

    ''' <summary>
    ''' Both the line number and the site number are required on every save. A new site is rejected
    ''' if the same site number already exists on that line; otherwise it is appended after the
    ''' line's existing sites.
    ''' </summary>
    Public Overloads Function SaveToDB() As Boolean
        If Me.LinerNo.Length = 0 Then
            Me.ErrorMessage = "线路编号不能为空!"
            Return False
        End If
        If Me.LinerSiteNo.Length = 0 Then
            Me.ErrorMessage = "站点不能为空!"
            Return False
        End If
        If ObjStatus = SysObjStatusConstants.SysObjStatus_New Then
            '1.检查是否存在
            Dim recSet As ADODB.Recordset
            ' Single quotes are doubled so a number containing an apostrophe stays inside the SQL
            ' string literal.
            recSet = Me.G_objService.DB_ExecSelectSQL("Select LinerSiteID From TsLinerSite Where LinerNo='" + Replace(Me.LinerNo, "'", "''") + "' And LinerSiteNo='" + Replace(Me.LinerSiteNo, "'", "''") + "'", False)
            If recSet.EOF = False Then
                Me.ErrorMessage = "站点不能重复!"
                Return False
            End If
            ' The index comes from SubMakeNextIdx, so a new site is placed at the end of its
            ' line's order.
            Me.LinerSiteIdx = SubMakeNextIdx(Me.LinerNo)
        End If
        If MyBase.SaveToDB() = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' After a site is deleted, the remaining sites of the same line are renumbered 1..n in their
    ''' current order so the indexes stay contiguous; for example, indexes 1, 2, 4 become 1, 2, 3. A
    ''' failed load or delete reports a generic data error.
    ''' </summary>
    Public Overloads Function Delete(ByVal lMyLinerSiteID As Integer) As Boolean
        If LoadFromDB(lMyLinerSiteID) = True Then
            Dim strMyLinerNo As String = Me.LinerNo
            Dim strSQL As String = ""
            Dim recSet As ADODB.Recordset
            Dim intI As Integer = 0
            If MyBase.Delete(lMyLinerSiteID) = True Then
                recSet = Me.G_objService.DB_ExecSelectSQL("Select LinerSiteID From TsLinerSite Where LinerNo='" + Replace(strMyLinerNo, "'", "''") + "' Order By LinerSiteIdx", False)
                Do While recSet.EOF = False
                    intI = intI + 1
                    ' All updates are joined with semicolons and sent in one call. With no
                    ' remaining sites the string stays empty and nothing is executed.
                    strSQL = strSQL & "Update TsLinerSite Set LinerSiteIdx=" & CStr(intI) & " Where LinerSiteID=" & recSet.Fields("LinerSiteID").Value & ";"
                    recSet.MoveNext()
                Loop
                If strSQL.Length > 0 Then
                    Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If
                Return True
            End If
        End If
        Me.ErrorMessage = "操作数据错误!"
        Return False
    End Function
    ''' <summary>
    ''' Swaps a site with the one at the next lower index on the same line. Example: A at 3 and B at
    ''' 2 become A at 2 and B at 3. A site at index 1 or below can't move up, and a missing
    ''' neighbour at that index is reported.
    ''' </summary>
    Public Function MakeUp(ByVal lMyLinerSiteID As Integer) As Boolean
        If LoadFromDB(lMyLinerSiteID) = True Then
            If Me.LinerSiteIdx <= 1 Then
                Me.ErrorMessage = "不可上移!"
                Return False
            End If
            Dim recSet As ADODB.Recordset
            recSet = Me.G_objService.DB_ExecSelectSQL("Select LinerSiteID From TsLinerSite Where LinerNo='" + Replace(Me.LinerNo, "'", "''") + "' And LinerSiteIdx=" + CStr(Me.LinerSiteIdx - 1), False)
            If recSet.EOF = True Then
                Me.ErrorMessage = "未找到上一个站点!"
                Return False
            End If
            Me.LinerSiteIdx = Me.LinerSiteIdx - 1
            ' MyBase.SaveToDB is used, so the duplicate check and new-index assignment in this
            ' class's SaveToDB are skipped; the save results are not checked.
            MyBase.SaveToDB()
            ' Me is reloaded with the neighbour's row, so after this line the object describes the
            ' other site, not the one passed in.
            Me.LoadFromDB(CInt(recSet.Fields("LinerSiteID").Value))
            Me.LinerSiteIdx = Me.LinerSiteIdx + 1
            MyBase.SaveToDB()
            Return True
        End If
        Me.ErrorMessage = "操作数据错误!"
        Return False
    End Function
    ''' <summary>
    ''' Moves a site one place later by swapping with the lowest-index site after it on the same
    ''' line. Example: A at 2 and B at 3 become A at 3 and B at 2. The last site of a line is
    ''' refused.
    ''' </summary>
    Public Function MakeDown(ByVal lMyLinerSiteID As Integer) As Boolean
        If LoadFromDB(lMyLinerSiteID) = True Then
            Dim recSet As ADODB.Recordset
            recSet = Me.G_objService.DB_ExecSelectSQL("Select LinerSiteID From TsLinerSite Where LinerNo='" + Replace(Me.LinerNo, "'", "''") + "' And LinerSiteIdx>" + CStr(Me.LinerSiteIdx) + " Order By LinerSiteIdx", False)
            If recSet.EOF = True Then
                Me.ErrorMessage = "不可下移!"
                Return False
            End If
            Me.LinerSiteIdx = Me.LinerSiteIdx + 1
            MyBase.SaveToDB()
            ' As in MakeUp, the same object is reused for the neighbour, so it ends up holding
            ' that site's data.
            Me.LoadFromDB(CInt(recSet.Fields("LinerSiteID").Value))
            Me.LinerSiteIdx = Me.LinerSiteIdx - 1
            MyBase.SaveToDB()
            Return True
        End If
        Me.ErrorMessage = "操作数据错误!"
        Return False
    End Function
    '取得下一个序号
    Private Function SubMakeNextIdx(ByVal strMyLinerNo As String) As Integer
        Dim myLinerSiteIdx As Integer
        myLinerSiteIdx = Me.G_objService.SB_MyVal(Me.G_objService.SB_GetNextIndex("TsLinerSite", "LinerSiteIdx", " And (TsLinerSite.LinerNo='" + Replace(strMyLinerNo, "'", "''") + "')", "1"))
        If myLinerSiteIdx < 1 Then
            myLinerSiteIdx = 1
        End If
        SubMakeNextIdx = myLinerSiteIdx
    End Function

End Class
