Partial Public Class FMSTransportList
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Bill key taken from the request's MainKey value on every load.
    ''' </summary>
    Public lMainKey As Integer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' CODEGEN: The ASP.NET Web Form Designer requires this call.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, so the list filter is rebuilt each time.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lMainKey = CInt(G_objService.SB_MyVal(Request.Item("MainKey")))
        ' Because lMainKey is an Integer, the filter holds only digits, e.g. key 42 gives
        ' SVCHBILL.HBillID=42.
        Ctllistview1.AttSQL = "SVCHBILL.HBillID=" & lMainKey
    End Sub

End Class
