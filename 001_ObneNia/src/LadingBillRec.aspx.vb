Imports System.Web.UI

Partial Class LadingBillRec
    Inherits WelraVio.SysPageBase

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on the page's Init event, before Load, and calls the empty InitializeComponent.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置生成页的用户代码以初始化页
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Empty, so nothing runs here on Load, and no handler in this class responds to BtnSave.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
