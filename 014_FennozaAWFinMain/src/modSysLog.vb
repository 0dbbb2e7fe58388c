' Records account operations in the SysAccLog table in two ways. GetAccLogSQL returns an INSERT
' statement as text for the caller to execute, while G_MakeLogFin fills a LanleTec.SysAccLog
' object and saves it itself. SysLogType supplies the integer codes stored as the log type. Both
' take the operator from the service's string parameter 101, but the first takes the time from
' SB_GetTimeNow and the second from the local clock.
Option Strict On
Option Explicit On


Imports CalvoBex
Imports Fennoza.AWSysPrevlige
Imports ADODB

Module modSysLog

    ''' <summary>
    ''' Nothing is executed here; the returned text must be run by the caller. Text arguments pass
    ''' through SB_FormatSQLString inside quotes, while lLogType, lInvoID, cOverFeeAmount and
    ''' lAccountPayType are concatenated unquoted. The column list and the value list must keep the
    ''' same order when a column is added; for example, BankNo comes before AccountPayType in both.
    ''' </summary>
    Function GetAccLogSQL(ByVal G_objService As SysServer, ByVal lInvoID As Integer, ByVal lLogType As Integer, _
                          ByVal strNote As String, ByVal strInvoiceCode As String, ByVal strCallCode As String, _
                          ByVal strCheckCode As String, ByVal strSubAccountCode As String, ByVal cOverFeeAmount As Decimal, _
                          ByVal lAccountPayType As Integer, ByVal strBankNo As String, ByVal strFeeTypeNo As String) As String

        Dim strSQL As String


        strSQL = "Insert Into SysAccLog ("
        strSQL = strSQL & "AccLogType,"
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "OperateDate,"
        strSQL = strSQL & "OperatePersonNo,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "CallCode,"
        strSQL = strSQL & "CheckCode,"
        strSQL = strSQL & "SubAccountCode,"
        strSQL = strSQL & "OverFeeAmount,"
        strSQL = strSQL & "OperateNote,"
        strSQL = strSQL & "BankNo,"
        strSQL = strSQL & "AccountPayType,"
        strSQL = strSQL & "FeeTypeNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lLogType) & ","
        strSQL = strSQL & CStr(lInvoID) & ","
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSQL = strSQL & cOverFeeAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSQL = strSQL & lAccountPayType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
        strSQL = strSQL & ")"

        GetAccLogSQL = strSQL

    End Function


    ''' <summary>
    ''' Codes are grouped in blocks by area: 1xx for the account logs, 2xx for the invoice logs,
    ''' 1100 to 2500 for WMS, 3000 for B2C and 4000s for MMS. Members are not written in numeric
    ''' order, so check the existing values before adding one.
    ''' </summary>
    Public Enum SysLogType As Integer

        Log_NVOCC_AccCheck = 100

        Log_NVOCC_AccReceive = 101
        Log_NVOCC_AccPrint = 103
        Log_NVOCC_AccOver = 102
        Log_NVOCC_AccCanCel = 104
        Log_NVOCC_AccUpdate = 105
        Log_NVOCC_AccAddFee = 106
        Log_NVOCC_AccEditFlag = 107

        Log_NVOCC_InvoCheck = 200

        Log_NVOCC_InvoReceive = 201
        Log_NVOCC_InvoPrint = 203

        Log_NVOCC_InvoOver = 202
        Log_NVOCC_InvoCanCel = 204

        Log_MT_Maintain = 1100

        Log_WMS_InPreMain = 1100
        Log_WMS_InMain = 1200
        Log_WMS_OutPreMain = 1300
        Log_WMS_OutMain = 1400
        Log_WMS_Handle = 1500
        Log_WMS_OutSale = 1600
        Log_WMS_Pallet = 1700

        Log_WMS_MovePallet = 1800
        Log_WMS_Inventory = 1800

        Log_WMS_Process = 1900
        Log_WMS_StkFeeMake = 2000

        Log_WMS_Mortgage = 2100
        Log_WMS_MortRelease = 2101

        Log_WMS_Location = 2500

        Log_MMS_InMain = 4000
        Log_MMS_OutPreMain = 4010
        Log_MMS_OutMain = 4020

        Log_B2C_Express = 3000
    End Enum

    Sub G_MakeLogFin(ByVal G_objService As SysServer _
        , ByVal lLogType As SysLogType, ByVal strOperateNote As String _
        , ByVal lB2CExpressID As Integer, ByVal lWMSOutPreMainID As Integer, ByVal lOrderBillID As Integer)

        Dim objLog As New LanleTec.SysAccLog

        ' The service must be attached before SaveToDB, which is the only step that writes. Each
        ' of the three id arguments goes into its own column exactly as passed.
        objLog.SetService(CType(G_objService, CalvoBex.SysServer))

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
