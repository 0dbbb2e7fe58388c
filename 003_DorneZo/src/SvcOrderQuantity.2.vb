' Extends LanleTec.SvcOrderQuantity, adding only a read-only ErrorMessage backed by a private
' string field.
Imports AWFMSBASE
''' <summary>
''' 订单分单数量信息
''' </summary>
Public Class SvcOrderQuantity
    Inherits LanleTec.SvcOrderQuantity

    ''' <summary>
    ''' SvcCBWholeBill holds three instances (objQuantity, objSubQty, objCusQty) and copies this
    ''' text from whichever save fails.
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
