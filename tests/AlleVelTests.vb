Imports Xunit

' 004 AlleVel: a contract with two payments, saved and read back through the part's own classes.
Public Class AlleVelTests
    <Fact>
    Public Sub ContractWithPaymentsSavesAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oCon As New AlleVel.MyContract
        Assert.True(oCon.SetService(o))
        oCon.CustomerNo = "CUST-T004"
        oCon.TotalAmount = 1000
        oCon.SignDate = Today
        Assert.True(oCon.SaveToDB(), oCon.ErrorMessage)

        For Each cAmount In {400D, 600D}
            Dim oPay As New AlleVel.MyContractPay
            oPay.SetService(o)
            oPay.MyContractID = oCon.MyContractID
            oPay.PayObjNo = oCon.CustomerNo
            oPay.PayFeeAmount = cAmount
            Assert.True(oPay.SaveToDB(), oPay.ErrorMessage)
        Next

        Dim oLoad As New AlleVel.MyContract
        oLoad.SetService(o)
        Assert.True(oLoad.LoadFromDB(oCon.MyContractID), oLoad.ErrorMessage)
        Assert.Equal(1000, oLoad.TotalAmount)
        Dim rs = o.DB_ExecSelectSQL("Select Count(*),Sum(PayFeeAmount) From MyContractPay Where MyContractID=" & oCon.MyContractID)
        Assert.Equal(2.0, o.SB_MyVal(rs.Fields(0).Value))
        Assert.Equal(1000.0, o.SB_MyVal(rs.Fields(1).Value))
    End Sub
End Class
