Partial Public Class SelectLocation
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Empty Load handler; the class adds no server-side behavior beyond System.Web.UI.Page.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
