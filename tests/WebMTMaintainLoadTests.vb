Imports Xunit

' MTMaintain: its Page_Load loads the entry from the table of the dictionary type named by MTType (through the running site, WEB_URL).
Public Class WebMTMaintainLoadTests
    ' A new entry of a type is saved, reopened by MainKey and MTType with its values, and a change to it saved; a key that does not load shows the load error.
    <Fact>
    Public Sub EntrySavedReopenedByTypeAndChanged()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strNo As String = "K" & (Now.Ticks Mod 100000000).ToString
        Dim strLocation As String = ""
        oSite.PostBack("MTMaintain.aspx?MTType=3", oSite.Send("MTMaintain.aspx?MTType=3"), "BtnSave", "txtMainNo%24ctlMain=" & strNo & "&txtMainName%24ctlMain=first&ctValidFlag%24ctlMain=1", strLocation)
        Assert.Contains("MainKey=" & strNo & "&MTType=3", strLocation)
        Dim strPage As String = "MTMaintain.aspx?MainKey=" & strNo & "&MTType=3"
        Dim strHtml As String = oSite.Send(strPage)
        Assert.Contains("value=""first""", strHtml)
        oSite.PostBack(strPage, strHtml, "BtnSave", "txtMainNo%24ctlMain=" & strNo & "&txtMainName%24ctlMain=second&ctValidFlag%24ctlMain=1")
        Assert.Contains("value=""second""", oSite.Send(strPage))
        Assert.Contains("Load Data Error!", oSite.Send("MTMaintain.aspx?MainKey=X" & strNo & "&MTType=3"))
    End Sub
End Class
