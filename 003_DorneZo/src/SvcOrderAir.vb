' Gives the base air order class a read-only ErrorMessage that reads the private strErrorMsg.
Imports System.Data.SqlClient
Imports System.Data.Sql
Public Class SvcOrderAir
    Inherits LanleTec.SvcOrderAir
    Dim strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

End Class
