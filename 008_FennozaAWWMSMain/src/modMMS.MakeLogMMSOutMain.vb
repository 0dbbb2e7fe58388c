' Records one outbound operation in SysAccLog, with the current time and the operator read from
' service parameter 101, and returns whether SaveToDB succeeded.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports Fennoza.AWSysPrevlige

Partial Module modMMS

    Function G_MakeLogMMSOutMain(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal lMMSOutPreMainID As Int32, ByVal lMMSOutMainID As Int32, ByVal strOperateCode As String, ByVal strOperateNote As String) As Boolean
        Dim objSysAccLog As SysAccLog
        G_MakeLogMMSOutMain = False
        objSysAccLog = New SysAccLog
        objSysAccLog.SetService(G_objService)
        objSysAccLog.OperateDate = Now
        objSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSysAccLog.AccLogType = lLogType
        objSysAccLog.OperateNote = strOperateNote
        ' The MMS pre-main and main IDs are stored in the log's WMS outbound fields, and the
        ' operation code goes into InvoiceCode.
        objSysAccLog.WMSOutPreMainID = lMMSOutPreMainID
        objSysAccLog.WMSOutMainID = lMMSOutMainID
        objSysAccLog.InvoiceCode = strOperateCode
        G_MakeLogMMSOutMain = objSysAccLog.SaveToDB()
    End Function

End Module
