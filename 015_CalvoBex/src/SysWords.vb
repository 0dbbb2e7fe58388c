''' <summary>
''' 网上下单(WWW order)页面读取的登录参数号, 同 modUserData.EM_STR_TYPE.
''' </summary>
Public Enum SysWords
    WWWORDER_DEPARID_NO = 100   '登录部门编号
    WWWORDER_USERID = 101       '登录人员编号
End Enum

Public Class DynEnums
    ''' <summary>
    ''' 新建物流订单的业务类型, 其值即各登记页写入 SvcOrderBill.AirSeaType 的值:
    ''' 30 仓储入库(WMSOBLRecIn), 1 出库(WMSOBLRecOutNew), 40 运输(TMSOrderBook).
    ''' </summary>
    Public Enum EnumAirSeaType
        stSeaSingle = 30
        stSeaWhole = 1
        stTLT = 40
    End Enum
End Class
