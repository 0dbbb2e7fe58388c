''' <summary>
''' 运输（TMS）操作日志：每次写一条 SysAccLog，操作人取登录参数 101。
''' </summary>
Module modSysLog

    '系统日志类型设定（存入 AccLogType）
    Public Enum SysLogType
        ''' <summary>
        ''' These numbers are stored in AccLogType, so changing them would split new log rows from
        ''' existing ones.
        ''' </summary>
        Log_TMS_OrderBill = 5000                '运输订单
        Log_TMS_CarBill = 5100                  '运单配载
        Log_TMS_Message = 5200                  '库存货物操作消息
    End Enum

    '写TMS的日志
    Public Sub G_MakeLogTMS(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, _
                          ByVal lOrderBillID As Integer, ByVal lTrkCarBillID As Integer, ByVal lTrkProcessID As Integer, ByVal lTrkTruckBillID As Integer)
        Dim objAccLog As New LanleTec.SysAccLog
        objAccLog.SetService(G_objService)
        ' The time stamp comes from the local clock at the moment of the call.
        objAccLog.OperateDate = Now
        objAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objAccLog.AccLogType = lLogType
        objAccLog.OperateNote = strOperateNote
        ' Callers pass -1 for IDs that do not apply, as SubMakeOrderBillStatus does.
        objAccLog.OrderBillID = lOrderBillID
        objAccLog.TrkCarBillID = lTrkCarBillID
        objAccLog.TrkProcessID = lTrkProcessID
        objAccLog.TrkTruckBillID = lTrkTruckBillID
        ' The result of SaveToDB is discarded, so a failed log write never reaches the caller.
        objAccLog.SaveToDB()
    End Sub

End Module
