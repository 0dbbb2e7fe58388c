Option Strict On
Option Explicit On

Partial Public Class FinFlatAccountfee

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Ctllistview1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListView

    '''<summary>
    '''CtlLVYF 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents CtlLVYF As Global.WelraVio.CustomControls.CtlListView
End Class
