Imports System.Web.UI.WebControls.WebControl
Imports CalvoBex.SysPage
Imports System.Data.SqlClient
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysCommFunc
Imports AWSysPrevlige.SysPrevlige
Imports Fennoza.AWSysPrevlige

Partial Public Class SysUserGroupControlSetRec
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The handler is empty, so the page shows only its markup. Unlike the sibling pages, it
    ''' inherits System.Web.UI.Page directly rather than SysPageBase.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
