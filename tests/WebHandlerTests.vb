Imports Xunit

' 024's handlers on the running site (WEB_URL): a picture uploaded through TempPicUpload is listed by TempPicList
' (SysPrtPic inserts on the ToDB status its SaveToDB reads as new); TempletSave answers once, though Response.End aborts.
Public Class WebHandlerTests
    Private ReadOnly m_oSite As New SiteSession

    <Fact>
    Public Sub UploadedPictureIsListed()
        Dim strName As String = "P" & Now.Ticks & ".BMP"
        Dim strDep As String = "PD" & Now.Ticks
        m_oSite.Send("TempPicUpload.ashx?ParaFileName=" & Uri.EscapeDataString(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(strName))) & "&CurrUserNo=U1&CurrDepNo=" & strDep, "BM")
        Dim oList As New Xml.XmlDocument
        oList.LoadXml(m_oSite.Send("TempPicList.ashx?CurrDepNo=" & strDep))
        Assert.NotNull(oList.SelectSingleNode("SysPrtFile/*[@FileName='" & strName & "' and @MKPSN='U1']"))
        oList.LoadXml(m_oSite.Send("TempPicList.ashx?CurrDepNo=X" & strDep))     ' another department's list: not there
        Assert.Null(oList.SelectSingleNode("SysPrtFile/*[@FileName='" & strName & "']"))
    End Sub

    <Fact>
    Public Sub TempletSaveAnswersOnce()
        Dim oRet As New Xml.XmlDocument     ' a second answer would be a second root element
        oRet.LoadXml(m_oSite.Send("TempletSave.ashx?SysPrtFileID=-1&TempletIdx=3&OrderIdx=0&FileName=W.xml&InnerName=W-1&CurrUserNo=U1&CurrPwd=&CurrDepNo=D1",
            "<XMLPrint><Templet><TempletInfo InnerName=""W-1"" Version=""1"" Orient=""1"" PaperLen=""2970"" PaperWid=""2100"" MarginRect=""100,100,100,100"" StdFont=""Arial,100,0,400,0,0,0,0""/></Templet></XMLPrint>"))
        Assert.Equal("1", oRet.DocumentElement.GetAttribute("SysRet"))
    End Sub
End Class
