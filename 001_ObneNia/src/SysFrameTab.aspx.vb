Public Class SysFrameTab
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Empty handler, so the page renders only its markup.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
