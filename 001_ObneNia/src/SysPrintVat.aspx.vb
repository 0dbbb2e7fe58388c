' Holds default buyer, bank, tax and invoice-item values as public fields for an invoice print
' page, and supplies a lookup of currency exchange rates.
Partial Public Class SysPrintVat
    Inherits WelraVio.SysPageBase

    '默认值
    Public strName As String = ""
    Public strTaxCode As String = ""
    Public strAddr As String = ""
    Public strBank As String = ""

    Public strVatNote As String = ""

    Public strOurBankNo As String = ""
    Public strOurTaxCode As String = ""

    '显示类型
    Public strViewType As String = ""

    Private lFeeRows As Integer = 0
    '表体：加入发票明细(最多12条记录)
    Public strItem As String = ""
    Public lInvoType As Integer

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    '取一个币种的汇率
    Private Function GetExchRate(ByVal lCurrencyType As Integer, ByVal dAccExchRate As Decimal, ByVal lOrderBillID As Integer) As Decimal
        ' Currency type 0 returns rate 1 at once. For other types, the newest TsExchRate row by
        ' ExchDate for that target currency gives the rate, and 1 is the fallback when there is no
        ' row.
        If lCurrencyType = 0 Then
            Return 1
        End If
        Dim RsTemp As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select Top 1 ExchRate From TsExchRate Where CurrTo=" & lCurrencyType.ToString & " Order By ExchDate Desc"
        RsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not RsTemp.EOF Then
            Return G_objService.SB_MyVal(RsTemp.Fields("ExchRate").Value)
        Else
            Return 1
        End If
    End Function

End Class
