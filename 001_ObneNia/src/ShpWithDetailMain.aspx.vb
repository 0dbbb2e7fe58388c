Partial Public Class ShpWithDetailMain
    Inherits WelraVio.SysPageBase
    Public strPara As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        strPara = "?ShapeIdx=" & G_objService.SB_MyVal(Request.QueryString("ShapeIdx")) & _
                    "&QryIdx=" & G_objService.SB_MyVal(Request.QueryString("QryIdx"))
    End Sub

End Class
