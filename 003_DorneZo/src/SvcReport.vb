' Extends LanleTec.SvcReport with a read-only ErrorMessage backed by a private string field.
Imports AWFMSBASE
''' <summary>
''' 报表类
''' </summary>
Public Class SvcReport
    Inherits LanleTec.SvcReport
    Private strErrorMsg As String

    ''' <summary>
    ''' Only chains to the base constructor and adds no setup of its own.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ' --------------------------------------------------------------- -
    ' 属性定义
    ' --------------------------------------------------------------- -

    ''' <summary>
    ''' 获取最后一次错误代码
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

End Class
