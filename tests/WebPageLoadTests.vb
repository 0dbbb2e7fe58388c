Imports Xunit

' Record pages whose constructor wires Page_Load: their own Page_Load loads the record by MainKey.
Public Class WebPageLoadTests
    Private ReadOnly m_oSite As New SiteSession

    ' MT pattern: a new department saves, reopens by its number with its values, a change is saved; a second new one with that number is refused and the stored one kept.
    <Fact>
    Public Sub MTDepartmentSavesReopensAndChanges()
        m_oSite.Login("admin")
        Dim strNo As String = "D" & (Now.Ticks Mod 100000000).ToString
        Dim strLocation As String = ""
        m_oSite.PostBack("MTDepartment.aspx", m_oSite.Send("MTDepartment.aspx"), "BtnSave", "txtDepartmentNo%24ctlMain=" & strNo & "&txtDepartmentNameC%24ctlMain=First&ctValidFlag%24ctlMain=1", strLocation)
        Assert.Contains("MainKey=" & strNo, strLocation)
        Dim strHtml As String = m_oSite.Send("MTDepartment.aspx?MainKey=" & strNo)
        Assert.Contains("value=""First""", strHtml)
        m_oSite.PostBack("MTDepartment.aspx?MainKey=" & strNo, strHtml, "BtnSave", "txtDepartmentNo%24ctlMain=" & strNo & "&txtDepartmentNameC%24ctlMain=Second&ctValidFlag%24ctlMain=1")
        Assert.Contains("value=""Second""", m_oSite.Send("MTDepartment.aspx?MainKey=" & strNo))
        m_oSite.PostBack("MTDepartment.aspx", m_oSite.Send("MTDepartment.aspx"), "BtnSave", "txtDepartmentNo%24ctlMain=" & strNo & "&txtDepartmentNameC%24ctlMain=Third", strLocation)
        Assert.True(String.IsNullOrEmpty(strLocation))                     ' refused (the number exists): no redirect to a new record
        Assert.Contains("value=""Second""", m_oSite.Send("MTDepartment.aspx?MainKey=" & strNo))
    End Sub

    ' FMS pattern: a voyage reopens by its id with the values saved, and saving that form again keeps them.
    <Fact>
    Public Sub FMSVoyageNewsRecReopensAndSecondSaveKeepsValues()
        m_oSite.Login("admin")
        Dim strVessel As String = "V" & (Now.Ticks Mod 100000000).ToString
        Dim strLocation As String = ""
        m_oSite.PostBack("FMSVoyageNewsRec.aspx", m_oSite.Send("FMSVoyageNewsRec.aspx"), "BtnSave", "txtVessleName%24ctlMain=" & strVessel & "&txtVoyageNumber%24ctlMain=V01", strLocation)
        Dim strKey As String = Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
        Assert.NotEqual("", strKey)
        Dim strHtml As String = m_oSite.Send("FMSVoyageNewsRec.aspx?MainKey=" & strKey)
        Assert.Contains("value=""" & strVessel & """", strHtml)
        Dim strVS As String = Text.RegularExpressions.Regex.Match(strHtml, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        Dim strFields As String = String.Join("&", Text.RegularExpressions.Regex.Matches(strHtml, "<input[^>]*name=""(\w+\$ctlMain)""[^>]*value=""([^""]*)""").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) Uri.EscapeDataString(m.Groups(1).Value) & "=" & Uri.EscapeDataString(Net.WebUtility.HtmlDecode(m.Groups(2).Value))))
        m_oSite.PostBack("FMSVoyageNewsRec.aspx?MainKey=" & strKey, strHtml, "BtnSave", strFields)
        strHtml = m_oSite.Send("FMSVoyageNewsRec.aspx?MainKey=" & strKey)
        Assert.Contains("value=""" & strVessel & """", strHtml)
        Assert.Contains("value=""V01""", strHtml)
    End Sub

    ' A new location's page keeps its new state (VS_ObjStatus) for the save: the location is stored and reopens by its number.
    <Fact>
    Public Sub MTLocationRecSavesNewLocation()
        m_oSite.Login("admin")
        Dim strNo As String = "L" & (Now.Ticks Mod 100000000).ToString
        Dim strLocation As String = ""
        m_oSite.PostBack("MTLocationRec.aspx?WareHouseNo=001", m_oSite.Send("MTLocationRec.aspx?WareHouseNo=001"), "BtnSave", "txtLocationNo%24ctlMain=" & strNo & "&txtLocationNameC%24ctlMain=Shelf", strLocation)
        Assert.Contains("MainKey=" & strNo, strLocation)
        Assert.Contains("value=""Shelf""", m_oSite.Send("MTLocationRec.aspx?MainKey=" & strNo))
    End Sub
End Class
