Option Strict On
Option Explicit On


Partial Public Class FMSNodeState

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents CtlQuery1 As Global.WelraVio.CustomControls.CtlQuery

    Protected WithEvents CtlListViewMy1 As Global.WelraVio.CustomControls.CtlListViewMy
End Class
