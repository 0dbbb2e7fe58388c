Public Class SysPwdChg
    Inherits WelraVio.SysPageBase

    '提示消息(Html格式)
    Public strMsg As String = ""
    '自动关闭(0-否，1-是)
    Public lAutoClose As Integer = 0

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtUID.Text = G_objService.LG_GetParaStr(101)
        '修改按钮文字和提示
        BtnOK.Value = G_objService.DB_GetFieldCaption(7004018)
        BtnOK.Attributes("title") = G_objService.DB_GetFieldCaption(7004019)
    End Sub
End Class
