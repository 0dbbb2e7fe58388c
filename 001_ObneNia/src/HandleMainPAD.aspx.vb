''' <summary>
''' Only sets m_bCheckLogin to False during Init, and its Load handler does nothing.
''' </summary>
Public Class HandleMainPAD
    Inherits WelraVio.SysPageBase
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        '1.初始化
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
