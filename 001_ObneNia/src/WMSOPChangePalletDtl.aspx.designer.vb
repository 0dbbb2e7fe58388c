Option Strict On
Option Explicit On


Partial Public Class WMSOPChangePalletDtl

    '''<summary>
    '''Form1 控件。
    '''</summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''nmStkPCs 控件。
    '''</summary>
    Protected WithEvents nmStkPCs As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmChangePCS 控件。
    '''</summary>
    Protected WithEvents nmChangePCS As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtInItemCargoNo 控件。
    '''</summary>
    Protected WithEvents mtInItemCargoNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtInItemCargoNo1 控件。
    '''</summary>
    Protected WithEvents mtInItemCargoNo1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtInItemStyleNo 控件。
    '''</summary>
    Protected WithEvents txtInItemStyleNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInItemStyleNo1 控件。
    '''</summary>
    Protected WithEvents txtInItemStyleNo1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''InItemCodeNo 控件。
    '''</summary>
    Protected WithEvents InItemCodeNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''InItemCodeNo1 控件。
    '''</summary>
    Protected WithEvents InItemCodeNo1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtProductionDate 控件。
    '''</summary>
    Protected WithEvents dtProductionDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtProductionDate1 控件。
    '''</summary>
    Protected WithEvents dtProductionDate1 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    Protected WithEvents BtnSave As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnBack 控件。
    '''</summary>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
End Class
