' Tests that drive record pages of the running site through a SiteSession and check the result
' either in the rows they store or in the HTML they render. Each test either seeds its rows
' straight through TestDB.Service() or posts a page's form, then logs in as admin before
' requesting pages, since the session cookie comes from that login. Keys built from Now.Ticks or
' Random keep each run's rows apart from earlier runs. Reads go back to the database by the key
' the test made or the key parsed from the save's redirect.
Imports Xunit

' Record pages through ASP.NET's page cycle on the running site (WEB_URL, as WebSiteTests): MTLinerRec's Me.Load shows
' a liner stored through its entity class; CRMBaseRec's BtnSave.ServerClick saves a new customer into CRMBase;
' SysPrvEditQrySQL's BtnSave stores the filter text as edited; MTVehicle saves the names typed; MTMaterialRec shows and
' saves a goods record that has no package.
Public Class WebPagesTests
    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test starts with its own empty
    ''' cookie container and must log in itself.
    ''' </summary>
    Private ReadOnly m_oSite As New SiteSession

    ''' <summary>
    ''' Login posts user admin with password admin; checking the redirect to SysMain.aspx makes a
    ''' failed login fail here rather than in a later page assertion.
    ''' </summary>
    Private Sub LoginAdmin()
        Dim strLocation As String = ""
        m_oSite.Login("admin", strLocation)
        Assert.Contains("SysMain.aspx", strLocation)
    End Sub

    <Fact>
    Public Sub MTLinerRecLoadShowsStoredLiner()
        Dim strNo As String = "WL" & Now.Ticks.ToString
        Dim oLiner As New AWSvcMain.MTLiner
        oLiner.SetService(TestDB.Service())
        oLiner.LinerNo = strNo
        oLiner.LinerNameE = "Liner " & strNo
        oLiner.StandarCode = "SC" & strNo
        oLiner.LinerType = 1
        oLiner.ValidFlag = 1
        ' The liner is stored through its entity class before any page request, so the page only
        ' has to load it; on failure the entity's ErrorMessage is shown.
        Assert.True(oLiner.SaveToDB(), oLiner.ErrorMessage)
        LoginAdmin()
        Dim strHtml As String = m_oSite.Send("MTLinerRec.aspx?MainKey=" & strNo)
        ' These checks expect the value attribute directly before the name attribute, as the page
        ' renders its inputs.
        Assert.Contains("value=""" & strNo & """ name=""txtLinerNo$ctlMain""", strHtml)
        Assert.Contains("value=""Liner " & strNo & """ name=""txtLinerNameE$ctlMain""", strHtml)
        Assert.Contains("value=""SC" & strNo & """ name=""txtStandarCode$ctlMain""", strHtml)
        ' LinerType 1 must come out as the second option (value 1) selected, after an unselected
        ' option of value 0.
        Assert.Matches("<select name=""ctLinerType\$ctlMain""[^>]*>\s*<option value=""0"">[^<]*</option>\s*<option selected=""selected"" value=""1"">", strHtml)
    End Sub

    <Fact>
    Public Sub CRMBaseRecSaveStoresNewCustomer()
        LoginAdmin()
        Dim strName As String = "WC" & Now.Ticks.ToString
        Dim strLocation As String = ""
        ' %24 is the URL-encoded "$", so the field posts as txtCRMBaseNameC$ctlMain; strLocation
        ' receives the redirect that follows a save.
        m_oSite.PostBack("CRMBaseRec.aspx", m_oSite.Send("CRMBaseRec.aspx"), "BtnSave", "txtCRMBaseNameC%24ctlMain=" & strName & "&txtTaxCode%24ctlMain=TX" & strName, strLocation)
        ' Appending "" turns a missing Location into an empty string, so a refused save fails the
        ' NotEqual check instead of throwing; \w+ allows a non-numeric customer number.
        Dim strKey As String = Text.RegularExpressions.Regex.Match(strLocation & "", "MainKey=(\w+)").Groups(1).Value
        Assert.NotEqual("", strKey)
        Dim dt As DataTable = TestDB.Service().DB_ExecSelectSQLTable("Select CRMBaseNameC,TaxCode,ValidFlag,LastPersonNo From CRMBase Where CRMBaseNo='" & strKey & "'")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(strName, dt.Rows(0)("CRMBaseNameC"))
        Assert.Equal("TX" & strName, dt.Rows(0)("TaxCode"))
        Assert.Equal(1, CInt(dt.Rows(0)("ValidFlag")))
        Assert.Equal("admin", dt.Rows(0)("LastPersonNo").ToString.ToLower)     ' the logged-in user, set by the button's handler
    End Sub

    ' FMSCuHBLStatusType's save stores its ChFlag box in the house bill's ChFlag, leaving PlanFlag as it was.
    <Fact>
    Public Sub CuHBLStatusTypeSavesChFlag()
        Dim o = TestDB.Service()
        ' Both flags start at 0, so the assertion can tell a written ChFlag from a PlanFlag that
        ' was also changed.
        Dim lHBL As Integer = o.DB_GetInsertID("Insert Into SvcHBill (BLCode,ChFlag,PlanFlag,DeleteFlag) Values ('WST',0,0,0)")
        LoginAdmin()
        Dim strPage As String = "FMSCuHBLStatusType.aspx?MainKey=" & lHBL
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "ctChFlag%24ctlMain=1")
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select ChFlag,PlanFlag From SvcHBill Where HBillID=" & lHBL)
        Assert.Equal({1, 0}, {CInt(dt.Rows(0)("ChFlag")), CInt(dt.Rows(0)("PlanFlag"))})
    End Sub

    <Fact>
    Public Sub SysPrvEditQrySQLSavesEditedFilter()
        ' Random().Next(99999) gives 0 to 99998, so FormListIndex falls in 900000 to 999998.
        Dim lForm As Integer = 900000 + New Random().Next(99999)
        Dim lID As Integer = TestDB.Service().DB_GetInsertID("Insert Into SysPreviligeQrySQL (FormListIndex,PreviligeID,SQLString,SQLDesc) Values (" & lForm & ",1,'Old','Old')")
        LoginAdmin()
        ' PrvID and FormIdx match the PreviligeID 1 and FormListIndex of the inserted row.
        Dim strPage As String = "SysPrvEditQrySQL.aspx?PrvID=1&FormIdx=" & lForm & "&MainKey=" & lID
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "txtSQLString%24ctlMain=New&txtSQLDesc%24ctlMain=New")
        Assert.Equal("New", TestDB.Service().DB_ExecSelectSQLTable("Select SQLString From SysPreviligeQrySQL Where PrvPrvQrySQLID=" & lID).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub MTVehicleSaveStoresTypedNames()
        LoginAdmin()
        ' Ticks Mod 100000000 keeps only the last eight digits, so the number is "WV" plus at most
        ' eight digits.
        Dim strNo As String = "WV" & (Now.Ticks Mod 100000000).ToString
        m_oSite.PostBack("MTVehicle.aspx", m_oSite.Send("MTVehicle.aspx"), "BtnSave", "txtVehicleNo%24ctlMain=" & strNo & "&txtVehicleNameC%24ctlMain=C" & strNo & "&txtVehicleNameE%24ctlMain=E" & strNo & "&txtRemberCode%24ctlMain=R" & strNo)
        Dim dt As DataTable = TestDB.Service().DB_ExecSelectSQLTable("Select VehicleNameC,VehicleNameE From MTVehicle Where VehicleNo='" & strNo & "'")
        Assert.Equal("C" & strNo, dt.Rows(0)("VehicleNameC"))
        Assert.Equal("E" & strNo, dt.Rows(0)("VehicleNameE"))
    End Sub

    <Fact>
    Public Sub MTMaterialRecShowsAndSavesGoodsWithoutPackage()
        Dim strNo As String = "WM" & (Now.Ticks Mod 100000000).ToString
        ' The row is inserted with WMSPackageID -1 and without the page, so the page must load a
        ' goods record it did not create.
        TestDB.Service().DB_ExecUpdateSQL("Insert Into MTMaterial (MaterialNo,MaterialNameC,WMSPackageID,ValidFlag) Values ('" & strNo & "','first',-1,1)", False)
        LoginAdmin()
        Dim strPage As String = "MTMaterialRec.aspx?MainKey=" & strNo
        Dim strHtml As String = m_oSite.Send(strPage)
        Assert.Contains("value=""first"" name=""txtMaterialNameC$ctlMain""", strHtml)
        ' Posting the HTML already fetched sends the view state of the loaded record.
        m_oSite.PostBack(strPage, strHtml, "BtnSave", "txtMaterialNo%24ctlMain=" & strNo & "&txtMaterialNameC%24ctlMain=second")
        Assert.Equal("second", TestDB.Service().DB_ExecSelectSQLTable("Select MaterialNameC From MTMaterial Where MaterialNo='" & strNo & "'").Rows(0)(0))
    End Sub

    ' BMSFinvoucherRec's save stores the over code typed into its own field, not the voucher code.
    <Fact>
    Public Sub FinVoucherSaveKeepsOverCode()
        Dim strCode As String = "V" & Now.Ticks.ToString
        LoginAdmin()
        Dim strLocation As String = ""
        m_oSite.PostBack("BMSFinvoucherRec.aspx", m_oSite.Send("BMSFinvoucherRec.aspx"), "BtnSave", "txtVoucherCode%24ctlMain=" & strCode & "&txtVOverCode%24ctlMain=O" & strCode & "&txtVInitFeeAmount%24ctlMain=10&nmVBankFeeAmount%24ctlMain=0&nmVPayFeeAmount%24ctlMain=0&nmUSDExchangRate%24ctlMain=1", strLocation)
        Assert.Contains("MainKey=", strLocation)
        Assert.Equal("O" & strCode, TestDB.Service().DB_ExecSelectSQLTable("Select VOverCode From FinVoucher Where VoucherCode='" & strCode & "'", False).Rows(0)(0))
    End Sub

    ' FMSATDlDateRec's shipping stops at a house bill not yet released and leaves the master unshipped, so shipping
    ' again once it is released ships it too.
    <Fact>
    Public Sub ShippingAgainAfterReleaseShipsTheRest()
        Dim o = TestDB.Service()
        ' One order bill with two house bills: SH1 released (CustomRelFlag 1), SH2 not (0), both
        ' with IOType 0.
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (AirSeaType,ImExType,IOType,DeleteFlag) Values (0,0,0,0)")
        o.DB_ExecUpdateSQL("Insert Into SvcHBill (BLCode,OrderBillID,CustomRelFlag,IOType,DeleteFlag,ChFlag) Values ('SH1'," & lOBL & ",1,0,0,1)", False)
        Dim lHBL As Integer = o.DB_GetInsertID("Insert Into SvcHBill (BLCode,OrderBillID,CustomRelFlag,IOType,DeleteFlag,ChFlag) Values ('SH2'," & lOBL & ",0,0,0,1)")
        LoginAdmin()
        Dim strPage As String = "FMSATDlDateRec.aspx?type=1&MainKey=" & lOBL
        ' The first shipping pass meets the unreleased SH2.
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "dtATDDate%24ctlMain=2026-12-01")
        ' SH2 is released directly in the database, and a fresh Send gives the second save a
        ' current view state.
        o.DB_ExecUpdateSQL("Update SvcHBill Set CustomRelFlag=1 Where HBillID=" & lHBL, False)
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "dtATDDate%24ctlMain=2026-12-01")
        ' SH2 reaching IOType 1 shows that the second pass shipped what the first left.
        Assert.Equal(1, CInt(o.DB_ExecSelectSQLTable("Select IOType From SvcHBill Where HBillID=" & lHBL).Rows(0)(0)))
    End Sub

    ' WMSInMainRec opened from a booking and its house bill saves the new receipt under both: the booking's id as
    ' OrderBillID, the house bill's as HBillID.
    <Fact>
    Public Sub InMainRecStoresBookingAndHouseBill()
        Dim o = TestDB.Service()
        Dim strCode As String = "IB" & Now.Ticks.ToString
        Dim lOBL As Integer = o.DB_GetInsertID("Insert Into SvcOrderBill (DRCode) Values ('" & strCode & "')")
        ' The house bill is tied to the booking through OrderBillID, and the same code later finds
        ' the receipt by InMainCode.
        Dim lHBL As Integer = o.DB_GetInsertID("Insert Into SvcHBill (BLCode,OrderBillID) Values ('" & strCode & "'," & lOBL & ")")
        LoginAdmin()
        Dim strPage As String = "WMSInMainRec.aspx?OBLID=" & lOBL & "&HBLID=" & lHBL
        m_oSite.PostBack(strPage, m_oSite.Send(strPage), "BtnSave", "txtInMainCode%24ctlMain=" & strCode)
        ' The two ids are joined with a space, for example "501 77" for booking 501 and house bill
        ' 77.
        Assert.Equal(lOBL & " " & lHBL, String.Join(" ", o.DB_ExecSelectSQLTable("Select OrderBillID,HBillID From WMSInMain Where InMainCode='" & strCode & "'", False).Rows(0).ItemArray))
    End Sub
End Class
