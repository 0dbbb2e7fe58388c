' Settles overdue fees on a voucher for a comma-separated list of account IDs. Page_Load reads
' VoucherID and AccIDs on every request, loads the voucher into oFin and computes the fee total;
' only on first display does it fill the form. The save click runs DoSave, which posts the entered
' amount and date, logs any note per account and refreshes the shown total.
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

    'VoucherID: 销账凭证; AccIDs: 要销的账单ID(逗号分隔)
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oFin.SetService(G_objService)
        lVoucherID = G_objService.SB_MyVal(Request("VoucherID"))
        strAccIDs = G_objService.SB_MyTrim(Request("AccIDs"))
        ' If the voucher fails to load, only the error message is set and the fee total is never
        ' computed.
        If Not oFin.LoadFromDB(lVoucherID) Then
            m_strErrorMsg = "Load Data Error!" & oFin.ErrorMessage
            Exit Sub
        End If
        dUnOverFee = oFin.CheckAccTotalWithoutOver(strAccIDs, oFin.VInitCurrType, oFin.USDExchangRate, oFin.VCdtDbtType)
        ' On postback the fields are left alone, so the user's entered amount and date survive.
        If Not IsPostBack Then
            ctOverFlag.Value = oFin.VOverFlag
            dtCommitDate.Value = Now
            nmUnOverFeeAmount.Value = dUnOverFee
            nmOverFeeAmount.Value = dUnOverFee
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    Private Function DoSave() As Boolean
        If Not AccOverByAmount(oFin, strAccIDs, nmOverFeeAmount.Value, dtCommitDate.Value) Then
            m_strErrorMsg = "Save Data Error!" & oFin.ErrorMessage
            Return False
        End If
        If txtAccountNote.Value.Length > 0 Then
            ' Items are counted from 1, so for AccIDs "12,15" the note is logged once for account
            ' 12 and once for 15.
            For k1 As Integer = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                Fennoza.AWFinMain.SysAccLog.AccountLog(G_objService, G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strAccIDs, k1, ",")), txtAccountNote.Value)
            Next
        End If
        nmUnOverFeeAmount.Value = oFin.CheckAccTotalWithoutOver(strAccIDs, oFin.VInitCurrType, oFin.USDExchangRate, oFin.VCdtDbtType)
        m_strShowMsg = "销账成功!"
        Return True
    End Function


End Class
