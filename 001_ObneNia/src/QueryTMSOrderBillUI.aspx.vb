' Sets the order-bill query's date range on first load to seven days ago through today, and leaves
' the range alone on postbacks.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpContext
Imports CalvoBex
Imports CalvoBex.Exception
Imports CalvoBex.PublicVariable
Imports CalvoBex.PublicFun
Imports SelriLio.PageBase
Imports AWSvcMain
Public Class QueryTMSOrderBillUI
    Inherits SelriLio.SysPageBase
    Protected strOpenID As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        strOpenID = Request("OpenID")
        Dim cookie As System.Web.HttpCookie = Request.Cookies("FennozaSoft")
        If Not IsPostBack Then
            ' Formatting as yyyy-MM-dd and converting back drops the time, so the range starts at
            ' midnight seven days before now.
            dtFromDate.Value = CDate(Date.Now().AddDays(-7).ToString("yyyy-MM-dd"))
            dtToDate.Value = Today
        End If
    End Sub
End Class
