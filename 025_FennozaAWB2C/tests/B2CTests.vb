Imports Xunit

' 025 AWB2C: a shop order (B2CShop) and its item (B2CShopItem) saved and loaded back.
Public Class B2CTests
    <Fact>
    Public Sub SavesShopWithItemAndLoadsItBack()
        Dim o = TestDB.Service()
        Dim strSID As String = "S" & Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim oShop As New Fennoza.AWB2C.B2CShop
        Assert.True(oShop.SetService(o))
        oShop.SID = strSID
        oShop.ShopName = "Shop " & strSID
        oShop.CustomerNo = "C001"
        Assert.True(oShop.SaveToDB(), oShop.ErrorMessage)
        Dim oItem As New Fennoza.AWB2C.B2CShopItem
        Assert.True(oItem.SetService(o))
        oItem.ShopID = oShop.ShopID
        oItem.ShopItemCode = "I" & strSID
        oItem.ShopItemName = "Tea"
        oItem.Quantity = 3
        oItem.UnitPrice = 12.5D
        Assert.True(oItem.SaveToDB(), oItem.ErrorMessage)

        Dim oShop2 As New Fennoza.AWB2C.B2CShop
        oShop2.SetService(o)
        Assert.True(oShop2.LoadFromDB(strSID), oShop2.ErrorMessage)
        Assert.Equal("Shop " & strSID, oShop2.ShopName)
        Dim oItem2 As New Fennoza.AWB2C.B2CShopItem
        oItem2.SetService(o)
        Assert.True(oItem2.LoadFromDB("I" & strSID), oItem2.ErrorMessage)
        Assert.Equal(oShop2.ShopID, oItem2.ShopID)
        Assert.Equal(3D, oItem2.Quantity)
        Assert.Equal(12.5D, oItem2.UnitPrice)
    End Sub
End Class
