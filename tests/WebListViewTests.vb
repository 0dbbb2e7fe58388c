Imports Xunit

' List views that take their columns from a form list by the FormIndex of their markup (db/97_lists_fms.sql), through the running site.
Public Class WebListViewTests
    <Fact>
    Public Sub TransportSeaListShowsTruckBillOfItsHouseBill()
        Dim oSite As New SiteSession
        Dim strLocation As String = ""
        oSite.Login("admin", strLocation)
        Dim lHBillID As Integer = 900000000 + CInt(Now.Ticks Mod 90000000)
        Dim strCode As String = "T" & Now.Ticks.ToString
        oSite.PostBack("FMSTransportRec.aspx?FatherKey=" & lHBillID, oSite.Send("FMSTransportRec.aspx?FatherKey=" & lHBillID), "BtnSave", "txtTruckBillCode%24ctlMain=" & strCode, strLocation)
        Assert.Matches("MainKey=\d+", strLocation)
        Dim strList As String = Text.RegularExpressions.Regex.Match(oSite.Send("FMSTransportSeaList.aspx?HBillID=" & lHBillID), "<xml id='xmlDataListViewMy3005'>.*?</xml>").Value
        Assert.Contains("RowsCount=""1""", strList)
        Assert.Contains("<CL>" & strCode & "</CL>", strList)
        Assert.DoesNotContain(strCode, oSite.Send("FMSTransportSeaList.aspx?HBillID=" & (lHBillID + 1)))   ' another house bill: not listed
    End Sub
End Class
