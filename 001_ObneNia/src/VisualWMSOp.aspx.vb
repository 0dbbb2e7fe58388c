''' <summary>
''' Turns off m_bCheckLogin at Init, and on each load fills strUrlBase from system value 21030 for
''' the page markup.
''' </summary>
Public Class VisualWMSOp
    Inherits WelraVio.SysPageBase
    Public strUrlBase As String
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        strUrlBase = G_objService.DB_GetSystemValue(21030)
    End Sub


End Class
