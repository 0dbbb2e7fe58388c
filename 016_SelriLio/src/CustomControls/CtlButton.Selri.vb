Namespace CustomControls
    ''' <summary>
    ''' 按钮控件: CtlButton.vb 编译在 WelraVio (WelraVio.CustomControls.CtlButton), 这里沿用 SelriLio 的名称
    ''' </summary>
    Public Class CtlButton
        Inherits WelraVio.CustomControls.CtlButton
    End Class
End Namespace
