Option Strict On
Option Explicit On


Partial Public Class BCMTCodeTypeRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtCodeVersion 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCodeVersion As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCodeIndex 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCodeIndex As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmCodeCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmCodeCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtCodeBegin 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCodeBegin As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBelongIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtBelongIdx As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBelongVel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtBelongVel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRemberCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtRemberCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctValidFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctValidFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtCodeNameC 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCodeNameC As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCodeDescribe 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCodeDescribe As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCodeNameE 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCodeNameE As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCodeNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCodeNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCodeValue 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCodeValue As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctCodeType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctCodeType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''CtlTabExt1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''BtnSave1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnBack 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
