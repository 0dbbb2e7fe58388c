' Writes operation log rows into SysAccLog, either by filling a log object and saving it or by
' returning the insert statement for the caller to run. SysLogType supplies the log type numbers,
' grouped by business area. Each routine stamps the operation time, takes the operator from
' LG_GetParaStr(101) and fills only the ID fields of its own area. GetAccLogSQL and
' G_MakeLogB2CSQL only build SQL text and write nothing, while the Sub routines save at once.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex

Module modSysLog

    '系统日志类型设定
    Public Enum SysLogType
        '--------------------------------------------------通关代理-------------------------------------
        '-------------------NVOCC代理-------------------
        Log_NVOCC_AccCheck = 100                '帐务基本确认
        Log_NVOCC_AccReceive = 101              '帐务复核 
        ''' <summary>
        ''' Values here are not in declaration order: print is 103 and cashier is 102.
        ''' </summary>
        Log_NVOCC_AccPrint = 103                '帐务打印
        Log_NVOCC_AccOver = 102                 '帐务收银
        Log_NVOCC_AccCanCel = 104               '取消确认
        Log_NVOCC_AccUpdate = 105               '帐务修改
        Log_NVOCC_AccAddFee = 106               '添加费用
        Log_NVOCC_AccEditFlag = 107             '费用明细编辑框复选状态修改
        '-------------------NVOCC_发票------------------
        Log_NVOCC_InvoCheck = 200               '帐务基本确认
        Log_NVOCC_InvoReceive = 201             '帐务复核 
        Log_NVOCC_InvoPrint = 203               '帐务打印
        Log_NVOCC_InvoOver = 202                '帐务收银
        Log_NVOCC_InvoCanCel = 204              '取消收银
        '-------------------------------------------------------------------------------------------
        '----------------------------------------------物流-----------
        Log_MT_Maintain = 1100                  '主数据管理

        ''' <summary>
        ''' Log_WMS_InPreMain and Log_MT_Maintain are both 1100, so they compare equal.
        ''' </summary>
        Log_WMS_InPreMain = 1100                '入库订单
        Log_WMS_InMain = 1200                   '入库计划
        Log_WMS_OutPreMain = 1300               '出库订单
        Log_WMS_OutMain = 1400                  '交货计划
        Log_WMS_Handle = 1500                   '装卸作业
        Log_WMS_OutSale = 1600                  '销售出库托盘
        Log_WMS_Pallet = 1700                   '托盘拆分
        Log_WMS_MovePallet = 1800               '移库操作
        ''' <summary>
        ''' Log_WMS_Inventory and Log_WMS_MovePallet are both 1800, so they compare equal.
        ''' </summary>
        Log_WMS_Inventory = 1800                '盘点单
        Log_WMS_Process = 1900                  '加工单
        Log_WMS_StkFeeMake = 2000               '库租单
        Log_WMS_Mortgage = 2100                 '质押单
        Log_WMS_MortRelease = 2101              '质押单
        Log_WMS_Location = 2500                 '虚拟库位

        '----------------------------------------------物流-----------
        '----------------------------------------------生产-----------
        Log_MMS_InMain = 4000                   '生产入库单
        Log_MMS_OutPreMain = 4010               '生产预出库单
        Log_MMS_OutMain = 4020                  '生产出库单
        Log_B2C_Express = 3000                '快递单


    End Enum

    ''' <summary>
    ''' Builds, but does not run, an insert for an account log row, and the caller must execute the
    ''' returned text. String values pass through SB_FormatSQLString and are quoted, numbers are
    ''' added unquoted through CStr, and the operation time comes from SB_GetTimeNow inside quotes.
    ''' </summary>
    Public Function GetAccLogSQL(ByVal G_objService As CalvoBex.SysServer, ByVal lInvoID As Integer, ByVal lLogType As Integer, ByVal strNote As String, ByVal strInvoiceCode As String, ByVal strCallCode As String, ByVal strCheckCode As String, ByVal strSubAccountCode As String, ByVal cOverFeeAmount As Decimal, ByVal lAccountPayType As Integer, ByVal strBankNo As String, ByVal strFeeTypeNo As String) As String
        '--------------------------------------------------------------------------------
        '功能描述：记录帐务操作记录
        '--------------------------------------------------------------------------------
        '生成操作数据

        Dim strMySQL As String = "Insert Into SysAccLog ("
        strMySQL = strMySQL & "AccLogType,"
        strMySQL = strMySQL & "AccountID,"
        strMySQL = strMySQL & "OperateDate,"
        strMySQL = strMySQL & "OperatePersonNo,"
        strMySQL = strMySQL & "InvoiceCode,"  '强制编码复核
        strMySQL = strMySQL & "CallCode,"    '客户提货单号
        strMySQL = strMySQL & "CheckCode,"    '客户查询码
        strMySQL = strMySQL & "SubAccountCode,"  '自定义订单号
        strMySQL = strMySQL & "OverFeeAmount,"  '收银金额
        strMySQL = strMySQL & "OperateNote,"
        strMySQL = strMySQL & "BankNo,"    '记录转账号
        strMySQL = strMySQL & "AccountPayType,"
        strMySQL = strMySQL & "FeeTypeNo"
        strMySQL = strMySQL & ") Values("
        ' The Values list must keep the same order as the column list above: lLogType fills
        ' AccLogType and lInvoID fills AccountID.
        strMySQL = strMySQL & CStr(lLogType) & ","
        strMySQL = strMySQL & CStr(lInvoID) & ","
        strMySQL = strMySQL & "'" & G_objService.SB_GetTimeNow & "',"
        strMySQL = strMySQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strMySQL = strMySQL & CStr(cOverFeeAmount) & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strMySQL = strMySQL & CStr(lAccountPayType) & ","
        strMySQL = strMySQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
        strMySQL = strMySQL & ")"

        Return strMySQL
    End Function

    ''' <summary>
    ''' Saves one log row at once for a warehouse operation. It fills the order bill ID and every
    ''' warehouse document ID the caller passes, and the three optional strings default to empty.
    ''' </summary>
    Public Sub G_MakeLogWMS(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, ByVal lOrderBillID As Integer, _
                            ByVal lWMSInPreMainID As Integer, ByVal lWMSInMainID As Integer, ByVal lWMSOutPreMainID As Integer, ByVal lWMSOutMainID As Integer, _
                            ByVal lWMSPalletID As Integer, ByVal lWMSInventoryID As Integer, ByVal lWMSMortgageID As Integer, ByVal lWMSOutSaleID As Integer, ByVal lWMSProcessID As Integer, _
                            ByVal lWMSStkFeeMakeID As Integer, Optional ByVal strInvoCode As String = "", Optional ByVal strCallCode As String = "", _
                            Optional ByVal strBankNo As String = "")
        '--------------------------------------------------------------------------------
        '功能描述：记录物流操作记录
        '参数说明：G_objService as CalvoBex.syservernuyService,ByVal lLogType as SysLogType,ByVal strOperateNote as string,ByVal lOrderBillID as Integer
        '返回值：  无
        '--------------------------------------------------------------------------------

        '生成操作数据
        Dim objSysAccLog As Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog = New Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog.SetService(G_objService)
        objSysAccLog.OperateDate = Now()
        objSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSysAccLog.AccLogType = lLogType
        objSysAccLog.OperateNote = strOperateNote
        objSysAccLog.OrderBillID = lOrderBillID


        objSysAccLog.InvoiceCode = strInvoCode
        objSysAccLog.CallCode = strCallCode
        objSysAccLog.BankNo = strBankNo
        ' When the operator read from LG_GetParaStr(101) is empty, BankNo is stored as the
        ' operator instead. If BankNo is also left at its empty default, the field stays empty.
        If objSysAccLog.OperatePersonNo.Length = 0 Then objSysAccLog.OperatePersonNo = objSysAccLog.BankNo

        objSysAccLog.WMSInPreMainID = lWMSInPreMainID
        objSysAccLog.WMSInMainID = lWMSInMainID
        objSysAccLog.WMSOutPreMainID = lWMSOutPreMainID
        objSysAccLog.WMSOutMainID = lWMSOutMainID
        objSysAccLog.WMSPalletID = lWMSPalletID
        objSysAccLog.WMSInventoryID = lWMSInventoryID
        objSysAccLog.WMSMortgageID = lWMSMortgageID
        objSysAccLog.WMSOutSaleID = lWMSOutSaleID
        objSysAccLog.WMSProcessID = lWMSProcessID
        objSysAccLog.WMSStkFeeMakeID = lWMSStkFeeMakeID


        objSysAccLog.SaveToDB()
    End Sub


    ''' <summary>
    ''' Saves a log row for a master data change keyed by lMTType and strMTKeyNo, with no order or
    ''' document IDs set.
    ''' </summary>
    Public Sub G_MakeLogMT(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, ByVal lMTType As Integer, ByVal strMTKeyNo As String)
        '--------------------------------------------------------------------------------
        '功能描述：记录主数据操作记录
        '参数说明：G_objService as CalvoBex.syservernuyService,ByVal lLogType as SysLogType,ByVal strOperateNote as string,ByVal lMTType as Integer,ByVal strMTKeyNo as string
        '返回值：  无
        '--------------------------------------------------------------------------------

        '生成操作数据
        Dim objSysAccLog As Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog = New Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog.SetService(G_objService)
        objSysAccLog.OperateDate = Now()
        objSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSysAccLog.AccLogType = lLogType
        objSysAccLog.OperateNote = strOperateNote
        objSysAccLog.MTKeyNo = strMTKeyNo
        objSysAccLog.MTType = lMTType


        objSysAccLog.SaveToDB()
    End Sub

    ''' <summary>
    ''' Saves a log row tied to an express record. The order and outbound order IDs default to -1
    ''' when omitted.
    ''' </summary>
    Public Sub G_MakeLogB2C(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, ByVal lB2CExpressID As Integer, Optional ByVal lWMSOutPreMainID As Integer = -1, Optional ByVal lOrderBillID As Integer = -1)
        Dim objSysAccLog As Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog = New Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog.SetService(G_objService)
        objSysAccLog.OperateDate = Now()
        objSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSysAccLog.AccLogType = lLogType
        objSysAccLog.OperateNote = strOperateNote
        objSysAccLog.OrderBillID = lOrderBillID
        objSysAccLog.B2CExpressID = lB2CExpressID
        objSysAccLog.WMSOutPreMainID = lWMSOutPreMainID


        objSysAccLog.SaveToDB()
    End Sub
    ''' <summary>
    ''' Fills the same fields as G_MakeLogB2C but returns the object's insert statement instead of
    ''' saving it, so the caller decides when it runs and with what else. All IDs are required here.
    ''' </summary>
    Public Function G_MakeLogB2CSQL(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, ByVal lB2CExpressID As Integer, ByVal lWMSOutPreMainID As Integer, ByVal lOrderBillID As Integer) As String
        Dim objSysAccLog As Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog = New Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog.SetService(G_objService)
        objSysAccLog.OperateDate = Now()
        objSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSysAccLog.AccLogType = lLogType
        objSysAccLog.OperateNote = strOperateNote
        objSysAccLog.OrderBillID = lOrderBillID
        objSysAccLog.B2CExpressID = lB2CExpressID
        objSysAccLog.WMSOutPreMainID = lWMSOutPreMainID
        Return objSysAccLog.GetInsertSQL()
    End Function
    ''' <summary>
    ''' Saves a log row that carries the order bill ID and three transport document IDs.
    ''' </summary>
    Public Sub G_MakeLogTMS(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, ByVal lOrderBillID As Integer, ByVal lTrkCarBillID As Integer, ByVal lTrkProcessID As Integer, ByVal lTrkTruckBillID As Integer)
        Dim objSysAccLog As Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog = New Fennoza.AWSysPrevlige.SysAccLog
        objSysAccLog.SetService(G_objService)
        objSysAccLog.OperateDate = Now()
        objSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSysAccLog.AccLogType = lLogType
        objSysAccLog.OperateNote = strOperateNote
        objSysAccLog.OrderBillID = lOrderBillID
        objSysAccLog.TrkCarBillID = lTrkCarBillID
        objSysAccLog.TrkProcessID = lTrkProcessID
        objSysAccLog.TrkTruckBillID = lTrkTruckBillID

        objSysAccLog.SaveToDB()
    End Sub
End Module
