Partial Public Class SysLogin

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents txtUID As Global.System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents txtPWD As Global.System.Web.UI.HtmlControls.HtmlInputPassword

    Protected WithEvents BtnLogin As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label
End Class
