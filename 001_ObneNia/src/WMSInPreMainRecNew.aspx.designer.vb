Partial Public Class WMSInPreMainRecNew

    '''<summary>
    '''Form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtInPreMainFlowNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreMainFlowNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInPreMainCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreMainCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCustomerCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCustomerCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTransportCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTransportCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInPreMainOrder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreMainOrder As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInPreBarCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreBarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInvoiceCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInvoiceCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtInFeeGrpNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtInFeeGrpNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtInPreCustomerNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtInPreCustomerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtDepartmentNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctInPreMainType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctInPreMainType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtCustomerContactor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtCustomerContactor As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtCustomerTel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCustomerTel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCustomerFax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCustomerFax As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCustomerEmail control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCustomerEmail As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtPreVenderNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtPreVenderNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMakingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtMakingPersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtPreVenderName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPreVenderName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtWareHouseNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtWareHouseNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtVenderContactor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtVenderContactor As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtVenderContactorName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVenderContactorName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtVenderTel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVenderTel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtVenderFax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVenderFax As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtVenderEmail control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVenderEmail As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtBuyAgentNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtBuyAgentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtInPreContractCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreContractCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtOrderInDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderInDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtInPreMainDriveName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreMainDriveName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInPreMainDriveTel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreMainDriveTel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBuyAgentName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBuyAgentName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTruckCompanyName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTruckCompanyName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtBuyAgentContactor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtBuyAgentContactor As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtBuyAgentContactorName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBuyAgentContactorName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBuyAgentTel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBuyAgentTel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBuyAgentFax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBuyAgentFax As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBuyAgentEmail control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBuyAgentEmail As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInPreMainNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreMainNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmInPreMainQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmInPreMainQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmInPreMainPkgQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmInPreMainPkgQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmInPreMainWT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmInPreMainWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmInPreMainVol control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmInPreMainVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtInPreMainCarNum control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreMainCarNum As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInPreMainFeeWT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreMainFeeWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctInFeePayType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctInFeePayType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctInPreMainCarType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctInPreMainCarType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtInCostGrpNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtInCostGrpNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmInPreMainPalletCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmInPreMainPalletCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtInPreMainPOCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtInPreMainPOCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlGridEdit1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CtlGridEdit1 As Global.WelraVio.CustomControls.CtlEditGrid

    '''<summary>
    '''BtnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
