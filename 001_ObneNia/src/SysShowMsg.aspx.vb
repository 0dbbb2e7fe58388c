''' <summary>
''' 系统消息页: 显示 MSGID 对应的标题 (SysCaption); 不检查登录
''' </summary>
Public Class SysShowMsg
    Inherits WelraVio.SysPageBase

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' Cleared in Init so the flag is already off before Load.
        m_bCheckLogin = False
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The caption text is HTML-encoded.
        lblMsg.Text = Server.HtmlEncode(G_objService.DB_GetFieldCaption(G_objService.SB_MyVal(Request("MSGID"))))
    End Sub

End Class
