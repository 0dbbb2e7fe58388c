Imports WelraVio

Partial Public Class SvcInvSignfor
    Inherits SysPageBase

    Private designerPlaceholderDeclaration As System.Object
    Protected oFin As New Fennoza.AWFinMain.SvcInvoice
    Public lMainKey As Integer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Put user code to initialize the page here
        InitializeComponent()
    End Sub

    '将数据传入前台
    Private Sub ShowFrObj()
        txtAccountCode.Value = oFin.AccountCode
    End Sub
    '       将数据传入后台
    Private Sub SaveToObj()
        oFin.AccountCode = txtAccountCode.Value
    End Sub
End Class
