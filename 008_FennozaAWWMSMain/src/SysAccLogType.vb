Option Strict Off
Option Explicit On

''' <summary>
''' AccLogType values written through modSysLog.GetAccLogSQL. WMS log types run from 1100 up
''' (modSysLog.SysLogType); conSvcLogWMSBase is the base of that range, used for warehouse moves
''' and ownership transfers (WMSOPOutSale).
''' </summary>
Public Enum SysAccLogType
    conSvcLogWMSBase = 1000
End Enum
