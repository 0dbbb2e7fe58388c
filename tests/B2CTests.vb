' Covers the shop-order classes and the pick-list functions. The shop classes are tested through
' SaveToDB, LoadFromDB and Delete round trips, each object given the service through SetService
' first. The pick-list functions assign stock courier numbers, cancel outbound orders and take
' orders off a plan, and their results are checked by reading the tables directly. Random codes or
' fresh inserts keep earlier runs from disturbing the counts.
Imports Xunit

' 025 AWB2C: a shop order (B2CShop) and its item (B2CShopItem) saved and loaded back; stock courier numbers given to a pick list's orders.
Public Class B2CTests
    <Fact>
    Public Sub SavesShopWithItemAndLoadsItBack()
        Dim o = TestDB.Service()
        Dim strSID As String = "S" & Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim oShop As New Fennoza.AWB2C.B2CShop
        Assert.True(oShop.SetService(o))
        ' The SID is the key LoadFromDB uses later to find the shop.
        oShop.SID = strSID
        oShop.ShopName = "Shop " & strSID
        oShop.CustomerNo = "C001"
        Assert.True(oShop.SaveToDB(), oShop.ErrorMessage)
        Dim oItem As New Fennoza.AWB2C.B2CShopItem
        Assert.True(oItem.SetService(o))
        ' ShopID is read after SaveToDB, so the save must have set the new shop's id on the
        ' object.
        oItem.ShopID = oShop.ShopID
        oItem.ShopItemCode = "I" & strSID
        oItem.ShopItemName = "Tea"
        oItem.Quantity = 3
        oItem.UnitPrice = 12.5D
        Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)

        Dim oShop2 As New Fennoza.AWB2C.B2CShop
        oShop2.SetService(o)
        ' A second instance loads by SID, so the values checked come from the database and not
        ' from object state.
        Assert.True(oShop2.LoadFromDB(strSID), oShop2.ErrorMessage)
        Assert.Equal("Shop " & strSID, oShop2.ShopName)
        Dim oItem2 As New Fennoza.AWB2C.B2CShopItem
        oItem2.SetService(o)
        Assert.True(oItem2.LoadFromDB("I" & strSID), oItem2.ErrorMessage)
        Assert.Equal(oShop2.ShopID, oItem2.ShopID)
        ' The quantity is compared as a Decimal, 3D.
        Assert.Equal(3D, oItem2.Quantity)
        Assert.Equal(12.5D, oItem2.UnitPrice)
    End Sub
    <Fact>
    Public Sub StockCourierNumbersGoToThePickListsOrders()
        Dim o = TestDB.Service()
        Dim strCorp As String = "K" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' The pick-list id is random within 800000 to 899998 and is only used as the OutPreMainID
        ' value; no plan row is created for it.
        Dim lPre As Integer = 800000 + New Random().Next(99999)
        ' There are three unused stock codes (UseFlag 0) under a fresh corp number; the two orders
        ' should take SC1 and SC2 in order, leaving one code free.
        For Each strCode In {"SC1", "SC2", "SC3"}
            o.DB_ExecUpdateSQL("Insert Into B2CExprStkCode (ExpressCorpNo,StkBarCode,UseFlag) Values ('" & strCorp & "','" & strCorp & strCode & "',0)")
        Next
        ' Both orders start with an empty B2CBarCode and share the same pick list and courier
        ' corp.
        Dim lID1 = o.DB_GetInsertID("Insert Into B2CExpress (B2CBarCode,OutPreMainID,ExpressCorpNo) Values (''," & lPre & ",'" & strCorp & "')")
        Dim lID2 = o.DB_GetInsertID("Insert Into B2CExpress (B2CBarCode,OutPreMainID,ExpressCorpNo) Values (''," & lPre & ",'" & strCorp & "')")
        Dim oFun As New Fennoza.AWB2C.B2CFunMain
        oFun.SetService(o)
        Assert.True(oFun.MakeB2CStkBarCode(lPre), oFun.ErrorMessage)
        Dim dt As DataTable = o.DB_ExecSelectSQLTable("Select ExpressID,B2CBarCode From B2CExpress Where OutPreMainID=" & lPre & " Order By ExpressID")
        Assert.Equal(strCorp & "SC1", dt.Rows(0)("B2CBarCode"))
        Assert.Equal(strCorp & "SC2", dt.Rows(1)("B2CBarCode"))
        ' The code row records which order took it: SC2 must point to the second order.
        Assert.Equal(lID2, CInt(o.DB_ExecSelectSQLTable("Select ExpressID From B2CExprStkCode Where StkBarCode='" & strCorp & "SC2'").Rows(0)(0)))
        Assert.Equal(1, o.DB_ExecSelectSQLTable("Select * From B2CExprStkCode Where UseFlag=0 And ExpressCorpNo='" & strCorp & "'").Rows.Count)
    End Sub
    <Fact>
    Public Sub CancellingOrderOutWithoutPlanDeletesItsOutboundOrder()
        Dim o = TestDB.Service()
        ' This outbound order row is the one the cancel is expected to delete.
        Dim lOut = o.DB_GetInsertID("Insert Into WMSOutMain (WareHouseNo,OutCustomerNo,OutMainDate) Values ('WH-B2C','C001','2026-01-10')")
        ' An OutPreMainID of -1 puts this order in no pick plan.
        Dim lID = o.DB_GetInsertID("Insert Into B2CExpress (B2CBarCode,OutPreMainID,OutMainID) Values ('',-1," & lOut & ")")
        Dim oExp As New Fennoza.AWB2C.B2CExpress
        oExp.SetService(o)
        Assert.True(oExp.MakeWMSOutCancel(lID), oExp.ErrorMessage)
        ' After the cancel, the order's OutMainID is back to -1.
        Assert.Equal(-1, CInt(o.DB_ExecSelectSQLTable("Select OutMainID From B2CExpress Where ExpressID=" & lID).Rows(0)(0)))
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select OutMainID From WMSOutMain Where OutMainID=" & lOut).Rows.Count)
    End Sub
    <Fact>
    Public Sub RemovingOrdersFromPlanSubtractsOnlyItsOwnOrders()
        Dim o = TestDB.Service()
        Dim strCargo As String = "RC" & Guid.NewGuid.ToString("N").Substring(0, 10)
        ' There are two plans; order A belongs to lPlan and order B to lOther.
        Dim lPlan = o.DB_GetInsertID("Insert Into WMSOutPreMain (OutMainID) Values (-1)")
        Dim lOther = o.DB_GetInsertID("Insert Into WMSOutPreMain (OutMainID) Values (-1)")
        Dim lA = o.DB_GetInsertID("Insert Into B2CExpress (B2CBarCode,OutPreMainID,OutMainID) Values (''," & lPlan & ",-1)")
        Dim lB = o.DB_GetInsertID("Insert Into B2CExpress (B2CBarCode,OutPreMainID,OutMainID) Values (''," & lOther & ",-1)")
        ' The per-order items carry OutPreMainID -1 and their ExpressID, while the combined line
        ' carries the plan id, ExpressID -1 and quantity 10.
        o.DB_ExecUpdateSQL("Insert Into WMSOutPreItem (OutPreMainID,ExpressID,OutPreItemCargoNo,OutPreItemQty,ReadyItemQty) Values (-1," & lA & ",'" & strCargo & "',2,0)")
        o.DB_ExecUpdateSQL("Insert Into WMSOutPreItem (OutPreMainID,ExpressID,OutPreItemCargoNo,OutPreItemQty,ReadyItemQty) Values (-1," & lB & ",'" & strCargo & "',3,0)")
        Dim lComb = o.DB_GetInsertID("Insert Into WMSOutPreItem (OutPreMainID,ExpressID,OutPreItemCargoNo,OutPreItemQty,ReadyItemQty) Values (" & lPlan & ",-1,'" & strCargo & "',10,0)")
        Dim oExp As New Fennoza.AWB2C.B2CExpress
        oExp.SetService(o)
        ' The call takes the plan id, False, and the order ids as a comma list. Only A's 2 is
        ' subtracted, giving 10 - 2 = 8, and B keeps lOther because it is not in this plan.
        Assert.True(oExp.MaketAddExpress(lPlan, False, lA & "," & lB), oExp.ErrorMessage)
        Assert.Equal(8D, CDec(o.DB_ExecSelectSQLTable("Select OutPreItemQty From WMSOutPreItem Where OutPreItemID=" & lComb).Rows(0)(0)))
        Assert.Equal(lOther, CInt(o.DB_ExecSelectSQLTable("Select OutPreMainID From B2CExpress Where ExpressID=" & lB).Rows(0)(0)))
    End Sub
    <Fact>
    Public Sub DeletedShopItemLeavesNoRow()
        Dim o = TestDB.Service()
        Dim oItem As New Fennoza.AWB2C.B2CShopItem
        oItem.SetService(o)
        oItem.ShopItemCode = "D" & Guid.NewGuid.ToString("N").Substring(0, 10)
        oItem.ShopItemName = "Tea"
        Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)
        ' The id is taken before Delete so the row can be looked up afterwards.
        Dim lID As Integer = oItem.ShopItemID
        Assert.True(oItem.Delete(), oItem.ErrorMessage)
        Assert.Equal(0, o.DB_ExecSelectSQLTable("Select ShopItemID From B2CShopItem Where ShopItemID=" & lID).Rows.Count)
    End Sub
    <Fact>
    Public Sub ShopMaterialLookupOfUnknownNumIidFails()
        Dim o = TestDB.Service()
        Dim oMat As New Fennoza.AWB2C.B2CShopMaterial
        oMat.SetService(o)
        ' A fresh random code that no row holds, so LoadFromDB must return False.
        Assert.False(oMat.LoadFromDB("N" & Guid.NewGuid.ToString("N").Substring(0, 10)))
    End Sub
End Class
