' Adds a read-only ErrorMessage, returning strErrorMsg, to LanleTec.svcApplication's inherited
' behaviour.
Imports CalvoBex
Public Class svcApplication
    Inherits LanleTec.svcApplication
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
End Class
