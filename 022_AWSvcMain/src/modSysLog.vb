' Builds the SQL text that adds one row to the SysAccLog account log, without running it; the
' caller executes the returned statement. The caller supplies the account, the log type, and the
' codes, amount and pay type of the operation. The operation time and the operator number come
' from the service when the text is built, so the same arguments built at different moments give
' different rows.
Option Strict Off
Option Explicit On
Imports CalvoBex
Module modSysLog

    '生成日志记录
    '返回SQL串
    Public Function GetAccLogSQL(ByVal G_objService As SysServer, _
                                        ByVal lInvoID As Integer, _
                                        ByVal lLogType As Integer, _
                                        ByVal strNote As String, _
                                        ByVal strInvoiceCode As String, _
                                        ByVal strCallCode As String, _
                                        ByVal strCheckCode As String, _
                                        ByVal strSubAccountCode As String, _
                                        ByVal cOverFeeAmount As Decimal, _
                                        ByVal lAccountPayType As Integer, _
                                        ByVal strBankNo As String, _
                                        ByVal strFeeTypeNo As String) As String

        Dim strLog As String

        strLog = "Insert Into SysAccLog ("
        strLog = strLog & "AccLogType,"
        strLog = strLog & "AccountID,"
        strLog = strLog & "OperateDate,"
        strLog = strLog & "OperatePersonNo,"
        strLog = strLog & "InvoiceCode,"
        strLog = strLog & "CallCode,"
        strLog = strLog & "CheckCode,"
        strLog = strLog & "SubAccountCode,"
        strLog = strLog & "OverFeeAmount,"
        strLog = strLog & "OperateNote,"
        strLog = strLog & "BankNo,"
        strLog = strLog & "AccountPayType,"
        strLog = strLog & "FeeTypeNo"
        strLog = strLog & ") Values("
        ' The Values must follow the column list above position by position; the parameter order
        ' differs, since lLogType goes into AccLogType, lInvoID into AccountID and strNote into
        ' OperateNote.
        strLog = strLog & lLogType & ","
        strLog = strLog & lInvoID & ","
        ' The time and operator come from the service, not from the arguments, and are quoted as
        ' returned without passing through SB_FormatSQLString.
        strLog = strLog & "'" & (G_objService.SB_GetTimeNow()) & "',"
        strLog = strLog & "'" & (G_objService.LG_GetParaStr(ENM_Para.Para_PersonNo)) & "',"
        strLog = strLog & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strLog = strLog & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strLog = strLog & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strLog = strLog & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        ' The Decimal amount and the two integers are appended as bare numbers without quotes.
        strLog = strLog & cOverFeeAmount & ","
        strLog = strLog & "'" & (G_objService.SB_FormatSQLString(strNote)) & "',"
        strLog = strLog & "'" & (G_objService.SB_FormatSQLString(strBankNo)) & "',"
        strLog = strLog & lAccountPayType & ","
        strLog = strLog & "'" & (G_objService.SB_FormatSQLString(strFeeTypeNo)) & "'"
        strLog = strLog & ")"
        GetAccLogSQL = strLog
    End Function

End Module
