Partial Public Class SysMain

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents CtlTree1 As Global.WelraVio.CustomControls.CtlTree
End Class
