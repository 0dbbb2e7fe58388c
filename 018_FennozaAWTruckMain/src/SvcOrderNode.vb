''' <summary>
''' 订单/运单节点：在 SvcOrderNode 表中记下第 n 个节点（标记、操作人、节点日期、实际日期）。
''' </summary>
Public Class SvcOrderNode
    Inherits AWSvcMain.SvcOrderNode

    ''' <summary>
    ''' 订单ID大于 0 时按订单、否则按运单找节点行，没有则新建；第 lMyNodeIdx 个节点记为完成，节点日期 dtMyDate。
    ''' </summary>
    Public Function MakeEachSave(ByVal lMyOrderBillID As Integer, ByVal lMyTrkCarBillID As Integer, ByVal lMyNodeIdx As Integer, ByVal dtMyDate As Date, Optional ByVal strMyNote As String = "") As Boolean
        Dim strSQL As String
        ' A positive order ID decides the lookup and otherwise the car bill ID does, so (0, 57)
        ' searches TrkCarBillID=57.
        If lMyOrderBillID > 0 Then
            strSQL = "Select OrderNodeID From SvcOrderNode Where OrderBillID=" & lMyOrderBillID
        Else
            strSQL = "Select OrderNodeID From SvcOrderNode Where TrkCarBillID=" & lMyTrkCarBillID
        End If
        Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' With no row, the object is reset and given both IDs. With several rows, only the first
        ' row's OrderNodeID is loaded.
        If rs.EOF Then
            Me.ClearData()
            Me.OrderBillID = lMyOrderBillID
            Me.TrkCarBillID = lMyTrkCarBillID
        ElseIf Not Me.LoadFromDB(G_objService.SB_MyVal(rs.Fields("OrderNodeID").Value)) Then
            Return False
        End If
        '第1节点的实际日期列名为 OrderNodeActualDate
        CallByName(Me, "OrderNode" & lMyNodeIdx & "Flag", CallType.Let, 1)
        CallByName(Me, "OrderNode" & lMyNodeIdx & "PersonNo", CallType.Let, G_objService.LG_GetParaStr(101))
        ' dtMyDate is kept as the node date, while the actual date is always the current time.
        CallByName(Me, "OrderNode" & lMyNodeIdx & "Date", CallType.Let, dtMyDate)
        CallByName(Me, If(lMyNodeIdx = 1, "OrderNodeActualDate", "OrderNode" & lMyNodeIdx & "ActualDate"), CallType.Let, Now)
        Return Me.SaveToDB()
    End Function

End Class
