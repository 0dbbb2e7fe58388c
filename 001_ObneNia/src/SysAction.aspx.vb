' Handles a small set of system requests chosen by the OPType query value. OPType 0 clears the
' cached global array and reloads it from the database, 1 logs the user out, and large values pass
' SubType, Para and SubPara on to Sys_GetSysPara. Page_Init reads the same OPType to decide
' whether the base page enforces login.
Imports CalvoBex
Imports WelraVio.CustomControls
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class SysAction
    Inherits WelraVio.SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private lPrvFromIdx As Integer = -1
    Private lPrvValue As SysConst.PrvFormOperatorConstants = CType(3, SysConst.PrvFormOperatorConstants)


    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
        '是否检查登录状态
        m_bCheckLogin = (CInt(G_objService.SB_MyVal(Request("OPType"))) = 0)
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lOpType As Integer
        lOpType = CInt(G_objService.SB_MyVal(Request("OPType")))
        Select Case lOpType
            Case 0 '清CACHE并重新初始化
                ' The connection and the G_Array cache entry are cleared before
                ' InitArrayFrmDB(True) so that the global data is rebuilt from the database.
                G_objService.DBConnection = Nothing
                Cache.Remove("G_Array")
                G_objService.GlobalArray = Cache("G_Array")
                G_objService.GlobalArray.InitArrayFrmDB(True)
                Response.Write(G_objService.DB_GetFieldCaption(50220400))
            Case 1 '用户退出登录
                LogOut(Session)
                Response.Redirect("SysLogOut.htm")
            Case Else
                If lOpType > 100000000 Then
                    '水晶报表拨参数格式
                    Dim lSubType As Integer
                    Dim strPara As String
                    Dim strSubPara As String
                    lSubType = CInt(G_objService.SB_MyVal(Request("SubType")))
                    strPara = G_objService.SB_MyTrim(Request("Para"))
                    strSubPara = G_objService.SB_MyTrim(Request("SubPara"))
                    G_objService.Sys_GetSysPara(lOpType, lSubType, strPara, strSubPara)

                End If
        End Select
    End Sub

End Class
