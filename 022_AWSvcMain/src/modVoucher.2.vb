' Voucher helpers that read object codes and a bank's currency from MTObject and round amounts to
' cents.
Option Strict Off
Option Explicit On

Imports ADODB

Module modVoucher

    'Purpose      : 将客户号转换为财务号(用于生成财务编码)
    Public Function VoucherCvtObjToFinCode(ByVal G_objservice As CalvoBex.SysServer, ByVal strObjectNo As String, ByVal lCrediDebitType As Integer) As String
        Dim rsSrc As ADODB.Recordset
        Dim strSQL As String = "Select FinCode,CustomCode from MTObject Where ObjectNo='" & Replace(strObjectNo, "'", "''") & "'"
        rsSrc = G_objservice.DB_ExecSelectSQL(strSQL, False)
        If rsSrc.EOF = False Then
            ' Type 1 takes FinCode and any other value takes CustomCode; an unknown object gives
            ' an empty string.
            If lCrediDebitType = 1 Then
                Return G_objservice.SB_MyTrim(rsSrc.Fields("FinCode").Value)
            Else
                Return G_objservice.SB_MyTrim(rsSrc.Fields("CustomCode").Value)
            End If
        Else
            Return ""
        End If

    End Function

    Function VoucherGetBankCurr(ByVal G_objService As CalvoBex.SysServer, ByVal strBankNo As String) As Integer
        Dim rsVoucher As ADODB.Recordset

        ' The bank's currency is kept in the GiftType column of MTObject; 0 is returned when the
        ' bank is not found.
        rsVoucher = G_objService.DB_ExecSelectSQL("Select GiftType From MTObject Where ObjectNo='" & Replace(strBankNo, "'", "''") & "'", False)
        If rsVoucher.EOF = False Then
            VoucherGetBankCurr = G_objService.SB_MyVal(rsVoucher.Fields("GiftType").Value)
        Else
            VoucherGetBankCurr = 0
        End If
    End Function

    Function VoucherFormatMoney(ByVal dMoney As Decimal) As Decimal
        ' The tiny offset pushes exact half-cents upward, because Math.Round on Decimal rounds
        ' halves to even by default: 2.125 becomes 2.12500001 and rounds to 2.13 rather than 2.12.
        dMoney = Convert.ToDouble(dMoney) + 0.00000001
        VoucherFormatMoney = System.Math.Round(dMoney, 2)
    End Function

End Module
