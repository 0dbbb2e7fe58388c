Partial Public Class SysPrvQryDtlRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ctRelationType 控件。
    '''</summary>
    Protected WithEvents ctRelationType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctPrvDefValue 控件。
    '''</summary>
    Protected WithEvents ctPrvDefValue As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtDescription 控件。
    '''</summary>
    Protected WithEvents txtDescription As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctOperatorType 控件。
    '''</summary>
    Protected WithEvents ctOperatorType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtMyValue 控件。
    '''</summary>
    Protected WithEvents txtMyValue As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmPrvItemIndex 控件。
    '''</summary>
    Protected WithEvents nmPrvItemIndex As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmDBFieldIndex 控件。
    '''</summary>
    Protected WithEvents nmDBFieldIndex As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctValueType 控件。
    '''</summary>
    Protected WithEvents ctValueType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctBracketLeft 控件。
    '''</summary>
    Protected WithEvents ctBracketLeft As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctBracketRight 控件。
    '''</summary>
    Protected WithEvents ctBracketRight As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmFormListIndex 控件。
    '''</summary>
    Protected WithEvents nmFormListIndex As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOrderIdx 控件。
    '''</summary>
    Protected WithEvents nmOrderIdx As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''BtnSave1 控件。
    '''</summary>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnBack 控件。
    '''</summary>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
