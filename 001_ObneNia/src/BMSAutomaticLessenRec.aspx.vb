' Writes off an invoice against a bank cash record by making a voucher. On each request, Page_Load
' reads the invoice and bank cash IDs from the query string and finds the current user's detail
' row on that bank cash that has no voucher yet. On first load, it pre-fills the date and amount.
' The save click rejects a zero amount and then calls DoSave. DoSave saves the voucher, settles
' the invoice's accounts by amount, links the detail row to the voucher, and recalculates and logs
' the bank cash.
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

    ''' <summary>
    ''' These objects get their service in Page_Load, which runs before the click handler on each
    ''' postback, so DoSave finds them ready.
    ''' </summary>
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

    'InvoiceID: 要销的发票; BankcashIDs: 银行流水单(同 BMSAmounToccupyRec), 当前用户在该流水上未出凭证的占用明细
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oVoucher.SetService(G_objService) : oinv.SetService(G_objService) : bancash.SetService(G_objService)
        strInvID = G_objService.SB_MyTrim(Request("InvoiceID"))
        linvoID = G_objService.SB_MyVal(strInvID)
        lbankcashID = G_objService.SB_MyVal(Request("BankcashIDs"))
        ' Only the first matching row is used. If no row is found, lbankcashdtlID stays 0 and
        ' DoSave builds a new detail row instead.
        Dim dtDtl As DataTable = G_objService.DB_ExecSelectSQLTable("select BankCashDtlID,FeeAmount from FinBankCashDtl WHERE voucherID <=0 and makingPersonNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' and bankcashID=" & CStr(lbankcashID), False)
        If dtDtl IsNot Nothing AndAlso dtDtl.Rows.Count > 0 Then
            lbankcashdtlID = G_objService.SB_MyVal(dtDtl.Rows(0)("BankCashDtlID"))
            lbankcashmoney = G_objService.SB_MyVal(dtDtl.Rows(0)("FeeAmount"))
        End If
        ' Defaults are set only on first load, so the user's edits to date and amount survive the
        ' postback.
        If Not IsPostBack Then
            dtCommitDate.Value = Now
            nmOverFeeAmount.Value = lbankcashmoney
        End If
    End Sub

    '生成销账凭证, 按金额销发票的账单, 占用明细转到该凭证, 重算流水的已销/占用金额
    Private Function DoSave() As Boolean
        ' Or, not OrElse, runs both loads even when the first fails, so both error messages can be
        ' joined.
        If Not oinv.LoadFromDB(linvoID) Or Not bancash.LoadFromDB(lbankcashID) Then
            m_strErrorMsg = "Load Data Error!" & oinv.ErrorMessage & bancash.ErrorMessage
            Return False
        End If
        oVoucher.VoucherDate = dtCommitDate.Value
        ' The flow number is taken after VoucherDate is set, because that date is passed to
        ' FlowNo.
        oVoucher.VoucherCode = oVoucher.FlowNo(0, oVoucher.VoucherDate)
        oVoucher.VoucherType = 1
        oVoucher.VCdtDbtType = oinv.CreditDebitType
        oVoucher.VInitCurrType = oinv.CurrencyType
        ' A zero rate on the invoice becomes 1 on the voucher.
        oVoucher.USDExchangRate = IIf(oinv.USDExchangeRate = 0, 1, oinv.USDExchangeRate)
        oVoucher.VInitFeeAmount = nmOverFeeAmount.Value
        oVoucher.VoucherObjNo = oinv.AccountObjectNo
        oVoucher.VoucherBankNo = bancash.BankNo
        oVoucher.VoucherNote = txtVoucherNote.Value
        oVoucher.DepartmentNo = G_objService.LG_GetParaStr(100)
        oVoucher.MakingDate = Now
        oVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not oVoucher.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oVoucher.ErrorMessage
            Return False
        End If
        Dim strAccIDs As String = ""
        ' Builds a comma-ended list such as "12,15,". With no accounts it stays empty.
        Dim dtAcc As DataTable = G_objService.DB_ExecSelectSQLTable("select AccountID from SvcAccount where InvoID=" & linvoID, False)
        If dtAcc IsNot Nothing Then
            For Each r As DataRow In dtAcc.Rows
                strAccIDs &= r("AccountID").ToString & ","
            Next
        End If
        If Not AccOverByAmount(oVoucher, strAccIDs, nmOverFeeAmount.Value, dtCommitDate.Value) Then
            m_strErrorMsg = "Save Data Error!" & oVoucher.ErrorMessage
            Return False
        End If
        Dim oDtl As New FinBankCashDtl
        oDtl.SetService(G_objService)
        ' The row found in Page_Load is reused; otherwise the object is cleared and saved as a new
        ' row.
        If lbankcashdtlID > 0 Then oDtl.LoadFromDB(lbankcashdtlID) Else oDtl.ClearData(False)
        oDtl.BankCashID = lbankcashID
        oDtl.FeeAmount = nmOverFeeAmount.Value
        oDtl.VoucherID = oVoucher.VoucherID
        oDtl.MakingDate = Now
        oDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oDtl.SaveToDB()
        Dim FinBank As New FinBank
        FinBank.SetService(G_objService)
        ' Runs after the detail row carries the voucher ID, so the recalculation sees this row as
        ' vouchered.
        FinBank.RecalculateBankCash(lbankcashID)
        FinBank.FinBancashLog(G_objService, lbankcashID, "自动销账，销账凭证：" & oVoucher.VoucherCode & "，金额" & nmOverFeeAmount.Value)
        m_strShowMsg = "销账成功!"
        Return True
    End Function

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        
        ' Only an amount of exactly zero is rejected here; any other value reaches DoSave,
        ' negative ones included.
        If Val(nmOverFeeAmount.Value) = 0 Then
                Response.Write("<script>alert('输入金额不正确，金额不能为0！'); </script>")
        Else
            ' The Boolean is not read here. The outcome is left in m_strErrorMsg or m_strShowMsg.
            DoSave()

        End If

    End Sub

End Class
