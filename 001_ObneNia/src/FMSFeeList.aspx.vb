Partial Public Class FMSFeeList
    Inherits WelraVio.SysPageBase 

    Private designerPlaceholderDeclaration As System.Object
 
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Init calls InitializeComponent before Load. Both InitializeComponent and Page_Load have
    ''' empty bodies, so the list page runs no code-behind logic of its own.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
