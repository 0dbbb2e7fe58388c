Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports CalvoBex

Partial Public Class BMSReprint
    Inherits WelraVio.SysPageBase

    Public lMainKey As Integer

    ''' <summary>
    ''' Both strings stay Nothing until assigned, unlike fields initialised to an empty string.
    ''' </summary>
    Public strmsg, strSaveJosn As String
    Public our As Int32

    ''' <summary>
    ''' Page_Load is wired through AddHandler in this constructor, so adding a Handles clause to it
    ''' would run it twice.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

End Class
