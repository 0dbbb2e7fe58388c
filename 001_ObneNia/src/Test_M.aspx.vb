' Page with an empty Load handler, so all of its behavior comes from SelriLio.SysPageBase.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class Test_M
    Inherits SelriLio.SysPageBase

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

End Class
