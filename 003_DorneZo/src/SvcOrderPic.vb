' Extends AWSvcMain.SvcOrderPic, unlike the order classes here that derive from LanleTec, and adds
' a read-only ErrorMessage over a private field.
Imports AWFMSBASE
''' <summary>
''' 订单图片信息
''' </summary>
Public Class SvcOrderPic
    Inherits AWSvcMain.SvcOrderPic
    Private strErrorMsg As String

    ''' <summary>
    ''' Only chains to the base constructor; the class adds no state besides the message field.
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
