Option Strict On
Option Explicit On


Partial Public Class ShpDetail

    '''<summary>
    '''CtlListViewMy1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CtlListViewMy1 As Global.WelraVio.CustomControls.CtlListViewMy
End Class
