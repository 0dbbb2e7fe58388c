''' <summary>
''' Holds log type codes for account, invoice, warehouse and other operations, plus two ways of
''' recording financial log entries. G_MakeLogFin fills and saves a SysAccLog object at once.
''' GetAccLogSQL only returns an INSERT statement for the caller to execute. Both take the operator
''' from LG_GetParaStr(101).
''' </summary>
Module modSysLog
    Public Enum SysLogType
        ''' <summary>
        ''' The numeric values, not the declaration order, identify a type: 102 is completion and
        ''' 103 is printing.
        ''' </summary>
        Log_NVOCC_AccCheck = 100  '审核单证
        Log_NVOCC_AccReceive = 101  '单证收到
        Log_NVOCC_AccPrint = 103  '单证打印
        Log_NVOCC_AccOver = 102  '单证完成
        Log_NVOCC_AccCanCel = 104  '单证作废
        Log_NVOCC_AccUpdate = 105  '单证更新
        Log_NVOCC_AccAddFee = 106  '单证添加费用记录
        Log_NVOCC_AccEditFlag = 107

        Log_NVOCC_InvoCheck = 200  '审核单证
        Log_NVOCC_InvoReceive = 201  '单证收到
        Log_NVOCC_InvoPrint = 203  '单证打印
        Log_NVOCC_InvoOver = 202  '单证完成
        Log_NVOCC_InvoCanCel = 204  '单证作废

        ''' <summary>
        ''' Log_MT_Maintain and Log_WMS_InPreMain share 1100, so they cannot be told apart once
        ''' stored; Log_WMS_MovePallet and Log_WMS_Inventory likewise share 1800.
        ''' </summary>
        Log_MT_Maintain = 1100        'Job Part
        Log_WMS_InPreMain = 1100 'JOB
        Log_WMS_InMain = 1200     'INDOCK
        Log_WMS_OutPreMain = 1300
        Log_WMS_OutMain = 1400    'OUTDOCK
        Log_WMS_Handle = 1500     'Handle
        Log_WMS_OutSale = 1600                'WMS_OutSale
        Log_WMS_Pallet = 1700                  '托盘
        Log_WMS_MovePallet = 1800              '移库
        Log_WMS_Inventory = 1800           '盘点
        Log_WMS_Process = 1900
        Log_WMS_StkFeeMake = 2000
        Log_WMS_Mortgage = 2100
        Log_WMS_MortRelease = 2101
        Log_WMS_Location = 2500
        '====================MMS
        Log_MMS_InMain = 4000
        Log_MMS_OutPreMain = 4010
        Log_MMS_OutMain = 4020
        '=======================B2C
        Log_B2C_Express = 3000
    End Enum


    '记录账单操作输入
    Public Sub G_MakeLogFin(G_objService As CalvoBex.SysServer, lLogType As SysLogType, strOperateNote As String, lB2CExpressID As Integer, lWMSOutPreMainID As Integer, lOrderBillID As Integer)
        Dim objLog As New Fennoza.AWSysPrevlige.SysAccLog : objLog.SetService(G_objService)
        ' The date comes from the local clock here, whereas GetAccLogSQL uses SB_GetTimeNow.
        objLog.OperateDate = Now : objLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objLog.AccLogType = lLogType : objLog.OperateNote = strOperateNote
        objLog.OrderBillID = lOrderBillID : objLog.B2CExpressID = lB2CExpressID
        objLog.WMSOutPreMainID = lWMSOutPreMainID : objLog.SaveToDB()
    End Sub

    Public Function GetAccLogSQL(G_objService As CalvoBex.SysServer, lInvoID As Integer, lLogType As Integer, strNote As String, strInvoiceCode As String, strCallCode As String, strCheckCode As String, strSubAccountCode As String, cOverFeeAmount As Decimal, lAccountPayType As Integer, strBankNo As String, strFeeTypeNo As String) As String
        ' The thirteen column names must stay in the same order as the thirteen values appended
        ' below.
        Dim strSQL As String = "Insert Into SysAccLog ("
        strSQL &= "AccLogType," : strSQL &= "AccountID," : strSQL &= "OperateDate,"
        strSQL &= "OperatePersonNo," : strSQL &= "InvoiceCode," : strSQL &= "CallCode,"
        strSQL &= "CheckCode," : strSQL &= "SubAccountCode," : strSQL &= "OverFeeAmount,"
        strSQL &= "OperateNote," : strSQL &= "BankNo,"
        strSQL &= "AccountPayType,"
        strSQL &= "FeeTypeNo"
        strSQL &= ") Values("
        strSQL &= lLogType & ","
        ' lInvoID is stored in the AccountID column.
        strSQL &= lInvoID & ","
        strSQL &= "'" & G_objService.SB_GetTimeNow() & "',"
        strSQL &= "'" & G_objService.LG_GetParaStr(101) & "',"

        ' Text arguments go through SB_FormatSQLString before quoting, while numeric arguments are
        ' written unquoted.
        strSQL &= "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSQL &= cOverFeeAmount & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSQL &= lAccountPayType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
        strSQL &= ")"
        ' Nothing is executed here; the caller must run the returned statement.
        GetAccLogSQL = strSQL
    End Function

End Module
