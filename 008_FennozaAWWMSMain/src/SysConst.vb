Option Strict Off
Option Explicit On

Partial Public Class SysConst
    Inherits CalvoBex.SysConst

    ''' <summary>
    ''' Every code is set explicitly and the list is not in numeric order (300 comes before 271, and
    ''' 182 is last). Reordering members keeps their values, but renumbering one changes what that
    ''' code means.
    ''' </summary>
    Enum SysOBLInnerType
        OrderBillNvocc = 0      '无船承运
        OrderBillTruck = 100      '拖车业务
        OrderBillWMSIn = 200    '仓储入库
        OrderBillWMSOut = 250    '仓储出库
        OBL_Manual_Combine = 251    '手工合并拣货
        OrderBillWMSOutSale = 256    '仓库销售
        OrderBillWMSStkFee = 257    '库存费用
        OrderBillWMSInventory = 258    '仓库盘点
        OrderBillWMSMorgage = 259    '仓库货代
        OrderBillWMSPrc = 260    '配件销售
        OrderBillWMSSelect = 261    '精选商品
        OrderBillWMSValue = 300    '增值服务
        OrderBillWMSOther = 271    '仓库其它
        OrderBillB2CBooking = 500    'B2C预约
        OrderBillExprIn = 600    '快件入库
        OrderBillExprOut = 601    '快件出库
        OrderBillMMSIn = 700    'MMS入库
        OrderBillMMSOut = 701    'MMS出库
        OrderBillDRPFin = 800    'DRP订单
        OrderBillTMSOrder = 182    'TMS订单
    End Enum

    ''' <summary>
    ''' Only the first member has a value. The rest count up from it, so WMSOutSaleOver is 6, and
    ''' inserting a member in the middle shifts every later code.
    ''' </summary>
    Public Enum SysWMSWeChatPushStatus
        WMSReceivedNot = 0          '未推送
        WMSReceivedOn               '正在装卸
        WMSReceivedOver             '推送装卸完成
        WMSOutOrderHave             '有出库等待
        WMSOutOrderSingle           '正在等单
        WMSOutOrderOver             '出完货
        WMSOutSaleOver              '销售出库完成
    End Enum

    ''' <summary>
    ''' The numbers match SysWMSInType for the same kinds (0 to 10, 20, 21 and 100).
    ''' </summary>
    Enum SysWMSOutType
        conWMSOutTypeNormal = 0     '出发仓库：始例
        conWMSOutTypeInventory = 1     '盘点
        conWMSOutTypeBack = 2     '归还
        conWMSOutTypeProcess = 3     '加工
        conWMSOutTypeMove = 4       '移仓
        conWMSOutTypeTrade = 5     '重新交易
        conWMSOutTypeB2C = 6     'B2C 退货出库
        conWMSOutTypeYRY = 7     '一入一出
        conWMSOutTypeCon = 8    '转码头库存  
        conWMSOutTypeSelect = 9   '挑货
        conWMSOutTypeSample = 10 '样本事件
        conWMSOutTypeCustom = 20       '换多次(海关异常换箱
        conWMSOutTypeBad = 21    '坏品
        conMMSOutTypeOther = 100
    End Enum

    Enum SysWMSInnerType
        WMSTypeCFS = 0
        WMSTypeWMS = 10
    End Enum

    ''' <summary>
    ''' Code 11 (货物返转) exists only on the stock-in side and has no stock-out partner in
    ''' SysWMSOutType.
    ''' </summary>
    Enum SysWMSInType
        conWMSInTypeNormal = 0      '到达仓库：始例 
        conWMSInTypeInventory = 1      '盘点  
        conWMSInTypeBack = 2      '归还  
        conWMSInTypeProcess = 3      '统一加工  
        conWMSInTypeMove = 4      '移仓  
        conWMSInTypeTrade = 5      '重新交易  
        conWMSInTypeB2C = 6      'B2C 退货入库  
        conWMSInTypeYRY = 7      '一入一出 
        conWMSInTypeCon = 8      '转码头库存
        conWMSInTypeSelect = 9    '挑货
        conWMSInTypeSample = 10   '样本事件
        conWMSInTypeGoodsTurn = 11   '货物返转
        conWMSInTypeCustom = 20      '换多次(海关异常换箱  
        conWMSInTypeBad = 21      '坏品
        conWMSInTypeOther = 100
    End Enum
    ''' <summary>
    ''' Codes 10 to 12 are movements and 0 is the initial state.
    ''' </summary>
    Enum SysWMSPalletChangeType
        WMSPltChgInit = 0
        WMSPltChgIn = 10
        WMSPltChgOut = 11
        WMSPltChgMove = 12
    End Enum

    Enum SysWMSInventType
        WMSInventCheck = 100
        WMSInventMove = 101
    End Enum

    Enum SysOBLAirSeaType
        OBLNvoccSea = 0
        OBLWMS = 30
        OBLTMS = 40
    End Enum
End Class
