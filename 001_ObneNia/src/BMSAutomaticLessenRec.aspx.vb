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

Partial Public Class BMSAutomaticLessenRec
    Inherits WelraVio.SysPageBase

    Protected oVoucher As New FinVoucher
    Protected oinv As New SvcInvoice
    Protected bancash As New FinBankCash
    Dim  strInvID As String = ""
    Private linvoID As Integer = 0
    Public lbankcashmoney As Decimal = 0D

    Public lbankcashID As Integer = 0
    Public lbankcashdtlID As Integer = 0

    Public Sub New()
        ' The Load event is routed to Page_Load through AddHandler rather than a Handles clause.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        
        ' Only an amount of exactly zero is rejected here; any other value reaches DoSave,
        ' negative ones included.
        If Val(nmOverFeeAmount.Value) = 0 Then
                Response.Write("<script>alert('输入金额不正确，金额不能为0！'); </script>")
        Else
            DoSave()

        End If

    End Sub

End Class
