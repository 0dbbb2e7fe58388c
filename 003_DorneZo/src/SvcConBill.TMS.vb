' Packs one transport-order line into a container by saving a new detail with the given quantity,
' weight, volume, HS code and cargo name, then recounting the container. A failed save sets
' strErrorMsg and returns False before any recount.
Partial Public Class SvcConBill

    ''' <summary>
    ''' 基于运输订单装箱：箱 lConBill 加一条订单 lOrderBillID 的装箱明细（件 pic、重 wt、体 vol、HS 编码、品名），再计箱子信息。
    ''' lType 同 AddDetail（订单无分单可装的余量，不作超量检查）。
    ''' </summary>
    Public Function AddTMSDetail(lConBill As Integer, lOrderBillID As Integer, lType As Integer, pic As Integer, wt As Decimal, vol As Decimal, hscode As String, goodsname As String) As Boolean
        Dim objSvcConDetail As New SvcConDetail
        objSvcConDetail.SetService(G_objService)
        objSvcConDetail.ConBillID = lConBill
        objSvcConDetail.OrderBillID = lOrderBillID
        objSvcConDetail.ConQty = pic
        objSvcConDetail.ConWt = wt
        objSvcConDetail.ConVol = vol
        objSvcConDetail.HSCode = hscode
        objSvcConDetail.CargoNameC = goodsname
        If objSvcConDetail.SaveToDB() = False Then
            strErrorMsg = "添加装箱明细失败！"
            Return False
        End If
        ' The recount's result is not checked, so True means only that the detail row was saved.
        CountDetailToContainer(lConBill)
        Return True
    End Function

End Class
