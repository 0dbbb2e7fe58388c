''' <summary>
''' On load, reads the UID request value through SB_MyTrim and exposes it, with the login type
''' GetLoginType derives from it, as public fields.
''' </summary>
Public Class HandleMainScan
    Inherits WelraVio.SysPageBase

    Public strUID As String = ""
    Public lLoginType As Integer = 0

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles MyBase.Init

        '1.初始化
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.strUID = G_objService.SB_MyTrim(Request("UID"))
        lLoginType = GetLoginType(G_objService, Me.strUID)
    End Sub
End Class
