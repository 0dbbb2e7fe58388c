Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data.SqlClient
Imports CalvoBex

''' <summary>
''' Finance page for overdue-fee settlement: the constructor attaches Page_Load to the Load event,
''' and the save button hands off to DoSave.
''' </summary>
Public Class TMSAccOver
    Inherits WelraVio.SysPageBase
    Dim strAccIDs As String = "" '财务结算ID串
    Dim lVoucherID As Integer
    Dim dUnOverFee As Decimal = 0 '结算时本单位已超时的超时费
    Protected oFin As New Fennoza.AWFinMain.FinVoucher

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub


End Class
