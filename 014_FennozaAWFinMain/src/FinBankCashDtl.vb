''' <summary>
''' 银行流水占用明细（FinBankCashDtl）：流水 BankCashID 上未出凭证（VoucherID &lt;= 0）或已出凭证的占用金额 FeeAmount。
''' </summary>
Public Class FinBankCashDtl
    Inherits Fennoza.AWSysPrevlige.SysTableObj
    Public Sub New()
        ' Binds this object to table FinBankCashDtl, with BankCashDtlID as its key column.
        MyBase.New("FinBankCashDtl", "BankCashDtlID", True)
    End Sub
    Public Property BankCashDtlID As Integer
    Public Property BankCashID As Integer
    Public Property FeeAmount As Decimal
    Public Property VoucherID As Integer
    Public Property MakingDate As Date
    Public Property MakingPersonNo As String
End Class
