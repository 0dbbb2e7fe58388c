' Extends LanleTec.SvcOrderSea, adding only a read-only ErrorMessage backed by a private string
' field.
Imports AWFMSBASE
''' <summary>
''' 订单海运信息
''' </summary>
Public Class SvcOrderSea
    Inherits LanleTec.SvcOrderSea

    ''' <summary>
    ''' SvcCBWholeBill copies this text into its own error message when this record's SaveToDB call
    ''' fails.
    ''' </summary>
    Private strErrorMsg As String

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
