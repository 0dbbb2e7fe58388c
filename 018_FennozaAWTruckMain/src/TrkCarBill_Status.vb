''' <summary>
''' 运单状态：改运单状态（记节点与日志），改运单下各订单的状态。
''' </summary>
Partial Public Class TrkCarBill_Status
    Inherits TrkCarBill

    '运单状态改为 lMyStatus
    Public Function MakeCarStowage(ByVal lMyTrkCarBillID As Integer, ByVal lMyStatus As Integer) As Boolean
        ' The bill must load before any status change, so a missing bill stops here with a fixed
        ' message and nothing is written.
        If Not Me.LoadFromDB(lMyTrkCarBillID) Then
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
        ' The result of SubMakeCarBillStatusChg on the loaded bill is returned unchanged, with an
        ' empty note and False passed as they stand.
        Return Me.SubMakeCarBillStatusChg(lMyTrkCarBillID, lMyStatus, "", False)
    End Function

    '订单状态改为 lMyStatus
    Public Function SubMakeOrderBillStatus(ByVal lMyOrderBillID As Integer, ByVal lMyStatus As Integer) As Boolean
        ' The status and ID are integers joined straight into the SQL text.
        If Me.G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set StatusOrderBillType=" & lMyStatus & " Where OrderBillID=" & lMyOrderBillID, False) Then
            ' The log row is written only after the update succeeds, with -1 for the car bill,
            ' process and truck bill IDs.
            G_MakeLogTMS(Me.G_objService, SysLogType.Log_TMS_OrderBill, "订单状态操作至" & lMyStatus, lMyOrderBillID, -1, -1, -1)
            Return True
        End If
        ' The service's error text is copied here so callers can read it from this object.
        Me.ErrorMessage = Me.G_objService.ErrorMessage
        Return False
    End Function

    '运单下各订单的状态改为 lMyStatus
    Public Function UpDateOrderStatus(ByVal lMyTrkCarBillID As Integer, ByVal lMyStatus As Integer) As Boolean
        ' Distinct keeps an order that appears on several transport rows of this car bill from
        ' being updated more than once.
        Dim rs As ADODB.Recordset = Me.G_objService.DB_ExecSelectSQL("Select Distinct OrderBillID From TrkTransBill Where TrkCarBillID=" & lMyTrkCarBillID, False)
        Do While Not rs.EOF
            ' The first failing order stops the loop, and orders already updated stay changed.
            ' With no rows the method returns True.
            If Not SubMakeOrderBillStatus(Me.G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), lMyStatus) Then Return False
            rs.MoveNext()
        Loop
        Return True
    End Function

End Class
