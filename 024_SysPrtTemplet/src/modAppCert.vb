' Builds INSERT statements for the SysAppCert and SysAppDBReg tables and returns them as text
' without executing them. Both functions take every value as a string. Text values go through
' G_objService.SB_FormatSQLString and are wrapped in single quotes. Numeric columns go through Val
' and are rendered with the invariant culture, so a server locale that uses a decimal comma still
' writes 3.5, not 3,5. Each statement lists 15 columns and 15 values in matching order, so a new
' column must be added to both lists at the same position.
Option Strict On
Option Explicit On


Module modAppCert
#Region "服务器验证码"
    ''' <summary>
    ''' The parameter order differs from the column order at the end. strCertText comes before
    ''' strCustomerName here, but the VALUES list writes CustomerName and then CertText to match the
    ''' column list. Callers must follow the parameter positions, not the column order.
    ''' </summary>
    Public Function GetAppCertInsertSQL(ByVal strCustomerNo As String, ByVal strHostName As String, ByVal strIPAddrLCL As String,
                                ByVal strIPAddrGLB As String, ByVal strHWCode As String,
                                ByVal lCertType As String, ByVal strUSBKey As String, ByVal lCustomerType As String,
                                ByVal lUseDay As String, ByVal lUseBranch As String, ByVal lUseUser As String,
                                ByVal strOPPersonNo As String, ByVal strCertText As String, ByVal strCustomerName As String) As String
        Dim strSQLR As String
        strSQLR = "Insert Into SysAppCert ("
        strSQLR = strSQLR & "OPDate,"
        strSQLR = strSQLR & "CustomerNo,"
        strSQLR = strSQLR & "HostName,"
        strSQLR = strSQLR & "IPAddrLCL,"
        strSQLR = strSQLR & "IPAddrGLB,"
        strSQLR = strSQLR & "HWCode,"
        strSQLR = strSQLR & "CertType,"
        strSQLR = strSQLR & "USBKey,"
        strSQLR = strSQLR & "CustomerType,"
        strSQLR = strSQLR & "UseDay,"
        strSQLR = strSQLR & "UseBranch,"
        strSQLR = strSQLR & "UseUser,"
        strSQLR = strSQLR & "OPPersonNo,"
        strSQLR = strSQLR & "CustomerName,"
        strSQLR = strSQLR & "CertText"
        strSQLR = strSQLR & ") Values("
        ' OPDate takes its value from G_objService.SB_GetTimeNow, not the web server clock. It is
        ' quoted as text without going through SB_FormatSQLString.
        strSQLR = strSQLR & "'" & G_objService.SB_GetTimeNow() & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strHostName) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strIPAddrLCL) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strIPAddrGLB) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strHWCode) & "',"
        ' Val reads only the leading numeric part of the string and yields 0 when there is none.
        ' For example, "30" gives 30, "12abc" gives 12, and an empty or non-numeric string gives
        ' 0. A bad input therefore becomes a 0 column value, not an error.
        strSQLR = strSQLR & Val(lCertType).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strUSBKey) & "',"
        strSQLR = strSQLR & Val(lCustomerType).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & Val(lUseDay).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & Val(lUseBranch).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & Val(lUseUser).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strOPPersonNo) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strCertText) & "'"
        strSQLR = strSQLR & ")"
        GetAppCertInsertSQL = strSQLR
    End Function
#End Region

#Region "系统注册"
    ''' <summary>
    ''' This is built the same way as GetAppCertInsertSQL, for the SysAppDBReg table. The numeric
    ''' arguments here are lDBRegType, lSvrType, lBranchCount, lUserDayCount and lDBRegResult. Every
    ''' other argument, including strDBSvrTime, is inserted as quoted text.
    ''' </summary>
    Public Function GetDBRegInsertSQL(ByVal lDBRegType As String, ByVal strCustomerNo As String, ByVal strSvrURL As String,
                                      ByVal lSvrType As String, ByVal lBranchCount As String, ByVal lUserDayCount As String,
                                      ByVal strDBSvrName As String, ByVal strDBSvrIP As String, ByVal strDBSvrHWCode As String,
                                      ByVal strDBSvrTime As String, ByVal strCurrSvrName As String, ByVal strCurrSvrIP As String,
                                      ByVal lDBRegResult As String, ByVal strDBRegError As String) As String
        Dim strSQLR As String
        strSQLR = "Insert Into SysAppDBReg ("
        strSQLR = strSQLR & "DBRegType,"
        strSQLR = strSQLR & "CustomerNo,"
        strSQLR = strSQLR & "SvrURL,"
        strSQLR = strSQLR & "SvrType,"
        strSQLR = strSQLR & "BranchCount,"
        strSQLR = strSQLR & "UserDayCount,"
        strSQLR = strSQLR & "DBSvrName,"
        strSQLR = strSQLR & "DBSvrIP,"
        strSQLR = strSQLR & "DBSvrHWCode,"
        strSQLR = strSQLR & "DBSvrTime,"
        strSQLR = strSQLR & "CurrSvrName,"
        strSQLR = strSQLR & "CurrSvrIP,"
        strSQLR = strSQLR & "MakingDate,"
        strSQLR = strSQLR & "DBRegResult,"
        strSQLR = strSQLR & "DBRegError"
        strSQLR = strSQLR & ") Values("
        strSQLR = strSQLR & Val(lDBRegType).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strSvrURL) & "',"
        strSQLR = strSQLR & Val(lSvrType).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & Val(lBranchCount).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & Val(lUserDayCount).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strDBSvrName) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strDBSvrIP) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strDBSvrHWCode) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strDBSvrTime) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strCurrSvrName) & "',"
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strCurrSvrIP) & "',"
        ' MakingDate uses the web server's local Now, formatted as yyyy-MM-dd HH:mm:ss. OPDate in
        ' the certificate insert takes its value from the service clock instead.
        strSQLR = strSQLR & "'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLR = strSQLR & Val(lDBRegResult).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQLR = strSQLR & "'" & G_objService.SB_FormatSQLString(strDBRegError) & "'"
        strSQLR = strSQLR & ")"
        GetDBRegInsertSQL = strSQLR
    End Function
#End Region

End Module
