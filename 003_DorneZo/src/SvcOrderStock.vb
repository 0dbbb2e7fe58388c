' Extends the LanleTec order-stock class with a read-only ErrorMessage property backed by a
' private field, and declares a private Calculate.
Imports System.Data.SqlClient
Public Class SvcOrderStock
    Inherits LanleTec.SvcOrderStock
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Private Sub Calculate()

    End Sub
End Class
