Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports CalvoBex.BaseFunc
Imports CalvoBex.PubFunc
Imports AWWebContext
Imports Fennoza.AWWMSMain
Public Class WMSMTLocationLCStatu
    Inherits WelraVio.SysPageBase
    Public strLocationNos As String
    Public bOK As Boolean = False
#Region " Web Form Designer Generated Code "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        strLocationNos = CStr(Session("strLocationNos"))
        If (Not (IsPostBack)) Then

        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)                        '保存
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)          '保存
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

        Dim oLocation As New MTLocation
        Dim I As Integer

        ' One MTLocation is reused and reloaded on each pass. Items are fetched by one-based index
        ' up to the count, each passed through SB_MyTrim as the key, and a location that fails to
        ' load is skipped without a message.
        For I = 1 To G_objService.SB_SeperateGetCount(strLocationNos, ",")
            oLocation.SetService(G_objService)
            If (oLocation.LoadFromDB(G_objService.SB_MyTrim(G_objService.SB_SeperateGetItem(strLocationNos, I, ",")))) Then
                ' Locations whose LCStatus is already 1 are left as they are; all others take the
                ' chosen value, and the result of SaveToDB is not checked.
                If Not oLocation.LCStatus = 1 Then
                    oLocation.LCStatus = ctLCStatus.Value
                    oLocation.SaveToDB()
                End If

            End If
        Next
        ' Becomes True once the loop ends, whatever the individual loads or saves returned.
        bOK = True

    End Sub


End Class
