' A page whose load handler is empty, so it runs no server code.
Imports AlleVel
Partial Public Class OMSLogiOrderRecNew
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
