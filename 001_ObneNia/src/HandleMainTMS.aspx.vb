''' <summary>
''' On load, fills lLoginType via GetLoginType from the UID and strUrlBase via HandleGetURLBase from
''' the absolute request URI, then writes strUrlBase to the debug log with an empty tag.
''' </summary>
Public Class HandleMainTMS
    Inherits WelraVio.SysPageBase
    Public strUID As String = ""
    Public lLoginType As Integer = 0
    Public strUrlBase As String
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        '1.初始化
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.strUID = G_objService.SB_MyTrim(Request("UID"))
        lLoginType = GetLoginType(G_objService, Me.strUID)
        strUrlBase = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)

        G_objService.Sys_WriteDebug("", strUrlBase)
    End Sub
End Class
