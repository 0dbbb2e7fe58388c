Option Strict On
Option Explicit On


Partial Public Class SysFrameRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''nmFrameIndex 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFrameIndex As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctFrameType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctFrameType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctValidFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctValidFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtFrameName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtFrameName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtASPXName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtASPXName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmFormQryIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFormQryIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFormListIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFormListIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFormPageIndex 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFormPageIndex As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOrderIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOrderIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFormRecIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFormRecIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFrameCapIndex 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFrameCapIndex As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtDescription 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtDescription As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将该字段的声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

End Class
