Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports Fennoza.AWSysPrevlige

Partial Module modMMS

    Function G_MakeLogMMSOutMain(ByVal lLogType As SysLogType, ByVal lMMSOutPreMainID As Int32, ByVal lMMSOutMainID As Int32, ByVal strOperateCode As String, ByVal strOperateNote As String) As Boolean
        Dim objSysAccLog As SysAccLog
        G_MakeLogMMSOutMain = False
        objSysAccLog = New SysAccLog
        objSysAccLog.SetService(G_objService)
        objSysAccLog.OperateDate = Now
        objSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(LoginPara.Login_YH_No)
        objSysAccLog.AccLogType = lLogType
        objSysAccLog.OperateNote = strOperateNote
        objSysAccLog.MMSOutPreMainID = lMMSOutPreMainID
        objSysAccLog.MMSOutMainID = lMMSOutMainID
        objSysAccLog.InvoiceCode = strOperateCode
        objSysAccLog.SaveToDB()
    End Function

End Module
