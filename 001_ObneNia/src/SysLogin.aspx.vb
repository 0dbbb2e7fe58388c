''' <summary>
''' 登录页 (LG_GetParaStr(200) 的缺省页): 用户/密码经 LG_Login 检查, 通过后进入首页 SysMain.aspx
''' </summary>
Public Class SysLogin
    Inherits WelraVio.SysPageBase

    Private Sub BtnLogin_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLogin.ServerClick
        ' AppType is read as a number and carried into the SysMain URL, so the main page gets the
        ' same application type.
        Dim lAppType As Integer = G_objService.SB_MyVal(Request("AppType"))
        If G_objService.LG_Login(txtUID.Value, txtPWD.Value, lAppType, Me, "") Then
            Response.Redirect("SysMain.aspx?AppType=" & lAppType.ToString)
        Else
            ' The error text is HTML-encoded before display.
            lblMsg.Text = Server.HtmlEncode(G_objService.ErrorMessage)
        End If
    End Sub

End Class
