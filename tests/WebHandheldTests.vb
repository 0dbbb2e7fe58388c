Imports Xunit

' The handheld's pages on the running site (WEB_URL): its login (HandleOperate's HandleScanLogin), the list page it opens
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
End Class
