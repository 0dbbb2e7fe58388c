Partial Public Class FMSWearHouse
    Inherits WelraVio.SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        '
        'CODEGEN: 该调用是 Web 窗体设计器所必需的。
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Handles Load on every request, postbacks included, but does nothing yet, so no control is
    ''' filled or read from code.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
