' Subclass of the library record that adds a read-only ErrorMessage typed as Object.
Imports LanleTec


Public Class SvcExStandBy
    Inherits LanleTec.SvcExStandBy

    ''' <summary>
    ''' Never assigned within this class.
    ''' </summary>
    Private _ErrorMessage As String


#Region "弹性字段"

    Public ReadOnly Property ErrorMessage() As Object
        Get
            Return _ErrorMessage
        End Get
    End Property


#End Region


End Class
