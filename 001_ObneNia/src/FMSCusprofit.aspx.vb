''' <summary>
''' Merges with the designer's partial declaration, which supplies the query panel and list
''' controls.
''' </summary>
Public Class FMSCusprofit
    Inherits WelraVio.SysPageBase

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
