' Builds, but does not run, one INSERT statement that records an account operation in SysAccLog.
' GetAccLogSQL adds the current time from the service and the value of
' G_objService.LG_GetParaStr(101), passes each text argument through SB_FormatSQLString inside
' single quotes, and writes numbers unquoted. It returns the statement for the caller to execute.
Imports Fennoza.CalvoBex
Imports Fennoza.AWSvcMain
Module modSysLog
    ''' <summary>
    ''' Argument order differs from column order. lInvoID fills AccountID, lLogType fills
    ''' AccLogType, and strNote lands in OperateNote between the amount and the bank number.
    ''' </summary>
    Public Function GetAccLogSQL(ByVal G_objService As SysServer, ByVal lInvoID As Integer, ByVal lLogType As Integer, ByVal strNote As String, _
                                    ByVal strInvoiceCode As String, ByVal strCallCode As String, ByVal strCheckCode As String, _
                                    ByVal strSubAccountCode As String, ByVal cOverFeeAmount As Decimal, ByVal lAccountPayType As Integer, _
                                    ByVal strBankNo As String, ByVal strFeeTypeNo As String) As String

        Dim strSQL As String

        ' The column list and the value list below each have thirteen entries in matching order,
        ' so a new column needs a value at the same position.
        strSQL = "Insert Into SysAccLog ("
        strSQL += "AccLogType,"
        strSQL += "AccountID,"
        strSQL += "OperateDate,"
        strSQL += "OperatePersonNo,"
        strSQL += "InvoiceCode,"
        strSQL += "CallCode,"
        strSQL += "CheckCode,"
        strSQL += "SubAccountCode,"
        strSQL += "OverFeeAmount,"
        strSQL += "OperateNote,"
        strSQL += "BankNo,"
        strSQL += "AccountPayType,"
        strSQL += "FeeTypeNo"
        strSQL += ") Values("

        strSQL += CStr(lLogType) + ","
        strSQL += CStr(lInvoID) + ","
        strSQL += "'" & G_objService.SB_GetTimeNow & "',"
        strSQL += "'" & G_objService.LG_GetParaStr(101) & "',"

        strSQL += "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"

        ' Formatted with the invariant culture so the decimal separator is always a period. For
        ' example, 1234.5 is written as 1234.5 even where the local culture would write 1234,5.
        strSQL += cOverFeeAmount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSQL += CStr(lAccountPayType) + ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"

        strSQL += ")"

        GetAccLogSQL = strSQL
    End Function
End Module
