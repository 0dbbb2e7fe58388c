Imports Xunit

' Entities of 009 (LanleTec) and the voucher of 014 (Fennoza.AWFinMain) against the SQL Server stand-in.
Public Class LanleTecTests
    <Fact>
    Public Sub EntitiesSaveAndLoadThroughTheirOwnMethods()
        Dim o = TestDB.Service()
        Dim oAcc As New LanleTec.SvcInvoAcc
        oAcc.SetService(o)
        oAcc.AccountID = 7101 : oAcc.InvoiceID = 7102
        Assert.True(oAcc.SaveToDB(), oAcc.ErrorMessage)
        Dim oAccRead As New LanleTec.SvcInvoAcc
        oAccRead.SetService(o)
        Assert.True(oAccRead.LoadFromDB(oAcc.InvoAccID))
        Assert.Equal(7102, oAccRead.InvoiceID)

        Dim oName As New LanleTec.SvcOrderCargoName
        oName.SetService(o)
        oName.CargoName = "SPARE PARTS" : oName.Mark = "N/M"
        Assert.True(oName.SaveToDB(), oName.ErrorMessage)
        Dim oNameRead As New LanleTec.SvcOrderCargoName
        oNameRead.SetService(o)
        Assert.True(oNameRead.LoadFromDB(oName.OrderCargoNameID))
        Assert.Equal("SPARE PARTS", oNameRead.CargoName)
        Assert.Equal("N/M", oNameRead.Mark)
    End Sub

    <Fact>
    Public Sub VoucherTotalsComeFromItsFeeLines()
        Dim o = TestDB.Service()
        Dim oVou As New Fennoza.AWFinMain.FinVoucher
        oVou.SetService(o)
        oVou.VoucherDate = Now : oVou.VoucherCode = "VOU-T7"
        Assert.True(oVou.SaveToDB())
        For Each dAmount As Decimal In {120.5D, 80D}
            Dim oDebit As New LanleTec.FinVoucherFee, oCredit As New LanleTec.FinVoucherFee
            oDebit.SetService(o) : oCredit.SetService(o)
            oDebit.VoucherID = oVou.VoucherID : oDebit.FinFeeTypeNo = "1122" : oDebit.VouDebitFee = dAmount
            oCredit.VoucherID = oVou.VoucherID : oCredit.FinFeeTypeNo = "6001" : oCredit.VouCreditFee = dAmount
            Assert.True(oDebit.SaveToDB() And oCredit.SaveToDB())
        Next
        Assert.True(oVou.SetVoucherCreditDebitAmount(oVou.VoucherID), oVou.ErrorMessage)
        Dim oRead As New Fennoza.AWFinMain.FinVoucher
        oRead.SetService(o)
        Assert.True(oRead.LoadFromDB(oVou.VoucherID))
        Assert.Equal(200.5D, oRead.VPayMakeAmount)
        Assert.Equal(200.5D, oRead.VPayMakeCreditAmount)
    End Sub
End Class
