' Saves one access-log entry (MTType 2000, active status) keyed by the given customer number,
' stamped with Now() and the parameter-101 person, with the message as its note.
Imports CalvoBex
Public Class CRMBaseLog
    Public Shared Sub SaveLog(ByVal G_objService As SysServer, ByVal lMyCRMBaseNo As String, ByVal strMyLogMsg As String)


        Dim tmpSysAccLog As New LanleTec.SysAccLog()
        tmpSysAccLog.SetService(G_objService)
        tmpSysAccLog.ClearData(False)
        tmpSysAccLog.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.syObj_Act
        tmpSysAccLog.MTKeyNo = lMyCRMBaseNo
        tmpSysAccLog.MTType = 2000
        tmpSysAccLog.OperateDate = Now()
        tmpSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        tmpSysAccLog.OperateNote = strMyLogMsg

        tmpSysAccLog.SaveToDB()
    End Sub
End Class
