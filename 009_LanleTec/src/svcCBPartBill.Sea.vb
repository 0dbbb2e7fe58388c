Partial Public Class SvcCBPartBill
    Private objSea As SvcOrderSea

    ''' <summary>
    ''' Sea freight record of the loaded house bill (HBill.OrderSeaID), read when first asked for
    ''' after each load; an empty record when the house bill has none.
    ''' </summary>
    Public ReadOnly Property Obj_Sea() As SvcOrderSea
        Get
            If objSea Is Nothing OrElse objSea.OrderSeaID <> objHBill.OrderSeaID Then
                objSea = New SvcOrderSea
                objSea.SetService(G_objService)
                If objHBill.OrderSeaID > 0 Then objSea.LoadFromDB(objHBill.OrderSeaID)
            End If
            Return objSea
        End Get
    End Property
End Class
