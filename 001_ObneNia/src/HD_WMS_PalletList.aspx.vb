' Sets the tab control to page index 11114 and passes the trimmed LocationNo request value as its
' first parameter. No record is loaded here.
Imports SelveLio
Imports AWSysDBA
Imports CalvoBex
Imports SelriLio
Partial Public Class HD_WMS_PalletList
    Inherits SysPageBase

    Public strUID As String = ""
    Public lLoginType As Integer = 0


    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lLoginType = GetLoginType(G_objService, strUID)
        ' The default Request indexer searches the query string, form, cookies and server
        ' variables.
        Dim strLocationNo As String = G_objService.SB_MyTrim(Request("LocationNo"))

        CtlTabExt1.FormPageIndex = 11114
        CtlTabExt1.TabPara(0) = strLocationNo


    End Sub

End Class
