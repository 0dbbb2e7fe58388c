' Defines numeric log-type codes and two helpers that each save one SysAccLog record stamped with
' the current time and the operator number from login parameter 101. The helpers differ only in
' which keys they attach to the record.
Imports CalvoBex

Module modSysLog

    ''' <summary>
    ''' The integer values are stored as AccLogType, so changing a value changes how records already
    ''' saved are read.
    ''' </summary>
    Public Enum SysLogType
        '1xx  NVOCC 单证操作记录 审核 收发票 制单 复核 签单 预付  费用结算
        Log_NVOCC_AccCheck = 100
        Log_NVOCC_AccReceive = 101
        Log_NVOCC_AccPrint = 103
        Log_NVOCC_AccOver = 102
        Log_NVOCC_AccCanCel = 104
        Log_NVOCC_AccUpdate = 105
        Log_NVOCC_AccAddFee = 106
        Log_NVOCC_AccEditFlag = 107
        '2xx NVOCC 发票
        Log_NVOCC_InvoCheck = 200
        Log_NVOCC_InvoReceive = 201
        Log_NVOCC_InvoPrint = 203
        Log_NVOCC_InvoOver = 202
        Log_NVOCC_InvoCanCel = 204

        '单证操作记录 生成主提单  生成分提单  放货
        Log_MT_Maintain = 1100

        'WMS
        Log_WMS_InPreMain = 1100
        Log_WMS_InMain = 1200
        Log_WMS_OutPreMain = 1300
        Log_WMS_OutMain = 1400
        Log_WMS_Handle = 1500
        Log_WMS_OutSale = 1600
        Log_WMS_Pallet = 1700
        Log_WMS_Inventory = 1800
        Log_WMS_Process = 1900
        Log_WMS_StkFeeMake = 2000 '账单制作
        Log_WMS_Mortgage = 2100 '扣货
        Log_WMS_MortRelease = 2101 '解除扣货

        Log_WMS_Location = 2500

        Log_B2C_Express = 3000
    End Enum

    ''' <summary>
    ''' Links the entry to a document type and key number, not to numeric record IDs.
    ''' </summary>
    Public Sub G_MakeLogMT(ByVal G_objService As SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, ByVal lMTType As Integer, ByVal strMTKeyNo As String)

        Dim objLog As New Fennoza.AWSysPrevlige.SysAccLog
        objLog.SetService(G_objService)
        objLog.OperateDate = Now()
        objLog.OperatePersonNo = G_objService.LG_GetParaStr(101)

        objLog.AccLogType = lLogType
        objLog.OperateNote = strOperateNote
        objLog.MTKeyNo = strMTKeyNo
        objLog.MTType = lMTType
        objLog.SaveToDB()

    End Sub


    ''' <summary>
    ''' Links the entry to the B2C express record, the outbound pre-main record and the order bill
    ''' in a single record.
    ''' </summary>
    Public Sub G_MakeLogB2C(ByVal G_objService As SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, ByVal lB2CExpressID As Integer, ByVal lWMSOutPreMainID As Integer, ByVal lOrderBillID As Integer)

        Dim objLog As New Fennoza.AWSysPrevlige.SysAccLog
        objLog.SetService(G_objService)
        objLog.OperateDate = Now()
        objLog.OperatePersonNo = G_objService.LG_GetParaStr(101)

        objLog.AccLogType = lLogType
        objLog.OperateNote = strOperateNote
        objLog.OrderBillID = lOrderBillID
        objLog.B2CExpressID = lB2CExpressID
        objLog.WMSOutPreMainID = lWMSOutPreMainID
        objLog.SaveToDB()

    End Sub


End Module
