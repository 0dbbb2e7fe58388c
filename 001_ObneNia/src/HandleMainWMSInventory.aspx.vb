' Loads one WMS inventory record, chosen by the InventoryID query value, and shows its bar code,
' warehouse, customer and note in the page's fields. Page_Load hands the shared service to the
' WMSInventory object before loading. It fills the fields through ShowFrObj only when the load
' succeeds, and otherwise writes the load error into the response.
Imports CalvoBex.SysServer
Imports CalvoBex
Imports CalvoBex.SysConst
Imports SysPrtTemplet.SysHandle
Imports Fennoza.AWWMSMain
Imports SelriLio
Imports SelriLio.CustomControls
Imports ADODB

Public Class HandleMainWMSInventory
    Inherits SelriLio.SysPageBase

    Public strUID As String = ""
    Public lLoginType As Int32 = 0
    ''' <summary>
    ''' Stays -1 until Page_Load reads the query value; SB_MyVal turns the query text into the
    ''' number.
    ''' </summary>
    Protected lInventoryID As Int32 = -1
    Protected oInventory As New WMSInventory

#Region "页面事件定义"
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strUID = G_objService.SB_MyTrim(Request("UID"))
        lLoginType = GetLoginType(G_objService, strUID)
        lInventoryID = G_objService.SB_MyVal(Request("InventoryID"))

        ' The service is handed over before LoadFromDB is called.
        oInventory.SetService(G_objService)
        If oInventory.LoadFromDB(lInventoryID) Then
            ShowFrObj()
        Else
            m_strErrorMsg = "Load Data Error!" & oInventory.ErrorMessage
            Response.Write(oInventory.ErrorMessage)
        End If

        CtlTabExt1.FormPageIndex = 11200
        ' Set after the load attempt whatever its outcome, so the tab control receives the ID even
        ' when loading failed.
        CtlTabExt1.TabPara(0) = lInventoryID
    End Sub
#End Region

#Region "自定义函数定义"
    Private Sub ShowFrObj()
        txtInventoryBarCode.Value = oInventory.InventoryBarCode
        mtWareHouseNo.Value = oInventory.WareHouseNo
        mtCustomerNo.Value = oInventory.CustomerNo
        txtNote.Value = oInventory.Note
    End Sub
#End Region

End Class
