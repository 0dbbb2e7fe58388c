Option Strict On
Option Explicit On


Partial Public Class TMSTruckBillRec

    '''<summary>
    '''Form1 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtTruckBillCode 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents txtTruckBillCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBLCode 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents txtBLCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctCargoType 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents ctCargoType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctStatusTruckFlag 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents ctStatusTruckFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nuBadQtyCount 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents nuBadQtyCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctTransportType 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents ctTransportType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtMakingPersonNo 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMakingDate 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtTrkCustomerNo 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents mtTrkCustomerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtCargoAddress 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents txtCargoAddress As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtCusWearHouseNo 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents mtCusWearHouseNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtCusWHAddress 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents txtCusWHAddress As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtArrangePersonNo 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents mtArrangePersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtArrangeDate 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents dtArrangeDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtProcessFrmDate 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents dtProcessFrmDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtProcessToDate 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents dtProcessToDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOverDate 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents dtOverDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''nmTrkQtyCount 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents nmTrkQtyCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmCarQtyCount 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents nmCarQtyCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmTrkVolumnCount 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents nmTrkVolumnCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmTrkWeightCount 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents nmTrkWeightCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtLinkManNo1 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents txtLinkManNo1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtLinkTel1 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents txtLinkTel1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnNew 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，以符合實際的控制項類型。
    '''</remarks>
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
