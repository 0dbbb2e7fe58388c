' Small lookups and a rounding helper used when building accounting vouchers. Two functions each
' read a single MTObject row by its number and return one code or type from it, falling back to an
' empty string or 0 when the row is missing. The third rounds an amount to two decimals.
Option Strict Off
Option Explicit On
Imports CalvoBex
Imports ADODB
Module modVoucher

#Region "BA.bas"
    '根据编号获取凭证编号或客户编号
    Public Function VoucherCvtObjToFinCode(ByVal G_objservice As SysServer, _
                                            ByVal strObjectNo As String, ByVal lCrediDebitType As Integer) As String

        Dim rsTemp As Recordset
        Dim sSql As String

        sSql = "Select FinCode,CustomCode from MTObject Where ObjectNo='" & G_objservice.SB_FormatSQLString(strObjectNo) & "'"
        rsTemp = G_objservice.DB_ExecSelectSQL(sSql, False)
        If Not rsTemp.EOF Then
            ' A type of 1 returns FinCode; every other value, not only a credit code, returns
            ' CustomCode.
            If lCrediDebitType = 1 Then '借
                VoucherCvtObjToFinCode = G_objservice.SB_MyTrim(rsTemp.Fields("FinCode").Value)
            Else '贷
                VoucherCvtObjToFinCode = G_objservice.SB_MyTrim(rsTemp.Fields("CustomCode").Value)
            End If
        Else
            ' A missing object gives an empty string rather than an error.
            VoucherCvtObjToFinCode = ""
        End If
    End Function

    '取当前银行的账种
    Public Function VoucherGetBankCurr(ByVal G_objService As SysServer, ByVal strBankNo As String) As Integer
        Dim rsTemp As Recordset

        ' The bank is looked up as an MTObject row, and its GiftType value is returned as the
        ' account type, or 0 when the row is missing.
        rsTemp = G_objService.DB_ExecSelectSQL("Select GiftType From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strBankNo) & "'", False)
        If Not rsTemp.EOF Then
            VoucherGetBankCurr = G_objService.SB_MyVal(rsTemp.Fields("GiftType").Value)
        Else
            VoucherGetBankCurr = 0
        End If
    End Function

    '格式化金额到小数点后2位
    '
    '流程:区入一个极小值到原小数部分中,
    '     再四舍五人取小数点后2位小数
    Public Function VoucherFormatMoney(ByVal dMoney As Decimal) As Decimal
        ' Adding 1/(1000*1000*100), which is 0.00000001, lifts a value lying exactly on a half
        ' cent just above it, because Math.Round on a Decimal rounds halves to even by default.
        ' For example, 2.345 becomes 2.34500001 and rounds to 2.35 rather than 2.34. The sum is
        ' computed as a Double and converted back to Decimal under Option Strict Off.
        dMoney = CDbl(dMoney) + 1 / (1000 * 1000 * 100)
        VoucherFormatMoney = Math.Round(dMoney, 2)
    End Function
#End Region

End Module
