Public Class SysFramePrvMain
    Inherits WelraVio.SysPageBase '这里需要指定Page的父类
    Public lAppType As Integer
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, and reads AppType from the query string,
        ' form, cookies or server variables of the request.
        lAppType = G_objService.SB_MyVal(Request("AppType"))     ' 0: app,1:web
    End Sub

End Class
