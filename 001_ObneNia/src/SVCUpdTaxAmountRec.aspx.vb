Imports Fennoza.AWFinMain.SvcAccount
''' <summary>
''' Holds the fee ID, invoice ID, result flag and account service object for adjusting a
''' receivable's tax amount.
''' </summary>
Public Class SVCUpdTaxAmountRec
    Inherits WelraVio.SysPageBase

    Public lMyFeeID As Integer 'FeeID 费用ID
    Public lInvoiceID As Integer '发票ID

    Public lOK As Integer = -1 ' 0 不显示成功 1 显示成功
    Public fee As New Fennoza.AWFinMain.SvcAccount

End Class
