Partial Public Class WMSOpOutPreMainRec

    '''<summary>
    '''Form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtBarCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ImgBtnSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImgBtnSearch As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''txtOutPreMainFlowNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreMainFlowNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreMainCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreMainCode As Global.WelraVio.CustomControls.CtlText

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
    '''txtOutPreMainOrder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreMainOrder As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreBarCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreBarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtOutPrePersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOutPrePersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtOutPreMainTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreMainTime As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtOrderOutDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderOutDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtPreOutCustomerNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtPreOutCustomerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtDeparmentNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtDeparmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctOutPreMainStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOutPreMainStatus As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctOutPreMainType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOutPreMainType As Global.WelraVio.CustomControls.CtlConst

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
    '''mtPreBuyerNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtPreBuyerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtOutWareHouseNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOutWareHouseNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtPreBuyerName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPreBuyerName As Global.WelraVio.CustomControls.CtlText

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
    '''txtOutPreContractCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreContractCode As Global.WelraVio.CustomControls.CtlText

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
    '''txtPreSendAddr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPreSendAddr As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmOutPreMainPkgQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOutPreMainPkgQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreMainQuantity control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOutPreMainQuantity As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''dtOutPreMainDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOutPreMainDate As Global.WelraVio.CustomControls.CtlDate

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
    '''txtOutPreMainNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOutPreMainNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''grdMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdMessage As Global.System.Web.UI.WebControls.GridView
End Class
