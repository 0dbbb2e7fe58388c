' Page code-behind with an empty Load handler, so its base page handles everything.
Imports CalvoBex.SysConst

Partial Public Class GPSTestAmap1
	Inherits WelraVio.SysPageBase

	Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

	End Sub

End Class
