' Builds, without executing it, the Insert statement that records one account operation in
' SysAccLog, stamped with the time from SB_GetTimeNow and the operator from parameter 101.
Option Strict Off
Option Explicit On

Imports ADODB

Module modSysLog
    ''' <summary>
    ''' The thirteen column names and the thirteen values are listed in the same order and must stay
    ''' paired, with lInvoID stored as AccountID. Numbers are concatenated bare. Every text
    ''' argument, including the optional bank and fee type, passes through SB_FormatSQLString inside
    ''' single quotes, so omitted optional arguments are stored as empty strings.
    ''' </summary>
    Public Function GetAccLogSQL(ByVal G_objService As CalvoBex.SysServer, ByVal lInvoID As Integer, ByVal lLogType As Integer, ByVal strNote As String, ByVal strInvoiceCode As String, ByVal strCallCode As String, ByVal strCheckCode As String, ByVal strSubAccountCode As String, ByVal cOverFeeAmount As Decimal, ByVal lAccountPayType As Integer, Optional ByVal strBankNo As String = "", Optional ByVal strFeeTypeNo As String = "") As String
        GetAccLogSQL = "Insert Into SysAccLog ("
        GetAccLogSQL = GetAccLogSQL & "AccLogType,"
        GetAccLogSQL = GetAccLogSQL & "AccountID,"
        GetAccLogSQL = GetAccLogSQL & "OperateDate,"
        GetAccLogSQL = GetAccLogSQL & "OperatePersonNo,"
        GetAccLogSQL = GetAccLogSQL & "InvoiceCode,"
        GetAccLogSQL = GetAccLogSQL & "CallCode,"
        GetAccLogSQL = GetAccLogSQL & "CheckCode,"
        GetAccLogSQL = GetAccLogSQL & "SubAccountCode,"
        GetAccLogSQL = GetAccLogSQL & "OverFeeAmount,"
        GetAccLogSQL = GetAccLogSQL & "OperateNote,"
        GetAccLogSQL = GetAccLogSQL & "BankNo,"
        GetAccLogSQL = GetAccLogSQL & "AccountPayType,"
        GetAccLogSQL = GetAccLogSQL & "FeeTypeNo"
        GetAccLogSQL = GetAccLogSQL & ") Values("
        GetAccLogSQL = GetAccLogSQL & lLogType & ","
        GetAccLogSQL = GetAccLogSQL & lInvoID & ","
        ' The timestamp and the operator number are quoted directly, without going through
        ' SB_FormatSQLString.
        GetAccLogSQL = GetAccLogSQL & "'" & G_objService.SB_GetTimeNow & "',"
        GetAccLogSQL = GetAccLogSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        GetAccLogSQL = GetAccLogSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        GetAccLogSQL = GetAccLogSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        GetAccLogSQL = GetAccLogSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        GetAccLogSQL = GetAccLogSQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        GetAccLogSQL = GetAccLogSQL & cOverFeeAmount & ","
        GetAccLogSQL = GetAccLogSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetAccLogSQL = GetAccLogSQL & "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        GetAccLogSQL = GetAccLogSQL & lAccountPayType & ","
        GetAccLogSQL = GetAccLogSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
        GetAccLogSQL = GetAccLogSQL & ")"
    End Function

End Module
