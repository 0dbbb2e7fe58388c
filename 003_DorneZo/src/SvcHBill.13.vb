' Extends LanleTec.SvcHBill with a read-only ErrorMessage over a private string field.
Imports AWFMSBASE
''' <summary>
''' 分单信息表
''' </summary>
Public Class SvcHBill
    Inherits LanleTec.SvcHBill
    ''' <summary>
    ''' SvcCBWholeBill puts this text into its own message when loading or saving a house bill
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
