''' <summary>
''' Looks up MTObject rows by ObjectNo to map an object to its finance or customer code and to a
''' bank's currency type. It also rounds money amounts to two decimals.
''' </summary>
Module modVoucher
    '将客户ObjectNo转为账单ObjectNo
    Public Function VoucherCvtObjToFinCode(G_objservice As CalvoBex.SysServer, strObjectNo As String, lCrediDebitType As Integer) As String
        Dim strSQL As String, rsTemp As ADODB.Recordset
        strSQL = "Select FinCode,CustomCode from MTObject Where ObjectNo='" & G_objservice.SB_FormatSQLString(strObjectNo) & "'"
        rsTemp = G_objservice.DB_ExecSelectSQL(strSQL, False)
        If rsTemp.EOF = False Then
            ' Credit/debit type 1 returns FinCode, and any other value returns CustomCode; an
            ' unknown ObjectNo yields an empty string.
            If lCrediDebitType = 1 Then
                VoucherCvtObjToFinCode = G_objservice.SB_MyTrim(rsTemp.Fields("FinCode").Value)
            Else
                VoucherCvtObjToFinCode = G_objservice.SB_MyTrim(rsTemp.Fields("CustomCode").Value)
            End If
        Else
            VoucherCvtObjToFinCode = ""
        End If
    End Function

    '获取银行类型
    Public Function VoucherGetBankCurr(G_objService As CalvoBex.SysServer, strBankNo As String) As Integer
        Dim rsTemp As ADODB.Recordset, strSQL As String
        strSQL = "Select GiftType From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strBankNo) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTemp.EOF = False Then
            ' 0 is returned when the bank is not found.
            VoucherGetBankCurr = G_objService.SB_MyVal(rsTemp.Fields("GiftType").Value)
        Else
            VoucherGetBankCurr = 0
        End If
    End Function

    '格式化金额至2位小数点
    Public Function VoucherFormatMoney(dMoney As Decimal) As Decimal
        ' The addition is done in Double and converted back, so midpoints round up where
        ' Math.Round's default ties-to-even would not: 2.345 becomes 2.34500001 and rounds to
        ' 2.35, while -2.345 becomes -2.34499999 and rounds to -2.34.
        dMoney = Convert.ToDecimal(dMoney + 0.00000001)
        Return Math.Round(dMoney, 2)
    End Function

End Module
