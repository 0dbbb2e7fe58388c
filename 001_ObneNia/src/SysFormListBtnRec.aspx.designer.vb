Option Strict On
Option Explicit On

Partial Public Class SysFormListBtnRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ctInnerType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctInnerType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmInnerIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmInnerIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFormListIndex 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFormListIndex As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctListBtnType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctListBtnType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtBtnName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBtnName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFunctionName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtFunctionName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFunctionBody 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtFunctionBody As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmBtnCaptionIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmBtnCaptionIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtBtnCaption 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBtnCaption As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmBtnTitleIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmBtnTitleIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtBtnTitle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBtnTitle As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBtnWidth 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBtnWidth As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctDisableType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctDisableType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctPrvLockType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctPrvLockType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtBtnNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBtnNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmOrderIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOrderIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctValidFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctValidFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmPrvBtnValIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPrvBtnValIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPrvBtnBitIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPrvBtnBitIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctPrvShowFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctPrvShowFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmMatchIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmMatchIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtServerBody 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtServerBody As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtVisibleBody 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtVisibleBody As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtLatestDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtLatestDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到
    '''代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
