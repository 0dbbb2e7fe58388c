Option Strict On
Option Explicit On

Partial Public Class MTSubListAttach

    '''<summary>
    '''Form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''InitializeComponent内部调用的方法。
    '''</summary>
    Private Sub InitializeComponent()

    End Sub

    '''<summary>
    '''Ctllistview1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListView

    '''<summary>
    '''mtPicDocumentNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtPicDocumentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctPicFromType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctPicFromType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''chkPicShowType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPicShowType As Global.WelraVio.CustomControls.CtlCheckList
End Class
