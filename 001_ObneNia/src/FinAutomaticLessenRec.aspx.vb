' Writes off the outstanding bills of either a check note (ChkID) or an invoice (InvoiceID) by
' creating a voucher. Page_Load runs on every request, including postbacks. It loads the source
' record, copies its object number, credit/debit type, currency and rate onto the voucher,
' collects the bill AccountIDs into a comma-separated list and computes their outstanding total.
' The save button checks the entered amount against the shown outstanding amount, and DoSave then
' saves the voucher and applies that amount to the collected bills. DoSave relies on the voucher
' fields and ID list that Page_Load set earlier in the same request.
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
    ''' <summary>
    ''' A value above zero selects the check-note path in Page_Load; otherwise the invoice path is
    ''' taken.
    ''' </summary>
    Public lckeckID As Integer = 0
    Dim strInvID As String = ""
    Dim linvoID As Integer = 0

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    'ChkID: 对账单, 或 InvoiceID: 发票; 其账单即待核销的账单
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oVoucher.SetService(G_objService) : ochk.SetService(G_objService) : oinv.SetService(G_objService)
        lckeckID = G_objService.SB_MyVal(Request("ChkID"))
        strInvID = G_objService.SB_MyTrim(Request("InvoiceID"))
        linvoID = G_objService.SB_MyVal(strInvID)
        Dim dtAcc As DataTable
        If lckeckID > 0 Then
            If Not ochk.LoadFromDB(lckeckID) Then m_strErrorMsg = "Load Data Error!" & ochk.ErrorMessage : Exit Sub
            oVoucher.VoucherObjNo = ochk.CheckObjectNo
            oVoucher.VCdtDbtType = ochk.ChkCdtDbtType
            oVoucher.VInitCurrType = ochk.ChkCurrType
            ' A stored rate of 0 becomes 1, so the later currency conversion uses a neutral rate.
            oVoucher.USDExchangRate = IIf(ochk.ChkExchRate = 0, 1, ochk.ChkExchRate)
            ' Each returned AccountID is one bill to be written off.
            dtAcc = G_objService.DB_ExecSelectSQLTable("select AccountID from SvcCheckNoteDetail where CheckNoteID=" & lckeckID, False)
        Else
            If Not oinv.LoadFromDB(linvoID) Then m_strErrorMsg = "Load Data Error!" & oinv.ErrorMessage : Exit Sub
            oVoucher.VoucherObjNo = oinv.AccountObjectNo
            oVoucher.VCdtDbtType = oinv.CreditDebitType
            oVoucher.VInitCurrType = oinv.CurrencyType
            oVoucher.USDExchangRate = IIf(oinv.USDExchangeRate = 0, 1, oinv.USDExchangeRate)
            dtAcc = G_objService.DB_ExecSelectSQLTable("select AccountID from SvcAccount where InvoID=" & linvoID, False)
        End If
        ' Rebuilt on every request. For example, AccountIDs 5 and 8 give "5,8," with a trailing
        ' comma.
        strChkIDs = ""
        If dtAcc IsNot Nothing Then
            For Each r As DataRow In dtAcc.Rows
                strChkIDs &= r("AccountID").ToString & ","
            Next
        End If
        ' Recomputed on each request, so validation and saving use the amount currently
        ' outstanding.
        dUnOverFee = oVoucher.CheckAccTotalWithoutOver(strChkIDs, oVoucher.VInitCurrType, oVoucher.USDExchangRate, oVoucher.VCdtDbtType)
        ' Fields are filled only on first load, so an amount the user typed survives the postback.
        If Not IsPostBack Then
            dtCommitDate.Value = Now
            nmkxfeeamout.Value = dUnOverFee
            nmUnOverFeeAmount.Value = dUnOverFee
            nmOverFeeAmount.Value = dUnOverFee
        End If
    End Sub

    '生成销账凭证, 按金额销对账单/发票的账单
    Private Function DoSave() As Boolean
        oVoucher.VoucherDate = dtCommitDate.Value
        ' The code depends on VoucherDate, so VoucherDate must be assigned first.
        oVoucher.VoucherCode = oVoucher.FlowNo(0, oVoucher.VoucherDate)
        oVoucher.VoucherType = 1
        oVoucher.VInitFeeAmount = nmOverFeeAmount.Value
        oVoucher.VoucherNote = txtVoucherNote.Value
        oVoucher.DepartmentNo = G_objService.LG_GetParaStr(100)
        oVoucher.MakingDate = Now
        oVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' OrElse skips AccOverByAmount when the voucher save fails, so bills are written off only
        ' against a saved voucher.
        If Not oVoucher.SaveToDB() OrElse Not AccOverByAmount(oVoucher, strChkIDs, nmOverFeeAmount.Value, dtCommitDate.Value) Then
            m_strErrorMsg = "Save Data Error!" & oVoucher.ErrorMessage
            Return False
        End If
        ' Recomputed after the write-off so the form shows what remains outstanding.
        nmkxfeeamout.Value = oVoucher.CheckAccTotalWithoutOver(strChkIDs, oVoucher.VInitCurrType, oVoucher.USDExchangRate, oVoucher.VCdtDbtType)
        nmUnOverFeeAmount.Value = nmkxfeeamout.Value
        m_strShowMsg = "销账成功!"
        Return True
    End Function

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
        ' Checked last. Blank input, which Val turns into 0, is refused here.
        If Val(nmOverFeeAmount.Value) = 0 Then
            Response.Write("<script>alert('输入金额不正确，金额不能为0！'); </script>")
            Exit Sub
        End If
        ' Reached only when all checks pass; each failure writes an alert and returns without
        ' saving.
        Call DoSave()

    End Sub

End Class
