Option Strict On
Option Explicit On


Partial Public Class DRPOutPreItemRec

    '''<summary>
    '''Form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''mtOutPreItemCargoNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOutPreItemCargoNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtOutPreItemCargoNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreItemCargoNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemStyleNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreItemStyleNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemCodeNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreItemCodeNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmOutPrePackageQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOutPrePackageQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreQtyPerPackage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOutPreQtyPerPackage As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOutPreItemQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemPri control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOutPreItemPri As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOutPreItemAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtOutPreItemCargoModel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreItemCargoModel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtPackageName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPackageName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmInStockPkgQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmInStockPkgQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmInStockItemQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmInStockItemQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemOutQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOutPreItemOutQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtOutPreItemCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreItemCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmReadyPkgQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmReadyPkgQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmReadyItemQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmReadyItemQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtOutPreItemColor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreItemColor As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemHSCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreItemHSCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemDesc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreItemDesc As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreItemNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctOutPreItemTye control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOutPreItemTye As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''BtnSave1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnNew1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnNew1 As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnBack control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
