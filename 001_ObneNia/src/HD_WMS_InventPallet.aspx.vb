' Reads the user ID and an inventory pallet ID from the request and loads that inventory pallet.
' It then passes the pallet ID and the pallet's parent inventory ID to the tab control under form
' page 11210. The key comes from the InventoryPalletID request value, not the base page key, and a
' successful load fills no form fields. A failed load stores and writes the loader's error text.
Imports ObneNia.CalvoBex
Imports Fennoza.AWWMSMain

Partial Public Class HD_WMS_InventPallet
    Inherits SelriLio.SysPageBase

    Public strUID As String = ""
    Public lLoginType As Integer = 0
    Protected lInventoryPalletID As Integer = -1
    Protected oInventoryPallet As New WMSInventoryPallet
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        ' ============= 本段代码必须放在所有代码的最前面，确保第一个被初始 ===============
        '警告:这里的代码是必需的
        '要检查或者设置的变量
        m_bCheckLogin = False
        ' ============================== 初始化变量到此结束 =============================
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Unlike the empty default in strUID's declaration, the user ID is read from the request
        ' here before GetLoginType uses it.
        strUID = G_objService.SB_MyTrim(Request.Item("UID"))
        lLoginType = GetLoginType(G_objService, strUID)

        lInventoryPalletID = CInt(G_objService.SB_MyVal(Request.Item("InventoryPalletID")))
        Dim lMixType As Integer = CInt(G_objService.SB_MyVal(Request.Item("MixType")))
        oInventoryPallet.SetService(G_objService)
        If oInventoryPallet.LoadFromDB(lInventoryPalletID) = True Then

        Else
            m_strErrorMsg = "Load Data Error!" & oInventoryPallet.ErrorMessage
            Response.Write(oInventoryPallet.ErrorMessage)
        End If

        CtlTabExt1.FormPageIndex = 11210
        CtlTabExt1.TabPara(0) = lInventoryPalletID
        CtlTabExt1.TabPara(1) = oInventoryPallet.InventoryID
    End Sub

End Class
