Imports Xunit

' Entities of 009 (LanleTec) against the SQL Server stand-in.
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
End Class
