Partial Public Class SvcAccount
    ''' <summary>
    ''' CheckFlag of an account: 0 nothing checked, 1 the whole amount, 2 part of it.
    ''' </summary>
    Public Enum CheckType
        NoCheck = 0     '未对账
        AllCheck = 1    '全部对账
        SiteCheck = 2   '部分对账
    End Enum
End Class
