Public Class SysConst
    Inherits CalvoBex.SysConst
    ''' <summary>
    ''' House bill status codes, explicitly numbered 0 to 5.
    ''' </summary>
    Public Enum HBillStatus_BRIVEVIO
        Init = 0 '初始化
        MatchFail = 1 '码单失败
        Reservation = 2 '预报舱
        AlreadyReserved = 3 '订舱成功
        Complete = 4 '完结
        Obsolete = 5 '作废
        ' The names RefreshStatus and RollbackStatus use for the same stages.
        Recovery = Init
        Created = MatchFail
        Match = Reservation
        [Set] = AlreadyReserved
        Carriage = Complete
    End Enum
End Class
