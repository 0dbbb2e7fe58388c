' Extends the LanleTec order-profit class with a read-only ErrorMessage property backed by a
' private field.
Imports System.Data.SqlClient
Public Class SvcOrderProfit
    Inherits LanleTec.SvcOrderProfit
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

End Class
