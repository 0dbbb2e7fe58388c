''' <summary>
''' Extends the LanleTec order-shipper class with a read-only ErrorMessage property that returns a
''' private field.
''' </summary>
Public Class SvcOrderShipper
    Inherits LanleTec.SvcOrderShipper
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property
End Class
