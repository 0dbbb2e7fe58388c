' Clears the inherited m_bCheckLogin flag at Init, then at Load sets the tab control to form page
' 11260 with m_lKeyID as its first parameter.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class HD_WMS_SelectPallet
    Inherits SelriLio.SysPageBase

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.CtlTabExt1.FormPageIndex = 11260
        Me.CtlTabExt1.TabPara(0) = CStr(m_lKeyID)
    End Sub


End Class
