' Page with an empty Load handler and no server logic of its own.
Imports CalvoBex
Public Class GPSMapFrameGPSHis
    Inherits SysPageBase

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
