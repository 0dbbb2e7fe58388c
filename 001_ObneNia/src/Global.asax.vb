Imports System.Web.SessionState
Imports System.Data.SqlClient

Public Class [Global]
    Inherits System.Web.HttpApplication

#Region " Component Designer Generated Code "


    ''' <summary>
    ''' The first argument tells the events apart: 0 is application start, 1 session start, 2
    ''' session end and 3 application end.
    ''' </summary>
    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)

        ' 在应用程序启动时引发
        Dim sysSvr As New CalvoBex.SysServer
        sysSvr.Web_CheckApp(0, Application, "")

    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' 在应用程序关闭时引发
        Dim sysSvr As New CalvoBex.SysServer
        sysSvr.Web_CheckApp(3, Application, "")
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' 在会话开始时引发
        Dim sysSvr As New CalvoBex.SysServer
        ' The session events pass their SessionID, while the application events pass no session
        ' ID.
        sysSvr.Web_CheckApp(1, Application, Session.SessionID)

    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' 在会话结束时引发
        Dim sysSvr As New CalvoBex.SysServer
        sysSvr.Web_CheckApp(2, Application, Session.SessionID)

    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' 在每个请求开始时引发
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' 在试图使用已建立的安全方法时进行安全性
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' 在发生错误时引发
    End Sub

#End Region

End Class
