Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class FinAutomaticLessenRec
    Inherits WelraVio.SysPageBase

    '得到待核销的费用ID
    Dim strChkIDs As String = "", dUnOverFee As Decimal = 0
    ''' <summary>
    ''' Finance service objects, created anew for each request.
    ''' </summary>
    Protected oVoucher As New Fennoza.AWFinMain.FinVoucher
    Protected ochk As New Fennoza.AWFinMain.SvcCheckNote
    Protected oinv As New Fennoza.AWFinMain.SvcInvoice
    Public lckeckID As Integer = 0
    Dim strInvID As String = ""
    Dim linvoID As Integer = 0

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick


        ' Val turns blank text into 0. A positive amount may not exceed the outstanding one: with
        ' 100 outstanding, 150 is refused.
        If Val(nmOverFeeAmount.Value) > Val(nmkxfeeamout.Value) And Val(nmOverFeeAmount.Value) > 0 Then
            Response.Write("<script>alert('输入金额不正确，金额不能大于未销金额！'); </script>")
            Exit Sub
        End If
        ' A negative amount is refused when below the outstanding one: with -100 outstanding, -150
        ' is refused, -50 passes.
        If Val(nmOverFeeAmount.Value) < Val(nmkxfeeamout.Value) And Val(nmOverFeeAmount.Value) < 0 Then
            Response.Write("<script>alert('输入金额不正确，金额不大于未销金额！'); </script>")
            Exit Sub
        End If
        If Val(nmOverFeeAmount.Value) = 0 Then
            Response.Write("<script>alert('输入金额不正确，金额不能为0！'); </script>")
            Exit Sub
        End If
        ' Reached only when all checks pass; each failure writes an alert and returns without
        ' saving.
        Call DoSave()

    End Sub

End Class
