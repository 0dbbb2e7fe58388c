Option Strict On
Option Explicit On


Partial Public Class TMSGetSignNum
    
    '''<summary>
    '''Form1控件
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    
    '''<summary>
    '''dtstartDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents dtstartDate As Global.WelraVio.CustomControls.CtlDate
    
    '''<summary>
    '''dtendDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents dtendDate As Global.WelraVio.CustomControls.CtlDate
    
    '''<summary>
    '''BtnSave1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    
    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改前，请将字段从设计器文件移至后面的代码文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
