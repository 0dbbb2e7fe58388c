' Loads a fee by the page's key ID and, on first request, shows its tax fields for editing. On
' save, the edited tax values are written back, and if the fee has an invoice, that invoice's
' totals are recalculated. Page_Load runs on every request, so the fee and invoice ID are loaded
' before the save handler uses them.
Imports Fennoza.AWFinMain.SvcAccount
''' <summary>
''' Holds the fee ID, invoice ID, result flag and account service object for adjusting a
''' receivable's tax amount.
''' </summary>
Public Class SVCUpdTaxAmountRec
    Inherits WelraVio.SysPageBase

    Public lMyFeeID As Integer 'FeeID 费用ID
    Public lInvoiceID As Integer '发票ID

    ''' <summary>
    ''' Stays -1 unless Save is clicked, is set to 0 before saving, and becomes 1 only after
    ''' SaveToDB succeeds.
    ''' </summary>
    Public lOK As Integer = -1 ' 0 不显示成功 1 显示成功
    Public fee As New Fennoza.AWFinMain.SvcAccount

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        fee.SetService(G_objService)
        lMyFeeID = m_lKeyID
        If fee.LoadFromDB(lMyFeeID) Then
            lInvoiceID = fee.InvoID
        Else
            m_strErrorMsg = "Load Data Error!" & fee.ErrorMessage
        End If
        ' Fill the controls only on the first load so stored values don't overwrite the user's
        ' edits on postback.
        If Not IsPostBack Then
            ctTaxRateType.Value = fee.TaxRateType
            nmTotalFeeAmount.Value = fee.TotalFeeAmount
            nmTaxAmount.Value = fee.TaxAmount
            nmTotalTaxAmount.Value = fee.TotalTaxAmount
        End If
    End Sub

    '保存税额,已开票的重算发票合计
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        lOK = 0
        fee.TaxRateType = ctTaxRateType.Value
        fee.TaxAmount = CDec(nmTaxAmount.Value)
        fee.TotalTaxAmount = CDec(nmTotalTaxAmount.Value)
        If fee.SaveToDB() Then
            lOK = 1
            ' lInvoiceID stays 0 when loading failed, so no recalculation is attempted then.
            If lInvoiceID > 0 Then
                Dim oInvo As New Fennoza.AWFinMain.SvcInvoice
                oInvo.SetService(G_objService)
                oInvo.RecalculateInvoice(lInvoiceID)
            End If
        Else
            m_strErrorMsg = "Save Data Error!" & fee.ErrorMessage
        End If
    End Sub

End Class
