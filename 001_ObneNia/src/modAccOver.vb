''' <summary>
''' Settles the bills in a comma list against one voucher, converting each bill's open balance into
''' voucher currency with the bill's rate divided by the voucher's. The list is reduced to positive
''' integer IDs, the bills are read in AccountID order, and every non-zero settlement goes to the
''' voucher's MakeAccountOver with the same settlement date. The running amount dLeft links the two
''' passes, so the result depends on bill order.
''' </summary>
Public Module modAccOver

    '按金额销账: 把 strAccIDs(逗号分隔)的账单按凭证的币种/收付方向销到凭证 oVoucher 上, 每笔经 FinVoucher.MakeAccountOver.
    '先全额销与凭证方向相反的账单(其金额并入可销金额), 再按顺序销同向账单, 直到金额 dAmount 用完.
    Public Function AccOverByAmount(ByVal oVoucher As Fennoza.AWFinMain.FinVoucher, ByVal strAccIDs As String, ByVal dAmount As Decimal, ByVal dtOverDate As Date) As Boolean
        Dim G_objService As SysServer = oVoucher.G_objService
        Dim lVoucherID As Integer = oVoucher.VoucherID
        Dim lVouCurr As Integer = oVoucher.VInitCurrType, lVouCdt As Integer = oVoucher.VCdtDbtType
        ' A voucher rate of 0 is treated as 1, so the division that builds dRate below never
        ' divides by zero.
        Dim dVouRate As Decimal = IIf(oVoucher.USDExchangRate = 0, 1, oVoucher.USDExchangRate)
        Dim strIDs As String = "", k1 As Integer
        For k1 = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
            Dim lID As Integer = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strAccIDs, k1, ","))
            If lID > 0 Then strIDs &= IIf(strIDs = "", "", ",") & lID
        Next k1
        If strIDs = "" Then Return False
        Dim dtAcc As DataTable = G_objService.DB_ExecSelectSQLTable("Select AccountID,CreditDebitType,CurrencyType,ExchangeRate,TotalFeeAmount,OverFeeAmount From SvcAccount Where AccountID in (" & strIDs & ") Order By AccountID", False)
        If dtAcc Is Nothing Then Return False
        Dim dLeft As Decimal = dAmount
        ' The False pass settles bills whose direction differs from the voucher's. It runs first,
        ' so their converted balances are added to dLeft before any same-direction bill draws on
        ' it.
        For Each bSame As Boolean In {False, True}
            For Each r As DataRow In dtAcc.Rows
                If (G_objService.SB_MyVal(r("CreditDebitType")) = lVouCdt) <> bSame Then Continue For
                Dim dRest As Decimal = G_objService.SB_MyVal(r("TotalFeeAmount")) - G_objService.SB_MyVal(r("OverFeeAmount"))
                Dim dRate As Decimal = 1
                If G_objService.SB_MyVal(r("CurrencyType")) <> lVouCurr Then dRate = G_objService.SB_MyVal(r("ExchangeRate")) / dVouRate
                If dRate = 0 Then dRate = 1
                Dim dOver As Decimal = dRest
                If bSame Then
                    ' Example: dLeft 700 and dRate 7 give dOver 100.00. If the bill has only 60
                    ' open, dOver is capped to 60 and dLeft drops to 700 - 420 = 280.
                    dOver = Math.Round(dLeft / dRate, 2)
                    ' Once dLeft reaches 0 its sign is 0, so every remaining same-direction bill
                    ' with an open balance is skipped here.
                    If Math.Sign(dOver) <> Math.Sign(dRest) Then Continue For
                    If Math.Abs(dOver) > Math.Abs(dRest) Then dOver = dRest
                    dLeft -= dOver * dRate
                Else
                    ' Opposite-direction bills are always settled for their whole open balance,
                    ' however large dLeft is.
                    dLeft += dRest * dRate
                End If
                If dOver = 0 Then Continue For
                ' The first failure returns False at once. Settlements already made in earlier
                ' iterations are not reversed here.
                If Not oVoucher.MakeAccountOver(lVoucherID, r("AccountID"), dOver, dtOverDate) Then Return False
            Next
        Next
        Return True
    End Function

End Module
