Imports Xunit

' The handheld's pages on the running site (WEB_URL): its login (HandleOperate's HandleScanLogin), its main page (HandleMain), the list page it opens
' (HandleAllSubList), and its messages (ScanMsgRecvRec shows a received one, ScanMessageReplyRec answers it).
Public Class WebHandheldTests
    Private ReadOnly m_oSite As New SiteSession

    ' A handheld employee (InetFlag bit 10); strCryPwd as MTEmployee.SaveToDB stores a password (Password '').
    Private Shared Function NewEmployee(ByVal strPwd As String, ByVal strCryPwd As String) As String
        Dim strUser As String = "H" & Now.Ticks.ToString
        TestDB.Service().DB_ExecUpdateSQL("Insert Into MTEmployee (EmployeeNo,Password,CryPassword,ValidFlag,DeleteFlag,UserLockType,PreviligeID,InetFlag,DepartmentNo) Values ('" & strUser & "','" & strPwd & "','" & strCryPwd & "',1,0,0,1,1024,'01')", False)
        Return strUser
    End Function

    Private Function ScanLogin(ByVal oSite As SiteSession, ByVal strUser As String, ByVal strPwd As String) As String
        Return oSite.Send("HandleOperate.aspx", "<MethodPara><OPType>61500</OPType><UID Value=""" & strUser & """/><PWD Value=""" & strPwd & """/></MethodPara>", "", "", Nothing, "text/xml")
    End Function

    ' An employee saved with an encrypted password logs in on the handheld with that password, not with an empty one.
    <Fact>
    Public Sub ScanLoginChecksTheEncryptedPassword()
        Dim strUser As String = NewEmployee("", TestDB.Service().Sys_GetSysPara(8888, 0, "pw", ""))
        Assert.Contains("<Result>0</Result>", ScanLogin(New SiteSession, strUser, ""))
        Assert.Contains("<Result>1</Result>", ScanLogin(m_oSite, strUser, "pw"))
    End Sub

    ' The handheld's main page logs in only the session that passed HandleScanLogin's password check, not any UID it is handed.
    <Fact>
    Public Sub HandheldMainPageLogsInOnlyAfterScanLogin()
        Dim strUser As String = NewEmployee("pw", ""), strLocation As String = ""
        m_oSite.Send("HandleMain.aspx?UID=" & strUser)
        m_oSite.Send("SysMain.aspx", Nothing, strLocation)
        Assert.Contains("SysLogin.aspx", strLocation)
        Assert.Contains("<Result>1</Result>", ScanLogin(m_oSite, strUser, "pw"))
        m_oSite.Send("HandleMain.aspx?UID=" & strUser)
        m_oSite.Send("SysMain.aspx", Nothing, strLocation)
        Assert.True(String.IsNullOrEmpty(strLocation))
    End Sub

    ' The list page answers a logged-in session only.
    <Fact>
    Public Sub SubListAsksForLogin()
        Dim strLocation As String = ""
        m_oSite.Send("HandleAllSubList.aspx?FormIndex=3402", Nothing, strLocation)
        Assert.Contains("SysLogin.aspx", strLocation)
        Dim strUser As String = NewEmployee("pw", "")
        Assert.Contains("<Result>1</Result>", ScanLogin(m_oSite, strUser, "pw"))
        m_oSite.Send("HandleAllSubList.aspx?FormIndex=3402", Nothing, strLocation)
        Assert.True(String.IsNullOrEmpty(strLocation))
    End Sub

    ' A message to strTo from strFrom with subject strSubject; its recipient row's ToPersonID.
    Private Shared Function NewMessage(ByVal strFrom As String, ByVal strTo As String, ByVal strSubject As String, ByRef lMessageID As Integer) As Integer
        Dim o = TestDB.Service()
        lMessageID = o.DB_GetInsertID("Insert Into MsgMessage (MakingPersonNo,MakingDate,Substract,Content) Values ('" & strFrom & "',GetDate(),'" & strSubject & "','C" & strSubject & "')")
        Return o.DB_GetInsertID("Insert Into MsgToPerson (MessageID,ReadFlag,ToPersonNo) Values (" & lMessageID & ",0,'" & strTo & "')")
    End Function

    Private Shared Function ReadFlag(ByVal lToPersonID As Integer) As Integer
        Return CInt(TestDB.Service().DB_ExecSelectSQLTable("Select ReadFlag From MsgToPerson Where ToPersonID=" & lToPersonID, False).Rows(0)("ReadFlag"))
    End Function

    ' A received message shows, and is marked read, only for its recipient's own session.
    <Fact>
    Public Sub ReceivedMessageShowsToItsRecipientOnly()
        Dim strUser As String = NewEmployee("pw", ""), strOther As String = NewEmployee("pw", "")
        Dim strSubject As String = "M" & Now.Ticks.ToString, lMessageID As Integer
        Dim lToPersonID As Integer = NewMessage("admin", strUser, strSubject, lMessageID)
        Dim strPage As String = "../WMSHandle/ScanMsgRecvRec.aspx?ToPersonID=" & lToPersonID & "&MessageID=" & lMessageID & "&UID=" & strUser
        Assert.DoesNotContain(strSubject, New SiteSession().Send(strPage))
        Assert.Equal(0, ReadFlag(lToPersonID))
        Dim oOther As New SiteSession
        Assert.Contains("<Result>1</Result>", ScanLogin(oOther, strOther, "pw"))
        Assert.DoesNotContain(strSubject, oOther.Send(strPage))
        Assert.Equal(0, ReadFlag(lToPersonID))
        Assert.Contains("<Result>1</Result>", ScanLogin(m_oSite, strUser, "pw"))
        Assert.Contains(strSubject, m_oSite.Send(strPage))
        Assert.Equal(1, ReadFlag(lToPersonID))
    End Sub

    ' A reply is stored from the logged-in user to the message's sender; without a login nothing is stored.
    <Fact>
    Public Sub ReplyIsSentByTheLoggedInUser()
        Dim strUser As String = NewEmployee("pw", "")
        Dim strSubject As String = "M" & Now.Ticks.ToString, lMessageID As Integer
        NewMessage("admin", strUser, strSubject, lMessageID)
        Dim strPage As String = "ScanMessageReplyRec.aspx?MessageID=" & lMessageID & "&UID=" & strUser
        Dim strFields As String = "txtSubstract%24ctlMain=Re%3A" & strSubject & "&txtContent%24ctlMain=Ok&txtMsgNote%24ctlMain=&ImageButton1.x=1&ImageButton1.y=1"
        Dim oAnon As New SiteSession
        oAnon.PostBack(strPage, oAnon.Send(strPage), "", strFields)
        Dim strSQL As String = "Select MsgMessage.MakingPersonNo,MsgToPerson.ToPersonNo From MsgMessage Inner Join MsgToPerson On MsgToPerson.MessageID=MsgMessage.MessageID Where MsgMessage.Substract='Re:" & strSubject & "'"
        Assert.Equal(0, TestDB.Service().DB_ExecSelectSQLTable(strSQL, False).Rows.Count)
        Assert.Contains("<Result>1</Result>", ScanLogin(m_oSite, strUser, "pw"))
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "", strFields)
        Dim oRows As DataTable = TestDB.Service().DB_ExecSelectSQLTable(strSQL, False)
        Assert.Equal(1, oRows.Rows.Count)
        Assert.Equal(strUser, CStr(oRows.Rows(0)("MakingPersonNo")))
        Assert.Equal("admin", CStr(oRows.Rows(0)("ToPersonNo")))
    End Sub
End Class
