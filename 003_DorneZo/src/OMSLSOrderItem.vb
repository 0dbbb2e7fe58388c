''' <summary>
''' Removes OMSLSOrder line items and keeps dependent totals in step: the parent OMSLSOrder's
''' quantity, weight and volume counts, and the linked OMSCusOrderItem's shipped and untransported
''' quantities. DelOMSLSOrderItem loads the item to learn its parent order, refuses if a live
''' SvcHBill row references that order, deletes the item, then lets the parent recompute and calls
''' ChkLSQTY to store fresh sums. ChkShippedQty and ChkOMSQty both rebuild a PO line's shipped
''' quantity by summing OrderQty over every line item pointing at it. They differ only in whether
''' they start from a line-item key or a PO-line key. Failures return False and leave their text in
''' ErrorMessage, which successful calls don't clear.
''' </summary>
Public Class OMSLSOrderItem
    Inherits LanleTec.OMSLSOrderItem
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Public Function DelOMSLSOrderItem(ByVal lKey As Integer) As Boolean
        ' The item must be loaded before Delete, because its parent IDs can no longer be read once
        ' the row is gone.
        If LoadFromDB(lKey) = False Then
            strErrorMsg = "物料明细信息加载出错!"
            Return False
        End If
        Dim tOMSLSOrderID As Integer = OMSLSOrderID
        Dim tOMSOrderItemID As Integer = OMSOrderItemID
        Dim tRs As DataTable
        Dim tSQL As String
        ' Any SvcHBill row for the parent order whose DeleteFlag isn't 1 blocks the deletion; a
        ' Nothing result is treated as no rows.
        tSQL = "Select HBillID from SvcHBill Where  DeleteFlag<>1 And OMSLSOrderID=" & tOMSLSOrderID
        tRs = G_objService.DB_ExecSelectSQLTable(tSQL, False)
        If Not tRs Is Nothing Then
            If tRs.Rows.Count > 0 Then
                strErrorMsg = "已生成JOB单，不能删除!"
                Return False
            End If
        End If
        ' From here on the item is already deleted, so a later False return doesn't mean nothing
        ' changed.
        If Delete(lKey) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Dim pOMSLSOrder As New OMSLSOrder()
        pOMSLSOrder.SetService(G_objService)
        If pOMSLSOrder.LoadFromDB(tOMSLSOrderID) = False Then
            strErrorMsg = "物流预订单信息加载出错!"
            Return False
        End If
        pOMSLSOrder.MakeLSTotal(tOMSLSOrderID)
        pOMSLSOrder.UpdatePO(tOMSLSOrderID)
        ' ChkLSQTY reloads the parent itself and saves its own copy, so the totals written come
        ' from the remaining items.
        If ChkLSQTY(tOMSLSOrderID) = False Then
            Return False
        End If
        Return True
    End Function
    Public Function ChkLSQTY(ByVal lKey As Integer) As Boolean
        Dim tSQL As String
        Dim tRs As DataTable
        Dim tQty As Integer = 0
        Dim tQty1 As Decimal = 0
        Dim tQty2 As Decimal = 0
        Dim tQty3 As Decimal = 0
        ' Sums run over all remaining items of the order. If the query gives Nothing or no rows,
        ' the counts stay 0 and are saved as zero.
        tSQL = "Select sum(OrderQty) as QTY,sum(OrderWT) as WT,sum(OrderVol) as VOL,sum(OrderNetWT) as NT " & _
                " from OMSLSOrderItem where OMSLSOrderID=" & lKey
        tRs = G_objService.DB_ExecSelectSQLTable(tSQL, False)
        If Not tRs Is Nothing Then
            If (tRs.Rows.Count > 0) Then
                tQty = G_objService.SB_MyVal(tRs.Rows(0)("QTY"))
                tQty1 = G_objService.SB_MyVal(tRs.Rows(0)("WT"))
                tQty2 = G_objService.SB_MyVal(tRs.Rows(0)("VOL"))
                tQty3 = G_objService.SB_MyVal(tRs.Rows(0)("NT"))
            End If
        End If
        Dim pOMSLSOrder As New OMSLSOrder()
        pOMSLSOrder.SetService(G_objService)
        Dim tOMSLSOrderID As Integer = lKey
        If pOMSLSOrder.LoadFromDB(tOMSLSOrderID) = False Then
            strErrorMsg = "物流预订单信息加载出错!"
            Return False
        End If
        pOMSLSOrder.QtyCount = tQty
        pOMSLSOrder.WeightCount = tQty1
        pOMSLSOrder.VolumnCount = tQty2
        pOMSLSOrder.UpdatePO(tOMSLSOrderID)
        ' UpdatePO runs before SaveToDB, so the order is saved after it.
        If pOMSLSOrder.SaveToDB() = False Then
            strErrorMsg = "物流预订单信息更新失败!"
            Return False
        End If
        Return True
    End Function
    Public Function ChkShippedQty(ByVal lKey As Integer) As Boolean
        Dim tRs As DataTable
        Dim tSQL As String
        ' Loading replaces this object's fields, so any unsaved changes on it are lost.
        If LoadFromDB(lKey) = False Then
            strErrorMsg = "物料明细信息加载出错!"
            Return False
        End If
        Dim tOMSOrderItemID As Integer = OMSOrderItemID
        Dim pOMSCusOrderItem As New OMSCusOrderItem()
        pOMSCusOrderItem.SetService(G_objService)
        If pOMSCusOrderItem.LoadFromDB(tOMSOrderItemID) = False Then
            strErrorMsg = "PO物料明细信息加载出错!"
            Return False
        End If
        tSQL = "select isnull(SUM(OrderQty),0) as Qty from OMSLSOrderItem where OMSOrderItemID =" & tOMSOrderItemID
        tRs = G_objService.DB_ExecSelectSQLTable(tSQL, False)
        If Not tRs Is Nothing Then
            If tRs.Rows.Count > 0 Then
                pOMSCusOrderItem.ShippedQty = G_objService.SB_MyVal(tRs.Rows(0)("Qty"))
                ' Example: OrderQty 100 and items summing to 30 give ShippedQty 30 and NoTransQty
                ' 70. With no result row, both keep their loaded values and are saved unchanged.
                pOMSCusOrderItem.NoTransQty = pOMSCusOrderItem.OrderQty - G_objService.SB_MyVal(tRs.Rows(0)("Qty"))
            End If
        End If
        If pOMSCusOrderItem.SaveToDB() = False Then
            strErrorMsg = "已运件数更新失败!"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same recalculation as ChkShippedQty, but it takes the PO line ID directly and leaves this
    ''' object untouched.
    ''' </summary>
    Public Function ChkOMSQty(ByVal lMyOMSOrderItemID As Integer) As Boolean
        Dim tRs As DataTable
        Dim tSQL As String
        Dim pOMSCusOrderItem As New OMSCusOrderItem()
        pOMSCusOrderItem.SetService(G_objService)
        If pOMSCusOrderItem.LoadFromDB(lMyOMSOrderItemID) = False Then
            strErrorMsg = "PO物料明细信息加载出错!"
            Return False
        End If
        '获取已运笔数
        tSQL = "select isnull(SUM(OrderQty),0) as Qty from OMSLSOrderItem where OMSOrderItemID =" & lMyOMSOrderItemID
        tRs = G_objService.DB_ExecSelectSQLTable(tSQL, False)
        If Not tRs Is Nothing Then
            If tRs.Rows.Count > 0 Then
                pOMSCusOrderItem.ShippedQty = G_objService.SB_MyVal(tRs.Rows(0)("Qty"))
                pOMSCusOrderItem.NoTransQty = pOMSCusOrderItem.OrderQty - G_objService.SB_MyVal(tRs.Rows(0)("Qty"))
            End If
        End If
        If pOMSCusOrderItem.SaveToDB() = False Then
            strErrorMsg = "已运件数更新失败!"
            Return False
        End If
        Return True
    End Function
End Class
