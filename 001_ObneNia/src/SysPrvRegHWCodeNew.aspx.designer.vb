Option Strict On
Option Explicit On

Partial Public Class SysPrvRegHWCodeNew
    
    '''<summary>
    '''BtnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    
    '''<summary>
    '''mtEmployeeNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtEmployeeNo As Global.WelraVio.CustomControls.CtlMT
    
    '''<summary>
    '''txtHWCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHWCode As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtHardWareNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtHardWareNote As Global.WelraVio.CustomControls.CtlText
End Class
