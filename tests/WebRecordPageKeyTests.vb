Imports Xunit

' Record pages whose Page_Load takes a key unlike MainKey's number (through the running site, WEB_URL).
Public Class WebRecordPageKeyTests
    ' OMSBokingRec: BtnCopy's page (OldKey) shows the old booking and saves it as a new one, the old one unchanged.
    <Fact>
    Public Sub BookingCopiedByOldKeySavesAsNewBooking()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strTel As String = "T" & Now.Ticks.ToString
        Dim strLocation As String = ""
        oSite.PostBack("OMSBokingRec.aspx", oSite.Send("OMSBokingRec.aspx"), "BtnSave", "txtTel1%24ctlMain=" & strTel, strLocation)
        Dim strKey As String = Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
        Assert.NotEqual("", strKey)
        Dim strHtml As String = oSite.Send("OMSBokingRec.aspx?OldKey=" & strKey)
        Assert.Contains("value=""" & strTel & """", strHtml)
        oSite.PostBack("OMSBokingRec.aspx?OldKey=" & strKey, strHtml, "BtnSave", "txtTel1%24ctlMain=C" & strTel, strLocation)
        Dim strNewKey As String = Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
        Assert.NotEqual("", strNewKey)
        Assert.NotEqual(strKey, strNewKey)
        Assert.Contains("value=""C" & strTel & """", oSite.Send("OMSBokingRec.aspx?MainKey=" & strNewKey))
        Assert.Contains("value=""" & strTel & """", oSite.Send("OMSBokingRec.aspx?MainKey=" & strKey))
    End Sub

    ' TsDangerRec: the blank new record opens (its empty ClearLvQrt shown as 0), is saved and reopened by its text key
    ' UnIndex; a key that does not load shows the load error.
    <Fact>
    Public Sub DangerGoodsNewSavedAndReopenedByUnIndex()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strIndex As String = "U" & Now.Ticks.ToString
        Dim strLocation As String = ""
        oSite.PostBack("TsDangerRec.aspx", oSite.Send("TsDangerRec.aspx"), "BtnSave", "txtUnIndex%24ctlMain=" & strIndex & "&txtUnNo%24ctlMain=1234", strLocation)
        Assert.Contains("MainKey=" & strIndex, strLocation)
        Dim strHtml As String = oSite.Send("TsDangerRec.aspx?MainKey=" & strIndex)
        Assert.Contains("value=""1234""", strHtml)
        Assert.Contains("Load Data Error!", oSite.Send("TsDangerRec.aspx?MainKey=X" & strIndex))
    End Sub
End Class
