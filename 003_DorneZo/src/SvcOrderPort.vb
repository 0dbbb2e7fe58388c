' Extends the LanleTec order-port class with a read-only ErrorMessage property backed by a private
' field.
Imports System.Data.SqlClient

Public Class SvcOrderPort
    Inherits LanleTec.SvcOrderPort
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

End Class
