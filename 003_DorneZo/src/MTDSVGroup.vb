' Adds a read-only error message property to the inherited group class.
Imports AWFinMain

Public Class MTDSVGroup
    Inherits LanleTec.MTDSVGroup

    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

End Class
