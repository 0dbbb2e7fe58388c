' Extends the LanleTec voucher item with a read-only error message held in a private field.
Imports LanleTec
Public Class FinTsVoucherItem
    Inherits LanleTec.FinTsVoucherItem

    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

End Class
