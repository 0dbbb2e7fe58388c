' Wires the page's Load event to Page_Load when the page is constructed.
Partial Public Class FMSSubjectDetail
    Inherits WelraVio.SysPageBase
    Private strCaption As String
    Protected JsonString As String = ""

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

End Class
