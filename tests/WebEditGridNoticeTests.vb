Imports Xunit

' WMSInPreMainRecNew's item grid: CtlEditGrid with GridIdx 2401, whose submit script posts its rows in CtlGridEdit1_ctlXml, and the notice
' record pages' items tabs.
Public Class WebEditGridNoticeTests
    Private ReadOnly m_oSite As New SiteSession

    ' Two item lines (cargo no as the lookup shows it, quantity) posted as the grid's script writes them are stored under the new notice the save opens,
    ' whose items tab lists both and no other notice's.
    <Fact>
    Public Sub NoticeStoresTwoGridLines()
        Dim o = TestDB.Service()
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode) Values ('EGN')")
        m_oSite.Login("admin")
        Dim strPage As String = "WMSInPreMainRecNew.aspx?OrderBillID=" & lOBL
        Dim strHtml As String = m_oSite.Send(strPage)
        Assert.Contains("title='货物编号'", strHtml)
        Assert.Contains("CtlGridEdit1_XML();", strHtml)
        Assert.Contains("function GridAddRow(", strHtml)                          ' the 添加行 button's function
        Dim strXml As String = "<root><row><c_0>-1</c_0><c_1>EGN1/Cargo one</c_1><c_4>5</c_4></row><row><c_0>-1</c_0><c_1>EGN2/Cargo two</c_1><c_4>7</c_4></row></root>"
        Dim strLocation As String = ""
        m_oSite.PostBack(strPage, strHtml, "BtnSave", "txtInPreMainCode%24ctlMain=EGN-N1&CtlGridEdit1_ctlXml=" & Uri.EscapeDataString(strXml), strLocation)
        Dim lKey As Integer = CInt(Text.RegularExpressions.Regex.Match(strLocation, "WMSInPreMainRec\.aspx\?MainKey=(\d+)").Groups(1).Value)
        Dim strRec As String = m_oSite.Send("WMSInPreMainRec.aspx?MainKey=" & lKey)
        Assert.Contains("EGN-N1", strRec)
        Assert.Matches("^<Recordset RowsCount=""2""><Row id=""\d+""><CL>\d+</CL><CL>EGN1</CL><CL>5\.0000</CL></Row><Row id=""\d+""><CL>\d+</CL><CL>EGN2</CL><CL>7\.0000</CL></Row></Recordset>", ItemsTab(strRec))
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select InPreItemCargoNo,InPreItemQty From WMSInPreItem Where InPreMainID=" & lKey & " Order By InPreItemID")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("EGN1", dt.Rows(0)("InPreItemCargoNo"))
        Assert.Equal(5D, CDec(dt.Rows(0)("InPreItemQty")))
        Assert.Equal("EGN2", dt.Rows(1)("InPreItemCargoNo"))
        Assert.Equal(7D, CDec(dt.Rows(1)("InPreItemQty")))
    End Sub

    ' WMSOutPreMainRecNew likewise: the outbound notice it saves opens on WMSOutPreMainRec, whose items tab lists its two lines.
    <Fact>
    Public Sub OutboundNoticeTabListsTwoGridLines()
        Dim lOBL As Integer = TestDB.Service().DB_GetInsertID("Insert Into SvcOrderBill (DRCode) Values ('EGO')")
        m_oSite.Login("admin")
        Dim strPage As String = "WMSOutPreMainRecNew.aspx?OrderBillID=" & lOBL
        Dim strXml As String = "<root><row><c_0>-1</c_0><c_1>EGO1/Cargo one</c_1><c_4>5</c_4></row><row><c_0>-1</c_0><c_1>EGO2/Cargo two</c_1><c_4>7</c_4></row></root>"
        Dim strLocation As String = ""
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "CtlGridEdit1_ctlXml=" & Uri.EscapeDataString(strXml), strLocation)
        Dim strRec As String = m_oSite.Send(Text.RegularExpressions.Regex.Match(strLocation, "WMSOutPreMainRec\.aspx\?MainKey=\d+").Value)
        Assert.Matches("^<Recordset RowsCount=""2""><Row id=""\d+""><CL>\d+</CL><CL>EGO1</CL><CL>5\.0000</CL></Row><Row id=""\d+""><CL>\d+</CL><CL>EGO2</CL><CL>7\.0000</CL></Row></Recordset>", ItemsTab(strRec))
    End Sub

    ' The rows of the list that the record page's items tab (its CtlTabExt iframe, db/98_tabs_notice.sql) opens.
    Private Function ItemsTab(ByVal strRecHtml As String) As String
        Dim strTab As String = m_oSite.Send(Text.RegularExpressions.Regex.Match(strRecHtml, "<iframe src=""([^""]+)""").Groups(1).Value)
        Return Text.RegularExpressions.Regex.Match(strTab, "<Recordset.*?</Recordset>").Value
    End Function

    ' WMSInPreItemRec stores a notice line whose goods number has no material row.
    <Fact>
    Public Sub NoticeLineWithUnknownGoodsIsStored()
        m_oSite.Login("admin")
        Dim lMain As Integer = TestDB.Service().DB_GetInsertID("Insert Into WMSInPreMain (InPreMainCode) Values ('NLU')")
        Dim strNote As String = "N" & Now.Ticks.ToString, strPage As String = "../WMS/WMSInPreItemRec.aspx?MyID=" & lMain
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "mtInPreItemCargoNo%24ctlMain=NOSUCH%2F&nmInPreItemQty%24ctlMain=4&txtInPreItemNote%24ctlMain=" & strNote)
        Assert.Equal(1, TestDB.Service().DB_ExecSelectSQLTable("Select InPreItemID From WMSInPreItem Where InPreItemNote='" & strNote & "'", False).Rows.Count)
    End Sub

    ' A price column whose grid definition gives a default with decimals still offers the blank item line, at that price.
    <Fact>
    Public Sub GridOffersItsLineWithAFractionalPriceDefault()
        Dim o = TestDB.Service()
        o.DB_ExecUpdateSQL("Update SysListDetail Set DefaultSet='2.5' Where FormListIndex=2401 And DBFieldIndex=92020108", False)
        Try
            m_oSite.Login("admin")
            Assert.Contains("value=""2.5"" name=""CtlGridEdit1$Ctl_0_7$ctlMain""", m_oSite.Send("WMSInPreMainRecNew.aspx"))
        Finally
            o.DB_ExecUpdateSQL("Update SysListDetail Set DefaultSet='' Where FormListIndex=2401 And DBFieldIndex=92020108", False)
        End Try
    End Sub

    ' WMSOutPreMainRecNew stores the picking person the form holds.
    <Fact>
    Public Sub OutboundNoticeStoresPickingPerson()
        Dim lOBL As Integer = TestDB.Service().DB_GetInsertID("Insert Into SvcOrderBill (DRCode) Values ('EGP')")
        m_oSite.Login("admin")
        Dim strPage As String = "WMSOutPreMainRecNew.aspx?OrderBillID=" & lOBL
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "mtPickingPerson%24ctlNo=admin&CtlGridEdit1_ctlXml=" & Uri.EscapeDataString("<root><row><c_0>-1</c_0><c_1>EGP1/Cargo</c_1><c_4>5</c_4></row></root>"))
        Assert.Equal("admin", CStr(TestDB.Service().DB_ExecSelectSQLTable("Select PickingPerson From WMSOutPreMain Where OrderBillID=" & lOBL).Rows(0)(0)))
    End Sub

    ' WMSInPreItemRecTextExt stores a new cargo line of its order with the unit price and the note typed in the grid,
    ' each in its own column.
    <Fact>
    Public Sub CargoLineKeepsUnitPriceAndNote()
        Dim o = TestDB.Service()
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode) Values ('EGT')")
        m_oSite.Login("admin")
        Dim strPage As String = "WMSInPreItemRecTextExt.aspx?OrderBillID=" & lOBL
        Dim strXml As String = "<root><row><c_0>-1</c_0><c_1>EGT1/Cargo</c_1><c_4>5</c_4><c_9>3.5</c_9><c_18>Fragile</c_18></row></root>"
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "CtlGridEdit1_ctlXml=" & Uri.EscapeDataString(strXml))
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select CargoItemPri,CargoItemNote From TrkCargoItem Where OrderBillID=" & lOBL, False)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(3.5D, CDec(dt.Rows(0)("CargoItemPri")))
        Assert.Equal("Fragile", dt.Rows(0)("CargoItemNote"))
    End Sub
End Class
