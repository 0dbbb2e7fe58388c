Option Strict On
Option Explicit On


Partial Public Class BMSAmounToccupyRec
    
    '''<summary>
    '''Form2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form2 As Global.System.Web.UI.HtmlControls.HtmlForm
    
    '''<summary>
    '''nmKYYE 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmKYYE As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmSYJE 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmSYJE As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''ctLockFeeFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctLockFeeFlag As Global.WelraVio.CustomControls.CtlConst
    
    '''<summary>
    '''nmZYJE 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmZYJE As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''BtnOccmouy 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnOccmouy As Global.System.Web.UI.HtmlControls.HtmlInputButton
    
    '''<summary>
    '''BtnUnOccmouy 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnUnOccmouy As Global.System.Web.UI.HtmlControls.HtmlInputButton
    
    '''<summary>
    '''Ctllistview1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListView
    
    '''<summary>
    '''BtnVou 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnVou As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
