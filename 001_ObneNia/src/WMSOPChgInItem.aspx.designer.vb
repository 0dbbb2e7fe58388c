Option Strict On
Option Explicit On


Partial Public Class WMSOPChgInItem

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
    '''nmInItemTolWt 控件。
    '''</summary>
    Protected WithEvents nmInItemTolWt As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmInItemTolWt1 控件。
    '''</summary>
    Protected WithEvents nmInItemTolWt1 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''dtProductionDate 控件。
    '''</summary>
    Protected WithEvents dtProductionDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtProductionDate1 控件。
    '''</summary>
    Protected WithEvents dtProductionDate1 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtExpiryDate 控件。
    '''</summary>
    Protected WithEvents dtExpiryDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtExpiryDate1 控件。
    '''</summary>
    Protected WithEvents dtExpiryDate1 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtInItemCode 控件。
    '''</summary>
    Protected WithEvents txtInItemCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInItemCode1 控件。
    '''</summary>
    Protected WithEvents txtInItemCode1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInItemHSCode 控件。
    '''</summary>
    Protected WithEvents txtInItemHSCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInItemHSCode1 控件。
    '''</summary>
    Protected WithEvents txtInItemHSCode1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInItemColor 控件。
    '''</summary>
    Protected WithEvents txtInItemColor As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInItemColor1 控件。
    '''</summary>
    Protected WithEvents txtInItemColor1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    Protected WithEvents BtnSave As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnBack 控件。
    '''</summary>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
End Class
