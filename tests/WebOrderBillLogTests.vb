Imports Xunit

' Master bill pages that log voyage changes against the bill (through the running site, WEB_URL).
Public Class WebOrderBillLogTests
    ' Every input of the page's form but its buttons, with its shown value, the named ones (name, value pairs) replaced.
    Private Shared Function FormFields(ByVal strHtml As String, ByVal ParamArray astrSet() As String) As String
        Dim oFields As New List(Of String)
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(strHtml, "<input[^>]*>")
            Dim strField As String = Text.RegularExpressions.Regex.Match(m.Value, "name=""([^""]*)""").Groups(1).Value
            If strField = "" Or strField.StartsWith("__") Or m.Value.Contains("type=""button""") Or Array.IndexOf(astrSet, strField) >= 0 Then Continue For
            Dim strShown As String = Net.WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
            oFields.Add(Uri.EscapeDataString(strField) & "=" & Uri.EscapeDataString(strShown))
        Next
        For i As Integer = 0 To astrSet.Length - 2 Step 2
            oFields.Add(Uri.EscapeDataString(astrSet(i)) & "=" & Uri.EscapeDataString(astrSet(i + 1)))
        Next
        Return String.Join("&", oFields)
    End Function

    ' FMSMBLAERec: a new air bill with a flight name logs it against the new bill, and changing it on the saved bill logs the change.
    <Fact>
    Public Sub AirExportBillLogsFlightNameAgainstItsOwnID()
        Dim oSite As New SiteSession
        oSite.Login("admin")
        Dim strTag As String = (Now.Ticks Mod 100000000).ToString("D8")
        Dim strLocation As String = ""
        Dim strHtml As String = oSite.Send("FMSMBLAERec.aspx")
        oSite.PostBack("FMSMBLAERec.aspx", strHtml, "BtnSave", FormFields(strHtml, "txtVessleName$ctlMain", "F" & strTag, "txtDRCode$ctlMain", strTag), strLocation)
        Dim strKey As String = Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value
        Assert.NotEqual("", strKey)
        Dim o = TestDB.Service()
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select AccLogID From SysAccLog Where OrderBillID=" & strKey & " And OperateNote Like '%F" & strTag & "'").Rows.Count)
        strHtml = oSite.Send("FMSMBLAERec.aspx?MainKey=" & strKey)
        Assert.Contains("value=""F" & strTag & """", strHtml)
        oSite.PostBack("FMSMBLAERec.aspx?MainKey=" & strKey, strHtml, "BtnSave", FormFields(strHtml, "txtVessleName$ctlMain", "G" & strTag), strLocation)
        Assert.Contains("value=""G" & strTag & """", oSite.Send("FMSMBLAERec.aspx?MainKey=" & strKey))
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select AccLogID From SysAccLog Where OrderBillID=" & strKey & " And OperateNote Like '%F" & strTag & "%G" & strTag & "'").Rows.Count)
    End Sub
End Class
