' At Load, reads the trimmed UID request value into strUID and derives lLoginType from it. Init
' first clears the inherited m_bCheckLogin flag.
Partial Public Class PG_FMS_ALL
    Inherits WelraVio.SysPageBase
    Public strUID As String = ""
    Public lLoginType As Integer = 0

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        strUID = G_objService.SB_MyTrim(Me.Request("UID"))
        lLoginType = GetLoginType(G_objService, strUID)

    End Sub

End Class
