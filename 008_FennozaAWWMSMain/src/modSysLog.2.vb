' Writes audit entries to SysAccLog in two ways. GetAccLogSQL only builds the INSERT statement as
' text for a caller to execute, while the G_MakeLog routines fill a SysAccLog object and save it
' at once. Each path stamps the operator from LG_GetParaStr(101) and a time. Each routine sets
' only the link IDs named in its own parameters.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports CalvoBex
Imports Fennoza.AWSvcMain
Imports Fennoza.AWSysPrevlige


Partial Module modSysLog

    ''' <summary>
    ''' Builds one INSERT statement and returns it without executing it. Column names and values are
    ''' appended as two matching lists, so a new column must go in at the same position in both. The
    ''' parameter order differs from the column order: lLogType fills AccLogType and lInvoID fills
    ''' AccountID.
    ''' </summary>
    Function GetAccLogSQL(ByVal G_objService As SysServer, _
                            ByVal lInvoID As Int32, _
                            ByVal lLogType As Int32, _
                            ByVal strNote As String, _
                            ByVal strInvoiceCode As String, _
                            ByVal strCallCode As String, _
                            ByVal strCheckCode As String, _
                            ByVal strSubAccountCode As String, _
                            ByVal cOverFeeAmount As Decimal, _
                            ByVal lAccountPayType As Integer, _
                            ByVal strBankNo As String, _
                            ByVal strFeeTypeNo As String) As String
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
        strSQL = strSQL & lLogType & ","
        strSQL = strSQL & lInvoID & ","
        ' The time comes from the service's SB_GetTimeNow, whereas the G_MakeLog routines below
        ' use the local Now.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        ' Text values pass through SB_FormatSQLString and are then quoted. Log type, ID, amount
        ' and pay type are concatenated as plain numbers.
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

    '写WMS日志
    Public Sub G_MakeLogWMS(ByVal G_objService As CalvoBex.SysServer, _
                            ByVal lLogType As SysLogType, ByVal strOperateNote As String, _
                            ByVal lOrderBillID As Integer, _
                            ByVal lWMSInPreMainID As Integer, _
                            ByVal lWMSInMainID As Integer, _
                            ByVal lWMSOutPreMainID As Integer, _
                            ByVal lWMSOutMainID As Integer, _
                            ByVal lWMSPalletID As Integer, _
                            ByVal lWMSInventoryID As Integer, _
                            ByVal lWMSMortgageID As Integer, _
                            ByVal lWMSOutSaleID As Integer, _
                            ByVal lWMSProcessID As Integer, _
                            ByVal lWMSStkFeeMakeID As Integer, _
                            Optional ByVal strInvoCode As String = "", _
                            Optional ByVal strCallCode As String = "", _
                            Optional ByVal strBankNo As String = "")
        ' Callers must supply every warehouse document ID, while invoice code, call code and bank
        ' number default to empty strings. Nothing is checked here, so each ID is stored exactly
        ' as given.
        Dim objAccLog As SysAccLog = New SysAccLog
        objAccLog.SetService(G_objService)
        objAccLog.OperateDate = Now
        objAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objAccLog.AccLogType = lLogType
        objAccLog.OperateNote = strOperateNote
        objAccLog.OrderBillID = lOrderBillID
        objAccLog.InvoiceCode = strInvoCode
        objAccLog.CallCode = strCallCode
        objAccLog.BankNo = strBankNo

        objAccLog.WMSInPreMainID = lWMSInPreMainID
        objAccLog.WMSInMainID = lWMSInMainID
        objAccLog.WMSOutPreMainID = lWMSOutPreMainID
        objAccLog.WMSOutMainID = lWMSOutMainID
        objAccLog.WMSPalletID = lWMSPalletID
        objAccLog.WMSInventoryID = lWMSInventoryID
        objAccLog.WMSMortgageID = lWMSMortgageID
        objAccLog.WMSOutSaleID = lWMSOutSaleID
        objAccLog.WMSProcessID = lWMSProcessID
        objAccLog.WMSStkFeeMakeID = lWMSStkFeeMakeID

        ' SaveToDB writes the row immediately, so each call produces one log record.
        objAccLog.SaveToDB()
    End Sub


    '写物流主数据日志
    Public Sub G_MakeLogMT(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, _
                        ByVal lMTType As Integer, _
                        ByVal strMTKeyNo As String)
        ' For master data, the entry records the master-data type and key number instead of
        ' document IDs.
        Dim objAccLog As SysAccLog = New SysAccLog
        objAccLog.SetService(G_objService)
        objAccLog.OperateDate = Now
        objAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objAccLog.AccLogType = lLogType
        objAccLog.OperateNote = strOperateNote
        objAccLog.MTKeyNo = strMTKeyNo
        objAccLog.MTType = lMTType
        objAccLog.SaveToDB()
    End Sub

    '写B2C日志
    Public Sub G_MakeLogB2C(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, _
                        ByVal lB2CExpressID As Integer, _
                        ByVal lWMSOutPreMainID As Integer, _
                        ByVal lOrderBillID As Integer)
        ' For B2C, the entry links to an express record, a pre-out order and an order bill.
        Dim objAccLog As SysAccLog = New SysAccLog
        objAccLog.SetService(G_objService)
        objAccLog.OperateDate = Now
        objAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objAccLog.AccLogType = lLogType
        objAccLog.OperateNote = strOperateNote
        objAccLog.OrderBillID = lOrderBillID
        objAccLog.B2CExpressID = lB2CExpressID
        objAccLog.WMSOutPreMainID = lWMSOutPreMainID
        objAccLog.SaveToDB()
    End Sub

    '写TMS的日志
    Public Sub G_MakeLogTMS(ByVal G_objService As CalvoBex.SysServer, ByVal lLogType As SysLogType, ByVal strOperateNote As String, _
                          ByVal lOrderBillID As Integer, ByVal lTrkCarBillID As Integer, ByVal lTrkProcessID As Integer, ByVal lTrkTruckBillID As Integer)
        ' For transport, the entry links to the order bill and to the car bill, process and truck
        ' bill IDs.
        Dim objAccLog As SysAccLog = New SysAccLog
        objAccLog.SetService(G_objService)
        objAccLog.OperateDate = Now
        objAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objAccLog.AccLogType = lLogType
        objAccLog.OperateNote = strOperateNote
        objAccLog.OrderBillID = lOrderBillID
        objAccLog.TrkCarBillID = lTrkCarBillID
        objAccLog.TrkProcessID = lTrkProcessID
        objAccLog.TrkTruckBillID = lTrkTruckBillID
        objAccLog.SaveToDB()
    End Sub


End Module
