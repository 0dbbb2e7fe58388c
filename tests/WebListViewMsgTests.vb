Imports Xunit

' A record page's own list view by the FormIndex of its markup (db/98_lists_mt_shp.sql), filled and emptied through SvcSysOperate, on the running site.
Public Class WebListViewMsgTests
    ' MessageSendRec: the recipients that MsgSendAddUser adds to the message are listed by its MessageID, each row keyed by the
    ' ToPersonID that MsgSendDelUser takes back; another message's recipient is not listed.
    <Fact>
    Public Sub MessageRecipientsListedByMessageAndRemovedByTheirKey()
        Dim oSite As New SiteSession
        Dim strLocation As String = ""
        oSite.Login("admin")
        Dim lMsg(1) As Integer
        For i = 0 To 1
            oSite.PostBack("MessageSendRec.aspx", oSite.Send("MessageSendRec.aspx"), "BtnSave", "txtSubstract%24ctlMain=M" & i & "&nmLevelCount%24ctlMain=1", strLocation)
            lMsg(i) = CInt(Text.RegularExpressions.Regex.Match(strLocation, "MainKey=(\d+)").Groups(1).Value)
        Next
        Dim strTag As String = "P" & (Now.Ticks Mod 100000000).ToString
        oSite.Send("SvcSysOperate.aspx", "<MethodPara><OPType>40</OPType><Para1 Value='" & lMsg(0) & "'/><Para2 Value='" & strTag & "A," & strTag & "B'/></MethodPara>")
        oSite.Send("SvcSysOperate.aspx", "<MethodPara><OPType>40</OPType><Para1 Value='" & lMsg(1) & "'/><Para2 Value='" & strTag & "C'/></MethodPara>")
        Dim strList As String = Text.RegularExpressions.Regex.Match(oSite.Send("MessageSendRec.aspx?MainKey=" & lMsg(0)), "<xml id='xmlDataListViewMy3203'>.*?</xml>").Value
        Assert.Contains("RowsCount=""2""", strList)
        Assert.Contains("<CL>" & strTag & "A</CL>", strList)
        Assert.DoesNotContain(strTag & "C", strList)
        Dim strRowB As String = Text.RegularExpressions.Regex.Match(strList, "<Row id=""(\d+)""><CL>\d+</CL><CL>" & strTag & "B</CL>").Groups(1).Value
        oSite.Send("SvcSysOperate.aspx", "<MethodPara><OPType>39</OPType><Para1 Value='" & lMsg(0) & "'/><Para2 Value='" & strRowB & "'/></MethodPara>")
        strList = Text.RegularExpressions.Regex.Match(oSite.Send("MessageSendRec.aspx?MainKey=" & lMsg(0)), "<xml id='xmlDataListViewMy3203'>.*?</xml>").Value
        Assert.Contains("RowsCount=""1""", strList)
        Assert.DoesNotContain(strTag & "B", strList)
    End Sub
End Class
