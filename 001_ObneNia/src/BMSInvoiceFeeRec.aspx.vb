Imports System.Web.UI
Imports Fennoza
Imports Newtonsoft.Json
Imports CalvoBex
Imports System.Web.UI.WebControls

Partial Public Class BMSInvoiceFeeRec
    Inherits Global.WelraVio.SysPageBase

    Dim linvoiceFeeid As Integer = 0
    Public lOK As Integer = -1
    ''' <summary>
    ''' A new service object is created with each page instance, so every request, postbacks
    ''' included, gets its own.
    ''' </summary>
    Protected objInvoiceFee As New Fennoza.AWFinMain.SvcInvoiceFee

    ''' <summary>
    ''' Attaching Page_Load here means it runs on every Load event, postbacks included.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

End Class
