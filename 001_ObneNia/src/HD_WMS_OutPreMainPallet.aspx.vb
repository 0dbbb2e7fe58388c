' Displays one pallet record, loaded by m_lKeyID through a WMSPallet object, together with an
' OutPreMainID value read from the request. Page_Load hands both IDs to the tab control, giving it
' the pallet key as its first parameter and the OutPreMainID as its second, and fills the pallet
' fields only when the load succeeds.
Imports System.Web.UI
Imports SelriLio.CustomControls
Imports System.Data.OleDb
Imports System.String
Imports System.Math

Public Class HD_WMS_OutPreMainPallet
    Inherits SelriLio.SysPageBase
    Public strUID As String = ""
    Public lLoginType As Integer = 0
    Public lOutPreMainID As Integer


    Public oPallet As New Fennoza.AWWMSMain.WMSPallet

#Region " Web Form Designer Generated Code "

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        m_bCheckLogin = False
    End Sub

#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lLoginType = GetLoginType(G_objService, strUID)
        ' Request searches the query string, form, cookies and server variables for OutPreMainID,
        ' and the result passes through SB_MyVal before CInt turns it into an integer.
        lOutPreMainID = CInt(G_objService.SB_MyVal(Request("OutPreMainID")))
        oPallet.SetService(G_objService)
        If oPallet.LoadFromDB(m_lKeyID) Then
            Call ShowFrObj()
        Else
            m_strErrorMsg = "Load Data Error!" & oPallet.ErrorMessage
            Response.Write(oPallet.ErrorMessage)
        End If

        ' The tab control is configured even when the load failed, so both tab parameters are set
        ' on every request.
        CtlTabExt1.FormPageIndex = 11111
        CtlTabExt1.TabPara(0) = m_lKeyID
        CtlTabExt1.TabPara(1) = lOutPreMainID
    End Sub

    Private Sub ShowFrObj()
        txtPalletFlowCode.Value = oPallet.PalletFlowCode
        txtLocationNo.Value = oPallet.LocationNo
        txtPalletBarCode.Value = oPallet.PalletBarCode
        nmPalletPcsQty.Value = oPallet.PalletPcsQty
    End Sub

End Class
