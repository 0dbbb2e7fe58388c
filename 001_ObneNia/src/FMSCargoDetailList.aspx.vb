Public Partial Class FMSCargoDetailList
    Inherits WelraVio.SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This call is required by the ASP.NET Web Form Designer.
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Does nothing, so the page renders only the list view and button declared in the designer
    ''' file, with no data bound on the server.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
