''' <summary>
''' Page whose load handler is empty, adding nothing beyond the inherited base page.
''' </summary>
Public Class B2CScanChkMatch
    Inherits WelraVio.SysPageBase

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
