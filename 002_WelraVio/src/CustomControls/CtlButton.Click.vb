' ClickFunction reads and writes the button's m_strClientEvent field directly, with no conversion
' or checks.
Namespace CustomControls
    Partial Public Class CtlButton
        ' 点击时执行的客户端脚本 (同 ClientEvent, 写入按钮的 onClick)
        Public Property ClickFunction() As String
            Get
                Return m_strClientEvent
            End Get
            Set(ByVal Value As String)
                m_strClientEvent = Value
            End Set
        End Property
    End Class
End Namespace
