' Extends the LanleTec order-sea class with a read-only ErrorMessage property backed by a private
' field.
Imports System.Data.SqlClient
Public Class SvcOrderSea
    Inherits LanleTec.SvcOrderSea
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

End Class
