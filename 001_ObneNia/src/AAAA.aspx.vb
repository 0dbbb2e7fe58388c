' Reads the AppType request value as an integer on each load and keeps it in a public field on the
' page.
Imports CalvoBex
Imports CalvoBex.Utility
Imports CalvoBex.SysConst
Imports Fennoza.AWSysData
Imports CarrierBusiness
Imports WelraVio.CustomControls
Imports AlleVel
Partial Public Class AAAA
    Inherits WelraVio.SysPageBase
    Public lAppType As Integer
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The value is read on postbacks as well as on first load.
        lAppType = CInt(G_objService.SB_MyVal(Request("AppType")))
    End Sub
End Class
