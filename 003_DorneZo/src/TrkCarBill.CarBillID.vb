' Gives each car bill a read-only CarBillID equal to its TrkCarBillID.
Partial Public Class TrkCarBill

    '运单 ID（即 TrkCarBillID）
    Public ReadOnly Property CarBillID As Integer
        Get
            Return Me.TrkCarBillID
        End Get
    End Property

End Class
