' Seeds a customer, a warehouse, an inbound order and a pallet holding two cargo lines, all keyed
' by one tick-based tag. It then reads them back through two pages: the pallet view, fetched
' without a login, and the keyword search, posted after logging in. The search's postbacks reuse
' the HTML of one earlier fetch.
Imports Xunit

' The DataLists' item templates: a pallet's lines, a cargo's stock per warehouse, through the running site.
Public Class WebDataListTests
    <Fact>
    Public Sub PalletListsItsLinesAndSearchFindsTheCargo()
        Dim o = TestDB.Service()
        ' The tick tag keeps every code unique between runs, so the text checks only match this
        ' run's rows.
        Dim strTag As String = "D" & Now.Ticks.ToString
        o.DB_ExecUpdateSQL("Insert Into MTObject (ObjectNo,ObjectNameC) Values ('C" & strTag & "','C" & strTag & "')", False)
        o.DB_ExecUpdateSQL("Insert Into MTWareHouse (WareHouseNo,WareHouseNameC) Values ('WH" & strTag & "','House')", False)
        Dim lInMain = o.DB_GetInsertID("Insert Into WMSInMain (InMainCode,WareHouseNo,InCustomerNo,InMainDate) Values ('IN" & strTag & "','WH" & strTag & "','C" & strTag & "','2026-12-01')")
        Dim lPallet = o.DB_GetInsertID("Insert Into WMSPallet (LocationNo,InMainID,PalletPkgQty,PalletPcsQty,OutPcsQty,OutPkgQty) Values ('L" & strTag & "'," & lInMain & ",2,30,0,0)")
        ' The location sits under the warehouse and points back at the pallet, linking the stock
        ' to the warehouse.
        o.DB_ExecUpdateSQL("Insert Into MTLocation (LocationNo,FatherNo,PalletID) Values ('L" & strTag & "','WH" & strTag & "'," & lPallet & ")", False)
        ' Cargo A has quantity 10 and cargo B has 20; each gets a material, an inbound item and a
        ' pallet detail.
        For Each a In {({"A", "10"}), ({"B", "20"})}
            o.DB_ExecUpdateSQL("Insert Into MTMaterial (MaterialNo,MaterialNameC) Values ('G" & a(0) & strTag & "','Mat" & a(0) & "')", False)
            Dim lInItem = o.DB_GetInsertID("Insert Into WMSInItem (InMainID,InItemCargoNo,InItemCargoName,InItemQty,InItemOutQty) Values (" & lInMain & ",'G" & a(0) & strTag & "','Cargo" & a(0) & "'," & a(1) & ",0)")
            o.DB_ExecUpdateSQL("Insert Into WMSPalletDtl (PalletID,InItemID,PalletInCount,PackageQty,OutPcsQty,OutPkgQty) Values (" & lPallet & "," & lInItem & "," & a(1) & ",1,0,0)", False)
        Next
        Dim oSite As New SiteSession
        Dim strHtml As String = oSite.Send("VisualPallet.aspx?PalletID=" & lPallet)
        Assert.Contains("<td>C" & strTag & " MatA ", strHtml)
        Assert.Contains("<td>C" & strTag & " MatB ", strHtml)
        ' the search a user posts: the cargo number, the image button
        oSite.Login("admin")
        strHtml = oSite.Send("SearchLCByKeyWord.aspx?Type=1")
        ' The .x/.y fields make the image button the postback's trigger; GA plus the tag is cargo
        ' A's number.
        Assert.Contains("<td>WH" & strTag & " House CargoA 10", oSite.PostBack("SearchLCByKeyWord.aspx?Type=1", strHtml, "", "txtKeyWords=GA" & strTag & "&ImgBtnSearch.x=1&ImgBtnSearch.y=1"))
        ' GX plus the tag matches no cargo, so the answer has no table cell.
        Assert.DoesNotContain("<td>", oSite.PostBack("SearchLCByKeyWord.aspx?Type=1", strHtml, "", "txtKeyWords=GX" & strTag & "&ImgBtnSearch.x=1&ImgBtnSearch.y=1"))
    End Sub
End Class
