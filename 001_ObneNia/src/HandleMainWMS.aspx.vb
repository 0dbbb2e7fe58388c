''' <summary>
''' On load, fills strUID from the request, strUrlBase via HandleGetURLBase from the absolute
''' request URI, and lLoginType via modGlobal.GetLoginType; unlike HandleMainTMS it logs nothing.
''' </summary>
Public Class HandleMainWMS
    Inherits WelraVio.SysPageBase
    Public strUrlBase As String
    Public strUID As String = ""
    Public lLoginType As Integer = 0
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        '1.初始化
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.strUID = G_objService.SB_MyTrim(Request("UID"))
        strUrlBase = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)
        lLoginType = modGlobal.GetLoginType(G_objService, Me.strUID)
    End Sub
End Class
