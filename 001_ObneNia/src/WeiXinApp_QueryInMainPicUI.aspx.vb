' Sends visitors who have no SyriTec cookie to UserBind.aspx, passing their OpenID and
' QueryInMainPicUI.aspx as the page to return to.
Imports System.Web
Imports CalvoBex
Imports SelriLio

Partial Public Class WeiXinApp_QueryInMainPicUI
    Inherits SelriLio.SysPageBase

    Protected strOpenID As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.strOpenID = Request("OpenID")

        Dim ck As HttpCookie = Request.Cookies("SyriTec")

        If ck Is Nothing Then
            Response.Redirect("UserBind.aspx?OpenID=" & strOpenID & "&RedirUrl=QueryInMainPicUI.aspx")
        Else
        End If

    End Sub

End Class
