Option Strict On
Option Explicit On

Partial Public Class LadingBillRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''CtlDate2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlDate2 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''CtlDate3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlDate3 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''CtlDate4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlDate4 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''CtlDate5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlDate5 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''CtlNumber5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber5 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''CtlNumber6 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber6 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''CtlNumber7 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber7 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''CtlNumber8 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber8 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''CtlNumber9 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber9 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''CtlNumber10 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber10 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''CtlNumber11 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber11 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''Ctlconst1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctlconst1 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''CtlMT1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlMT1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''CtlText1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''Ctlconst2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctlconst2 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''Ctlconst3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctlconst3 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''CtlMT12 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlMT12 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''CtlMT13 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlMT13 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''CtlText11 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText11 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlText12 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText12 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlText13 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText13 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlText14 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText14 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlText15 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText15 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlText16 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText16 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlText2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText2 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlText3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText3 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlText17 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText17 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlNumber2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber2 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''CtlNumber1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber1 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''CtlText18 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText18 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''Ctlconst5 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctlconst5 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''CtlNumber3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber3 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''Ctlconst6 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctlconst6 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''Ctlconst7 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctlconst7 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''CtlNumber4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlNumber4 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''CtlText19 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText19 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlText20 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlText20 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
