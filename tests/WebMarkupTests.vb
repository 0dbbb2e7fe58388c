Imports Xunit

' What the pages' classes set for their markup, the links between pages and the site's static pieces (issues 20, 22), through the running site.
Public Class WebMarkupTests
    Private ReadOnly m_oSite As New SiteSession

    <Fact>
    Public Sub RefusedSaveShowsItsMessage()
        m_oSite.Login("admin")
        Dim strHtml As String = m_oSite.Send("MTEmployee.aspx")
        Assert.Contains("</form>" & vbLf & "部门不能为空", m_oSite.PostBack("MTEmployee.aspx", strHtml, "BtnSave", "txtEmployeeNo%24ctlMain=E" & Now.Ticks.ToString))   ' caption 50261100, department empty
        strHtml = m_oSite.Send("WMSAnalysisHisInItem.aspx")
        Assert.Contains("请输入开始日期和结束日期！", m_oSite.PostBack("WMSAnalysisHisInItem.aspx", strHtml, "", "dtDateFrom%24ctlMain=&dtDateTo%24ctlMain=2026-12-18"))
    End Sub

    <Fact>
    Public Sub PageShowsItsBuiltHtml()
        ' a warehouse without a picture: strImg, the built background of its locations; strHTML, a box per location linking its pallet
        Dim strWH As String = "W" & Now.Ticks.ToString
        TestDB.Service().DB_ExecUpdateSQL("Insert Into MTLocation (LocationNo,FatherNo,StandarCode,PalletID,ValidFlag,LCStatus,LCTop,LCLeft,LCLen,LCWid) Values ('L" & strWH & "','" & strWH & "','SC-L1',77,1,0,10,20,30,40)", False)
        Dim strHtml As String = m_oSite.Send("VisualLocation.aspx?FatherNo=" & strWH)
        Assert.Contains("<img src='../SysBase/Images/WareHouse/bg.jpg'  border='0' usemap='#Map' />", strHtml)
        Assert.Contains("<a href='VisualPallet.aspx?FatherNo=" & strWH & "&PalletID=77' onclick='omover(1)'>SC-L1</a>", strHtml)
        ' CurrWareHouseAll: strHTML, an area per warehouse of the object, inside the map its img names (usemap='#Map')
        TestDB.Service().DB_ExecUpdateSQL("Insert Into MTWareHouse (FatherNo,WareHouseNo,ClassNo) Values ('O" & strWH & "','" & strWH & "','1,2,3,4,5,6')", False)
        Assert.Contains("<map name=""Map""> <area shape='poly' coords='1,2,3,4,5,6' href='VisualLocation.aspx?FatherNo=" & strWH & "'/></map>", m_oSite.Send("CurrWareHouseAll.aspx?FatherNo=O" & strWH))
    End Sub

    <Fact>
    Public Sub JumpTargetsLandOnTheirPages()
        m_oSite.Login("admin")
        For Each strPage As String In {"../WMSNew/WMSOBLRecIn.aspx", "../WMSNew/WMSOBLRecOut.aspx", "FMScustomHBL.aspx"}
            Assert.Contains("__VIEWSTATE", m_oSite.Send(strPage))
        Next
        Assert.Contains("SysLogin.aspx", m_oSite.Send("SysLogOut.htm"))   ' where logout (SysAction.aspx?OPType=1) lands
    End Sub

    ' A location that holds no pallet is drawn with its code and no link (its empty PalletID makes no broken query).
    <Fact>
    Public Sub LocationWithoutPalletIsDrawn()
        Dim strWH As String = "W" & Now.Ticks.ToString
        TestDB.Service().DB_ExecUpdateSQL("Insert Into MTLocation (LocationNo,FatherNo,StandarCode,ValidFlag,LCStatus,LCTop,LCLeft,LCLen,LCWid) Values ('L" & strWH & "','" & strWH & "','SC-E1',1,0,10,20,30,40)", False)
        Assert.Contains(">SC-E1</div>", m_oSite.Send("VisualLocation.aspx?FatherNo=" & strWH))
    End Sub
End Class
