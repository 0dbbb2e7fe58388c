''' <summary>
''' On load, fills public fields from the request and settings: strURLBase from the absolute request
''' URI via HandleGetURLBase, the UID and its login type from GetLoginType, and strWHNo from
''' parameter string 110.
''' </summary>
Public Class HandleMainIn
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
        lLoginType = GetLoginType(G_objService, Me.strUID)

        Me.strWHNo = G_objService.LG_GetParaStr(110)

        ' Parameter strings 100 and 101 are logged under the "HandleUID" tag on every load.
        G_objService.Sys_WriteDebug("HandleUID", G_objService.LG_GetParaStr(100) & "--------" & G_objService.LG_GetParaStr(101))

    End Sub
End Class
