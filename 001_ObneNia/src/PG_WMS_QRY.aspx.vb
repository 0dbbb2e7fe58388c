' At Load, stores the URL base from the request's absolute URI, the trimmed UID with the login
' type derived from it, and the string from LG_GetParaStr(110). Init first clears m_bCheckLogin.
Partial Public Class PG_WMS_QRY
    Inherits WelraVio.SysPageBase
    Public strURLBase As String = ""
    Public strUID As String = ""
    Public lLoginType As Integer = 0
    Public strWHNo As String = ""

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        strURLBase = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)

        strUID = G_objService.SB_MyTrim(Me.Request("UID"))
        lLoginType = GetLoginType(G_objService, strUID)

        strWHNo = G_objService.LG_GetParaStr(110)

    End Sub

End Class
