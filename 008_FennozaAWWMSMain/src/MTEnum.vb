' Extends the partial SysConst class with numeric codes for warehouse inner types, inbound kinds,
' outbound kinds and bill types. The in and out enums use the same values, 0–9, 20, 21 and 100.
Partial Public Class SysConst
Public Enum SysWMSInnerType
WMSTypeCFS = 0
WMSTypeWMS = 10
End Enum
Public Enum SysWMSInType
conWMSInTypeNormal = 0
conWMSInTypeInventory = 1
conWMSInTypeBack = 2
conWMSInTypeProcess = 3
conWMSInTypeMove = 4
conWMSInTypeTrade = 5
conWMSInTypeB2C = 6
conWMSInTypeYRY = 7
conWMSInTypeCon = 8
conWMSInTypeSelect = 9
conWMSInTypeCustom = 20
conWMSInTypeBad = 21
conWMSInTypeOther = 100
End Enum
Public Enum SysWMSOutType
''' <summary>
''' Each outbound member has the same value as its inbound counterpart, so one stored number means
''' the same kind in either direction.
''' </summary>
conWMSOutTypeNormal = 0
conWMSOutTypeInventory = 1
conWMSOutTypeBack = 2
conWMSOutTypeProcess = 3
conWMSOutTypeMove = 4
conWMSOutTypeTrade = 5
conWMSOutTypeB2C = 6
conWMSOutTypeYRY = 7
conWMSOutTypeCon = 8
conWMSOutTypeSelect = 9
conWMSOutTypeCustom = 20
conWMSOutTypeBad = 21
        conMMSOutTypeOther = 100
    End Enum
    Enum SysOBLAirSeaType
        OBLNvoccSea = 0
        OBLWMS = 30 '仓库类型
        OBLTMS = 40 '车辆类型
    End Enum
End Class
