Partial Public Class JXCInMainRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtInMainFlowNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents txtInMainFlowNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCustomerCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents txtCustomerCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInMainCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents txtInMainCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtInCustomerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents mtInCustomerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtInCustomerNo1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents mtInCustomerNo1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtVenderNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents mtVenderNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtWareHouseNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents mtWareHouseNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtCustomerContactor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents mtCustomerContactor As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtCustomerTel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents txtCustomerTel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCustomerFax 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents txtCustomerFax As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCustomerEmail 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents txtCustomerEmail As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctInMainType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents ctInMainType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtInMainDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents dtInMainDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtInPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents mtInPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMakingDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''nmInMainQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents nmInMainQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmInMainAmount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents nmInMainAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtMakingPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtInMainNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents txtInMainNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlTabExt1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能会导致说明错误。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
