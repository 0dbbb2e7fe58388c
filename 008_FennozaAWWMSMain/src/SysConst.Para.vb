Option Strict Off
Option Explicit On

''' <summary>
''' Parameter, system-value and type codes that the WMS/MMS classes name unqualified.
''' The numbers are the LG_GetParaStr / DB_GetSystemValue keys they stand for.
''' </summary>
Partial Public Class SysConst

    Enum SysParaCache
        conPara_LoginPersonNo = 101     '登录人员号
    End Enum

    Enum SysConstSet
        SYS_CONST_EXTERNLREFLIB_PATH_10140 = 10140   '脚本外部引用库
    End Enum

    Enum SysSysSetID
        CARGO_DEFAULT_CUSTOMERNO = 21500    '缺省货主
    End Enum

    Enum SysParameterConst
        _21041_CacuAvgPriFlag = 21041   '计算平均单价
        _21069_PalletUseFlag = 21069    '使用托盘
    End Enum

    Enum SysSVCParaCache
        Cons_SVC_JXCBarCodeGenType = 21070  '拆托条码生成方式 1:原条码-1 2:原条码
    End Enum

    Enum SysFeeDbtCustomer
        conFeeDbtCustomer = 0   '客户付款，不需转账
    End Enum

    Enum SysWMSInCarType
        conWMSINCT_RecvGoods = 0    '收货
    End Enum

    ''' <summary>
    ''' lType of modWMSQty.SubWMSGetQtyStock: 0 counts stock less what is out, else stock less what is allocated.
    ''' </summary>
    Enum SysWMSQtyType
        conWMSQtyStock = 0
        conWMSQtyInTypeOuting_X = 1
    End Enum
End Class
