' Registers the page's Load handler in its constructor and exposes two public integer fields.
Imports System.Web.UI
Imports System.Web.UI.WebControls


Public Class ExlSvcchecknote
    Inherits WelraVio.SysPageBase

    Public lCheckNote As Integer
    Public ltype As Integer

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub
End Class
