Partial Public Class JXCOutPreInStkList

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''CtlQuery1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents CtlQuery1 As Global.WelraVio.CustomControls.CtlQuery

    '''<summary>
    '''Ctllistview1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListView
End Class
