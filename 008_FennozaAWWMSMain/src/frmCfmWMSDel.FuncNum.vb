Option Strict Off
Option Explicit On

''' <summary>
''' Base of the function numbers frmCfmWMSDel hands back. Every button's Tag already holds its own
''' function number (1, 3-5, 7-18), so each member adds 0 to it.
''' </summary>
Public Enum eumFuncNum
    DelProduce = 0      '清理加工单
    DelInventory = 0    '清理盘点单
    DelOutSale = 0      '清理销售出库单
    DelProcess = 0      '清理货品转换单
    DelAccMakeRPT = 0   '清理库租单
    DelAccMove = 0      '清理移仓单
    DelInPreMain = 0    '清理入库单
    DelInPackage = 0    '清理包装
    DelAccStkItem = 0   '清理库存数据
    CancelAll = 0       '清理所有
    DelWhIn = 0         '清理实收数据
    DelWhOut = 0        '清理实发数据
    DelInStk = 0        '清理待入数据
    DelOutPreMain = 0   '清理出库单
    DelAllIn = 0        '清理入库所有
    DelAllOut = 0       '清理出库所有
End Enum

Partial Public Class frmCfmWMSDel
    '选中的功能号,对话框返回OK后由调用者读取
    Public Log_FuncNum As Integer
End Class
