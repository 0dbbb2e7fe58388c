''' <summary>
''' Sets m_bCheckLogin to False during Init, before Load runs, and exposes a fixed public base
''' address string for the page markup.
''' </summary>
Public Class VisualMain
    Inherits WelraVio.SysPageBase
    Public strUrlBase As String = "http://cargo-host.example:10000/cargoWeb"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
    End Sub

End Class
