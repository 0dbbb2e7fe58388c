Option Strict On
Option Explicit On

Imports WelraVio.CustomControls

Partial Public Class SysExchRateRec

    '''<summary>
    '''dtExchDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器中移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtExchDate As CtlDate

    '''<summary>
    '''mtMakingPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器中移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As CtlMT

    '''<summary>
    '''ctCurrInit 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器中移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCurrInit As CtlConst

    '''<summary>
    '''ctCurrTo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器中移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCurrTo As CtlConst

    '''<summary>
    '''nmExchRate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器中移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmExchRate As CtlNumber

    '''<summary>
    '''txtExchNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器中移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtExchNote As CtlText

    '''<summary>
    '''mtDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器中移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtDepartmentNo As CtlMT

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器中移动到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
