' Shows one outgoing pallet record read by a WMSOutPallet object and points the page's tab control
' at that same record. Page_Load sets the service, loads by m_lKeyID, and fills the flow code,
' location, box barcode and piece quantity fields only when the load succeeds.
Imports System.Web.UI
Imports SelriLio.CustomControls
Imports AWSvcMain.ApiInterface
Imports SelriLio

Public Class HD_WMS_OutPalletRec
    Inherits SelriLio.SysPageBase
    Public strUID As String = ""
    Public lLoginType As Integer = 0

    Public oPallet As New Fennoza.AWWMSMain.WMSOutPallet

#Region " Web Form Designer Generated Code "
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        m_bCheckLogin = False
    End Sub
#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '取得登录类型 1－仓库登录 2－客户登录
        lLoginType = GetLoginType(G_objService, strUID)

        oPallet.SetService(G_objService)
        If oPallet.LoadFromDB(m_lKeyID) = True Then
            Call ShowFrObj()
        Else
            ' On failure the prefixed text goes to m_strErrorMsg, the bare error message is
            ' written straight into the response, and the fields stay unfilled.
            m_strErrorMsg = "Load Data Error!" + oPallet.ErrorMessage
            Response.Write(oPallet.ErrorMessage)
        End If

        ' The tab setup runs whether or not the load succeeded, passing the same key as the tab's
        ' first parameter.
        CtlTabExt1.FormPageIndex = 11271
        CtlTabExt1.TabPara(0) = m_lKeyID
    End Sub

    Private Sub ShowFrObj()
        txtOutPalletFlowCode.Value = oPallet.OutPalletFlowCode
        txtLocationNo.Value = oPallet.LocationNo
        txtOutPalletBoxBarCode.Value = oPallet.OutPalletBoxBarCode
        nmOutPalletPcsQty.Value = oPallet.OutPalletPcsQty

    End Sub

End Class
