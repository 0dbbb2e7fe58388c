Imports SELVELIO
''' <summary>
''' Combines with the designer partial class that declares Form1, Ctllistview1 and BtnSave.
''' </summary>
Public Class FMSPrintList
    Inherits WelraVio.SysPageBase

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Init fires before Load, and the InitializeComponent it calls is empty.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        '在此处放置用户代码以初始化页面
        InitializeComponent()
    End Sub

    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
