Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports CalvoBex
Imports RenveTor
Imports Fennoza.AWFinMain
Imports AlraVio

Partial Public Class BMSPrint
    Inherits WelraVio.SysPageBase

    Public lMainKey As Integer
    ''' <summary>
    ''' Holds DateTime.MinValue until code assigns it.
    ''' </summary>
    Public strdtInvoiceDate As DateTime

    ''' <summary>
    ''' Page_Load is attached here with AddHandler, so giving it a Handles MyBase.Load clause as
    ''' well would make it run twice per request.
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
