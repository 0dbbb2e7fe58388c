''' <summary>
''' Defines the numeric log categories and two routines that each build one SysAccLog record and
''' save it at once. Both routines stamp the current time and take the operator from the session
''' login parameter User2CName through the passed service. They differ only in which keys they fill.
''' The maintenance variant stores a maintenance type and key number. The B2C variant stores the
''' order bill, express and WMSOutPreMainID identifiers.
''' </summary>
Module modSysLog
    'Log类型
    Public Enum SysLogType
        ''' <summary>
        ''' Values are explicit, so the number given here, not the member's position, is what gets
        ''' assigned to AccLogType and saved. Account codes sit in the 100s.
        ''' </summary>
        Log_NVOCC_AccCheck = 100
        Log_NVOCC_AccReceive = 101
        Log_NVOCC_AccPrint = 103
        Log_NVOCC_AccOver = 102
        Log_NVOCC_AccCanCel = 104
        Log_NVOCC_AccUpdate = 105
        Log_NVOCC_AccAddFee = 106
        Log_NVOCC_AccEditFlag = 107
        ''' <summary>
        ''' Invoice codes use the 200s, mirroring the account codes above (Check 200 against 100).
        ''' </summary>
        Log_NVOCC_InvoCheck = 200
        Log_NVOCC_InvoReceive = 201
        Log_NVOCC_InvoPrint = 203
        Log_NVOCC_InvoOver = 202
        Log_NVOCC_InvoCanCel = 204
        '维护日志
        Log_MT_Maintain = 1100
        '***WMS入库预报总单*************************************************************************
        Log_WMS_InPreMain = 1100
        '***WMS入库单总单*************************************************************************
        Log_WMS_InMain = 1200
        '***WMS出库预报总单*************************************************************************
        Log_WMS_OutPreMain = 1300
        '***WMS出库单总单*************************************************************************
        Log_WMS_OutMain = 1400
        '***WMS单货处理*************************************************************************
        Log_WMS_Handle = 1500
        '***WMS出库生成销售*************************************************************************
        Log_WMS_OutSale = 1600
        '***WMS板头单*************************************************************************
        Log_WMS_Pallet = 1700
        '***WMS盘点单*************************************************************************
        Log_WMS_Inventory = 1800
        '***WMS加工单*************************************************************************
        Log_WMS_Process = 1900
        '***WMS仓储费生成*************************************************************************
        Log_WMS_StkFeeMake = 2000
        '***WMS仓储质押*************************************************************************
        Log_WMS_Mortgage = 2100
        '***WMS仓储质押解除*************************************************************************
        Log_WMS_MortRelease = 2101
        '***库位批量录入*************************************************************************
        Log_WMS_Location = 2500

        '***B2C快递运单运单*************************************************************************
        Log_B2C_Express = 3000
    End Enum

    '写系统维护日志
    Public Sub G_MakeLogMT(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, ByVal lMTType As Integer, ByVal strMTKeyNo As String)
        '保存操作日志
        Dim objAccLog As Fennoza.AWSysPrevlige.SysAccLog
        ' A new record is created per call, so each call writes exactly one log row. The service
        ' is attached before any field is set or saved.
        objAccLog = New Fennoza.AWSysPrevlige.SysAccLog
        objAccLog.SetService(G_objService)
        ' Now() is the local machine clock at the moment of logging, not a time supplied by the
        ' caller.
        objAccLog.OperateDate = Now()
        ' The operator saved is whatever the current login session holds under User2CName, so
        ' logging before login records that parameter's current value.
        objAccLog.OperatePersonNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginParaConstants.User2CName)
        objAccLog.AccLogType = lLogType
        objAccLog.OperateNote = strOperateNote
        ' This variant fills only MTKeyNo and MTType and leaves the B2C identifiers unset.
        ' G_MakeLogB2C does the reverse.
        objAccLog.MTKeyNo = strMTKeyNo
        objAccLog.MTType = lMTType
        ' The record is written immediately, and there is no return value to signal the outcome.
        objAccLog.SaveToDB()

    End Sub

    Public Sub G_MakeLogB2C(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, ByVal lB2CExpressID As Integer, ByVal lWMSOutPreMainID As Integer, ByVal lOrderBillID As Integer)
        '保存操作日志
        Dim objAccLog As Fennoza.AWSysPrevlige.SysAccLog
        ' This builds the same record as G_MakeLogMT, with the same timestamp and operator source,
        ' but links it to B2C documents instead of a maintenance key.
        objAccLog = New Fennoza.AWSysPrevlige.SysAccLog
        objAccLog.SetService(G_objService)
        objAccLog.OperateDate = Now()
        objAccLog.OperatePersonNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.LoginParaConstants.User2CName)
        objAccLog.AccLogType = lLogType
        objAccLog.OperateNote = strOperateNote
        ' The three IDs are stored as given, so a caller without one of these documents passes
        ' whatever placeholder it chooses, for example 0.
        objAccLog.OrderBillID = lOrderBillID
        objAccLog.B2CExpressID = lB2CExpressID
        objAccLog.WMSOutPreMainID = lWMSOutPreMainID
        objAccLog.SaveToDB()

    End Sub
End Module
