Imports Xunit

' 023 container yard: a container's gate-in is recorded and reads back.
Public Class ConYardTests
    <Fact>
    Public Sub GateInIsRecordedAndLoadsBack()
        Dim o = TestDB.Service()
        Dim oIn As New Fennoza.AWConYard.ConYInOut
        Assert.True(oIn.SetService(o))
        oIn.ContainerCode = "TGHU1234567"
        oIn.ContainerTypeNo = "20GP"
        oIn.InOutDate = New Date(2026, 3, 1)
        oIn.TruckCode = "沪A12345"
        Assert.True(oIn.SaveToDB(), oIn.ErrorMessage)
        Dim oBack As New Fennoza.AWConYard.ConYInOut
        oBack.SetService(o)
        Assert.True(oBack.LoadFromDB(oIn.ConYInOutID), oBack.ErrorMessage)
        Assert.Equal("TGHU1234567", oBack.ContainerCode)
        Assert.Equal("沪A12345", oBack.TruckCode)
        Assert.Equal(New Date(2026, 3, 1), oBack.InOutDate.Date)
    End Sub
End Class
