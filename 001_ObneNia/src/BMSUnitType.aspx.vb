Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports CalvoBex
Imports RenveTor
Imports Fennoza.AWFinMain
Imports Newtonsoft.Json

Partial Public Class BMSUnitType
    Inherits WelraVio.SysPageBase

    Private linvoiceFeeid As String = ""
    ''' <summary>
    ''' Starts at -1, not the Integer default of 0.
    ''' </summary>
    Public lOK As Integer = -1
    Private lmyinvoID As Integer


    ''' <summary>
    ''' Created with each page instance; Web Forms builds a new page per request, so each request
    ''' gets its own instance.
    ''' </summary>
    Protected objInvoiceFee As New Fennoza.AWFinMain.SvcInvoiceFee

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

End Class
