Partial Public Class SvcPreBill

    ''' <summary>
    ''' 如果对象中有VslScheduleID 则继承: a new pre-booking takes vessel, voyage, dates, ports and carrier
    ''' from its vessel schedule where it has none of its own.
    ''' </summary>
    Private Sub InitNewPreBill(ByVal lScheduleID As Integer)
        Dim objSchedule As New VslSchedule
        objSchedule.SetService(G_objService)
        If Not objSchedule.LoadFromDB(lScheduleID) Then Exit Sub
        If strVessleNo = "" Then strVessleNo = objSchedule.VessleNo
        If strVessleName = "" Then strVessleName = objSchedule.VessleName
        If strVoyage = "" Then strVoyage = objSchedule.Voyage
        If dtShippingDate <= CDate("1900-01-01") Then dtShippingDate = objSchedule.ShippingDate
        If dtCFSCutDate <= CDate("1900-01-01") Then dtCFSCutDate = objSchedule.CFSOverDate
        If strLoadPortNo = "" Then strLoadPortNo = objSchedule.LoadingPortNo
        If strDeliveryPortNo = "" Then strDeliveryPortNo = objSchedule.DeliveryPortNo
        If strCarrierNo = "" Then strCarrierNo = objSchedule.CarrierNo
    End Sub

End Class
