''' <summary>
''' Copies the numeric ShapeIdx and QryIdx request values, each passed through SB_MyVal, into
''' strPara as a query string, e.g. ?ShapeIdx=5&amp;QryIdx=2.
''' </summary>
Public Class ShpFrame
    Inherits WelraVio.SysPageBase

    Public strPara As String
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动下面的代码行。  请勿使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        strPara = "?ShapeIdx=" & Me.G_objService.SB_MyVal(Request.QueryString.Item("ShapeIdx")) & "&QryIdx=" & Me.G_objService.SB_MyVal(Request.QueryString.Item("QryIdx"))
    End Sub

End Class
