Public Class HandleWMSOP
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Sets the inherited m_bCheckLogin flag to False during Init, before Page_Load runs.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
