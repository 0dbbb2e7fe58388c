' Adds a read-only ErrorMessage to the inherited order danger class. strErrorMsg is never assigned
' here.
Imports LanleTec
Public Class SvcOrderDanger
    Inherits LanleTec.SvcOrderDanger
    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

End Class
