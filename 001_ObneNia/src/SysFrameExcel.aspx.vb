Public Class SysFrameExcel
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Empty handler; the page shows only what its markup contains.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
