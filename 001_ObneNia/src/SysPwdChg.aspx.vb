''' <summary>
''' Lets the logged-in user change their password. The page shows the user ID and localized button
''' captions, and the click handler checks the new password and its confirmation before calling the
''' employee object.
''' </summary>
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

    '修改密码:两次新密码须一致,并符合密码复杂度
    Private Sub BtnOK_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.ServerClick
        Dim oEmp As New Fennoza.AWSysPrevlige.MTEmployee
        oEmp.SetService(G_objService)
        If txtPwdNew.Text <> txtPwdConfirm.Text Then
            strMsg = "两次输入的新密码不一致!"
        ElseIf oEmp.MakeChkPwdComplex(txtPwdNew.Text) AndAlso oEmp.MakeChangePwd(G_objService.LG_GetParaStr(101), txtPwdOld.Text, txtPwdNew.Text) Then
            strMsg = "密码修改成功!"
            lAutoClose = 1
        Else
            strMsg = oEmp.ErrorMessage
        End If
    End Sub
End Class
