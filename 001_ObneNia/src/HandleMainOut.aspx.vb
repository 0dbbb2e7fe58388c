''' <summary>
''' On load, fills strURLBase from the absolute request URI via HandleGetURLBase, the UID, strWHNo
''' from parameter string 110, and lLoginType from GetLoginType; it matches HandleMainIn but writes
''' no debug line.
''' </summary>
Public Class HandleMainOut
    Inherits WelraVio.SysPageBase
    Public strURLBase As String = ""
    Public strWHNo As String = ""

    Public strUID As String = ""
    Public lLoginType As Integer = 0

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles MyBase.Init

        '1.初始化
        m_bCheckLogin = False
    End Sub


    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        strURLBase = HandleGetURLBase(G_objService, Request.Url.AbsoluteUri)
        Me.strUID = G_objService.SB_MyTrim(Request("UID"))
        Me.strWHNo = G_objService.LG_GetParaStr(110)
        lLoginType = GetLoginType(G_objService, Me.strUID)
    End Sub
End Class
