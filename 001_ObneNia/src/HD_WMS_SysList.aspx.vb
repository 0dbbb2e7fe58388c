' Configures the tab control from the query string. An optional FrameIndex overrides the form page
' index, and an optional Base64 ParaArr carries comma-separated tab parameters. Init clears the
' inherited m_bCheckLogin flag before Load runs, and Load also stores the login type.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class HD_WMS_SysList
    Inherits SelriLio.SysPageBase
    Public strUID As String = ""
    Public lLoginType As Integer = 0

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        lLoginType = modGlobal.GetLoginType(G_objService, strUID)

        Dim lFrameIndex As Integer

        ' Only a positive FrameIndex is applied, so zero or a negative value keeps the
        ' FormPageIndex the control already has.
        lFrameIndex = CInt(G_objService.SB_MyVal(Me.Request.QueryString("FrameIndex")))
        If lFrameIndex > 0 Then Me.CtlTabExt1.FormPageIndex = lFrameIndex

        Dim strParaArr As String

        strParaArr = G_objService.SB_MyTrim(Me.Request.QueryString("ParaArr"))
        If strParaArr.Length > 0 Then
            Call SetParaArr(strParaArr)
        End If

    End Sub
    Private Sub SetParaArr(ByVal strParaArr As String)
        If strParaArr.Length > 0 Then
            strParaArr = G_objService.SB_Base64Decode(strParaArr)
        Else
            Exit Sub
        End If

        Dim strTemp As String
        Dim lTotal As Integer
        Dim intLoop As Integer
        lTotal = G_objService.SB_SeperateGetCount(strParaArr, ",")
        ' Items are numbered from 1, so item n goes into TabPara(n - 1). An empty item leaves its
        ' slot unchanged.
        For intLoop = 1 To lTotal
            strTemp = G_objService.SB_SeperateGetItem(strParaArr, intLoop, ",")
            If strTemp.Length > 0 Then
                Me.CtlTabExt1.TabPara(intLoop - 1) = strTemp
            End If

        Next
    End Sub

End Class
