Partial Public Class SysShowMsg

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label
End Class
