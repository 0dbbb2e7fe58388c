Public Class SysConst
    Inherits CalvoBex.SysConst
    ''' <summary>
    ''' Forward steps rise by 5 from 0 to 30; Cancel (99) and Return (100) sit outside that
    ''' sequence.
    ''' </summary>
    Public Enum SysB2CStatus
        conB2CStatusInit = 0
        conB2CStatusConfirm = 5
        conB2CStatusWMS = 10
        conB2CStatusCert = 15
        conB2CStatusWT = 20
        conB2CStatusOut = 25
        conB2CStatusCustom = 30
        conB2CStatusCancel = 99
        conB2CStatusReturn = 100
        ' B2CFunMain's names: New is Init, Sign is Custom (customer signed), Destroy is Return (退货)
        conB2CStatusNew = 0 : conB2CStatusSign = 30 : conB2CStatusDestroy = 100
    End Enum

    Public Enum SysB2CRetOpStatus
        conB2CRetStatusInit = 0
        conB2CRetStatusConfirm = 5
        conB2CRetStatusWMSIn = 10
        conB2CRetStatusDestory = 100
    End Enum

End Class
