' Helpers used when building vouchers. Two of them read a single row from MTObject by ObjectNo to
' get a finance code or a bank currency, returning an empty string or 0 when no row matches. The
' third rounds amounts to two decimals.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports ADODB

Module modVoucher

    Function VoucherCvtObjToFinCode(ByVal G_objservice As SysServer, ByVal strObjectNo As String, ByVal lCrediDebitType As Integer) As String


        Dim recObject As Recordset
        Dim strSQL As String

        strSQL = "Select FinCode,CustomCode from MTObject Where ObjectNo='" & G_objservice.SB_FormatSQLString(strObjectNo) & "'"
        recObject = G_objservice.DB_ExecSelectSQL(strSQL, False)

        If recObject.EOF = False Then
            ' A type of 1 reads FinCode; every other value reads CustomCode.
            If lCrediDebitType = 1 Then
                VoucherCvtObjToFinCode = G_objservice.SB_MyTrim(recObject.Fields("FinCode").Value)
            Else
                VoucherCvtObjToFinCode = G_objservice.SB_MyTrim(recObject.Fields("CustomCode").Value)
            End If
        Else
            VoucherCvtObjToFinCode = ""
        End If

    End Function

    ' 功能: 取银行科目的初始币种
    Function VoucherGetBankCurr(ByVal G_objService As SysServer, ByVal strBankNo As String) As Integer

        '----取客户币种
        Dim recTemp As Recordset
        recTemp = G_objService.DB_ExecSelectSQL("Select GiftType From MTObject" & _
            " Where ObjectNo='" & G_objService.SB_FormatSQLString(strBankNo) & "'", False)

        If recTemp.EOF = False Then
            VoucherGetBankCurr = CInt(G_objService.SB_MyVal(recTemp.Fields("GiftType").Value))
        Else
            VoucherGetBankCurr = 0
        End If

    End Function

    Function VoucherFormatMoney(ByVal dMoney As Decimal) As Decimal
        ' Math.Round on a Decimal rounds midpoints to even, so the tiny offset first pushes exact
        ' halves up. For example, 2.345 becomes 2.34500001 and rounds to 2.35 instead of 2.34.
        dMoney = CDec(dMoney + 0.00000001)
        VoucherFormatMoney = Math.Round(dMoney, 2)
    End Function

End Module
