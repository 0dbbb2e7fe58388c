' Nests the voucher original-currency enum, whose one member, RMB, is 0.
Partial Public Class FinVoucher

    '凭证原币币种（VInitCurrType），同 SysConst 的币种：人民币为 0
    Public Enum AWFinCurrencyTypeEnumVoucher
        iFinCurrTypeRMB = 0
    End Enum

End Class
