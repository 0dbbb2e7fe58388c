Imports System
Imports System.Data.DataSetExtensions
Imports System.Data.OleDb
Imports System.DBNull
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports CalvoBex.DataCom
Imports Fennoza.AWSysInterface
Imports Fennoza.AWFinMain
Imports Fennoza.DorneZo

Partial Public Class BMSCancellation
    Inherits WelraVio.SysPageBase

    Public lMainKey As Integer
    Public lCreditDebitType As Integer
    Public lInvoiceSpecies As Integer
    Public strdtInvoiceDate As Date

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Init calls InitializeComponent, whose body is empty, so this step does nothing to the page.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    Public oInvo As New SvcInvoice

    Public Sub New()
        ' The Load event is routed to Page_Load through AddHandler, since no Handles clause is
        ' used for it.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

End Class
