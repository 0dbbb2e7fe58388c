' Writes off 100 through a saved voucher across three fresh accounts, two of credit/debit type 1
' like the voucher and one of type 0, and checks that the opposite-type account is cleared first.
Imports Xunit

' Write-off by amount (001's modAccOver, as TMSAccOver/BMSAutomaticLessenRec/FinAutomaticLessenRec call it) through FinVoucher.MakeAccountOver.
Public Class WebWriteOffTests
    <Fact>
    Public Sub AmountWritesOffOppositeThenSameDirectionAccounts()
        Dim o = TestDB.Service()
        Dim strAccIDs As String = ""
        For Each a In {({1, 100}), ({1, 50}), ({0, 30})}
            strAccIDs &= o.DB_GetInsertID("Insert Into SvcAccount (CreditDebitType,CurrencyType,ExchangeRate,TotalFeeAmount,OverFeeAmount,OverFlag,HBillID,OrderBillID) Values (" & a(0) & ",0,1," & a(1) & ",0,0,-1,-1)") & ","
        Next
        Dim oVou As New Fennoza.AWFinMain.FinVoucher
        oVou.SetService(o)
        oVou.VoucherCode = oVou.FlowNo(0, Now) : oVou.VCdtDbtType = 1 : oVou.VInitCurrType = 0 : oVou.USDExchangRate = 1
        Assert.True(oVou.SaveToDB(), oVou.ErrorMessage)
        ' Open balance nets the types: 100 + 50 − 30 = 120.
        Assert.Equal(120D, oVou.CheckAccTotalWithoutOver(strAccIDs, 0, 1, 1))
        Assert.True(ObneNia.modAccOver.AccOverByAmount(oVou, strAccIDs, 100D, Now), oVou.ErrorMessage)
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select OverFeeAmount,OverFlag From SvcAccount Where AccountID in (" & strAccIDs.TrimEnd(","c) & ") Order By AccountID")
        ' Clearing the opposite 30 raises what the same-type accounts must cover to 100 + 30 =
        ' 130: the first account takes its 100 in full (flag 1), the second 30 of its 50 (flag 2),
        ' leaving 20 open.
        Assert.Equal("100/1 30/2 30/1", String.Join(" ", From r As DataRow In dt.Rows Select CDec(r("OverFeeAmount")).ToString("0") & "/" & r("OverFlag")))
        Assert.True(oVou.LoadFromDB(oVou.VoucherID))
        Assert.Equal(100D, oVou.VOverFeeAmount)
        Assert.Equal(20D, oVou.CheckAccTotalWithoutOver(strAccIDs, 0, 1, 1))
    End Sub
End Class
