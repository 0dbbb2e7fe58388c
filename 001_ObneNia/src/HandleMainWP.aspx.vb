' Page whose Init clears the base m_bCheckLogin flag and whose Load handler does no work.
Partial Public Class HandleMainWP
    Inherits WelraVio.SysPageBase


#Region "页面事件定义"
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
#End Region
End Class
