''' <summary>
''' Bit mask of the groups SvcCBPartBill.SetDefaultNew copies from the master bill.
''' </summary>
Public Enum DefaultSetTypeConstants
    BillCargoNameDef = 1    '品名唛头
    BillQtity = 2           '件数毛重体积
    BillShipper = 4         '发货人收货人通知人
    BillAirCGName = 8       '空运运价
End Enum

''' <summary>
''' House bill status a new house bill starts with.
''' </summary>
Public Enum StatusHBLTypeConstants
    OrderBeginStatus = 0    '普通提单
End Enum

''' <summary>
''' Procedure kind passed to ExecProcedure after a house bill is saved (51 分提单检查).
''' </summary>
Public Enum SysSvcMainType
    SvcMainTypeBLFeeWT = 51
End Enum

''' <summary>
''' Whether the saved record was added or updated.
''' </summary>
Public Enum SysCmdType
    SysAdd = 0
    SysUpdate = 1
End Enum
