Imports AWSysWeb.AWWebFunction
Imports CalvoBex.AWSysTableObj
Imports CalvoBex.AWSysAccPrivLClass

Partial Public Class FMSTransportAIList
    Inherits WelraVio.SysPageBase

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on the page's Init event and only calls InitializeComponent, which is empty, so no
    ''' controls or handlers are set up here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法调用 
        '不要使用代码编辑器修改它。 
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included, and does nothing, so Ctllistview1 gets no data
    ''' from this class.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
