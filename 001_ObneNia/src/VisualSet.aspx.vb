''' <summary>
''' Derives directly from System.Web.UI.Page, and its Load handler does nothing.
''' </summary>
Public Class VisualSet
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
    End Sub


End Class
