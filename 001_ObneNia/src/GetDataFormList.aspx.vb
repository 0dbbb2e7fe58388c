' Page class whose constructor only attaches Page_Load to Load.
Partial Public Class GetDataFormList
    Inherits WelraVio.SysPageBase

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

End Class
