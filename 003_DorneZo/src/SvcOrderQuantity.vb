' Extends the LanleTec order-quantity class with a read-only ErrorMessage property backed by a
' private field.
Imports System.Data.SqlClient
Public Class SvcOrderQuantity
    Inherits LanleTec.SvcOrderQuantity
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

End Class
