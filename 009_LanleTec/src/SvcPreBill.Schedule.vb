Partial Public Class SvcPreBill
    ''' <summary>
    ''' 新增时继承船期: copies carrier, vessel, voyage, sailing, CFS cut-off and arrival dates and the
    ''' loading and delivery ports of schedule lScheduleID (VslSchedule.ScheduleIndex) onto this
    ''' pre-bill. Nothing changes when the schedule is not found.
    ''' </summary>
    Private Sub InitNewPreBill(ByVal lScheduleID As Integer)
        Dim cmdSel As New ADODB.Command
        Dim rsSch As ADODB.Recordset
        cmdSel.ActiveConnection = G_objService.DBConnection
        cmdSel.CommandText = "Select CarrierNo,VessleNo,VessleName,Voyage,ShippingDate,CFSOverDate,ArriveDate,LoadingPortNo,DeliveryPortNo From VslSchedule Where ScheduleIndex=?"
        cmdSel.Parameters.Append(cmdSel.CreateParameter("ScheduleIndex", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lScheduleID))
        rsSch = cmdSel.Execute()
        If rsSch.EOF Then Exit Sub
        strCarrierNo = G_objService.SB_MyTrim(rsSch.Fields("CarrierNo").Value)
        strVessleNo = G_objService.SB_MyTrim(rsSch.Fields("VessleNo").Value)
        strVessleName = G_objService.SB_MyTrim(rsSch.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(rsSch.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rsSch.Fields("ShippingDate").Value)
        dtCFSCutDate = G_objService.DB_MyDate(rsSch.Fields("CFSOverDate").Value)
        dtPreETADate = G_objService.DB_MyDate(rsSch.Fields("ArriveDate").Value)
        strLoadPortNo = G_objService.SB_MyTrim(rsSch.Fields("LoadingPortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rsSch.Fields("DeliveryPortNo").Value)
    End Sub
End Class
