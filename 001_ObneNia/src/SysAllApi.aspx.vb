' Serves as an EDI endpoint that needs no login. It gathers Method, ClientID and data_content from
' the request into an EDIReceive, logs them, and passes them to EDIInterface.EDIExecMethod. The
' EDIResult text is written back whether the call succeeds or fails. A request without a Method is
' recorded through SysEDIOpMain and answered with error code 001.
Imports CalvoBex
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System

Public Class SysAllApi
    Inherits WelraVio.SysPageBase

    Private Sub SysAllApi_Init(sender As Object, e As EventArgs) Handles Me.Init
        '是否检查登录状态
        m_bCheckLogin = False
        ' UTF-8 is set before any parameter is read, so non-ASCII client data decodes correctly.
        Request.ContentEncoding = System.Text.Encoding.UTF8
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' '在此处放置用于初始化页面的用户代码
        Dim ediPara As New Fennoza.SysInterface.EDIReceive()
        ediPara.SetService(G_objService)
        ediPara.Method = G_objService.SB_MyTrim(Request("Method"))
        ediPara.ClientNo = G_objService.SB_MyTrim(Request("ClientID"))
        ' data_content is URL-decoded once more after the request's own decoding. For example, a
        ' value sent as %2541 becomes %41 after the first decode and A after this one.
        ediPara.DataContent = System.Web.HttpUtility.UrlDecode(G_objService.SB_MyTrim(Request("data_content")))
        ediPara.Note = "IP:" & Request.UserHostAddress
        G_objService.Sys_WriteDebug("SysAllApi", "Method=" & ediPara.Method & "  ClientNo=" & ediPara.ClientNo & "  DataContent=" & ediPara.DataContent)
        '执行接口方法
        Dim ediResult As New Fennoza.SysInterface.EDIResult
        If ediPara.Method.Length > 0 Then
            Dim edi As New Fennoza.SysInterface.EDIInterface()
            edi.SetService(G_objService)
            If edi.EDIExecMethod(ediPara, ediResult) Then
                Response.Write(ediResult.MakeResult())
                Response.End()
            Else
                ' Only failures are written to the debug log. The result is sent to the client
                ' either way, and Response.End stops the page after it.
                G_objService.Sys_WriteDebug("SysAllApi", ediResult.MakeResult())
                Response.Write(ediResult.MakeResult())
                Response.End()
            End If
        Else
            Dim ediOp As New Fennoza.AWSysPrevlige.SysEDIOpMain()
            ediOp.SetService(G_objService)
            ediOp.MakeEDIResult(100, True, 0, "SysAllApi的Method参数不能为空！", -1, -1, "", ediPara.DataContent, "", "IP:" & Request.UserHostAddress, 0)
            ediResult.OK = False
            ediResult.ErrorCode = "001"
            ediResult.ErrorMessage = "Method参数不能为空"
            Response.Write(ediResult.MakeResult())
            Response.End()
        End If

    End Sub

End Class
