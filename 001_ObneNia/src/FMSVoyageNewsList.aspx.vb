Public Class FMSVoyageNewsList
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Empty, so no code in this class fills Ctllistview1 or handles BtnSave.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

End Class
